' Code-behind for a service report page where the user builds a table of suggested catalogs per
' document, marks the planned activities of a programming, opens the causes and effects of each
' failure, and picks technicians. s_ejecutaCatalogos(False) loads the catalogs of the chosen type.
' Each checkbox change is checked by validarSugeridos, applied to the page-level table
' a_dtt_catalogoSug, and then shown again through s_ejecutaCatalogos(True). s_cargarProgramadas
' reads the Prog query value, checks matching rows in grd_actividadesReportes and fills
' a_dtt_actividades before ActualizaCheckItems and s_ajustarTiempos run. The technician checkbox
' both reloads drp_tecnicos and saves its state as a user preference.
Imports System.Web
Imports System.Web.UI.WebControls
Imports capadatos
Imports samm_logica

Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX
    Implements System.Web.SessionState.IRequiresSessionState

#Region "Controles"
#End Region
#Region "Métodos Propios"
    ''' <summary>
    ''' Binds the given table to the catalog checkbox list, with text from column catalogo and value
    ''' from id, and shows the list in place of the time message and txt_sugeridos. The table must
    ''' have both columns, as the query in s_ejecutaCatalogos provides.
    ''' </summary>
    Public Sub inicializarCatalogo(ByVal a_dtt_catalogos As DataTable)
        cbl_catalogos.Visible = True
        lbl_tiemposMsg.Visible = False
        cbl_catalogos.DataSource = a_dtt_catalogos
        cbl_catalogos.DataTextField = "catalogo"
        cbl_catalogos.DataValueField = "id"
        cbl_catalogos.DataBind()
        txt_sugeridos.Visible = False
    End Sub
    ''' <summary>
    ''' metodo que carga los catalogos de acuerdo al tipo de catalogo seleccionado
    ''' </summary>
    Public Sub s_ejecutaCatalogos(Optional ByVal p_bol_estado As Boolean = False)
        ' With p_bol_estado False the catalog list for the chosen type is queried again; with True
        ' only the suggestion grid is rebound, which is how cbl_catalogos_SelectedIndexChanged
        ' shows its changes to a_dtt_catalogoSug.
        If p_bol_estado = False Then
            If drp_tipoCatalogo.SelectedIndex > 0 Then
                ' The selected type's id is matched against id_tipoCatalogo; index 0 is the prompt.
                ' Quotes are stripped from catalog names before they reach the script built by
                ' s_ejecutaScriptControl.
                Dim l_dtt_catalogos As DataTable = samm_datos.cat_catalogo.f_dttcat_catalogos("id_subtipoCatalogo in (select id from cat_subtipoCatalogo where id_tipoCatalogo = " & CInt(drp_tipoCatalogo.SelectedValue) & " and active = 1)", "", "id,replace(replace([catalogo],'""',''),'''','') as catalogo", web.f_str_empresaActual)
                If l_dtt_catalogos.Rows.Count > 0 Then
                    ' Up to a_int_cantidadReg rows are shown as checkboxes; larger results go to
                    ' s_ejecutaScriptControl with txt_listaCatalogos and the hidden field
                    ' hCatalogo instead. With a limit of 50, a result of 50 rows gives checkboxes
                    ' and one of 51 does not.
                    If l_dtt_catalogos.Rows.Count <= a_int_cantidadReg Then
                        inicializarCatalogo(l_dtt_catalogos)
                    Else
                        cbl_catalogos.Visible = False
                        ' The table name is set to the same "cat_catalogo" that is passed as the
                        ' third argument of s_ejecutaScriptControl.
                        l_dtt_catalogos.TableName = "cat_catalogo"
                        s_ejecutaScriptControl("txt_listaCatalogos", l_dtt_catalogos, "cat_catalogo", "hCatalogo", "id", "catalogo")
                        ' The suggestion grid is rebound so entries chosen earlier stay visible;
                        ' before the first valid selection a_dtt_catalogoSug is still Nothing.
                        grd_catalogosSug.DataSource = a_dtt_catalogoSug
                        grd_catalogosSug.DataBind()
                    End If
                    msg_errorSug.Visible = False
                Else
                    ' With no catalogs for the type, the list is hidden and the count label still
                    ' shows 0.
                    cbl_catalogos.Visible = False
                End If
                lbl_cantidadCatalogo.Visible = True
                ' The count label gets the resource text, ": " and the row count, for example the
                ' text followed by ": 12", in both branches above.
                lbl_cantidadCatalogo.InnerText = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "numeroCatalogos") & ": " & l_dtt_catalogos.Rows.Count
            Else
                cbl_catalogos.Visible = False
            End If
        Else
            ' The grid is rebound only while a catalog type is selected; otherwise the grid keeps
            ' its content and the error list shows the message.
            If drp_tipoCatalogo.SelectedIndex > 0 Then
                grd_catalogosSug.DataSource = a_dtt_catalogoSug
                grd_catalogosSug.DataBind()
                msg_errorSug.Visible = False
            Else
                msg_errorSug.Visible = True
                msg_errorSug.InnerHtml = "<li>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "seleccioneTipoCatalogo") & "</li>"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Funcion que realiza validaiones para garantizar que se pueda seleccionar un catalogo sugerido
    ''' </summary>
    Public Function validarSugeridos() As String
        ' Checks run in order and only the first failing one sets the message; an empty string
        ' means valid, which callers test with = "".
        Dim l_str_error As String = ""
        If drp_documento.SelectedIndex <= 0 Then
            l_str_error = "<li>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "seleccioneDocumento") & "</li>"
            ' With no document selected, txt_listaCatalogos is also emptied.
            txt_listaCatalogos.Value = ""
        ElseIf drp_tipoCatalogo.SelectedIndex <= 0 Then
            l_str_error = "<li>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "seleccioneTipoCatalogo") & "</li>"
        ElseIf txt_listaCatalogos.Value <> "" Then
            l_str_error = "<li>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "seleccioneCatalogo") & "</li>"
        End If

        Return l_str_error
    End Function
#End Region
#Region "Eventos Control"
    Protected Sub grd_catalogosSug_RowCommand(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.GridViewCommandEventArgs) Handles grd_catalogosSug.RowCommand
        'evento que elimina un item de la tabla temporal de catalogos sugeridos
        If e.CommandName = "eliminar" Then
            ' Unchecking the matching item keeps the next SelectedIndexChanged from adding the row
            ' back; this runs only when cbl_catalogos has a DataSource in the current request.
            If Not cbl_catalogos.DataSource Is Nothing Then cbl_catalogos.Items.FindByValue(CStr(e.CommandArgument)).Selected = False
            ' Removes the first row whose id equals the command argument; such a row must exist,
            ' because indexing (0) on an empty Select result throws.
            a_dtt_catalogoSug.Rows.Remove(a_dtt_catalogoSug.Select("id='" & e.CommandArgument & "'")(0))
            grd_catalogosSug.DataSource = a_dtt_catalogoSug
            grd_catalogosSug.DataBind()
        End If
    End Sub
    ''' <summary>
    ''' Evento que se dispara cada que se seleccionan item-catalogos
    ''' </summary>
    Protected Sub cbl_catalogos_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbl_catalogos.SelectedIndexChanged
        ' On valid input the table is made to match the checkbox list: checked items are added and
        ' unchecked ones removed.
        If validarSugeridos() = "" Then
            ' The table is created on the first valid selection with five columns; cantidad is
            ' Int32 and the rest are untyped string columns.
            If a_dtt_catalogoSug Is Nothing Then
                a_dtt_catalogoSug = New DataTable
                a_dtt_catalogoSug.Columns.Add("tipoDocumento")
                a_dtt_catalogoSug.Columns.Add("nombreDocumento")
                a_dtt_catalogoSug.Columns.Add("catalogo")
                a_dtt_catalogoSug.Columns.Add("id")
                a_dtt_catalogoSug.Columns.Add("cantidad", GetType(System.Int32))
            End If
            For Each x_cbl_item As ListItem In cbl_catalogos.Items
                If x_cbl_item.Selected Then
                    ' The lookup by id keeps one row per catalog, so raising the event again does
                    ' not duplicate entries already present.
                    Dim l_dtr_existentes As DataRow() = a_dtt_catalogoSug.Select("id='" & x_cbl_item.Value & "'")
                    If l_dtr_existentes.Length = 0 Then
                        ' A new empty row is appended and then filled through the last index,
                        ' Rows.Count - 1.
                        a_dtt_catalogoSug.Rows.Add(a_dtt_catalogoSug.NewRow)
                        a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("tipoDocumento") = drp_documento.SelectedValue
                        ' The document value is cast to enu_tipoDocumento and its name
                        ' upper-cased; a value of "2" gives the upper-cased name of the member
                        ' with value 2, or "2" itself if no member has that value.
                        a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("nombreDocumento") = CType(CType(drp_documento.SelectedValue, Integer), enu_tipoDocumento).ToString.ToUpper
                        a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("catalogo") = x_cbl_item.Text
                        a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("id") = x_cbl_item.Value
                        a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("cantidad") = 1
                    End If
                Else
                    ' Unchecked items are removed if present; rows for catalogs not in the current
                    ' list, such as those of another type, are kept.
                    Dim l_dtr_existentes As DataRow() = a_dtt_catalogoSug.Select("id='" & x_cbl_item.Value & "'")
                    If l_dtr_existentes.Length > 0 Then
                        a_dtt_catalogoSug.Rows.Remove(a_dtt_catalogoSug.Select("id='" & x_cbl_item.Value & "'")(0))
                    End If
                End If
            Next
            msg_errorSug.Visible = False
            s_ejecutaCatalogos(True)
        Else
            ' On failure every checkbox is cleared so none stays checked without a row; the second
            ' validarSugeridos call returns the same first message, since the document check comes
            ' before the text box check.
            For Each x_cbl_item As ListItem In cbl_catalogos.Items
                If x_cbl_item.Selected Then
                    x_cbl_item.Selected = False
                End If
            Next
            msg_errorSug.Visible = True
            msg_errorSug.InnerHtml = validarSugeridos()
        End If
    End Sub
    ''' <summary>
    ''' Proceso que carga la informacion planeada para cada programacion. 
    ''' </summary>
    Private Sub s_cargarProgramadas(Optional ByVal p_bol_checks As Boolean = False)
        Dim l_dtt_programadas As DataTable = Nothing
        Dim l_int_prog As Integer = 0
        ' A missing or non-numeric Prog leaves 0.
        Integer.TryParse(Request.QueryString("Prog"), l_int_prog)
        ' Rows match the programming itself or those whose id_programacion points to it. The
        ' filter text also carries a GROUP BY, and its unbalanced parentheses depend on how
        ' f_dttort_programaciones places the filter in its query, so they must stay as they are.
        l_dtt_programadas = samm_datos.ort_programacion.f_dttort_programaciones( _
            "id=" & l_int_prog & " or id_programacion=" & l_int_prog & " )group by ([id_catalogo.actividad]),([cat_catalogo.actividad_catalogo.actividad]), " & _
            " (duracion),(id ", "", " distinct [id_catalogo.actividad] as 'id_catalogo' ,duracion,id, [cat_catalogo.actividad_catalogo.actividad] as 'item', 0 as cantidadPlaneado ", web.f_str_empresaActual)
        If l_dtt_programadas.Rows.Count > 0 Then
            For Each l_row_programada As DataRow In l_dtt_programadas.Rows
                ' Without p_bol_checks the loop only reads the programming and changes nothing.
                If p_bol_checks Then
                    ' The activity's catalog is read for its codigoInventario, which is what grid
                    ' rows carry in lbl_valor.
                    Dim l_dtt_consulta As DataTable = samm_datos.cat_catalogo.f_dttcat_catalogos("id=" & l_row_programada("id_catalogo"), "", "catalogo, codigoInventario", web.f_str_empresaActual)
                    If l_dtt_consulta.Rows.Count > 0 Then
                        ' The activity table is created once, with numeric duracion and tiempo and
                        ' a date column inicio.
                        If a_dtt_actividades Is Nothing Then
                            a_dtt_actividades = New DataTable
                            a_dtt_actividades.Columns.Add("actividad")
                            a_dtt_actividades.Columns.Add("id")
                            a_dtt_actividades.Columns.Add("duracion", GetType(System.Double))
                            a_dtt_actividades.Columns.Add("inicio", GetType(System.DateTime))
                            a_dtt_actividades.Columns.Add("tiempo", GetType(Double))

                        End If
                        Dim l_int_contador As Integer = 0
                        For Each l_row_actividades As DataRow In l_dtt_consulta.Rows
                            ' Every grid row is compared, so all rows with the same code are
                            ' checked, while the id lookup below adds only one activity row for
                            ' that code.
                            For Each l_row As GridViewRow In Me.grd_actividadesReportes.Rows
                                Dim l_chb_gridActividad As CheckBox = CType(l_row.FindControl("chb_actividad"), CheckBox)
                                Dim lbl_id As Label = CType(l_row.FindControl("lbl_id"), Label)
                                Dim lbl_valor As Label = CType(l_row.FindControl("lbl_valor"), Label)
                                Dim txt_tiempo As TextBox = CType(l_row.FindControl("txt_tiempo"), TextBox)
                                If lbl_valor.Text = l_row_actividades("codigoInventario") Then
                                    l_chb_gridActividad.Checked = True
                                    Dim l_dtr_dupActividades As DataRow() = a_dtt_actividades.Select("id='" & lbl_valor.Text & "'")
                                    If l_dtr_dupActividades.Length = 0 Then
                                        a_dtt_actividades.Rows.Add(a_dtt_actividades.NewRow)
                                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("actividad") = l_chb_gridActividad.Text
                                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("id") = lbl_valor.Text
                                        ' New activities start with duracion 1 and inicio
                                        ' 1/1/1900; tiempo is set only when the row's text box has
                                        ' text, and as a Double column that text must convert to a
                                        ' number.
                                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("duracion") = 1
                                        a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("inicio") = #1/1/1900#
                                        If txt_tiempo.Text <> "" Then
                                            a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("tiempo") = txt_tiempo.Text
                                        End If
                                    End If
                                End If
                            Next
                            l_int_contador = l_int_contador + 1

                        Next
                        ' Syncing checks, adjusting times and rebinding grd_tiempos run after each
                        ' programming row with a catalog match, so the last pass leaves the shown
                        ' state.
                        ActualizaCheckItems()
                        s_ajustarTiempos("actualizar")
                        grd_tiempos.DataSource = a_dtt_actividades
                        grd_tiempos.DataBind()
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Recomputes times with the same "actualizar" mode used after loading a programming.
    ''' </summary>
    Protected Sub imb_actualizarBTN_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles imb_actualizarBTN.Click
        s_ajustarTiempos("actualizar")
    End Sub
    Protected Sub cbl_falla_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        'evento que se dispara al darle click a la  checkbox de cada uno de los tipos de falla en el grid de fallas.
        Dim l_che_falla As System.Web.UI.WebControls.CheckBox = sender
        ' The checkbox sits in a grid cell, so its Parent.Parent is the GridViewRow, whose index
        ' then finds that row's cause and effect lists and labels.
        Dim l_grv_falla As System.Web.UI.WebControls.GridViewRow = CType(CType(sender, System.Web.UI.WebControls.CheckBox).Parent.Parent, System.Web.UI.WebControls.GridViewRow)
        Dim l_cbl_falla_causas As CheckBoxList = grd_falla.Rows(l_grv_falla.RowIndex).FindControl("cbl_falla_causa")
        Dim l_cbl_falla_efectos As CheckBoxList = grd_falla.Rows(l_grv_falla.RowIndex).FindControl("cbl_falla_efecto")
        Dim l_lbl_falla_causas As Label = grd_falla.Rows(l_grv_falla.RowIndex).FindControl("lbl_falla_causas")
        Dim l_lbl_falla_efectos As Label = grd_falla.Rows(l_grv_falla.RowIndex).FindControl("lbl_falla_efectos")
        Dim l_dtt_falla_causas As DataTable
        Dim l_dtw_causas As DataView
        Dim l_dtw_efectos As DataView

        If l_che_falla.Checked = True Then
            ' The failure id is read from the checkbox TabIndex, so the grid must put the failure
            ' id there.
            Dim l_int_id_falla As Integer = l_che_falla.TabIndex
            Dim l_int_idCatEquipo As Integer = 0
            ' The equipment catalog id comes from hd_idCatEquipo; an empty or non-numeric value
            ' leaves 0.
            Integer.TryParse(hd_idCatEquipo.Value, l_int_idCatEquipo)
            l_dtt_falla_causas = samm_datos.equ_analisisFalla.f_dttequ_analisisFallas("[id_catalogo.equipo] = " & l_int_idCatEquipo & " and id_falla = " & l_int_id_falla, "", "id, equ_falla_falla falla, id_falla_causa, equ_falla_causa_falla, id_falla_efecto, equ_falla_efecto_falla", "")

            l_cbl_falla_causas.Visible = True
            ' Both views filter the same result: causes keep rows with a nonzero id_falla_causa,
            ' effects rows with a nonzero id_falla_efecto, so one row can feed both lists.
            l_dtw_causas = New DataView(l_dtt_falla_causas, "id_falla_causa <> 0", "", DataViewRowState.CurrentRows)
            l_cbl_falla_causas.DataSource = l_dtw_causas
            l_cbl_falla_causas.DataTextField = "equ_falla_causa_falla"
            l_cbl_falla_causas.DataValueField = "id_falla_causa"
            l_cbl_falla_causas.DataBind()

            l_cbl_falla_efectos.Visible = True
            l_dtw_efectos = New DataView(l_dtt_falla_causas, "id_falla_efecto <> 0", "", DataViewRowState.CurrentRows)
            l_cbl_falla_efectos.DataSource = l_dtw_efectos
            l_cbl_falla_efectos.DataTextField = "equ_falla_efecto_falla"
            l_cbl_falla_efectos.DataValueField = "id_falla_efecto"
            l_cbl_falla_efectos.DataBind()

            l_lbl_falla_causas.Visible = True
            l_lbl_falla_causas.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "fallaCausas")
            l_lbl_falla_efectos.Visible = True
            l_lbl_falla_efectos.Text = web.f_str_textoDesdeArchivoRecurso("res_etiquetas_ort", "fallaEfectos")
        Else
            ' Unchecking only hides the lists and labels; their items stay bound until the failure
            ' is checked again and they are rebound.
            l_cbl_falla_causas.Visible = False
            l_cbl_falla_efectos.Visible = False
            l_lbl_falla_causas.Visible = False
            l_lbl_falla_efectos.Visible = False
        End If
    End Sub
    Protected Sub chb_grupo_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chb_grupo.CheckedChanged
        Dim l_str_valorPref As String = ""
        'metodo que se encarga de cargar los técnicos para las interfaces
        l_str_valorPref = seleccionarGrupoUsuario()
        ' Preference key is the enum name, "_" and the page file name up to its first dot, e.g.
        ' "/app/interfaces_servicio_reporte.aspx" gives
        ' "grupoUsuario_interfaces_servicio_reporte".
        Dim l_arr_url() As String = HttpContext.Current.Request.Url.AbsolutePath.Split("/")
        Dim l_arr_pagina() As String = l_arr_url(l_arr_url.Length - 1).Split(".")
        Dim l_str_keyPref As String = enu_preferencias.grupoUsuario.ToString & "_" & l_arr_pagina(0)
        web.s_guardarPreferencia(l_str_keyPref, l_str_valorPref)
        ' The session copy of preferences is set to Nothing after saving, so no earlier copy of
        ' the preferences stays in session.
        Page.Session("preferencias") = Nothing
    End Sub
    ''' <summary>
    ''' Función que se encarga de cargar los tenicos que seran asignados en la programacion del servicio
    ''' </summary>
    Function seleccionarGrupoUsuario() As String
        ' Returns the checkbox state followed by a comma, "True," or "False,", in every branch.
        Dim l_str_valorPref As String = ""
        If chb_grupo.Checked Then
            l_str_valorPref = chb_grupo.Checked.ToString & ","
            ' The current user is loaded for its group id, and all users of that group are
            ' collected.
            Dim l_obj_usuario As New samm_datos.seg_usuario(web.f_int_usuarioActual, web.f_str_empresaActual)
            Dim l_dtt_usuariosGrupo As DataTable = samm_datos.seg_usuario.f_dttseg_usuarios(" id_grupo =" & l_obj_usuario.a_int_id_grupo, "", "", web.f_str_empresaActual)

            If l_dtt_usuariosGrupo.Rows.Count > 0 Then
                ' Technicians must be enabled and hold a technician position; a provider user also
                ' limits them to contacts of the authenticated provider.
                Dim l_str_condicion As String = "habilitado=1 and seg_cargo_estecnico=1"
                If a_bol_esproveedor Then
                    l_str_condicion = l_str_condicion & " and id in (select distinct id_usuario from view_ter_contacto where id_tercero=" & web.f_int_proveedorAutenticado & ")"
                End If
                ' Group ids are joined with commas, so ids 4 and 9 add " and id in (4,9)".
                l_str_condicion = l_str_condicion & " and id in (" & Miscelanea.f_str_campoToComas(l_dtt_usuariosGrupo, "id", ",") & ")"
                ' Each item value is usuario, "|" and id, so user "tec1" with id 15 gives
                ' "tec1|15"; the text is nombre.
                Dim l_dtt_usuarios As DataTable = samm_datos.seg_usuario.f_dttseg_usuarios(l_str_condicion, "", "  usuario+'|'+ cast(id as varchar(max)) as usuario,id,nombre", "")
                drp_tecnicos.DataSource = l_dtt_usuarios
                drp_tecnicos.DataTextField = "nombre"
                drp_tecnicos.DataValueField = "usuario"
                drp_tecnicos.DataBind()
                ' The prompt with value "0" is inserted after DataBind so it stays first.
                drp_tecnicos.Items.Insert(0, New System.Web.UI.WebControls.ListItem("-Seleccione-", "0"))
            Else
                ' A group with no users gives the list without the group restriction, the same as
                ' when the checkbox is off.
                Dim l_str_condicion As String = "habilitado=1 and seg_cargo_estecnico=1"
                If a_bol_esproveedor Then
                    l_str_condicion = l_str_condicion & " and id in (select distinct id_usuario from view_ter_contacto where id_tercero=" & web.f_int_proveedorAutenticado & ")"
                End If
                Dim l_dtt_usuarios As DataTable = samm_datos.seg_usuario.f_dttseg_usuarios(l_str_condicion, "", "  usuario+'|'+ cast(id as varchar(max)) as usuario,id,nombre", "")
                drp_tecnicos.DataSource = l_dtt_usuarios
                drp_tecnicos.DataTextField = "nombre"
                drp_tecnicos.DataValueField = "usuario"
                drp_tecnicos.DataBind()
                drp_tecnicos.Items.Insert(0, New System.Web.UI.WebControls.ListItem("-Seleccione-", "0"))
            End If
        Else
            Dim l_str_condicion As String = "habilitado=1 and seg_cargo_estecnico=1"
            If a_bol_esproveedor Then
                l_str_condicion = l_str_condicion & " and id in (select distinct id_usuario from view_ter_contacto where id_tercero=" & web.f_int_proveedorAutenticado & ")"
            End If
            Dim l_dtt_usuarios As DataTable = samm_datos.seg_usuario.f_dttseg_usuarios(l_str_condicion, "", "  usuario+'|'+ cast(id as varchar(max)) as usuario,id,nombre", "")
            drp_tecnicos.DataSource = l_dtt_usuarios
            drp_tecnicos.DataTextField = "nombre"
            drp_tecnicos.DataValueField = "usuario"
            drp_tecnicos.DataBind()
            drp_tecnicos.Items.Insert(0, New System.Web.UI.WebControls.ListItem("-Seleccione-", "0"))
            l_str_valorPref = chb_grupo.Checked.ToString & ","
        End If
        Return l_str_valorPref
    End Function
    Protected Sub chb_seleccionar(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
#End Region
End Class
