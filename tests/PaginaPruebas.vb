' Pruebas de la página del reporte de servicio, servida sobre los datos de ejemplo (tests/datos.sql).
<Collection("sitio")>
Public Class PaginaPruebas
    ''' <summary>
    ''' Abrir adds the usuarioPrueba login to this path.
    ''' </summary>
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    <Fact>
    Public Sub AbrirLaOrden()
        ' The test writes to the site database, so it first rebuilds that database from the schema
        ' and sample data. This keeps the result independent of which tests ran before.
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' the order's description is shown as text, markup included
        Sitio.f_str_sql("update doc_documento set documento = documento || ' <b>urgente</b>' where id = 1;")
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Assert.Equal(200, m_sit.Estado)
        Assert.Matches("<a [^>]*href='[^']*/forms/doc/doc_documento_ot\.aspx\?id=1'[^>]*>OT-1001</a>", l_str)
        Assert.Contains("Mantenimiento preventivo del compresor C-100", WebUtility.HtmlDecode(l_str))
        Assert.Contains(" descarga &lt;b&gt;urgente&lt;/b&gt;</p>", l_str)
        Assert.Contains("Carlos Pérez", m_sit.f_str_bloque("table", "grd_tecnicos"))
        Dim l_str_actividades As String = m_sit.f_str_bloque("table", "grd_actividadesReportes")
        For Each l_str_actividad As String In {"Inspección general", "Cambio de aceite", "Reparación de válvula"}
            Assert.Contains(l_str_actividad, l_str_actividades)
        Next
        Assert.Contains(">Inspección de compresor</option>", m_sit.f_str_bloque("select", "drp_chequeo"))
        ' msg_Error must be empty: the first non-space after its opening tag is the next tag.
        Assert.DoesNotMatch("id=""msg_Error""[^>]*>\s*<", l_str)
    End Sub
End Class
