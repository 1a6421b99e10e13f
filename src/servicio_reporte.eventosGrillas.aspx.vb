' Handles the grid and button events of a service report page, as one part of a page class that
' inherits FormularioASPX. Binding the check grid sets up each attribute row's inputs and
' validators from that row's attribute type. The time, expense and failure grid commands edit the
' page-level DataTables a_dtt_actividades, a_dtt_gastos and a_dtt_fallas and then rebind the
' grids. Saving validates the input, adjusts times and creates the report along one of two paths,
' chosen by whether the query string carries "idot" or "idProgramacion". Several methods read
' "idot" from the query string as the order id.
Imports capadatos.samm_datos
Imports System.Data.OleDb
Imports samm_logica
Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX



    ''' <summary>
    ''' Runs once for each bound row and configures data rows only. Each DataItem is a DataRowView
    ''' whose columns decide which template inputs are visible: value box, time box, dropdown,
    ''' checkbox list, or a detail box beside the dropdown.
    ''' </summary>
    Protected Sub grd_chequeo_RowDataBound(sender As Object, e As GridViewRowEventArgs) Handles grd_chequeo.RowDataBound
        If e.Row.RowType = DataControlRowType.DataRow Then

            ' The IDs must match the row template: the detail box is "txtDescList" and the
            ' checkbox list is "chb_valor". If an ID is absent, CType yields Nothing and the
            ' property sets below throw.
            Dim txt_valor As TextBox = CType(e.Row.FindControl("txt_valor"), TextBox)
            Dim txt_valorVariables As TextBox = CType(e.Row.FindControl("txt_valorVariables"), TextBox)
            Dim txt_hora As TextBox = CType(e.Row.FindControl("txt_hora"), TextBox)
            Dim txt_descList As TextBox = CType(e.Row.FindControl("txtDescList"), TextBox)
            Dim drp_lista As DropDownList = CType(e.Row.FindControl("drp_valor"), DropDownList)
            Dim cbl_lista As CheckBoxList = CType(e.Row.FindControl("chb_valor"), CheckBoxList)
            Dim rev_numerico As RegularExpressionValidator = CType(e.Row.FindControl("rev_numerico"), RegularExpressionValidator)
            Dim rfv_text As RequiredFieldValidator = CType(e.Row.FindControl("rfv_texto"), RequiredFieldValidator)
            Dim rfv_list As RequiredFieldValidator = CType(e.Row.FindControl("rfv_lista"), RequiredFieldValidator)


            'validacion por defecto
            rfv_text.SetFocusOnError = True
            rfv_list.SetFocusOnError = True
            ' The text validator starts disabled, and each branch that uses it turns it on again
            ' from the "obligatorio" column.
            rfv_text.Enabled = False


            '''''Validaciones por formato deacuerdo al atributo '''
            If CType(e.Row.DataItem, DataRowView).Row.Item("cat_atributo_id_seccionAtributo").GetType().ToString = "System.DBNull" Then
                'atributo sin datos
                txt_descList.Visible = False
                ' A null section id means the row takes no input, so every input is hidden and
                ' both required validators are switched off.
                txt_valor.Visible = False
                drp_lista.Visible = False
                cbl_lista.Visible = False
                txt_hora.Visible = False
                rfv_text.Enabled = False
                rfv_list.Enabled = False
            Else
                ' Type values not listed below go to Case Else, which hides everything as the
                ' null-section branch does and also hides the numeric validator.
                Select Case CInt(CType(e.Row.DataItem, DataRowView).Row.Item("cat_atributo_id_tipoAtributo"))
                    Case 3 '''''fecha y hora'''''

                        rev_numerico.Enabled = False
                        txt_valor.CssClass = "form_datetime form-control"
                        txt_hora.CssClass = "form-control grid time"
                        drp_lista.Visible = False
                        cbl_lista.Visible = False
                        txt_descList.Visible = False
                        txt_valor.Style("width") = "20%"
                        ' "valor" is split on a space: index 0 fills the date box and index 1
                        ' fills the time box. For example, a value "D T" gives date D and time T.
                        txt_valor.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valor").split(" ")(0)
                        ' A value with no space has no index 1. The resulting exception is
                        ' swallowed, so the time box stays empty and the date part is still kept.
                        Try
                            txt_hora.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valor").split(" ")(1)
                        Catch ex As Exception

                        End Try

                        ' The "obligatorio" column is converted implicitly to Boolean to decide
                        ' whether this row is required.
                        rfv_text.Enabled = CType(e.Row.DataItem, DataRowView).Row.Item("obligatorio")
                        txt_hora.Visible = True
                        txt_hora.Style("width") = "10%"
                        ' Both placeholders come from the res_etiquetas_doc resource, so the
                        ' format hints follow the page's resource language.
                        txt_hora.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_formatoHora"))

                        txt_valor.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_formatoFecha"))
                    Case 4, 9, 10 ''''''''''''lista desde base de datos
                        ' '' ''''''dropdown
                        rev_numerico.Enabled = False
                        ' The fourth argument is 0 when no row in the whole bound table has id>0,
                        ' and 1 otherwise. For example, ids 0,0,0 give 0, while ids 0,5 give 1.
                        ' The table is searched again for every row that binds.
                        s_bindControl(CType(e.Row.DataItem, DataRowView).Row.Item("id_atributo"), drp_lista, CType(e.Row.DataItem, DataRowView).Row.Item("pruebaCheckList_atributo"), IIf(CType(e.Row.DataItem, DataRowView).Row.Table.Select("id>0").Length = 0, 0, 1), CType(e.Row.DataItem, DataRowView).Row.Item("id_opcionatributo"))
                        drp_lista.CssClass = "form-control"
                        cbl_lista.Visible = False
                        txt_valor.Visible = False
                        ' The detail box beside the dropdown shows "valor". The dropdown's
                        ' selection comes from id_opcionatributo and from valorDefecto below.
                        txt_descList.Visible = True
                        txt_descList.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valor")
                        ' Only a numeric default replaces the selection; a non-empty text default
                        ' is ignored. CInt normalises the value before it is matched against item
                        ' values, so "07" becomes "7".
                        If CType(e.Row.DataItem, DataRowView).Row.Item("valorDefecto") <> "" Then
                            If IsNumeric(CType(e.Row.DataItem, DataRowView).Row.Item("valorDefecto")) Then
                                drp_lista.SelectedValue = CInt(CType(e.Row.DataItem, DataRowView).Row.Item("valorDefecto"))
                            End If

                        End If

                        txt_descList.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        txt_descList.CssClass = "txt_textarea"
                        txt_descList.Style("width") = "30%"
                        txt_descList.Style("margin-left") = "5%"

                        drp_lista.Style("width") = "40%"

                        ' List rows use the list validator, not the text one, to carry the
                        ' "obligatorio" flag.
                        rfv_list.Enabled = CType(e.Row.DataItem, DataRowView).Row.Item("obligatorio")
                        txt_hora.Visible = False

                    Case 5 '''muestra la lista de checkbox desde base de datos ''''
                        rev_numerico.Enabled = False
                        txt_descList.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        cbl_lista.CssClass = "text-primary"
                        ' Unlike the dropdown case, the third argument here is valordefecto and
                        ' the last one is valor.
                        s_bindControl(CType(e.Row.DataItem, DataRowView).Row.Item("id_atributo"), cbl_lista, CType(e.Row.DataItem, DataRowView).Row.Item("valordefecto"), IIf(CType(e.Row.DataItem, DataRowView).Row.Table.Select("id>0").Length = 0, 0, 1), CType(e.Row.DataItem, DataRowView).Row.Item("valor"))
                        drp_lista.Visible = False
                        txt_valor.Visible = False
                        txt_descList.Visible = False
                        txt_descList.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        txt_descList.CssClass = "txt_textarea"
                        txt_descList.Style("width") = "40%"
                        txt_valor.Style("width") = "40%"

                        rfv_text.Enabled = CType(e.Row.DataItem, DataRowView).Row.Item("obligatorio")
                        If rfv_text.Enabled Then
                            ' The list's ClientID is passed to ValidateModuleList as a quoted
                            ' string, while the validator's ClientID is written unquoted into the
                            ' script. The handler is added only when the row is required.
                            cbl_lista.Attributes.Add("onClick", "ValidateModuleList('" & cbl_lista.ClientID & "', " & rfv_text.ClientID & ");")
                        End If

                        txt_hora.Visible = False
                    Case 2 '''''solo numero  '''
                        ' The numeric case is the only one that enables the regular-expression
                        ' validator.
                        rev_numerico.Enabled = True
                        txt_descList.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        txt_valor.CssClass = "form-control valinumero"
                        drp_lista.Visible = False
                        cbl_lista.Visible = False
                        txt_descList.Visible = False
                        txt_valor.Style("width") = "20%"
                        txt_valor.Style("text-align") = "center"
                        Try

                            ' TypeName of a CInt result is always "Integer", so this test passes
                            ' whenever the conversion succeeds. Text or a null value throws and
                            ' clears the box. CInt rounds, so "2.5" becomes 2 and "3.5" becomes 4.
                            If TypeName(CInt(CType(e.Row.DataItem, DataRowView).Row.Item("valor"))) = "Integer" Then
                                txt_valor.Text = CInt(CType(e.Row.DataItem, DataRowView).Row.Item("valor"))
                            End If
                        Catch ex As Exception
                            txt_valor.Text = ""
                        End Try

                        rfv_text.Enabled = CType(e.Row.DataItem, DataRowView).Row.Item("obligatorio")
                        txt_hora.Visible = False
                    Case 1 '''''solo texto  '''
                        rev_numerico.Enabled = False
                        txt_descList.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))

                        txt_descList.Visible = False
                        txt_valor.CssClass = "form-control"
                        ' The text case shows only the value box, filled from "valor".
                        txt_valor.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valor")
                        drp_lista.Visible = False
                        cbl_lista.Visible = False
                        txt_descList.Style("width") = "40%"
                        txt_descList.Style("text-align") = "center"
                        txt_valor.Style("width") = "40%"
                        rfv_text.Enabled = CType(e.Row.DataItem, DataRowView).Row.Item("obligatorio")
                        txt_hora.Visible = False
                    Case 6 '''''solo comentario   '''
                        rev_numerico.Enabled = False
                        txt_descList.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas_doc", "ph_detalle"))
                        ' The comment case turns the value box into a multi-line area at 80%
                        ' width.
                        txt_valor.TextMode = TextBoxMode.MultiLine
                        txt_valor.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valor")
                        txt_valor.CssClass = "form-control"
                        drp_lista.Visible = False
                        cbl_lista.Visible = False
                        txt_descList.Style("width") = "80%"
                        txt_valor.Style("width") = "80%"
                        txt_descList.Visible = False
                        rfv_text.Enabled = CType(e.Row.DataItem, DataRowView).Row.Item("obligatorio")
                        txt_hora.Visible = False
                    Case Else
                        ' For unknown types, the numeric validator is both disabled and hidden.
                        rev_numerico.Enabled = False
                        rev_numerico.Visible = False
                        drp_lista.Visible = False
                        cbl_lista.Visible = False
                        txt_hora.Visible = False
                        txt_descList.Visible = False
                        txt_valor.Visible = False
                        rfv_text.Enabled = False
                        rfv_list.Enabled = False
                End Select

            End If

            ' This runs after the Select and replaces whatever text any branch put in a visible
            ' txt_valor, so the number conversion and the text value set above do not survive
            ' here; a saved date keeps the split above (txt_hora is visible only for dates).
            If txt_valor.Visible Then
                ' A row counts as new when its id prints as "0" or as empty, and a null id prints
                ' as empty. New rows are prefilled from valordefecto.
                If CType(e.Row.DataItem, DataRowView).Row.Item("id").ToString = "0" Or String.IsNullOrEmpty(CType(e.Row.DataItem, DataRowView).Row.Item("id").ToString) Then
                    txt_valor.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valordefecto")
                ElseIf Not txt_hora.Visible Then
                    txt_valor.Text = CType(e.Row.DataItem, DataRowView).Row.Item("valor")
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' Only "eliminar" and "actualizar" change the data. The unchecking loops below run for every
    ''' command name, clearing the activity whose value equals the CommandArgument.
    ''' </summary>
    Protected Sub grd_tiempos_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles grd_tiempos.RowCommand


        Dim p_int_cantListaOt As Integer = (a_dtt_actividades.Rows.Count)

        If e.CommandName = "eliminar" Then


            ' The argument is quoted in the filter and the first matching row is removed. If
            ' nothing matches, Select returns an empty array and indexing it raises an exception.
            a_dtt_actividades.Rows.Remove(a_dtt_actividades.Select("id='" & e.CommandArgument & "'")(0))
            s_ajustarTiempos(e.CommandName)
            hActividad.Text = ""
            ' When "idot" is absent, CInt(Nothing) gives 0 and the script step is skipped.
            If CInt(Request.QueryString("idot")) > 0 Then
                s_ejecutaScriptCheck(a_dtt_tiempos)
            End If

        ElseIf e.CommandName = "actualizar" Then
            s_ajustarTiempos("actualizar")


            hActividad.Text = ""
            If CInt(Request.QueryString("idot")) > 0 Then
                s_ejecutaScriptCheck(a_dtt_tiempos)
            End If

        End If


        Dim p_chb_actividad As CheckBox
        Dim p_lbl_valor As Label
        ' A grid row is unchecked when its lbl_valor text equals the command argument, so the
        ' checkbox grid stays in line with the removed or updated activity.
        For Each row As GridViewRow In grd_actividadesReportes.Rows

            p_chb_actividad = CType(row.FindControl("chb_actividad"), CheckBox)
            p_lbl_valor = CType(row.FindControl("lbl_valor"), Label)

            If p_lbl_valor.Text = e.CommandArgument Then
                p_chb_actividad.Checked = False
            End If

        Next



        Dim p_lsti_dato As ListItem

        ' The same value is also deselected in the all-activities list, so neither selection
        ' control still shows it.
        For Each p_lsti_dato In cbl_actividadesTodas.Items

            If p_lsti_dato.Value = e.CommandArgument Then
                p_lsti_dato.Selected = False
            End If

        Next
    End Sub

    ''' <summary>
    ''' Builds an HTML table of four label/value rows: maximum, minimum, last value and its date.
    ''' The labels come from res_nombrecolumna and the values are concatenated as they are.
    ''' </summary>
    Private Function f_str_HTMLDetalleAtributo(ByVal p_dtr As DataRow) As String
        Dim p_str_html As String = "<table>"
        p_str_html &= "<tr><td class='text-primary'><label>" & f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "maximo") & ":</label></td><td>" & p_dtr.Item("valormaximo") & " </td></tr>" &
            "<tr> <td class='text-primary'><label>" & f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "minimo") & ":</label></td><td>" & p_dtr.Item("valorminimo") & "</td></tr>"

        p_str_html &= "<tr><td class='text-primary'><label>" & f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "ultimo") & ":</label></td><td>" & p_dtr.Item("ultimo_valor") & " </td></tr>" &
         "<tr><td class='text-primary'><label>" & f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "fecha") & ":</label></td><td>" & p_dtr.Item("fecha_ff") & "</td></tr>"
        p_str_html &= "</table>"
        Return p_str_html
    End Function

    ''' <summary>
    ''' A one-row version that shows the given string under the "maximo" label.
    ''' </summary>
    Private Function f_str_HTMLDetalleAtributoControl(ByVal p_str_cadena As String) As String
        Dim p_str_html As String = "<table>"
        p_str_html &= "<tr><td class='text-primary'><label>" & f_str_textoDesdeArchivoRecurso("res_nombrecolumna", "maximo") & ":</label></td><td>" & p_str_cadena & " </td></tr>"

        p_str_html &= "</table>"
        Return p_str_html
    End Function

    ''' <summary>
    ''' Only the first guard that matches runs. A step that returns a non-empty message stops the
    ''' chain and shows that message in msg_Error.
    ''' </summary>
    Protected Sub lnk_guardar_Click(sender As Object, e As EventArgs) Handles lnk_guardar.Click

        ' Comparing a String with Nothing treats Nothing as "", so an empty "idot=" falls through
        ' to the idProgramacion branch.
        If Request.QueryString("idot") <> Nothing Then
            ' Validation for this click has already run by the time Click fires, so this group
            ' applies to later postbacks.
            lnk_guardar.ValidationGroup = "atr"
            loaderG.Attributes.Add("style", "display:none")

            Dim p_str_mensaje_val As String = f_str_validaciones()

            If p_str_mensaje_val = "" Then

                s_verificarReporte()
                ' The validation message is known to be "" at this point, so the variable is
                ' reused for the time-adjustment result.
                p_str_mensaje_val = f_str_ajustarTiempoGuardar()

                If p_str_mensaje_val = "" Then
                    ' The message is passed ByRef and may receive insert results. s_crearreporte
                    ' runs afterwards whatever it then holds. The query value is converted
                    ' implicitly to Integer for the order id.
                    s_crearRecordatorio(Request.QueryString("idot"), p_str_mensaje_val)
                    s_crearreporte()

                Else
                    msg_Error.Visible = True
                    msg_Error.InnerHtml = p_str_mensaje_val
                End If
            Else
                msg_Error.Visible = True
                msg_Error.InnerHtml = p_str_mensaje_val
            End If
        ElseIf Request.QueryString("idProgramacion") <> Nothing Then

            lnk_guardar.ValidationGroup = "atr"
            loaderG.Attributes.Add("style", "display:none")

            Dim p_str_mensaje_val As String = f_str_validaciones()

            If p_str_mensaje_val = "" Then


                ' The scheduling path skips s_verificarReporte and the reminders and goes straight
                ' to time adjustment and report creation.
                p_str_mensaje_val = f_str_ajustarTiempoGuardar()

                If p_str_mensaje_val = "" Then
                    s_crearreporteProgramacion()

                Else
                    msg_Error.Visible = True
                    msg_Error.InnerHtml = p_str_mensaje_val
                End If
            Else
                msg_Error.Visible = True
                msg_Error.InnerHtml = p_str_mensaje_val
            End If
        Else
            msg_Error.Visible = True
            ' Reached when neither key has a value, and the message is wrapped as a list item.
            msg_Error.InnerHtml = "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "reporteDSinOT") & "</li>"
        End If
    End Sub
    ''' <summary>
    ''' Acts only when the order's subtype has a_bol_cantidadAuxiliar set. It copies each row's
    ''' txt_tiempo into the matching document item's a_dbl_cantAuxiliar, using the first item found
    ''' by document id and catalog id.
    ''' </summary>
    Public Sub s_colocarTiempoCantidadAuxiliar()
        With New doc_documento(Request.QueryString("idot"), -1)
            With New doc_subtipoDocumento(.a_int_id_subtipoDocumento, f_int_usuarioActual)
                If .a_bol_cantidadAuxiliar Then


                    Dim p_chb_actividad As CheckBox
                    Dim p_lbl_id As Label
                    Dim p_lbl_valor As Label
                    Dim p_txt_valor As TextBox


                    ' With select-all checked, every row with a non-empty lbl_id is written;
                    ' otherwise only the rows whose checkbox is checked are written.
                    If cbl_selecTodo.Checked Then

                        For Each row As GridViewRow In grd_actividadesReportes.Rows

                            p_chb_actividad = CType(row.FindControl("chb_actividad"), CheckBox)
                            p_lbl_id = CType(row.FindControl("lbl_id"), Label)
                            p_lbl_valor = CType(row.FindControl("lbl_valor"), Label)
                            p_txt_valor = CType(row.FindControl("txt_tiempo"), TextBox)
                            If p_lbl_id.Text <> "" Then
                                Dim p_dtt_busq = (doc_itemDocumento.f_dttdoc_itemDocumentos("id_documento = " & CType(Request.QueryString("idot"), Integer) & " and  id_catalogo = " & p_lbl_id.Text, "", "", ""))

                                If p_dtt_busq.Rows.Count > 0 Then
                                    With New doc_itemDocumento(CType(p_dtt_busq.Rows(0).Item("id"), Integer), -1)

                                        If p_txt_valor.Text <> "" Then


                                            .a_dbl_cantAuxiliar = Convert.ToDouble(p_txt_valor.Text)
                                            .f_strActualizar(Nothing)

                                        End If
                                    End With
                                End If


                            End If


                        Next

                    Else

                        For Each row As GridViewRow In grd_actividadesReportes.Rows

                            p_chb_actividad = CType(row.FindControl("chb_actividad"), CheckBox)
                            p_lbl_id = CType(row.FindControl("lbl_id"), Label)
                            p_lbl_valor = CType(row.FindControl("lbl_valor"), Label)
                            p_txt_valor = CType(row.FindControl("txt_tiempo"), TextBox)
                            If p_chb_actividad.Checked Then

                                Dim p_dtt_busq = (doc_itemDocumento.f_dttdoc_itemDocumentos("id_documento = " & CType(Request.QueryString("idot"), Integer) & " and  id_catalogo = " & p_lbl_id.Text, "", "", ""))

                                If p_dtt_busq.Rows.Count > 0 Then
                                    With New doc_itemDocumento(CType(p_dtt_busq.Rows(0).Item("id"), Integer), 1)
                                        If p_txt_valor.Text <> "" Then
                                            .a_dbl_cantAuxiliar = Convert.ToDouble(p_txt_valor.Text)
                                            .f_strActualizar(Nothing)

                                        End If
                                    End With
                                End If

                            End If

                        Next

                    End If



                End If
            End With

        End With
    End Sub
    ''' <summary>
    ''' Each checked reminder with non-empty text adds one comment to the document, with the
    ''' reminder and original dates set to now. A checked box with empty text adds nothing and
    ''' leaves p_str_resultado unchanged.
    ''' </summary>
    Public Sub s_crearRecordatorio(ByVal p_int_idOT As Integer, ByRef p_str_resultado As String)

        If chb_recordarCompromiso.Checked Then
            If txt_compromisos.Text <> "" Then
                ' Id 0 with the current user creates a new comment, and both the original user and
                ' the current user are set to that same user.
                With New doc_documentoComentario(0, f_int_usuarioActual())

                    ' The comment's type label is read from res_metadata, so it follows the
                    ' resource language.
                    .a_str_documentoComentario = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_compromisos")
                    .a_int_id_documento = p_int_idOT
                    .a_dat_fechaRecordar_fh = Date.Now
                    .a_dat_fechaOriginal = Date.Now
                    .a_int_id_usuarioOriginal = f_int_usuarioActual()
                    .a_int_id_usuario = f_int_usuarioActual
                    .a_str_comentario = txt_compromisos.Text
                    ' The insert result is written into the caller's ByRef message.
                    p_str_resultado = .f_strInsertar(f_str_licencia(True), f_str_empresaActual("doc_documentoComentario"), Nothing)

                End With
            End If
        End If
        If chb_recordarRecomendaciones.Checked Then
            If txt_recomendaciones.Text <> "" Then
                With New doc_documentoComentario(0, f_int_usuarioActual())

                    .a_str_documentoComentario = f_str_textoDesdeArchivoRecurso("res_metadata", "ort_reportetecnico_recomendaciones")
                    .a_int_id_documento = p_int_idOT
                    .a_dat_fechaRecordar_fh = Date.Now
                    .a_dat_fechaOriginal = Date.Now
                    .a_int_id_usuarioOriginal = f_int_usuarioActual()
                    .a_int_id_usuario = f_int_usuarioActual
                    .a_str_comentario = txt_recomendaciones.Text
                    ' When both boxes are checked, this result overwrites the one from the
                    ' commitments insert, so p_str_resultado holds only the last one.
                    p_str_resultado = .f_strInsertar(f_str_licencia(True), f_str_empresaActual("doc_documentoComentario"), Nothing)

                End With
            End If
        End If


    End Sub
    ''' <summary>
    ''' Builds a filter fragment that starts with "and ", for s_cargarGastos to append. Choosing 12
    ''' gives "and cat_catalogo_otro_id_subTipoCatalogo = 12". Choosing "0" passes an empty filter,
    ''' so the full list loads.
    ''' </summary>
    Protected Sub drp_subCat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles drp_subCat.SelectedIndexChanged


        Dim p_str_filtro As String = ""

        If drp_subCat.SelectedValue <> "0" Then

            ' Converting through Integer means only a number is placed in the filter text.
            Dim p_int_idSubCat As Integer = CType(drp_subCat.SelectedValue, Integer)
            p_str_filtro = "and cat_catalogo_otro_id_subTipoCatalogo = " & p_int_idSubCat & ""
            s_cargarGastos(p_str_filtro)


        Else


            s_cargarGastos(p_str_filtro)

        End If


    End Sub

    ''' <summary>
    ''' Each item value has the form "id-codigoinventario". For example, "15-A20" gives id 15 and
    ''' code "A20". A value without "-" has no index 1, and that lookup throws.
    ''' </summary>
    Protected Sub drp_gastos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles drp_gastos.SelectedIndexChanged

        If drp_gastos.SelectedValue <> "0" Then


            ' Choosing the same expense twice adds two rows with the same id. Quantity starts at 0
            ' and the cost is read from the catalog entry for that id.
            a_dtt_gastos.Rows.Add(a_dtt_gastos.NewRow)
            a_dtt_gastos.Rows(a_dtt_gastos.Rows.Count - 1)("gasto") = drp_gastos.SelectedItem.Text

            a_dtt_gastos.Rows(a_dtt_gastos.Rows.Count - 1)("id") = drp_gastos.SelectedValue.Split("-")(0)
            a_dtt_gastos.Rows(a_dtt_gastos.Rows.Count - 1)("codigoinventario") = drp_gastos.SelectedValue.Split("-")(1)
            a_dtt_gastos.Rows(a_dtt_gastos.Rows.Count - 1)("cantidad") = 0
            a_dtt_gastos.Rows(a_dtt_gastos.Rows.Count - 1)("valor") = New capadatos.samm_datos.cat_catalogo_otro(CType(drp_gastos.SelectedValue.Split("-")(0), Integer), -1).a_dbl_costo
        End If


        grd_gastos.DataSource = a_dtt_gastos
        grd_gastos.DataBind()
        ' Resetting to "0" lets the same item fire SelectedIndexChanged again the next time it is
        ' chosen.
        drp_gastos.SelectedValue = "0"

    End Sub

    ''' <summary>
    ''' Deletes the first row whose id matches the argument and rebinds the grid for every command.
    ''' </summary>
    Protected Sub grd_gastos_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles grd_gastos.RowCommand
        If e.CommandName = "eliminar" Then
            a_dtt_gastos.Rows.Remove(a_dtt_gastos.Select("id='" & e.CommandArgument & "'")(0))


        End If

        grd_gastos.DataSource = a_dtt_gastos
        grd_gastos.DataBind()

    End Sub

    ''' <summary>
    ''' Works the same way as the expense grid, but on a_dtt_fallas.
    ''' </summary>
    Protected Sub grd_falla_RowCommand(sender As Object, e As GridViewCommandEventArgs) Handles grd_falla.RowCommand
        If e.CommandName = "eliminar" Then


            a_dtt_fallas.Rows.Remove(a_dtt_fallas.Select("id='" & e.CommandArgument & "'")(0))


        End If

        grd_falla.DataSource = a_dtt_fallas
        grd_falla.DataBind()

    End Sub

    Protected Sub lnk_cancela_Click(sender As Object, e As EventArgs) Handles lnk_cancela.Click
        ' Returns to the order page; when "idot" is absent, the id parameter is empty.
        Response.Redirect(f_str_sitioWeb() & "/forms/doc/doc_documento_ot.aspx?id=" & Request.QueryString("idot"))
    End Sub


End Class
