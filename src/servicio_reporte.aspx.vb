' Holds all of the report page's state in ViewState-backed properties, so values survive postbacks
' but travel with the page on every round trip. A company parameter, a comma-separated list of
' integer section codes, drives the page twice. s_mostrarsecciones walks it to decide which
' sections are visible, and s_cargarsecciones walks it again to fill those sections with data, in
' the order the codes are listed. s_usuariovalidoreportar uses the document's state and the
' authenticated provider to set the edit and provider flags, and disables saving and signing when
' editing is not allowed. cargarDrptecnicos restores a saved per-page group preference and applies
' it.
Partial Public Class interfaces_servicio_reporte
    Inherits FormularioASPX

#Region "variables vista"

#Region "precarga tecnicos"

    Private Property a_bol_esproveedor() As Boolean
        Get

            ' CType of a missing ViewState entry (Nothing) gives False, so this flag reads False
            ' until it is first set; the getter and setter must use the same key.
            Return CType(ViewState("a_bol_esproveedor"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_esproveedor") = value
        End Set
    End Property

    Private Property a_bol_mostrarLista() As Boolean
        Get

            Return CType(ViewState("a_bol_mostrarLista"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_mostrarLista") = value
        End Set
    End Property
    Private Property a_dtt_tecnicos() As DataTable
        Get
            ' Returns Nothing, not an empty table, when nothing was stored, so callers must check
            ' before using rows. Each stored table is serialized into the page's ViewState, which
            ' makes the page larger.
            Return ViewState("a_dtt_tecnicos")
        End Get
        Set(ByVal dtt_tecnicos As DataTable)
            ViewState("a_dtt_tecnicos") = dtt_tecnicos
        End Set
    End Property
    Private Property a_dtt_lChequeo() As DataTable
        Get
            Return ViewState("a_dtt_lChequeo")
        End Get
        Set(ByVal dtt_lChequeo As DataTable)
            ViewState("a_dtt_lChequeo") = dtt_lChequeo
        End Set
    End Property
    Private Property a_arr_txtDefecto() As Array
        Get
            ' The stored Array goes through ViewState serialization, so its elements must be
            ' serializable types.
            Return ViewState("a_arr_txtDefecto")
        End Get
        Set(ByVal arr_txtDefecto As Array)
            ViewState("a_arr_txtDefecto") = arr_txtDefecto
        End Set
    End Property
    Private Property a_arr_txtDefectoRec() As Array
        Get
            Return ViewState("a_arr_txtDefectoRec")
        End Get
        Set(ByVal arr_txtDefectoRec As Array)
            ViewState("a_arr_txtDefectoRec") = arr_txtDefectoRec
        End Set
    End Property


    Private Property a_arr_txtDefectoCom() As Array
        Get
            Return ViewState("a_arr_txtDefectoCom")
        End Get
        Set(ByVal arr_txtDefectoCom As Array)
            ViewState("a_arr_txtDefectoCom") = arr_txtDefectoCom
        End Set
    End Property
    Private Property a_dtt_actividades() As DataTable
        Get
            Return ViewState("a_dtt_actividades")
        End Get
        Set(ByVal dtt_actividades As DataTable)
            ViewState("a_dtt_actividades") = dtt_actividades
        End Set
    End Property
    Private Property a_dtt_catalogoSug() As DataTable
        Get
            Return ViewState("a_dtt_catalogoSug")
        End Get
        Set(ByVal value As DataTable)
            ViewState("a_dtt_catalogoSug") = value
        End Set
    End Property

#End Region
#Region "carga reporte"
    '''''''''''''''''''''''''''''
    ''''''' variables de la clase
    '''''''''''''''''''''''''''''
    ''''' indica si el formulario permite carga resultados de encuesta
    Public Property a_bol_verResultados() As Boolean
        Get
            ' The untyped ViewState value is converted implicitly to Boolean, and a missing entry
            ' converts to False.
            Return ViewState("a_bol_verResultados")
        End Get
        Set(ByVal bol_verResultados As Boolean)
            ViewState("a_bol_verResultados") = bol_verResultados
        End Set
    End Property
    Public Property a_bol_creaEvaluacion() As Boolean
        Get
            Return ViewState("a_bol_creaEvaluacion")
        End Get
        Set(ByVal bol_creaEvaluacion As Boolean)
            ViewState("a_bol_creaEvaluacion") = bol_creaEvaluacion
        End Set
    End Property
    ''''''' lleva el total de controles dinamicos
    Private Property a_int_cantidadReg() As Integer
        Get
            ' A missing entry converts to 0, so the count of dynamic controls starts at zero on a
            ' fresh page.
            Return CType(ViewState("a_int_cantidadReg"), Integer)
        End Get
        Set(ByVal value As Integer)
            ViewState("a_int_cantidadReg") = value
        End Set
    End Property

    Private Property a_int_id_reporte() As Integer

        Get
            ' Reads 0 until a report id has been stored, so 0 means no report is loaded yet.
            Return CType(ViewState("a_int_id_reporte"), Integer)
        End Get
        Set(ByVal int_id_reporte As Integer)
            ViewState("a_int_id_reporte") = int_id_reporte
        End Set
    End Property
    Private Property a_dtt_tiempos() As DataTable
        Get
            Return ViewState("a_dtt_tiempos")
        End Get
        Set(ByVal dtt_tiempos As DataTable)
            ViewState("a_dtt_tiempos") = dtt_tiempos
        End Set
    End Property

    Private Property a_bol_puedeeditar() As Boolean
        Get
            Return CType(ViewState("a_bol_puedeeditar"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_puedeeditar") = value
        End Set
    End Property

    Private Property a_dtt_gastos() As DataTable
        Get
            Return ViewState("a_dtt_gastos")
        End Get
        Set(ByVal value As DataTable)
            ViewState("a_dtt_gastos") = value
        End Set
    End Property
    Private Property a_bol_existeChequeo() As Boolean
        Get
            Return CType(ViewState("a_bol_existeChequeo"), Boolean)
        End Get
        Set(ByVal value As Boolean)
            ViewState("a_bol_existeChequeo") = value
        End Set
    End Property

    '''''''''''''''''''''''''''''
    ''''''''''''' variables del chequeo
    '''''''''''''''''''''''''''''
    Private Property a_dtt_fallas() As DataTable
        Get
            ' An explicit cast is used here; a missing entry still comes back as Nothing.
            Return CType(ViewState("a_dtt_fallas"), DataTable)
        End Get
        Set(ByVal value As DataTable)
            ViewState("a_dtt_fallas") = value
        End Set
    End Property

    '''''''''''''''''''''''''''''
    ''''' variables de control
    '''''''''''''''''''''''''''''
#Region "variables globales captura"
    Private Property a_str_conVal() As String
        Get
            Return ViewState("a_str_conVal")
        End Get
        Set(ByVal str_conVal As String)
            ViewState("a_str_conVal") = str_conVal
        End Set
    End Property
    Private Property a_str_valores() As String
        Get
            Return ViewState("a_str_valores")
        End Get
        Set(ByVal str_valores As String)
            ViewState("a_str_valores") = str_valores
        End Set
    End Property
    Private Property a_str_valoresIngre() As String
        Get
            Return ViewState("a_str_valoresIngre")
        End Get
        Set(ByVal str_valoresIngre As String)
            ViewState("a_str_valoresIngre") = str_valoresIngre
        End Set
    End Property
    Private Property a_dtt_valoresAnte() As DataTable
        Get
            Return ViewState("a_dtt_valoresAnte")
        End Get
        Set(ByVal dtt_valoresAnte As DataTable)
            ViewState("a_dtt_valoresAnte") = dtt_valoresAnte
        End Set
    End Property


#End Region

    Private Property a_equ_equipo() As capadatos.samm_datos.equ_equipo
        Get
            Return ViewState("a_equ_equipo")
        End Get
        Set(ByVal equ_equipo As capadatos.samm_datos.equ_equipo)
            ViewState("a_equ_equipo") = equ_equipo
        End Set
    End Property

    Private Property cbl_checkTemp() As System.Web.UI.WebControls.CheckBoxList
        Get
            Return ViewState("cbl_checkTemp")
        End Get
        Set(ByVal cbl_checkTemp As System.Web.UI.WebControls.CheckBoxList)
            ViewState("cbl_checkTemp") = cbl_checkTemp
        End Set
    End Property

    Private Property cbl_checkTempAll() As System.Web.UI.WebControls.CheckBoxList
        Get
            Return ViewState("cbl_checkTempAll")
        End Get
        Set(ByVal cbl_checkTempAll As System.Web.UI.WebControls.CheckBoxList)
            ViewState("cbl_checkTempAll") = cbl_checkTempAll
        End Set
    End Property

    Private Property str_selectedAllItem() As String
        Get
            Return ViewState("str_selectedAllItem")
        End Get
        Set(ByVal str_selectedAllItem As String)
            ViewState("str_selectedAllItem") = str_selectedAllItem
        End Set
    End Property


    Private Property str_selectedItem() As String
        Get
            Return ViewState("str_selectedItem")
        End Get
        Set(ByVal str_selectedItem As String)
            ViewState("str_selectedItem") = str_selectedItem
        End Set
    End Property

    Public Property a_str_parametrosLink() As String
        Get
            ' The ViewState key differs from the property name. Any code that reads ViewState
            ' directly must use "a_str_parametrosLinkBarra".
            Return ViewState("a_str_parametrosLinkBarra")
        End Get
        Set(ByVal str_parametrosLink As String)
            ViewState("a_str_parametrosLinkBarra") = str_parametrosLink
        End Set
    End Property
#End Region
#Region "parametros control"
    Private Property m_int_controlTiempo() As Integer
        Get
            ' Implicit conversion of a missing entry gives 0.
            Return ViewState("m_int_controlTiempo")
        End Get
        Set(ByVal value As Integer)
            ViewState("m_int_controlTiempo") = value
        End Set
    End Property
    Private Property t_int_componente() As Integer
        Get
            Return ViewState("t_int_componente")
        End Get
        Set(ByVal int_componente As Integer)
            ViewState("t_int_componente") = int_componente
        End Set
    End Property
    Private Property t_bol_primercambio() As Boolean
        Get
            ' Reads False until set, so the first-change check is true only after the flag has
            ' been explicitly stored.
            Return ViewState("t_bol_primercambio")
        End Get
        Set(ByVal bol_primercambio As Boolean)
            ViewState("t_bol_primercambio") = bol_primercambio
        End Set
    End Property
    Private Property t_dtt_estadoanterior() As DataTable
        Get
            Return ViewState("t_dtt_estadoanterior")
        End Get
        Set(ByVal dtt_estadoanterior As DataTable)
            ViewState("t_dtt_estadoanterior") = dtt_estadoanterior

        End Set
    End Property
#End Region
#End Region
#Region "Carga Tiempos"
    Private Sub s_usuariovalidoreportar()
        Dim int_idproveedor As Integer
        ' Gives the id of the authenticated provider. A value of 0 or less skips the provider
        ' branch, so the permissive defaults below stay in force for other users.
        int_idproveedor = web.f_int_proveedorAutenticado()
        a_bol_puedeeditar = True
        a_bol_esproveedor = False

        ' validar el estado del documento.
        If samm_logica.Documento.f_bln_puedeEditar(New capadatos.samm_datos.doc_documento(CType(Request.QueryString("idot"), Integer), -1)) = True Then
            If int_idproveedor > 0 Then
                Dim ter_proAutenticado As New capadatos.samm_datos.ter_tercero(int_idproveedor, -1)
                ' An authenticated id whose tercero is not flagged as a provider leaves the
                ' defaults unchanged: editable, and not a provider.
                If ter_proAutenticado.a_bol_esProveedor = True Then
                    Dim doc_ot As New capadatos.samm_datos.doc_documento_ot(CType(Request.QueryString("idot"), Integer), -1)
                    Dim equMaquina As New capadatos.samm_datos.equ_equipo(doc_ot.a_int_id_equipo, -1)
                    ' The provider may edit either as the order's own provider or as the service
                    ' tercero of the order's equipment. The id > 0 test keeps an equipment record
                    ' that did not load from matching. For example, with provider 7, order
                    ' provider 3 and equipment service tercero 7, the second test passes and
                    ' editing is allowed.
                    If doc_ot.a_int_id_tercero_proveedor = int_idproveedor Or (equMaquina.a_int_id > 0 And equMaquina.a_int_id_tercero_servicio = int_idproveedor) Then
                        a_bol_puedeeditar = True
                        a_bol_esproveedor = True
                    Else
                        ' A provider not linked to this order gets a resource message, and both
                        ' save and sign are disabled.
                        a_bol_puedeeditar = False
                        msg_Error.InnerText = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "tecnicoproreporte")
                        msg_Error.Visible = True
                        lnk_guardar.Enabled = False
                        lnk_firmar.Enabled = False
                    End If
                End If
            End If
        Else
            ' Editing is refused whenever the document state forbids it, whatever kind of user is
            ' logged in.
            a_bol_puedeeditar = False
            msg_Error.InnerText = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "estadonoreportar")
            msg_Error.Visible = True
            lnk_guardar.Enabled = False
            lnk_firmar.Enabled = False
        End If
    End Sub
    Private Sub s_mostrarsecciones()
#Region "variables de control"
        Dim str_empresaparaOts As String
        ' The value is a comma-separated list of integer codes compared with
        ' enu_documentosparaots; the same parameter is read again in s_cargarsecciones.
        str_empresaparaOts = samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.documentoparaot.ToString, "ots", web.f_str_empresaActual())
#End Region
        ' The information section is always shown and the main sections start hidden; only the
        ' codes in the list turn sections back on.
        div_info.Visible = True
        div_tecnicos.Visible = False
        div_sugeridos.Visible = False
        div_canalServicio.Visible = False
        div_evaluacion.Visible = False

        ' These copy div_tecnicos.Visible, which was set to False just above, so all of these
        ' sections start hidden.
        div_chequeo.Visible = div_tecnicos.Visible
        div_tiempos.Visible = div_tecnicos.Visible
        div_variables.Visible = div_tecnicos.Visible
        div_sec_horometro.Visible = False
        div_Estado.Visible = div_tecnicos.Visible
        div_fallas.Visible = div_tecnicos.Visible
        div_gastos.Visible = div_tecnicos.Visible

        ' Each entry goes through CInt, so an empty parameter or a blank or non-numeric entry
        ' throws. A repeated code only repeats the assignment, except canalServicio, which reloads
        ' its dropdown, and horometro, which reloads the order.
        For Each str_valor As String In str_empresaparaOts.Split(",")
            Select Case CInt(str_valor)
                Case enu_documentosparaots.chequeo
                    div_chequeo.Visible = True
                Case enu_documentosparaots.informacion
                    div_info.Visible = True
                Case enu_documentosparaots.falla
                    div_fallas.Visible = True
                Case enu_documentosparaots.tecnicos
                    div_tecnicos.Visible = True
                Case enu_documentosparaots.tiempo
                    div_tiempos.Visible = True
                Case enu_documentosparaots.variablesTiempo
                    div_variables.Visible = True
                Case enu_documentosparaots.estado
                    div_Estado.Visible = True
                Case enu_documentosparaots.horometro
                    ' The order is loaded only to find its equipment. The hour-meter section
                    ' appears only when that equipment handles an hour meter.
                    Dim doc_ot As New capadatos.samm_datos.doc_documento_ot(CType(Me.Request.QueryString("idot"), Integer), web.f_int_usuarioActual())
                    If samm_logica.Equipo.f_bol_manejaHorometro(doc_ot.a_int_id_equipo, False) = True Then
                        div_sec_horometro.Visible = True
                    Else
                        div_sec_horometro.Visible = False
                    End If
                Case enu_documentosparaots.gasto
                    div_gastos.Visible = True
                Case enu_documentosparaots.evaluacion
                    div_evaluacion.Visible = True
                ' These codes show single controls rather than whole sections. This method never
                ' hides them, so when a code is absent their visibility comes from elsewhere.
                Case enu_documentosparaots.compromiso
                    lbl_compromisos.Visible = True
                    txt_compromisos.Visible = True
                    div_defectoCom.Visible = True
                    chb_recordarCompromiso.Visible = True
                Case enu_documentosparaots.recomendacion
                    lbl_recomendaciones.Visible = True
                    txt_recomendaciones.Visible = True
                    div_defectoRec.Visible = True
                    chb_recordarRecomendaciones.Visible = True
                Case enu_documentosparaots.catalogoSug
                    div_sugeridos.Visible = True
                Case enu_documentosparaots.canalServicio
                    div_canalServicio.Visible = True
                    ' The channel dropdown is filled at the moment its section is shown.
                    s_ejecutaCanalServicio()
                Case enu_documentosparaots.codigo
                    lbl_codigo.Visible = True
                    txt_codigo.Visible = True
                    div_defectoCod.Visible = True
                Case enu_documentosparaots.comentario
                    lbl_comentario.Visible = True
                    txt_comentario.Visible = True
                    div_defectoComentario.Visible = True

                ' Diagnostico shows only its label and text box; it has no default-text container
                ' like the other text sections.
                Case enu_documentosparaots.diagnostico
                    lbl_diagnostico.Visible = True
                    txt_diagnostico.Visible = True
            End Select
        Next
    End Sub
    Private Sub s_cargarsecciones()
        ' Stays True only when the list has no tecnicos code; it then triggers the fallback
        ' binding after the loop.
        Dim bol_cargarTecnicos As Boolean = True
#Region "carga valores"
        ''carga las variables
        Dim str_empresaparaOts As String
        str_empresaparaOts = samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.documentoparaot.ToString, "ots", web.f_str_empresaActual())
