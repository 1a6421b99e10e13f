' Registros y consultas de catálogos (cat_).
Namespace samm_datos

    ''' <summary>
    ''' Declares no a_ properties of its own, so loading by id fills only a_int_id; callers read the
    ''' other columns of cat_atributo through f_dttcat_atributos.
    ''' </summary>
    <Serializable>
    Public Class cat_atributo
        Inherits registro
        ''' <summary>
        ''' Used in brackets for load, insert and update, and with the prefix view_ for the shared
        ''' query, so both cat_atributo and view_cat_atributo have to exist.
        ''' </summary>
        Private Const m_str_tabla As String = "cat_atributo"
        ''' <summary>
        ''' Builds an unsaved record: nothing is read, and a_int_id stays 0 until f_strInsertar sets
        ''' it.
        ''' </summary>
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        ''' <summary>
        ''' Loads the row with this id; when there is none, every property keeps its default and
        ''' a_int_id stays 0, which is how a missing row shows.
        ''' </summary>
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        ''' <summary>
        ''' Example: filtro "id = 2", orden "id desc", campos "" and eid "" give select * from
        ''' [view_cat_atributo] where (id = 2) order by id desc; filtro, orden and campos enter the
        ''' SQL as text and must be valid for that view.
        ''' </summary>
        Public Shared Function f_dttcat_atributos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_catalogo
        Inherits registro
        ''' <summary>
        ''' The activities query joins cat_catalogo.actividad to this table on equal id, so it
        ''' treats a subtype row and its cat_catalogo row as sharing one id.
        ''' </summary>
        Private Const m_str_tabla As String = "cat_catalogo"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_catalogos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_catalogo_actividad
        Inherits registro
        ''' <summary>
        ''' The dot stays inside one identifier because every statement brackets the name; the
        ''' shared query reads [view_cat_catalogo.actividad].
        ''' </summary>
        Private Const m_str_tabla As String = "cat_catalogo.actividad"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_catalogo_actividades(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
        ''' <summary>Actividades de la OT (ítems activos cuyo catálogo es una actividad): id, idCatalogo,
        ''' textoDescripcion, codigoInventario, categoria (subtipo del catálogo). Si falla, una tabla con la
        ''' columna "Exception" y el mensaje en su primera fila.</summary>
        Public Shared Function f_dtt_ejecutar_actividadesReporteUnificado(idot As Integer, eid As String, usuario As Integer, nombre As String) As DataTable
            Try
                Using l_cnn As DbConnection = f_cnn_conexion()
                    ' Lists only items of the document with active = 1 whose id_catalogo has a
                    ' cat_catalogo.actividad row. Distinct collapses items that point to the same
                    ' activity, so two items of one document with catalog 12 give one row with id
                    ' and idCatalogo both 12. The left join leaves categoria null when the catalog
                    ' has no subtype, and the replace calls strip double and single quotes from
                    ' the description. An eid of Nothing or "" reaches @eid as '' and matches
                    ' items of any eid.
                    Dim l_dtt As DataTable = f_dtt_ejecutar(l_cnn, Nothing,
                        "select distinct c.id as id, c.id as idCatalogo, replace(replace(a.[catalogo.actividad],'""',''),'''','') as textoDescripcion, " &
                        "c.codigoInventario as codigoInventario, s.subtipoCatalogo as categoria " &
                        "from [doc_itemDocumento] i join [cat_catalogo.actividad] a on a.id = i.id_catalogo join [cat_catalogo] c on c.id = a.id " &
                        "left join [cat_subtipoCatalogo] s on s.id = c.id_subtipoCatalogo " &
                        "where i.active = 1 and i.id_documento = @idot and (@eid = '' or i.eid = @eid)", "@idot", idot, "@eid", If(eid, ""))
                    ' The error path below names its table with nombre too, so the name is the
                    ' same on success and on failure.
                    l_dtt.TableName = nombre
                    ' The DataTable holds its rows in memory, so it stays usable after the Using
                    ' closes the connection.
                    Return l_dtt
                End Using
            Catch ex As Exception
                ' Errors from opening the connection or running the query come back as data, so
                ' callers test for the Exception column instead of catching.
                Dim l_dtt As New DataTable(nombre)
                l_dtt.Columns.Add("Exception")
                l_dtt.Rows.Add(ex.Message)
                Return l_dtt
            End Try
        End Function
    End Class

    <Serializable>
    Public Class cat_catalogo_equipo
        Inherits registro
        Private Const m_str_tabla As String = "cat_catalogo.equipo"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_catalogo_equipos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_catalogo_equipo_pruebaCheckList
        Inherits registro
        ''' <summary>
        ''' Passed unchanged, so the shared query reads view_cat_catalogo.equipo_pruebaCheckList.
        ''' </summary>
        Private Const m_str_tabla As String = "cat_catalogo.equipo_pruebaCheckList"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_catalogo_equipo_pruebaCheckListes(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_catalogo_otro
        Inherits registro
        Private Const m_str_tabla As String = "cat_catalogo.otro"
        ''' <summary>
        ''' Maps column costo (the lookup ignores case); a null costo loads as 0 and is written back
        ''' null while it still holds 0.
        ''' </summary>
        Public Property a_dbl_costo As Double
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_catalogo_otros(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_pruebaCheckList
        Inherits registro
        Private Const m_str_tabla As String = "cat_pruebaCheckList"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_pruebaCheckListes(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_subtipoCatalogo
        Inherits registro
        ''' <summary>
        ''' The activities query reaches these rows through cat_catalogo.id_subtipoCatalogo and
        ''' reads their subtipoCatalogo as categoria.
        ''' </summary>
        Private Const m_str_tabla As String = "cat_subtipoCatalogo"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_subtipoCatalogos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class cat_tipoCatalogo
        Inherits registro
        Private Const m_str_tabla As String = "cat_tipoCatalogo"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttcat_tipoCatalogos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

End Namespace
