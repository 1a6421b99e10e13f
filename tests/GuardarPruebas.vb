' Guardar, firmar y cancelar el reporte desde la página, sobre los datos de ejemplo (tests/datos.sql).
<Collection("sitio")>
Public Class GuardarPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx"
    Private ReadOnly m_sit As Sitio
    Private ReadOnly m_str_ayer As String = Date.Today.AddDays(-1).ToString("dd/MM/yyyy")

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    ' Fechas, lo que un reporte completo pide y los pares nombre, valor dados; solo los campos que la página tiene.
    Private Function f_dic(p_str_dia As String, p_str_desde As String, p_str_hasta As String, ParamArray p_str() As String) As Dictionary(Of String, String)
        Dim l_lst As New List(Of String) From {"txt_inicio", p_str_dia, "txt_horaInicio", p_str_desde, "txt_fin", p_str_dia, "txt_horaFin", p_str_hasta,
            "txt_trabajos", "Se cambió el aceite", "txt_horometro", "1300", "drp_canalServicio", "1", "grd_tiempos$ctl02$txt_duracion", "1",
            f_str_nombre("name=""(grd_chequeo[^""]*\$)hdd_idatributo""[^>]*value=""2""") & "txt_valor", "100"}
        l_lst.AddRange(p_str)
        Dim l_dic As New Dictionary(Of String, String)
        For l_int As Integer = 0 To l_lst.Count - 2 Step 2
            If m_sit.Pagina.Contains("name=""" & l_lst(l_int) & """") Then l_dic(l_lst(l_int)) = l_lst(l_int + 1)
        Next
        Return l_dic
    End Function

    Private Function f_str_nombre(p_str_patron As String) As String
        Return Regex.Match(m_sit.Pagina, p_str_patron).Groups(1).Value
    End Function

    ' Nombre de la casilla cuya etiqueta es ese texto.
    Private Function f_str_casilla(p_str_texto As String) As String
        Return f_str_nombre("name=""([^""]+)""[^>]*/><label for=""[^""]+"">" & p_str_texto & "</label>")
    End Function

    Private Function f_str_mensaje() As String
        Return WebUtility.HtmlDecode(Regex.Match(m_sit.Pagina, "id=""msg_Error""[^>]*>(.*?)</ul>", RegexOptions.Singleline).Groups(1).Value)
    End Function

    ' Lo que sqlite3 responde sobre la base del sitio; @r es el último reporte.
    Private Shared Function f_str_consultar(p_str_sql As String) As String
        Using l_prc As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & Path.Combine(Sitio.Raiz, "src", "App_Data", "samm.db") & """") With {
                .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8})
            l_prc.StandardInput.Write(p_str_sql.Replace("@r", "(select max(id) from ort_reporteTecnico)"))
            l_prc.StandardInput.Close()
            Return l_prc.StandardOutput.ReadToEnd().Trim()
        End Using
    End Function

    ' Abre la página y marca la actividad "Cambio de aceite" con las fechas del reporte.
    Private Sub s_abrir(p_str_url As String, p_str_desde As String, p_str_hasta As String, ParamArray p_str() As String)
        m_sit.Abrir(c_str_pagina & p_str_url, "tecnico1")
        Dim l_str_casilla As String = f_str_casilla("Cambio de aceite")
        Dim l_str_valor As String = f_str_nombre("name=""" & Regex.Escape(l_str_casilla) & """[^>]*value=""([^""]*)""")
        m_sit.Enviar(l_str_casilla, f_dic(m_str_ayer, p_str_desde, p_str_hasta, p_str.Concat({l_str_casilla, If(l_str_valor = "", "on", l_str_valor)}).ToArray()))
    End Sub

    <Fact>
    Public Sub GuardarUnReporteCompleto()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        s_abrir("?idot=1100", "08:00", "09:00", "grd_actividadesReportes$ctl02$txt_tiempo", "1.5")
        m_sit.Enviar("drp_tecnicos", f_dic(m_str_ayer, "08:00", "09:00", "drp_tecnicos", "tecnico2|2"))
        m_sit.Enviar("lnk_guardar", f_dic(m_str_ayer, "08:00", "09:00", "chb_recordarCompromiso", "on", "txt_compromisos", "Volver el lunes",
            "chb_recordarRecomendaciones", "on", "txt_recomendaciones", "Cambiar filtros", f_str_casilla("Sobrecalentamiento"), "on",
            f_str_nombre("name=""(rpt_variables[^""]*\$)hdd_id""[^>]*value=""9""") & "txt_valorVariables", "70"))
        Assert.EndsWith("/forms/doc/doc_documento_ot.aspx?id=1100", m_sit.Redireccion)
        ' reporte, programación por técnico, tiempos, chequeo, variable, falla, horómetro, recordatorios, cantidad auxiliar
        Assert.Equal("Se cambió el aceite|Volver el lunes|1" & vbLf & "1,2" & vbLf & "2:1.0" & vbLf & "2:100,9:70" & vbLf & "1|1300.0" & vbLf &
                     "Compromisos:Volver el lunes,Recomendaciones:Cambiar filtros" & vbLf & "1.0|1.5", f_str_consultar(
            "select trabajos||'|'||compromisos||'|'||id_canalAtencion from ort_reporteTecnico where id=@r;" &
            "select group_concat(id_usuario) from ort_programacion where id_reporteTecnico=@r;" &
            "select group_concat([id_catalogo.actividad]||':'||duracion) from ort_programacion where id_programacion in (select id from ort_programacion where id_reporteTecnico=@r);" &
            "select group_concat(id_atributo||':'||equipoAtributo) from equ_equipoAtributo where id_atributo in (2,9) and id_reporteTecnico=@r;" &
            "select (select group_concat(id_falla) from ort_programacion_falla where id_reporteTecnico=@r)||'|'||horometro from equ_trazabilidad where id_reporteTecnico=@r;" &
            "select group_concat(documentoComentario||':'||comentario) from doc_documentoComentario where id_documento=1100;" &
            "select cantidadEjecutado||'|'||cantAuxiliar from doc_itemDocumento where id=1100;"))
    End Sub

    <Fact>
    Public Sub GuardarSeDetieneConSuMensaje()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1&type=mob", "tecnico1")
        m_sit.Enviar("lnk_guardar", f_dic("", "", ""))
        Assert.Contains("Seleccione la fecha y hora de inicio y de fin.", f_str_mensaje())
        Assert.Contains("Seleccione al menos una actividad.", f_str_mensaje())
        s_abrir("?idot=1&type=mob", "08:00", "09:00")
        For Each l_str() As String In {({m_str_ayer, "08:00", "09:00", "txt_trabajos", "", "Describa los trabajos realizados."}),
                                       ({Date.Today.AddDays(1).ToString("dd/MM/yyyy"), "08:00", "09:00", "Las fechas del reporte no pueden ser futuras."}),
                                       ({m_str_ayer, "08:00", "07:00", "La fecha de fin no puede ser anterior a la fecha de inicio."}),
                                       ({m_str_ayer, "08:00", "09:00", "drp_canalServicio", "0", "Seleccione el canal de servicio."}),
                                       ({m_str_ayer, "08:00", "09:00", "grd_tiempos$ctl02$txt_duracion", "0.5", "no suman el tiempo total. Diferencia: 0.5 hrs."}),
                                       ({"10/03/2025", "15:00", "16:00", "El técnico ya tiene una programación que se cruza"})}
            m_sit.Enviar("lnk_guardar", f_dic(l_str(0), l_str(1), l_str(2), l_str.Skip(3).Take(l_str.Length - 4).ToArray()))
            Assert.Contains(l_str(l_str.Length - 1), f_str_mensaje())
        Next
        ' el diagnóstico es obligatorio cuando la columna lo es
        f_str_consultar("pragma writable_schema=1; update sqlite_master set sql=replace(sql,'diagnostico TEXT,','diagnostico TEXT NOT NULL,') where name='ort_reporteTecnico';")
        m_sit.Enviar("lnk_guardar", f_dic(m_str_ayer, "08:00", "09:00", "txt_diagnostico", " "))
        Assert.Contains("Ingrese el diagnóstico.", f_str_mensaje())
        f_str_consultar("pragma writable_schema=1; update sqlite_master set sql=replace(sql,'diagnostico TEXT NOT NULL,','diagnostico TEXT,') where name='ort_reporteTecnico';")
        m_sit.Enviar("grd_tecnicos$ctl02$lnk_eliminarTecnico", f_dic(m_str_ayer, "08:00", "09:00"))
        m_sit.Enviar("lnk_guardar", f_dic(m_str_ayer, "08:00", "09:00"))
        Assert.Contains("Seleccione al menos un técnico.", f_str_mensaje())
        m_sit.Enviar("drp_tecnicos", f_dic(m_str_ayer, "08:00", "09:00", "drp_tecnicos", "tecnico1|1"))
        m_sit.Enviar("lnk_guardar", f_dic(m_str_ayer, "08:00", "09:00"))
        Assert.EndsWith("/mob/srv/OT.aspx?id=1", m_sit.Redireccion)
    End Sub

    <Fact>
    Public Sub GuardarDesdeUnaProgramacionOSinNinguna()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        s_abrir("?idProgramacion=1", "08:00", "09:00")
        m_sit.Enviar("lnk_guardar", f_dic(m_str_ayer, "08:00", "09:00"))
        Assert.EndsWith("/forms/ort/calendario.aspx", m_sit.Redireccion)
        Assert.Equal("1", f_str_consultar("select count(*) from ort_programacion where [id_documento.ot]=0 and id_reporteTecnico=@r;"))
        m_sit.Abrir(c_str_pagina, "tecnico1")
        For Each l_str_boton As String In {"lnk_guardar", "lnk_firmar"}
            m_sit.Enviar(l_str_boton)
            Assert.Equal("<li>El reporte no tiene una orden de trabajo ni una programación asociada.</li>", f_str_mensaje())
        Next
    End Sub

    <Fact>
    Public Sub FirmarElReporte()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        s_abrir("?idot=1", "08:00", "09:00")
        m_sit.Enviar("lnk_firmar", f_dic(m_str_ayer, "08:00", "09:00", "txt_trabajos", ""))
        Assert.Contains("Describa los trabajos realizados.", f_str_mensaje())
        For Each l_str() As String In {({"?idot=1", "08:00", "09:00"}), ({"?idProgramacion=1", "10:00", "11:00"})}
            If l_str(1) <> "08:00" Then s_abrir(l_str(0), l_str(1), l_str(2))
            m_sit.Enviar("lnk_firmar", f_dic(m_str_ayer, l_str(1), l_str(2)))
            Assert.Contains("window.open('" & m_sit.Url & "/forms/ort/rep_indicador.aspx?t=ort_reporteTecnico&key=f&r=" & f_str_consultar(
                "select (select id from rep_reporte where ruta='formatos/reporteTecnico')||'&id='||@r;") & "&acep=1','_self',);", m_sit.Pagina)
        Next
    End Sub

    <Fact>
    Public Sub CancelarYTextosSugeridos()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina & "?idot=1", "tecnico1")
        Assert.Contains("<a id=""lnk_cancela"" onclick=""javascript:if(!confirm(&#39;¿Desea cancelar el reporte?", m_sit.Pagina)
        For Each l_str() As String In {({"rbl_defecto", "Inspección", "txt_trabajos", "Se inspeccionó el equipo"}),
                                       ({"rbl_defectoCom", "Volver en 30 días", "txt_compromisos", "Se acuerda una nueva visita"}),
                                       ({"rbl_defectoRec", "Cambiar filtros", "txt_recomendaciones", "Se recomienda cambiar los filtros"})}
            m_sit.Enviar(l_str(0), New Dictionary(Of String, String) From {{l_str(0), l_str(1)}})
            Assert.Contains("id=""" & l_str(2) & """>" & vbCrLf & l_str(3), WebUtility.HtmlDecode(m_sit.Pagina))
        Next
        m_sit.Enviar("lnk_cancela")
        Assert.EndsWith("/forms/doc/doc_documento_ot.aspx?id=1", m_sit.Redireccion)
    End Sub
End Class
