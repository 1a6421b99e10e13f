' Lets the user pick the activities of a technical report for the work order given in the "idot"
' query string, using a grid of check boxes, a select-all box or a check box list, and fills the
' page's dropdowns for catalog types, equipment models and suggested document types. All three
' selection handlers keep the page-level table a_dtt_actividades at one row per activity id and
' call s_ajustarTiempos("actualizar") after each add or remove. When idot is above zero they then
' hand a_dtt_tiempos to s_ejecutaScriptCheck, which sends it to the browser through
' s_ejecutaScriptControl. s_ejecutaScriptControl serializes a table into a startup call to
' autocompletarControl and is shared with s_ejecutaPost for the catalog list.
Imports System.Data
Imports System.Data.SqlClient
Imports capadatos
Imports capadatos.samm_datos
Imports samm_logica
Imports System.Collections.Generic
Imports System.Web.Script.Serialization
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports samm_web.web
Imports System.Data.Common

Partial Class interfaces_servicio_reporte
    Inherits FormularioASPX

#Region "CONTROLES"
    ''' <summary>
    ''' Reconciles every grid row on each postback, not just the box that fired. A ticked row with
    ''' no table row for its lbl_valor is added, and an unticked row that has one is removed.
    ''' lbl_valor, not lbl_id, is the key stored in "id".
    ''' </summary>
    Protected Sub chb_actividad_CheckedChanged(sender As Object, e As EventArgs)
        Dim a_dttr_actividades() As DataRow
        ' Whichever of the three selection handlers runs first creates the table. Each builds the
        ' same six columns, so the "id" lookups and the Double/DateTime conversions behave the
        ' same in all of them.
        If (a_dtt_actividades Is Nothing) Then
            a_dtt_actividades = New DataTable
            a_dtt_actividades.Columns.Add("actividad")
            a_dtt_actividades.Columns.Add("id")
            a_dtt_actividades.Columns.Add("idactividad")
            a_dtt_actividades.Columns.Add("duracion", GetType(Double))
            a_dtt_actividades.Columns.Add("inicio", GetType(DateTime))
            a_dtt_actividades.Columns.Add("tiempo", GetType(Double))
        End If
        Dim ckb_actividad As CheckBox
        Dim lbl_id As Label
        Dim lbl_valor As Label
        Dim txt_tiempoActividad As TextBox
        For Each row As GridViewRow In grd_actividadesReportes.Rows()
            ckb_actividad = row.FindControl("chb_actividad")
            lbl_id = row.FindControl("lbl_id")
            lbl_valor = row.FindControl("lbl_valor")
            txt_tiempoActividad = row.FindControl("txt_tiempo")
            ' The id and "||" are appended only when str_selectedItem already exists and lacks the
            ' id; this handler never starts the string.
            If Not str_selectedItem Is Nothing AndAlso Not str_selectedItem.Contains(lbl_valor.Text) Then str_selectedItem += lbl_valor.Text & "||"
            If ckb_actividad.Checked Then
                ' The filter compares "id" as text. An empty result means the activity is not
                ' listed yet, so revisiting the same ticked row on later postbacks adds nothing.
                a_dttr_actividades = a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")
                If a_dttr_actividades.Length = 0 Then
                    a_dtt_actividades.Rows.Add(a_dtt_actividades.NewRow())
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("actividad") = ckb_actividad.Text
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("id") = lbl_valor.Text
                    ' New rows get a duration of 1 and a start of 1900-01-01 as defaults;
                    ' s_ajustarTiempos runs right after with the table in this state.
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("duracion") = 1
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("inicio") = New DateTime(1900, 1, 1)
                    ' "tiempo" stays DBNull when the box is empty. Otherwise the text is converted
                    ' to the Double column, and text that is not a number makes the assignment
                    ' throw.
                    If txt_tiempoActividad.Text <> "" Then a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("tiempo") = txt_tiempoActividad.Text
                    s_ajustarTiempos("actualizar")

                End If
            Else
                a_dttr_actividades = a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")
                ' Any unticked grid row clears the select-all box, so it stops claiming that every
                ' activity is chosen.
                cbl_selecTodo.Checked = False
                If a_dttr_actividades.Length > 0 Then
                    ' Removes the first match. The add guard keeps at most one row per id, so this
                    ' drops the activity entirely.
                    a_dtt_actividades.Rows.Remove(a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")(0))
                    s_ajustarTiempos("actualizar")
                End If
            End If
        Next
        ' The activities script is re-sent only for a work order id above zero.
        If CInt(Request.QueryString("idot")) > 0 Then s_ejecutaScriptCheck(a_dtt_tiempos)
    End Sub

    ''' <summary>
    ''' Select-all handler. When ticked, it ticks every grid row with a non-empty lbl_id and adds
    ''' the missing rows. When cleared, it unticks every row and removes each listed activity,
    ''' without looking at lbl_id.
    ''' </summary>
    Protected Sub cbl_selecTodo_CheckedChanged(sender As Object, e As EventArgs) Handles cbl_selecTodo.CheckedChanged
        If a_dtt_actividades Is Nothing Then
            a_dtt_actividades = New DataTable
            a_dtt_actividades.Columns.Add("actividad")
            a_dtt_actividades.Columns.Add("id")
            a_dtt_actividades.Columns.Add("idactividad")
            a_dtt_actividades.Columns.Add("duracion", GetType(Double))
            a_dtt_actividades.Columns.Add("inicio", GetType(DateTime))
            a_dtt_actividades.Columns.Add("tiempo", GetType(Double))
        End If
        Dim a_dtrw_actividades As DataRow()
        Dim chb_actividad As CheckBox
        Dim lbl_id As Label
        Dim lbl_valor As Label
        Dim txt_tiempoActividad As TextBox
        If cbl_selecTodo.Checked Then
            For Each row As GridViewRow In grd_actividadesReportes.Rows()
                chb_actividad = row.FindControl("chb_actividad")
                lbl_id = row.FindControl("lbl_id")
                lbl_valor = row.FindControl("lbl_valor")
                txt_tiempoActividad = row.FindControl("txt_tiempo")
                ' Rows with an empty lbl_id are neither ticked nor added to the table.
                If lbl_id.Text <> "" Then
                    If Not str_selectedItem Is Nothing AndAlso Not str_selectedItem.Contains(lbl_valor.Text) Then str_selectedItem += lbl_valor.Text & "||"
                    chb_actividad.Checked = True
                    a_dtrw_actividades = a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")
                    If a_dtrw_actividades.Length = 0 Then
                        a_dtt_actividades.Rows.Add(a_dtt_actividades.NewRow())
                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("actividad") = chb_actividad.Text
                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("id") = lbl_valor.Text
                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("duracion") = 1
                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("inicio") = New DateTime(1900, 1, 1)
                        If txt_tiempoActividad.Text <> "" Then a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("tiempo") = txt_tiempoActividad.Text
                        s_ajustarTiempos("actualizar")
                    End If
                End If
            Next
        Else
            For Each row As GridViewRow In grd_actividadesReportes.Rows()
                lbl_valor = row.FindControl("lbl_valor")
                a_dtrw_actividades = a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")
                chb_actividad = row.FindControl("chb_actividad")
                chb_actividad.Checked = False
                If a_dtrw_actividades.Length > 0 Then
                    a_dtt_actividades.Rows.Remove(a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")(0))
                    s_ajustarTiempos("actualizar")
                End If

            Next
        End If
        If CInt(Request.QueryString("idot")) > 0 Then s_ejecutaScriptCheck(a_dtt_tiempos)
    End Sub

    ''' <summary>
    ''' Same reconciliation as the grid handler, driven by the check box list. No "tiempo" is set
    ''' because the list has no time box.
    ''' </summary>
    Protected Sub cbl_actividadesTodas_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbl_actividadesTodas.SelectedIndexChanged
        If a_dtt_actividades Is Nothing Then
            a_dtt_actividades = New DataTable
            a_dtt_actividades.Columns.Add("actividad")
            a_dtt_actividades.Columns.Add("id")
            a_dtt_actividades.Columns.Add("idactividad")
            a_dtt_actividades.Columns.Add("duracion", GetType(Double))
            a_dtt_actividades.Columns.Add("inicio", GetType(DateTime))
            a_dtt_actividades.Columns.Add("tiempo", GetType(Double))
        End If
        Dim a_dtrw_actividades As DataRow()
        Dim a_dtrw_actividadesEliminar As DataRow()
        For Each item As ListItem In cbl_actividadesTodas.Items
            ' A disabled item is a category header, not an activity: it neither adds nor removes a row.
            If Not item.Enabled Then Continue For
            If item.Selected Then
                If Not str_selectedItem Is Nothing AndAlso Not str_selectedItem.Contains(item.Value) Then str_selectedItem += item.Value & "||"
                a_dtrw_actividades = a_dtt_actividades.Select("id='" & item.Value & "'")
                If a_dtrw_actividades.Length = 0 Then
                    a_dtt_actividades.Rows.Add(a_dtt_actividades.NewRow())
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("actividad") = item.Text
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("id") = item.Value
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("duracion") = 1
                    a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("inicio") = New DateTime(1900, 1, 1)
                    s_ajustarTiempos("actualizar")
                End If
            Else
                a_dtrw_actividadesEliminar = a_dtt_actividades.Select("id='" & item.Value & "'")
                If a_dtrw_actividadesEliminar.Length > 0 Then
                    a_dtt_actividades.Rows.Remove(a_dtt_actividades.Select("id='" & item.Value & "'")(0))
                    s_ajustarTiempos("actualizar")
                End If
            End If
        Next
        If CInt(Request.QueryString("idot")) > 0 Then s_ejecutaScriptCheck(a_dtt_tiempos)
    End Sub

    ''' <summary>
    ''' Restores the visual selection from a_dtt_actividades, for the grid and for the list,
    ''' whichever is visible. It only ever sets boxes and items to selected and never clears one, so
    ''' anything not in the table keeps its current state.
    ''' </summary>
    Public Sub ActualizaCheckItems()
        Dim chb_actividad As CheckBox
        Dim lbl_id As Label

        If Not a_dtt_actividades Is Nothing AndAlso grd_actividadesReportes.Visible AndAlso a_dtt_actividades.Rows.Count > 0 Then
            For Each dtrw_actividad As DataRow In a_dtt_actividades.Rows
                For Each row_grd As GridViewRow In grd_actividadesReportes.Rows()
                    chb_actividad = row_grd.FindControl("chb_actividad")
                    lbl_id = row_grd.FindControl("lbl_id")
                    ' The DataRow value is an Object compared with a String, so the comparison is
                    ' late-bound and matches on the text of the id.
                    If dtrw_actividad("id") = CType(row_grd.FindControl("lbl_valor"), Label).Text Then
                        chb_actividad.Checked = True
                    End If
                Next
            Next
        End If

        If Not a_dtt_actividades Is Nothing AndAlso cbl_actividadesTodas.Visible AndAlso a_dtt_actividades.Rows.Count > 0 Then
            For Each dtrw_actividad As DataRow In a_dtt_actividades.Rows
                For Each item As ListItem In cbl_actividadesTodas.Items
                    If dtrw_actividad("id") = item.Value Then
                        item.Selected = True
                    End If
                Next
            Next
        End If

    End Sub
#End Region
#Region "CARGAR DATOS"
    ''' <summary>
    ''' The placeholder is inserted at index 0 only when types exist. That is why
    ''' drp_tipoCatalogo_SelectedIndexChanged can treat SelectedIndex &gt; 0 as a real type.
    ''' </summary>
    Public Sub s_cargar_tipo_catalogo()
        Dim dtt_tipoCatalogo As DataTable = cat_tipoCatalogo.f_dttcat_tipoCatalogos("active = 1", "", "id,tipoCatalogo", f_str_empresaActual)
        If dtt_tipoCatalogo.Rows.Count > 0 Then
            drp_tipoCatalogo.DataSource = dtt_tipoCatalogo
            drp_tipoCatalogo.DataTextField = "tipoCatalogo"
            drp_tipoCatalogo.DataValueField = "id"
            drp_tipoCatalogo.DataBind()
            drp_tipoCatalogo.Items.Insert(0, "-- Seleccione --")
        End If
    End Sub
    ''' <summary>
    ''' Fills drp_modelos with the component tree of the work order's equipment, showing each
    ''' component's catalog name and using the catalog id as the value.
    ''' </summary>
    Public Sub s_cargar_datos_modelo()
        Dim cont As Integer
        drp_modelos.Items.Clear()
        Dim doc As New doc_documento_ot(Request.QueryString("idot"), 1)
        'modelos
        Dim modelos As DataTable

        ' Si hay id,equipo osea si esta asignado equipo solo toma la "raiz"
        'cargar region equipo
        modelos = Equipo.f_dtt_componentesEquipos(doc.a_int_id_equipo, 0, "id,equipo,[cat_catalogo.equipo_catalogo.equipo] as catalogo,[id_catalogo.equipo] as id_catalogo")
        For Each child As DataRow In modelos.Rows
            ' Adds ".." once for each level above 0. For example, nivel 2 runs i = 0, 1, 2,
            ' prefixes twice and turns "Motor" into "....Motor", which shows the depth in a flat
            ' list.
            For i As Integer = 0 To child("nivel")
                If i > 0 Then
                    child("catalogo") = ".." & child("catalogo")
                End If
            Next
        Next
        cont = 0

        For Each dtrw_modelos As DataRow In modelos.Rows
            ' For the first row, the catalog is inserted at 0 and then the placeholder at 0,
            ' pushing it to 1; cont becomes 2. With rows A and B the list ends as ["-- Seleccione
            ' --" (value 0), A, B], and each later row is appended at cont.
            If cont = 0 Then
                drp_modelos.Items.Insert(cont, New ListItem(dtrw_modelos("catalogo"), dtrw_modelos("id_catalogo")))
                drp_modelos.Items.Insert(cont, New ListItem("-- Seleccione --", cont))
                cont += 1
            Else
                drp_modelos.Items.Insert(cont, New ListItem(dtrw_modelos("catalogo"), dtrw_modelos("id_catalogo")))
            End If
            cont += 1
        Next
        'fin cargar region equipo
        If doc.a_int_id_equipo > 0 Then
            ' When the order already has equipment, the model is not a user choice: the controls
            ' are hidden and preset to that equipment's catalog.
            lbl_modelos.Visible = False
            drp_modelos.Visible = False

            ' Reads the first column of the first row, so a missing equipment row throws here.
            ' SelectedValue then needs that catalog id to be among the items loaded above.
            Dim idCatalogoEquipo As Integer = CInt(equ_equipo.f_dttequ_equipos("id=" & doc.a_int_id_equipo, "", "[id_catalogo.equipo]", f_str_empresaActual).Rows(0)(0))
            drp_modelos.SelectedValue = idCatalogoEquipo
        Else ' no tiene asignado equipo y se le a agrega entonces toma la "ot"
            lbl_modelos.Visible = True
            drp_modelos.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Offers only the document types listed in the "sugeridoReporteDinamico" setting of module
    ''' "ots".
    ''' </summary>
    Public Sub s_cargar_datos_documentos()
        'documento
        Dim dtt_tiposDocumentoSugeridos As DataTable

        Dim dtt_configSugeridos As DataTable

        dtt_configSugeridos = gen_config.f_dttgen_configes("config = 'sugeridoReporteDinamico' AND modulo = 'ots' ", "", "valor", f_str_empresaActual)

        ' The setting's "valor" is placed inside IN (...), so it is expected to be a
        ' comma-separated list of ids. Rows(0) throws when the setting row is absent.
        dtt_tiposDocumentoSugeridos = doc_tipoDocumento.f_dttdoc_tipoDocumentos("active = 1 AND id in (" & dtt_configSugeridos.Rows(0)("valor") & ") ", "", "id,tipoDocumento", f_str_empresaActual)
        If dtt_tiposDocumentoSugeridos.Rows.Count > 0 Then
            drp_documento.DataSource = dtt_tiposDocumentoSugeridos
            drp_documento.DataTextField = "tipoDocumento"
            drp_documento.DataValueField = "id"
            drp_documento.DataBind()
            drp_documento.Items.Insert(0, "-- Seleccione --")
        End If

    End Sub
    ''' <summary>
    ''' Inserts one pending-document record per suggested catalog, linked to the work order and to
    ''' report p_idReporte. It returns the concatenated text returned by each insert.
    ''' </summary>
    Public Function f_str_agregarSugeridos(p_idReporte As Integer) As String
        ' Item sugeridos
        Dim str_mensaje As String = ""
        If grd_catalogosSug.Rows.Count > 0 Then
            ' One object is reused for every insert; each property is overwritten before each
            ' f_strInsertar call.
            Dim itd_Catalogos As New doc_pendienteDocumento(f_int_usuarioActual)
            Dim int_catalogos() As Integer = Nothing
            Dim int_cantidad As Integer
            Dim index As Integer = 0
            With itd_Catalogos
                For Each dtr_Catalogo As DataRow In a_dtt_catalogoSug.Rows
                    ' Quantities are matched to table rows by position, so grd_catalogosSug must
                    ' show a_dtt_catalogoSug's rows in the same order. Quantity text that is not a
                    ' number throws on conversion to Integer.
                    int_cantidad = CType(grd_catalogosSug.Rows.Item(index).FindControl("txt_cantidad"), TextBox).Text

                    .a_int_id_documento = Request.QueryString("idot")
                    .a_int_id_tipoDocumento = dtr_Catalogo("tipoDocumento")
                    .a_int_id_catalogo = dtr_Catalogo("id")
                    .a_int_id_reporteTecnico = p_idReporte
                    .a_dbl_cantidad = int_cantidad

                    str_mensaje += .f_strInsertar(f_str_licencia(True), f_str_empresaActual("doc_pendienteDocumento"), Nothing)
                    ' A "<br />" is added whenever the accumulated text is non-empty, separating
                    ' messages from consecutive inserts.
                    If str_mensaje <> "" Then str_mensaje += "<br />"
                    index += 1
                Next
            End With
        End If
        Return str_mensaje
    End Function
#End Region
    ''' <summary>
    ''' The selected index picks the preset text from a_arr_txtDefecto, so that array must follow
    ''' the order of the radio items.
    ''' </summary>
    Protected Sub rbl_defecto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rbl_defecto.SelectedIndexChanged
        txt_trabajos.Text = ""
        txt_trabajos.Text = a_arr_txtDefecto(rbl_defecto.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Same index-to-preset mapping for the commitments text, using a_arr_txtDefectoCom.
    ''' </summary>
    Protected Sub rbl_defectoCom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rbl_defectoCom.SelectedIndexChanged
        txt_compromisos.Text = ""
        txt_compromisos.Text = a_arr_txtDefectoCom(rbl_defectoCom.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Same index-to-preset mapping for the recommendations text, using a_arr_txtDefectoRec.
    ''' </summary>
    Protected Sub rbl_defectoRec_SelectedIndexChanged(sender As Object, e As EventArgs) Handles rbl_defectoRec.SelectedIndexChanged
        txt_recomendaciones.Text = ""
        txt_recomendaciones.Text = a_arr_txtDefectoRec(rbl_defectoRec.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Builds a flat table of the order's items whose catalog subtype belongs to catalog type 3,
    ''' plus every ancestor on their id_superior chain, with each id at most once. A parent row is
    ''' added right after the child that first reaches it.
    ''' </summary>
    Private Function f_dtt_crearDatatableEstructuraActividadesenItem() As DataTable
        Dim dtt_tablaActividades As New DataTable
        Dim dtr_fila As DataRow
        Dim x As Integer

        ' The ids of the subtypes under catalog type 3 come back as one comma-separated string,
        ' which is split into arr_subtipo below for the IndexOf test.
        Dim subtipocatalogo As String = samm_logica.Miscelanea.f_str_campoToComas(samm_datos.cat_subtipoCatalogo.f_dttcat_subtipoCatalogos("id_tipoCatalogo=" & 3, "", "id", f_str_empresaActual("cat_subtipoCatalogo")), "id", ",")

        Dim dtt_itemsDocumento As DataTable

        Dim arr_subtipo() As String = subtipocatalogo.Split(",")

        Dim arr_listaItems As ArrayList = New ArrayList
        Dim int_idot As Integer
        ' TryParse leaves int_idot at 0 when idot is missing or not numeric, and the query then
        ' asks for items of document 0.
        Integer.TryParse(Request.QueryString("idot"), int_idot)
        dtt_itemsDocumento = doc_itemDocumento.f_dttdoc_itemDocumentos("id>0 and id_documento=" & int_idot, "", "id,itemdocumento as item,id_itemDocumento_superior as id_superior,id_catalogo,cantidadEjecutado,cantidadPlaneado,cat_catalogo_id_subtipocatalogo as id_subtipoCatalogo,esUrgente", f_str_empresaActual("doc_itemdocumento"))

        dtt_tablaActividades.Columns.Add("item", GetType(String))
        dtt_tablaActividades.Columns.Add("id", GetType(Integer))
        dtt_tablaActividades.Columns.Add("id_superior", GetType(Integer))
        dtt_tablaActividades.Columns.Add("id_catalogo", GetType(Integer))
        dtt_tablaActividades.Columns.Add("cantidadEjecutado", GetType(Double))
        dtt_tablaActividades.Columns.Add("cantidadPlaneado", GetType(Double))
        dtt_tablaActividades.Columns.Add("esUrgente", GetType(Double))

        For Each row As DataRow In dtt_itemsDocumento.Rows
            ' Keeps only items that have a catalog, whose subtype belongs to catalog type 3 and that
            ' are not listed yet (a parent may already be in as an ancestor). "And" evaluates every
            ' test every time.
            If row("id_catalogo") > 0 And Array.IndexOf(arr_subtipo, row("id_subtipocatalogo").ToString) <> -1 And Not arr_listaItems.Contains(row("id")) Then
                dtr_fila = dtt_tablaActividades.NewRow
                dtr_fila("item") = row("item")
                dtr_fila("id") = row("id")
                dtr_fila("id_superior") = row("id_superior")
                dtr_fila("id_catalogo") = row("id_catalogo")
                dtr_fila("cantidadEjecutado") = row("cantidadEjecutado")
                dtr_fila("cantidadPlaneado") = row("cantidadPlaneado")
                dtr_fila("esUrgente") = row("esUrgente")
                dtt_tablaActividades.Rows.Add(dtr_fila)
                arr_listaItems.Add(row("id"))

                ' Climbs the parent chain. Each pass loads the parent, adds it, then points
                ' row("id_superior") at the grandparent. Example: item 30 under 20 under 10 under
                ' 0 adds 30, 20 and 10. A later item 40 under 20 stops at once because 20 is
                ' already listed.
                While Not arr_listaItems.Contains(row("id_superior")) And row("id_superior") > 0
                    Dim itd_itemdocumento = New doc_itemDocumento(row("id_superior"), -1)
                    dtr_fila = dtt_tablaActividades.NewRow
                    dtr_fila("item") = itd_itemdocumento.a_str_itemDocumento
                    dtr_fila("id") = itd_itemdocumento.a_int_id
                    dtr_fila("id_superior") = itd_itemdocumento.a_int_id_itemDocumento_superior
                    dtr_fila("id_catalogo") = itd_itemdocumento.a_int_id_catalogo
                    dtr_fila("cantidadEjecutado") = itd_itemdocumento.a_dbl_cantidadEjecutado
                    dtr_fila("cantidadPlaneado") = itd_itemdocumento.a_dbl_cantidadPlaneado
                    dtr_fila("esUrgente") = itd_itemdocumento.a_bol_esUrgente
                    dtt_tablaActividades.Rows.Add(dtr_fila)
                    arr_listaItems.Add(itd_itemdocumento.a_int_id)
                    ' Writes into the local source row only to drive the loop; the database is not
                    ' touched.
                    row("id_superior") = itd_itemdocumento.a_int_id_itemDocumento_superior
                End While
            End If
        Next
        Return dtt_tablaActividades
    End Function

    ''' <summary>
    ''' Index 0 is the placeholder, so only a real type shows the catalog inputs and loads the
    ''' catalogs.
    ''' </summary>
    Protected Sub drp_tipoCatalogo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles drp_tipoCatalogo.SelectedIndexChanged
        If drp_tipoCatalogo.SelectedIndex > 0 Then
            lbl_catalogo.Visible = True
            txt_sugeridos.Visible = True
            txt_listaCatalogos.Visible = True
            s_ejecutaCatalogos(False)
        Else
            lbl_cantidadCatalogo.Visible = False
            lbl_catalogo.Visible = False
            txt_sugeridos.Visible = False
            txt_listaCatalogos.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Sends the times table to the activities text box and then, when a_dtt_tiempos has a
    ''' "categoria" column, turns categories into header rows in both that table and the grid.
    ''' </summary>
    Private Sub s_ejecutaScriptCheck(Optional a_dtt_tiemposCheck As DataTable = Nothing)
        Dim ds_categoria As DataView
        Dim dtr_nuevafila As DataRow
        ' The table is serialized at this call, before the header rows below are added, so the
        ' script sent now does not contain them.
        s_ejecutaScriptControl("txt_actividades", a_dtt_tiemposCheck, "actividadesReporteUnificado", "hActividad", "codigoInventario", "textoDescripcion")
        txt_actividades.Text = ""
        If a_dtt_tiempos.Columns.Contains("categoria") AndAlso a_dtt_tiempos.Rows.Count <> 0 Then
            ds_categoria = New DataView(a_dtt_tiemposCheck, "", "", DataViewRowState.CurrentRows)
            ' One header row is added per distinct category, with the category copied into the
            ' code and description so the client shows it as text.
            For Each row As DataRow In ds_categoria.ToTable(True, "categoria").Rows
                dtr_nuevafila = a_dtt_tiempos.NewRow
                dtr_nuevafila("categoria") = row("categoria")
                dtr_nuevafila("textoDescripcion") = row("categoria")
                dtr_nuevafila("codigoInventario") = row("categoria")
                a_dtt_tiempos.Rows.Add(dtr_nuevafila)

            Next
            ' Replaces a_dtt_tiempos with a sorted copy. Header rows have DBNull idCatalogo, which
            ' sorts before values, so each header precedes its category's items.
            a_dtt_tiempos = New DataView(a_dtt_tiempos, "", "categoria, idCatalogo", DataViewRowState.CurrentRows).ToTable
            Dim ckb_actividad As CheckBox
            Dim lbl_id As Label
            Dim lbl_valor As Label
            Dim txt_tiempoActividad As TextBox
            For Each row As DataRow In ds_categoria.ToTable(True, "categoria").Rows
                For Each row_grd As GridViewRow In grd_actividadesReportes.Rows()
                    ckb_actividad = row_grd.FindControl("chb_actividad")
                    lbl_id = row_grd.FindControl("lbl_id")
                    lbl_valor = row_grd.FindControl("lbl_valor")
                    txt_tiempoActividad = row_grd.FindControl("txt_tiempo")
                    ' A grid row whose value equals a category name becomes a header: it can't be
                    ' ticked, is styled in bold and has no time box.
                    If row("categoria") = lbl_valor.Text Then
                        ckb_actividad.Enabled = False
                        ckb_actividad.Attributes.Add("style", "font-weight: bold; color:#28679d; font-size:12px;")
                        txt_tiempoActividad.Visible = False
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Serializes the table and registers a startup call to autocompletarControl with the target
    ''' control, the JSON, the table name, the hidden control name and the value and description
    ''' columns. The key is fixed, and ScriptManager emits only the first registration with a given
    ''' type and key per request.
    ''' </summary>
    Private Sub s_ejecutaScriptControl(a_str_control As String, a_dtt_tiemposCheck As DataTable, a_str_tabla As String, a_str_hControl As String, a_str_valor As String, a_str_descripcion As String)
        Dim str_tiempos As String
        Dim serializer As Serializar
        serializer = New Serializar()
        str_tiempos = serializer.Serialize(a_dtt_tiemposCheck)
        ScriptManager.RegisterStartupScript(Page, Page.GetType(), "autocompletar control", _
                                            "autocompletarControl('" & a_str_control & "','" & str_tiempos & "','" & a_str_tabla & "','" & a_str_hControl & "','" & a_str_valor & "','" & a_str_descripcion & "');", True)
    End Sub

    ''' <summary>
    ''' s_ejecutaPost - el proceso de script para el control sobre el DataTable de todos los catalogos 
    ''' o solo segun el subtipoCatalogo o tipoCatalogo
    ''' </summary>
    Public Sub s_ejecutaPost()
        ' Only a real catalog type, not the placeholder at index 0, loads catalogs.
        If drp_tipoCatalogo.SelectedIndex > 0 Then
            ' Lists the active catalogs of the chosen type as "name - inventory code". Double and
            ' single quotes are stripped from the name in SQL, so the serialized text cannot close
            ' the quoted argument of the generated script call.
            Dim dtt_catalogos As DataTable = cat_catalogo.f_dttcat_catalogos("id_subtipoCatalogo in (select id from cat_subtipoCatalogo where id_tipoCatalogo = " & CInt(drp_tipoCatalogo.SelectedValue) & " and active = 1)", "", "id,replace(replace([catalogo],'""',''),'''','') +  ' - ' + codigoInventario as catalogo", f_str_empresaActual)
            dtt_catalogos.TableName = "cat_catalogo"
            s_ejecutaScriptControl("txt_listaCatalogos", dtt_catalogos, "cat_catalogo", "hCatalogo", "id", "catalogo")
        End If
    End Sub

End Class
