' Registros y consultas de gastos (gas_).
Namespace samm_datos

    ''' <summary>
    ''' a_int_id_estadoTipoDocumento maps to the same column name as in doc_documento,
    ''' id_estadoTipoDocumento.
    ''' </summary>
    <Serializable>
    Public Class gas_gasto
        Inherits registro
        Private Const m_str_tabla As String = "gas_gasto"
        Public Property a_str_gasto As String
        Public Property a_str_concepto As String
        ''' <summary>
        ''' numero is stored as given; nothing in this class assigns the next number.
        ''' </summary>
        Public Property a_int_numero As Integer
        Public Property a_dat_fecha_ff As Date
        Public Property a_int_id_tipogasto As Integer
        Public Property a_int_id_estadoTipoDocumento As Integer
        Public Property a_int_id_usuario_solicitante As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttgas_gastos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    ''' <summary>
    ''' Lines of a gasto tied by id_gasto; valor and cantidad are kept apart and nothing here
    ''' multiplies them.
    ''' </summary>
    <Serializable>
    Public Class gas_detalleGasto
        Inherits registro
        Private Const m_str_tabla As String = "gas_detalleGasto"
        Public Property a_int_id_gasto As Integer
        Public Property a_int_id_catalogo As Integer
        Public Property a_str_detalleGasto As String
        Public Property a_dbl_valor As Double
        Public Property a_dbl_cantidad As Double
        Public Property a_dat_fecha_ff As Date
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    ''' <summary>
    ''' Link row between a documento.ot and a gas_detalleGasto; a_int_id_documento_ot maps to column
    ''' id_documento.ot or id_documento_ot.
    ''' </summary>
    <Serializable>
    Public Class gas_documento_ot_detalleGasto
        Inherits registro
        Private Const m_str_tabla As String = "gas_documento.ot_detalleGasto"
        Public Property a_int_id_documento_ot As Integer
        Public Property a_int_id_detalleGasto As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

End Namespace
