' Declares a private pipe-character separator constant and an empty parameterless constructor for
' this page.
Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

#Region "Propriedades"
    Private Const m_str_separadorTecnicos As String = "|"

#End Region

    Public Sub New()
    End Sub
End Class
