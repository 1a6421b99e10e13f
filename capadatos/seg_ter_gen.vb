' Usuarios, terceros, configuración y utilidades de consulta (seg_, ter_, gen_, gui_).
Namespace samm_datos

    <Serializable>
    Public Class seg_usuario
        Inherits registro
        ''' <summary>
        ''' Table name handed to every base constructor and to the shared query below, so renaming
        ''' the table means changing only this constant.
        ''' </summary>
        Private Const m_str_tabla As String = "seg_usuario"
        Public Property a_str_usuario As String
        Public Property a_str_nombre As String
        Public Property a_int_id_grupo As Integer
        ''' <summary>
        ''' With only an id, the record is built with -1 as the acting user; the two-argument
        ''' overload below passes a real user instead.
        ''' </summary>
        Public Sub New(id As Integer)
            MyBase.New(m_str_tabla, id, -1)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        ''' <summary>
        ''' Forwards the filter, order, column list and company id unchanged to the inherited
        ''' f_dtt_consultar with this class's table, so their syntax and defaults are whatever that
        ''' method accepts.
        ''' </summary>
        Public Shared Function f_dttseg_usuarios(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class ter_tercero
        Inherits registro
        Private Const m_str_tabla As String = "ter_tercero"
        Public Property a_bol_esProveedor As Boolean
        ''' <summary>
        ''' Unlike seg_usuario, the single-argument constructor here receives the acting user, not a
        ''' record id, and calls the base overload that takes no id.
        ''' </summary>
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    <Serializable>
    Public Class gen_config
        Inherits registro
        Private Const m_str_tabla As String = "gen_config"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttgen_configes(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class gui_textoDefecto
        Inherits registro
        Private Const m_str_tabla As String = "gui_textoDefecto"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttgui_textoDefectos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    Public Class tablas
        ''' <summary>Ejecuta una instrucción SQL ya armada y devuelve sus filas.</summary>
        Public Shared Function f_dtt_ejecutarcomando(sql As String) As DataTable
            ' The connection is opened and disposed here; the statement runs with no transaction
            ' (Nothing), and the table is produced before the Using block closes the connection.
            Using l_cnn As DbConnection = registro.f_cnn_conexion()
                Return registro.f_dtt_ejecutar(l_cnn, Nothing, sql)
            End Using
        End Function
    End Class

    Public Class columnas
        ''' <summary>Columnas de una tabla: columna y requerido (NOT NULL sin valor por defecto, sin la llave).</summary>
        Public Shared Function f_dtt_columnas(tabla As String) As DataTable
            ' Result shape: one row per column of the table, holding its name and whether a value
            ' must be supplied on insert.
            Dim l_dtt As New DataTable("columnas")
            l_dtt.Columns.Add("columna", GetType(String))
            l_dtt.Columns.Add("requerido", GetType(Boolean))
            Using l_cnn As DbConnection = registro.f_cnn_conexion()
                ' The restriction array places the table name third, after catalog and schema, so
                ' only that table's columns come back.
                For Each l_drw As DataRow In l_cnn.GetSchema("Columns", {Nothing, Nothing, tabla, Nothing}).Rows
                    ' requerido is True only when the column is NOT NULL, has no default and is
                    ' not part of the primary key; e.g. a NOT NULL column with a default gives
                    ' False, and a nullable column always gives False.
                    l_dtt.Rows.Add(l_drw("COLUMN_NAME"), Not CBool(l_drw("IS_NULLABLE")) AndAlso Not CBool(l_drw("COLUMN_HASDEFAULT")) AndAlso Not CBool(l_drw("PRIMARY_KEY")))
                Next
            End Using
            Return l_dtt
        End Function
    End Class

    Public Class Quavavan
        ''' <summary>Literal SQL de fecha y hora, p. ej. '2026-12-15 08:00:00', comparable con las columnas DATETIME.</summary>
        Public Shared Function f_str_fechaBD_hora(fecha As Date) As String
            ' The invariant culture keeps the dashes and colons whatever the thread culture is, HH
            ' gives a 24-hour clock, and milliseconds are dropped, so 3:05:07.250 PM becomes
            ' 15:05:07 inside single quotes.
            Return "'" & fecha.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "'"
        End Function
    End Class

End Namespace
