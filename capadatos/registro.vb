Namespace samm_datos

    ''' <summary>
    ''' Base de cada registro: carga, inserta y actualiza las columnas de su tabla que tienen una
    ''' propiedad a_int_/a_str_/a_dbl_/a_dat_/a_bol_ con el nombre de la columna ("." como "_").
    ''' </summary>
    <Serializable>
    Public MustInherit Class registro
        ''' <summary>
        ''' Filled from the id column on load and by SCOPE_IDENTITY on insert; f_strActualizar and
        ''' f_strActivar target the row with this id.
        ''' </summary>
        Public Property a_int_id As Integer
        ''' <summary>
        ''' Set once by the derived class and used in brackets by every statement, which keeps a dot
        ''' inside a name as one identifier.
        ''' </summary>
        Private ReadOnly m_str_tabla As String
        ' Columnas que se cargaron nulas, con el valor que su propiedad tenía entonces: si el programa no lo cambia, se guardan nulas.
        Private ReadOnly m_dic_nulos As New Dictionary(Of String, Object)

        ''' <summary>
        ''' Stores only the table name, leaving a_int_id at 0, every property at its default and
        ''' m_dic_nulos empty.
        ''' </summary>
        Protected Sub New(p_str_tabla As String, p_int_usuario As Integer)
            m_str_tabla = p_str_tabla
        End Sub

        Protected Sub New(p_str_tabla As String, p_int_id As Integer, p_int_usuario As Integer)
            Me.New(p_str_tabla, p_int_usuario)
            ' Opens its own connection, so a load never joins a caller's transaction.
            Using l_cnn As DbConnection = f_cnn_conexion()
                Dim l_dtt As DataTable = f_dtt_ejecutar(l_cnn, Nothing, "select * from [" & m_str_tabla & "] where id = @id", "@id", p_int_id)
                ' No row: return with defaults, a_int_id still 0.
                If l_dtt.Rows.Count = 0 Then Return
                For Each l_col As DataColumn In l_dtt.Columns
                    Dim l_pro As PropertyInfo = f_pro_propiedad(l_col.ColumnName)
                    ' Columns with no matching property are skipped, both here and when saving.
                    If l_pro Is Nothing Then Continue For
                    If IsDBNull(l_dtt.Rows(0)(l_col)) Then
                        m_dic_nulos(l_col.ColumnName) = l_pro.GetValue(Me)
                    Else
                        ' Converts to the property type, or to the type inside a Nullable; for
                        ' example a decimal 12.5 becomes Double 12.5 for an a_dbl_ property.
                        l_pro.SetValue(Me, Convert.ChangeType(l_dtt.Rows(0)(l_col), If(Nullable.GetUnderlyingType(l_pro.PropertyType), l_pro.PropertyType)))
                    End If
                Next
            End Using
        End Sub

        ''' <summary>
        ''' Returns an open connection that the caller owns and must dispose; the provider comes
        ''' from the providerName of the samm connection string.
        ''' </summary>
        Public Shared Function f_cnn_conexion() As DbConnection
            Dim l_cfg As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("samm")
            Dim l_cnn As DbConnection = DbProviderFactories.GetFactory(l_cfg.ProviderName).CreateConnection()
            l_cnn.ConnectionString = l_cfg.ConnectionString
            l_cnn.Open()
            Return l_cnn
        End Function

        ''' <summary>Ejecuta sql con parámetros dados como pares nombre, valor.</summary>
        Public Shared Function f_dtt_ejecutar(p_cnn As DbConnection, p_trn As DbTransaction, p_str_sql As String, ParamArray p_arr_parametros() As Object) As DataTable
            Using l_cmd As DbCommand = p_cnn.CreateCommand()
                l_cmd.CommandText = p_str_sql
                l_cmd.Transaction = p_trn
                ' Walks name, value pairs: ("@a", 1, "@b", Nothing) gives @a = 1 and @b = DBNull;
                ' an odd trailing element is ignored.
                For i As Integer = 0 To p_arr_parametros.Length - 2 Step 2
                    Dim l_par As DbParameter = l_cmd.CreateParameter()
                    l_par.ParameterName = p_arr_parametros(i)
                    l_par.Value = If(p_arr_parametros(i + 1), DBNull.Value)
                    l_cmd.Parameters.Add(l_par)
                Next
                Dim l_dtt As New DataTable()
                ' Como un DataAdapter.Fill: sin las restricciones de las tablas de origen.
                Using l_rdr As DbDataReader = l_cmd.ExecuteReader()
                    ' A statement without a result set, such as an update, gives FieldCount 0, an
                    ' empty buffer and an empty table.
                    For i As Integer = 0 To l_rdr.FieldCount - 1
                        l_dtt.Columns.Add(l_rdr.GetName(i), l_rdr.GetFieldType(i))
                    Next
                    ' One buffer serves every row; Rows.Add copies its values into a new row.
                    Dim l_arr_valores(l_rdr.FieldCount - 1) As Object
                    While l_rdr.Read()
                        l_rdr.GetValues(l_arr_valores)
                        l_dtt.Rows.Add(l_arr_valores)
                    End While
                End Using
                Return l_dtt
            End Using
        End Function

        Public Shared Function f_dtt_consultar(p_str_tabla As String, filtro As String, orden As String, campos As String, eid As String) As DataTable
            ' Example: table "equ_equipo", campos "", eid "E1", filtro "" and orden "id" give
            ' select * from [view_equ_equipo] where eid = @eid and (1=1) order by id.
            Dim l_str_sql As String = "select " & If(String.IsNullOrEmpty(campos), "*", campos) & " from [view_" & p_str_tabla & "] where "
            If Not String.IsNullOrEmpty(eid) Then l_str_sql &= "eid = @eid and "
            l_str_sql &= "(" & If(String.IsNullOrEmpty(filtro), "1=1", filtro) & ")"
            If Not String.IsNullOrEmpty(orden) Then l_str_sql &= " order by " & orden
            Using l_cnn As DbConnection = f_cnn_conexion()
                ' @eid is passed even when the text does not use it.
                Return f_dtt_ejecutar(l_cnn, Nothing, l_str_sql, "@eid", eid)
            End Using
        End Function

        Private Function f_pro_propiedad(p_str_columna As String) As PropertyInfo
            ' Column id_catalogo finds a_int_id_catalogo; column catalogo.actividad looks for
            ' catalogo_actividad. Prefixes are tried in order and case is ignored, so if both
            ' a_int_x and a_str_x exist the int one wins.
            Dim l_str_nombre As String = p_str_columna.Replace(".", "_")
            For Each l_str_prefijo As String In {"a_int_", "a_str_", "a_dbl_", "a_dat_", "a_bol_"}
                Dim l_pro As PropertyInfo = Me.GetType().GetProperty(l_str_prefijo & l_str_nombre, BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
                If l_pro IsNot Nothing Then Return l_pro
            Next
            Return Nothing
        End Function

        ''' <summary>Pares @pN, valor de las columnas de la tabla que tienen propiedad, sin id.</summary>
        Private Function f_lst_valores(p_cnn As DbConnection, p_trn As DbTransaction, p_str_eid As String, ByRef p_lst_columnas As List(Of String)) As List(Of Object)
            Dim l_lst As New List(Of Object)
            p_lst_columnas = New List(Of String)
            ' where 1 = 0 returns no rows, only the table's columns, read on the same connection
            ' and transaction as the write that follows.
            For Each l_col As DataColumn In f_dtt_ejecutar(p_cnn, p_trn, "select * from [" & m_str_tabla & "] where 1 = 0").Columns
                Dim l_pro As PropertyInfo = f_pro_propiedad(l_col.ColumnName)
                Dim l_obj_valor As Object
                ' id is never written; eid takes p_str_eid only when it is not Nothing, which
                ' f_strInsertar passes and f_strActualizar does not, so an update treats eid like
                ' any other column.
                If l_col.ColumnName = "id" Then
                    Continue For
                ElseIf l_col.ColumnName = "eid" AndAlso p_str_eid IsNot Nothing Then
                    l_obj_valor = p_str_eid
                ElseIf l_pro Is Nothing Then
                    Continue For
                Else
                    l_obj_valor = l_pro.GetValue(Me)
                    ' Date.MinValue, the value of a date never set, is saved as null.
                    If TypeOf l_obj_valor Is Date AndAlso CDate(l_obj_valor) = Date.MinValue Then l_obj_valor = Nothing
                    If m_dic_nulos.ContainsKey(l_col.ColumnName) AndAlso Equals(m_dic_nulos(l_col.ColumnName), l_obj_valor) Then l_obj_valor = Nothing
                End If
                ' Names follow list position, so the first kept column gets @p1. Example: columns
                ' id, eid and id_equipo with eid "E1" and a_int_id_equipo 7 give columns eid,
                ' id_equipo and values @p1, "E1", @p2, 7.
                p_lst_columnas.Add(l_col.ColumnName)
                l_lst.Add("@p" & p_lst_columnas.Count)
                l_lst.Add(l_obj_valor)
            Next
            Return l_lst
        End Function

        ''' <summary>Corre p_sub con la conexión de la transacción, o con una propia; "" o el texto del error.</summary>
        Private Function f_str_enConexion(p_trn As DbTransaction, p_sub As Action(Of DbConnection)) As String
            Try
                ' With a transaction l_cnn is Nothing, so the Using disposes nothing and the
                ' transaction's connection stays open for the caller.
                Using l_cnn As DbConnection = If(p_trn Is Nothing, f_cnn_conexion(), Nothing)
                    p_sub(If(l_cnn, p_trn.Connection))
                End Using
                Return ""
            Catch ex As Exception
                ' Errors, a failed connection included, come back as text; "" means success, so
                ' callers check the string rather than catch.
                Return ex.Message
            End Try
        End Function

        Public Function f_strInsertar(licencia As String, eid As String, Optional transaction As DbTransaction = Nothing) As String
            Return f_str_enConexion(transaction,
                Sub(l_cnx)
                    Dim l_lst_columnas As List(Of String) = Nothing
                    Dim l_lst_valores As List(Of Object) = f_lst_valores(l_cnx, transaction, eid, l_lst_columnas)
                    ' Even positions of l_lst_valores hold the names @p1, @p2 and so on, so
                    ' columns eid and id_equipo give insert into [t] ([eid],[id_equipo]) values
                    ' (@p1,@p2); select SCOPE_IDENTITY().
                    Dim l_str_sql As String = "insert into [" & m_str_tabla & "] ([" & String.Join("],[", l_lst_columnas) & "]) values (" &
                        String.Join(",", l_lst_valores.Where(Function(v, i) i Mod 2 = 0)) & "); select SCOPE_IDENTITY()"
                    ' SCOPE_IDENTITY returns the identity of this insert in the same batch as a
                    ' decimal, which CInt turns into the new a_int_id.
                    a_int_id = CInt(f_dtt_ejecutar(l_cnx, transaction, l_str_sql, l_lst_valores.ToArray()).Rows(0)(0))
                End Sub)
        End Function

        Public Function f_strActualizar(Optional transaction As DbTransaction = Nothing) As String
            Return f_str_enConexion(transaction,
                Sub(l_cnx)
                    Dim l_lst_columnas As List(Of String) = Nothing
                    Dim l_lst_valores As List(Of Object) = f_lst_valores(l_cnx, transaction, Nothing, l_lst_columnas)
                    ' Set clauses reuse @p1, @p2 and so on by position, and @id is appended as the
                    ' last pair; rows affected are not checked, so an id with no row still returns
                    ' "".
                    Dim l_str_sql As String = "update [" & m_str_tabla & "] set " &
                        String.Join(",", l_lst_columnas.Select(Function(c, i) "[" & c & "] = @p" & (i + 1))) & " where id = @id"
                    l_lst_valores.Add("@id")
                    l_lst_valores.Add(a_int_id)
                    f_dtt_ejecutar(l_cnx, transaction, l_str_sql, l_lst_valores.ToArray())
                End Sub)
        End Function

        Public Function f_strActivar(Optional transaction As DbTransaction = Nothing) As String
            ' Looked up before any connection opens, with the same prefixes as any column.
            Dim l_pro As PropertyInfo = f_pro_propiedad("active")
            Return f_str_enConexion(transaction,
                Sub(l_cnx) f_dtt_ejecutar(l_cnx, transaction, "update [" & m_str_tabla & "] set active = @active where id = @id",
                                          "@active", If(l_pro Is Nothing, True, l_pro.GetValue(Me)), "@id", a_int_id))
        End Function
    End Class

End Namespace
