' Stand-in for SQL Server: an ADO.NET provider that runs the application's T-SQL on SQLite
' (Mono.Data.Sqlite), rewriting only what SQLite lacks. Registered in Web.config as "SqlServerStub".

Public NotInheritable Class SqlServerStub
    Inherits DbProviderFactory

    Public Shared ReadOnly Instance As New SqlServerStub()

    Public Overrides Function CreateConnection() As DbConnection
        Return New Conexion()
    End Function

    Public Overrides Function CreateParameter() As DbParameter
        Return New SqliteParameter()
    End Function

    ''' <summary>Rewrites T-SQL to SQLite: TOP n, string +, cast as varchar, a number joined to a keyword (4and), getdate, isnull, SCOPE_IDENTITY.</summary>
    Public Shared Function f_str_traducir(p_str_sql As String) As String
        Dim l_str As String = p_str_sql
        ' Only a TOP right after the leading select or select distinct becomes a trailing limit,
        ' so a TOP in a subquery or a later statement reaches SQLite as is, whereas SQL Server
        ' accepts it there.
        Dim l_mat As Match = Regex.Match(l_str, "^(\s*select\s+(distinct\s+)?)top\s+(\d+)\s+", RegexOptions.IgnoreCase)
        If l_mat.Success Then l_str = l_mat.Groups(1).Value & l_str.Substring(l_mat.Length) & " limit " & l_mat.Groups(3).Value
        l_str = Regex.Replace(l_str, "as\s+n?varchar\s*\(\s*(max|\d+)\s*\)", "as text", RegexOptions.IgnoreCase)
        ' A + becomes || only next to a string literal or a cast, so two columns joined with + are
        ' added as numbers by SQLite, whereas SQL Server concatenates strings.
        l_str = Regex.Replace(l_str, "\+(?=\s*('|cast\s*\())|(?<='\s*)\+", "||", RegexOptions.IgnoreCase)
        l_str = Regex.Replace(l_str, "\bgetdate\s*\(\s*\)", "datetime('now','localtime')", RegexOptions.IgnoreCase)
        l_str = Regex.Replace(l_str, "(?<=[=<>(,\s]\d+)(?=[A-Za-z])", " ")
        l_str = Regex.Replace(l_str, "\bisnull\s*\(", "ifnull(", RegexOptions.IgnoreCase)
        Return Regex.Replace(l_str, "\bscope_identity\s*\(\s*\)", "last_insert_rowid()", RegexOptions.IgnoreCase)
    End Function

    Private Class Conexion
        Inherits DbConnection
        Friend ReadOnly m_cnn As New SqliteConnection()

        Public Overrides Property ConnectionString As String
            Get
                Return m_cnn.ConnectionString
            End Get
            Set(value As String)
                m_cnn.ConnectionString = value
            End Set
        End Property
        Public Overrides ReadOnly Property Database As String
            Get
                Return m_cnn.Database
            End Get
        End Property
        Public Overrides ReadOnly Property DataSource As String
            Get
                Return m_cnn.DataSource
            End Get
        End Property
        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return m_cnn.ServerVersion
            End Get
        End Property
        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return m_cnn.State
            End Get
        End Property
        Public Overrides Sub ChangeDatabase(databaseName As String)
            m_cnn.ChangeDatabase(databaseName)
        End Sub
        Public Overrides Sub Open()
            m_cnn.Open()
        End Sub
        Public Overrides Sub Close()
            m_cnn.Close()
        End Sub
        Public Overrides Function GetSchema(collectionName As String, restrictionValues() As String) As DataTable
            Return m_cnn.GetSchema(collectionName, restrictionValues)
        End Function
        ''' <summary>
        ''' The requested isolation level is ignored, unlike SqlConnection, which applies it.
        ''' </summary>
        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return New Transaccion(Me, m_cnn.BeginTransaction())
        End Function
        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New Comando(Me)
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_cnn.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Private Class Transaccion
        Inherits DbTransaction
        Private ReadOnly m_cnx As Conexion
        Friend ReadOnly m_trn As SqliteTransaction

        Public Sub New(p_cnx As Conexion, p_trn As SqliteTransaction)
            m_cnx = p_cnx
            m_trn = p_trn
        End Sub
        Protected Overrides ReadOnly Property DbConnection As DbConnection
            Get
                Return m_cnx
            End Get
        End Property
        Public Overrides ReadOnly Property IsolationLevel As IsolationLevel
            Get
                Return m_trn.IsolationLevel
            End Get
        End Property
        Public Overrides Sub Commit()
            m_trn.Commit()
        End Sub
        Public Overrides Sub Rollback()
            m_trn.Rollback()
        End Sub
    End Class

    Private Class Comando
        Inherits DbCommand
        Private m_cnx As Conexion
        Private m_trn As Transaccion
        Private ReadOnly m_cmd As New SqliteCommand()

        Public Sub New(p_cnx As Conexion)
            m_cnx = p_cnx
        End Sub
        Public Overrides Property CommandText As String
        Public Overrides Property CommandTimeout As Integer
            Get
                Return m_cmd.CommandTimeout
            End Get
            Set(value As Integer)
                m_cmd.CommandTimeout = value
            End Set
        End Property
        Public Overrides Property CommandType As CommandType
            Get
                Return m_cmd.CommandType
            End Get
            Set(value As CommandType)
                m_cmd.CommandType = value
            End Set
        End Property
        Public Overrides Property UpdatedRowSource As UpdateRowSource
            Get
                Return m_cmd.UpdatedRowSource
            End Get
            Set(value As UpdateRowSource)
                m_cmd.UpdatedRowSource = value
            End Set
        End Property
        Public Overrides Property DesignTimeVisible As Boolean
        Protected Overrides Property DbConnection As DbConnection
            Get
                Return m_cnx
            End Get
            Set(value As DbConnection)
                m_cnx = DirectCast(value, Conexion)
            End Set
        End Property
        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return m_trn
            End Get
            Set(value As DbTransaction)
                m_trn = DirectCast(value, Transaccion)
            End Set
        End Property
        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return m_cmd.Parameters
            End Get
        End Property
        Public Overrides Sub Cancel()
            m_cmd.Cancel()
        End Sub
        ''' <summary>
        ''' This does nothing, whereas SqlCommand.Prepare prepares the statement on the server.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub
        Protected Overrides Function CreateDbParameter() As DbParameter
            Return m_cmd.CreateParameter()
        End Function
        Private Function f_cmd_preparar() As SqliteCommand
            m_cmd.Connection = m_cnx.m_cnn
            m_cmd.Transaction = If(m_trn Is Nothing, Nothing, m_trn.m_trn)
            m_cmd.CommandText = f_str_traducir(CommandText)
            Return m_cmd
        End Function
        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return f_cmd_preparar().ExecuteReader(behavior)
        End Function
        Public Overrides Function ExecuteNonQuery() As Integer
            Return f_cmd_preparar().ExecuteNonQuery()
        End Function
        Public Overrides Function ExecuteScalar() As Object
            Return f_cmd_preparar().ExecuteScalar()
        End Function
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then m_cmd.Dispose()
            MyBase.Dispose(disposing)
        End Sub
    End Class
End Class
