' SQL con parámetros sobre la conexión "samm" de la capa de datos.
Friend Module consultas

    Friend Function f_dtt_consultar(p_str_sql As String, ParamArray p_arr_parametros() As Object) As DataTable
        Using l_cnn As DbConnection = registro.f_cnn_conexion()
            Return registro.f_dtt_ejecutar(l_cnn, Nothing, p_str_sql, p_arr_parametros)
        End Using
    End Function

End Module
