Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports capadatos.samm_datos
Imports samm_logica

Partial Class interfaces_servicio_reporte
    Inherits FormularioASPX

    Private Function f_str_guardarHorometro(p_int_reporte As Integer, p_int_ot As Integer) As String
        Dim l_str_resultado As String = ""
        ' Loads the work order from the "idot" query value, not from p_int_ot, which only goes
        ' into the trace record; the equipment is read from that work order.
        Dim l_obj_ot As doc_documento_ot = New doc_documento_ot(CInt(Request.QueryString("idot")), -1)

        ' With no equipment on the work order (id 0 or less) nothing is recorded and the function
        ' returns an empty string.
        If l_obj_ot.a_int_id_equipo > 0 Then
            Dim l_obj_equipo As equ_equipo = New equ_equipo(l_obj_ot.a_int_id_equipo, f_int_usuarioActual)


            ' The reading is stored only when the equipment's catalog entry uses an hour meter;
            ' otherwise the result is also empty.
            If Equipo.f_bol_manejaHorometro(l_obj_equipo.a_int_id_catalogo_equipo) Then
                Dim l_obj_trazabilidad As equ_trazabilidad = New equ_trazabilidad(f_int_usuarioActual())

                l_obj_trazabilidad.a_int_id_documento = p_int_ot
                l_obj_trazabilidad.a_int_id_reporteTecnico = p_int_reporte

                ' CDbl reads the text with the current culture and throws on empty or non-numeric
                ' input, so the hour-meter box must hold a number before saving.
                l_obj_trazabilidad.a_dbl_horometro = CDbl(txt_horometro.Text)
                l_obj_trazabilidad.a_int_id_equipo = l_obj_equipo.a_int_id
                l_obj_trazabilidad.a_int_id_estadoEquipo = l_obj_equipo.a_int_id_estadoEquipo
                l_obj_trazabilidad.a_int_id_tipoTrazabilidad = 7 'horometro
                l_obj_trazabilidad.a_int_id_tercero = l_obj_equipo.a_int_id_tercero
                l_obj_trazabilidad.a_int_id_sucursal = l_obj_equipo.a_int_id_sucursal
                ' The date box ("dd/MM/yyyy") and the time box ("HH:mm") are joined with a space
                ' before CDate, so both must be filled in formats the current culture can parse.
                l_obj_trazabilidad.a_dat_fecha_ff = CDate(txt_inicio.Text + " " + txt_horaInicio.Text)

                ' The equipment gets the same reading and moment as the trace record, so its
                ' current reading and last-reading date match the new movement.
                l_obj_equipo.a_dbl_horometroActual = CDbl(txt_horometro.Text)
                l_obj_equipo.a_dat_ultimaLectura_fh = CDate(txt_inicio.Text + " " + txt_horaInicio.Text)
                ' Trace record and equipment are saved together by Equipo.f_str_regMovimiento; its
                ' result text is appended to what this function returns.
                l_str_resultado += Equipo.f_str_regMovimiento(l_obj_trazabilidad, l_obj_equipo, CStr(f_int_usuarioActual()), f_str_empresaActual())
            End If
        End If

        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Fills the form from a single programming entry: start and end date and time, the work text
    ''' and one more technician row taken from the programmed user.
    ''' </summary>
    Public Sub s_enlazarDesdeProgramacion(p_int_idProgramacion As Integer)
        ' The column list renames id_usuario to id and the user fields to usuario and nombre,
        ' which are the names read below; the filter adds the id as an integer, so only digits
        ' enter it.
        Dim l_dtt_programacion As DataTable = capadatos.samm_datos.ort_programacion.f_dttort_programaciones("active = 1 and id = " + CStr(p_int_idProgramacion) + " ", "", "desde_fh,hasta_fh,comentario,id_usuario id,seg_usuario_usuario usuario,seg_usuario_nombre nombre", f_str_empresaActual())

        ' If no active entry has that id, the form is left unchanged.
        If l_dtt_programacion.Rows.Count > 0 Then
            Dim l_drw_programacion As DataRow = l_dtt_programacion.Rows(0)
            ' Each stored date-time is split into a "dd/MM/yyyy" date and a 24-hour "HH:mm" time,
            ' the same shapes that the save methods join with a space before calling CDate.
            Me.txt_inicio.Text = Format(l_drw_programacion("desde_fh"), "dd/MM/yyyy")
            Me.txt_horaInicio.Text = Format(l_drw_programacion("desde_fh"), "HH:mm")
            Me.txt_fin.Text = Format(l_drw_programacion("hasta_fh"), "dd/MM/yyyy")
            Me.txt_horaFin.Text = Format(l_drw_programacion("hasta_fh"), "HH:mm")

            Me.txt_trabajos.Text = l_drw_programacion("comentario").ToString

            ' The technician table is created on first use with two text columns; if it already
            ' exists, its rows are kept and the programmed user is appended after them.
            If a_dtt_tecnicos Is Nothing Then
                a_dtt_tecnicos = New DataTable
                a_dtt_tecnicos.Columns.Add("tecnico")
                a_dtt_tecnicos.Columns.Add("id")
            End If

            ' An empty row is added first and then filled through the last index, which is that
            ' new row.
            a_dtt_tecnicos.Rows.Add(a_dtt_tecnicos.NewRow())
            a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1)("tecnico") = l_drw_programacion("nombre")
            ' The id value packs the login and the numeric id around m_str_separadorTecnicos, e.g.
            ' login "u1" and id 15 give "u1" + separator + "15".
            a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1)("id") = l_drw_programacion("usuario") & m_str_separadorTecnicos & l_drw_programacion("id")
            ' Grid and dropdown are rebuilt only after the table has changed, so they show the new
            ' technician.
            s_cargargrillatecnicos()
            cargarDrptecnicos()

            s_cargarProgramadas(True)
        End If
    End Sub

    ''' <summary>
    ''' Writes one label per active tempario of the work order into div_menu.
    ''' </summary>
    Public Sub s_mostrarValoresdeTemparios()
        Dim l_int_idOt As Integer = CInt(Request.QueryString("idot"))
        Dim l_dtt_tempario As DataTable = doc_documento_catalogo_tempario.f_dttdoc_documento_catalogo_temparios("active=1 and id_documento=" & l_int_idOt, "id", "[cat_catalogo.tempario_catalogo.tempario] as tempario", f_str_empresaActual("doc_itemdocumento"))
        Dim l_int_contador As Integer = 0

        ' InnerHtml is appended to and never cleared, so each call adds the whole list again.
        For Each l_drw_tempario As DataRow In l_dtt_tempario.Rows
            Dim l_str_tempario As String = CStr(l_drw_tempario("tempario"))

            ' Label ids run lbl_tempario_ot_0, _1, … in row order; runat and visible inside this
            ' HTML string are plain text for the browser and create no server controls.
            div_menu.InnerHtml += "<label id=""lbl_tempario_ot_" & l_int_contador & """ runat=""server"" visible=""true"" style=""color:chocolate;"" class=""bloque text-primary"">" & l_str_tempario & "</label>"
            l_int_contador += 1
        Next
    End Sub

    ''' <summary>
    ''' Sets up the page: resource texts for labels and placeholders, hidden panels, client-side
    ''' click scripts, the work-order header, the checklist size, three lists of suggested texts and
    ''' the saved user-group preference.
    ''' </summary>
    Private Sub s_inicializarcontroles()
        lbl_inicio.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "inicio")
        lbl_fin.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "fin")
        lbl_chequeo.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "listaschequeo")
        lbl_horometro.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "equ_trazabilidad_horometro")
        lbl_actividad.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "cat_catalogo_actividad_catalogo_actividad")
        lbl_trabajos.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_trabajos")
        lbl_tecnico.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "tecnico")
        lbl_falla.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "equ_falla_falla")
        lbl_gastos.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "gas_gasto_gasto")
        lbl_subCat.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "cat_subtipocatalogo_subtipocatalogo")


        lbl_secchequeo.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "chequeo")
        lbl_secinfo.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "infobasica")
        lbl_sectecnicos.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "tecnico")
        lbl_sectiempos.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "tiempos")
        lbl_secvariables.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "variables")

        lbl_estado.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "equ_estadoequipo_estadoequipo")
        lbl_name_horometro.InnerText = ""

        lbl_evaluacion.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "doc_pregunta_id_evaluacion")
        lbl_encuestado.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "doc_documento_evaluacion_personaencuestada")
        lbl_tareas.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_gen", "tareas")

        lbl_porcentajes.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "lbl_porcentaje")
        lbl_tipoevaluacion.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "lbl_tipoevaluacion")
        lbl_secfalla.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "fallas")
        lbl_secgastos.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "gastos")


        lbl_compromisos.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_compromisos")
        lbl_recomendaciones.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_recomendaciones")
        lbl_diagnostico.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_diagnostico")
        lbl_sugeridos.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "ort_reportetecnico_sugeridos")
        lbl_canalServicio.InnerText = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "ort_reportetecnico_canalServicio")
        lbl_codigo.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_codigo")
        lbl_comentario.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_programacion_comentario")
        ' The "no faults" label gets its text but stays hidden until other code shows it.
        lbl_sinFallas.Visible = False
        lbl_sinFallas.InnerText = f_str_textoDesdeArchivoRecurso("res_metadata", "lbl_sinFallas")

        txt_actividades.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_metadata", "hdl_actividades"))

        cbl_mostrarTodo.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cbl_mostrarTodo")
        cbl_selecTodo.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "cbl_actividadesTodas")
        chb_recordarCompromiso.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "recordar")
        chb_recordarRecomendaciones.Text = f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "recordar")
        chb_grupo.Text = f_str_textoDesdeArchivoRecurso("res_metadata", "doc_reporte_tecnico_grupo")

        ' These controls start hidden; other code has to show them when there is data.
        lbl_sinEquipos.Visible = False
        lbl_sinVariables.Visible = False
        lbl_modelos.Visible = False
        drp_modelos.Visible = False
        lbl_catalogo.Visible = False

        img_sammLogo.ResolveUrl("/")

        'iconos de guardar y firmar
        loaderG.Attributes.Add("style", "display:none")
        ' Loader and sign icons start hidden; the click scripts below show them for a moment.
        signIcon.Attributes.Add("style", "display:none")

        ' On the browser the save icon is swapped for the loader for 2000 ms and then swapped
        ' back; this is a fixed timer, not linked to when the server answers.
        lnk_guardar.Attributes.Add("onClick", "$('.saveIcon').css('display','none'); $('.loaderG').css('display','inline-block'); setTimeout(function(){$('.saveIcon').css('display','inline-block');$('.loaderG').css('display','none');}, 2000);")
        ' Same 2000 ms swap for signing, between .signIconI and .signIcon.
        lnk_firmar.Attributes.Add("onClick", "$('.signIconI').css('display','none'); $('.signIcon').css('display','inline-block');setTimeout(function(){$('.signIconI').css('display','inline-block');$('.signIcon').css('display','none');}, 2000);")


        ' With an "idot" value present, TryParse turns non-numeric text into 0, and the query then
        ' runs with id=0.
        If Me.Request.QueryString("idot") IsNot Nothing Then
            Dim l_int_idOt As Integer = 0
            Integer.TryParse(Me.Request.QueryString("idot"), l_int_idOt)
            Dim l_dtt_Ot As DataTable = doc_documento.f_dttdoc_documentos("active = 1 and id=" & l_int_idOt, "", "", f_str_empresaActual())

            ' When the work order is found, its link shows prefix and number joined by "-", e.g.
            ' prefix "OT" and number 125 give "OT-125", opening in a new tab; the description is
            ' HTML-encoded.
            If l_dtt_Ot.Rows.Count > 0 Then
                lbl_infoOT.InnerHtml = "<div><a style='text-decoration:none;' href='" + f_str_sitioWeb() + "/forms/doc/doc_documento_ot.aspx?id=" + CStr(l_int_idOt) + "' target='_blank'>" & l_dtt_Ot.Rows(0)("prefijo") & "-" & l_dtt_Ot.Rows(0)("documento_numero") & "</a></div>"
                txt_descripcionOT.InnerHtml = "<p style='text-align:justify; margin-left:5px;'>" & Server.HtmlEncode(l_dtt_Ot.Rows(0)("documento").ToString) & "</p>"
                hyp_link.NavigateUrl = f_str_sitioWeb() + "/forms/doc/doc_documento_ot.aspx?id=" + CStr(l_int_idOt)
                lnk_guardar.Enabled = True
                lnk_firmar.Enabled = True
                ' The files button is only set up when the work order exists.
                s_inicializarBotonArchivo()
            Else
                ' Without a matching work order, saving and signing are disabled.
                lnk_guardar.Enabled = False
                lnk_firmar.Enabled = False
            End If

        Else
            ' Without "idot", the back link points to the site root and the work-order section is
            ' hidden.
            hyp_link.NavigateUrl = f_str_sitioWeb()
            sec_infoOT.Visible = False
        End If

        msg_Error.Visible = False
        msg_Info.Visible = False
        msg_errorSug.Visible = False
        msg_infoSug.Visible = False


        txt_sugeridos.Visible = False

        msg_Error.Attributes.Add("style", "padding-left:30px;")
        msg_Info.Attributes.Add("style", "padding-left:30px;")


        ' The cancel link asks for confirmation with the resource message; returning false on
        ' "Cancel" stops the postback.
        lnk_cancela.Attributes.Add("onclick", "javascript:if(!confirm('" & f_str_textoDesdeArchivoRecurso("res_mensajes", "deseaCancelar") & "')){return false;};")

        txt_horaInicio.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_horaInicio"))
        txt_horaFin.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_horaFin"))
        txt_inicio.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_inicio"))
        txt_fin.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_fin"))

        ' Reads the checklist row count from configuration; Rows(0) needs that config row to exist
        ' and throws an exception when it is missing.
        Dim l_dtt_contador As DataTable = gen_config.f_dttgen_configes("modulo = 'ots' and config='registrosEnCheckList'", "eid", "valor", f_str_empresaActual)
        a_int_cantidadReg = CInt(l_dtt_contador.Rows(0)("valor"))

        ' Suggested texts for the work box; each item shows textodefecto, and the matching full
        ' texto is kept in an array.
        Dim l_dtt_txtdefecto As DataTable = gui_textoDefecto.f_dttgui_textoDefectos("gui_campotexto_campotexto_codigo='txt_trabajos' and gui_campotexto_id_funcionalidad=314", "", "id,textodefecto,texto", "01")

        If l_dtt_txtdefecto.Rows.Count > 0 Then
            div_txtDefecto.Visible = True
            Dim l_int_contador As Integer = 0
            ' The array is sized to the row count and filled in row order, so array index i holds
            ' the text for radio item i; column lookups ignore case, so "textoDefecto" finds
            ' "textodefecto".
            Dim l_arr_texto(l_dtt_txtdefecto.Rows.Count - 1) As String

            For Each l_drw_defecto As DataRow In l_dtt_txtdefecto.Rows
                Dim l_lit_defectoTexto As New ListItem

                l_arr_texto(l_int_contador) = CStr(l_drw_defecto("texto"))
                l_lit_defectoTexto.Text = CStr(l_drw_defecto("textoDefecto"))

                l_lit_defectoTexto.Attributes.Add("style", "color:#337ab7; margin:5px;padding:5px;")
                rbl_defecto.Items.Add(l_lit_defectoTexto)
                l_int_contador += 1
            Next

            ' The array is stored only after the loop, once every row has been added.
            a_arr_txtDefecto = l_arr_texto
        Else
            ' With no suggestions the div gets a message and the radio list stays empty.
            div_txtDefecto.InnerHtml = "No hay textos sugeridos"
        End If

        ' Same pattern for the commitments box, with its own radio list and array.
        Dim l_dtt_txtdefectoCom As DataTable = gui_textoDefecto.f_dttgui_textoDefectos("gui_campotexto_campotexto_codigo='txt_compromisos' and gui_campotexto_id_funcionalidad=314", "", "id,textodefecto,texto", "01")

        If l_dtt_txtdefectoCom.Rows.Count > 0 Then
            div_txtDefecto.Visible = True
            Dim l_int_contador As Integer = 0
            Dim l_arr_texto(l_dtt_txtdefectoCom.Rows.Count - 1) As String

            For Each l_drw_defecto As DataRow In l_dtt_txtdefectoCom.Rows
                Dim l_lit_defectoTexto As New ListItem

                l_arr_texto(l_int_contador) = CStr(l_drw_defecto("texto"))
                l_lit_defectoTexto.Text = CStr(l_drw_defecto("textoDefecto"))

                l_lit_defectoTexto.Attributes.Add("style", "color:#337ab7; margin:5px;padding:5px;")
                rbl_defectoCom.Items.Add(l_lit_defectoTexto)
                l_int_contador += 1
            Next

            a_arr_txtDefectoCom = l_arr_texto
        Else
            div_comDefecto.InnerHtml = "No hay textos sugeridos"
        End If

        ' Same pattern for the recommendations box.
        Dim l_dtt_txtdefectoRec As DataTable = gui_textoDefecto.f_dttgui_textoDefectos("gui_campotexto_campotexto_codigo='txt_recomendaciones' and gui_campotexto_id_funcionalidad=314", "", "id,textodefecto,texto", "01")

        If l_dtt_txtdefectoRec.Rows.Count > 0 Then
            div_txtDefecto.Visible = True
            Dim l_int_contador As Integer = 0
            Dim l_arr_texto(l_dtt_txtdefectoRec.Rows.Count - 1) As String

            For Each l_drw_defecto As DataRow In l_dtt_txtdefectoRec.Rows
                Dim l_lit_defectoTexto As New ListItem

                l_arr_texto(l_int_contador) = CStr(l_drw_defecto("texto"))
                l_lit_defectoTexto.Text = CStr(l_drw_defecto("textoDefecto"))

                l_lit_defectoTexto.Attributes.Add("style", "color:#337ab7; margin:5px; padding:5px;")
                rbl_defectoRec.Items.Add(l_lit_defectoTexto)
                l_int_contador += 1
            Next

            a_arr_txtDefectoRec = l_arr_texto
        Else
            div_recDefecto.InnerHtml = "No hay textos sugeridos"
        End If

        ' When the commitments box is hidden, a startup script hides its suggestion block on the
        ' client; the two scripts use different keys, so both can register.
        If txt_compromisos.Visible = False Then
            ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "Texto descripción compromisos", "$('#div_defectoCom').css('display','none');", True)
        End If

        If txt_recomendaciones.Visible = False Then
            ScriptManager.RegisterStartupScript(Me.Page, Me.Page.GetType(), "Texto descripción recomencaciones", "$('#div_defectoRec').css('display','none');", True)
        End If

        ' The preference key is built from the page file name without extension, e.g.
        ' ".../servicio_reporte.aspx" gives "grupoUsuario_servicio_reporte" via the enum name.
        Dim l_str_url As String = System.Web.HttpContext.Current.Request.Url.AbsolutePath
        Dim l_arr_partPath As String() = l_str_url.Split("/"c)
        Dim l_str_archivoAspx As String = l_arr_partPath(l_arr_partPath.Length - 1)
        Dim l_arr_spArchivoAspx As String() = l_str_archivoAspx.Split("."c)
        Dim l_str_keyPref As String = enu_preferencias.grupoUsuario.ToString() + "_" + l_arr_spArchivoAspx(0)

        Dim l_str_valorPref As String = f_str_leerPreferencia(l_str_keyPref)
        ' The stored value is read as a comma list; it is applied only when there are at least two
        ' parts, and the first part must be "True" or "False" for CBool, otherwise CBool throws.
        Dim l_arr_grupo As String() = l_str_valorPref.Split(","c)

        If l_arr_grupo.Length > 1 Then
            chb_grupo.Checked = CBool(l_arr_grupo(0))
            seleccionarGrupoUsuario()
        End If
    End Sub

    ''' <summary>
    ''' Shows the files button only when the current role has the "archivos" toolbar permission on
    ''' doc_documento_ot.
    ''' </summary>
    Private Sub s_inicializarBotonArchivo()
        Dim l_obj_seguridad As samm_logica.Seguridad = New samm_logica.Seguridad

        ' Permissions for the role are loaded before the check, using the same role value for both
        ' calls.
        l_obj_seguridad.s_setPermisos(CInt(f_str_rolActual()))

        If l_obj_seguridad.f_bol_tienePermisoEnBarraHerramientas(CInt(f_str_rolActual()), "doc_documento_ot", "archivos") Then
            div_Archivo.Visible = True
            ' The click opens a popup for files of this work order; CInt on "idot" throws on
            ' non-numeric text, and "return false" prevents a postback.
            lnk_Archivo.Attributes("onclick") = "javascript:popup_ventanaNuevo('-','' ,'' ,'' ,'&t=arc&tab=doc_documento_ot&id=" & CStr(CInt(Request.QueryString("idot"))) & "');return false;"
            lnk_Archivo.Text = "<i class=""fa fa-files-o fa-2x"" aria-hidden=""true""></i> Archivos"
        Else
            div_Archivo.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Binds the subtype dropdown and then inserts "-Seleccione-" with value "0" at index 0;
    ''' because it is inserted after DataBind, that entry stays at the top.
    ''' </summary>
    Private Sub s_cargarSubCat()
        Dim l_dtt_subCat As DataTable = cat_subtipoCatalogo.f_dttcat_subtipoCatalogos("active = 1 and id_tipoCatalogo=6", "", "", "")

        Me.drp_subCat.DataSource = l_dtt_subCat
        Me.drp_subCat.DataTextField = "subtipoCatalogo"
        Me.drp_subCat.DataValueField = "id"
        Me.drp_subCat.DataBind()
        Me.drp_subCat.Items.Insert(0, New ListItem("-Seleccione-", "0"))
    End Sub

    ''' <summary>
    ''' p_filtro is appended directly after the base condition, so a caller must start it with " and
    ''' …".
    ''' </summary>
    Private Sub s_cargarGastos(Optional p_filtro As String = "")
        Dim l_str_filtroGastos As String = "active=1 and (periodoalquiler=0 or periodoalquiler is null)" + p_filtro
        ' The value field joins id and inventory code with "-", e.g. id 42 and code "A7" give
        ' "42-A7", while the text shows the catalog name.
        Dim l_dtt_gastos As DataTable = capadatos.samm_datos.cat_catalogo_otro.f_dttcat_catalogo_otros(l_str_filtroGastos, "", "cast(id  as varchar(MAX)) +'-'+cat_catalogo_otro_codigoinventario  as id ,[catalogo.otro] as otro,cat_catalogo_otro_codigoinventario as codigoinventario  ", "")

        drp_gastos.DataSource = l_dtt_gastos
        drp_gastos.DataTextField = "otro"
        drp_gastos.DataValueField = "id"
        drp_gastos.DataBind()
        drp_gastos.Items.Insert(0, New ListItem("-Seleccione-", "0"))


        ' a_str_conVal works as a first-call flag: for String, "= Nothing" is also true for "",
        ' and only then is an empty gastos table with five columns created, so later calls keep
        ' the rows already there.
        If a_str_conVal = Nothing Then
            a_str_conVal = "convalor"
            a_dtt_gastos = New DataTable

            If a_dtt_gastos.Columns.Count = 0 Then
                a_dtt_gastos.Columns.Add("id")
                a_dtt_gastos.Columns.Add("gasto")
                a_dtt_gastos.Columns.Add("codigoinventario")
                a_dtt_gastos.Columns.Add("cantidad", GetType(Integer))
                a_dtt_gastos.Columns.Add("valor", GetType(Double))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates an expense header for the current user, links it to the technical report and then
    ''' writes one detail for each row of the expenses grid, returning all result texts joined.
    ''' </summary>
    Private Function f_str_crearGasto(p_int_reporte As Integer, p_int_ot As Integer) As String
        Dim l_obj_gasto As gas_gasto = New gas_gasto(f_int_usuarioActual)
        Dim l_obj_reporte As ort_reporteTecnico = New ort_reporteTecnico(p_int_reporte, f_int_usuarioActual)
        Dim l_str_resultado As String = ""
        Dim l_dtt_doc As DataTable

        l_obj_gasto.a_dat_fecha_ff = Now
        l_obj_gasto.a_int_id_tipogasto = 2
        l_obj_gasto.a_int_id_estadoTipoDocumento = Documento.f_int_estadoDocumento("NUE", 0, f_str_empresaActual("doc_estadoTipoDocumento"))
        l_obj_gasto.a_int_id_usuario_solicitante = f_int_usuarioActual()
        ' The number is the next one after the highest number stored for this company.
        l_obj_gasto.a_int_numero = f_int_siguenteGasto(f_str_empresaActual("gas_gasto"))
        l_obj_gasto.a_str_concepto = txt_trabajos.Text
        l_dtt_doc = doc_documento.f_dttdoc_documentos("active = 1 and id=" & CInt(Me.Request.QueryString("idot")), "", "", f_str_empresaActual())
        ' The expense name is the work order's prefix and number, e.g. "OT-125"; Rows(0) requires
        ' that the work order exists and is active.
        l_obj_gasto.a_str_gasto = l_dtt_doc.Rows(0)("prefijo") & "-" & l_dtt_doc.Rows(0)("documento_numero")

        ' a_int_id is read only after this insert, so the report update and the details use
        ' whatever id the insert leaves on the object.
        l_str_resultado += l_obj_gasto.f_strInsertar(f_str_licencia(True), f_str_empresaActual("gas_gasto"), Nothing)
        l_obj_reporte.a_int_id_gasto = l_obj_gasto.a_int_id
        l_str_resultado += l_obj_reporte.f_strActualizar(Nothing)
        l_str_resultado += f_str_guardarDetalleGasto(l_obj_gasto.a_int_id, p_int_ot)

        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Returns the highest stored number plus one, e.g. a highest number of 57 gives 58; with no
    ''' expenses yet it returns 1.
    ''' </summary>
    Private Function f_int_siguenteGasto(p_str_eid As String) As Integer
        Dim l_dtt_gastos As DataTable = gas_gasto.f_dttgas_gastos("", "numero desc", "top 1 numero", p_str_eid)
        If l_dtt_gastos.Rows.Count > 0 Then
            f_int_siguenteGasto = CInt(l_dtt_gastos.Rows(0)("numero") + 1)
        Else
            f_int_siguenteGasto = 1
        End If
    End Function

    ''' <summary>
    ''' For each grid row, inserts an expense detail and then a record linking it to the work order,
    ''' using the id of the detail just inserted.
    ''' </summary>
    Private Function f_str_guardarDetalleGasto(p_int_gasto As Integer, p_int_ot As Integer) As String
        Dim l_str_resultado As String = ""
        Dim l_obj_detGasto As gas_detalleGasto
        Dim l_obj_detalle As gas_documento_ot_detalleGasto

        For Each l_grw_filaGasto As GridViewRow In grd_gastos.Rows
            l_obj_detGasto = New gas_detalleGasto(f_int_usuarioActual)
            l_obj_detalle = New gas_documento_ot_detalleGasto(f_int_usuarioActual)

            l_obj_detGasto.a_int_id_gasto = p_int_gasto

            Dim l_txt_descripcion As TextBox = CType(l_grw_filaGasto.FindControl("txt_gastoDescripcion"), TextBox)
            Dim l_imb_elimina As ImageButton = CType(l_grw_filaGasto.FindControl("imb_eliminar"), ImageButton)

            Dim l_txt_valor As TextBox = CType(l_grw_filaGasto.FindControl("txt_valor"), TextBox)
            ' Value and quantity are set only when their text is numeric; otherwise the object
            ' keeps its default value.
            If IsNumeric(l_txt_valor.Text) Then
                l_obj_detGasto.a_dbl_valor = CDbl(l_txt_valor.Text)
            End If

            ' Every detail gets the report's start date and time, parsed the same way as the
            ' hour-meter reading.
            l_obj_detGasto.a_dat_fecha_ff = CDate(txt_inicio.Text + " " + txt_horaInicio.Text)

            ' The catalog id comes from the delete button's CommandArgument, which must be an
            ' integer for CInt.
            l_obj_detGasto.a_int_id_catalogo = CInt(l_imb_elimina.CommandArgument)

            Dim l_txt_cantidad As TextBox = CType(l_grw_filaGasto.FindControl("txt_cantidad"), TextBox)
            If IsNumeric(l_txt_cantidad.Text) Then
                l_obj_detGasto.a_dbl_cantidad = CDbl(l_txt_cantidad.Text)
            End If

            l_obj_detGasto.a_str_detalleGasto = l_txt_descripcion.Text

            l_str_resultado += l_obj_detGasto.f_strInsertar(f_str_licencia(True), f_str_empresaActual(), Nothing)
            l_obj_detalle.a_int_id_documento_ot = p_int_ot
            l_obj_detalle.a_int_id_detalleGasto = l_obj_detGasto.a_int_id
            l_str_resultado += l_obj_detalle.f_strInsertar(f_str_licencia(True), f_str_empresaActual(), Nothing)
        Next

        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Follows the chain from work order to equipment to equipment catalog and binds the
    ''' fault-analysis rows for that catalog entry.
    ''' </summary>
    Private Sub s_cargarFalla()
        Dim l_obj_ot As doc_documento_ot = New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_obj_equipo As equ_equipo = New equ_equipo(l_obj_ot.a_int_id_equipo, -1)
        Dim l_obj_catEquipo As cat_catalogo_equipo = New cat_catalogo_equipo(l_obj_equipo.a_int_id_catalogo_equipo, -1)
        Dim l_dtt_falla As DataTable

        ' The catalog id is also stored in a hidden field, so client-side code can read it.
        hd_idCatEquipo.Value = CStr(l_obj_catEquipo.a_int_id)
        ' The filter text closes a parenthesis and adds a group by on id_falla, and the column
        ' list takes max(equ_falla_falla) per group, so each id_falla is listed once with one
        ' name.
        l_dtt_falla = equ_analisisFalla.f_dttequ_analisisFallas("[id_catalogo.equipo] = " & l_obj_catEquipo.a_int_id & ") group by (id_falla", "id_falla", "id_falla, max(equ_falla_falla) falla", "")

        grd_falla.DataSource = l_dtt_falla
        grd_falla.DataBind()

    End Sub

End Class
