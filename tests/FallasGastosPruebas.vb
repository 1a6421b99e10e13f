' Pruebas de las secciones de fallas y gastos del reporte de servicio (orden 1 de tests/datos.sql).
<Collection("sitio")>
Public Class FallasGastosPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx?idot=1"
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ''' <summary>
    ''' The failures are read from order 1's catalog. The test then checks the causes and effects of
    ''' one of them and saves them.
    ''' </summary>
    <Fact>
    Public Sub FallasDelCatalogoConCausasYEfectosSeGuardan()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        Dim l_str_fallas As String = m_sit.f_str_bloque("table", "grd_falla")
        ' Each catalog failure is listed once, and Vibración excesiva is not listed for this
        ' equipment.
        Assert.Equal(1, Regex.Matches(l_str_fallas, ">Sobrecalentamiento<").Count)
        Assert.Equal(1, Regex.Matches(l_str_fallas, ">Fuga de aire<").Count)
        Assert.DoesNotContain("Vibración excesiva", l_str_fallas)

        ' Checking Sobrecalentamiento shows its causes and its effect in the grid.
        m_sit.f_str_marcar("Sobrecalentamiento")
        l_str_fallas = m_sit.f_str_bloque("table", "grd_falla")
        For Each l_str_texto As String In {"Filtro obstruido", "Falta de lubricación", "Parada del equipo"}
            Assert.Contains(l_str_texto, l_str_fallas)
        Next

        ' f_str_nombre finds the checkbox whose value is 4 (a cause) and the one whose value is 5
        ' (an effect). Posting those values checks them.
        m_sit.s_guardar(8, m_sit.f_str_nombre("name=""([^""]*cbl_falla_causa\$\d+)"" value=""4"""), "4",
                        m_sit.f_str_nombre("name=""([^""]*cbl_falla_efecto\$\d+)"" value=""5"""), "5")
        ' Three rows are stored: the failure alone, the failure with cause 4, and the failure with
        ' effect 5. Each cause and each effect gets its own row.
        Assert.Equal("1|0|0" & vbLf & "1|4|0" & vbLf & "1|0|5",
                     Sitio.f_str_sql("select f.id_falla, f.id_falla_causa, f.id_falla_efecto from ort_programacion_falla f join ort_reporteTecnico r on r.id = f.id_reporteTecnico where f.[id_documento.ot] = 1 order by f.id"))
    End Sub

    <Fact>
    Public Sub SubcategoriaFiltraYLaGrillaAgregaYQuitaGastos()
        ' This test does not rebuild the base, because it only changes the page and never saves.
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        Assert.Contains(">Cinta aislante<", m_sit.f_str_bloque("select", "drp_gastos"))
        Assert.DoesNotContain("Alquiler de andamio", m_sit.f_str_bloque("select", "drp_gastos"))

        ' Choosing subcategory 4 narrows the expense list to its items.
        m_sit.Enviar("drp_subCat", Sitio.f_dic("drp_subCat", "4"))
        Dim l_str_gastos As String = m_sit.f_str_bloque("select", "drp_gastos")
        Assert.Contains(">Alimentación<", l_str_gastos)
        Assert.Contains(">Hospedaje<", l_str_gastos)
        Assert.DoesNotContain("Cinta aislante", l_str_gastos)

        ' Expense values have the form "id-code". Hospedaje is added first and Alimentación
        ' second; each new row gets quantity 0 and its catalog price.
        m_sit.Enviar("drp_gastos", Sitio.f_dic("drp_gastos", "21-GAS-002"))
        m_sit.Enviar("drp_gastos", Sitio.f_dic("drp_gastos", "20-GAS-001"))
        Dim l_str_grilla As String = m_sit.f_str_bloque("table", "grd_gastos")
        Assert.Matches("(?s)>Hospedaje<.*value=""0"".*value=""80000"".*>Alimentación<.*value=""0"".*value=""25000""", l_str_grilla)

        ' The first imb_eliminar in the page belongs to the first row, Hospedaje.
        m_sit.Enviar(m_sit.f_str_nombre("name=""([^""]*imb_eliminar)"""))
        l_str_grilla = m_sit.f_str_bloque("table", "grd_gastos")
        Assert.DoesNotContain("Hospedaje", l_str_grilla)
        Assert.Contains(">Alimentación<", l_str_grilla)
    End Sub

    <Fact>
    Public Sub GuardarCreaElGastoConSusDetalles()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        m_sit.Enviar("drp_gastos", Sitio.f_dic("drp_gastos", "21-GAS-002"))
        m_sit.Enviar("drp_gastos", Sitio.f_dic("drp_gastos", "20-GAS-001"))
        ' Each match gives one grid row's name prefix, which is used to build that row's field
        ' names.
        Dim l_arr_filas As String() = Regex.Matches(m_sit.Pagina, "name=""([^""]*)\$txt_cantidad""").Cast(Of Match)().Select(Function(m) m.Groups(1).Value).ToArray()
        Assert.Equal(2, l_arr_filas.Length)
        ' The first row keeps its catalog value of 80000; the second replaces its value with
        ' 30000.
        m_sit.s_guardar(8, l_arr_filas(0) & "$txt_gastoDescripcion", "Noche en hotel", l_arr_filas(0) & "$txt_cantidad", "1",
                        l_arr_filas(1) & "$txt_gastoDescripcion", "Almuerzo", l_arr_filas(1) & "$txt_cantidad", "2", l_arr_filas(1) & "$txt_valor", "30000")

        Dim l_str_ayer As String = Date.Today.AddDays(-1).ToString("yyyy-MM-dd")
        ' Exactly one expense exists besides seeded expense 900. It has number 42 and state NUE,
        ' its concept is the report's work text, it carries the order code, and one report points
        ' to it.
        Assert.Equal("42|NUE|Se cambió el aceite|OT-1001|1",
                     Sitio.f_str_sql("select g.numero, e.codigo, g.concepto, g.gasto, count(r.id) from gas_gasto g join doc_estadoTipoDocumento e on e.id = g.id_estadoTipoDocumento left join ort_reporteTecnico r on r.id_gasto = g.id where g.id <> 900"))
        ' The details come back in id order. Each is dated at the report date, yesterday at 08:00,
        ' and is linked to order 1.
        Assert.Equal("21|80000.0|1.0|Noche en hotel|" & l_str_ayer & " 08:00:00|1" & vbLf & "20|30000.0|2.0|Almuerzo|" & l_str_ayer & " 08:00:00|1",
                     Sitio.f_str_sql("select d.id_catalogo, d.valor, d.cantidad, d.detalleGasto, d.fecha_ff, o.[id_documento.ot] from gas_detalleGasto d join gas_gasto g on g.id = d.id_gasto and g.numero = 42 join [gas_documento.ot_detalleGasto] o on o.id_detalleGasto = d.id order by d.id"))
    End Sub
End Class
