' Creación de reportes técnicos (diario del técnico).

''' <summary>Respuestas de los servicios del núcleo: "ok|&lt;id&gt;" cuando se crea un registro.</summary>
Public Enum respuesta
    ''' <summary>
    ''' Its ToString() ("ok") is the prefix of the success answer built at the end of report
    ''' creation.
    ''' </summary>
    ok
End Enum

Public Interface IDiarioTecnico
    Function f_str_crearReporteTecnico(p_arr_documentos As ArrayList, p_arr_actividades As ArrayList, p_arr_tecnicos As ArrayList, p_dat_inicio As Date,
                                       p_dbl_duracion As Double, p_str_trabajos As String, p_str_recomendaciones As String, p_str_diagnostico As String,
                                       p_str_compromisos As String, p_bol_cerrarDocumentos As Boolean, p_bol_notificar As Boolean,
                                       Optional p_str_codigo As String = "", Optional p_int_id_programacion As Integer = 0, Optional p_str_comentario As String = "",
                                       Optional p_str_latitud As String = "", Optional p_str_longitud As String = "") As String
    Function f_str_crearReporteTecnicoServ(p_arr_documentos As ArrayList, p_arr_actividades As ArrayList, p_arr_tecnicos As ArrayList, p_dat_inicio As Date,
                                           p_dbl_duracion As Double, p_str_trabajos As String, p_str_recomendaciones As String, p_str_diagnostico As String,
                                           p_str_compromisos As String, p_bol_cerrarDocumentos As Boolean, p_bol_notificar As Boolean,
                                           Optional p_str_codigo As String = "", Optional p_int_id_programacion As Integer = 0, Optional p_str_comentario As String = "",
                                           Optional p_str_latitud As String = "", Optional p_str_longitud As String = "",
                                           Optional p_int_id_canalAtencion As Integer = 0) As String
End Interface

''' <summary>
''' Each call builds a new DiarioTecnico holding the acting user, company id and licence, which are
''' passed to every insert it makes.
''' </summary>
Public NotInheritable Class FabricaDiarioTecnico
    Public Shared Function f_obj_obtenerDiario(p_int_usuario As Integer, p_str_eid As String, p_str_licencia As String) As IDiarioTecnico
        Return New DiarioTecnico(p_int_usuario, p_str_eid, p_str_licencia)
    End Function
End Class

''' <summary>
''' Un reporte: la fila de ort_reporteTecnico y una ort_programacion (tipo reporte técnico, con
''' id_reporteTecnico) por técnico y documento. Los técnicos llegan por su usuario (login); las
''' actividades por el código de inventario de la actividad o el código de su grupo (p.ej. "SAMMVF"),
''' y cada una queda ejecutada una vez más en los ítems de cada documento (se crea el ítem si falta).
''' Los indicadores p_bol_cerrarDocumentos y p_bol_notificar no tienen efecto aquí.
''' </summary>
Friend Class DiarioTecnico
    Implements IDiarioTecnico

    ''' <summary>
    ''' Acting user: given to each new record object and stored as a_int_id_usuario of the report
    ''' itself, while each programacion gets the technician instead.
    ''' </summary>
    Private ReadOnly m_int_usuario As Integer
    Private ReadOnly m_str_eid As String
    Private ReadOnly m_str_licencia As String

    Friend Sub New(p_int_usuario As Integer, p_str_eid As String, p_str_licencia As String)
        m_int_usuario = p_int_usuario
        m_str_eid = p_str_eid
        m_str_licencia = p_str_licencia
    End Sub

    ''' <summary>
    ''' Same as f_str_crearReporteTecnicoServ with p_int_id_canalAtencion fixed at 0; both share
    ''' f_str_crear.
    ''' </summary>
    Public Function f_str_crearReporteTecnico(p_arr_documentos As ArrayList, p_arr_actividades As ArrayList, p_arr_tecnicos As ArrayList, p_dat_inicio As Date,
                                              p_dbl_duracion As Double, p_str_trabajos As String, p_str_recomendaciones As String, p_str_diagnostico As String,
                                              p_str_compromisos As String, p_bol_cerrarDocumentos As Boolean, p_bol_notificar As Boolean,
                                              Optional p_str_codigo As String = "", Optional p_int_id_programacion As Integer = 0, Optional p_str_comentario As String = "",
                                              Optional p_str_latitud As String = "", Optional p_str_longitud As String = "") As String Implements IDiarioTecnico.f_str_crearReporteTecnico
        Return f_str_crear(p_arr_documentos, p_arr_actividades, p_arr_tecnicos, p_dat_inicio, p_dbl_duracion, p_str_trabajos, p_str_recomendaciones,
                           p_str_diagnostico, p_str_compromisos, p_str_codigo, p_int_id_programacion, p_str_comentario, p_str_latitud, p_str_longitud, 0)
    End Function

    Public Function f_str_crearReporteTecnicoServ(p_arr_documentos As ArrayList, p_arr_actividades As ArrayList, p_arr_tecnicos As ArrayList, p_dat_inicio As Date,
                                                  p_dbl_duracion As Double, p_str_trabajos As String, p_str_recomendaciones As String, p_str_diagnostico As String,
                                                  p_str_compromisos As String, p_bol_cerrarDocumentos As Boolean, p_bol_notificar As Boolean,
                                                  Optional p_str_codigo As String = "", Optional p_int_id_programacion As Integer = 0, Optional p_str_comentario As String = "",
                                                  Optional p_str_latitud As String = "", Optional p_str_longitud As String = "",
                                                  Optional p_int_id_canalAtencion As Integer = 0) As String Implements IDiarioTecnico.f_str_crearReporteTecnicoServ
        Return f_str_crear(p_arr_documentos, p_arr_actividades, p_arr_tecnicos, p_dat_inicio, p_dbl_duracion, p_str_trabajos, p_str_recomendaciones,
                           p_str_diagnostico, p_str_compromisos, p_str_codigo, p_int_id_programacion, p_str_comentario, p_str_latitud, p_str_longitud,
                           p_int_id_canalAtencion)
    End Function

    ''' <summary>
    ''' Returns "ok|&lt;report id&gt;" on success, otherwise an error text; all lookups run first,
    ''' then every insert shares one transaction so a reported failure leaves no partial report.
    ''' </summary>
    Private Function f_str_crear(p_arr_documentos As ArrayList, p_arr_actividades As ArrayList, p_arr_tecnicos As ArrayList, p_dat_inicio As Date,
                                 p_dbl_duracion As Double, p_str_trabajos As String, p_str_recomendaciones As String, p_str_diagnostico As String,
                                 p_str_compromisos As String, p_str_codigo As String, p_int_id_programacion As Integer, p_str_comentario As String,
                                 p_str_latitud As String, p_str_longitud As String, p_int_id_canalAtencion As Integer) As String
        Try
            Using l_cnn As DbConnection = registro.f_cnn_conexion()
                ' Technicians are resolved before the transaction starts, so an unknown login
                ' returns an error before anything is written.
                Dim l_lst_tecnicos As New List(Of Integer)
                For Each l_obj_tecnico As Object In p_arr_tecnicos
                    ' Each entry is converted with CStr and matched as a login; with duplicate
                    ' active logins the lowest id wins.
                    Dim l_dtt_usuario As DataTable = registro.f_dtt_ejecutar(l_cnn, Nothing, "select top 1 id from [seg_usuario] where active = 1 and usuario = @usuario order by id",
                                                                       "@usuario", CStr(l_obj_tecnico))
                    If l_dtt_usuario.Rows.Count = 0 Then Return "No existe el técnico """ & CStr(l_obj_tecnico) & """."
                    l_lst_tecnicos.Add(CInt(l_dtt_usuario.Rows(0)("id")))
                Next
                ' Keyed by catalog id so an activity matched both by its own inventory code and by
                ' its group code, or listed twice, is registered only once; a group code may add
                ' several activities, and a code matching nothing is silently skipped.
                Dim l_dic_actividades As New Dictionary(Of Integer, String)
                For Each l_obj_actividad As Object In p_arr_actividades
                    For Each l_drw As DataRow In registro.f_dtt_ejecutar(l_cnn, Nothing,
                            "select id, [catalogo.actividad] as actividad from [view_cat_catalogo.actividad] where active = 1 " &
                            "and (cat_catalogo_actividad_codigoInventario = @codigo or cat_catalogo_actividad_catalogo_codigo = @codigo)",
                            "@codigo", CStr(l_obj_actividad)).Rows
                        l_dic_actividades(CInt(l_drw("id"))) = l_drw("actividad").ToString()
                    Next
                Next

                ' From here on every write passes l_trn, so the rollback below undoes the report,
                ' the programaciones and the item changes together.
                Dim l_trn As DbTransaction = l_cnn.BeginTransaction()
                Dim l_obj_reporte As New ort_reporteTecnico(m_int_usuario)
                With l_obj_reporte
                    .a_str_trabajos = p_str_trabajos
                    .a_str_recomendaciones = p_str_recomendaciones
                    .a_str_diagnostico = p_str_diagnostico
                    .a_str_compromisos = p_str_compromisos
                    .a_str_codigo = p_str_codigo
                    .a_dat_fecha_fh = p_dat_inicio
                    .a_dbl_duracion = p_dbl_duracion
                    .a_str_latitud = p_str_latitud
                    .a_str_longitud = p_str_longitud
                    .a_int_id_canalAtencion = p_int_id_canalAtencion
                    .a_int_id_programacion = p_int_id_programacion
                    .a_int_id_usuario = m_int_usuario
                End With
                ' The code treats "" as success and any other text as the error; the report's
                ' a_int_id is what later links each programacion and forms the answer.
                Dim l_str_resultado As String = l_obj_reporte.f_strInsertar(m_str_licencia, m_str_eid, l_trn)

                ' One programacion per document and technician: 2 documents with 3 technicians
                ' give 6 rows sharing start, duration and comment. An empty document list leaves
                ' only the report row; an empty technician list still registers activities.
                For Each l_obj_documento As Object In p_arr_documentos
                    ' A non-numeric entry makes CInt throw, which ends in the Catch and returns
                    ' its message.
                    Dim l_int_id_documento As Integer = CInt(l_obj_documento)
                    For Each l_int_id_tecnico As Integer In l_lst_tecnicos
                        ' After the first error the inner loop does nothing for the remaining
                        ' documents, and the check below also skips their activities.
                        If l_str_resultado <> "" Then Exit For
                        Dim l_obj_programacion As New ort_programacion(m_int_usuario)
                        With l_obj_programacion
                            .a_int_id_tipoProgramacion = samm_logica.Programacion.c_int_tipoReporteTecnico
                            .a_int_id_documento_ot = l_int_id_documento
                            .a_int_id_usuario = l_int_id_tecnico
                            .a_dat_desde_fh = p_dat_inicio
                            ' End time is start plus the duration in hours, fractions included: a
                            ' duration of 1.5 ends 90 minutes after the start.
                            .a_dat_hasta_fh = p_dat_inicio.AddHours(p_dbl_duracion)
                            .a_dbl_duracion = p_dbl_duracion
                            .a_str_comentario = p_str_comentario
                            .a_int_id_reporteTecnico = l_obj_reporte.a_int_id
                        End With
                        l_str_resultado &= l_obj_programacion.f_strInsertar(m_str_licencia, m_str_eid, l_trn)
                    Next
                    ' Only positive document ids get their activities registered; 0 or negative
                    ' ids still receive programaciones.
                    If l_int_id_documento > 0 AndAlso l_str_resultado = "" Then
                        l_str_resultado &= f_str_registrarActividades(l_cnn, l_trn, l_int_id_documento, l_dic_actividades)
                    End If
                Next

                ' Any non-empty result undoes all writes and returns the accumulated error text
                ' unchanged.
                If l_str_resultado <> "" Then
                    l_trn.Rollback()
                    Return l_str_resultado
                End If
                l_trn.Commit()
                ' For example a report stored with id 57 answers "ok|57".
                Return respuesta.ok.ToString() & "|" & l_obj_reporte.a_int_id
            End Using
        Catch ex As Exception
            ' Any exception, such as a failed conversion or a database error, comes back as its
            ' message text, so callers tell success apart by the "ok|" prefix.
            Return ex.Message
        End Try
    End Function

    ''' <summary>Suma una ejecución al ítem de cada actividad en el documento, o crea el ítem con una.</summary>
    Private Function f_str_registrarActividades(p_cnn As DbConnection, p_trn As DbTransaction, p_int_id_documento As Integer, p_dic_actividades As Dictionary(Of Integer, String)) As String
        Dim l_str_resultado As String = ""
        For Each l_par_actividad As KeyValuePair(Of Integer, String) In p_dic_actividades
            ' Lowest-id active item of this document with the activity's catalog id; only that one
            ' is counted when several exist.
            Dim l_dtt_item As DataTable = registro.f_dtt_ejecutar(p_cnn, p_trn,
                "select top 1 id from [doc_itemDocumento] where active = 1 and id_documento = @documento and id_catalogo = @catalogo order by id",
                "@documento", p_int_id_documento, "@catalogo", l_par_actividad.Key)
            If l_dtt_item.Rows.Count > 0 Then
                ' ifnull treats a missing count as 0: an item at 2 becomes 3, one with null
                ' becomes 1.
                registro.f_dtt_ejecutar(p_cnn, p_trn, "update [doc_itemDocumento] set cantidadEjecutado = ifnull(cantidadEjecutado, 0) + 1 where id = @id",
                                 "@id", l_dtt_item.Rows(0)("id"))
            Else
                ' New items take the activity name found during the lookup as their text and start
                ' at one execution.
                Dim l_obj_item As New doc_itemDocumento(m_int_usuario)
                l_obj_item.a_int_id_documento = p_int_id_documento
                l_obj_item.a_int_id_catalogo = l_par_actividad.Key
                l_obj_item.a_str_itemDocumento = l_par_actividad.Value
                l_obj_item.a_dbl_cantidadEjecutado = 1
                l_str_resultado &= l_obj_item.f_strInsertar(m_str_licencia, m_str_eid, p_trn)
            End If
        Next
        Return l_str_resultado
    End Function

End Class
