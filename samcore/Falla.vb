' Fallas registradas en un reporte técnico (ort_programacion_falla).

Public Interface IFalla
    Function f_str_guardarFallasReporteTecnico(p_dtt_fallas As DataTable, p_obj_programacion As ort_programacion) As String
End Interface

Public NotInheritable Class FabricaFalla
    ''' <summary>
    ''' Only the company id reaches the instance; it is written into every inserted row.
    ''' </summary>
    Public Shared Function obtenerFalla(p_int_usuario As Integer, p_str_eid As String, p_str_licencia As String) As IFalla
        Return New Falla(p_str_eid)
    End Function
End Class

Friend Class Falla
    Implements IFalla

    Private ReadOnly m_str_eid As String

    Friend Sub New(p_str_eid As String)
        m_str_eid = p_str_eid
    End Sub

    ''' <summary>
    ''' Por cada fila (id_falla, ids_causas y ids_efectos: ids separados por comas) guarda la falla para
    ''' la programación y su reporte, y una fila más por cada causa y cada efecto (0 en los otros).
    ''' Devuelve "" o el error.
    ''' </summary>
    Public Function f_str_guardarFallasReporteTecnico(p_dtt_fallas As DataTable, p_obj_programacion As ort_programacion) As String Implements IFalla.f_str_guardarFallasReporteTecnico
        Try
            Using l_cnn As DbConnection = registro.f_cnn_conexion()
                ' All rows of the table are written in this one transaction and committed together
                ' at the end; an exception skips the commit and its message is returned.
                Dim l_trn As DbTransaction = l_cnn.BeginTransaction()
                For Each l_drw As DataRow In p_dtt_fallas.Rows
                    Dim l_int_id_falla As Integer = CInt(l_drw("id_falla"))
                    ' Base row for the fault with causa and efecto both 0, written even when both
                    ' lists are empty.
                    s_insertar(l_cnn, l_trn, p_obj_programacion, l_int_id_falla, 0, 0)
                    ' ToString turns a null cell into "" and empty pieces are skipped, so "" or
                    ' "3,,4" are accepted; e.g. id_falla 9 with causes "3,4" and effects "7" gives
                    ' four rows: (9,0,0), (9,3,0), (9,4,0), (9,0,7).
                    For Each l_str_causa As String In l_drw("ids_causas").ToString().Split(","c)
                        If l_str_causa <> "" Then s_insertar(l_cnn, l_trn, p_obj_programacion, l_int_id_falla, CInt(l_str_causa), 0)
                    Next
                    For Each l_str_efecto As String In l_drw("ids_efectos").ToString().Split(","c)
                        If l_str_efecto <> "" Then s_insertar(l_cnn, l_trn, p_obj_programacion, l_int_id_falla, 0, CInt(l_str_efecto))
                    Next
                Next
                l_trn.Commit()
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    Private Sub s_insertar(p_cnn As DbConnection, p_trn As DbTransaction, p_obj_programacion As ort_programacion, p_int_id_falla As Integer,
                           p_int_id_falla_causa As Integer, p_int_id_falla_efecto As Integer)
        ' The programacion's id, report id and work-order document id are copied as given, so they
        ' need to be set before this call.
        registro.f_dtt_ejecutar(p_cnn, p_trn,
            "insert into [ort_programacion_falla] (eid, id_programacion, id_reporteTecnico, [id_documento.ot], id_falla, id_falla_causa, id_falla_efecto) " &
            "values (@eid, @programacion, @reporte, @ot, @falla, @causa, @efecto)",
            "@eid", m_str_eid, "@programacion", p_obj_programacion.a_int_id, "@reporte", p_obj_programacion.a_int_id_reporteTecnico,
            "@ot", p_obj_programacion.a_int_id_documento_ot, "@falla", p_int_id_falla, "@causa", p_int_id_falla_causa, "@efecto", p_int_id_falla_efecto)
    End Sub

End Class
