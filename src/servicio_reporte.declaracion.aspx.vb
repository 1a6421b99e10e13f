Option Strict On
Option Explicit On

Imports System.Web.UI.WebControls

Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

End Class
