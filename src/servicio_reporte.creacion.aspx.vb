' Turns the technician's entries on the report page into a stored technical report. The report is
' tied either to the work order named by idot in the query string or, for scheduled service, to
' document id 0. Each creation path reads the responsableDatos setting to decide whether
' technicians and activities come from the page's tables or from defaults, and loads earlier item
' values into a_dtt_valoresAnte. It then asks the diary object from FabricaDiarioTecnico to create
' the report; when the reply carries the ok marker, it takes the report id from the reply's second
' pipe-separated field and saves the page sections with f_str_guardarSecciones. The two Sub paths
' then redirect or show the reply, while the two signature paths return ids to their caller.
' Helpers compute hours between entered times, clean id lists for SQL in filters, summarise a
' report's schedule rows and store checklist answers.
Partial Public Class interfaces_servicio_reporte
    Inherits samm_web.FormularioASPX


#Region "Servicio programado"

    ''' <summary>
    ''' Creates a report from the schedule screen with no work order behind it; after success it
    ''' returns to the calendar only when idProgramacion is above 0, and otherwise the page simply
    ''' stays.
    ''' </summary>
    Private Sub s_crearreporteProgramacion()

        Dim msg As String = ""
        ' The responsableDatos parameter for "ots" in the current company drives both choices
        ' below: whether technicians come from a_dtt_tecnicos and whether activities come from
        ' a_dtt_actividades.
        Dim tecnicosTexto As String = samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.responsableDatos.ToString, "ots", web.f_str_empresaActual)
        Dim documentos As New System.Collections.ArrayList
        ' A single document id of 0 marks the report as not tied to an order; that same item is
        ' later handed to f_str_guardarSecciones.
        documentos.Add(0)

        Dim tecnicos As New System.Collections.ArrayList


        ' This is a plain substring test on the parameter text, while the activity check below
        ' needs a whole comma-separated entry equal to the enum name.
        If tecnicosTexto.Contains(enu_catalogos.usuario) Then
            For Each row As DataRow In a_dtt_tecnicos.Rows
                ' Only the text before m_str_separadorTecnicos is kept, so an id made of a user,
                ' the separator and extra text contributes just the user part.
                tecnicos.Add(row.Item("id").ToString.Split(m_str_separadorTecnicos)(0))
            Next
        Else
            Dim usuario As capadatos.samm_datos.seg_usuario
            usuario = New capadatos.samm_datos.seg_usuario(web.f_int_usuarioActual)
            tecnicos.Add(usuario.a_str_usuario)
        End If

        Dim actividades As New System.Collections.ArrayList
        If Array.IndexOf(tecnicosTexto.Split(","), enu_catalogos.actividad.ToString) >= 0 Then
            If Not Me.a_dtt_actividades Is Nothing Then
                For Each row As DataRow In Me.a_dtt_actividades.Rows
                    actividades.Add(row.Item("id").ToString)
                Next
            End If
        Else
            ' Without the activity setting the report gets the single fixed code SAMMVF instead of
            ' rows from the page.
            actividades.Add("SAMMVF")
        End If
        ' An empty list becomes "0"; f_str_listaIds would also give "0" for it, so the in (...)
        ' filter always has a value.
        If a_str_valoresIngre = "" Then
            a_str_valoresIngre = "0"
        End If
        Dim idDocumentoRelacionado As Integer = 0
        ' Stores in a_dtt_valoresAnte the active item rows of document 0 whose catalog id is in
        ' the entered list, before the report is created.
        a_dtt_valoresAnte = capadatos.samm_datos.doc_itemDocumento.f_dttdoc_itemDocumentos("active = 1 and id_documento = " & idDocumentoRelacionado & " and id_catalogo in (" & f_str_listaIds(a_str_valoresIngre) & ") ", , , web.f_str_empresaActual)
        Dim objDiario As samcore.IDiarioTecnico
        ' The diary object is built for the current user, company and license; both creation calls
        ' below go through it.
        objDiario = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))

        Dim idReporte As Integer
        ' When the service channel block is shown, the channel-aware call is used and the Prog
        ' query value is not sent; otherwise Prog is passed through CInt, which throws on
        ' non-numeric text. The start is the date and hour boxes joined by a space and read by
        ' CDate.
        If div_canalServicio.Visible Then
            msg = msg & objDiario.f_str_crearReporteTecnicoServ(documentos, actividades, tecnicos, CDate(txt_inicio.Text & " " & txt_horaInicio.Text), Me.f_dbl_duracionDigitada, txt_trabajos.Text, txt_recomendaciones.Text, txt_diagnostico.Text, txt_compromisos.Text, False, False, txt_codigo.Text, , txt_comentario.Text,
                                                                hdd_oriY.Value, hdd_oriX.Value, drp_canalServicio.SelectedValue)
        Else
            msg = msg & objDiario.f_str_crearReporteTecnico(documentos, actividades, tecnicos, CDate(txt_inicio.Text & " " & txt_horaInicio.Text), Me.f_dbl_duracionDigitada, txt_trabajos.Text, txt_recomendaciones.Text, txt_diagnostico.Text, txt_compromisos.Text, False, False, txt_codigo.Text, CInt(Request.QueryString.Item("Prog")), txt_comentario.Text,
                                                            hdd_oriY.Value, hdd_oriX.Value)
        End If

        idReporte = 0
        If msg.Contains(samcore.respuesta.ok.ToString) Then
            ' A reply containing the ok marker is read as pipe-separated text with the new report
            ' id in its second field, e.g. a second field of 125 gives idReporte 125; the text is
            ' converted implicitly, so a non-numeric field throws.
            idReporte = msg.Split("|")(1)
            a_int_id_reporte = msg.Split("|")(1)
            ' From here msg holds only the section-saving result; because idReporte is now
            ' non-zero, the block below does not show that text.
            msg = f_str_guardarSecciones(idReporte, documentos.Item(0))
        End If

        ' When no report was created, the reply is shown and the page stays; once it is created, it
        ' returns to the calendar when idProgramacion is above 0.
        If msg <> "" AndAlso idReporte = 0 Then
            msg_Error.Visible = True
            msg_Error.InnerHtml = msg
        ElseIf CType(Me.Request.QueryString.Item("idProgramacion"), Double) > 0 Then
            Response.Redirect(web.f_str_sitioWeb & "/forms/ort/calendario.aspx")
        End If


    End Sub

#End Region

#Region "privados"


    ''' <summary>
    ''' Creates a report for the work order in the idot query value, first recording the hour meter
    ''' reading when the equipment's catalog uses one, then redirecting to the mobile or desktop
    ''' order page once the report exists.
    ''' </summary>
    Private Sub s_crearreporte()

        Dim msg As String = ""

        'Si tiene pruenas actualiza el horometro y el estado del equipo
        If Not Me.a_equ_equipo Is Nothing AndAlso div_variables.Visible Then
            If Me.a_equ_equipo.a_int_id > 0 Then
                Dim manejaHorometro As Integer
                ' manejaHorometro comes from the first catalog row matching the equipment's
                ' catalog id; only the value 1 triggers the reading.
                manejaHorometro = capadatos.samm_datos.cat_catalogo_equipo.f_dttcat_catalogo_equipos("id=" & Me.a_equ_equipo.a_int_id_catalogo_equipo, , , web.f_str_empresaActual).Rows(0).Item("manejaHorometro")
                If manejaHorometro = 1 Then
                    ' The reading comes from txt_horometro as a Double, dated with the start date
                    ' and hour, traced as functional tests for order idot and kept with the
                    ' equipment's current state; an empty box makes CType throw here, while the
                    ' signature paths default it to "0".
                    samm_logica.Equipo.f_str_actualizarHorometro(Me.a_equ_equipo.a_int_id, 0, CType(txt_horometro.Text, Double), CDate(txt_inicio.Text & " " & txt_horaInicio.Text), web.f_int_usuarioActual, samm_logica.enu_tipoTraza.pruebasFuncionales, "", Request.QueryString.Item("idot"), 0, a_equ_equipo.a_int_id_estadoEquipo)
                End If
            End If
        End If
        Dim tecnicosTexto As String = samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.responsableDatos.ToString, "ots", web.f_str_empresaActual)
        Dim documentos As New System.Collections.ArrayList
        ' CInt makes the order id numeric for the report call; the same idot text is reused for
        ' the item lookup and the redirects.
        documentos.Add(CInt(Me.Request.QueryString.Item("idot")))
        Dim tecnicos As New System.Collections.ArrayList


        If tecnicosTexto.Contains(enu_catalogos.usuario) Then
            For Each row As DataRow In a_dtt_tecnicos.Rows
                tecnicos.Add(row.Item("id").ToString.Split(m_str_separadorTecnicos)(0))
            Next
        Else
            Dim usuario As capadatos.samm_datos.seg_usuario
            usuario = New capadatos.samm_datos.seg_usuario(web.f_int_usuarioActual)
            tecnicos.Add(usuario.a_str_usuario)
        End If

        Dim actividades As New System.Collections.ArrayList
        If Array.IndexOf(tecnicosTexto.Split(","), enu_catalogos.actividad.ToString) >= 0 Then
            If Not Me.a_dtt_actividades Is Nothing Then
                For Each row As DataRow In Me.a_dtt_actividades.Rows
                    actividades.Add(row.Item("id").ToString)
                Next
            End If
        Else
            actividades.Add("SAMMVF")
        End If
        Dim idDocumentoRelacionado As Integer
        idDocumentoRelacionado = Me.Request.QueryString.Item("idot")
        ' a_str_valoresIngre is not defaulted here; f_str_listaIds turns an empty list into "0",
        ' because "" splits into one empty piece that fails to parse.
        a_dtt_valoresAnte = capadatos.samm_datos.doc_itemDocumento.f_dttdoc_itemDocumentos("active = 1 and id_documento = " & idDocumentoRelacionado & " and id_catalogo in (" & f_str_listaIds(a_str_valoresIngre) & ") ", , , web.f_str_empresaActual)

        Dim objDiario As samcore.IDiarioTecnico
        objDiario = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))

        Dim idReporte As Integer
        If div_canalServicio.Visible Then
            msg = msg & objDiario.f_str_crearReporteTecnicoServ(documentos, actividades, tecnicos, CDate(txt_inicio.Text & " " & txt_horaInicio.Text), Me.f_dbl_duracionDigitada, txt_trabajos.Text, txt_recomendaciones.Text, txt_diagnostico.Text, txt_compromisos.Text, False, False, Me.txt_codigo.Text, , Me.txt_comentario.Text,
                                                                hdd_oriY.Value, hdd_oriX.Value, Me.drp_canalServicio.SelectedValue)
        Else
            msg = msg & objDiario.f_str_crearReporteTecnico(documentos, actividades, tecnicos, CDate(txt_inicio.Text & " " & txt_horaInicio.Text), Me.f_dbl_duracionDigitada, txt_trabajos.Text, txt_recomendaciones.Text, txt_diagnostico.Text, txt_compromisos.Text, False, False, Me.txt_codigo.Text, CInt(Request.QueryString.Item("Prog")), Me.txt_comentario.Text,
                                                            hdd_oriY.Value, hdd_oriX.Value)
        End If

        idReporte = 0
        If msg.Contains(samcore.respuesta.ok.ToString) Then
            idReporte = msg.Split("|")(1)
            a_int_id_reporte = msg.Split("|")(1)
            msg = f_str_guardarSecciones(idReporte, documentos.Item(0))
        End If

        ' Runs after the creation attempt whether or not it succeeded, before the page decides to
        ' redirect.
        s_colocarTiempoCantidadAuxiliar()

        ' When no report was created, the reply is shown and the page stays. Once it is created, the
        ' mob value sends the user to the mobile order page, and any other value, or none, goes to
        ' the desktop order document.
        If msg <> "" AndAlso idReporte = 0 Then
            msg_Error.Visible = True
            msg_Error.InnerHtml = msg
        ElseIf Me.Request.QueryString.Item("type") = "mob" Then
            Response.Redirect(web.f_str_sitioWeb & "/mob/srv/OT.aspx?id=" & Me.Request.QueryString.Item("idot"))
        Else
            Response.Redirect(web.f_str_sitioWeb & "/forms/doc/doc_documento_ot.aspx?id=" & Me.Request.QueryString.Item("idot"))

        End If

    End Sub

    ''' <summary>
    ''' Keeps only the comma-separated pieces that parse as whole numbers under the invariant
    ''' culture and rebuilds them without spaces or leading zeros, so " 3, x,07" becomes "3,7".
    ''' Nothing, or a list without a number, gives "0", so an in (...) filter always gets a value.
    ''' </summary>
    Private Function f_str_listaIds(ByVal p_str_lista As String) As String

        Dim ids As New System.Collections.Generic.List(Of String)
        If p_str_lista Is Nothing Then
            Return "0"
        End If
        ' Splitting on commas keeps empty pieces, and those fail TryParse and are dropped; a
        ' leading sign is allowed, so "-4" stays "-4".
        For Each pieza As String In p_str_lista.Split(","c)
            Dim valor As Long
            If Long.TryParse(pieza.Trim, Globalization.NumberStyles.Integer, Globalization.CultureInfo.InvariantCulture, valor) Then
                ids.Add(valor.ToString(Globalization.CultureInfo.InvariantCulture))
            End If
        Next
        If ids.Count = 0 Then
            ids.Add("0")
        End If
        Return String.Join(",", ids.ToArray)

    End Function

    ''' <summary>
    ''' Returns the hours between two date-time strings, clamped at 0 when the end is before the
    ''' start; "08:00" and "10:30" give 2.5. If either string is empty, it shows the
    ''' duracionNoCalculada resource message and returns 0; otherwise it hides that message. CDate
    ''' follows the current culture and throws on text it cannot read.
    ''' </summary>
    Private Function f_dbl_duracionactividadesDigitada(ByVal h_inicioActividad As String, h_finActividad As String) As Double

        Dim duracion As Double
        If h_inicioActividad <> "" And h_finActividad <> "" Then
            Dim fhInicio As DateTime
            fhInicio = CDate(h_inicioActividad)
            Dim fhFin As DateTime
            fhFin = CDate(h_finActividad)
            duracion = fhFin.Subtract(fhInicio).TotalHours
            lbl_tiemposMsg.Visible = False
            If duracion < 0 Then
                duracion = 0
            End If
        Else
            lbl_tiemposMsg.Visible = True
            lbl_tiemposMsg.InnerHtml = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "duracionNoCalculada")
            duracion = 0
        End If
        Return duracion

    End Function

    ''' <summary>
    ''' Hours from the start date and hour to the end date and hour on the page, without clamping,
    ''' so an end two hours before the start gives -2. It needs txt_fin and txt_inicio filled; the
    ''' hour boxes are not checked.
    ''' </summary>
    Private Function f_dbl_duracionDigitada() As Double

        Dim duracion As Double
        If (txt_fin.Text <> "" And txt_inicio.Text <> "") Then
            Dim fhInicio As DateTime
            fhInicio = CDate(txt_inicio.Text & " " & txt_horaInicio.Text)
            Dim fhFin As DateTime
            ' Only the part of txt_fin before the first space is used, so any time already in that
            ' box is replaced by txt_horaFin.
            fhFin = CDate(txt_fin.Text.Split(" ")(0) & " " & txt_horaFin.Text)
            duracion = fhFin.Subtract(fhInicio).TotalHours
            lbl_tiemposMsg.Visible = False
        Else
            lbl_tiemposMsg.Visible = True
            lbl_tiemposMsg.InnerHtml = web.f_str_textoDesdeArchivoRecurso("res_mensajes", "duracionNoCalculada")
            duracion = 0
        End If
        Return duracion

    End Function

    ''' <summary>
    ''' Builds "documents||first start|total hours" for a report's active schedule rows ordered by
    ''' start. The document labels are prefix-number strings from rows whose order id is above 0,
    ''' joined by f_str_campoToComas; the last two fields come from Compute.
    ''' </summary>
    Private Function f_str_detalleReporteTecnico(ByVal p_int_id As Integer) As String

        Dim msg As String = ""
        Dim dtt_tecnicoDetalles As DataTable
        dtt_tecnicoDetalles = capadatos.samm_datos.ort_programacion.f_dttort_programaciones("active=1 and id_reportetecnico=" & p_int_id, "desde_fh asc ", "ort_reportetecnico_trabajos as trabajos,[id_documento.ot] as ot,doc_documento_ot_prefijo+'-'+cast(doc_documento_ot_documento_numero as varchar(50)) as documento , desde_fh as inicio,  duracion")
        ' The row filter affects only the view copied for the document list; Compute below works
        ' on the whole table, so rows without an order still count toward the earliest start and
        ' the total.
        dtt_tecnicoDetalles.DefaultView.RowFilter = "ot>0"
        msg = samm_logica.Miscelanea.f_str_campoToComas(dtt_tecnicoDetalles.DefaultView.ToTable, "documento")
        msg = msg & "|"
        msg = msg & "|" & dtt_tecnicoDetalles.Compute("min(inicio)", "1=1")
        ' For durations 1.5 and 2, this last field is 3.5.
        msg = msg & "|" & dtt_tecnicoDetalles.Compute("sum(duracion)", "1=1")
        Return msg

    End Function


    ''' <summary>
    ''' Signature flow for an order: validates the page, records the hour meter reading, creates the
    ''' report for idot and saves its sections. The returned list is empty when validation fails,
    ''' holds only idot when the report was not created, and holds idot then the new report id on
    ''' success, so callers can tell the three cases apart by Count.
    ''' </summary>
    Private Function f_arr_crearreporte_firma() As System.Collections.ArrayList

        ' Validation text passes only when nothing remains after removing "<br/>" and trimming;
        ' whatever it holds stays at the front of msg, ahead of the creation reply.
        Dim msg As String = f_str_validaciones()
        Dim idReporte As Integer = 0

        Dim idsReportes As New System.Collections.ArrayList

        'Validaciones
        If Not String.IsNullOrEmpty(msg.Replace("<br/>", "").Trim) Then
            msg_Error.InnerText = msg
        Else

            'Si tiene pruenas actualiza el horometro y el estado del equipo
            If Not Me.a_equ_equipo Is Nothing Then
                If Me.a_equ_equipo.a_int_id > 0 Then
                    ' Unlike s_crearreporte, the reading is stored whenever an equipment is
                    ' loaded, without checking the catalog's hour meter flag or the variables
                    ' block; an empty box is sent as 0.
                    If txt_horometro.Text = "" Then
                        txt_horometro.Text = "0"
                    End If
                    samm_logica.Equipo.f_str_actualizarHorometro(Me.a_equ_equipo.a_int_id, 0, CType(txt_horometro.Text, Double), CDate(txt_inicio.Text & " " & txt_horaInicio.Text), web.f_int_usuarioActual, samm_logica.enu_tipoTraza.pruebasFuncionales, "", Request.QueryString.Item("idot"), 0, a_equ_equipo.a_int_id_estadoEquipo)
                End If
            End If
            Dim tecnicosTexto As String = samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.responsableDatos.ToString, "ots", web.f_str_empresaActual)
            ' idot goes first in the list, which also serves as the documents argument of the
            ' creation call; the report id is appended after it on success.
            idsReportes.Add(CInt(Me.Request.QueryString.Item("idot")))


            Dim tecnicos As New System.Collections.ArrayList


            If tecnicosTexto.Contains(enu_catalogos.usuario) Then
                For Each row As DataRow In a_dtt_tecnicos.Rows
                    tecnicos.Add(row.Item("id").ToString.Split(m_str_separadorTecnicos)(0))
                Next
            Else
                Dim usuario As capadatos.samm_datos.seg_usuario
                usuario = New capadatos.samm_datos.seg_usuario(web.f_int_usuarioActual)
                tecnicos.Add(usuario.a_str_usuario)
            End If

            'Busca las actividades
            Dim actividades As New System.Collections.ArrayList
            ' Here a substring match on the parameter selects page activities, and
            ' a_dtt_actividades must then be loaded; otherwise the activities are the inventory
            ' codes of catalog activities whose catalog code is SAMMVF.
            If tecnicosTexto.Contains(enu_catalogos.actividad) Then
                For Each row As DataRow In Me.a_dtt_actividades.Rows
                    actividades.Add(row.Item("id").ToString)
                Next
            Else
                For Each row As DataRow In capadatos.samm_datos.cat_catalogo_actividad.f_dttcat_catalogo_actividades("cat_catalogo_actividad_catalogo_codigo ='SAMMVF'", , "id,cat_catalogo_actividad_codigoinventario as codigoinventario", web.f_str_empresaActual("cat_catalogo.actividad")).Rows
                    actividades.Add(row.Item("codigoinventario"))
                Next
            End If

            Dim idDocumentoRelacionado As Integer
            idDocumentoRelacionado = Me.Request.QueryString.Item("idot")
            a_dtt_valoresAnte = capadatos.samm_datos.doc_itemDocumento.f_dttdoc_itemDocumentos("active = 1 and id_documento = " & idDocumentoRelacionado & " and id_catalogo in (" & f_str_listaIds(a_str_valoresIngre) & ") ", , , web.f_str_empresaActual)

            'Crea el reporte
            Dim objDiario As samcore.IDiarioTecnico
            objDiario = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))
            ' The signature path always uses the call without a service channel, leaves out the
            ' code argument and sends an empty comment.
            msg = msg & objDiario.f_str_crearReporteTecnico(idsReportes, actividades, tecnicos, CDate(txt_inicio.Text & " " & txt_horaInicio.Text), Me.f_dbl_duracionDigitada, txt_trabajos.Text, txt_recomendaciones.Text, txt_diagnostico.Text, txt_compromisos.Text, False, False, , CInt(Request.QueryString.Item("Prog")), "",
                                                            hdd_oriY.Value, hdd_oriX.Value)

            idReporte = 0
            If msg.Contains(samcore.respuesta.ok.ToString) Then
                idReporte = msg.Split("|")(1)
                ' The list passed to the creation call is this same object, so it now also carries
                ' the report id; sections are saved with its first item, the order.
                idsReportes.Add(idReporte)
                msg = f_str_guardarSecciones(idReporte, idsReportes.Item(0))
            End If

        End If

        ' Any remaining text, including section-saving messages after success, is written as plain
        ' text, so markup in it appears literally instead of being rendered.
        If Not String.IsNullOrEmpty(msg) Then
            msg_Error.InnerText = msg
        End If

        Return idsReportes

    End Function
    ''' <summary>
    ''' Same flow as f_arr_crearreporte_firma, but with no order. The document id is 0, and 0 is sent in
    ''' place of idot when storing the reading.
    ''' </summary>
    Private Function f_arr_crearreporte_firmaDesdeProgramacion() As System.Collections.ArrayList

        Dim msg As String = f_str_validaciones()
        Dim idReporte As Integer = 0

        Dim idsReportes As New System.Collections.ArrayList

        'Validaciones
        If Not String.IsNullOrEmpty(msg.Replace("<br/>", "").Trim) Then
            msg_Error.InnerText = msg
        Else

            'Si tiene pruenas actualiza el horometro y el estado del equipo
            If Not Me.a_equ_equipo Is Nothing Then
                If Me.a_equ_equipo.a_int_id > 0 Then
                    If txt_horometro.Text = "" Then
                        txt_horometro.Text = "0"
                    End If
                    ' With no order, 0 is passed where the order paths pass idot.
                    samm_logica.Equipo.f_str_actualizarHorometro(Me.a_equ_equipo.a_int_id, 0, CType(txt_horometro.Text, Double), CDate(txt_inicio.Text & " " & txt_horaInicio.Text), web.f_int_usuarioActual, samm_logica.enu_tipoTraza.pruebasFuncionales, "", 0, 0, a_equ_equipo.a_int_id_estadoEquipo)
                End If
            End If
            Dim tecnicosTexto As String = samm_logica.Aplicacion.f_str_parametroGeneral(samm_logica.enu_config.responsableDatos.ToString, "ots", web.f_str_empresaActual)
            ' Document id 0 takes the first place that idot fills in f_arr_crearreporte_firma.
            idsReportes.Add(0)


            Dim tecnicos As New System.Collections.ArrayList


            If tecnicosTexto.Contains(enu_catalogos.usuario) Then
                For Each row As DataRow In a_dtt_tecnicos.Rows
                    tecnicos.Add(row.Item("id").ToString.Split(m_str_separadorTecnicos)(0))
                Next
            Else
                Dim usuario As capadatos.samm_datos.seg_usuario
                usuario = New capadatos.samm_datos.seg_usuario(web.f_int_usuarioActual)
                tecnicos.Add(usuario.a_str_usuario)
            End If

            'Busca las actividades
            Dim actividades As New System.Collections.ArrayList
            If tecnicosTexto.Contains(enu_catalogos.actividad) Then
                For Each row As DataRow In Me.a_dtt_actividades.Rows
                    actividades.Add(row.Item("id").ToString)
                Next
            Else
                For Each row As DataRow In capadatos.samm_datos.cat_catalogo_actividad.f_dttcat_catalogo_actividades("cat_catalogo_actividad_catalogo_codigo ='SAMMVF'", , "id,cat_catalogo_actividad_codigoinventario as codigoinventario", web.f_str_empresaActual("cat_catalogo.actividad")).Rows
                    actividades.Add(row.Item("codigoinventario"))
                Next
            End If

            Dim idDocumentoRelacionado As Integer = 0
            If Me.a_str_valoresIngre = "" Then
                a_str_valoresIngre = "0"
            End If
            Dim dtt_valoresAnte As DataTable = capadatos.samm_datos.doc_itemDocumento.f_dttdoc_itemDocumentos("active = 1 and id_documento = " & idDocumentoRelacionado & " and id_catalogo in (" & f_str_listaIds(a_str_valoresIngre) & ") ", , , web.f_str_empresaActual)
            dtt_valoresAnte = Nothing
            ' a_dtt_valoresAnte ends as Nothing on this path, whereas the order-based flows keep
            ' the lookup's rows in it.
            a_dtt_valoresAnte = dtt_valoresAnte

            'Crea el reporte
            Dim objDiario As samcore.IDiarioTecnico
            objDiario = samcore.FabricaDiarioTecnico.f_obj_obtenerDiario(web.f_int_usuarioActual, web.f_str_empresaActual, web.f_str_licencia(True))
            msg = msg & objDiario.f_str_crearReporteTecnico(idsReportes, actividades, tecnicos, CDate(txt_inicio.Text & " " & txt_horaInicio.Text), Me.f_dbl_duracionDigitada, txt_trabajos.Text, txt_recomendaciones.Text, txt_diagnostico.Text, txt_compromisos.Text, False, False, , CInt(Request.QueryString.Item("Prog")), "",
                                                            hdd_oriY.Value, hdd_oriX.Value)

            idReporte = 0
            If msg.Contains(samcore.respuesta.ok.ToString) Then
                idReporte = msg.Split("|")(1)
                idsReportes.Add(idReporte)
                msg = f_str_guardarSecciones(idReporte, idsReportes.Item(0))
            End If

        End If

        If Not String.IsNullOrEmpty(msg) Then
            msg_Error.InnerText = msg
        End If

        Return idsReportes

    End Function

    ''' <summary>
    ''' Saves each checklist grid row for report p_int_rep and order p_int_ot against the order's
    ''' equipment, then makes sure the order has a checklist. An empty result means everything was
    ''' stored; otherwise it holds the concatenated messages.
    ''' </summary>
    Private Function f_str_registrarchequeo(ByVal p_int_rep As Integer, ByVal p_int_ot As Integer) As String

        Dim msg As String = ""
        Dim doc_documento_ot As New capadatos.samm_datos.doc_documento_ot(p_int_ot)

        For Each row As GridViewRow In Me.grd_chequeo.Rows
            msg = msg & f_str_guardarDato(row, p_int_ot, p_int_rep, doc_documento_ot.a_int_id_equipo)
        Next

        'Valida lista de chequeo
        If msg = "" Then
            ' Only when every row saved cleanly does it look for checklist links already on the
            ' order; if one exists, nothing more is done.
            Dim dtt_listaCheckeo As DataTable = capadatos.samm_datos.doc_documento_ot_pruebaCheckList.f_dttdoc_documento_ot_pruebaCheckListes("active=1 and [id_documento.ot] = " & doc_documento_ot.a_int_id & " ", , "id,id_pruebaCheckList,cat_pruebaCheckList_pruebaCheckList", web.f_str_empresaActual)
            If dtt_listaCheckeo.Rows.Count <= 0 Then
                ' With no link yet, the drop-down choice is inserted for the order unless it is
                ' empty or "0", in which case the listaCheckeoVacia message is added as a list
                ' item.
                If Me.drp_chequeo.SelectedValue <> "" And Me.drp_chequeo.SelectedValue <> "0" Then
                    Dim doc_documento_ot_prueba As New capadatos.samm_datos.doc_documento_ot_pruebaCheckList(web.f_int_usuarioActual)
                    doc_documento_ot_prueba.a_int_id_documento_ot = p_int_ot
                    doc_documento_ot_prueba.a_int_id_pruebaCheckList = Me.drp_chequeo.SelectedValue
                    doc_documento_ot_prueba.f_strInsertar(web.f_str_licencia(True), web.f_str_empresaActual)
                Else
                    msg = msg & "<li>" & web.f_str_textoDesdeArchivoRecurso("res_mensajes", "listaCheckeoVacia") & "</li>"
                End If
            End If
        End If

        Return msg


    End Function

#End Region
End Class
