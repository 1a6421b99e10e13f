' Pruebas de la encuesta, las tareas y los catálogos sugeridos del reporte de servicio de la orden 1.
<Collection("sitio")>
Public Class EncuestaSugeridosPruebas
    Private Const c_str_pagina As String = "/interfaces/servicio/reportes/servicio_reporte.aspx?idot=1"
    Private ReadOnly m_sit As Sitio

    Public Sub New(p_sit As Sitio)
        m_sit = p_sit
    End Sub

    Private Shared Function f_dic(ParamArray p_arr_pares() As String) As Dictionary(Of String, String)
        Dim l_dic As New Dictionary(Of String, String)
        For i As Integer = 0 To p_arr_pares.Length - 2 Step 2
            l_dic(p_arr_pares(i)) = p_arr_pares(i + 1)
        Next
        Return l_dic
    End Function

    ' El elemento con ese id en la última página, decodificado ("" si no está).
    Private Function f_str_bloque(p_str_etiqueta As String, p_str_id As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(m_sit.Pagina, "<" & p_str_etiqueta & "\b[^>]*\bid=""" & p_str_id & """.*?</" & p_str_etiqueta & ">", RegexOptions.Singleline).Value)
    End Function

    ' Guarda el reporte entero (ayer de p_int_hora a p_int_hora + 1) con los campos de p_dic.
    Private Sub s_guardar(p_int_hora As Integer, p_dic As Dictionary(Of String, String))
        m_sit.Enviar("grd_actividadesReportes$ctl02$chb_actividad", f_dic("grd_actividadesReportes$ctl02$chb_actividad", "on"))
        Dim l_str_ayer As String = Date.Today.AddDays(-1).ToString("dd/MM/yyyy")
        Dim l_dic As Dictionary(Of String, String) = f_dic("txt_trabajos", "Mantenimiento hecho", "txt_inicio", l_str_ayer, "txt_fin", l_str_ayer,
            "txt_horaInicio", p_int_hora & ":00", "txt_horaFin", (p_int_hora + 1) & ":00", "grd_chequeo$ctl07$txt_valor", "100",
            "txt_horometro", CStr(1300 + p_int_hora), "drp_canalServicio", "1")
        For Each l_kv In p_dic
            l_dic(l_kv.Key) = l_kv.Value
        Next
        m_sit.Enviar("lnk_guardar", l_dic)
        Assert.True(m_sit.Redireccion IsNot Nothing AndAlso m_sit.Redireccion.EndsWith("/forms/doc/doc_documento_ot.aspx?id=1"), f_str_bloque("ul", "msg_Error"))
    End Sub

    ' Lo que sqlite3 da para p_str_sql en la base del sitio.
    Private Shared Function f_str_sql(p_str_sql As String) As String
        Dim l_psi As New ProcessStartInfo("sqlite3", """" & Path.Combine(Sitio.Raiz, "src", "App_Data", "samm.db") & """ """ & p_str_sql & """")
        l_psi.UseShellExecute = False
        l_psi.RedirectStandardOutput = True
        Using l_prc As Process = Process.Start(l_psi)
            Dim l_str As String = l_prc.StandardOutput.ReadToEnd()
            l_prc.WaitForExit()
            Return l_str.Trim()
        End Using
    End Function

    <Fact>
    Public Sub EncuestaMuestraPreguntasYRespuestasGuardadas()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        Assert.Matches("(?s)>Satisfacción del cliente<.*>Seguridad en sitio<", f_str_bloque("select", "drp_evaluacion"))
        m_sit.Enviar("drp_evaluacion", f_dic("drp_evaluacion", "1000"))
        Dim l_str As String = f_str_bloque("table", "dtlDatos")
        Assert.Matches("(?s)>1\. ¿Señalizó el área\?<.*>2\. ¿Usó el equipo de protección\?<", l_str)
        Assert.DoesNotContain("Firmó", l_str)
        Assert.DoesNotContain("En parte", l_str)
        Assert.Equal(1, Regex.Matches(l_str, "checked=").Count)
        Assert.Matches("value=""1001"" checked=""checked""", l_str)
        Assert.Matches("value=""Jorge Ruiz""[^>]*id=""txt_encuestado""", m_sit.Pagina)
        Assert.Contains("Faltan guantes", f_str_bloque("textarea", "tbox_observaciones"))
    End Sub

    <Fact>
    Public Sub EncuestaSeGuardaYSeActualiza()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        m_sit.Enviar("drp_evaluacion", f_dic("drp_evaluacion", "1"))
        s_guardar(8, f_dic("txt_encuestado", "Pedro Díaz", "dtlDatos$ctl00$rblOpciones", "1", "dtlDatos$ctl01$rblOpciones", "4", "tbox_observaciones", "Todo bien"))
        m_sit.Abrir(c_str_pagina)
        m_sit.Enviar("drp_evaluacion", f_dic("drp_evaluacion", "1"))
        Assert.Matches("(?s)value=""1"" checked.*value=""4"" checked", f_str_bloque("table", "dtlDatos"))
        Assert.Contains("Todo bien", f_str_bloque("textarea", "tbox_observaciones"))
        s_guardar(10, f_dic("txt_encuestado", "Rosa Vega", "dtlDatos$ctl01$rblOpciones", "5", "tbox_observaciones", "Puntual"))
        Assert.Equal("Rosa Vega|Puntual", f_str_sql("select personaEncuestada || '|' || observaciones from doc_documento_evaluacion where id_documento = 1 and id_evaluacion = 1"))
        Assert.Equal("2:1,5", f_str_sql("select count(*) || ':' || group_concat(id_opcionRespuesta) from (select * from doc_documento_opcionRespuesta where id_pregunta in (1, 2) order by id_pregunta)"))
    End Sub

    <Fact>
    Public Sub TareasGuardanSuAvance()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        Assert.Matches("(?s)Limpiar filtros.*value=""0"".*Ajustar correas.*value=""50""", f_str_bloque("table", "grd_tareas"))
        s_guardar(8, f_dic("grd_tareas$ctl01$txt_tarea", "30", "grd_tareas$ctl02$txt_tarea", ""))
        m_sit.Abrir(c_str_pagina)
        Assert.Matches("(?s)Limpiar filtros.*value=""30"".*Ajustar correas.*value=""0""", f_str_bloque("table", "grd_tareas"))
    End Sub

    <Fact>
    Public Sub SugeridosSeEligenQuitanYGuardan()
        Sitio.NuevaBaseSitio()
        m_sit.NuevaSesion()
        m_sit.Abrir(c_str_pagina, "tecnico1")
        Assert.Matches("(?s)>Cotización<.*>Requisición<.*>Orden de compra<", f_str_bloque("select", "drp_documento"))
        Assert.DoesNotContain("Orden de trabajo", f_str_bloque("select", "drp_documento"))
        m_sit.Enviar("drp_tipoCatalogo", f_dic("drp_tipoCatalogo", "1"))
        Assert.Matches("(?s)>Filtro de aire<.*>Filtro de aceite<", f_str_bloque("table", "cbl_catalogos"))
        Assert.Contains(": 2<", f_str_bloque("span", "lbl_cantidadCatalogo"))
        m_sit.Enviar("cbl_catalogos_0", f_dic("cbl_catalogos$0", "30"))
        Assert.Contains("Seleccione un tipo de documento.", f_str_bloque("ul", "msg_errorSug"))
        Assert.DoesNotContain("checked", f_str_bloque("table", "cbl_catalogos"))
        m_sit.Enviar("cbl_catalogos_0", f_dic("drp_documento", "2", "drp_tipoCatalogo", "-- Seleccione --", "cbl_catalogos$0", "30"))
        Assert.Contains("Seleccione un tipo de catálogo.", f_str_bloque("ul", "msg_errorSug"))
        m_sit.Enviar("drp_tipoCatalogo", f_dic("drp_tipoCatalogo", "1"))
        m_sit.Enviar("cbl_catalogos_0", f_dic("cbl_catalogos$0", "30"))
        m_sit.Enviar("cbl_catalogos_1", f_dic("cbl_catalogos$1", "31"))
        Assert.Matches("(?s)COTIZACION</td><td>Filtro de aire<.*value=""1"".*COTIZACION</td><td>Filtro de aceite<", f_str_bloque("table", "grd_catalogosSug"))
        m_sit.Enviar("grd_catalogosSug$ctl02$lnk_eliminarSugerido")
        Assert.DoesNotContain("Filtro de aire", f_str_bloque("table", "grd_catalogosSug"))
        ' Más catálogos que registrosEnCheckList: se buscan (hCatalogo).
        m_sit.Enviar("drp_tipoCatalogo", f_dic("drp_documento", "3", "drp_tipoCatalogo", "2"))
        Assert.Equal("", f_str_bloque("table", "cbl_catalogos"))
        Assert.Contains(": 51<", f_str_bloque("span", "lbl_cantidadCatalogo"))
        Assert.Matches("autocompletarControl\('txt_listaCatalogos','\[\{""id"":1000,.*'hCatalogo'", m_sit.Pagina)
        m_sit.Enviar("hCatalogo", f_dic("hCatalogo", "1005|cat_catalogo|Llave 6 - HER-1005"))
        m_sit.Enviar("hCatalogo", f_dic("hCatalogo", "1005|cat_catalogo|Llave 6 - HER-1005"))
        Assert.Equal(1, Regex.Matches(f_str_bloque("table", "grd_catalogosSug"), "REQUISICION</td><td>Llave 6 - HER-1005<").Count)
        s_guardar(8, f_dic("grd_catalogosSug$ctl03$txt_cantidad", "4"))
        Assert.Equal("2|31|1.0" & vbLf & "3|1005|4.0", f_str_sql("select p.id_tipoDocumento, p.id_catalogo, p.cantidad from doc_pendienteDocumento p join ort_reporteTecnico r on r.id = p.id_reporteTecnico where p.id_documento = 1 order by p.id"))
    End Sub
End Class
