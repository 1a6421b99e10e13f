' Parámetros generales de la aplicación (gen_config).
Public NotInheritable Class Aplicacion

    ''' <summary>Valor del parámetro p_str_config del módulo para la empresa; "" cuando no existe.</summary>
    Public Shared Function f_str_parametroGeneral(p_str_config As String, p_str_modulo As String, p_str_eid As String) As String
        Dim l_dtt As DataTable = f_dtt_consultar("select top 1 valor from [gen_config] where active = 1 and config = @config and modulo = @modulo and eid = @eid order by id",
                                                 "@config", p_str_config, "@modulo", p_str_modulo, "@eid", p_str_eid)
        If l_dtt.Rows.Count = 0 OrElse IsDBNull(l_dtt.Rows(0)("valor")) Then Return ""
        Return CStr(l_dtt.Rows(0)("valor"))
    End Function

End Class
