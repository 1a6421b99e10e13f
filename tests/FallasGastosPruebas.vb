' Pruebas de las secciones de fallas y gastos del reporte de servicio (orden 1 de tests/datos.sql).
<Collection("sitio")>
Public Class FallasGastosPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx?idot=1"
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    Private Shared Function f_str_bloque(p_str_pagina As String, p_str_etiqueta As String, p_str_id As String) As String
        Dim l_mt As Match = Regex.Match(p_str_pagina, "<" & p_str_etiqueta & "\b[^>]*\bid=""" & p_str_id & """.*?</" & p_str_etiqueta & ">", RegexOptions.Singleline)
        Assert.True(l_mt.Success, "no " & p_str_id & " in the page")
        Return WebUtility.HtmlDecode(l_mt.Value)
    End Function

    ' Name of the first field matched by the group of p_str_patron in the last page.
    Private Function f_str_nombre(p_str_patron As String) As String
        Dim l_mt As Match = Regex.Match(WebUtility.HtmlDecode(m_sit.Pagina), p_str_patron, RegexOptions.Singleline)
        Assert.True(l_mt.Success, "no field for " & p_str_patron)
        Return l_mt.Groups(1).Value
    End Function

    ' Rows of the site's database as "a|b" lines.
    Private Shared Function f_str_sql(p_str_sql As String) As String
        Dim l_psi As New ProcessStartInfo("sqlite3", """" & Path.Combine(Sitio.Raiz, "src", "App_Data", "samm.db") & """ """ & p_str_sql & """")
        l_psi.UseShellExecute = False
        l_psi.RedirectStandardOutput = True
        Using l_prc As Process = Process.Start(l_psi)
            Dim l_str As String = l_prc.StandardOutput.ReadToEnd()
            l_prc.WaitForExit()
            Return l_str.Trim().Replace(vbCr, "")
        End Using
    End Function

    ' The rest of the report as a technician fills it (an activity ticked, yesterday's times, works text,
    ' hour meter, the required check value, a channel), then Guardar.
    Private Sub s_guardar(p_dic As Dictionary(Of String, String))
        Dim l_str_actividad As String = f_str_nombre("name=""([^""]*chb_actividad)""[^>]*/><label[^>]*>Inspección general<")
        m_sit.Enviar(l_str_actividad, New Dictionary(Of String, String) From {{l_str_actividad, "on"}})
        Dim l_str_ayer As String = Date.Today.AddDays(-1).ToString("dd/MM/yyyy")
        p_dic("txt_inicio") = l_str_ayer : p_dic("txt_horaInicio") = "08:00"
        p_dic("txt_fin") = l_str_ayer : p_dic("txt_horaFin") = "10:00"
        p_dic("txt_trabajos") = "Cambio de filtro y ajuste de válvula"
        p_dic("txt_horometro") = "1300"
        p_dic("drp_canalServicio") = "1"
        p_dic(f_str_nombre("Presión de descarga \(psi\)</span>.*?name=""([^""]*txt_valor)""")) = "100"
        m_sit.Enviar("lnk_guardar", p_dic)
        Assert.Equal(302, m_sit.Estado)
        Assert.Contains("/forms/doc/doc_documento_ot.aspx?id=1", m_sit.Redireccion)
    End Sub

    <Fact>
    Public Sub FallasDelCatalogoConCausasYEfectosSeGuardan()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        Dim l_str As String = m_sit.Abrir(c_str_pagina, "tecnico1")
        Dim l_str_fallas As String = f_str_bloque(l_str, "table", "grd_falla")
        Assert.Equal(1, Regex.Matches(l_str_fallas, ">Sobrecalentamiento<").Count)
        Assert.Equal(1, Regex.Matches(l_str_fallas, ">Fuga de aire<").Count)
        Assert.DoesNotContain("Vibración excesiva", l_str_fallas)

        Dim l_str_falla As String = f_str_nombre("name=""([^""]*cbl_falla)""[^>]*/><label[^>]*>Sobrecalentamiento<")
        l_str = m_sit.Enviar(l_str_falla, New Dictionary(Of String, String) From {{l_str_falla, "on"}})
        l_str_fallas = f_str_bloque(l_str, "table", "grd_falla")
        For Each l_str_texto As String In {"Filtro obstruido", "Falta de lubricación", "Parada del equipo"}
            Assert.Contains(l_str_texto, l_str_fallas)
        Next

        s_guardar(New Dictionary(Of String, String) From {
            {f_str_nombre("name=""([^""]*cbl_falla_causa\$\d+)"" value=""4"""), "4"},
            {f_str_nombre("name=""([^""]*cbl_falla_efecto\$\d+)"" value=""5"""), "5"}})
        Assert.Equal("1|0|0" & vbLf & "1|4|0" & vbLf & "1|0|5",
                     f_str_sql("select f.id_falla, f.id_falla_causa, f.id_falla_efecto from ort_programacion_falla f join ort_reporteTecnico r on r.id = f.id_reporteTecnico where f.[id_documento.ot] = 1 order by f.id"))
    End Sub

    <Fact>
    Public Sub SubcategoriaFiltraYLaGrillaAgregaYQuitaGastos()
        m_sit.NuevaSesion()
        Dim l_str As String = m_sit.Abrir(c_str_pagina, "tecnico1")
        Assert.Contains(">Cinta aislante<", f_str_bloque(l_str, "select", "drp_gastos"))
        Assert.DoesNotContain("Alquiler de andamio", f_str_bloque(l_str, "select", "drp_gastos"))

        l_str = m_sit.Enviar("drp_subCat", New Dictionary(Of String, String) From {{"drp_subCat", "4"}})
        Dim l_str_gastos As String = f_str_bloque(l_str, "select", "drp_gastos")
        Assert.Contains(">Alimentación<", l_str_gastos)
        Assert.Contains(">Hospedaje<", l_str_gastos)
        Assert.DoesNotContain("Cinta aislante", l_str_gastos)

        m_sit.Enviar("drp_gastos", New Dictionary(Of String, String) From {{"drp_gastos", "21-GAS-002"}})
        l_str = m_sit.Enviar("drp_gastos", New Dictionary(Of String, String) From {{"drp_gastos", "20-GAS-001"}})
        Dim l_str_grilla As String = f_str_bloque(l_str, "table", "grd_gastos")
        Assert.Matches("(?s)>Hospedaje<.*value=""0"".*value=""80000"".*>Alimentación<.*value=""0"".*value=""25000""", l_str_grilla)

        l_str = m_sit.Enviar(f_str_nombre("name=""([^""]*imb_eliminar)"""))
        l_str_grilla = f_str_bloque(l_str, "table", "grd_gastos")
        Assert.DoesNotContain("Hospedaje", l_str_grilla)
        Assert.Contains(">Alimentación<", l_str_grilla)
    End Sub

    <Fact>
    Public Sub GuardarCreaElGastoConSusDetalles()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        m_sit.Enviar("drp_gastos", New Dictionary(Of String, String) From {{"drp_gastos", "21-GAS-002"}})
        m_sit.Enviar("drp_gastos", New Dictionary(Of String, String) From {{"drp_gastos", "20-GAS-001"}})
        Dim l_arr_filas As String() = Regex.Matches(m_sit.Pagina, "name=""([^""]*)\$txt_cantidad""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal(2, l_arr_filas.Length)
        s_guardar(New Dictionary(Of String, String) From {
            {l_arr_filas(0) & "$txt_gastoDescripcion", "Noche en hotel"}, {l_arr_filas(0) & "$txt_cantidad", "1"},
            {l_arr_filas(1) & "$txt_gastoDescripcion", "Almuerzo"}, {l_arr_filas(1) & "$txt_cantidad", "2"}, {l_arr_filas(1) & "$txt_valor", "30000"}})

        Dim l_str_ayer As String = Date.Today.AddDays(-1).ToString("yyyy-MM-dd")
        Assert.Equal("42|NUE|Cambio de filtro y ajuste de válvula|OT-1001|1",
                     f_str_sql("select g.numero, e.codigo, g.concepto, g.gasto, count(r.id) from gas_gasto g join doc_estadoTipoDocumento e on e.id = g.id_estadoTipoDocumento left join ort_reporteTecnico r on r.id_gasto = g.id where g.id <> 900"))
        Assert.Equal("21|80000.0|1.0|Noche en hotel|" & l_str_ayer & " 08:00:00|1" & vbLf & "20|30000.0|2.0|Almuerzo|" & l_str_ayer & " 08:00:00|1",
                     f_str_sql("select d.id_catalogo, d.valor, d.cantidad, d.detalleGasto, d.fecha_ff, o.[id_documento.ot] from gas_detalleGasto d join gas_gasto g on g.id = d.id_gasto and g.numero = 42 join [gas_documento.ot_detalleGasto] o on o.id_detalleGasto = d.id order by d.id"))
    End Sub
End Class
