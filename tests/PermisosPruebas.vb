' Quién puede reportar (estado de la orden, contratistas), el botón de archivos, las secciones y el canal
' de servicio, sobre los datos de ejemplo (tests/datos.sql, bloque "who may report").
<Collection("sitio")>
Public Class PermisosPruebas
    ''' <summary>
    ''' All tests here open this page with a given order id and login.
    ''' </summary>
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ' Save and sign: disabled link buttons render without href.
    Private Shared Sub s_botones(p_str_pagina As String, p_bol_habilitados As Boolean)
        ' Looks up each button's opening tag by its exact id. Enabled buttons carry __doPostBack
        ' in their href and disabled ones have no href, so the check is the presence of that call.
        For Each l_str_id As String In {"lnk_guardar", "lnk_firmar"}
            Dim l_mt As Match = Regex.Match(p_str_pagina, "<a\b[^>]*\bid=""" & l_str_id & """[^>]*>")
            ' A missing button fails with its id.
            Assert.True(l_mt.Success, "no " & l_str_id)
            Assert.Equal(p_bol_habilitados, l_mt.Value.Contains("__doPostBack"))
        Next
    End Sub

    <Fact>
    Public Sub OrdenCerradaSoloLectura()
        ' Clearing the cookies drops the session of any earlier test, so the login in Abrir signs
        ' in this user alone.
        m_sit.NuevaSesion()
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=1200", "tecnico1")
        Assert.Equal("El estado de la orden de trabajo no permite reportar.", m_sit.f_str_error())
        s_botones(l_str, False)
        ' On a closed order the checklist dropdown must have no options.
        Assert.DoesNotContain("<option", m_sit.f_str_bloque("select", "drp_chequeo"))
        ' Decoding and turning newlines into spaces let this pattern, which has no Singleline,
        ' scan the whole page. The lookahead stops at the first </table>, so only the technicians
        ' grid is searched for the name.
        Assert.DoesNotMatch("id=""grd_tecnicos""((?!</table>).)*Carlos Pérez", WebUtility.HtmlDecode(l_str).Replace(vbLf, " "))
    End Sub

    <Fact>
    Public Sub ContratistaReportaSoloSusOrdenes()
        m_sit.NuevaSesion()
        ' order 1 names provider 1; order 1202 names another but its equipment is serviced by provider 1
        For Each l_str_ot As String In {"1", "1202"}
            ' The same contractor must be able to report on both orders: no error, enabled buttons
            ' and the checklist options shown.
            Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=" & l_str_ot, "contratista1")
            Assert.Equal("", m_sit.f_str_error())
            s_botones(l_str, True)
            Assert.Contains(">Inspección de compresor</option>", m_sit.f_str_bloque("select", "drp_chequeo"))
        Next
        ' order 1201: another provider on equipment serviced by it
        Dim l_str_ajena As String = m_sit.Abrir(c_str_pagina & "?idot=1201", "contratista1")
        Assert.Equal("El proveedor no está asignado a esta orden de trabajo ni al servicio del equipo: no puede reportar.", m_sit.f_str_error())
        s_botones(l_str_ajena, False)
        ' staff may report it
        m_sit.NuevaSesion()
        Dim l_str_personal As String = m_sit.Abrir(c_str_pagina & "?idot=1201", "tecnico1")
        Assert.Equal("", m_sit.f_str_error())
        s_botones(l_str_personal, True)
    End Sub

    <Fact>
    Public Sub BotonArchivosSegunPermisoDelRol()
        m_sit.NuevaSesion()
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Dim l_str_boton As String = m_sit.f_str_bloque("a", "lnk_Archivo")
        Assert.Contains("popup_ventanaNuevo('-','' ,'' ,'' ,'&t=arc&tab=doc_documento_ot&id=1');return false;", l_str_boton)
        Assert.Contains("Archivos", l_str_boton)
        m_sit.NuevaSesion()
        l_str = m_sit.Abrir(c_str_pagina & "?idot=1", "contratista1")
        Assert.DoesNotContain("id=""div_Archivo""", l_str)
        Assert.DoesNotContain("lnk_Archivo", l_str)
    End Sub

    <Fact>
    Public Sub SeccionesYCanalesDeLaEmpresa()
        ' company '12' lists sections 1, 2 and 14 and has one active and one inactive channel
        m_sit.NuevaSesion()
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=1203", "tecnico12")
        For Each l_str_div As String In {"div_info", "div_chequeo", "div_canalServicio"}
            Assert.Contains("id=""" & l_str_div & """", l_str)
        Next
        For Each l_str_div As String In {"div_tecnicos", "div_tiempos", "div_variables", "div_Estado", "div_fallas", "div_gastos", "div_sugeridos", "div_evaluacion", "div_sec_horometro"}
            Assert.DoesNotContain("id=""" & l_str_div & """", l_str)
        Next
        Dim l_str_canales As String = m_sit.f_str_bloque("select", "drp_canalServicio")
        ' Exactly two options are expected for this company.
        Assert.Equal(2, Regex.Matches(l_str_canales, "<option").Count)
        Assert.Contains("<option value=""1201"">Visita técnica</option>", l_str_canales)
        ' company '01': its active channels, not the inactive one
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        l_str_canales = m_sit.f_str_bloque("select", "drp_canalServicio")
        ' Company '01' is expected to list four options, including Remoto, with the inactive Fax
        ' channel left out.
        Assert.Equal(4, Regex.Matches(l_str_canales, "<option").Count)
        Assert.Contains(">Remoto</option>", l_str_canales)
        Assert.DoesNotContain("Fax", l_str_canales)
    End Sub
End Class
