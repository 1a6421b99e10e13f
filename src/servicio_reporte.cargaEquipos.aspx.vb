' Backs a service report page for a work order, read from the "idot" query string. It turns the
' selected failures and the time grid into DataTables and passes them, with the report's
' programming record, to the business layer for saving. Page_Load prepares the sections on the
' first request. On postbacks it runs the suggestion and time checks again, keeps the default-text
' panels in step with their text boxes, and registers the client scripts again. Repeater and grid
' binding handlers fill the component state lists and the per-equipment variable grids, and give
' each value box a client-side range check. A technician list in a_dtt_tecnicos is changed by the
' technician dropdown and by the delete command in grd_tecnicos.
Imports samm_logica.info
Imports capadatos.samm_datos
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

#Region "Métodos / Funciones Principales"

    ''' <summary>
    ''' Builds one row per checked failure in grd_falla, with its selected causes and effects as
    ''' comma-separated id lists. It passes that table and the report's programming record to the
    ''' failure service and returns that service's message.
    ''' </summary>
    Private Function f_str_guardarfallas(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String
        Dim cbl_causas As CheckBoxList
        Dim cbl_efectos As CheckBoxList
        Dim cbl_fallas As CheckBox
        Dim rowActual As DataRow
        ' Takes the first active programming record linked to the report. If none exists, Rows(0)
        ' raises an exception, so the report must already be programmed before failures are saved.
        Dim dtt_ordenesProgramacion As DataTable = ort_programacion.f_dttort_programaciones("active=1 and id_reportetecnico=" & p_int_reporte, , "top 1 id")
        Dim ort_ProgramacionActual As New ort_programacion(dtt_ordenesProgramacion.Rows(0)("id"), web.f_int_usuarioActual)
        Dim dtt_fallas As New DataTable("Fallas")
        Dim str_mensaje As String = ""

        dtt_fallas.Columns.Add("id_falla")
        dtt_fallas.Columns.Add("ids_causas")
        dtt_fallas.Columns.Add("ids_efectos")

        For Each row As GridViewRow In grd_falla.Rows
            cbl_fallas = row.FindControl("cbl_falla")
            If cbl_fallas.Checked Then
                rowActual = dtt_fallas.NewRow()
                ' The failure id travels in the checkbox's TabIndex, not in a value property.
                rowActual("id_falla") = CInt(cbl_fallas.TabIndex)
                rowActual("ids_causas") = String.Empty
                rowActual("ids_efectos") = String.Empty

                cbl_causas = row.FindControl("cbl_falla_causa")
                cbl_efectos = row.FindControl("cbl_falla_efecto")

                For Each item As ListItem In cbl_causas.Items
                    If item.Selected Then
                        ' Values are run through CInt, so a non-integer item value raises an
                        ' exception. For example, selecting causes 3 and 7 builds "3,7," here.
                        rowActual("ids_causas") &= CInt(item.Value) & ","
                    End If
                Next

                ' Removes the trailing comma, so "3,7," becomes "3,7". When nothing was selected
                ' the column stays an empty string, which also avoids calling Substring with a
                ' negative length.
                If rowActual("ids_causas") <> String.Empty Then
                    rowActual("ids_causas") = rowActual("ids_causas").Substring(0, rowActual("ids_causas").Length - ",".Length)
                End If

                For Each item As ListItem In cbl_efectos.Items
                    If item.Selected Then
                        rowActual("ids_efectos") &= CInt(item.Value) & ","
                    End If
                Next

                If rowActual("ids_efectos") <> String.Empty Then
                    rowActual("ids_efectos") = rowActual("ids_efectos").Substring(0, rowActual("ids_efectos").Length - ",".Length)
                End If

                dtt_fallas.Rows.Add(rowActual)
            End If
        Next

        ' The failure service is obtained per call for the current user, company and licence.
        Dim falla As samcore.IFalla = samcore.FabricaFalla.obtenerFalla(web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))

        Return falla.f_str_guardarFallasReporteTecnico(dtt_fallas, ort_ProgramacionActual)
    End Function

    ''' <summary>
    ''' Carga el diagnóstico inicial de la orden en el control
    ''' </summary>
    Private Sub s_cargarDiagnostico()
        ' The order id comes straight from the query string; the diagnosis text replaces whatever
        ' the box held.
        Dim doc_documentoActual As New doc_documento_ot(Me.Request.QueryString("idot"), web.f_int_usuarioActual)
        Me.txt_diagnostico.Text = doc_documentoActual.a_str_diagnosticoInicial
    End Sub

    ''' <summary>
    ''' Saves the time grid against the report's programming record. The start instant is built from
    ''' the start date and hour boxes, and CDate raises an exception if they do not form a valid
    ''' date. This lookup filters only by report, not by the active flag used when saving failures.
    ''' </summary>
    Private Function f_str_guardartiempos(ByVal p_int_reporte As Integer, ByVal p_int_ot As Integer) As String
        Dim str_mensaje As String = ""
        Dim dtt_ordenesProgramacion As DataTable = ort_programacion.f_dttort_programaciones("id_reportetecnico=" & p_int_reporte, , "top 1 id")
        Dim ort_ProgramacionActual As New ort_programacion(dtt_ordenesProgramacion.Rows(0)("id"), web.f_int_usuarioActual)

        Return samm_logica.Reporte.f_str_guardarTiempos(ort_ProgramacionActual, _
                                                                 f_dtt_GrillaATabla(), _
                                                                 CDate(txt_inicio.Text & " " & txt_horaInicio.Text), _
                                                                 web.f_int_usuarioActual, _
                                                                 web.f_str_empresaActual, _
                                                                 web.f_str_licencia(True), _
                                                                 False)
    End Function

    ''' <summary>
    ''' Converts grd_tiempos into a table of activity id, duration in hours and cumulative end time.
    ''' Every id is set to 0. The same start date and hour as the save call anchor the first end
    ''' time.
    ''' </summary>
    Public Function f_dtt_GrillaATabla() As DataTable
        Dim dtt_tiempos As DataTable
        Dim dtt_catalogoActividades As DataTable
        ' Loads the whole activity catalogue once so each grid row can be matched by inventory
        ' code.
        dtt_catalogoActividades = cat_catalogo_actividad.f_dttcat_catalogo_actividades("", , "id,[catalogo.actividad] as actividad,cat_catalogo_actividad_codigoinventario as codigoinventario")

        dtt_tiempos = New DataTable

        dtt_tiempos.Columns.Add("id")
        dtt_tiempos.Columns.Add("cantidad")
        dtt_tiempos.Columns.Add("id_catalogoActividad")
        dtt_tiempos.Columns.Add("hasta_h")


        Dim img_eliminar As ImageButton
        Dim txt_duracion As TextBox

        For Each rowActual As GridViewRow In grd_tiempos.Rows
            dtt_tiempos.Rows.Add(dtt_tiempos.NewRow)

            img_eliminar = rowActual.FindControl("imb_eliminar")
            txt_duracion = rowActual.FindControl("txt_duracion")

            ' Each row's activity is found through the delete button's CommandArgument, used as
            ' the inventory code. If no catalogue entry matches, indexing (0) raises an exception.
            dtt_tiempos.Rows(dtt_tiempos.Rows.Count - 1).Item("id_catalogoActividad") = dtt_catalogoActividades.Select("codigoinventario='" & img_eliminar.CommandArgument & "'")(0).Item("id")
            ' Duration is parsed as a number of hours with the current culture; empty or
            ' non-numeric text counts as 0.
            dtt_tiempos.Rows(dtt_tiempos.Rows.Count - 1).Item("cantidad") = If(IsNumeric(txt_duracion.Text), CDbl(txt_duracion.Text), 0)

            'Se inicializan en cero
            dtt_tiempos.Rows(dtt_tiempos.Rows.Count - 1).Item("id") = 0
        Next

        ' End times are chained from the start. For example, a start of 08:00 with durations 1.5
        ' and 2 gives 09:30, then 11:30. An empty grid skips this, so no date is parsed.
        If dtt_tiempos.Rows.Count <> 0 Then
            dtt_tiempos.Rows(0).Item("hasta_h") = CDate(txt_inicio.Text & " " & txt_horaInicio.Text).AddHours(CDbl(dtt_tiempos.Rows(0).Item("cantidad")))

            For int_fila As Integer = 1 To dtt_tiempos.Rows.Count - 1
                dtt_tiempos.Rows(int_fila).Item("hasta_h") = CDate(dtt_tiempos.Rows(int_fila - 1).Item("hasta_h")).AddHours(CDbl(dtt_tiempos.Rows(int_fila).Item("cantidad")))
            Next
        End If

        Return dtt_tiempos
    End Function

    ''' <summary>
    ''' Returns the order's equipment plus its direct children, that is, rows whose id_equipo points
    ''' to it. Returns Nothing when the order has no equipment (id 0), so callers must handle
    ''' Nothing.
    ''' </summary>
    Private Function f_dtt_ObtenerComponentes() As DataTable
        Dim doc_documentoActual As New doc_documento_ot(Me.Request.QueryString("idot"), -1)
        Dim equ_equipoPadre As New equ_equipo(doc_documentoActual.a_int_id_equipo, -1)

        If equ_equipoPadre.a_int_id = 0 Then
            Return Nothing
        End If

        Return equ_equipo.f_dttequ_equipos("id_equipo=" & equ_equipoPadre.a_int_id & " or id=" & equ_equipoPadre.a_int_id, , "id,id_equipo as id_padre,equipo")
    End Function

    ''' <summary>
    ''' Carga el combo de los estados de un equipo
    ''' </summary>
    Private Sub s_cargarDrpestadoEQ(ByVal control As System.Web.UI.WebControls.DropDownList)
        Dim valores As DataTable

        ' Only active states are listed. After binding, a "-Seleccione-" entry with value "0" is
        ' placed first, and then the item matching a resource-file value is selected.
        valores = equ_estadoEquipo.f_dttequ_estadoEquipos("active = 1 ", "", "", "")
        control.DataSource = valores
        control.DataTextField = "estadoequipo"
        control.DataValueField = "id"
        control.DataBind()
        control.Items.Insert(0, New ListItem("-Seleccione-", "0"))
        control.Text = web.f_str_textoDesdeArchivoRecurso("res_metadata", "equ_equipo_id_estadoequipo")
    End Sub
