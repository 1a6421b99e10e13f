#Region "Imports"

Imports capadatos.samm_datos
Imports samm_logica
Imports reportes
Imports System.Web.UI.WebControls
Imports System.DBNull
Imports System.Web.UI
Imports App_GlobalResources

#End Region

Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

    ''' <summary>
    ''' Runs every check needed before the report can be saved and returns the failures as
    ''' concatenated HTML list items, so an empty string means nothing failed. The basic-information
    ''' checks in f_str_validacioninfobasica run first and head the result. The sections named in
    ''' the company's "ots" report-sections setting then add their own messages, followed by the
    ''' fixed-visit catalog check at the end. The order opened from the "idot" query string and its
    ''' equipment are loaded up front because the hour-meter check needs the equipment's catalog.
    ''' </summary>
    Private Function f_str_validaciones() As String
        Dim l_str_resultado As String = ""
        Dim l_ort_documento As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_obj_equipo As New equ_equipo(l_ort_documento.a_int_id_equipo, -1)

        Dim l_str_configs As String
        ' The setting is a comma-separated list of integer section codes. Sections are checked in
        ' the listed order, and that order sets the order of the messages. Every entry passes
        ' through CInt, so an empty setting or a non-numeric entry raises an error instead of
        ' being skipped.
        l_str_configs = Aplicacion.f_str_parametroGeneral(enu_config.seccionesReporte.ToString(), "ots", f_str_empresaActual)
        ' This call also fills a_dtt_tecnicos when it is Nothing, which the tecnico case below
        ' relies on.
        l_str_resultado = f_str_validacioninfobasica()

        lbl_chequeo.Visible = False

        For Each l_str_config As String In l_str_configs.Split(",")
            Select Case CInt(l_str_config)
                Case enu_config.fechahora
                    ' A message is added only when start and end fall on the same non-empty date
                    ' and also at the same hour, which gives a zero-length interval.
                    If txt_inicio.Text = txt_fin.Text AndAlso txt_inicio.Text <> "" Then
                        If txt_horaFin.Text = txt_horaInicio.Text Then
                            l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "fechasIguales") & "</li>"
                        End If
                    End If
                    ' The start date box and the end hour box are tested here. Either one being
                    ' blank adds the empty-dates message.
                    If txt_inicio.Text = "" Or txt_horaFin.Text = "" Then
                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "fechaVacias") & "</li>"
                    End If
                Case enu_config.chequeo
                    Dim drp_valor As System.Web.UI.WebControls.DropDownList

                    ' Each checklist row is checked for a missing required answer. The rfv_texto
                    ' validator's Enabled flag decides whether each visible input kind (text,
                    ' hour, list, checkboxes) is required. On the first missing answer, one
                    ' "chequeo" message is added, signIcon is hidden, signIconI is shown, and Exit
                    ' For leaves the row loop, so at most one such message is produced per call.
                    For Each Fila As GridViewRow In grd_chequeo.Rows
                        Dim txt_valor As TextBox = Fila.FindControl("txt_valor")
                        Dim txt_lista As TextBox = Fila.FindControl("txtDescList")
                        Dim txt_hora As TextBox = Fila.FindControl("txt_hora")
                        drp_valor = Fila.FindControl("drp_valor")
                        Dim chb_valor As System.Web.UI.WebControls.CheckBoxList = Fila.FindControl("chb_valor")
                        Dim hdd_idatributo As System.Web.UI.WebControls.HiddenField = Fila.FindControl("hdd_idatributo")
                        Dim hdd_id As System.Web.UI.WebControls.HiddenField = Fila.FindControl("hdd_id")
                        Dim rfv_lista As RequiredFieldValidator = Fila.FindControl("rfv_lista")
                        Dim rfv_texto As RequiredFieldValidator = Fila.FindControl("rfv_texto")

                        ' Rows whose hidden attribute id is empty are not attribute rows and are
                        ' skipped completely.
                        If Not String.IsNullOrEmpty(hdd_idatributo.Value) Then
                            If txt_valor.Visible Then
                                If rfv_texto.Enabled = True Then
                                    If txt_valor.Text = "" Then

                                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "chequeo") & "</li>"
                                        signIcon.Attributes.Add("style", "display:none")
                                        signIconI.Attributes.Add("style", "display:inline-block")
                                        Exit For
                                    End If
                                End If
                            End If
                            If txt_hora.Visible Then
                                If rfv_texto.Enabled = True Then
                                    If txt_hora.Text = "" Then
                                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "chequeo") & "</li>"
                                        signIcon.Attributes.Add("style", "display:none")
                                        signIconI.Attributes.Add("style", "display:inline-block")
                                        Exit For
                                    End If
                                End If
                            End If
                            If drp_valor.Visible Then
                                If rfv_texto.Enabled = True Then
                                    ' A selected value of "0" counts as no choice made. VB
                                    ' compares the string value numerically with 0 here.
                                    If drp_valor.SelectedValue = 0 Then
                                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "chequeo") & "</li>"
                                        signIcon.Attributes.Add("style", "display:none")
                                        signIconI.Attributes.Add("style", "display:inline-block")
                                        Exit For
                                    End If
                                End If
                            End If
                            If chb_valor.Visible Then
                                If rfv_texto.Enabled = True Then
                                    ' CheckBoxList.SelectedValue returns the value of the first
                                    ' checked item, or an empty string when no item is checked.
                                    If chb_valor.SelectedValue = "" Then
                                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "chequeo") & "</li>"
                                        signIcon.Attributes.Add("style", "display:none")
                                        signIconI.Attributes.Add("style", "display:inline-block")
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next

                ' The fallas and gastos sections have no validation. They are only saved in
                ' f_str_guardarSecciones.
                Case enu_config.fallas

                Case enu_config.tecnico
                    ' The technician table has already been loaded by f_str_validacioninfobasica,
                    ' so an empty table means no technician was assigned.
                    If Me.a_dtt_tecnicos.Rows.Count = 0 Then
                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "seleccioneTecnico") & "</li>"
                    End If
                Case enu_config.actividades
                    ' A missing activities table and an empty one produce the same message.
                    If Not Me.a_dtt_actividades Is Nothing Then
                        If Me.a_dtt_actividades.Rows.Count = 0 Then
                            l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "seleccioneActividad") & "</li>"
                        End If
                    Else
                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "seleccioneActividad") & "</li>"
                    End If

                Case enu_config.horometro
                    ' Both branches apply only when the equipment's catalog handles an hour meter.
                    ' A blank reading or a blank start date and hour gives the empty message.
                    ' Otherwise the reading is checked against the equipment at the start date and
                    ' hour, and any text that check returns is wrapped as a list item.
                    If (String.IsNullOrEmpty(txt_horometro.Text) Or String.IsNullOrEmpty((txt_inicio.Text & " " & txt_horaInicio.Text).Trim)) And Equipo.f_bol_manejaHorometro(l_obj_equipo.a_int_id_catalogo_equipo) Then
                        l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "horometrofechavacio") & "</li>"
                    ElseIf Equipo.f_bol_manejaHorometro(l_obj_equipo.a_int_id_catalogo_equipo) Then
                        Dim l_str_resultadoHorometro As String = Equipo.f_str_horometroValido(txt_horometro.Text, l_ort_documento.a_int_id_equipo, CDate(txt_inicio.Text & " " & txt_horaInicio.Text))
                        If l_str_resultadoHorometro <> "" Then
                            l_str_resultado = l_str_resultado & "<li>" & Equipo.f_str_horometroValido(txt_horometro.Text, l_ort_documento.a_int_id_equipo, CDate(txt_inicio.Text & " " & txt_horaInicio.Text)) & "</li>"
                        Else
                            ' This branch is reached only when the validity check returned an
                            ' empty string, so it adds nothing to the result.
                            l_str_resultado = l_str_resultado + Equipo.f_str_horometroValido(txt_horometro.Text, l_ort_documento.a_int_id_equipo, CDate(txt_inicio.Text & " " & txt_horaInicio.Text))
                        End If

                    End If
                Case enu_config.gastos

                Case enu_config.canalservicio
                    ' Index 0 is treated as the unselected entry of the service-channel list.
                    If drp_canalServicio.SelectedIndex = 0 Then
                        l_str_resultado = l_str_resultado & "<br />" & "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "seleccioneCanalServicio") & "</li>"
                    End If
                Case enu_config.diagnostico
                    'aquí valido si el diagnostico es obligatorio o no
                    Dim dtt_columnasDiagostico As New Data.DataView(capadatos.samm_datos.columnas.f_dtt_columnas("ort_reporteTecnico"), "columna = 'diagnostico'", "", Data.DataViewRowState.CurrentRows)
                    If dtt_columnasDiagostico.ToTable().Rows.Count > 0 Then
                        If dtt_columnasDiagostico.ToTable().Rows(0)("requerido") = True AndAlso String.IsNullOrEmpty(txt_diagnostico.Text) Then
                            l_str_resultado = l_str_resultado & "<br />" & "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "diagnosticoVacio") & "</li>"
                        ElseIf dtt_columnasDiagostico.ToTable().Rows(0)("requerido") = True AndAlso txt_diagnostico.Text.Trim(" ") = "" Then
                            l_str_resultado = l_str_resultado & "<br />" & "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "diagnosticoVacio") & "</li>"
                        End If
                    End If
            End Select
        Next
        ' When the times panel is hidden, the report depends on the company's activity catalog
        ' entries with code SAMMVF. A message is added if none exist.
        If div_tiempos.Visible = False Then
            Dim dtt_actividadesBase As Data.DataTable
            dtt_actividadesBase = cat_catalogo_actividad.f_dttcat_catalogo_actividades("cat_catalogo_actividad_catalogo_codigo ='SAMMVF'", "", "id,[catalogo.actividad] as actividad,duracionEstimada as duracion", f_str_empresaActual("cat_catalogo.actividad"))
            If dtt_actividadesBase.Rows.Count = 0 Then
                l_str_resultado = l_str_resultado & " <br/><li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "sinVisitasFija") & "</li>"
            End If
        End If


        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Saves each section listed in the same "ots" report-sections setting that f_str_validaciones
    ''' reads, in the listed order. The messages returned by each section saver are concatenated
    ''' into the result. Sections with no case here (such as fechahora, tecnico, canalservicio and
    ''' diagnostico) are not saved by this method. Several sections are skipped when their data is
    ''' absent: chequeo needs a_bol_existeChequeo, gastos needs rows in its grid, and sugeridos and
    ''' estadoEquipo need their panels to be visible.
    ''' </summary>
    Private Function f_str_guardarSecciones(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String

        Dim l_str_resultado As String = ""
        Dim l_str_configs As String
        l_str_configs = Aplicacion.f_str_parametroGeneral(enu_config.seccionesReporte.ToString(), "ots", f_str_empresaActual)
        For Each l_str_config As String In l_str_configs.Split(",")
            Select Case CInt(l_str_config)

                Case enu_config.chequeo
                    If a_bol_existeChequeo Then
                        l_str_resultado = l_str_resultado + f_str_registrarchequeo(p_int_reporte, p_int_ot)
                    End If
                Case enu_config.fallas
                    l_str_resultado = l_str_resultado & f_str_guardarfallas(p_int_reporte, p_int_ot)
                Case enu_config.actividades
                    l_str_resultado = l_str_resultado + f_str_guardartiempos(p_int_reporte, p_int_ot)
                Case enu_config.horometro
                    l_str_resultado = l_str_resultado + f_str_guardarHorometro(p_int_reporte, p_int_ot)
                Case enu_config.variables
                    l_str_resultado = l_str_resultado & f_str_guardarvariables(p_int_reporte, p_int_ot)
                Case enu_config.encuestas
                    l_str_resultado = l_str_resultado & f_str_guardarEncuesta(p_int_reporte, p_int_ot)
                Case enu_config.programar
                    l_str_resultado = l_str_resultado & f_str_guardarTarea(p_int_reporte, p_int_ot)
                Case enu_config.gastos
                    If grd_gastos.Rows.Count > 0 Then
                        l_str_resultado = l_str_resultado + f_str_crearGasto(p_int_reporte, p_int_ot)
                    End If

                Case enu_config.sugeridos
                    If div_sugeridos.Visible = True Then
                        l_str_resultado = l_str_resultado & f_str_agregarSugeridos(p_int_reporte)
                    End If
                Case enu_config.estadoEquipo
                    If div_Estado.Visible = True Then
                        l_str_resultado = l_str_resultado & f_str_guardarEstadoEquipo(p_int_reporte, p_int_ot)
                    End If
            End Select
        Next

        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Checks, in this order, the work description, that both dates are present, that neither date
    ''' is in the future, and that the start is not after the end. Each of these returns a single
    ''' message at the first failure. Only if all of them pass does it check each technician for
    ''' schedule overlaps, and those overlap messages accumulate.
    ''' </summary>
    Private Function f_str_validacioninfobasica() As String
        ' The technician table is loaded here on demand, so later code can read a_dtt_tecnicos
        ' without a null check.
        If Me.a_dtt_tecnicos Is Nothing Then Me.s_cargartecnicos(False)
        If String.IsNullOrEmpty(Me.txt_trabajos.Text) Then Return "<li>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "faltatrabajos") & "</li>"

        Dim l_str_fechaInicio As String = Me.txt_inicio.Text & " " & Me.txt_horaInicio.Text, l_str_fechaFin As String = Me.txt_fin.Text & " " & Me.txt_horaFin.Text
        ' Each joined string always contains the separating space, so the IsNullOrEmpty tests
        ' cannot match. It is the Trim test that catches a date and hour that are both blank.
        If String.IsNullOrEmpty(l_str_fechaInicio) Or String.IsNullOrEmpty(l_str_fechaFin) Or _
            l_str_fechaInicio.Trim(" ") = "" Or l_str_fechaFin.Trim(" ") = "" Then
            Return "<li>" & f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "seleccioneFecha") & "</li>"
        End If

        ' CDate parses the joined date and hour with the current culture, so the boxes must hold
        ' text that parses in that culture.
        If CDate(txt_inicio.Text & " " & txt_horaInicio.Text) > Now() Or CDate(txt_fin.Text & " " & txt_horaFin.Text) > Now() Then
            Return "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "fechasfuturas") & "</li>"
        End If

        If CDate(txt_inicio.Text & " " & txt_horaInicio.Text) > CDate(txt_fin.Text & " " & txt_horaFin.Text) Then
            Return "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "fechasfinmenor") & "</li>"
        End If


        Dim l_str_validarCruces As String = ""
        Dim l_int_validacru As Integer = 0
        ' One programming object is reused for every technician. Only the user id changes between
        ' iterations, while the start comes from the form and the duration from
        ' f_dbl_duracionDigitada.
        Dim p_obj_programa As New ort_programacion(0, -1)
        p_obj_programa.a_dat_desde_fh = CDate(txt_inicio.Text & " " & txt_horaInicio.Text)
        p_obj_programa.a_dbl_duracion = f_dbl_duracionDigitada()

        For Each row As Data.DataRow In Me.a_dtt_tecnicos.Rows
            ' A technician id may hold two parts joined by m_str_separadorTecnicos, and the part
            ' after the separator is used as the user id. For example, an id of 5, separator, 12
            ' gives user 12, while a plain 12 is used as it stands.
            If row.Item("id").ToString().Split(m_str_separadorTecnicos).Length > 1 Then
                p_obj_programa.a_int_id_usuario = row.Item("id").ToString().Split(m_str_separadorTecnicos)(1)
            Else
                p_obj_programa.a_int_id_usuario = row.Item("id").ToString().Split(m_str_separadorTecnicos)(0)
            End If

            Dim l_dtt_configvalidaotf As Data.DataTable
            ' The validaRangoHorarioProgramacion setting is read again for every technician. If
            ' several rows match, the value of the last row wins, and only a value of 1 turns on
            ' the overlap check.
            l_dtt_configvalidaotf = gen_config.f_dttgen_configes("modulo = 'ots' and config='" & enu_config.validaRangoHorarioProgramacion.ToString() & "'", "", "config, valor, descripcion", web.f_str_empresaActual())
            Dim l_cadena_config As String = ""
            Dim l_valcheck As Integer = 0
            For Each l_dtr_config As Data.DataRow In l_dtt_configvalidaotf.Rows
                l_cadena_config = l_dtr_config("valor")
                l_valcheck = CInt(l_cadena_config)
            Next
            If l_valcheck = 1 Then
                l_int_validacru = Programacion.f_int_validarHorario(p_obj_programa, Programacion.c_int_tipoReporteTecnico, web.f_str_empresaActual, False)
            Else
                l_int_validacru = 0
            End If
            ' A positive result from f_int_validarHorario is turned into a message by
            ' f_str_MensajeCruceProgramacion, so every overlapping technician adds text.
            If l_int_validacru > 0 Then
                l_str_validarCruces = l_str_validarCruces & web.f_str_MensajeCruceProgramacion(l_int_validacru)
            End If
        Next

        Return l_str_validarCruces

    End Function

    ''' <summary>
    ''' Brings the stored option records for one multi-select checklist attribute into line with the
    ''' checkboxes. The records are matched by attribute, order, selected checklist and active flag.
    ''' A checked option that has no record is inserted. An existing record gets the text of
    ''' p_obj_equipo and is updated, then deactivated if its box is unchecked. An unchecked option
    ''' that has no record is left alone.
    ''' </summary>
    Private Function f_str_guardarMultipleSeleccion(ByVal p_chb As System.Web.UI.WebControls.CheckBoxList, ByVal p_int_idAtributo As Integer, ByVal p_int_equipo As Integer, _
    ByVal p_int_ot As Integer, ByVal p_int_reporte As Integer, ByVal p_obj_equipo As equ_equipoAtributo) As String
        Dim l_lst_idsNoSelect As New ArrayList
        Dim l_dtt_equipoAtributos As DataTable
        Dim l_obj_equipAtributo As equ_equipoAtributo
        Dim l_str_resultado As String = ""

        ' Val turns a non-numeric checklist selection into 0, so the filter still parses.
        l_dtt_equipoAtributos = equ_equipoAtributo.f_dttequ_equipoAtributos("active= 1 and id_atributo=" & p_int_idAtributo & " and [id_documento.ot]=" & p_int_ot & " and id_pruebachecklist=" & Val(drp_chequeo.SelectedValue), "", "", "")
        For Each l_li As ListItem In p_chb.Items
            If l_dtt_equipoAtributos.Select(" id_opcionatributo='" & l_li.Value & "' ").Length > 0 Then
                l_obj_equipAtributo = New equ_equipoAtributo(l_dtt_equipoAtributos.Select(" id_opcionatributo='" & l_li.Value & "' ")(0).Item("id"), web.f_int_usuarioActual())
                l_obj_equipAtributo.a_str_equipoAtributo = p_obj_equipo.a_str_equipoAtributo
                ' The update runs for every matched option, checked or not, before any
                ' deactivation.
                l_obj_equipAtributo.f_strActualizar(Nothing)

                If l_li.Selected = False Then
                    l_obj_equipAtributo.a_bol_active = False
                    l_str_resultado = l_str_resultado & l_obj_equipAtributo.f_strActivar(Nothing)
                End If
            Else
                If l_li.Selected = True Then
                    l_obj_equipAtributo = New equ_equipoAtributo(web.f_int_usuarioActual())
                    l_obj_equipAtributo = New equ_equipoAtributo(web.f_int_usuarioActual())
                    l_obj_equipAtributo.a_int_id_atributo = p_int_idAtributo
                    l_obj_equipAtributo.a_int_id_equipo = p_int_equipo
                    l_obj_equipAtributo.a_int_id_opcionAtributo = l_li.Value
                    l_obj_equipAtributo.a_dat_fecha_ff = CDate(txt_inicio.Text & " " & txt_horaInicio.Text)
                    l_obj_equipAtributo.a_int_id_documento_ot = p_int_ot
                    l_obj_equipAtributo.a_int_id_reporteTecnico = p_int_reporte
                    l_obj_equipAtributo.a_str_equipoAtributo = p_obj_equipo.a_str_equipoAtributo
                    l_obj_equipAtributo.a_int_id_pruebaCheckList = drp_chequeo.SelectedValue
                    ' New option records take the reporting user, the start date and hour, the
                    ' order, the report and the checklist. Their company key is taken for
                    ' "equ_equipo".
                    l_str_resultado = l_str_resultado & l_obj_equipAtributo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipo"), Nothing)
                End If

            End If
        Next

        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Saves one checklist grid row as an equipment attribute record. If the row's hidden id is
    ''' non-zero, the existing record is loaded and updated; otherwise a new one is built and
    ''' inserted. A visible checkbox list goes through f_str_guardarMultipleSeleccion instead. Rows
    ''' without an attribute id are ignored, and the method then returns an empty string.
    ''' </summary>
    Public Function f_str_guardarDato(ByVal p_fila As GridViewRow, ByVal p_int_ot As Integer, ByVal p_int_reporte As Integer, ByVal p_int_equipo As Integer) As String
        Dim txt_valor As TextBox = DirectCast(p_fila.FindControl("txt_valor"), TextBox)
        Dim txt_lista As TextBox = DirectCast(p_fila.FindControl("txtDescList"), TextBox)
        Dim txt_hora As TextBox = DirectCast(p_fila.FindControl("txt_hora"), TextBox)
        Dim drp_valor As DropDownList = DirectCast(p_fila.FindControl("drp_valor"), DropDownList)
        Dim chb_valor As System.Web.UI.WebControls.CheckBoxList = DirectCast(p_fila.FindControl("chb_valor"), System.Web.UI.WebControls.CheckBoxList)
        Dim hdd_idatributo As System.Web.UI.WebControls.HiddenField = DirectCast(p_fila.FindControl("hdd_idatributo"), System.Web.UI.WebControls.HiddenField)
        Dim hdd_id As System.Web.UI.WebControls.HiddenField = DirectCast(p_fila.FindControl("hdd_id"), System.Web.UI.WebControls.HiddenField)
        Dim l_str_resultado As String = ""
        Dim l_obj_equipAtributo As equ_equipoAtributo

        If Not String.IsNullOrEmpty(hdd_idatributo.Value) Then
            l_obj_equipAtributo = New equ_equipoAtributo(web.f_int_usuarioActual())
            ' An empty hidden id or "0" both mean the row has no stored record yet.
            If Not String.IsNullOrEmpty(hdd_id.Value) AndAlso hdd_id.Value <> "0" Then
                l_obj_equipAtributo = New equ_equipoAtributo(CInt(hdd_id.Value), web.f_int_usuarioActual())
            End If
            l_obj_equipAtributo.a_int_id_atributo = CInt(hdd_idatributo.Value)
            l_obj_equipAtributo.a_int_id_equipo = p_int_equipo
            l_obj_equipAtributo.a_int_id_documento_ot = p_int_ot
            ' The report link is set only for a record with no text, no option and no report yet.
            ' A loaded record that already has any of these keeps its original report.
            If l_obj_equipAtributo.a_str_equipoAtributo = "" And l_obj_equipAtributo.a_int_id_opcionAtributo = 0 _
                    AndAlso l_obj_equipAtributo.a_int_id_reporteTecnico = 0 Then
                l_obj_equipAtributo.a_int_id_reporteTecnico = p_int_reporte
            End If

            l_obj_equipAtributo.a_int_id_pruebaCheckList = drp_chequeo.SelectedValue
            l_obj_equipAtributo.a_dat_fecha_ff = CDate(txt_inicio.Text & " " & txt_horaInicio.Text)
            ' If both the list text and the value box are visible, the value box is written later
            ' and wins.
            If txt_lista.Visible Then
                l_obj_equipAtributo.a_str_equipoAtributo = txt_lista.Text
            End If
            If txt_valor.Visible Then
                ' A non-empty hour is joined after the value with a space. For example, value 12
                ' and hour 08:30 are stored as "12 08:30".
                If txt_hora.Visible AndAlso txt_hora.Text <> "" Then
                    l_obj_equipAtributo.a_str_equipoAtributo = txt_valor.Text & " " & txt_hora.Text
                Else
                    l_obj_equipAtributo.a_str_equipoAtributo = txt_valor.Text
                End If

            End If
            If drp_valor.Visible Then
                ' A non-numeric selection, such as an empty one, stores option 0.
                l_obj_equipAtributo.a_int_id_opcionAtributo = IIf(IsNumeric(drp_valor.SelectedValue), drp_valor.SelectedValue, 0)
            End If

            If chb_valor.Visible Then
                ' In the checkbox path, the object built above is not saved itself. Only its text
                ' is passed on to the option records.
                l_str_resultado = l_str_resultado & f_str_guardarMultipleSeleccion(chb_valor, CInt(hdd_idatributo.Value), p_int_equipo, p_int_ot, p_int_reporte, l_obj_equipAtributo)
            Else
                ' An id of 0 means the object was never loaded from a stored record, so it is
                ' inserted. Otherwise it is updated. The company key used here is
                ' "equ_equipoAtributo".
                If l_obj_equipAtributo.a_int_id = 0 Then
                    l_str_resultado = l_str_resultado & l_obj_equipAtributo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipoAtributo"), Nothing)
                Else
                    l_str_resultado = l_str_resultado & l_obj_equipAtributo.f_strActualizar(Nothing)
                End If
            End If
        End If

        Return l_str_resultado
    End Function


    ''' <summary>
    ''' Stores the readings typed into the variables repeater as attribute records tied to the
    ''' report and the order. Nothing is saved when the order from the "idot" query string has no
    ''' equipment. Blank readings are skipped.
    ''' </summary>
    Private Function f_str_guardarvariables(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String
        Dim l_str_resultado As String = ""
        Dim l_obj_equipAtributo As equ_equipoAtributo
        Dim l_hdd As System.Web.UI.WebControls.HiddenField
        Dim l_ort_documento As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_txt_valorVariables As System.Web.UI.WebControls.TextBox
        If l_ort_documento.a_int_id_equipo > 0 Then
            Dim l_obj_equipo As New equ_equipo(l_ort_documento.a_int_id_equipo, web.f_int_usuarioActual())
            Dim l_dtt_equipos As Data.DataTable = equ_equipo.f_dttequ_equipos("active=1 and id_equipo=" & l_obj_equipo.a_int_id & " or id=" & l_obj_equipo.a_int_id, "", "", "")
            Dim l_int_z As Integer = 0
            Dim l_int_id_equipo = 0
            For Each itm As RepeaterItem In rpt_variables.Items
                ' Each repeater item carries the id of the equipment its readings belong to in
                ' hd_idEquipo.
                l_int_id_equipo = CType(itm.FindControl("hd_idEquipo"), HiddenField).Value
                l_int_z = l_int_z + 1
                Dim grd_atributosVariables As GridView = itm.FindControl("grd_atributosVariables")
                For Each Fila As GridViewRow In grd_atributosVariables.Rows

                    l_txt_valorVariables = Fila.FindControl("txt_valorVariables")
                    l_hdd = Fila.FindControl("hdd_id")
                    If l_txt_valorVariables.Text <> "" Then
                        l_obj_equipAtributo = New equ_equipoAtributo(0, web.f_int_usuarioActual())
                        l_obj_equipAtributo.a_dat_fecha_ff = CDate(txt_inicio.Text & " " & txt_horaInicio.Text)
                        l_obj_equipAtributo.a_int_id_atributo = CInt(l_hdd.Value)
                        l_obj_equipAtributo.a_int_id_equipo = l_ort_documento.a_int_id_equipo
                        l_obj_equipAtributo.a_int_id_reporteTecnico = p_int_reporte
                        l_obj_equipAtributo.a_int_id_documento_ot = p_int_ot

                        ' Commas are replaced by dots before the text is converted to a number.
                        ' For example, "12,5" is passed as "12.5". The numeric result is then
                        ' stored in the text property.
                        l_obj_equipAtributo.a_str_equipoAtributo = Miscelanea.f_dbl_stringADouble(l_txt_valorVariables.Text.Replace(",", "."))

                        ' The reading is stored once, for the equipment of the repeater item: the order's
                        ' equipment here, a component below.
                        If l_int_id_equipo = l_ort_documento.a_int_id_equipo Then
                            l_str_resultado = l_str_resultado & l_obj_equipAtributo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipo"), Nothing)
                        End If
                        ' A reading for a component gets a freshly built record with the
                        ' component's id. The order and the report stay the same as for the main
                        ' equipment.
                        If l_int_id_equipo <> l_ort_documento.a_int_id_equipo Then
                            l_obj_equipAtributo = New equ_equipoAtributo(0, web.f_int_usuarioActual())
                            l_obj_equipAtributo.a_dat_fecha_ff = CDate(txt_inicio.Text & " " & txt_horaInicio.Text)
                            l_obj_equipAtributo.a_int_id_atributo = CInt(l_hdd.Value)
                            l_obj_equipAtributo.a_int_id_equipo = l_int_id_equipo
                            l_obj_equipAtributo.a_str_equipoAtributo = Miscelanea.f_dbl_stringADouble(l_txt_valorVariables.Text.Replace(",", "."))
                            l_obj_equipAtributo.a_int_id_documento_ot = p_int_ot
                            l_obj_equipAtributo.a_int_id_reporteTecnico = p_int_reporte
                            l_str_resultado = l_str_resultado & l_obj_equipAtributo.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("equ_equipo"), Nothing)
                        End If
                    End If
                Next
            Next
        End If

        Return l_str_resultado
    End Function

    ''' <summary>
    ''' Records a state change for each component in the repeater whose state list has a positive
    ''' value. Each change goes through Equipo.f_str_regMovimiento as a traceability entry. The
    ''' entry is dated at the report's end date and hour and linked to the report and the order. A
    ''' state of 0 leaves the component unchanged.
    ''' </summary>
    Private Function f_str_guardarEstadoEquipo(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String
        Dim l_int_estado As Integer, l_int_idEquipo As Integer
        Dim l_obj_equipo As equ_equipo
        Dim l_str_resultado As String = ""
        For Each l_fila As RepeaterItem In rpt_componentes.Items
            ' The equipment id and the chosen state are converted from text to Integer implicitly,
            ' so each repeater item must hold numeric values.
            l_int_idEquipo = CType(l_fila.FindControl("hd_idEquipo"), HiddenField).Value
            l_int_estado = CType(l_fila.FindControl("drp_equipo_componente"), DropDownList).SelectedValue
            If l_int_estado > 0 Then
                l_obj_equipo = New equ_equipo(l_int_idEquipo, web.f_int_usuarioActual())
                Dim l_obj_trazabilidad As New equ_trazabilidad(web.f_int_usuarioActual())
                l_obj_equipo.a_int_id_estadoEquipo = l_int_estado
                With l_obj_trazabilidad
                    .a_dat_fecha_ff = CDate(txt_fin.Text & " " & txt_horaFin.Text)
                    .a_int_id_equipo = l_obj_equipo.a_int_id
                    .a_int_id_estadoEquipo = l_int_estado
                    .a_int_id_reporteTecnico = p_int_reporte
                    .a_int_id_documento = p_int_ot
                    ' The traceability type is fixed at 0 for every movement recorded here.
                    .a_int_id_tipoTrazabilidad = 0

                End With
                l_str_resultado = l_str_resultado & Equipo.f_str_regMovimiento(l_obj_trazabilidad, l_obj_equipo, web.f_str_licencia(True), web.f_str_empresaActual())
            End If
        Next
        Return l_str_resultado
    End Function

End Class
