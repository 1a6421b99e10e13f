' Pruebas del equipo en el reporte de servicio: estados de los componentes, variables y horómetro.
<Collection("sitio")>
Public Class EquipoPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    Private ReadOnly m_sit As Sitio
    ''' <summary>
    ''' Yesterday's date in the dd/MM/yyyy form that the page prints. It is computed when each test
    ''' instance is built.
    ''' </summary>
    Private ReadOnly m_str_ayer As String = Date.Today.AddDays(-1).ToString("dd/MM/yyyy")

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ' El texto decodificado de la página entre los elementos con esos id.
    Private Shared Function f_str_entre(p_str_pagina As String, p_str_desde As String, p_str_hasta As String) As String
        ' The slice runs from the start of the first id attribute to the start of the second one.
        ' Only the first id is asserted, so the second must appear after it in the page; otherwise
        ' the computed length is negative.
        Dim l_int_desde As Integer = p_str_pagina.IndexOf("id=""" & p_str_desde & """")
        Assert.True(l_int_desde >= 0, "no " & p_str_desde & " in the page")
        Return WebUtility.HtmlDecode(p_str_pagina.Substring(l_int_desde, p_str_pagina.IndexOf("id=""" & p_str_hasta & """") - l_int_desde))
    End Function

    ' Nombre del control de la fila (de grilla o repetidor, prefijo en regex) cuyo campo oculto tiene ese valor.
    Private Function f_str_campo(p_str_prefijo As String, p_str_oculto As String, p_str_valor As String, p_str_control As String) As String
        ' The pattern needs the name attribute to be followed directly by the value attribute.
        ' Group 1 captures the prefix plus the row segment. For example, prefix rpt_componentes,
        ' hidden field hd_idEquipo and value 2 yield rpt_componentes$ctlNN$ for the row holding
        ' equipment 2. The prefix is a regular expression, so callers escape any $ in it.
        Dim l_mt As Match = Regex.Match(m_sit.Pagina, "name=""(" & p_str_prefijo & "\$ctl\d+)\$" & p_str_oculto & """ value=""" & p_str_valor & """")
        Assert.True(l_mt.Success, "no row with " & p_str_oculto & " " & p_str_valor)
        Return l_mt.Groups(1).Value & "$" & p_str_control
    End Function

    ' La orden 1 abierta con la actividad "Inspección general" marcada.
    Private Function f_str_abrirOrden() As String
        ' This returns the page text that f_str_marcar gives back; Horometro decodes it and
        ' searches it.
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Return m_sit.f_str_marcar("Inspección general")
    End Function

    <Fact>
    Public Sub EstadosDeLosComponentes()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' Order 800 shows the pump and its motor but not the bearing. Each of the two component
        ' lists offers "Fuera de servicio" but not "Dado de baja". The horometer section is absent
        ' for this order.
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=800", "tecnico1")
        Dim l_str_estado As String = f_str_entre(l_str, "div_Estado", "div_variables")
        Assert.Contains(">Bomba B-800<", l_str_estado)
        Assert.Contains(">Motor de la bomba<", l_str_estado)
        Assert.DoesNotContain("Rodamiento del motor", l_str_estado)
        Assert.Equal(2, Regex.Matches(l_str_estado, ">Fuera de servicio</option>").Count)
        Assert.DoesNotContain("Dado de baja", l_str_estado)
        Assert.DoesNotContain("id=""div_sec_horometro""", l_str)

        f_str_abrirOrden()
        ' Equipment 2 is set to state 3 through the dropdown of its own row.
        m_sit.s_guardar(8, f_str_campo("rpt_componentes", "hd_idEquipo", "2", "drp_equipo_componente"), "3")
        ' Only equipment 2 changes. A traceability row records the new state against the new
        ' report, and equipment 1 keeps state 1.
        Assert.Equal("3", Sitio.f_str_sql("select id_estadoEquipo from equ_equipo where id = 2"))
        Assert.Equal("1", Sitio.f_str_sql("select count(*) from equ_trazabilidad where id_equipo = 2 and id_estadoEquipo = 3 and id_reporteTecnico > 0"))
        Assert.Equal("1", Sitio.f_str_sql("select id_estadoEquipo from equ_equipo where id = 1"))
    End Sub

    <Fact>
    Public Sub VariablesDeLosComponentes()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' with a browser's agent the validators are written out
        Dim l_req As HttpWebRequest = CType(WebRequest.Create(m_sit.Url & c_str_pagina & "?idot=1&usuarioPrueba=tecnico1"), HttpWebRequest)
        l_req.UserAgent = "Mozilla/5.0 (X11; Linux x86_64) Chrome/120.0"
        Dim l_str As String
        Using l_resp As WebResponse = l_req.GetResponse(), l_rd As New StreamReader(l_resp.GetResponseStream(), Encoding.UTF8)
            l_str = l_rd.ReadToEnd()
        End Using
        Dim l_str_var As String = f_str_entre(l_str, "div_variables", "div_gastos")
        Assert.Contains("class=""control-label text-primary"">Mediciones</label>", l_str_var)
        ' The readings box shows maximum 90, minimum 20, last value 65 and a date seven days back.
        Assert.Matches("Máximo:</label></td><td>90 .*Mínimo:</label></td><td>20<.*Último:</label></td><td>  65 .*Fecha:</label></td><td>" & Date.Today.AddDays(-7).ToString("dd/MM/yyyy"), l_str_var)
        ' only Temperatura (attribute 9) is a mandatory variable
        Dim l_mt As Match = Regex.Match(l_str_var, "<span id=""([^""]*)rfv_textoVariables([^""]*)"" class=""mensaje-error""")
        Assert.Single(Regex.Matches(l_str_var, "<span id=""[^""]*rfv_textoVariables[^""]*"" class=""mensaje-error"""))
        Assert.Matches("id=""" & l_mt.Groups(1).Value & "hdd_id" & l_mt.Groups(2).Value & """ name=""[^""]*"" value=""9""", l_str_var)

        Try
            ' With seccionVariable set to 1, only Compresor C-100 is listed; with 2, only Motor
            ' M-1. The Finally block sets the value back to 0, so the shared base is restored even
            ' when an assertion fails.
            For Each l_str_caso As String() In {({"1", "Compresor C-100"}), ({"2", "Motor M-1"})}
                Sitio.f_str_sql("update gen_config set valor = '" & l_str_caso(0) & "' where config = 'seccionVariable'")
                l_str = f_str_entre(m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1"), "div_variables", "div_gastos")
                Assert.Equal({l_str_caso(1)}, Regex.Matches(l_str, "lbl_nombreEquipo_\d+""[^>]*>([^<]+)<").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray())
            Next
            ' with components only, the motor's reading is stored for the motor
            f_str_abrirOrden()
            ' The $ signs are escaped because the prefix is a pattern: the variable grid is nested
            ' inside each repeater row.
            m_sit.s_guardar(8, f_str_campo("rpt_variables\$ctl\d+\$grd_atributosVariables", "hdd_id", "11", "txt_valorVariables"), "21")
            ' Attribute 11 is stored against equipment 2 for order 1, with a link to the new
            ' report.
            Assert.Equal("2|1", Sitio.f_str_sql("select id_equipo, [id_documento.ot] from equ_equipoAtributo where id_atributo = 11 and equipoAtributo = '21' and id_reporteTecnico > 0"))
            Assert.Contains("<label>Último:</label></td><td>  21 </td>", f_str_entre(m_sit.Abrir(c_str_pagina & "?idot=1"), "div_variables", "div_gastos"))
        Finally
            Sitio.f_str_sql("update gen_config set valor = '0' where config = 'seccionVariable'")
        End Try
    End Sub

    <Fact>
    Public Sub Horometro()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        Dim l_str As String = WebUtility.HtmlDecode(f_str_abrirOrden())
        ' The placeholder shows the last reading, 1250, dated seven days back.
        Assert.Contains("placeholder=""Último horómetro: 1250 | Fecha de lectura: " & Date.Today.AddDays(-7).ToString("dd/MM/yyyy"), l_str)
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_guardar(8, "txt_horometro", ""))
        Assert.Contains("<li>Ingrese la lectura del horómetro y la fecha de inicio.</li>", m_sit.f_str_error())
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_guardar(8, "txt_horometro", "1000"))
        Assert.Contains("<li>El horómetro 1000 es menor que la última lectura (1250 del ", m_sit.f_str_error())
        Assert.Null(m_sit.Redireccion)

        ' The reading 1300.5 is accepted and stored as traceability type 7. Its date is taken from
        ' the report date, yesterday at 08:00.
        m_sit.s_guardar(8, "txt_horometro", "1300.5")
        Assert.Equal("1", Sitio.f_str_sql("select count(*) from equ_trazabilidad where id_equipo = 1 and id_tipoTrazabilidad = 7 and horometro = 1300.5 and id_reporteTecnico > 0"))
        l_str = WebUtility.HtmlDecode(m_sit.Abrir(c_str_pagina & "?idot=1"))
        Assert.Contains("placeholder=""Último horómetro: 1300.5 | Fecha de lectura: " & m_str_ayer & " 08:00:00", l_str)
    End Sub

    <Fact>
    Public Sub HorometroTrasUnCambioDeEstado()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        f_str_abrirOrden()
        ' One save carries a horometer reading and moves both components to state 3.
        m_sit.s_guardar(8, "txt_horometro", "1310", f_str_campo("rpt_componentes", "hd_idEquipo", "1", "drp_equipo_componente"), "3",
                        f_str_campo("rpt_componentes", "hd_idEquipo", "2", "drp_equipo_componente"), "3")
        ' The reading is stored with the report's start time. quote() turns equipment 2's
        ' horometroActual into the text NULL.
        Assert.Equal("1310.0|" & Date.Today.AddDays(-1).ToString("yyyy-MM-dd") & " 08:00:00|NULL", Sitio.f_str_sql(
            "select horometro||'|'||fecha_ff||'|'||(select quote(horometroActual) from equ_equipo where id = 2) from equ_trazabilidad where id_reporteTecnico = @r and id_tipoTrazabilidad = 7;"))
        f_str_abrirOrden()
        ' On a later report, 1305 is refused because 1310 is now the last reading.
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_guardar(10, "txt_horometro", "1305"))
        Assert.Contains("<li>El horómetro 1305 es menor que la última lectura (1310 del ", m_sit.f_str_error())
    End Sub
End Class
