' Definiciones de reportes (rep_reporte).
Namespace samm_logica

    Public NotInheritable Class RFI

        ''' <summary>Id de la definición de reporte activa con esa ruta (p.ej. "formatos/reporteTecnico") en la empresa; 0 si no hay.</summary>
        Public Shared Function f_int_idReporteXRDL(p_str_ruta As String, p_str_eid As String) As Integer
            Using l_cnn As DbConnection = registro.f_cnn_conexion()
                Using l_cmd As DbCommand = l_cnn.CreateCommand()
                    ' An empty company id makes the second condition true for every row, so the
                    ' lookup then spans all companies; ordering by id returns the oldest matching
                    ' active definition.
                    l_cmd.CommandText = "select top 1 id from [rep_reporte] where active = 1 and ruta = @ruta and (@eid = '' or eid = @eid) order by id"
                    Dim l_par As DbParameter = l_cmd.CreateParameter()
                    l_par.ParameterName = "@ruta"
                    l_par.Value = p_str_ruta
                    l_cmd.Parameters.Add(l_par)
                    l_par = l_cmd.CreateParameter()
                    l_par.ParameterName = "@eid"
                    ' A null company id is turned into "" so it behaves like the empty case
                    ' instead of binding a null.
                    l_par.Value = If(p_str_eid, "")
                    l_cmd.Parameters.Add(l_par)
                    Dim l_obj_id As Object = l_cmd.ExecuteScalar()
                    ' ExecuteScalar gives Nothing when no row matches and DBNull when the id
                    ' itself is null; both become 0.
                    Return If(l_obj_id Is Nothing OrElse IsDBNull(l_obj_id), 0, CInt(l_obj_id))
                End Using
            End Using
        End Function

    End Class

End Namespace
