' Pruebas de los técnicos del reporte y del reporte abierto desde una programación.
<Collection("sitio")>
Public Class TecnicosPruebas
    ''' <summary>
    ''' Every test opens this page and appends a query such as idot, prog or idProgramacion to pick
    ''' the order or the programación.
    ''' </summary>
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    ''' <summary>
    ''' The site client comes from the "sitio" collection fixture, and its current page HTML is what
    ''' the helper functions below parse.
    ''' </summary>
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ' Los nombres de las filas de grd_tecnicos.
    Private Function f_str_tecnicos() As String
        ' Collects the text of each cell in the grd_tecnicos block that holds no nested tag, in
        ' page order, and joins them with commas. Cells that wrap links or inputs are skipped, and
        ' an empty grid gives "".
        Return String.Join(",", Regex.Matches(m_sit.f_str_bloque("table", "grd_tecnicos"), "<td>([^<]+)</td>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    ' Los textos de las opciones de drp_tecnicos, sin la primera.
    Private Function f_str_opciones() As String
        ' Only options whose value starts with neither 0 nor a quote are kept, so a placeholder
        ' valued 0 or an empty value drops out, while value="tecnico2|2" passes.
        Return String.Join(",", Regex.Matches(m_sit.f_str_bloque("select", "drp_tecnicos"), "<option[^>]*value=""[^0""][^""]*""[^>]*>([^<]+)</option>").Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Function

    Private Function f_bol_grupo() As Boolean
        ' The pattern expects id="chb_grupo" before checked="checked" in the same tag, so a box
        ' rendered with the attributes the other way round would read as unchecked.
        Return Regex.IsMatch(m_sit.Pagina, "<input id=""chb_grupo""[^>]*checked=""checked""")
    End Function

    Private Function f_str_valor(p_str_id As String) As String
        ' Matches the first input whose value attribute comes before the given id. A missing input
        ' gives "" because an unmatched group's Value is empty, and entities such as &#233; are
        ' decoded back to text.
        Return WebUtility.HtmlDecode(Regex.Match(m_sit.Pagina, "<input[^>]*\bvalue=""([^""]*)""[^>]*\bid=""" & p_str_id & """").Groups(1).Value)
    End Function

    <Fact>
    Public Sub AbrirLaOrdenListaLosProgramadosDelDiaOElUsuario()
        ' Resetting the data and the session makes each test independent of saved state, such as
        ' the group choice that otherwise outlives a session.
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico2")
        Assert.Equal("Carlos Pérez", f_str_tecnicos())
        m_sit.Abrir(c_str_pagina & "?idot=500", "tecnico2")
        Assert.Equal("Ana Gómez", f_str_tecnicos())
        m_sit.Abrir(c_str_pagina & "?idot=0")
        Assert.Equal("Ana Gómez", f_str_tecnicos())
    End Sub

    <Fact>
    Public Sub ElegirUnTecnicoLoAgregaUnaVezYQuitarloLoSaca()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        ' The posted value uses the same "usuario|id" form as the list's option values.
        m_sit.Enviar("drp_tecnicos", Sitio.f_dic("drp_tecnicos", "tecnico2|2"))
        Assert.Equal("Carlos Pérez,Ana Gómez", f_str_tecnicos())
        ' the order's row is "usuario|id" like the list's value, so picking it again adds nothing
        m_sit.Enviar("drp_tecnicos", Sitio.f_dic("drp_tecnicos", "tecnico1|1"))
        Assert.Equal("Carlos Pérez,Ana Gómez", f_str_tecnicos())
        ' ctl02 names the first data row of the grid, so this removes Carlos Pérez, the row that
        ' came from the order.
        m_sit.Enviar("grd_tecnicos$ctl02$lnk_eliminarTecnico")
        Assert.Equal("Ana Gómez", f_str_tecnicos())
    End Sub

    <Fact>
    Public Sub ElGrupoFiltraLaListaYVuelveEnLaSiguienteApertura()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico2")
        Assert.False(f_bol_grupo())
        ' Posting "on" checks the box, and posting Nothing later unchecks it, as a cleared
        ' checkbox sends no value.
        m_sit.Enviar("chb_grupo", Sitio.f_dic("chb_grupo", "on"))
        Assert.Equal("Carlos Pérez,Ana Gómez", f_str_opciones())
        ' The group choice is expected to survive a new session, both when opening from
        ' programación 500 and when opening an order afterwards.
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idProgramacion=500", "tecnico2")
        Assert.True(f_bol_grupo())
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico2")
        Assert.True(f_bol_grupo())
        Assert.Equal("Carlos Pérez,Ana Gómez", f_str_opciones())
        m_sit.Enviar("chb_grupo", Sitio.f_dic("chb_grupo", Nothing))
        ' Without the group the list holds more technicians after these three, so only its start
        ' is compared.
        Assert.StartsWith("Carlos Pérez,Ana Gómez,Luis Contreras,", f_str_opciones())
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico2")
        Assert.False(f_bol_grupo())
        ' a contractor sees only the contacts of its provider, with or without its group
        m_sit.Abrir(c_str_pagina & "?idot=1", "contratista1")
        m_sit.Enviar("chb_grupo", Sitio.f_dic("chb_grupo", "on"))
        Assert.Equal("Luis Contreras", f_str_opciones())
        m_sit.Enviar("chb_grupo", Sitio.f_dic("chb_grupo", Nothing))
        Assert.Equal("Luis Contreras", f_str_opciones())
    End Sub

    <Fact>
    Public Sub CambiarElInicioCargaLosProgramadosDeEseDia()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        ' The end date sent is earlier than the new start, and the assertion two lines down shows
        ' it raised to the start date.
        m_sit.Enviar("txt_inicio", Sitio.f_dic("txt_inicio", "15/01/2030", "txt_fin", "01/01/2030"))
        Assert.Equal("Ana Gómez", f_str_tecnicos())
        Assert.Equal("15/01/2030", f_str_valor("txt_fin"))
        ' nobody scheduled that day: the order's assignee
        m_sit.Enviar("txt_inicio", Sitio.f_dic("txt_inicio", "16/01/2030"))
        Assert.Equal("Carlos Pérez", f_str_tecnicos())
        Assert.Equal("16/01/2030", f_str_valor("txt_fin"))
    End Sub

    <Fact>
    Public Sub ProgramacionesSinActividadNiComentarioYPrimerInicioEscrito()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' the order's own visit plans no activity, and its comment is NULL
        Sitio.f_str_sql("update ort_programacion set comentario = NULL where id = 1;")
        m_sit.Abrir(c_str_pagina & "?idot=1&prog=1", "tecnico1")
        Assert.Equal("Carlos Pérez", f_str_tecnicos())
        ' the time of a saved report is a schedule without comment
        m_sit.s_guardar(8)
        ' The highest ort_programacion id is taken as the row the save just created, and its start
        ' is expected as yesterday at 08:00.
        m_sit.Abrir(c_str_pagina & "?idot=1&prog=" & Sitio.f_str_sql("select max(id) from ort_programacion;"))
        Assert.Equal({Date.Today.AddDays(-1).ToString("dd/MM/yyyy"), "08:00"}, {f_str_valor("txt_inicio"), f_str_valor("txt_horaInicio")})
        ' a new report: the first start typed lists that day's schedules
        m_sit.Abrir(c_str_pagina & "?idot=1")
        m_sit.Enviar("txt_inicio", Sitio.f_dic("txt_inicio", "15/01/2030"))
        Assert.Equal("Ana Gómez", f_str_tecnicos())
    End Sub

    <Fact>
    Public Sub AbrirDesdeUnaProgramacion()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idProgramacion=500", "tecnico1")
        Assert.Equal({"15/01/2030", "08:00", "15/01/2030", "10:00"}, {f_str_valor("txt_inicio"), f_str_valor("txt_horaInicio"), f_str_valor("txt_fin"), f_str_valor("txt_horaFin")})
        Assert.Contains("Visita correctiva Cambiar el aceite y la válvula", m_sit.f_str_bloque("textarea", "txt_trabajos"))
        Assert.Contains(">Visita fija</label>", m_sit.f_str_bloque("table", "grd_actividadesReportes"))
        Assert.Equal("Ana Gómez", f_str_tecnicos())
        ' A report opened from a programación renders no div_chequeo section.
        Assert.DoesNotContain("id=""div_chequeo""", m_sit.Pagina)

        ' The same programación reached through the order with prog gives the same technician.
        m_sit.Abrir(c_str_pagina & "?idot=1&prog=500", "tecnico1")
        Assert.Equal("Ana Gómez", f_str_tecnicos())
        Dim l_str_actividades As String = m_sit.f_str_bloque("table", "grd_actividadesReportes")
        For Each l_str_actividad As String In {"Cambio de aceite", "Reparación de válvula"}
            ' Each planned activity must be checked in the activity grid and listed in
            ' grd_tiempos.
            Assert.Matches("checked=""checked""[^>]*/><label[^>]*>" & l_str_actividad & "<", l_str_actividades)
            Assert.Contains(">" & l_str_actividad & "</span>", m_sit.f_str_bloque("table", "grd_tiempos"))
        Next
        ' An activity the programación does not plan stays unchecked.
        Assert.DoesNotMatch("checked=""checked""[^>]*/><label[^>]*>Inspección general<", l_str_actividades)
    End Sub
End Class
