' Estados de los documentos.
Public NotInheritable Class Documento

    ''' <summary>False cuando el estado del documento lo cierra (doc_estadoTipoDocumento.cierraDocumento).</summary>
    Public Shared Function f_bln_puedeEditar(p_obj_documento As doc_documento) As Boolean
        Dim l_dtt As DataTable = f_dtt_consultar("select doc_estadoTipoDocumento_cierraDocumento as cierra from [view_doc_documento] where id = @id",
                                                 "@id", p_obj_documento.a_int_id)
        If l_dtt.Rows.Count = 0 OrElse IsDBNull(l_dtt.Rows(0)("cierra")) Then Return True
        Return Not CBool(l_dtt.Rows(0)("cierra"))
    End Function

    ''' <summary>Id del estado activo con ese código (p.ej. "NUE") en la empresa; p_int_defecto cuando no hay.</summary>
    Public Shared Function f_int_estadoDocumento(p_str_codigo As String, p_int_defecto As Integer, p_str_eid As String) As Integer
        Dim l_dtt As DataTable = f_dtt_consultar("select top 1 id from [doc_estadoTipoDocumento] where active = 1 and codigo = @codigo and (@eid = '' or eid = @eid) order by id",
                                                 "@codigo", p_str_codigo, "@eid", If(p_str_eid, ""))
        If l_dtt.Rows.Count = 0 Then Return p_int_defecto
        Return CInt(l_dtt.Rows(0)("id"))
    End Function

End Class
