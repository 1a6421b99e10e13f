' Tiempos de las actividades de un reporte técnico.
Public NotInheritable Class Reporte

    ''' <summary>
    ''' Guarda cada fila de p_dtt_tiempos (id_catalogoActividad, cantidad en horas, hasta_h) como una
    ''' programación hija de p_obj_programacion (id_programacion), encadenada desde p_dat_inicio.
    ''' p_bol_reemplazar no tiene efecto aquí. Devuelve "" o los errores.
    ''' </summary>
    Public Shared Function f_str_guardarTiempos(p_obj_programacion As ort_programacion, p_dtt_tiempos As DataTable, p_dat_inicio As Date,
                                                p_int_usuario As Integer, p_str_eid As String, p_str_licencia As String, p_bol_reemplazar As Boolean) As String
        Try
            Dim l_str_resultado As String = ""
            Using l_cnn As DbConnection = registro.f_cnn_conexion()
                ' One transaction covers every row, so the child schedules are saved together or
                ' not at all.
                Dim l_trn As DbTransaction = l_cnn.BeginTransaction()
                ' Each activity starts where the previous one ended. The first starts at
                ' p_dat_inicio and each later one at the prior row's hasta_h. For example, start
                ' 08:00 with hasta_h values 09:30 and 11:00 gives 08:00–09:30 and 09:30–11:00.
                Dim l_dat_desde As Date = p_dat_inicio
                For Each l_drw As DataRow In p_dtt_tiempos.Rows
                    Dim l_obj_tiempo As New ort_programacion(p_int_usuario)
                    l_obj_tiempo.a_int_id_programacion = p_obj_programacion.a_int_id
                    l_obj_tiempo.a_int_id_tipoProgramacion = p_obj_programacion.a_int_id_tipoProgramacion
                    l_obj_tiempo.a_int_id_documento_ot = p_obj_programacion.a_int_id_documento_ot
                    l_obj_tiempo.a_int_id_usuario = p_obj_programacion.a_int_id_usuario
                    l_obj_tiempo.a_int_id_catalogo_actividad = CInt(l_drw("id_catalogoActividad"))
                    ' The duration comes from cantidad, while the end comes separately from
                    ' hasta_h.
                    l_obj_tiempo.a_dbl_duracion = CDbl(l_drw("cantidad"))
                    l_obj_tiempo.a_dat_desde_fh = l_dat_desde
                    l_obj_tiempo.a_dat_hasta_fh = CDate(l_drw("hasta_h"))
                    ' Each insert's error text is appended, so an empty total means no insert
                    ' reported an error.
                    l_str_resultado &= l_obj_tiempo.f_strInsertar(p_str_licencia, p_str_eid, l_trn)
                    l_dat_desde = l_obj_tiempo.a_dat_hasta_fh
                Next
                ' If any row reported an error, the rollback also discards the rows inserted
                ' before it.
                If l_str_resultado = "" Then l_trn.Commit() Else l_trn.Rollback()
            End Using
            Return l_str_resultado
        Catch ex As Exception
            ' Any exception, including a failed conversion of a row's field, is returned as its
            ' message rather than thrown.
            Return ex.Message
        End Try
    End Function

End Class
