' Capa web del sitio: usuario y empresa de la sesión, textos de recursos globales, preferencias
' por usuario, base de los formularios y serialización de tablas a JSON.

Public Module web

    Public Function f_int_usuarioActual() As Integer
        ' With no id_usuario in the session the value is Nothing, and CInt turns Nothing into 0,
        ' so callers get user 0 rather than an exception.
        Return CInt(HttpContext.Current.Session("id_usuario"))
    End Function

    Public Function f_str_empresaActual(Optional p_str_tabla As String = "") As String
        ' A missing eid becomes an empty string through Convert.ToString, and p_str_tabla plays no
        ' part in the result, so this returns the same as f_str_empresaUsuario.
        Return Convert.ToString(HttpContext.Current.Session("eid"))
    End Function

    Public Function f_str_empresaUsuario() As String
        Return Convert.ToString(HttpContext.Current.Session("eid"))
    End Function

    Public Function f_str_rolActual() As String
        Return Convert.ToString(HttpContext.Current.Session("id_rol"))
    End Function

    Public Function f_int_proveedorAutenticado() As Integer
        Return CInt(HttpContext.Current.Session("id_tercero_proveedor"))
    End Function

    Public Function f_str_licencia(p_bol_web As Boolean) As String
        Return ConfigurationManager.AppSettings("licencia")
    End Function

    Public Function f_str_textoDesdeArchivoRecurso(p_str_archivo As String, p_str_clave As String) As String
        ' A null resource value comes back as an empty string through Convert.ToString, so callers
        ' can concatenate the result without checking it.
        Return Convert.ToString(HttpContext.GetGlobalResourceObject(p_str_archivo, p_str_clave))
    End Function

    Public Function f_str_sitioWeb() As String
        Dim l_req As HttpRequest = HttpContext.Current.Request
        Return l_req.Url.GetLeftPart(UriPartial.Authority) & l_req.ApplicationPath.TrimEnd("/"c)
    End Function

    Public Function f_str_leerPreferencia(p_str_llave As String) As String
        ' The dictionary is read from seg_preferencia on the first call of a session and then kept
        ' in Session; s_guardarPreferencia only writes to the table, so later reads return what
        ' was loaded the first time.
        Dim l_dic As Dictionary(Of String, String) = HttpContext.Current.Session("preferencias")
        If l_dic Is Nothing Then
            l_dic = New Dictionary(Of String, String)
            Using l_cnn As DbConnection = capadatos.samm_datos.registro.f_cnn_conexion()
                For Each l_drw As DataRow In capadatos.samm_datos.registro.f_dtt_ejecutar(l_cnn, Nothing, "select llave, valor from seg_preferencia where active = 1 and id_usuario = @id_usuario",
                                                                     "@id_usuario", f_int_usuarioActual()).Rows
                    ' Assigning through the indexer does not throw on a repeated llave; the last
                    ' row read for that key wins.
                    l_dic(Convert.ToString(l_drw("llave"))) = Convert.ToString(l_drw("valor"))
                Next
            End Using
            HttpContext.Current.Session("preferencias") = l_dic
        End If
        If l_dic.ContainsKey(p_str_llave) Then Return l_dic(p_str_llave)
        ' An unknown key gives an empty string, never Nothing.
        Return ""
    End Function

    Public Sub s_guardarPreferencia(p_str_llave As String, p_str_valor As String)
        Using l_cnn As DbConnection = capadatos.samm_datos.registro.f_cnn_conexion()
            ' The delete has no active filter, so every earlier row of this user and key goes
            ' before the one new row is inserted; both statements travel in one command text.
            capadatos.samm_datos.registro.f_dtt_ejecutar(l_cnn, Nothing, "delete from seg_preferencia where id_usuario = @id_usuario and llave = @llave; " &
                                    "insert into seg_preferencia (eid, id_usuario, llave, valor) values (@eid, @id_usuario, @llave, @valor)",
                                    "@eid", f_str_empresaActual(), "@id_usuario", f_int_usuarioActual(), "@llave", p_str_llave, "@valor", p_str_valor)
        End Using
    End Sub

    Public Function f_str_MensajeCruceProgramacion(p_int_codigo As Integer) As String
        ' A code of 0 or less gives an empty string, so callers can append the result to an HTML
        ' list unconditionally; any positive code, for example 3, gives one <li> item with the
        ' cruceProgramacion text.
        If p_int_codigo <= 0 Then Return ""
        Return "<li>" & f_str_textoDesdeArchivoRecurso("res_mensajes", "cruceProgramacion") & "</li>"
    End Function

End Module

''' <summary>Base de los formularios del sitio.</summary>
Public Class FormularioASPX
    Inherits System.Web.UI.Page

    ' Sin sangría: Mono sangra lo escrito dentro de las tablas, y un área de texto devolvería esos tabuladores en su valor.
    Protected Overrides Function CreateHtmlTextWriter(tw As IO.TextWriter) As UI.HtmlTextWriter
        Return New UI.HtmlTextWriter(tw, "")
    End Function
End Class

''' <summary>Filas de una tabla como arreglo JSON de objetos columna → valor.</summary>
Public Class Serializar

    ''' <summary>
    ''' An empty table gives "[]"; columns keep the table's order within each object.
    ''' </summary>
    Public Function Serialize(p_dtt As DataTable) As String
        Dim l_lst As New List(Of Dictionary(Of String, Object))
        For Each l_drw As DataRow In p_dtt.Rows
            Dim l_dic As New Dictionary(Of String, Object)
            For Each l_col As DataColumn In p_dtt.Columns
                ' DBNull is replaced by Nothing so the serializer writes JSON null; for example, a
                ' row with id 5 and a null name becomes {"id":5,"name":null}.
                l_dic(l_col.ColumnName) = If(IsDBNull(l_drw(l_col)), Nothing, l_drw(l_col))
            Next
            l_lst.Add(l_dic)
        Next
        ' JavaScriptSerializer writes DateTime values as "\/Date(milliseconds)\/" and throws
        ' InvalidOperationException when the output exceeds its default MaxJsonLength.
        Return New JavaScriptSerializer().Serialize(l_lst)
    End Function

End Class

Namespace Resources

    ''' <summary>Acceso tipado al recurso global res_controles.</summary>
    Public Class res_controles

        Public Shared ReadOnly Property seleccioneLista As String
            Get
                ' Each read does a new resource lookup; a missing key yields an empty string
                ' through f_str_textoDesdeArchivoRecurso.
                Return f_str_textoDesdeArchivoRecurso("res_controles", "seleccioneLista")
            End Get
        End Property

    End Class

End Namespace
