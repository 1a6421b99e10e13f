' Guardar, firmar y cancelar el reporte desde la página, sobre los datos de ejemplo (tests/datos.sql).
<Collection("sitio")>
Public Class GuardarPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    Private ReadOnly m_sit As Sitio
    ''' <summary>
    ''' Yesterday's date, used as the report date in every post.
    ''' </summary>
    Private ReadOnly m_str_ayer As String = Date.Today.AddDays(-1).ToString("dd/MM/yyyy")

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ' Abre la página y marca la actividad "Cambio de aceite" con las fechas del reporte.
    Private Sub s_abrir(p_str_url As String, p_str_desde As String, p_str_hasta As String, ParamArray p_str() As String)
        m_sit.Abrir(c_str_pagina & p_str_url, "tecnico1")
        m_sit.f_str_marcar("Cambio de aceite", True, m_sit.f_dic_reporte(m_str_ayer, p_str_desde, p_str_hasta, p_str))
    End Sub

    <Fact>
    Public Sub GuardarUnReporteCompleto()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' Order 1100 is opened with 1.5 hours entered for the first activity row.
        s_abrir("?idot=1100", "08:00", "09:00", "grd_actividadesReportes$ctl02$txt_tiempo", "1.5")
        ' Adding tecnico2 posts the report fields again so that they survive the postback.
        m_sit.Enviar("drp_tecnicos", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00", "drp_tecnicos", "tecnico2|2"))
        ' the stored value numbered like the equipment belongs to a checklist
        Sitio.f_str_sql("update equ_equipoAtributo set id_pruebaCheckList = 1 where id = 1;")
        ' The save sends the commitment and recommendation reminders, checks the
        ' Sobrecalentamiento failure and enters 70 for variable 9.
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00", "chb_recordarCompromiso", "on", "txt_compromisos", "Volver el lunes",
            "chb_recordarRecomendaciones", "on", "txt_recomendaciones", "Cambiar filtros", m_sit.f_str_nombre("name=""([^""]+)""[^>]*/><label for=""[^""]+"">Sobrecalentamiento</label>"), "on",
            m_sit.f_str_nombre("name=""(rpt_variables[^""]*\$)hdd_id""[^>]*value=""9""") & "txt_valorVariables", "70"))
        ' A successful save redirects to the form of order 1100.
        Assert.EndsWith("/forms/doc/doc_documento_ot.aspx?id=1100", m_sit.Redireccion)
        ' reporte, programación por técnico, tiempos, chequeo, variable, falla, horómetro, recordatorios, cantidad auxiliar
        Assert.Equal("Se cambió el aceite|Volver el lunes|1" & vbLf & "1,2" & vbLf & "2:1.0" & vbLf & "2:100,9:70" & vbLf & "0" & vbLf & "1|1300.0" & vbLf &
                     "Compromisos:Volver el lunes,Recomendaciones:Cambiar filtros" & vbLf & "1.0|1.5", Sitio.f_str_sql(
            "select trabajos||'|'||compromisos||'|'||id_canalAtencion from ort_reporteTecnico where id=@r;" &
            "select group_concat(id_usuario) from ort_programacion where id_reporteTecnico=@r;" &
            "select group_concat([id_catalogo.actividad]||':'||duracion) from ort_programacion where id_programacion in (select id from ort_programacion where id_reporteTecnico=@r);" &
            "select group_concat(id_atributo||':'||equipoAtributo) from equ_equipoAtributo where id_atributo in (2,9) and id_reporteTecnico=@r;" &
            "select ifnull(id_pruebaCheckList, 0) from equ_equipoAtributo where id_atributo = 9 and id_reporteTecnico=@r;" &
            "select (select group_concat(id_falla) from ort_programacion_falla where id_reporteTecnico=@r)||'|'||horometro from equ_trazabilidad where id_reporteTecnico=@r;" &
            "select group_concat(documentoComentario||':'||comentario) from doc_documentoComentario where id_documento=1100;" &
            "select cantidadEjecutado||'|'||cantAuxiliar from doc_itemDocumento where id=1100;"))
    End Sub

    ' Largo del estado de vista de la última página.
    Private Function f_int_estadoVista() As Integer
        ' This returns the length of the captured __VIEWSTATE value, or 0 if the page has none.
        Return Regex.Match(m_sit.Pagina, "name=""__VIEWSTATE""[^>]*value=""([^""]*)""").Groups(1).Length
    End Function

    <Fact>
    Public Sub MuchasIdasYVueltasYLuegoGuardar()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        m_sit.f_str_marcar("Cambio de aceite")
        Dim l_int_estado As Integer = f_int_estadoVista()
        ' The activity is toggled 25 times. Afterwards the view state must stay at most 1.5 times
        ' its size after the first mark, using integer division: a start of 4000 characters allows
        ' 6000.
        For l_int As Integer = 1 To 25
            m_sit.f_str_marcar("Cambio de aceite", l_int Mod 2 = 0)
        Next
        Assert.InRange(f_int_estadoVista(), 1, l_int_estado * 3 \ 2)
        m_sit.s_guardar(8)
    End Sub

    <Fact>
    Public Sub GuardarSeDetieneConSuMensaje()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1&type=mob", "tecnico1")
        ' An empty post reports both missing dates and missing activities at once.
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte("", "", ""))
        Assert.Contains("Seleccione la fecha y hora de inicio y de fin.", m_sit.f_str_error())
        Assert.Contains("Seleccione al menos una actividad.", m_sit.f_str_error())
        s_abrir("?idot=1&type=mob", "08:00", "09:00")
        ' Each case lists the date, start, end, extra name/value pairs and, last, the expected
        ' message.
        For Each l_str() As String In {({m_str_ayer, "08:00", "09:00", "txt_trabajos", "", "Describa los trabajos realizados."}),
                                       ({Date.Today.AddDays(1).ToString("dd/MM/yyyy"), "08:00", "09:00", "Las fechas del reporte no pueden ser futuras."}),
                                       ({m_str_ayer, "08:00", "07:00", "La fecha de fin no puede ser anterior a la fecha de inicio."}),
                                       ({m_str_ayer, "08:00", "09:00", "drp_canalServicio", "0", "Seleccione el canal de servicio."}),
                                       ({m_str_ayer, "08:00", "09:00", "grd_tiempos$ctl02$txt_duracion", "0.5", "no suman el tiempo total. Diferencia: 0.5 hrs."}),
                                       ({m_str_ayer, "08:00", "09:00", "grd_tiempos$ctl02$txt_duracion", "", "no suman el tiempo total. Diferencia: 1 hrs."}),
                                       ({"10/03/2025", "15:00", "16:00", "El técnico ya tiene una programación que se cruza"})}
            ' Elements 3 through Length-2 are the pairs. The six-element first case passes
            ' txt_trabajos with an empty value, and the four-element cases pass none.
            m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(l_str(0), l_str(1), l_str(2), l_str.Skip(3).Take(l_str.Length - 4).ToArray()))
            Assert.Contains(l_str(l_str.Length - 1), m_sit.f_str_error())
        Next
        ' el diagnóstico es obligatorio cuando la columna lo es
        Sitio.f_str_sql("pragma writable_schema=1; update sqlite_master set sql=replace(sql,'diagnostico TEXT,','diagnostico TEXT NOT NULL,') where name='ort_reporteTecnico';")
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00", "txt_diagnostico", " "))
        Assert.Contains("Ingrese el diagnóstico.", m_sit.f_str_error())
        Sitio.f_str_sql("pragma writable_schema=1; update sqlite_master set sql=replace(sql,'diagnostico TEXT NOT NULL,','diagnostico TEXT,') where name='ort_reporteTecnico';")
        ' Removing the only technician makes the save fail. Adding tecnico1 back lets it pass.
        m_sit.Enviar("grd_tecnicos$ctl02$lnk_eliminarTecnico", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00"))
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00"))
        Assert.Contains("Seleccione al menos un técnico.", m_sit.f_str_error())
        m_sit.Enviar("drp_tecnicos", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00", "drp_tecnicos", "tecnico1|1"))
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00"))
        Assert.EndsWith("/mob/srv/OT.aspx?id=1", m_sit.Redireccion)
    End Sub

    <Fact>
    Public Sub GuardarDesdeUnaProgramacionOSinNinguna()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        ' Without a work order, the report hangs from programming 1. Its programming rows keep
        ' order 0, and the save redirects to the calendar.
        s_abrir("?idProgramacion=1", "08:00", "09:00")
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00"))
        Assert.EndsWith("/forms/ort/calendario.aspx", m_sit.Redireccion)
        Assert.Equal("1", Sitio.f_str_sql("select count(*) from ort_programacion where [id_documento.ot]=0 and id_reporteTecnico=@r;"))
        ' a technician withdrawn meanwhile: no report, and the page says why
        s_abrir("?idProgramacion=1", "10:00", "11:00")
        m_sit.Enviar("drp_tecnicos", m_sit.f_dic_reporte(m_str_ayer, "10:00", "11:00", "drp_tecnicos", "tecnico2|2"))
        ' Technician 2 is deactivated between being added and the save, then reactivated at once,
        ' so later tests see an active user.
        Sitio.f_str_sql("update seg_usuario set active = 0 where id = 2;")
        m_sit.Enviar("lnk_guardar", m_sit.f_dic_reporte(m_str_ayer, "10:00", "11:00"))
        Sitio.f_str_sql("update seg_usuario set active = 1 where id = 2;")
        Assert.Null(m_sit.Redireccion)
        Assert.Contains("No existe el técnico ""tecnico2"".", m_sit.f_str_error())
        ' The page is opened with neither idot nor idProgramacion. Both buttons then give only the
        ' message about missing links.
        m_sit.Abrir(c_str_pagina, "tecnico1")
        For Each l_str_boton As String In {"lnk_guardar", "lnk_firmar"}
            m_sit.Enviar(l_str_boton)
            Assert.Equal("<li>El reporte no tiene una orden de trabajo ni una programación asociada.</li>", m_sit.f_str_error())
        Next
    End Sub

    <Fact>
    Public Sub FirmarElReporte()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        s_abrir("?idot=1", "08:00", "09:00")
        ' Signing runs the same validation as saving.
        m_sit.Enviar("lnk_firmar", m_sit.f_dic_reporte(m_str_ayer, "08:00", "09:00", "txt_trabajos", ""))
        Assert.Contains("Describa los trabajos realizados.", m_sit.f_str_error())
        For Each l_str() As String In {({"?idot=1", "08:00", "09:00"}), ({"?idProgramacion=1", "10:00", "11:00"})}
            ' The first case reuses the page opened above. The second opens programming 1 for a
            ' later time slot.
            If l_str(1) <> "08:00" Then s_abrir(l_str(0), l_str(1), l_str(2))
            m_sit.Enviar("lnk_firmar", m_sit.f_dic_reporte(m_str_ayer, l_str(1), l_str(2)))
            ' A successful signature writes a script that opens the report viewer. It passes the
            ' id of the formatos/reporteTecnico report and the id of the new report.
            Assert.Contains("window.open('" & m_sit.Url & "/forms/ort/rep_indicador.aspx?t=ort_reporteTecnico&key=f&r=" & Sitio.f_str_sql(
                "select (select id from rep_reporte where ruta='formatos/reporteTecnico')||'&id='||@r;") & "&acep=1','_self',);", m_sit.Pagina)
        Next
    End Sub

    <Fact>
    Public Sub CancelarYTextosSugeridos()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        ' The cancel link asks for confirmation before it posts.
        Assert.Contains("<a id=""lnk_cancela"" onclick=""javascript:if(!confirm(&#39;¿Desea cancelar el reporte?", m_sit.Pagina)
        ' Each default option writes its text into the matching textbox on postback. The decoded
        ' markup puts a line break before the text.
        For Each l_str() As String In {({"rbl_defecto", "Inspección", "txt_trabajos", "Se inspeccionó el equipo"}),
                                       ({"rbl_defectoCom", "Volver en 30 días", "txt_compromisos", "Se acuerda una nueva visita"}),
                                       ({"rbl_defectoRec", "Cambiar filtros", "txt_recomendaciones", "Se recomienda cambiar los filtros"})}
            m_sit.Enviar(l_str(0), Sitio.f_dic(l_str(0), l_str(1)))
            Assert.Contains("id=""" & l_str(2) & """>" & vbCrLf & l_str(3), WebUtility.HtmlDecode(m_sit.Pagina))
        Next
        ' Cancelling redirects to the form of order 1.
        m_sit.Enviar("lnk_cancela")
        Assert.EndsWith("/forms/doc/doc_documento_ot.aspx?id=1", m_sit.Redireccion)
    End Sub
End Class