#End Region

#Region "Eventos"
    ''' <summary>
    ''' Enlaza los componentes del equipo con su estado
    ''' </summary>
    Protected Sub rpt_componentes_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rpt_componentes.ItemDataBound
        ' Header, footer and separator items carry no data row and are skipped.
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim lbl_nombrecomponente As Label = e.Item.FindControl("lbl_nombrecomponente")
            Dim hd_idEquipo As HiddenField = e.Item.FindControl("hd_idEquipo")
            ' Each component row binds its own dropdown, so the state list is queried once per
            ' component.
            s_cargarDrpestadoEQ(e.Item.FindControl("drp_equipo_componente"))
            lbl_nombrecomponente.Text = Convert.ToString(e.Item.DataItem()("equipo"))
            hd_idEquipo.Value = Convert.ToString(e.Item.DataItem()("id"))
        End If
    End Sub

    ''' <summary>
    ''' For each equipment row, fetches its grouped variables and binds them to the nested grid.
    ''' When the equipment has no variables, its label and grid are left unbound.
    ''' </summary>
    Protected Sub rpt_variables_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) Handles rpt_variables.ItemDataBound
        If e.Item.ItemType = ListItemType.Item Or e.Item.ItemType = ListItemType.AlternatingItem Then
            Dim grd_atributosVariables As GridView = e.Item.FindControl("grd_atributosVariables")
            Dim lbl_nombreEquipo As Label = e.Item.FindControl("lbl_nombreEquipo")

            Dim dtvDatos As DataRowView = CType(e.Item.DataItem, DataRowView)

            Dim dttDatosVariable As DataTable = f_dtt_ObtenerVariables(Convert.ToInt32(dtvDatos("ID")), Convert.ToString(dtvDatos("equipo")), e)

            If dttDatosVariable.Rows.Count > 0 Then
                lbl_nombreEquipo.Text = Convert.ToString(dtvDatos("equipo"))
                grd_atributosVariables.DataSource = dttDatosVariable
                grd_atributosVariables.DataBind()
                ' Runs after DataBind and sets each row's popover and range check again from the
                ' row's hidden fields.
                s_enlazarVariables(grd_atributosVariables)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Section rows (esseccion true) hide their value box. Other rows get popover HTML and an
    ''' onchange call to validarIntervaloAtributo, passing the maximum before the minimum. CDbl
    ''' raises an exception on null limits, and the numbers are written with the current culture's
    ''' formatting.
    ''' </summary>
    Public Sub grd_atributos_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim txt_valor As TextBox
            Dim hdd_id As HiddenField

            txt_valor = e.Row.FindControl("txt_valor")
            hdd_id = e.Row.FindControl("hdd_id")
            If Not CBool(CType(e.Row.DataItem, DataRowView).Row("esseccion")) Then
                txt_valor.Attributes("data-content") = f_str_HTMLDetalleAtributo(CType(e.Row.DataItem, DataRowView).Row)

                txt_valor.Attributes("data-placement") = "right"
                txt_valor.Attributes("onchange") = "javascript:validarIntervaloAtributo('" & txt_valor.ClientID & "','" & CDbl(CType(e.Row.DataItem, DataRowView).Row("valormaximo")) & "','" & CDbl(CType(e.Row.DataItem, DataRowView).Row("valorminimo")) & "');"
            Else
                txt_valor.Visible = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Treats a row with an empty hdd_id as a section heading: it gets heading styling and its
    ''' value box is hidden. Data rows take their popover text and limits from the hidden fields,
    ''' and the limits must parse as numbers.
    ''' </summary>
    Private Sub s_enlazarVariables(ByVal p_grd_equipo As GridView)
        Dim txt_valorVariables As TextBox
        Dim hdd_id As HiddenField
        Dim hdd_detalle As HiddenField
        Dim hdd_minimo As HiddenField
        Dim hdd_maximo As HiddenField
        Dim lbl_atributosVariables As System.Web.UI.HtmlControls.HtmlGenericControl


        For Each rowActual As GridViewRow In p_grd_equipo.Rows
            txt_valorVariables = rowActual.FindControl("txt_valorVariables")
            hdd_id = rowActual.FindControl("hdd_id")
            hdd_detalle = rowActual.FindControl("hdd_detalle")
            hdd_minimo = rowActual.FindControl("hdd_minimo")
            hdd_maximo = rowActual.FindControl("hdd_maximo")
            lbl_atributosVariables = rowActual.FindControl("lbl_atributosVariables")

            If hdd_id.Value <> "" Then
                txt_valorVariables.Attributes("data-content") = hdd_detalle.Value
                txt_valorVariables.Attributes("data-placement") = "right"
                txt_valorVariables.Attributes("onchange") = "javascript:validarIntervaloAtributo('" & txt_valorVariables.ClientID & "','" & CDbl(hdd_maximo.Value) & "','" & CDbl(hdd_minimo.Value) & "');"
                lbl_atributosVariables.Attributes("class") = ""
            Else
                lbl_atributosVariables.Attributes("class") = "control-label text-primary"
                txt_valorVariables.Visible = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same rule as grd_atributos_RowDataBound, but also sets the label styling so that section
    ''' rows look like headings and data rows keep no class.
    ''' </summary>
    Public Sub grd_atributosVariables_RowDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewRowEventArgs)
        If e.Row.RowType = DataControlRowType.DataRow Then
            Dim txt_valorVariables As TextBox
            Dim hdd_id As HiddenField
            Dim lbl_atributosVariables As System.Web.UI.HtmlControls.HtmlGenericControl

            txt_valorVariables = e.Row.FindControl("txt_valorVariables")
            hdd_id = e.Row.FindControl("hdd_id")
            lbl_atributosVariables = e.Row.FindControl("lbl_atributosVariables")
            If Not CBool(CType(e.Row.DataItem, DataRowView).Row("esseccion")) Then
                txt_valorVariables.Attributes("data-content") = f_str_HTMLDetalleAtributo(CType(e.Row.DataItem, DataRowView).Row)

                txt_valorVariables.Attributes("data-placement") = "right"
                txt_valorVariables.Attributes("onchange") = "javascript:validarIntervaloAtributo('" & txt_valorVariables.ClientID & "','" & CDbl(CType(e.Row.DataItem, DataRowView).Row("valormaximo")) & "','" & CDbl(CType(e.Row.DataItem, DataRowView).Row("valorminimo")) & "');"
                lbl_atributosVariables.Attributes("class") = ""
            Else
                lbl_atributosVariables.Attributes("class") = "control-label text-primary"
                txt_valorVariables.Visible = False
            End If

        End If
    End Sub

    ''' <summary>
    ''' Fetches the equipment's grouped variables using the company's "cat_atributo" setting and the
    ''' current user, then groups them into sections with f_dtt_AgruparSeccion.
    ''' </summary>
    Private Function f_dtt_ObtenerEstado(ByVal p_int_id_compo As Integer, ByVal p_str_equiponombre As String, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) As DataTable
        Dim dtt_variables As DataTable
        dtt_variables = samm_logica.Equipo.f_dtt_variablesAgrupadas(p_int_id_compo, web.f_str_empresaActual("cat_atributo"), web.f_int_usuarioActual(), 0, 0)

        Return f_dtt_AgruparSeccion(dtt_variables)
    End Function

    ''' <summary>
    ''' Same query and grouping as f_dtt_ObtenerEstado; this is the one that
    ''' rpt_variables_ItemDataBound calls.
    ''' </summary>
    Private Function f_dtt_ObtenerVariables(ByVal p_int_id_compo As Integer, ByVal p_str_equiponombre As String, ByVal e As System.Web.UI.WebControls.RepeaterItemEventArgs) As DataTable
        Dim dtt_variables As DataTable
        dtt_variables = samm_logica.Equipo.f_dtt_variablesAgrupadas(p_int_id_compo, web.f_str_empresaActual("cat_atributo"), web.f_int_usuarioActual(), 0, 0)

        Return f_dtt_AgruparSeccion(dtt_variables)
    End Function

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim str_campoActual As String
        ' Keeps the scroll position across the many postbacks the dropdowns and grids trigger.
        Page.MaintainScrollPositionOnPostBack = True

        If Not Page.IsPostBack Then
            ' Passes the client ids of the two hidden origin fields to the page's coordinate
            ' script.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "coordenadas", "obtenerCoordenadas('" & hdd_oriY.ClientID & "','" & hdd_oriX.ClientID & "');", True)
            s_mostrarsecciones()
            s_inicializarcontroles()
            Me.validarTiempoProgramacion()

            ' Clears any cached suggestion catalogue on a fresh load.
            a_dtt_catalogoSug = Nothing
            ' Without an "idot" parameter there is no order, so permission checks and section
            ' loading are skipped.
            If Me.Request.QueryString("idot") IsNot Nothing Then

                Me.s_usuariovalidoreportar()
                If Me.a_bol_puedeeditar Then
                    s_cargarsecciones()
                End If
                If Me.div_tiempos.Visible Then
                    validarCheckPost(Nothing)
                End If


            End If
        Else

            ' Postback work depends on which panels are visible, so visibility set during the
            ' first load decides what runs here.
            If Me.div_sugeridos.Visible Then
                Me.s_ejecutaPost()
            End If

            If Me.div_tiempos.Visible Then
                validarCheckPost(Nothing)
            End If

            ' Each default-text panel is shown only while its matching text box is visible.
            If txt_trabajos.Visible Then
                div_defectoSec.Visible = True
            Else
                div_defectoSec.Visible = False
            End If

            If txt_compromisos.Visible Then
                div_defectoCom.Visible = True
            Else
                div_defectoCom.Visible = False
            End If

            If txt_recomendaciones.Visible Then
                div_defectoRec.Visible = True
            Else
                div_defectoRec.Visible = False
            End If
            ' Startup scripts are emitted only in the response that registers them, so they are
            ' registered again on every postback.
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "Validar columnas", "validarColumnas();", True)
            ScriptManager.RegisterStartupScript(Page, Page.GetType(), "Loading", "$('#loading_guardar').css('display','none');", True)

            ' __EVENTTARGET holds the control that raised the postback. It is empty for ordinary
            ' submit buttons, which leaves focus unchanged. The date fields are excluded from
            ' getting focus back.
            str_campoActual = Page.Request.Form("__EVENTTARGET")
            If str_campoActual <> "" And str_campoActual <> "txt_inicio" AndAlso str_campoActual <> "txt_fin" Then
                Me.Page.SetFocus(str_campoActual)
            End If

        End If
    End Sub

    Protected Sub grd_tecnicos_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grd_tecnicos.RowCommand
        If e.CommandName = "eliminar" Then
            ' Removes the technician by id. Select(...)(0) raises an exception if the id is not in
            ' the table. After the grid is rebound, the check items are refreshed and the dropdown
            ' goes back to its first entry.
            a_dtt_tecnicos.Rows.Remove(a_dtt_tecnicos.Select("id='" & e.CommandArgument & "'")(0))
            s_cargargrillatecnicos()
            ActualizaCheckItems()
            drp_tecnicos.SelectedIndex = 0
        End If
    End Sub

    Protected Sub drp_tecnicos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drp_tecnicos.SelectedIndexChanged
        ' The "0" placeholder and technicians already in the list are ignored, so each technician
        ' is added at most once.
        If drp_tecnicos.SelectedValue <> "0" Then
            If a_dtt_tecnicos.Select("id='" & drp_tecnicos.SelectedValue & "'").Length = 0 Then
                a_dtt_tecnicos.Rows.Add(a_dtt_tecnicos.NewRow())
                a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("tecnico") = drp_tecnicos.SelectedItem.Text
                a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("id") = drp_tecnicos.SelectedValue
                s_cargargrillatecnicos()
            End If
        End If
    End Sub

    Protected Sub drp_chequeo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles drp_chequeo.SelectedIndexChanged
        Dim grd_grd_chequeo As GridView = Nothing
        Dim dtt_variables As DataTable = Nothing

        ' SelectedValue is a string compared with 0 through implicit conversion. Only a positive
        ' value loads the checklist for the order's equipment and order id.
        If drp_chequeo.SelectedValue > 0 Then
            Dim doc_ordentrabajoActual As New doc_documento_ot(Me.Request.QueryString("idot"), -1)
            dtt_variables = samm_logica.Equipo.f_dtt_variablesChecklist(doc_ordentrabajoActual.a_int_id_equipo, doc_ordentrabajoActual.a_int_id, web.f_str_empresaActual("cat_atributo"), CInt(drp_chequeo.SelectedValue))
        End If

        lbl_mensajechequeo.InnerText = ""

        If dtt_variables IsNot Nothing Then
            ' Rows with id > 0 are taken as already recorded, which shows the "checkregistrado"
            ' message.
            If dtt_variables.Select("id>0").Length > 0 Then
                lbl_mensajechequeo.InnerText = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "checkregistrado")
            End If
        End If

        ' When a_bol_mostrarLista is set and the checklist already holds a value or chosen option,
        ' the dropdown is reset and the grid is not rebound. Otherwise the grid is bound, which
        ' leaves it empty when no checklist was loaded.
        If a_bol_mostrarLista Then
            If dtt_variables IsNot Nothing AndAlso dtt_variables.Select("valor <> '' or id_opcionatributo > 0").Length > 0 Then

                drp_chequeo.SelectedIndex = 0
            Else
                grd_chequeo.DataSource = dtt_variables
                grd_chequeo.DataBind()
            End If
        Else
            grd_chequeo.DataSource = dtt_variables
            grd_chequeo.DataBind()
        End If
        ' The flag is cleared after every change, so it affects only one selection.
        a_bol_mostrarLista = False
    End Sub

#End Region

End Class
