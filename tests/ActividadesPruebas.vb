' Pruebas de las actividades del reporte y sus tiempos (grd_actividadesReportes, búsqueda, grd_tiempos, temparios).
<Collection("sitio")>
Public Class ActividadesPruebas
    ''' <summary>
    ''' Every test opens this page with an idot query parameter that picks the work order.
    ''' </summary>
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    ''' <summary>
    ''' xUnit injects the Sitio shared by the "sitio" collection, so one instance and its state
    ''' serve every test in the collection, and those tests do not run in parallel.
    ''' </summary>
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    Private Function f_str_abrir(p_int_ot As Integer) As String
        ' A new session before each open keeps one test's postbacks and stored choices from
        ' leaking into the next; the page is always opened as tecnico1.
        m_sit.NuevaSesion()
        Dim l_str As String = m_sit.Abrir(c_str_pagina & "?idot=" & p_int_ot, "tecnico1")
        Assert.Equal(200, m_sit.Estado)
        Return l_str
    End Function

    ' Filas de grd_tiempos: "actividad inicio fin duración".
    Private Function f_lst_tiempos() As List(Of String)
        Dim l_lst As New List(Of String)
        ' Each grid row with an lbl_actividad span yields its label followed by the values of its
        ' text inputs; Singleline lets .*? cross line breaks up to that row's </tr>, so a row with
        ' 08:00, 12:00 and 4 gives "Inspección general 08:00 12:00 4".
        For Each l_mt As Match In Regex.Matches(m_sit.f_str_bloque("table", "grd_tiempos", False), "lbl_actividad[^>]*>([^<]*)</span>(.*?)</tr>", RegexOptions.Singleline)
            l_lst.Add(l_mt.Groups(1).Value & String.Concat(Regex.Matches(l_mt.Groups(2).Value, "type=""text"" value=""([^""]*)""").Cast(Of Match)().Select(Function(v) " " & v.Groups(1).Value)))
        Next
        Return l_lst
    End Function

    Private Function f_lst_nombres() As List(Of String)
        ' The last three space-separated values are dropped, so "Cambio de aceite 10:00 12:00 2"
        ' becomes "Cambio de aceite".
        Return f_lst_tiempos().Select(Function(f) Regex.Replace(f, " \S+ \S+ \S+$", "")).ToList()
    End Function

    Private Function f_str_mensaje() As String
        ' Tags are stripped and the text trimmed, so messages can be compared as plain strings.
        Return Regex.Replace(m_sit.f_str_bloque("div", "lbl_tiemposMsg"), "<[^>]*>", "").Trim()
    End Function

    Private Sub s_fechas()
        ' The window is 08:00 to 12:00 on one day; the assertions show these 4 hours split evenly
        ' across the chosen activities, 2 each for two.
        m_sit.Enviar("txt_fin", Sitio.f_dic("txt_inicio", "15/12/2025", "txt_horaInicio", "08:00", "txt_fin", "15/12/2025", "txt_horaFin", "12:00"))
    End Sub

    <Fact>
    Public Sub ListaDeActividadesSegunLaOrden()
        f_str_abrir(1)
        Dim l_str_grilla As String = m_sit.f_str_bloque("table", "grd_actividadesReportes")
        ' Preventivo and Correctivo render disabled, Correctivo inside a bold cell, while
        ' Inspección general stays enabled and is listed after Preventivo.
        Assert.Matches("disabled=""disabled""[^>]*/><label[^>]*>Preventivo</label>", l_str_grilla)
        Assert.Matches("font-weight: bold[^>]*><input[^>]*disabled=""disabled""[^>]*/><label[^>]*>Correctivo</label>", l_str_grilla)
        Assert.DoesNotContain("disabled", m_sit.f_str_casilla("Inspección general"))
        Assert.True(l_str_grilla.IndexOf(">Preventivo<") < l_str_grilla.IndexOf(">Inspección general<"))
        Assert.DoesNotContain("id=""txt_actividades""", m_sit.Pagina)

        f_str_abrir(600)
        ' Order 600 has no activity grid, so the page offers the txt_actividades search box and a
        ' message pointing to it instead.
        Assert.Equal("", m_sit.f_str_bloque("table", "grd_actividadesReportes", False))
        Assert.Contains("id=""txt_actividades""", m_sit.Pagina)
        Assert.Contains("búsquelas en el campo de actividades", f_str_mensaje())

        f_str_abrir(601)
        Assert.Equal("La orden de trabajo no tiene actividades para reportar.", f_str_mensaje())
    End Sub

    <Fact>
    Public Sub MarcarYDesmarcarActividades()
        f_str_abrir(1)
        s_fechas()
        m_sit.f_str_marcar("Inspección general")
        ' A single chosen activity takes the whole 4-hour window.
        Assert.Equal({"Inspección general 08:00 12:00 4"}, f_lst_tiempos())
        m_sit.Enviar("cbl_selecTodo", Sitio.f_dic("cbl_selecTodo", "on"))
        Assert.Equal({"Inspección general", "Reparación de válvula", "Cambio de aceite"}, f_lst_nombres())
        m_sit.f_str_marcar("Cambio de aceite", False)
        Assert.Equal({"Inspección general", "Reparación de válvula"}, f_lst_nombres())
        ' In GridView naming ctl01 is the header and ctl02 the first data row, so ctl03 removes
        ' the second row, Reparación de válvula; the remaining activity gets the full 4 hours back
        ' and its box is unticked.
        m_sit.Enviar("grd_tiempos$ctl03$imb_eliminar")
        Assert.Equal({"Inspección general 08:00 12:00 4"}, f_lst_tiempos())
        Assert.DoesNotContain("checked", m_sit.f_str_casilla("Reparación de válvula"))

        ' todo el catálogo: lo ya elegido sigue marcado; al volver, la grilla lo marca y nada se pierde
        m_sit.Enviar("cbl_mostrarTodo", Sitio.f_dic("cbl_mostrarTodo", "on"))
        Assert.Contains("checked", m_sit.f_str_casilla("Inspección general"))
        m_sit.f_str_marcar("Visita fija")
        ' With two activities the window splits 2 and 2: 08:00 to 10:00 and 10:00 to 12:00.
        Assert.Equal({"Inspección general 08:00 10:00 2", "Visita fija 10:00 12:00 2"}, f_lst_tiempos())
        m_sit.Enviar("cbl_mostrarTodo", Sitio.f_dic("cbl_mostrarTodo", Nothing))
        Assert.Contains("checked", m_sit.f_str_casilla("Inspección general"))
        m_sit.f_str_marcar("Cambio de aceite")
        Assert.Equal({"Inspección general", "Visita fija", "Cambio de aceite"}, f_lst_nombres())
    End Sub

    <Fact>
    Public Sub MarcarEnTodoElCatalogoConservaLoElegido()
        f_str_abrir(1)
        s_fechas()
        m_sit.Enviar("cbl_mostrarTodo", Sitio.f_dic("cbl_mostrarTodo", "on"))
        m_sit.f_str_marcar("Visita fija")
        m_sit.f_str_marcar("Cambio de aceite")
        ' Row ctl02 gets a duration of 3, so Visita fija runs 08:00 to 11:00 and Cambio de aceite
        ' keeps the remaining hour; Inspección general, added afterwards, gets 12:00 to 12:00 and
        ' 0 rather than a share.
        m_sit.Enviar("grd_tiempos$ctl02$btn_actualizarTiempo", Sitio.f_dic("grd_tiempos$ctl02$txt_duracion", "3"))
        m_sit.f_str_marcar("Inspección general")
        Assert.Equal({"Visita fija 08:00 11:00 3", "Cambio de aceite 11:00 12:00 1", "Inspección general 12:00 12:00 0"}, f_lst_tiempos())
        m_sit.f_str_marcar("Cambio de aceite", False)
        ' Removing the middle row does not move the others: Visita fija stays at 08:00 to 11:00
        ' and Inspección general at 12:00.
        Assert.Equal({"Visita fija 08:00 11:00 3", "Inspección general 12:00 12:00 0"}, f_lst_tiempos())
        ' chosen first in the whole catalog, then in the grid with its quantity
        f_str_abrir(1100)
        s_fechas()
        m_sit.Enviar("cbl_mostrarTodo", Sitio.f_dic("cbl_mostrarTodo", "on"))
        m_sit.f_str_marcar("Visita fija")
        m_sit.Enviar("cbl_mostrarTodo", Sitio.f_dic("cbl_mostrarTodo", Nothing))
        ' The extra field posts a quantity of 1.5 for the first grid row along with the tick.
        m_sit.f_str_marcar("Cambio de aceite", True, Sitio.f_dic("grd_actividadesReportes$ctl02$txt_tiempo", "1.5"))
        Assert.Equal({"Visita fija", "Cambio de aceite"}, f_lst_nombres())
    End Sub

    <Fact>
    Public Sub AgregarDesdeLaBusqueda()
        f_str_abrir(600)
        s_fechas()
        Assert.Contains("autocompletarControl('txt_actividades'", m_sit.Pagina)
        ' LUB-3 is sent twice, yet only two rows result, so a repeated search pick does not add a
        ' second row; each row gets 2 of the 4 hours.
        For Each l_str_valor As String In {"LUB-3|actividadesReporteUnificado|Lubricar punto 3", "LUB-5|actividadesReporteUnificado|Lubricar punto 5", "LUB-3|actividadesReporteUnificado|Lubricar punto 3"}
            m_sit.Enviar("hActividad", Sitio.f_dic("hActividad", l_str_valor))
        Next
        Assert.Equal({"Lubricar punto 3 08:00 10:00 2", "Lubricar punto 5 10:00 12:00 2"}, f_lst_tiempos())
        m_sit.Enviar("grd_tiempos$ctl02$imb_eliminar")
        ' Deleting the first row gives the remaining activity the whole window from 08:00.
        Assert.Equal({"Lubricar punto 5 08:00 12:00 4"}, f_lst_tiempos())
    End Sub

    <Fact>
    Public Sub TiemposDeLasActividades()
        f_str_abrir(1)
        m_sit.f_str_marcar("Inspección general")
        m_sit.f_str_marcar("Cambio de aceite")
        ' Without dates no time rows are built and the page asks for them.
        Assert.Equal("No se pudo calcular la duración: ingrese la fecha y hora de inicio y de fin.", f_str_mensaje())
        Assert.Empty(f_lst_tiempos())
        s_fechas()
        Assert.Equal({"Inspección general 08:00 10:00 2", "Cambio de aceite 10:00 12:00 2"}, f_lst_tiempos())
        m_sit.Enviar("grd_tiempos$ctl02$btn_actualizarTiempo", Sitio.f_dic("grd_tiempos$ctl02$txt_duracion", "3"))
        ' A duration of 3 on the first row moves the second row's start to 11:00, leaving it 1
        ' hour with the end still at 12:00.
        Assert.Equal({"Inspección general 08:00 11:00 3", "Cambio de aceite 11:00 12:00 1"}, f_lst_tiempos())
        m_sit.Enviar("grd_tiempos$ctl03$btn_actualizarTiempo", Sitio.f_dic("grd_tiempos$ctl03$txt_horaFinActividad", "10:00"))
        ' Setting the second row's end to 10:00, before its 11:00 start, is refused with this
        ' message.
        Assert.Equal("Este cambio es ilogico", f_str_mensaje())
        m_sit.Enviar("imb_actualizar", Sitio.f_dic("grd_tiempos$ctl02$txt_duracion", "-1"))
        Assert.Equal("La duración de una actividad no puede ser negativa.", f_str_mensaje())
        ' The rejected negative duration leaves the earlier times unchanged.
        Assert.Equal({"Inspección general 08:00 11:00 3", "Cambio de aceite 11:00 12:00 1"}, f_lst_tiempos())
        ' an emptied duration is no edit; without a start time nothing is computed
        m_sit.Enviar("imb_actualizar", Sitio.f_dic("grd_tiempos$ctl02$txt_duracion", ""))
        Assert.Equal({"Inspección general 08:00 11:00 3", "Cambio de aceite 11:00 12:00 1"}, f_lst_tiempos())
        ' Clearing the start time brings back the same message shown before any dates were
        ' entered.
        m_sit.Enviar("imb_actualizar", Sitio.f_dic("txt_horaInicio", ""))
        Assert.Equal("No se pudo calcular la duración: ingrese la fecha y hora de inicio y de fin.", f_str_mensaje())
    End Sub

    <Fact>
    Public Sub TempariosDeLaOrden()
        f_str_abrir(1)
        ' The order's first tempario, at index 0, shows its name and 2 hours in the side menu.
        Assert.Matches("<label id=""lbl_tempario_ot_0""[^>]*>Preventivo compresor: 2 h</label>", m_sit.f_str_bloque("div", "div_menu"))
    End Sub
End Class