#End Region
        ' Sections load in the order their codes appear in the parameter. Codes without a Case
        ' here, such as informacion, horometro and compromiso, load nothing.
        For Each str_valor As String In str_empresaparaOts.Split(",")
            Select Case CInt(str_valor)
                ' Diagnostico is matched so it is handled, but it has no load step.
                Case enu_documentosparaots.diagnostico
                Case enu_documentosparaots.chequeo
                    s_cargarchequeo()
                Case enu_documentosparaots.falla
                    s_cargarFalla()
                Case enu_documentosparaots.tecnicos
                    '' no cargar los tecnicos
                    bol_cargarTecnicos = False
                    ' In VB a missing query value (Nothing) compares equal to "", so an absent
                    ' prog takes the Else branch. A non-numeric prog throws in the cast.
                    If Me.Request.QueryString("prog") <> "" Then
                        s_enlazarDesdeProgramacion(CType(Me.Request.QueryString("prog"), Integer))
                    Else
                        s_cargartecnicos(False)

                    End If

                Case enu_documentosparaots.tiempo
                    ' The times are loaded first, then validarCheck(Nothing) runs, then the
                    ' temparios values are shown; the later steps follow the load.
                    s_cargartiempos()
                    validarCheck(Nothing)
                    s_mostrarValoresdeTemparios()
                Case enu_documentosparaots.variablesTiempo
                    s_cargarVariables()
                Case enu_documentosparaots.estado
                    s_cargarEquipos()
                Case enu_documentosparaots.gasto
                    ' Subcategories are loaded before the expenses, which are then loaded with an
                    ' empty filter.
                    s_cargarSubCat()
                    s_cargarGastos("")
                Case enu_documentosparaots.evaluacion
                    s_cargarEncuesta()
                ' Tarea is loaded here but has no matching Case in s_mostrarsecciones.
                Case enu_documentosparaots.tarea
                    s_cargarTarea()
                Case enu_documentosparaots.catalogoSug
                    ' The catalog steps run in a fixed order: catalogs first, then catalog types,
                    ' then document data.
                    s_ejecutaCatalogos(False)
                    s_cargar_tipo_catalogo()
                    s_cargar_datos_documentos()
            End Select
        Next

