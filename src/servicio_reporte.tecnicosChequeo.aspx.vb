' Code-behind for a service report page that fills a technicians grid from the day's schedule and
' fills a checklist drop-down for the work order. The query-string values "idot" and
' "idProgramacion" drive both. s_cargartecnicos rebuilds the page-level table a_dtt_tecnicos and
' then hands it to s_cargargrillatecnicos for binding. s_cargarchequeo sets the flags
' a_bol_existeChequeo and a_bol_mostrarLista. When it preselects a checklist, it calls the
' drop-down's change handler directly so the dependent content loads. The two s_bindControl
' overloads load an attribute's options into a drop-down or a checkbox list and mark the values to
' show as selected.
Imports System.Data
Imports System.Web.HttpRequest
Imports capadatos
Imports capadatos.samm_datos
Imports System.Web.HttpServerUtility
Imports System.Web.UI
Imports System.Web
Imports System.Net.Mail
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls


Partial Class interfaces_servicio_reporte
    Inherits FormularioASPX


#Region "campos"


#End Region

#Region "metodos"

    ''' <summary>
    ''' Builds the list of technicians to show, trying three sources in turn: scheduled entries for
    ''' the chosen day, then the work order's assigned user, then the logged-in user.
    ''' </summary>
    Private Sub s_cargartecnicos(Optional p_bol_fecha As Boolean = False)

        cargarDrptecnicos()


        ' The table is recreated empty on every call, so its row count is zero at the test below
        ' and the block always runs.
        a_dtt_tecnicos = New DataTable
        a_dtt_tecnicos.Columns.Add("tecnico")
        a_dtt_tecnicos.Columns.Add("id")

        Dim a_dte_fecha As Date

        If a_dtt_tecnicos.Rows.Count = 0 Or p_bol_fecha = True Then

            ' The default day is today at midnight: the formatted string is converted back to a
            ' Date.
            a_dte_fecha = Now.ToString("dd/MM/yyyy 00:00")
            Dim a_str_inicio As String = txt_inicio.Text & " " & txt_horaInicio.Text

            ' The start date is used only when both the start and end date boxes have text. The
            ' hour text is appended, but the "00:00" format drops the time, so the result is
            ' always that day at midnight.
            If Not String.IsNullOrEmpty(a_str_inicio) AndAlso Not a_str_inicio = " " AndAlso Not txt_inicio.Text = "" AndAlso Not txt_fin.Text = "" Then
                a_dte_fecha = CDate(txt_inicio.Text & " " & txt_horaInicio.Text).ToString("dd/MM/yyyy 00:00")

            End If


            ' Starts empty so that, when neither query value is positive, the loop adds nothing
            ' and the fallbacks below decide the list.
            Dim a_dtt_programacion As DataTable = New DataTable

            If CDbl(Request.QueryString("idot")) > 0 Then
                ' Selects the half-open day window [midnight, next midnight) of active type-3
                ' entries for this work order, returning name, user id and login per entry.
                a_dtt_programacion = ort_programacion.f_dttort_programaciones(" desde_fh >=" & Quavavan.f_str_fechaBD_hora(a_dte_fecha) & " and desde_fh<" & Quavavan.f_str_fechaBD_hora(a_dte_fecha.AddDays(1)) & "  and id_tipoprogramacion in (3) and active=1 and [id_documento.ot]= " & CInt(Request.QueryString("idot")), "", "seg_usuario_nombre as nombre ,id_usuario as id,seg_usuario_usuario as usuario", "")

            ElseIf CDbl(Request.QueryString("idProgramacion")) > 0 Then

                ' The type of the given schedule entry chooses the query. Type 3 lists that
                ' entry's work order for the day. Type 2 lists every type-2 entry that day. Any
                ' other type lists type-1 entries for the day.
                Dim a_ort_programacion As New ort_programacion(Request.QueryString("idProgramacion"), -1)
                If a_ort_programacion.a_int_id_tipoProgramacion = 3 Then
                    a_dtt_programacion = ort_programacion.f_dttort_programaciones("[id_documento.ot]=" & a_ort_programacion.a_int_id_documento_ot & _
                                                                  " and desde_fh >=" & Quavavan.f_str_fechaBD_hora(a_dte_fecha) & " and desde_fh<" & Quavavan.f_str_fechaBD_hora(a_dte_fecha.AddDays(1)) & _
                                                                  "  and id_tipoprogramacion=3", "seg_usuario_nombre", "seg_usuario_nombre as nombre ,id_usuario as id,seg_usuario_usuario as usuario", "")
                ElseIf a_ort_programacion.a_int_id_tipoProgramacion = 2 Then
                    a_dtt_programacion = ort_programacion.f_dttort_programaciones(" desde_fh >=" & Quavavan.f_str_fechaBD_hora(a_dte_fecha) & " and desde_fh<" & Quavavan.f_str_fechaBD_hora(a_dte_fecha.AddDays(1)) & _
                                                                  "  and id_tipoprogramacion=2 ", "seg_usuario_nombre", "seg_usuario_nombre as nombre ,id_usuario as id,seg_usuario_usuario as usuario", "")
                Else

                    a_dtt_programacion = ort_programacion.f_dttort_programaciones(" desde_fh >=" & Quavavan.f_str_fechaBD_hora(a_dte_fecha) & " and desde_fh<" & Quavavan.f_str_fechaBD_hora(a_dte_fecha.AddDays(1)) & _
                                                                 "  and id_tipoprogramacion=" & 1, "seg_usuario_nombre", "seg_usuario_nombre as nombre ,id_usuario as id,seg_usuario_usuario as usuario", "")
                End If

            End If

            For Each dtr_programacion As DataRow In a_dtt_programacion.Rows
                a_dtt_tecnicos.Rows.Add(a_dtt_tecnicos.NewRow)
                a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("tecnico") = dtr_programacion.Item("nombre")
                ' Each row's id joins login and numeric user id with m_str_separadorTecnicos, so
                ' code reading the grid must split on that separator.
                a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("id") = dtr_programacion.Item("usuario") & m_str_separadorTecnicos & dtr_programacion.Item("id")
            Next

            ' Fallback when the schedule gave nobody: use the user assigned to the work order, if
            ' one is set (id above zero).
            If a_dtt_tecnicos.Rows.Count = 0 And Request.QueryString("idot") <> "" Then
                Dim a_doc_ot As New doc_documento(Request.QueryString("idot"), -1)
                If a_doc_ot.a_int_id_usuario_asignado > 0 Then
                    Dim a_seg_usuario As New seg_usuario(a_doc_ot.a_int_id_usuario_asignado, -1)
                    a_dtt_tecnicos.Rows.Add(a_dtt_tecnicos.NewRow)
                    a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("tecnico") = a_seg_usuario.a_str_nombre
                    a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("id") = a_seg_usuario.a_str_usuario & m_str_separadorTecnicos & a_seg_usuario.a_int_id

                End If

            End If

            ' Last fallback, so the grid never ends up empty: the current user is listed alone.
            If a_dtt_tecnicos.Rows.Count = 0 Then

                Dim a_seg_usuario As New seg_usuario(f_int_usuarioActual, -1)
                a_dtt_tecnicos.Rows.Add(a_dtt_tecnicos.NewRow)
                a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("tecnico") = a_seg_usuario.a_str_nombre
                a_dtt_tecnicos.Rows(a_dtt_tecnicos.Rows.Count - 1).Item("id") = a_seg_usuario.a_str_usuario & m_str_separadorTecnicos & a_seg_usuario.a_int_id

            End If

        End If

        s_cargargrillatecnicos()
    End Sub

    ''' <summary>
    ''' Binds whatever a_dtt_tecnicos holds at the time, so it must follow the table's construction.
    ''' </summary>
    Private Sub s_cargargrillatecnicos()

        grd_tecnicos.DataSource = a_dtt_tecnicos
        grd_tecnicos.DataBind()

    End Sub

    ''' <summary>
    ''' Chooses which checklists the drop-down offers for the work order named by "idot", in
    ''' priority order.
    ''' </summary>
    Private Sub s_cargarchequeo()

        ' Assumed true and cleared only in the final branch when no checklist is available.
        a_bol_existeChequeo = True

        Dim a_doc_ot As New doc_documento_ot(Request.QueryString("idot"), -1)
        Dim a_equ_equipoOt As New equ_equipo(a_doc_ot.a_int_id_equipo, -1)
        ' Three candidate sets: active checklists linked to the equipment's catalog entry,
        ' checklists already attached to the order, and active checklists not yet attached to it.
        Dim a_dtt_chequeos As DataTable = cat_catalogo_equipo_pruebaCheckList.f_dttcat_catalogo_equipo_pruebaCheckListes("id_pruebaCheckList in (select id from cat_pruebaCheckList where active=1 ) and active=1 and [id_catalogo.equipo]=" & a_equ_equipoOt.a_int_id_catalogo_equipo, "", "id_pruebaCheckList as id_lista,cat_pruebaCheckList_pruebaCheckList as checklist", f_str_empresaActual("equ_equipo"))
        Dim a_dtt_doc_ot_pruebaCheckList As DataTable = doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("active=1 and [id_documento.ot] = " & a_doc_ot.a_int_id & " ", "", "id,id_pruebaCheckList,cat_pruebaCheckList_pruebaCheckList", f_str_empresaActual())
        Dim a_dtt_cat_pruebaCheckList As DataTable = cat_pruebaCheckList.f_dttcat_pruebaCheckListes("active=1 and id not in(select id_pruebaCheckList from [doc_documento.ot_pruebaCheckList] where active=1 and [id_documento.ot]=" & a_doc_ot.a_int_id & ")", "", "id,pruebaCheckList as lista", f_str_empresaActual("cat_pruebaCheckList"))

        ' Already-attached checklists win. The placeholder is inserted after DataBind so binding
        ' does not remove it.
        If a_dtt_doc_ot_pruebaCheckList.Rows.Count > 0 Then
            drp_chequeo.DataSource = a_dtt_doc_ot_pruebaCheckList
            drp_chequeo.DataValueField = "id_pruebaCheckList"
            drp_chequeo.DataTextField = "cat_pruebaCheckList_pruebaCheckList"
            drp_chequeo.DataBind()
            drp_chequeo.Items.Insert(0, New ListItem("-Seleccione-", "0"))

            ' With one or several attached checklists alike, the first is preselected and the
            ' change handler runs with Nothing arguments to load it.
            If a_dtt_doc_ot_pruebaCheckList.Rows.Count = 1 Then

                a_bol_mostrarLista = True
                drp_chequeo.SelectedValue = a_dtt_doc_ot_pruebaCheckList.Rows(0).Item("id_pruebaCheckList")
                drp_chequeo_SelectedIndexChanged(Nothing, Nothing)


            ElseIf a_dtt_doc_ot_pruebaCheckList.Rows.Count > 1 Then
                a_bol_mostrarLista = True
                drp_chequeo.SelectedValue = a_dtt_doc_ot_pruebaCheckList.Rows(0).Item("id_pruebaCheckList")
                drp_chequeo_SelectedIndexChanged(Nothing, Nothing)

            End If

        ElseIf a_dtt_cat_pruebaCheckList.Rows.Count > 0 And a_dtt_chequeos.Rows.Count <= 0 Then
            ' Reached only when nothing is attached and the equipment's catalog has no linked
            ' checklists: offer the unattached ones with no preselection.
            drp_chequeo.DataSource = a_dtt_cat_pruebaCheckList
            drp_chequeo.DataValueField = "id"
            drp_chequeo.DataTextField = "lista"
            drp_chequeo.DataBind()
            drp_chequeo.Items.Insert(0, New ListItem("-Seleccione-", "0"))
        ElseIf a_dtt_chequeos.Rows.Count > 0 Then
            ' Catalog-linked checklists: the first row is preselected and loaded whether there is
            ' one or more.
            drp_chequeo.DataSource = a_dtt_chequeos
            drp_chequeo.DataValueField = "id_lista"
            drp_chequeo.DataTextField = "checklist"
            drp_chequeo.DataBind()
            drp_chequeo.Items.Insert(0, New ListItem("-Seleccione-", "0"))

            If a_dtt_chequeos.Rows.Count = 1 Then

                drp_chequeo.SelectedValue = a_dtt_chequeos.Rows(0).Item("id_lista")
                drp_chequeo_SelectedIndexChanged(Nothing, Nothing)



            ElseIf a_dtt_chequeos.Rows.Count > 1 Then

                drp_chequeo.SelectedValue = a_dtt_chequeos.Rows(0).Item("id_lista")
                drp_chequeo_SelectedIndexChanged(Nothing, Nothing)


            End If

        Else
            ' Reached when both the catalog-linked and unattached sets were empty; the query is
            ' repeated with the column aliases this binding uses.
            Dim a_dtt_cat_pruebaCheckList_sola As DataTable = cat_pruebaCheckList.f_dttcat_pruebaCheckListes("active=1 and id not in(select id_pruebaCheckList from [doc_documento.ot_pruebaCheckList] where active=1 and [id_documento.ot]=" & a_doc_ot.a_int_id & ")", "", "id as id_lista,pruebaCheckList as lista", f_str_empresaActual("cat_pruebaCheckList"))
            If a_dtt_cat_pruebaCheckList_sola.Rows.Count > 0 Then
                drp_chequeo.DataSource = a_dtt_cat_pruebaCheckList_sola
                drp_chequeo.DataValueField = "id_lista"
                drp_chequeo.DataTextField = "lista"
                drp_chequeo.DataBind()
                drp_chequeo.Items.Insert(0, New ListItem("-Seleccione-", "0"))

            Else

                ' With no checklist to offer, the section is hidden and the flag tells other code
                ' there is none.
                div_chequeo.Visible = False
                a_bol_existeChequeo = False

            End If

        End If


    End Sub

    ''' <summary>
    ''' Loads an attribute's options, ordered by "orden", into a drop-down headed by a "0"
    ''' placeholder.
    ''' </summary>
    Public Overloads Sub s_bindControl(p_id_atributo As Integer, p_drp As DropDownList, p_str_valordefecto As String, p_int_id As Integer, p_str_valorEdicion As String)

        p_drp.DataSource = equ_opcionAtributo.f_dttequ_opcionAtributos("id_atributo=" & p_id_atributo, "orden", "id,opcionAtributo", f_str_empresaActual("opcionAtributo"))
        p_drp.DataTextField = "opcionatributo"
        p_drp.DataValueField = "id"
        p_drp.DataBind()
        p_drp.Items.Insert(0, New ListItem(Resources.res_controles.seleccioneLista, "0"))

        ' The default applies only on creation (id 0 with a non-empty default). Otherwise the
        ' stored edit value is selected, and it should be "0" or one of the option ids.
        If Not String.IsNullOrEmpty(p_str_valordefecto) And p_int_id = 0 Then 'cuando es creacion

            p_drp.SelectedValue = p_str_valordefecto

        Else

            p_drp.SelectedValue = p_str_valorEdicion

        End If

    End Sub

    ''' <summary>
    ''' Checkbox-list variant; it can mark several options because both value strings may hold
    ''' several ids.
    ''' </summary>
    Public Overloads Sub s_bindControl(p_id_atributo As Integer, p_chb As CheckBoxList, p_str_valordefecto As String, p_int_id As Integer, p_str_valorEdicion As String)

        p_chb.DataSource = equ_opcionAtributo.f_dttequ_opcionAtributos("id_atributo=" & p_id_atributo, "orden", "id,opcionAtributo", f_str_empresaActual("opcionAtributo"))
        p_chb.DataTextField = "opcionatributo"
        p_chb.DataValueField = "id"
        p_chb.DataBind()
        p_chb.Attributes.Add("style", "width:50%;")

        If Not String.IsNullOrEmpty(p_str_valordefecto) And p_int_id = 0 Then 'cuando es creacion


            ' Defaults are comma-separated ids; each one that matches an option's value is
            ' checked.
            For Each str_valordefecto As String In p_str_valordefecto.Split(",")

                For Each chb_item As ListItem In p_chb.Items

                    If chb_item.Value = str_valordefecto Then chb_item.Selected = True

                Next

            Next


        Else

            ' Stored values are pipe-separated. An entry containing "&&" carries its id before the
            ' first "&", so "12&&x|15" checks options 12 and 15.
            For Each str_valor As String In p_str_valorEdicion.Split("|")

                For Each chb_item As ListItem In p_chb.Items

                    If str_valor.Contains("&&") Then

                        If chb_item.Value = str_valor.Split("&")(0) Then chb_item.Selected = True

                    Else

                        If chb_item.Value = str_valor Then chb_item.Selected = True

                    End If

                Next

            Next


        End If

    End Sub

    ''' <summary>
    ''' Time loading is delegated entirely to validarCheck with no argument.
    ''' </summary>
    Private Sub s_cargartiempos()

        validarCheck(Nothing)

    End Sub

#End Region

#Region "eventos"


    ''' <summary>
    ''' The update button reuses the shared time-adjustment routine, picking its update path with
    ''' the literal "actualizar".
    ''' </summary>
    Protected Sub imb_actualizar_Click(sender As Object, e As EventArgs) Handles imb_actualizar.Click
        s_ajustarTiempos("actualizar")

    End Sub

#End Region

End Class
