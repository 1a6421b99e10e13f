' Drives a technical service report page, reached either for an existing work order (the idot
' query value) or for a scheduled job (idProgramacion). Event handlers gather the report's data:
' start and end dates and hours, activities with their times, suggested catalog items per document
' type, and the equipment's hour meter. The activities come either from the full activity catalog
' or from the order's unified activity query. Either list is stored in a_dtt_tiempos and rendered
' by inicializarActividades or inicializarActividadesTodas, as a grid or a check box list with
' category header rows. Activities added by hand go into a_dtt_actividades and suggested items
' into a_dtt_catalogoSug; the sign handler validates all of this, creates the report and opens the
' report viewer.
Imports capadatos.samm_datos
Imports System.Data
Imports samm_web.web
Imports samm_logica
Imports System.Object
Imports System.Web.UI.WebControls
Imports System.Web.UI
Imports System.Drawing.Color
Imports System.Drawing
Imports reportes.samm_logica
Imports System.Globalization
Imports System.Xml.XPath
Imports XMLFUNC

Partial Class interfaces_servicio_reporte
    Inherits FormularioASPX


    'tiempos total
    Protected Sub lnk_firmar_Click(sender As Object, e As EventArgs) Handles lnk_firmar.Click

        ' VB string comparison treats Nothing as "", so an empty idot counts as absent. idot takes
        ' precedence, idProgramacion is tried next, and with neither a resource message is shown.
        If Request.QueryString("idot") <> Nothing Then
            'validar los datos, si el resultado no esta vacio hay error en los datos
            Dim m_str_errores As String = f_str_validaciones()
            ' f_str_validaciones returns an HTML list of errors, and an empty string means the
            ' form passed.
            If m_str_errores = "" Then ' si no hay errores
                'guardamos
                s_verificarReporte()
                'validar tiempos
                m_str_errores = f_str_ajustarTiempoGuardar()
                ' The times are checked only after s_verificarReporte has stored the report. A
                ' time error therefore leaves that saved state in place and only shows the
                ' messages.
                If m_str_errores = "" Then
                    ' The element at position 1 of the result list is the record id the viewer
                    ' receives, and an empty list skips the viewer.
                    Dim m_arr_intResultados As ArrayList = f_arr_crearreporte_firma()
                    ' The auxiliary quantity step runs after the report is created, and only in
                    ' the work order path; the scheduled path has no equivalent call.
                    s_colocarTiempoCantidadAuxiliar()
                    ' An empty result list opens nothing and shows no message.
                    If m_arr_intResultados.Count <> 0 Then
                        '--generamos reporte
                        Dim m_int_rpt As Integer = reportes.samm_logica.RFI.f_int_idReporteXRDL("formatos/reporteTecnico", f_str_empresaActual("rep_reporte"))
                        ' Navigates the current window ('_self') to the viewer. With a report id
                        ' of 7 and a record id of 42 the URL is the site root plus
                        ' /forms/ort/rep_indicador.aspx?t=ort_reporteTecnico&key=f&r=7&id=42&acep=1.
                        ClientScript.RegisterStartupScript _
                      (Page.GetType(), "", "window.open('" + f_str_sitioWeb() + "/forms/ort/rep_indicador.aspx?t=ort_reporteTecnico&key=f" + _
                      "&r=" & m_int_rpt & "&id=" & m_arr_intResultados(1) & "&acep=1" + "','_self',);", True)
                    End If
                Else
                    ' The message is assigned as InnerHtml, so the validation text must already
                    ' carry its own markup.
                    msg_Error.Visible = True
                    msg_Error.InnerHtml = m_str_errores
                End If
            Else
                msg_Error.Visible = True
                msg_Error.InnerHtml = m_str_errores
            End If
        Else
            ' The scheduled path has no s_verificarReporte before the time check. Its report comes
            ' from f_arr_crearreporte_firmaDesdeProgramacion instead.
            If Request.QueryString("idProgramacion") <> Nothing Then
                Dim m_str_errores As String = f_str_validaciones()

                If m_str_errores = "" Then ' si no hay errores
                    'validar tiempos
                    m_str_errores = f_str_ajustarTiempoGuardar()

                    If m_str_errores = "" Then
                        Dim m_arr_intResultados As ArrayList = f_arr_crearreporte_firmaDesdeProgramacion()
                        If m_arr_intResultados.Count <> 0 Then
                            '--generamos reporte
                            Dim m_int_rpt As Integer = reportes.samm_logica.RFI.f_int_idReporteXRDL("formatos/reporteTecnico", f_str_empresaActual("rep_reporte"))
                            ' Same viewer URL as the work order path, using this path's result
                            ' list.
                            ClientScript.RegisterStartupScript _
                              (Page.GetType(), "", "window.open('" + f_str_sitioWeb() + "/forms/ort/rep_indicador.aspx?t=ort_reporteTecnico&key=f" + _
                              "&r=" & m_int_rpt & "&id=" & m_arr_intResultados(1) & "&acep=1" + "','_self',);", True)
                        End If
                    Else
                        msg_Error.Visible = True
                        msg_Error.InnerHtml = m_str_errores
                    End If
                Else
                    msg_Error.Visible = True
                    msg_Error.InnerHtml = m_str_errores
                End If
            Else
                msg_Error.Visible = True
                ' Neither key is present, so nothing is validated or saved.
                msg_Error.InnerHtml = "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "reporteDSinOT") & "</li>"

            End If
        End If

    End Sub


    ''' <summary>
    ''' Empty hour boxes become "00:00" so a start and end moment always exist. Technicians are then
    ''' reloaded for the typed date.
    ''' </summary>
    Protected Sub txt_inicio_TextChanged(sender As Object, e As EventArgs) Handles txt_inicio.TextChanged
        'Inclusion de la hora para tiempo exacto
        If txt_horaInicio.Text = "" Then txt_horaInicio.Text = "00:00"
        If txt_horaFin.Text = "" Then txt_horaFin.Text = "00:00"

        ' The end date is never left before the start date, and an empty end copies the start,
        ' before the technicians are loaded, so they are those of the typed day.
        ' CDate throws if either text cannot be parsed in the current culture.
        If txt_fin.Text <> "" Then
            If CDate(txt_fin.Text) < CDate(txt_inicio.Text) Then
                txt_fin.Text = txt_inicio.Text
            End If
        Else
            txt_fin.Text = txt_inicio.Text
        End If
        ' Technicians are reloaded here only for a work order; the scheduled path loads them in
        ' validarTiempoProgramacion.
        If Request.QueryString("idot") <> "" Then
            s_cargartecnicos(True)
        End If

    End Sub

    ''' <summary>
    ''' hActividad receives a pipe-separated text, with the id in part 0 and the name in part 2. For
    ''' "15|A|Engrase" a row gets id "15" and actividad "Engrase". The text must have at least three
    ''' parts or the indexing throws.
    ''' </summary>
    Protected Sub hActividad_TextChanged(sender As Object, e As EventArgs) Handles hActividad.TextChanged
        If div_tiempos.Visible = True Then
            Dim m_str_actividad As String = hActividad.Text
            Dim m_str_arr As String() = m_str_actividad.Split("|")
            Dim m_dtr_row As Data.DataRow() = Nothing
            'validar que la tabla no sea nothing
            'en cuyo caso inicializa
            If a_dtt_actividades Is Nothing Then
                ' The table is created lazily on the first added activity and keeps its schema for
                ' later calls.
                a_dtt_actividades = New DataTable
                a_dtt_actividades.Columns.Add("actividad")
                a_dtt_actividades.Columns.Add("id")
                a_dtt_actividades.Columns.Add("duracion", GetType(Double))
                a_dtt_actividades.Columns.Add("inicio", GetType(DateTime))
                a_dtt_actividades.Columns.Add("tiempo", GetType(Double))
            End If

            'si no está un registro para agregar
            m_dtr_row = a_dtt_actividades.Select("id='" & m_str_arr(0) & "'")
            ' The Select filter wraps the id in quotes, and an id already in the table adds
            ' nothing. Times are then recalculated only when a row was added.
            If m_dtr_row.Length = 0 Then
                a_dtt_actividades.Rows.Add(a_dtt_actividades.NewRow)
                a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("actividad") = m_str_arr(2)
                a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("id") = m_str_arr(0)
                ' A new activity starts with a duration of 1 and a fixed 1900-01-01 start instead
                ' of a real one; tiempo is left empty here.
                a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("duracion") = 1
                a_dtt_actividades.Rows(a_dtt_actividades.Rows.Count - 1)("inicio") = New DateTime(1900, 1, 1)
                ' s_ajustarTiempos("actualizar") runs after the new row exists, so the
                ' recalculation includes it.
                s_ajustarTiempos("actualizar")
            End If

            'Actualiza informacion dentro de la tabla
            ActualizaCheckItems()

        End If
        ' The search box is cleared on every call, even when the times panel is hidden and nothing
        ' was added.
        txt_actividades.Text = ""
    End Sub


    ''' <summary>
    ''' Adding a suggested item requires a document type chosen in drp_documento, where index 0
    ''' counts as no choice. The posted text is split like the activity text: id in part 0, name in
    ''' part 2.
    ''' </summary>
    Protected Sub hCatalogo_TextChanged(sender As Object, e As EventArgs) Handles hCatalogo.TextChanged

        If div_sugeridos.Visible = True Then
            If drp_documento.SelectedIndex > 0 Then
                msg_errorSug.Visible = False
                Dim m_str_catalogo As String = hCatalogo.Text

                Dim m_str_arr As String() = m_str_catalogo.Split("|")
                Dim m_dtr_row As Data.DataRow() = Nothing
                'validar que la tabla no sea nothing
                'en cuyo caso inicializa
                If a_dtt_catalogoSug Is Nothing Then
                    a_dtt_catalogoSug = New DataTable
                    a_dtt_catalogoSug.Columns.Add("tipoDocumento")
                    a_dtt_catalogoSug.Columns.Add("nombreDocumento")

                    a_dtt_catalogoSug.Columns.Add("catalogo")
                    a_dtt_catalogoSug.Columns.Add("id")
                    a_dtt_catalogoSug.Columns.Add("cantidad", GetType(Integer))
                End If
                'si no está un registro para agregar
                m_dtr_row = a_dtt_catalogoSug.Select("id='" & m_str_arr(0) & "'")
                ' Duplicate ids are skipped, but s_ejecutaCatalogos(False) below still runs and
                ' the box is cleared.
                If m_dtr_row.Length = 0 Then
                    a_dtt_catalogoSug.Rows.Add(a_dtt_catalogoSug.NewRow)
                    a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("tipoDocumento") = drp_documento.SelectedValue
                    ' The selected value is cast to enu_tipoDocumento and its name upper-cased. A
                    ' value with no matching member yields its digits, so "9" stays "9".
                    a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("nombreDocumento") = CType(CInt(drp_documento.SelectedValue), enu_tipoDocumento).ToString().ToUpper()
                    a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("catalogo") = m_str_arr(2)
                    a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("id") = m_str_arr(0)
                    a_dtt_catalogoSug.Rows(a_dtt_catalogoSug.Rows.Count - 1)("cantidad") = 1
                End If
                s_ejecutaCatalogos(False)
                txt_listaCatalogos.Value = ""
            Else
                ' Without a document the catalog picker is reset and hidden, and a resource
                ' message asks for a document first.
                drp_tipoCatalogo.SelectedIndex = -1
                txt_listaCatalogos.Visible = False
                lbl_catalogo.Visible = False
                txt_listaCatalogos.Value = ""
                msg_errorSug.Visible = True
                msg_errorSug.InnerHtml = "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "seleccioneDocumento") & "</li>"
            End If


        End If


    End Sub

    ''' <summary>
    ''' validarCheck rebuilds a_dtt_tiempos for the new mode before ActualizaCheckItems reads it.
    ''' The grid is hidden while the full catalog is shown.
    ''' </summary>
    Protected Sub cbl_mostrarTodo_CheckedChanged(sender As Object, e As EventArgs) Handles cbl_mostrarTodo.CheckedChanged
        'invocacion a validar check para cargar y recargar actividades
        validarCheck()
        ActualizaCheckItems()
        If cbl_mostrarTodo.Checked = True Then
            grd_actividadesReportes.Visible = False
        Else
            grd_actividadesReportes.Visible = True
        End If

    End Sub

    'Sub para validar que activo revisión completa
    Sub validarCheck(Optional ByVal cbl_list As CheckBoxList = Nothing)

        ' a_dtt_tiempos is filled from one of two sources and shared with inicializarActividades
        ' and inicializarActividadesTodas. When cbl_list is passed, only the client script is run
        ' again and the lists are not rebuilt.
        Dim m_dtt_actividades As DataTable
        ' Or evaluates both operands. The full catalog is used when the check box is set or any
        ' idProgramacion above 0 is present.
        If cbl_mostrarTodo.Checked = True Or Request.QueryString("idProgramacion") > 0 Then
            ' Only active entries are read, and both quote characters are stripped from the
            ' description. The inventory code serves as both codigoInventario and categoria, so
            ' activities are grouped by that code.
            m_dtt_actividades = cat_catalogo_actividad.f_dttcat_catalogo_actividades("active=1 ", "", "id, id as idCatalogo,replace(replace([catalogo.actividad],'""',''),'''','') as textoDescripcion,cat_catalogo_actividad_codigoinventario as codigoInventario, cat_catalogo_actividad_codigoinventario as categoria", "")
            m_dtt_actividades.TableName = "actividadesReporteUnificado"
            a_dtt_tiempos = m_dtt_actividades
            If cbl_list Is Nothing Then
                inicializarActividadesTodas()
            End If
            s_ejecutaScriptCheck(m_dtt_actividades)
        Else
            ' The order's own activities come from the unified query, keyed by order, company and
            ' user.
            If CInt(Request.QueryString("idot")) > 0 Then
                m_dtt_actividades = cat_catalogo_actividad.f_dtt_ejecutar_actividadesReporteUnificado(CInt(Request.QueryString("idot")), f_str_empresaActual, f_int_usuarioActual, "_actividadesReporteUnificado")
                ' An error comes back as a table with an Exception column, and its first cell
                ' holds the message.
                If m_dtt_actividades.Columns.Contains("Exception") Then
                    Dim m_str_error As String = CStr(m_dtt_actividades.Rows(0).Item(0))
                    msg_Error.Visible = True
                    msg_Error.InnerHtml = "<li>" & m_str_error & "</li><br />"

                    ' On error the page is forced into full-catalog mode with the toggle disabled,
                    ' then validarCheck calls itself. The call ends because Checked is now True,
                    ' which takes the first branch.
                    cbl_mostrarTodo.Checked = True
                    cbl_mostrarTodo.Enabled = False
                    validarCheck()
                Else
                    m_dtt_actividades.TableName = "actividadesReporteUnificado"
                    a_dtt_tiempos = m_dtt_actividades
                    If cbl_list Is Nothing Then
                        inicializarActividades()
                    End If
                End If
                ' This call is outside the error test, so it also receives the error table after
                ' the recursive call has run its own script.
                s_ejecutaScriptCheck(m_dtt_actividades)
            End If
        End If

    End Sub
    'sub que valida el click de guardar check
    Sub validarCheckPost(Optional ByVal cbl_list As CheckBoxList = Nothing)

        ' Mirrors validarCheck for a post back. It reads the catalog without the active filter,
        ' never rebuilds the lists, and does not fall back to the full catalog on error.
        Dim m_dtt_actividades As DataTable

        If cbl_mostrarTodo.Checked = True Or Request.QueryString("idProgramacion") > 0 Then
            m_dtt_actividades = cat_catalogo_actividad.f_dttcat_catalogo_actividades("", "", "id, id as idCatalogo,replace(replace([catalogo.actividad],'""',''),'''','') as textoDescripcion,cat_catalogo_actividad_codigoinventario as codigoInventario,cat_catalogo_actividad_codigoInventario as categoria", "")
            m_dtt_actividades.TableName = "actividadesReporteUnificado"
            a_dtt_tiempos = m_dtt_actividades
            s_ejecutaScriptCheck(m_dtt_actividades)

        Else
            ' Only a positive idot loads the order's activities; otherwise nothing is loaded in
            ' this branch.
            If CInt(Request.QueryString("idot")) > 0 Then
                m_dtt_actividades = cat_catalogo_actividad.f_dtt_ejecutar_actividadesReporteUnificado(CInt(Request.QueryString("idot")), f_str_empresaActual, f_int_usuarioActual, "_actividadesReporteUnificado")
                If m_dtt_actividades.Columns.Contains("Exception") Then
                    Dim m_str_error As String = CStr(m_dtt_actividades.Rows(0).Item(0))
                    msg_Error.Visible = True
                    msg_Error.InnerHtml = "<li>" & m_str_error & "</li><br />"
                Else
                    m_dtt_actividades.TableName = "actividadesReporteUnificado"
                    a_dtt_tiempos = m_dtt_actividades

                End If
                ' Runs on both branches here as well, including with the error table.
                s_ejecutaScriptCheck(m_dtt_actividades)
            End If
        End If

    End Sub

    'sub que valida los datos y carga la programación para dedes.
    Sub validarTiempoProgramacion()

        ' The id is passed through CInt before being put into the filter, so a non-numeric
        ' idProgramacion throws before any query runs.
        Dim m_dtt_programacion As DataTable = ort_programacion.f_dtt_infoProgramaciones("id =" & CInt(Request.QueryString("idProgramacion")), f_str_empresaActual)
        If m_dtt_programacion.Rows.Count > 0 Then

            ' desde_fh and hasta_fh are each split into a short date and a short time in the
            ' current culture. A value at 14:30 fills the hour box with its short-time form.
            txt_inicio.Text = FormatDateTime(CDate(m_dtt_programacion.Rows(0)("desde_fh")), DateFormat.ShortDate)
            txt_fin.Text = FormatDateTime(CDate(m_dtt_programacion.Rows(0)("hasta_fh")), DateFormat.ShortDate)

            txt_horaInicio.Text = FormatDateTime(CDate(m_dtt_programacion.Rows(0)("desde_fh")), DateFormat.ShortTime)
            txt_horaFin.Text = FormatDateTime(CDate(m_dtt_programacion.Rows(0)("hasta_fh")), DateFormat.ShortTime)

            ' The work text joins the schedule's programacion and comentario fields with a single
            ' space.
            txt_trabajos.Text = m_dtt_programacion.Rows(0)("programacion") & " " & m_dtt_programacion.Rows(0)("comentario")

            ' validarCheck takes its full-catalog branch because idProgramacion is above 0, and
            ' the technicians are then loaded for the copied dates.
            validarCheck()
            s_cargartecnicos(True)
            div_chequeo.Visible = False
        End If


    End Sub
    ''' <summary>
    ''' Runs each time the control loads and reads the order's document with -1 as second argument.
    ''' </summary>
    Protected Sub txt_horometro_Load(sender As Object, e As EventArgs) Handles txt_horometro.Load
        'CARGA DATOS DEL HOROMETRO DESDE EL DOCUMENTO
        Dim mdoc_doc As New doc_documento_ot(CInt(Request.QueryString("idot")), -1)

        ' An equipment id of 0 means no equipment is linked to the document.
        If mdoc_doc.a_int_id_equipo <> 0 Then
            Dim mequ_equipo As New equ_equipo(mdoc_doc.a_int_id_equipo, f_int_usuarioActual)
            ' The loaded equipment is kept in a_equ_equipo for later handlers of this page.
            a_equ_equipo = mequ_equipo
            Dim m_dbl_lectura As Double = mequ_equipo.a_dbl_horometroActual.ToString
            Dim m_str_fecha As String = mequ_equipo.a_dat_ultimaLectura_fh.ToString
            ' The last reading and its date go into the placeholder, not the value, so the box
            ' stays empty for the new reading.
            txt_horometro.Attributes.Add("placeholder", f_str_textoDesdeArchivoRecurso("res_etiquetas", "ultimoHorometro") & ": " & m_dbl_lectura & " | " & f_str_textoDesdeArchivoRecurso("res_etiquetas", "fechaHorometro") & ": " & m_str_fecha)
        Else
            lbl_sinEquipos.Visible = True
            lbl_sinEquipos.InnerText = "No existen equipos asociados"
        End If

    End Sub

    ''' <summary>
    ''' Builds the grid of the order's activities, and shows a manual entry box instead when the
    ''' list has more than a_int_cantidadReg rows.
    ''' </summary>
    Sub inicializarActividades()

        'obtener datos de subtipoDocumento para saber si existe a_bol_cantidadAuxiliar
        Dim mdoc_sub As doc_subtipoDocumento = Nothing
        ' The document's subtype supplies a_bol_cantidadAuxiliar, which controls the per-row state
        ' and the quantity header.
        If Information.IsNothing(Request.QueryString("idot")) = False Then
            Dim mdoc_doc As New doc_documento(CInt(Request.QueryString("idot")), -1)
            mdoc_sub = New doc_subtipoDocumento(mdoc_doc.a_int_id_subtipoDocumento, f_int_usuarioActual)
        Else
            mdoc_sub.a_bol_cantidadAuxiliar = False
        End If
        'Ingresar txt de tiempo mediante codigo
        If a_dtt_tiempos.Rows.Count <> 0 Then

            'insertar categorias
            If a_dtt_tiempos.Columns.Contains("categoria") Then

                'Agregar categorizacion
                Dim dtv_tmp As New DataView(a_dtt_tiempos, "", "", DataViewRowState.CurrentRows)
                ' One header row is added per distinct categoria, with the category copied into
                ' description and code and idCatalogo left null. Categories A, A, B add two
                ' headers, giving five rows.
                Dim dtrCategorias As DataRow, dtrParentCate As DataRow
                ' ToTable(True, "categoria") builds the distinct list once, before any header is
                ' added. The sort that follows on categoria then idCatalogo puts each header ahead
                ' of its items, since DBNull sorts first.
                For Each dtrParentCate In dtv_tmp.ToTable(True, "categoria").Rows
                    dtrCategorias = a_dtt_tiempos.NewRow
                    dtrCategorias.Item("categoria") = dtrParentCate.Item("categoria")
                    dtrCategorias.Item("textoDescripcion") = dtrParentCate.Item("categoria")
                    dtrCategorias.Item("codigoInventario") = dtrParentCate.Item("categoria")
                    a_dtt_tiempos.Rows.Add(dtrCategorias)
                Next
                'Ordenacion por categorias
                a_dtt_tiempos = New DataView(a_dtt_tiempos, "", "categoria, idCatalogo", DataViewRowState.CurrentRows).ToTable()


                ' The row count includes the added headers when compared with a_int_cantidadReg.
                If a_dtt_tiempos.Rows.Count <= a_int_cantidadReg Then
                    cbl_actividadesTodas.Visible = False
                    lbl_tiemposMsg.Visible = False
                    grd_actividadesReportes.Visible = True
                    ' Each row gets the subtype's auxiliary quantity flag as tiempoEstado for the
                    ' grid to read.
                    a_dtt_tiempos.Columns.Add("tiempoEstado", GetType(Double))
                    Dim dtrTiempo As DataRow
                    For Each dtrTiempo In a_dtt_tiempos.Rows
                        dtrTiempo.Item("tiempoEstado") = mdoc_sub.a_bol_cantidadAuxiliar
                    Next
                    grd_actividadesReportes.DataSource = a_dtt_tiempos
                    grd_actividadesReportes.DataBind()

                    grd_actividadesReportes.Visible = True
                    grd_actividadesReportes.DataBind()

                    txt_actividades.Visible = False

                    Dim dtrCategoria As DataRow

                    ' Headers are recognised by text: any grid row whose lbl_valor equals a
                    ' category name gets a disabled bold check box and a hidden time box. This
                    ' loops over every row for each category.
                    For Each dtrCategoria In dtv_tmp.ToTable(True, "categoria").Rows

                        Dim gvr As GridViewRow
                        Dim chb_tmp As CheckBox
                        Dim lbl_id As Label
                        Dim lbl_valor As Label
                        Dim txt_tiempo As TextBox
                        For Each gvr In grd_actividadesReportes.Rows

                            chb_tmp = gvr.FindControl("chb_actividad")
                            lbl_id = gvr.FindControl("lbl_id")
                            lbl_valor = gvr.FindControl("lbl_valor")
                            txt_tiempo = gvr.FindControl("txt_tiempo")

                            If dtrCategoria.Item("categoria") = lbl_valor.Text Then
                                chb_tmp.Enabled = False
                                chb_tmp.Attributes.Add("style", "font-weight: bold; color:#28679d; font-size:12px;")
                                txt_tiempo.Visible = False
                            End If
                        Next

                    Next
                    ' The quantity header appears only when the grid has rows and the subtype asks
                    ' for it; otherwise the activity label loses its width style.
                    If grd_actividadesReportes.Rows.Count > 0 And mdoc_sub.a_bol_cantidadAuxiliar = True Then
                        lbl_cantidad.Visible = True
                        lbl_actividad.Attributes.Add("style", "float: left;width: 58%;")
                    Else
                        lbl_cantidad.Visible = False
                        lbl_actividad.Attributes.Add("style", "")
                    End If
                Else
                    ' Over the limit the grid is not rebound here, and txt_actividades with the
                    ' agregarActManual message takes over.
                    grd_actividadesReportes.Visible = True
                    If grd_actividadesReportes.Rows.Count > 0 And mdoc_sub.a_bol_cantidadAuxiliar = True Then
                        lbl_cantidad.Visible = True
                        lbl_actividad.Attributes.Add("style", "float: left;width: 58%;")
                    Else
                        lbl_cantidad.Visible = False
                        lbl_actividad.Attributes.Add("style", "")
                    End If
                    cbl_actividadesTodas.Visible = False
                    lbl_tiemposMsg.InnerHtml = f_str_textoDesdeArchivoRecurso("res_mensajes", "agregarActManual")
                    lbl_tiemposMsg.Visible = True
                    txt_actividades.Visible = True
                End If
            Else
                ' Without a categoria column no headers are added, and the same row limit decides
                ' between the grid and manual entry.
                If a_dtt_tiempos.Rows.Count <= a_int_cantidadReg Then
                    a_dtt_tiempos.Columns.Add("tiempoEstado", GetType(Double))
                    Dim dtrTiempo As DataRow
                    For Each dtrTiempo In a_dtt_tiempos.Rows
                        dtrTiempo.Item("tiempoEstado") = mdoc_sub.a_bol_cantidadAuxiliar
                    Next
                    grd_actividadesReportes.DataSource = a_dtt_tiempos
                    grd_actividadesReportes.DataBind()
                    grd_actividadesReportes.Visible = True

                    Dim gvr As GridViewRow
                    Dim m_txt_tiempo As TextBox
                    For Each gvr In grd_actividadesReportes.Rows
                        m_txt_tiempo = gvr.FindControl("txt_tiempo")
                        ' Each time box gets a key filter that receives the current culture's
                        ' decimal separator, such as ',' in a culture that writes 2,5.
                        m_txt_tiempo.Attributes("onkeypress") = "javascript:return pulsaNumero(event,this.id,false,false,'" & CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator & "');"
                    Next

                    grd_actividadesReportes.Visible = True
                    cbl_actividadesTodas.Visible = False
                    lbl_tiemposMsg.Visible = False
                    txt_actividades.Visible = False

                    If grd_actividadesReportes.Rows.Count > 0 And mdoc_sub.a_bol_cantidadAuxiliar = True Then
                        lbl_cantidad.Visible = True
                        lbl_actividad.Attributes.Add("style", "float: left;width: 58%;")
                    Else
                        lbl_cantidad.Visible = False
                        lbl_actividad.Attributes.Add("style", "")
                    End If
                Else
                    grd_actividadesReportes.Visible = True
                    If grd_actividadesReportes.Rows.Count > 0 And mdoc_sub.a_bol_cantidadAuxiliar = True Then
                        lbl_cantidad.Visible = True
                        lbl_actividad.Attributes.Add("style", "float: left;width: 58%;")
                    Else
                        lbl_cantidad.Visible = False
                        lbl_actividad.Attributes.Add("style", "")
                    End If
                    cbl_actividadesTodas.Visible = False
                    lbl_tiemposMsg.InnerHtml = f_str_textoDesdeArchivoRecurso("res_mensajes", "agregarActManual")
                    lbl_tiemposMsg.Visible = True
                    txt_actividades.Visible = True
                End If
            End If
        Else
            ' An empty source table shows only the sinActividades message.
            lbl_tiemposMsg.Visible = True
            lbl_tiemposMsg.InnerHtml = f_str_textoDesdeArchivoRecurso("res_mensajes", "sinActividades")
        End If


    End Sub
    ''' <summary>
    ''' Shows the full catalog in cbl_actividadesTodas, with category headers added the same way as
    ''' in inicializarActividades, and falls back to manual entry over a_int_cantidadReg rows.
    ''' </summary>
    Sub inicializarActividadesTodas()


        If a_dtt_tiempos.Rows.Count <> 0 Then
            If a_dtt_tiempos.Columns.Contains("categoria") Then

                'Agregar categorizacion
                Dim dtv_tmp As New DataView(a_dtt_tiempos, "", "", DataViewRowState.CurrentRows)
                Dim dtrCategorias As DataRow, dtrParentCate As DataRow
                For Each dtrParentCate In dtv_tmp.ToTable(True, "categoria").Rows
                    dtrCategorias = a_dtt_tiempos.NewRow
                    dtrCategorias.Item("categoria") = dtrParentCate.Item("categoria")
                    dtrCategorias.Item("textoDescripcion") = dtrParentCate.Item("categoria")
                    dtrCategorias.Item("codigoInventario") = dtrParentCate.Item("categoria")
                    a_dtt_tiempos.Rows.Add(dtrCategorias)
                Next
                'Ordenacion por categorias
                a_dtt_tiempos = New DataView(a_dtt_tiempos, "", "categoria, idCatalogo", DataViewRowState.CurrentRows).ToTable()
                If a_dtt_tiempos.Rows.Count <= a_int_cantidadReg Then

                    cbl_actividadesTodas.Visible = True
                    lbl_tiemposMsg.Visible = False
                    ' Items show textoDescripcion and carry codigoInventario as their value, so a
                    ' header item's value is its category name.
                    cbl_actividadesTodas.DataSource = a_dtt_tiempos
                    cbl_actividadesTodas.DataTextField = "textoDescripcion"
                    cbl_actividadesTodas.DataValueField = "codigoInventario"
                    cbl_actividadesTodas.DataBind()
                    ' A category header (no idCatalogo) is not an activity: like the grid's, it is disabled.
                    For l_int_item As Integer = 0 To a_dtt_tiempos.Rows.Count - 1
                        cbl_actividadesTodas.Items(l_int_item).Enabled = Not IsDBNull(a_dtt_tiempos.Rows(l_int_item)("idCatalogo"))
                    Next
                    grd_actividadesReportes.Visible = False
                    txt_actividades.Visible = False

                    'extraer si existe a_bol_cantidadAuxiliar
                    Dim mdoc_doc As New doc_documento(CInt(Request.QueryString("idot")), -1)
                    ' This path reads idot directly to get the subtype's auxiliary quantity flag.
                    Dim mdoc_sub As New doc_subtipoDocumento(mdoc_doc.a_int_id_subtipoDocumento, f_int_usuarioActual)

                    'validar campos
                    a_dtt_tiempos.Columns.Add("tiempoEstado", GetType(Double))
                    Dim dtrTiempo As DataRow
                    For Each dtrTiempo In a_dtt_tiempos.Rows
                        dtrTiempo.Item("tiempoEstado") = mdoc_sub.a_bol_cantidadAuxiliar
                    Next
                    ' The grid is also bound to the same rows and made visible, after being hidden
                    ' above, so both lists show the catalog.
                    grd_actividadesReportes.DataSource = a_dtt_tiempos
                    grd_actividadesReportes.DataBind()
                    grd_actividadesReportes.Visible = True
                    Dim dtrCategoria As DataRow

                    For Each dtrCategoria In dtv_tmp.ToTable(True, "categoria").Rows

                        Dim gvr As GridViewRow
                        Dim chb_tmp As CheckBox
                        Dim lbl_id As Label
                        Dim lbl_valor As Label
                        Dim txt_tiempo As TextBox
                        For Each gvr In grd_actividadesReportes.Rows
                            chb_tmp = gvr.FindControl("chb_actividad")
                            lbl_id = gvr.FindControl("lbl_id")
                            lbl_valor = gvr.FindControl("lbl_valor")
                            txt_tiempo = gvr.FindControl("txt_tiempo")

                            If dtrCategoria.Item("categoria") = lbl_valor.Text Then
                                chb_tmp.Enabled = False
                                chb_tmp.Attributes.Add("style", "font-weight: bold; color:#28679d; font-size:12px;")
                                ' Unlike inicializarActividades, header rows keep their time box
                                ' but disabled.
                                txt_tiempo.Enabled = False
                            End If
                        Next

                    Next
                Else
                    ' Over the limit only the check box list and the manual entry box are shown,
                    ' and the list is not rebound.
                    grd_actividadesReportes.Visible = False
                    cbl_actividadesTodas.Visible = True
                    lbl_tiemposMsg.InnerHtml = f_str_textoDesdeArchivoRecurso("res_mensajes", "agregarActManual")
                    lbl_tiemposMsg.Visible = True
                    txt_actividades.Visible = True
                End If
            Else
                ' Without categories only the check box list is bound, and the grid stays hidden.
                If a_dtt_tiempos.Rows.Count <= a_int_cantidadReg Then
                    grd_actividadesReportes.Visible = False
                    cbl_actividadesTodas.Visible = True
                    lbl_tiemposMsg.Visible = False
                    cbl_actividadesTodas.DataSource = a_dtt_tiempos
                    cbl_actividadesTodas.DataTextField = "textoDescripcion"
                    cbl_actividadesTodas.DataValueField = "codigoInventario"
                    cbl_actividadesTodas.DataBind()
                    txt_actividades.Visible = False
                Else
                    grd_actividadesReportes.Visible = False
                    cbl_actividadesTodas.Visible = True
                    lbl_tiemposMsg.InnerHtml = f_str_textoDesdeArchivoRecurso("res_mensajes", "agregarActManual")
                    lbl_tiemposMsg.Visible = True
                    txt_actividades.Visible = True
                End If
            End If
        Else
            lbl_tiemposMsg.Visible = True
            ' An empty catalog shows the sinActividadesT message.
            lbl_tiemposMsg.InnerHtml = f_str_textoDesdeArchivoRecurso("res_mensajes", "sinActividadesT")
        End If


        If grd_actividadesMin.Rows.Count > 0 Then

        End If
    End Sub

    ''' <summary>
    ''' A changed end date recalculates times only after at least one activity has created
    ''' a_dtt_actividades.
    ''' </summary>
    Protected Sub txt_fin_TextChanged(sender As Object, e As EventArgs) Handles txt_fin.TextChanged
        If Not a_dtt_actividades Is Nothing Then
            s_ajustarTiempos("actualizar")
        End If

    End Sub


End Class
