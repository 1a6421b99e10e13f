' Supports a work-order report page, and every method reads the order id from the "idot" query
' string. The survey part works in a fixed order: s_cargarEncuesta fills the evaluation dropdown.
' A selection change calls s_enlazarGrilla, which binds the questions to dtlDatos;
' dtlDatos_ItemDataBound then fills each question's radio list. After that, s_marcarGrilla
' preselects stored answers, and f_str_guardarEncuesta writes the survey header and answers. Other
' methods check that activity durations add up to the typed total, save task progress percentages,
' and bind equipment components and variables. The saving functions return the messages from the
' data-layer calls joined together.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports System.Data.Common
Imports capadatos.samm_datos
Imports samm_logica
Imports System.Web.UI.WebControls


Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

    ''' <summary>
    ''' Sorts the activity ids of the grid table into two comma lists: activities with no active
    ''' items yet for this order, and activities that already have items. Both lists start with -1,
    ''' so each holds at least one value. Example: activity 5 without items and activity 7 with
    ''' items give a_str_valores "-1,5" and a_str_valoresIngre "-1,7".
    ''' </summary>
    Private Sub s_verificarReporte()
        ' Assigning the query string to an Integer converts it implicitly, so a missing or
        ' non-numeric "idot" throws InvalidCastException.
        Dim l_int_ot As Integer = Request.QueryString("idot")
        Dim l_str_valores As String = "-1"
        Dim l_str_valoresIngre As String = "-1"
        For Each l_drw_atrReporte As DataRow In f_dtt_GrillaATabla().Rows
            Dim l_dtt_items As DataTable = doc_itemDocumento.f_dttdoc_itemDocumentos(
                "active = 1 and id_documento = " + CStr(l_int_ot) + " and id_catalogo = " & l_drw_atrReporte("id_catalogoActividad") & " ", "", "", web.f_str_empresaActual)
            If l_dtt_items.Rows.Count <= 0 Then
                l_str_valores &= "," & l_drw_atrReporte("id_catalogoActividad")
            Else
                l_str_valoresIngre &= "," & l_drw_atrReporte("id_catalogoActividad")
            End If
        Next
        ' The lists are kept in class fields rather than returned, so other code reads them after
        ' this call.
        a_str_valoresIngre = l_str_valoresIngre
        a_str_valores = l_str_valores
    End Sub

    ''' <summary>
    ''' Runs only when the time panel is visible. It returns "Error" when both the start and end
    ''' date/time are blank. Otherwise it sums the "cantidad" column of the grid table, compares the
    ''' sum with f_dbl_duracionDigitada and returns a message with the difference when they differ.
    ''' Example: a typed 2.5 hours against activities of 1.0 and 1.25 gives "2.500" versus "2.250",
    ''' so the message reports 0.25 hrs.
    ''' </summary>
    Private Function f_str_ajustarTiempoGuardar() As String
        Dim l_str_error As String = ""
        If div_tiempos.Visible Then
            ' The date and hour are joined with a space and trimmed, so two blank boxes become "".
            ' The error is raised only when both the end pair and the start pair are empty;
            ' filling either pair passes this check.
            If (txt_fin.Text + " " + txt_horaFin.Text).Trim = "" AndAlso (txt_inicio.Text + " " + txt_horaInicio.Text).Trim = "" Then
                l_str_error = "Error"
                Return l_str_error
            End If
            Dim l_dbl_duracionDigitada As Double = f_dbl_duracionDigitada()
            Dim l_dbl_totalActividades As Double
            For Each fila As DataRow In f_dtt_GrillaATabla().Rows
                l_dbl_totalActividades += fila.Item("cantidad")
            Next
            ' Comparing the values as strings with three decimals ignores floating-point noise
            ' such as 2.4999999 against 2.5.
            If l_dbl_totalActividades.ToString("0.000") <> l_dbl_duracionDigitada.ToString("0.000") Then
                l_str_error = "Las duraciones de las actividades no suman el tiempo total. Diferencia: " & l_dbl_duracionDigitada - l_dbl_totalActividades & " hrs."
                If l_str_error = "" Then
                    If a_dtt_actividades IsNot Nothing Then
                        l_dbl_duracionDigitada = l_dbl_duracionDigitada / a_dtt_actividades.Rows.Count
                        For Each l_drw_fila As DataRow In a_dtt_actividades.Rows
                            l_drw_fila.Item("duracion") = l_dbl_duracionDigitada.ToString().Replace(".", ",")
                        Next
                        grd_tiempos.DataSource = a_dtt_actividades
                        grd_tiempos.DataBind()
                    End If
                End If
            End If
        End If
        Return l_str_error
    End Function


    ''' <summary>
    ''' Changes the passed table in place and returns that same table. Calling it twice on one table
    ''' would throw DuplicateNameException, because the three added columns would already exist. A
    ''' row with no attribute id becomes a section header. Every other row keeps only the last ";"
    ''' part of its attribute text and gets an HTML detail block built from its max, min, last value
    ''' and date.
    ''' </summary>
    Public Function f_dtt_AgruparSeccion(ByRef p_dtt As DataTable) As DataTable
        p_dtt.Columns.Add("esSeccion")
        p_dtt.Columns.Add("ultimo_valor")
        p_dtt.Columns.Add("detalle")
        For Each l_drw_fila As DataRow In p_dtt.Rows
            ' DBNull.ToString gives "", so rows with a null id_atributo are also treated as
            ' section headers.
            If l_drw_fila("id_atributo").ToString = "" Then
                l_drw_fila("ultimo_valor") = ""
                l_drw_fila("esSeccion") = True
            Else
                'verificamos que el valor de atributo (en caso de ser select o multi) tenga ; si lo tiene se obtiene el ultimo valor
                If l_drw_fila("cat_atributo_atributo").ToString().Contains(";") Then
                    ' Keeps the text after the last semicolon; for example "A;B;C" becomes "C",
                    ' and a value ending in ";" becomes "".
                    l_drw_fila("cat_atributo_atributo") = l_drw_fila("cat_atributo_atributo").ToString().Substring(l_drw_fila("cat_atributo_atributo").ToString().LastIndexOf(";") + 1, (l_drw_fila("cat_atributo_atributo").ToString().Length - (l_drw_fila("cat_atributo_atributo").ToString().LastIndexOf(";") + 1)))
                End If
                l_drw_fila("esSeccion") = False
                ' The last value is prefixed with two spaces, and the detail block below shows
                ' this padded value.
                l_drw_fila("ultimo_valor") = "  " + l_drw_fila("ultimovalor").ToString()
                ' The labels come from the "res_nombrecolumna" resource file, so the detail block
                ' follows the page's language.
                l_drw_fila("detalle") = "<table><tr><td class='text-primary'><label>" & web.f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "maximo") & ":</label></td><td>" & l_drw_fila("valormaximo") & " </td></tr><tr> <td class='text-primary'><label>" & web.f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "minimo") & ":</label></td><td>" & l_drw_fila("valorminimo") & "</td></tr>" &
                    "<tr><td class='text-primary'><label>" & web.f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "ultimo") & ":</label></td><td>" & l_drw_fila("ultimo_valor") & " </td></tr><tr><td class='text-primary'><label>" & web.f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "fecha") & ":</label></td><td>" & l_drw_fila("fecha_ff") & "</td></tr>" & "</table>"
            End If
        Next
        Return p_dtt

    End Function

    ''' <summary>
    ''' Loads the order and its equipment, shows the hour-meter label only when the equipment's
    ''' catalog handles one, and binds the components repeater.
    ''' </summary>
    Private Sub s_cargarEquipos()
        Dim l_doc_documentoOt As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_equ_equipo As New equ_equipo(l_doc_documentoOt.a_int_id_equipo, -1)
        Dim ldtt_variables As DataTable = Equipo.f_dtt_variablesAgrupadas(l_doc_documentoOt.a_int_id_equipo, web.f_str_empresaActual("cat_atributo"), web.f_int_usuarioActual(), 0, 0)
        Dim ldtt_variablesAgrupadas As DataTable = f_dtt_AgruparSeccion(ldtt_variables)
        lbl_horometro.Visible = Equipo.f_bol_manejaHorometro(l_equ_equipo.a_int_id_catalogo_equipo)
        'carga de componentes
        rpt_componentes.DataSource = f_dtt_ObtenerComponentes()
        rpt_componentes.DataBind()
    End Sub

    ''' <summary>
    ''' The first query checks for any doc_tarea row at all, not only this order's rows. When that
    ''' table is empty, the task panel's visibility is left as it was. Otherwise the panel is shown
    ''' with this order's tasks, or hidden if the order has none.
    ''' </summary>
    Private Sub s_cargarTarea()
        Dim l_doc_documentoOt As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_dtt_tareas As DataTable
        l_dtt_tareas = tablas.f_dtt_ejecutarcomando("select id from doc_tarea")
        If l_dtt_tareas.Rows.Count > 0 Then
            div_tarea.Visible = True
            Dim l_dtt_tareaRealizando As DataTable = doc_tarea.f_dttdoc_tareas("id_documento=" & CStr(l_doc_documentoOt.a_int_id), "", "", web.f_str_empresaActual("doc_documento"))
            If l_dtt_tareaRealizando.Rows.Count > 0 Then
                grd_tareas.DataSource = l_dtt_tareaRealizando
                grd_tareas.DataBind()
            Else
                div_tarea.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the progress of each task in grd_tareas: it loads the task by the id in the row's
    ''' hidden field, sets the percentage from the row's textbox and updates it. The update messages
    ''' are joined in grid order.
    ''' </summary>
    Private Function f_str_guardarTarea(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String
        Dim l_doc_documentoOt As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_str_mensajeError As String = ""
        Dim l_dtt_tareas As DataTable
        l_dtt_tareas = tablas.f_dtt_ejecutarcomando("select id from doc_tarea")
        If l_dtt_tareas.Rows.Count > 0 Then
            Dim l_dtt_tareaRealizando As DataTable = doc_tarea.f_dttdoc_tareas("id_documento=" & CStr(l_doc_documentoOt.a_int_id), "", "", web.f_str_empresaActual("doc_documento"))
            For Each l_grdr_fila As GridViewRow In grd_tareas.Rows
                Dim l_hdd_id As HiddenField = l_grdr_fila.FindControl("tarea_id")
                Dim l_doc_tarea As New doc_tarea(CInt(l_hdd_id.Value), web.f_int_usuarioActual)
                Dim l_txt_tarea As TextBox = l_grdr_fila.FindControl("txt_tarea")
                ' An empty box is saved as 0 percent rather than leaving the previous value.
                If l_txt_tarea.Text = "" Then
                    l_doc_tarea.a_int_porcentajeAvance = 0
                Else
                    ' The text is converted implicitly to Integer, so non-numeric input throws
                    ' InvalidCastException.
                    l_doc_tarea.a_int_porcentajeAvance = l_txt_tarea.Text
                End If
                l_str_mensajeError &= l_doc_tarea.f_strActualizar(Nothing)
            Next
        End If
        Return l_str_mensajeError
    End Function

    ''' <summary>
    ''' Lists the evaluations defined for the order's document subtype. The observations controls
    ''' stay hidden until a survey is chosen.
    ''' </summary>
    Private Sub s_cargarEncuesta()
        Dim l_doc_documentoOT As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_dtt_encuestas As DataTable
        ' A doc_documento is built from the order id only to read its subtype id.
        l_dtt_encuestas = doc_evaluacion.f_dttdoc_evaluaciones("id_subTipodocumento=" & CStr(New doc_documento(l_doc_documentoOT.a_int_id, -1).a_int_id_subtipoDocumento), "", "", web.f_str_empresaActual("doc_documento"))
        drp_evaluacion.DataSource = l_dtt_encuestas
        drp_evaluacion.DataTextField = "evaluacion"
        drp_evaluacion.DataValueField = "id"
        drp_evaluacion.DataBind()
        ' The "-Seleccione-" item is inserted after DataBind so that binding does not remove it;
        ' its value "0" is what the change handler treats as no survey chosen.
        drp_evaluacion.Items.Insert(0, New ListItem("-Seleccione-", "0"))
        lbl_observaciones.Visible = False
        tbox_observaciones.Visible = False
    End Sub

    ''' <summary>
    ''' Rebinds the question list for any selected value, including "0". For a real evaluation it
    ''' then restores the saved answers of this order and shows the observations box; for "0" it
    ''' hides that box.
    ''' </summary>
    Protected Sub drp_evaluacion_SelectedIndexChanged(sender As Object, e As EventArgs) Handles drp_evaluacion.SelectedIndexChanged
        Dim l_doc_documentoOt As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_str_where As String = ""
        s_enlazarGrilla(drp_evaluacion.SelectedValue)
        If drp_evaluacion.SelectedValue <> "0" Then
            Dim l_int_valor As Integer = CInt(drp_evaluacion.SelectedValue)
            l_str_where = "id_documento=" & l_doc_documentoOt.a_int_id & " and id_evaluacion=" & l_int_valor
            ' Cleared first so the text of a previously chosen survey does not remain when this
            ' one has no saved header row.
            tbox_observaciones.Text = ""
            s_marcarGrilla(l_str_where)
            lbl_observaciones.Visible = True
            tbox_observaciones.Visible = True
        Else
            lbl_observaciones.Visible = False
            tbox_observaciones.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Must run after s_enlazarGrilla, because it walks the items and radio lists that binding
    ''' created. When the filter finds a header row, its first row fills the respondent and
    ''' observations. Each question's stored option is then selected.
    ''' </summary>
    Public Sub s_marcarGrilla(Optional ByVal p_filtro As String = "")
        Dim l_duplicados As Integer = 0
        Dim l_doc_documentoOT As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_dtt_docEvaluacionDocumento As DataTable = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones(p_filtro, "", "", web.f_str_empresaActual("doc_documento"))
        If l_dtt_docEvaluacionDocumento.Rows.Count > 0 Then
            ' trae la persona encuestada y las observaciones ...
            txt_encuestado.Text = l_dtt_docEvaluacionDocumento.Rows(0)("personaEncuestada")
            tbox_observaciones.Text = l_dtt_docEvaluacionDocumento.Rows(0)("observaciones")
            ' The same variable now holds the answer rows for all questions of the selected
            ' evaluation instead of the header rows.
            l_dtt_docEvaluacionDocumento = doc_documento_opcionRespuesta.f_dttdoc_documento_opcionRespuestas("id_documento=" & l_doc_documentoOT.a_int_id & " and id_pregunta in(select id from doc_pregunta where id_evaluacion=" & CInt(drp_evaluacion.SelectedValue) & ")", "", "", web.f_str_empresaActual("doc_documento"))
            ' One view is reused and only its RowFilter changes per question, avoiding a query for
            ' each item.
            Dim l_dtv_respuestas As New DataView(l_dtt_docEvaluacionDocumento, "", "", DataViewRowState.CurrentRows)
            For Each l_dli_fila As DataListItem In dtlDatos.Items
                Dim rbl_opciones As RadioButtonList = l_dli_fila.FindControl("rblOpciones")
                ' The question id comes from the hidden lbl_id label of each DataList item.
                l_dtv_respuestas.RowFilter = "id_pregunta=" & CType(l_dli_fila.FindControl("lbl_id"), Label).Text
                If l_dtv_respuestas.Count > 0 Then
                    ' Setting SelectedValue to a value that is not in the list throws
                    ' ArgumentOutOfRangeException, so the stored option is checked first; an
                    ' option that is no longer active is simply not selected.
                    If (rbl_opciones.Items.FindByValue(l_dtv_respuestas.Item(0).Item("id_opcionrespuesta"))) IsNot Nothing Then
                        rbl_opciones.SelectedValue = l_dtv_respuestas.Item(0).Item("id_opcionrespuesta")
                        If rbl_opciones.SelectedValue = Nothing Then
                            l_duplicados += 1
                        End If
                    End If
                End If
            Next
        End If
        If (l_duplicados = l_dtt_docEvaluacionDocumento.Rows.Count) Then
            For Each l_dli_fila As DataListItem In dtlDatos.Items
                Dim rbl_opciones As RadioButtonList = l_dli_fila.FindControl("rblOpciones")
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the active questions of the evaluation ordered by "orden" and numbers them from 1, so
    ''' "Calidad" and "Tiempo" are shown as "1. Calidad" and "2. Tiempo". DataBind raises
    ''' dtlDatos_ItemDataBound for each question. A non-numeric id makes CInt throw.
    ''' </summary>
    Sub s_enlazarGrilla(ByVal p_str_idEvaluacion As String)
        Dim l_dtt_preguntas As DataTable
        l_dtt_preguntas = doc_pregunta.f_dttdoc_preguntas("activa=1 and id_evaluacion=" & CInt(p_str_idEvaluacion), "orden", "id,pregunta", web.f_str_empresaActual("doc_pregunta"))
        Dim l_int_orden As Integer = 1
        For Each fila As DataRow In l_dtt_preguntas.Rows
            fila("pregunta") = "" & CStr(l_int_orden) & ". " & fila("pregunta")
            l_int_orden = l_int_orden + 1
        Next
        With dtlDatos
            .DataSource = l_dtt_preguntas
            .DataBind()
        End With
    End Sub

    ''' <summary>
    ''' Runs once per bound question: it reads the question id from lbl_id and fills that item's
    ''' radio list with the question's active options, ordered by "orden". The option id is the list
    ''' value, and it is what s_marcarGrilla matches and f_str_guardarEncuesta stores.
    ''' </summary>
    Protected Sub dtlDatos_ItemDataBound(ByVal sender As Object, ByVal e As Global.System.Web.UI.WebControls.DataListItemEventArgs) Handles dtlDatos.ItemDataBound
        Dim l_dtt_opciones As DataTable
        l_dtt_opciones = doc_opcionRespuesta.f_dttdoc_opcionRespuestas("activa = 1 and id_pregunta=" & CType(e.Item.FindControl("lbl_id"), Label).Text, "orden", "id,opcionRespuesta", web.f_str_empresaActual("doc_opcionRespuesta"))
        Dim rbl_opciones As RadioButtonList = e.Item.FindControl("rblOpciones")
        With rbl_opciones
            .DataSource = l_dtt_opciones
            .DataTextField = "opcionRespuesta"
            .DataValueField = "id"
            .DataBind()
        End With
    End Sub

    ''' <summary>
    ''' Writes the survey in two passes. First the header row for this order and evaluation is
    ''' updated if it exists or inserted if not. Then each answered question gets its answer row
    ''' updated or inserted. The header message is assigned first, and the answer messages are
    ''' appended after it.
    ''' </summary>
    Private Function f_str_guardarEncuesta(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String
        Dim l_reportado As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim l_str_mensajeError As String = ""
        Dim l_dtt_docEvaluacionDocumento As DataTable = doc_documento_evaluacion.f_dttdoc_documento_evaluaciones("id_documento=" & l_reportado.a_int_id & " and id_evaluacion=" & CInt(drp_evaluacion.SelectedValue), "", "", web.f_str_empresaActual("doc_documento"))
        ' A current-user value of 0 or below is stored as 0.
        Dim l_int_usuario As Integer = IIf(web.f_int_usuarioActual > 0, web.f_int_usuarioActual, 0)
        Dim l_doc_documentoEvaluacion As doc_documento_evaluacion
        If l_dtt_docEvaluacionDocumento.Rows.Count > 0 Then
            ' Only the respondent, date and observations change on update; the document and
            ' evaluation ids of the existing row are kept.
            l_doc_documentoEvaluacion = New doc_documento_evaluacion(l_dtt_docEvaluacionDocumento.Rows(0).Item("id"), l_int_usuario)
            l_doc_documentoEvaluacion.a_str_personaEncuestada = txt_encuestado.Text
            ' CDate parses the start date with the current culture, and throws if txt_inicio is
            ' empty or not a date.
            l_doc_documentoEvaluacion.a_dat_fechaEncuesta_ff = CDate(txt_inicio.Text)
            l_doc_documentoEvaluacion.a_str_observaciones = tbox_observaciones.Text
            l_str_mensajeError = l_doc_documentoEvaluacion.f_strActualizar(Nothing)
        Else
            ' Id 0 makes the object a new record; the document and evaluation ids are set before
            ' the insert.
            l_doc_documentoEvaluacion = New doc_documento_evaluacion(0, l_int_usuario)
            l_doc_documentoEvaluacion.a_int_id_documento = l_reportado.a_int_id
            l_doc_documentoEvaluacion.a_int_id_evaluacion = drp_evaluacion.SelectedValue
            l_doc_documentoEvaluacion.a_dat_fechaEncuesta_ff = CDate(txt_inicio.Text)
            l_doc_documentoEvaluacion.a_str_personaEncuestada = txt_encuestado.Text
            l_doc_documentoEvaluacion.a_str_observaciones = tbox_observaciones.Text
            l_str_mensajeError = l_doc_documentoEvaluacion.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("doc_documento_evaluacion"), Nothing)
        End If
        'inserta los otros
        l_dtt_docEvaluacionDocumento = doc_documento_opcionRespuesta.f_dttdoc_documento_opcionRespuestas("id_documento=" & l_reportado.a_int_id & " and id_pregunta in(select id from doc_pregunta where id_evaluacion=" & CInt(drp_evaluacion.SelectedValue) & ")", "", "", web.f_str_empresaActual("doc_documento"))
        ' Holds the answers already stored for this order, so each question can be matched to its
        ' existing row.
        Dim l_dtv_respuestas As New DataView(l_dtt_docEvaluacionDocumento, "", "", DataViewRowState.CurrentRows)
        For Each l_dli_fila As DataListItem In dtlDatos.Items
            Dim rbl_opciones As RadioButtonList = l_dli_fila.FindControl("rblOpciones")
            If rbl_opciones IsNot Nothing Then
                Dim l_doc_documentoOpcionRespuesta As doc_documento_opcionRespuesta
                ' Questions with no selection are skipped, so their stored answers, if any, are
                ' kept unchanged.
                If rbl_opciones.SelectedItem IsNot Nothing Then
                    Dim l_int_id_pregunta As Integer = CType(l_dli_fila.FindControl("lbl_id"), Label).Text
                    l_dtv_respuestas.RowFilter = "id_pregunta=" & l_int_id_pregunta
                    'actualizar
                    If l_dtv_respuestas.Count > 0 Then
                        ' Updates the stored answer row for this question instead of adding a
                        ' second row.
                        l_doc_documentoOpcionRespuesta = New doc_documento_opcionRespuesta(l_dtv_respuestas.Item(0).Item("id"), l_int_usuario)
                        With l_doc_documentoOpcionRespuesta
                            .a_int_id_documento = l_reportado.a_int_id
                            .a_int_id_opcionRespuesta = rbl_opciones.SelectedItem.Value()
                            .a_int_id_pregunta = l_int_id_pregunta
                            l_str_mensajeError += .f_strActualizar(Nothing)
                        End With
                    Else
                        ' No stored answer for this question, so a new row is inserted under the
                        ' current license and company.
                        l_doc_documentoOpcionRespuesta = New doc_documento_opcionRespuesta(0, l_int_usuario)
                        With l_doc_documentoOpcionRespuesta
                            .a_int_id_documento = l_reportado.a_int_id
                            .a_int_id_opcionRespuesta = rbl_opciones.SelectedItem.Value()
                            .a_int_id_pregunta = l_int_id_pregunta
                            l_str_mensajeError += .f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual("doc_documento_opcionRespuesta"), Nothing)
                        End With
                    End If
                End If
            End If
        Next
        Return l_str_mensajeError
    End Function

    ''' <summary>
    ''' The general parameter "seccionVariable" for "ots" chooses which components are bound: "1"
    ''' binds only rows with id_padre=0, "2" only rows with id_padre&gt;0, and any other value binds
    ''' all of them. After binding, the required validator of each variable row is enabled only for
    ''' mandatory variable attributes.
    ''' </summary>
    Private Sub s_cargarVariables()
        Dim l_reportado As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)
        Dim ldtt_variables As DataTable = Equipo.f_dtt_variablesAgrupadas(l_reportado.a_int_id_equipo, web.f_str_empresaActual("cat_atributo"), web.f_int_usuarioActual(), 0, 0)
        Dim ldtt_variablesAgrupadas As DataTable = f_dtt_AgruparSeccion(ldtt_variables)
        Dim dtt_Componentes As DataTable = f_dtt_ObtenerComponentes()
        'seccionVariable = 1... mostrar solo principal
        'seccionVariable = 2... mostrar solo componentes
        Dim l_str_seccion As String = Aplicacion.f_str_parametroGeneral("seccionVariable", "ots", web.f_str_empresaActual())
        Select Case l_str_seccion
            Case "1"
                Dim l_dtv_componentes As New DataView(dtt_Componentes, "id_padre=0", "", DataViewRowState.CurrentRows)
                ' ToTable copies the filtered rows into a new table, so the repeater sees only the
                ' chosen components.
                rpt_variables.DataSource = l_dtv_componentes.ToTable()
            Case "2"
                Dim l_dtv_componentes As New DataView(dtt_Componentes, "id_padre>0", "", DataViewRowState.CurrentRows)
                rpt_variables.DataSource = l_dtv_componentes.ToTable()
            Case Else
                rpt_variables.DataSource = dtt_Componentes
        End Select
        rpt_variables.DataBind()
        For Each item As RepeaterItem In rpt_variables.Items
            Dim l_grd_atributosVariable As GridView = item.FindControl("grd_atributosVariables")
            For Each fila As GridViewRow In l_grd_atributosVariable.Rows
                Dim l_txt_textoVariable As TextBox = fila.FindControl("txt_valorVariables")
                Dim l_hdd_id As HiddenField = fila.FindControl("hdd_id")
                Dim l_rfv_textoVariable As RequiredFieldValidator = fila.FindControl("rfv_textoVariables")
                ' Every validator is switched off first, so a row whose attribute is not a
                ' mandatory variable never keeps it enabled.
                l_rfv_textoVariable.SetFocusOnError = False
                l_rfv_textoVariable.Enabled = False
                ' Rows without an attribute id keep their validator disabled.
                If Not String.IsNullOrEmpty(l_hdd_id.Value) Then
                    Dim dtt_variables As DataTable = cat_atributo.f_dttcat_atributos("id=" & CInt(l_hdd_id.Value) & "and esVariable=1 and esObligatorio=1", "cat_seccionAtributo_orden", "", "01")
                    ' Any row returned means the attribute is a mandatory variable, and the same
                    ' enabling is applied however many rows match.
                    For Each drw_variables As DataRow In dtt_variables.Rows
                        l_rfv_textoVariable.SetFocusOnError = True
                        l_rfv_textoVariable.Enabled = True
                    Next
                End If
            Next
        Next
    End Sub

End Class