#Region "anterior"
        'carga tecnicos
        If bol_cargarTecnicos Then
            If Me.Request.QueryString("prog") <> "" Then
                s_enlazarDesdeProgramacion(CType(Me.Request.QueryString("prog"), Integer))
            End If

        End If
#End Region
    End Sub


    Private Sub s_ejecutaCanalServicio()
        '' cargar el canal del servicio
        Dim dtt_canalservicios As DataTable
        ' Only active channels are fetched, filtered by the user's company, with just the id and
        ' name columns.
        dtt_canalservicios = capadatos.samm_datos.ort_canalAtencion.f_dttort_canalAtenciones("active = 1", "", "id, canalAtencion", web.f_str_empresaUsuario())
        drp_canalServicio.DataSource = dtt_canalservicios
        drp_canalServicio.DataTextField = "canalAtencion"
        drp_canalServicio.DataValueField = "id"
        drp_canalServicio.DataBind()
        ' The placeholder goes at index 0 after binding with value "0", so a selected value of "0"
        ' means no channel was chosen.
        drp_canalServicio.Items.Insert(0, New System.Web.UI.WebControls.ListItem("-Seleccione-", "0"))
    End Sub

#End Region
#Region "seleccion grupo"
    Private Sub cargarDrptecnicos()
        Dim arr_preferencia, arr_archivo, arr_url As String()
        Dim str_url, str_archivo, str_llave, str_preferencia As String
        ' The preference key is built from the page's file name. For the path
        ' "/interfaces/servicio_reporte.aspx", the last segment is "servicio_reporte.aspx", the
        ' part before the first dot is "servicio_reporte", and the key becomes
        ' "grupoUsuario_servicio_reporte".
        str_url = HttpContext.Current.Request.Url.AbsolutePath

        arr_url = str_url.Split("/")
        str_archivo = arr_url(arr_url.Length - 1)
        arr_archivo = str_archivo.Split(".")

        str_llave = enu_preferencias.grupoUsuario.ToString + "_" + arr_archivo(0)

        str_preferencia = web.f_str_leerPreferencia(str_llave)

        ' The stored preference is a comma list whose first element is a Boolean.
        arr_preferencia = str_preferencia.Split(",")

        ' At least two entries are needed; a single value such as "True" is ignored. For "True,5"
        ' the check box is set to True and the group selection is applied. A first entry that is
        ' not a Boolean throws in the cast.
        If arr_preferencia.Length > 1 Then
            chb_grupo.Checked = CType(arr_preferencia(0), Boolean)
            seleccionarGrupoUsuario()
        End If

    End Sub
#End Region

End Class
