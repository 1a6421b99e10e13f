' Pruebas de las capas lógicas (samm_logica, samcore, reportes) sobre una base de pruebas nueva.
Public Class BaseLogicaPruebas
    ''' <summary>
    ''' xUnit builds this fixture once for LogicaPruebas before its first test, so every test of
    ''' that class shares one newly built test database; nothing is removed between tests, so each
    ''' test tags its rows with its own eid ('T1', 'T2', 'T3') and looks up only the rows it
    ''' inserted.
    ''' </summary>
    Public Sub New()
        ' CrearBase throws when the run script exits with an error, and that failure then fails
        ' every test of the class.
        Sitio.CrearBase(Sitio.BasePruebas())
    End Sub
End Class

''' <summary>
''' Calls the logic assemblies directly, with no web site, on the database BaseLogicaPruebas
''' prepares; the fixture is only declared through IClassFixture and is never injected, since no
''' test reads it.
''' </summary>
Public Class LogicaPruebas
    Implements IClassFixture(Of BaseLogicaPruebas)

    ' Ejecuta sql (con parámetros @nombre, valor) y devuelve last_insert_rowid().
    Private Shared Function f_int_insertar(p_str_sql As String, ParamArray p_arr_parametros() As Object) As Integer
        ' The trailing select makes the same command return the new row's id; for a multi-row
        ' insert it is the id of the last row. Callers that only need the rows written ignore the
        ' value.
        Return CInt(Sitio.f_dtt_consultar(p_str_sql & "; select last_insert_rowid()", p_arr_parametros).Rows(0)(0))
    End Function

    <Fact>
    Public Sub ParametroGeneral_se_lee_por_empresa_y_modulo()
        ' The same config name is stored for two companies and two modules, so a lookup gets the
        ' right row only if it matches both module and eid.
        f_int_insertar("insert into gen_config (eid, modulo, config, valor) values ('T1', 'ots', 'pruebaParametro', 'uno'), " &
                       "('T2', 'ots', 'pruebaParametro', 'dos'), ('T1', 'doc', 'pruebaParametro', 'otro')")
        f_int_insertar("insert into gen_config (eid, active, modulo, config, valor) values ('T3', 0, 'ots', 'pruebaParametro', 'inactivo')")

        ' The argument order is config name, then module, then company.
        Assert.Equal("uno", samm_logica.Aplicacion.f_str_parametroGeneral("pruebaParametro", "ots", "T1"))
        Assert.Equal("dos", samm_logica.Aplicacion.f_str_parametroGeneral("pruebaParametro", "ots", "T2"))
        Assert.Equal("otro", samm_logica.Aplicacion.f_str_parametroGeneral("pruebaParametro", "doc", "T1"))
        Assert.Equal("", samm_logica.Aplicacion.f_str_parametroGeneral("pruebaParametro", "ots", "T3"))
        Assert.Equal("", samm_logica.Aplicacion.f_str_parametroGeneral("noExiste", "ots", "T1"))
    End Sub

    <Fact>
    Public Sub Documento_en_estado_que_cierra_no_se_puede_editar()
        ' cierraDocumento is 0 for the open state and 1 for the closed one. Only the closed state
        ' should block editing.
        Dim l_int_abierto As Integer = f_int_insertar("insert into doc_estadoTipoDocumento (eid, estadoTipoDocumento, codigo, cierraDocumento) values ('T1', 'Abierto', 'PAB', 0)")
        Dim l_int_cerrado As Integer = f_int_insertar("insert into doc_estadoTipoDocumento (eid, estadoTipoDocumento, codigo, cierraDocumento) values ('T1', 'Cerrado', 'PCE', 1)")
        Dim l_int_docAbierto As Integer = f_int_insertar("insert into doc_documento (eid, documento, id_estadoTipoDocumento) values ('T1', 'abierto', @e)", "@e", l_int_abierto)
        Dim l_int_docCerrado As Integer = f_int_insertar("insert into doc_documento (eid, documento, id_estadoTipoDocumento) values ('T1', 'cerrado', @e)", "@e", l_int_cerrado)
        Dim l_int_docSinEstado As Integer = f_int_insertar("insert into doc_documento (eid, documento) values ('T1', 'sin estado')")

        Assert.True(samm_logica.Documento.f_bln_puedeEditar(New capadatos.samm_datos.doc_documento(l_int_docAbierto, -1)))
        Assert.False(samm_logica.Documento.f_bln_puedeEditar(New capadatos.samm_datos.doc_documento(l_int_docCerrado, -1)))
        Assert.True(samm_logica.Documento.f_bln_puedeEditar(New capadatos.samm_datos.doc_documento(l_int_docSinEstado, -1)))

        ' For T1 the lookup by code returns the id of the 'PCE' state. For T2, which has no such
        ' state, the expected result is -1, the same value passed as the second argument.
        Assert.Equal(l_int_cerrado, samm_logica.Documento.f_int_estadoDocumento("PCE", 0, "T1"))
        Assert.Equal(-1, samm_logica.Documento.f_int_estadoDocumento("PCE", -1, "T2"))
    End Sub

    <Fact>
    Public Sub Horometro_menor_que_la_ultima_lectura_o_no_numerico_no_es_valido()
        Dim l_int_catalogo As Integer = f_int_insertar("insert into cat_catalogo (eid, catalogo) values ('T1', 'Compresor')")
        f_int_insertar("insert into [cat_catalogo.equipo] (id, eid, [catalogo.equipo], manejaHorometro) values (@id, 'T1', 'Compresor', 1)", "@id", l_int_catalogo)
        Dim l_int_equipo As Integer = f_int_insertar("insert into equ_equipo (eid, equipo, [id_catalogo.equipo], horometroActual, ultimaLectura_fh) values ('T1', 'Compresor 1', @c, 100, @f)",
                                                     "@c", l_int_catalogo, "@f", #3/1/2024 8:00:00 AM#)
        f_int_insertar("insert into equ_trazabilidad (eid, id_equipo, horometro, fecha_ff) values ('T1', @e, 100, @f)", "@e", l_int_equipo, "@f", #3/1/2024 8:00:00 AM#)

        Assert.True(samm_logica.Equipo.f_bol_manejaHorometro(l_int_catalogo))
        Assert.True(samm_logica.Equipo.f_bol_manejaHorometro(l_int_equipo, False))
        ' 90 is below the last reading of 100 and is dated after it, so it is rejected; "abc" on
        ' the next line is rejected because it is not a number.
        Assert.NotEqual("", samm_logica.Equipo.f_str_horometroValido("90", l_int_equipo, #3/2/2024#))
        Assert.NotEqual("", samm_logica.Equipo.f_str_horometroValido("abc", l_int_equipo, #3/2/2024#))
        Assert.Equal("", samm_logica.Equipo.f_str_horometroValido("150", l_int_equipo, #3/2/2024#))
        ' The same 90, dated before the last reading, is accepted, so the "not below the last
        ' reading" rule only applies to dates after that reading.
        Assert.Equal("", samm_logica.Equipo.f_str_horometroValido("90", l_int_equipo, #2/1/2024#))

        Assert.Equal("", samm_logica.Equipo.f_str_actualizarHorometro(l_int_equipo, 0, 150, #3/2/2024 9:00:00 AM#, 1, samm_logica.enu_tipoTraza.pruebasFuncionales, "nota", 0, 0, 0))
        Assert.Equal(150.0, New capadatos.samm_datos.equ_equipo(l_int_equipo, -1).a_dbl_horometroActual)
        Assert.Equal(2, Sitio.f_dtt_consultar("select id from equ_trazabilidad where id_equipo = @e", "@e", l_int_equipo).Rows.Count)
        Assert.NotEqual("", samm_logica.Equipo.f_str_horometroValido("120", l_int_equipo, #3/3/2024#))
    End Sub

    <Fact>
    Public Sub Programacion_que_se_cruza_con_otro_reporte_del_tecnico()
        ' Two existing schedules, both 8:00 to 10:00: user 501 with type 6 and user 503 with type
        ' 3.
        f_int_insertar("insert into ort_programacion (eid, id_tipoProgramacion, id_usuario, desde_fh, hasta_fh, duracion) values ('T1', 6, 501, @d, @h, 2)",
                       "@d", #4/1/2024 8:00:00 AM#, "@h", #4/1/2024 10:00:00 AM#)
        f_int_insertar("insert into ort_programacion (eid, id_tipoProgramacion, id_usuario, desde_fh, hasta_fh, duracion) values ('T1', 3, 503, @d, @h, 2)",
                       "@d", #4/1/2024 8:00:00 AM#, "@h", #4/1/2024 10:00:00 AM#)
        ' The candidate has id 0 and a duration of 2, so starting at 9:00 it covers 9:00 to 11:00
        ' and overlaps the 8:00 to 10:00 rows.
        Dim l_obj As New capadatos.samm_datos.ort_programacion(0, -1)
        l_obj.a_dbl_duracion = 2

        l_obj.a_int_id_usuario = 501
        l_obj.a_dat_desde_fh = #4/1/2024 9:00:00 AM#
        Assert.Equal(1, samm_logica.Programacion.f_int_validarHorario(l_obj, samm_logica.Programacion.c_int_tipoReporteTecnico, "T1", False))
        ' Starting at 10:00, it only touches the end of 501's row, and the expected count is 0.
        ' Intervals that just meet do not conflict.
        l_obj.a_dat_desde_fh = #4/1/2024 10:00:00 AM#
        Assert.Equal(0, samm_logica.Programacion.f_int_validarHorario(l_obj, samm_logica.Programacion.c_int_tipoReporteTecnico, "T1", False))

        l_obj.a_int_id_usuario = 502
        l_obj.a_dat_desde_fh = #4/1/2024 9:00:00 AM#
        ' User 502 has no schedules, so nothing can overlap.
        Assert.Equal(0, samm_logica.Programacion.f_int_validarHorario(l_obj, samm_logica.Programacion.c_int_tipoReporteTecnico, "T1", False))

        l_obj.a_int_id_usuario = 503
        ' User 503's row overlaps in time but has a different type: it is ignored when the last
        ' argument is False and counted when it is True.
        Assert.Equal(0, samm_logica.Programacion.f_int_validarHorario(l_obj, samm_logica.Programacion.c_int_tipoReporteTecnico, "T1", False))
        Assert.Equal(1, samm_logica.Programacion.f_int_validarHorario(l_obj, samm_logica.Programacion.c_int_tipoReporteTecnico, "T1", True))
    End Sub

    ' Técnicos, una actividad del grupo GRPPRB y una OT; devuelve {ot, actividad}.
    Private Shared Function f_arr_datosReporte() As Integer()
        ' Each call inserts new rows, so the two tests that use it each get their own OT and
        ' activity ids. The login names are repeated across the two calls.
        f_int_insertar("insert into seg_usuario (eid, usuario, nombre) values ('T1', 'tec_prueba_a', 'Técnico A'), ('T1', 'tec_prueba_b', 'Técnico B')")
        Dim l_int_actividad As Integer = f_int_insertar("insert into cat_catalogo (eid, catalogo, codigoInventario, codigo) values ('T1', 'Lubricar', 'ACT-PRB-1', 'GRPPRB')")
        ' The activity and OT extension rows reuse the id of their base row, as the equipment row
        ' does in the horómetro test.
        f_int_insertar("insert into [cat_catalogo.actividad] (id, eid, [catalogo.actividad]) values (@id, 'T1', 'Lubricar')", "@id", l_int_actividad)
        Dim l_int_ot As Integer = f_int_insertar("insert into doc_documento (eid, documento) values ('T1', 'OT de prueba')")
        f_int_insertar("insert into [doc_documento.ot] (id, eid) values (@id, 'T1')", "@id", l_int_ot)
        ' The order is fixed: index 0 is the OT and index 1 is the activity catalogue id.
        Return {l_int_ot, l_int_actividad}
    End Function

    <Fact>
    Public Sub Reporte_creado_deja_su_fila_una_programacion_por_tecnico_y_responde_ok()
        Dim l_arr_datos As Integer() = f_arr_datosReporte()
        Dim l_obj_diario As samcore.IDiarioTecnico = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(1, "T1", "")

        ' The arguments are lists of OT ids, activity inventory codes and technician logins, then
        ' the start, a duration of 2.5 and the texts. The answer is the name of respuesta.ok, a
        ' "|", and the new report id.
        Dim l_str_respuesta As String = l_obj_diario.f_str_crearReporteTecnico(New ArrayList From {l_arr_datos(0)}, New ArrayList From {"ACT-PRB-1"},
            New ArrayList From {"tec_prueba_a", "tec_prueba_b"}, #4/2/2024 8:00:00 AM#, 2.5, "Trabajos", "Rec", "Diag", "Comp", False, False,
            "C1", 0, "comentario", "4.6", "-74.1")
        Assert.StartsWith(samcore.respuesta.ok.ToString() & "|", l_str_respuesta)
        Dim l_int_reporte As Integer = CInt(l_str_respuesta.Split("|"c)(1))

        Assert.Equal("Trabajos", CStr(Sitio.f_dtt_consultar("select trabajos from ort_reporteTecnico where id = @r", "@r", l_int_reporte).Rows(0)(0)))
        Dim l_dtt_prog As DataTable = Sitio.f_dtt_consultar("select seg_usuario_usuario, [id_documento.ot], duracion, hasta_fh from view_ort_programacion where id_reporteTecnico = @r order by seg_usuario_usuario", "@r", l_int_reporte)
        Assert.Equal(2, l_dtt_prog.Rows.Count)
        Assert.Equal("tec_prueba_a", CStr(l_dtt_prog.Rows(0)(0)))
        Assert.Equal("tec_prueba_b", CStr(l_dtt_prog.Rows(1)(0)))
        Assert.Equal(CLng(l_arr_datos(0)), CLng(l_dtt_prog.Rows(0)(1)))
        Assert.Equal(#4/2/2024 10:30:00 AM#, CDate(l_dtt_prog.Rows(0)(3)))
        Dim l_str_item As String = "select cantidadEjecutado from doc_itemDocumento where active = 1 and id_documento = @d and id_catalogo = @c"
        Assert.Equal(1.0, CDbl(Sitio.f_dtt_consultar(l_str_item, "@d", l_arr_datos(0), "@c", l_arr_datos(1)).Rows(0)(0)))

        l_str_respuesta = l_obj_diario.f_str_crearReporteTecnicoServ(New ArrayList From {l_arr_datos(0)}, New ArrayList From {"GRPPRB"},
            New ArrayList From {"tec_prueba_a"}, #4/3/2024 8:00:00 AM#, 1, "Otra visita", "", "", "", False, False, "", , "", "", "", 4)
        Assert.StartsWith("ok|", l_str_respuesta)
        Assert.Equal(4L, CLng(Sitio.f_dtt_consultar("select id_canalAtencion from ort_reporteTecnico where id = @r", "@r", CInt(l_str_respuesta.Split("|"c)(1))).Rows(0)(0)))
        Assert.Equal(2.0, CDbl(Sitio.f_dtt_consultar(l_str_item, "@d", l_arr_datos(0), "@c", l_arr_datos(1)).Rows(0)(0)))

        ' This report has no activities and an unknown login. The answer must not contain "ok",
        ' and the report count must not change, so nothing is saved on failure.
        Dim l_int_reportes As Integer = Sitio.f_dtt_consultar("select id from ort_reporteTecnico").Rows.Count
        l_str_respuesta = l_obj_diario.f_str_crearReporteTecnico(New ArrayList From {l_arr_datos(0)}, New ArrayList, New ArrayList From {"no_existe"},
            #4/4/2024 8:00:00 AM#, 1, "x", "", "", "", False, False)
        Assert.DoesNotContain("ok", l_str_respuesta)
        Assert.Equal(l_int_reportes, Sitio.f_dtt_consultar("select id from ort_reporteTecnico").Rows.Count)
    End Sub

    <Fact>
    Public Sub Tiempos_y_fallas_quedan_en_la_programacion_del_reporte()
        Dim l_arr_datos As Integer() = f_arr_datosReporte()
        Dim l_str_respuesta As String = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(1, "T1", "").f_str_crearReporteTecnico(New ArrayList From {0},
            New ArrayList, New ArrayList From {"tec_prueba_a"}, #4/5/2024 8:00:00 AM#, 3, "Visita", "", "", "", False, False)
        Dim l_int_reporte As Integer = CInt(l_str_respuesta.Split("|"c)(1))
        Dim l_int_prog As Integer = CInt(Sitio.f_dtt_consultar("select id from ort_programacion where id_reporteTecnico = @r", "@r", l_int_reporte).Rows(0)(0))
        Dim l_obj_prog As New capadatos.samm_datos.ort_programacion(l_int_prog, 1)

        ' The column names are the ones f_str_guardarTiempos reads. Each row is 1.5 with an end
        ' time, 9:30 and then 11:00.
        Dim l_dtt_tiempos As New DataTable()
        l_dtt_tiempos.Columns.Add("id")
        l_dtt_tiempos.Columns.Add("cantidad")
        l_dtt_tiempos.Columns.Add("id_catalogoActividad")
        l_dtt_tiempos.Columns.Add("hasta_h")
        l_dtt_tiempos.Rows.Add(0, 1.5, l_arr_datos(1), #4/5/2024 9:30:00 AM#)
        l_dtt_tiempos.Rows.Add(0, 1.5, l_arr_datos(1), #4/5/2024 11:00:00 AM#)
        Assert.Equal("", samm_logica.Reporte.f_str_guardarTiempos(l_obj_prog, l_dtt_tiempos, #4/5/2024 8:00:00 AM#, 1, "T1", "", False))
        ' The rows saved from the tiempos table become children linked by id_programacion. The
        ' second one starts at 9:30, the first row's hasta_h, so each start follows the previous
        ' row's end.
        Dim l_dtt_hijas As DataTable = Sitio.f_dtt_consultar("select [id_catalogo.actividad], duracion, desde_fh from ort_programacion where id_programacion = @p order by desde_fh", "@p", l_int_prog)
        Assert.Equal(2, l_dtt_hijas.Rows.Count)
        Assert.Equal(CLng(l_arr_datos(1)), CLng(l_dtt_hijas.Rows(0)(0)))
        Assert.Equal(#4/5/2024 9:30:00 AM#, CDate(l_dtt_hijas.Rows(1)(2)))

        Dim l_dtt_fallas As New DataTable("Fallas")
        l_dtt_fallas.Columns.Add("id_falla")
        l_dtt_fallas.Columns.Add("ids_causas")
        l_dtt_fallas.Columns.Add("ids_efectos")
        l_dtt_fallas.Rows.Add(11, "21,22", "")
        Assert.Equal("", samcore.FabricaFalla.obtenerFalla(1, "T1", "").f_str_guardarFallasReporteTecnico(l_dtt_fallas, l_obj_prog))
        Dim l_dtt_guardadas As DataTable = Sitio.f_dtt_consultar("select id_falla, id_falla_causa, id_falla_efecto from ort_programacion_falla where id_reporteTecnico = @r and id_programacion = @p order by id_falla_causa",
                                                                 "@r", l_int_reporte, "@p", l_int_prog)
        Assert.Equal(3, l_dtt_guardadas.Rows.Count)
        Assert.Equal(0L, CLng(l_dtt_guardadas.Rows(0)("id_falla_causa")))
        Assert.Equal(22L, CLng(l_dtt_guardadas.Rows(2)("id_falla_causa")))
    End Sub

    <Fact>
    Public Sub Permiso_de_barra_y_reporte_se_buscan_por_rol_y_ruta()
        ' Role 71 has an active archivos permission. Role 72 has the same permission, but its row
        ' is inactive.
        f_int_insertar("insert into seg_permisoBarra (eid, id_rol, tabla, accion) values ('T1', 71, 'doc_documento_ot', 'archivos')")
        f_int_insertar("insert into seg_permisoBarra (eid, active, id_rol, tabla, accion) values ('T1', 0, 72, 'doc_documento_ot', 'archivos')")
        Dim l_obj As New samm_logica.Seguridad()
        l_obj.s_setPermisos(71)
        Assert.True(l_obj.f_bol_tienePermisoEnBarraHerramientas(71, "doc_documento_ot", "archivos"))
        Assert.False(l_obj.f_bol_tienePermisoEnBarraHerramientas(71, "doc_documento_ot", "eliminar"))
        Assert.False(l_obj.f_bol_tienePermisoEnBarraHerramientas(72, "doc_documento_ot", "archivos"))

        ' The report is found by its path and company. For another company the expected result is
        ' 0, not an error.
        Dim l_int_rep As Integer = f_int_insertar("insert into rep_reporte (eid, reporte, ruta) values ('T1', 'Prueba', 'formatos/prueba')")
        Assert.Equal(l_int_rep, reportes.samm_logica.RFI.f_int_idReporteXRDL("formatos/prueba", "T1"))
        Assert.Equal(0, reportes.samm_logica.RFI.f_int_idReporteXRDL("formatos/prueba", "T2"))
    End Sub

    <Fact>
    Public Sub Componentes_variables_y_lista_de_chequeo_de_un_equipo()
        ' A three-level tree linked by id_equipo: Planta, Motor under it, and Rodamiento under
        ' Motor.
        Dim l_int_padre As Integer = f_int_insertar("insert into equ_equipo (eid, equipo) values ('T1', 'Planta')")
        Dim l_int_hijo As Integer = f_int_insertar("insert into equ_equipo (eid, equipo, id_equipo) values ('T1', 'Motor', @p)", "@p", l_int_padre)
        f_int_insertar("insert into equ_equipo (eid, equipo, id_equipo) values ('T1', 'Rodamiento', @p)", "@p", l_int_hijo)
        ' The root comes first, then its descendants in depth order. nivel counts from the root,
        ' so the grandchild is 2.
        Dim l_dtt_arbol As DataTable = samm_logica.Equipo.f_dtt_componentesEquipos(l_int_padre, 0, "id,equipo")
        Assert.Equal({"Planta", "Motor", "Rodamiento"}, l_dtt_arbol.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("equipo"))).ToArray())
        Assert.Equal(2L, CLng(l_dtt_arbol.Rows(2)("nivel")))

        Dim l_int_seccion As Integer = f_int_insertar("insert into cat_seccionAtributo (eid, seccionAtributo, orden) values ('T1', 'Motor', 1)")
        Dim l_int_temp As Integer = f_int_insertar("insert into cat_atributo (eid, atributo, id_tipoAtributo, id_seccionAtributo, esVariable, valormaximo, valorminimo) values ('T1', 'Temperatura', 2, @s, 1, 90, 10)", "@s", l_int_seccion)
        f_int_insertar("insert into equ_equipoAtributo (eid, id_equipo, id_atributo, equipoAtributo, fecha_ff) values ('T1', @e, @a, '50', @f1), ('T1', @e, @a, '60', @f2)",
                       "@e", l_int_padre, "@a", l_int_temp, "@f1", #5/1/2024#, "@f2", #5/2/2024#)
        ' Two rows are expected: a section header with an empty id_atributo whose atributo column
        ' holds the section name, then the attribute with ultimovalor 60, the newer reading. The
        ' child equipment has no readings and gets no rows, not even a header.
        Dim l_dtt_var As DataTable = samm_logica.Equipo.f_dtt_variablesAgrupadas(l_int_padre, "T1", 1, 0, 0)
        Assert.Equal(2, l_dtt_var.Rows.Count)
        Assert.Equal("", l_dtt_var.Rows(0)("id_atributo").ToString())
        Assert.Equal("Motor", CStr(l_dtt_var.Rows(0)("cat_atributo_atributo")))
        Assert.Equal("60", CStr(l_dtt_var.Rows(1)("ultimovalor")))
        Assert.Equal(90.0, CDbl(l_dtt_var.Rows(1)("valormaximo")))
        Assert.Equal(0, samm_logica.Equipo.f_dtt_variablesAgrupadas(l_int_hijo, "T1", 1, 0, 0).Rows.Count)

        Dim l_int_lista As Integer = f_int_insertar("insert into cat_pruebaCheckList (eid, pruebaCheckList) values ('T1', 'Arranque')")
        Dim l_int_texto As Integer = f_int_insertar("insert into cat_atributo (eid, atributo, id_tipoAtributo) values ('T1', 'Observación', 1)")
        Dim l_int_casillas As Integer = f_int_insertar("insert into cat_atributo (eid, atributo, id_tipoAtributo) values ('T1', 'Revisado', 5)")
        ' The first attribute is required and ordered first; the second is optional and ordered
        ' second.
        f_int_insertar("insert into cat_pruebaCheckList_atributo (eid, id_pruebaCheckList, id_atributo, obligatorio, orden) values ('T1', @l, @a1, 1, 1), ('T1', @l, @a2, 0, 2)",
                       "@l", l_int_lista, "@a1", l_int_texto, "@a2", l_int_casillas)
        ' The second attribute has two rows for OT 900, with option ids 3 and 4.
        f_int_insertar("insert into equ_equipoAtributo (eid, id_equipo, id_atributo, id_opcionAtributo, equipoAtributo, [id_documento.ot], id_pruebaCheckList) values " &
                       "('T1', @e, @a1, 0, 'bien', 900, @l), ('T1', @e, @a2, 3, '', 900, @l), ('T1', @e, @a2, 4, '', 900, @l)",
                       "@e", l_int_padre, "@a1", l_int_texto, "@a2", l_int_casillas, "@l", l_int_lista)
        ' One row per list attribute: the first holds its text and a Boolean obligatorio, and the
        ' second joins its option ids as "3|4".
        Dim l_dtt_lista As DataTable = samm_logica.Equipo.f_dtt_variablesChecklist(l_int_padre, 900, "T1", l_int_lista)
        Assert.Equal(2, l_dtt_lista.Rows.Count)
        Assert.Equal("bien", CStr(l_dtt_lista.Rows(0)("valor")))
        Assert.True(Assert.IsType(Of Boolean)(l_dtt_lista.Rows(0)("obligatorio")))
        Assert.Equal("3|4", CStr(l_dtt_lista.Rows(1)("valor")))
        ' OT 901 has no stored values, so no row with id > 0 may come back.
        Assert.Equal(0, samm_logica.Equipo.f_dtt_variablesChecklist(l_int_padre, 901, "T1", l_int_lista).Select("id > 0").Length)
    End Sub

End Class
