' SQL con parámetros sobre la conexión "samm" de la capa de datos.
Friend Module consultas

    Friend Function f_dtt_consultarEn(p_cnn As DbConnection, p_trn As DbTransaction, p_str_sql As String, ParamArray p_arr_parametros() As Object) As DataTable
        Using l_cmd As DbCommand = f_cmd_comando(p_cnn, p_trn, p_str_sql, p_arr_parametros)
            Using l_rdr As DbDataReader = l_cmd.ExecuteReader()
                Return f_dtt_cargar(l_rdr)
            End Using
        End Using
    End Function

    Friend Function f_int_ejecutarEn(p_cnn As DbConnection, p_trn As DbTransaction, p_str_sql As String, ParamArray p_arr_parametros() As Object) As Integer
        Using l_cmd As DbCommand = f_cmd_comando(p_cnn, p_trn, p_str_sql, p_arr_parametros)
            Return l_cmd.ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Las filas del lector sin las restricciones que DataTable.Load copia de las tablas base (NOT NULL,
    ''' claves), que no valen para columnas de un LEFT JOIN o de una unión.
    ''' </summary>
    Private Function f_dtt_cargar(p_rdr As DbDataReader) As DataTable
        Dim l_dts As New DataSet() With {.EnforceConstraints = False}
        Dim l_dtt As DataTable = l_dts.Tables.Add()
        l_dtt.Load(p_rdr)
        l_dtt.PrimaryKey = Nothing
        l_dtt.Constraints.Clear()
        For Each l_col As DataColumn In l_dtt.Columns
            l_col.AllowDBNull = True
            l_col.ReadOnly = False
        Next
        l_dts.Tables.Remove(l_dtt)
        Return l_dtt
    End Function

    Private Function f_cmd_comando(p_cnn As DbConnection, p_trn As DbTransaction, p_str_sql As String, p_arr_parametros() As Object) As DbCommand
        Dim l_cmd As DbCommand = p_cnn.CreateCommand()
        l_cmd.CommandText = p_str_sql
        l_cmd.Transaction = p_trn
        For i As Integer = 0 To p_arr_parametros.Length - 2 Step 2
            Dim l_par As DbParameter = l_cmd.CreateParameter()
            l_par.ParameterName = CStr(p_arr_parametros(i))
            l_par.Value = If(p_arr_parametros(i + 1), DBNull.Value)
            l_cmd.Parameters.Add(l_par)
        Next
        Return l_cmd
    End Function

End Module
