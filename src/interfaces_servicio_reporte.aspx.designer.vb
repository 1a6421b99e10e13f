Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

End Class
