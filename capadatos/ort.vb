' Registros y consultas de órdenes de trabajo y programación (ort_).
Namespace samm_datos

    ''' <summary>
    ''' Ties a tipoProgramacion, a documento.ot, a user and an actividad catalog to a time range,
    ''' with an optional reporteTecnico and a parent programacion.
    ''' </summary>
    <Serializable>
    Public Class ort_programacion
        Inherits registro
        Private Const m_str_tabla As String = "ort_programacion"
        Public Property a_int_id_tipoProgramacion As Integer
        Public Property a_int_id_documento_ot As Integer
        Public Property a_int_id_usuario As Integer
        ''' <summary>
        ''' desde_fh, duracion and hasta_fh are stored as given; nothing in this class computes one
        ''' from the others.
        ''' </summary>
        Public Property a_dat_desde_fh As Date
        Public Property a_dbl_duracion As Double
        Public Property a_dat_hasta_fh As Date
        Public Property a_str_comentario As String
        Public Property a_int_id_reporteTecnico As Integer
        ''' <summary>
        ''' Points to another programacion row; left at 0 on a new record it is saved as 0.
        ''' </summary>
        Public Property a_int_id_programacion As Integer
        Public Property a_int_id_catalogo_actividad As Integer
        ' Una programación nueva sin comentario lo guarda vacío, como lo leen sus lectores.
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
            a_str_comentario = ""
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttort_programaciones(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
        ''' <summary>Fechas, nombre y comentario de las programaciones del filtro.</summary>
        Public Shared Function f_dtt_infoProgramaciones(filtro As String, eid As String) As DataTable
            ' Returns only these four view columns, unordered; an empty eid drops the eid
            ' condition and an empty filtro becomes 1=1.
            Return f_dtt_consultar(m_str_tabla, filtro, "", "desde_fh, hasta_fh, programacion, comentario", eid)
        End Function
    End Class

    <Serializable>
    Public Class ort_reporteTecnico
        Inherits registro
        Private Const m_str_tabla As String = "ort_reporteTecnico"
        Public Property a_str_trabajos As String
        Public Property a_str_recomendaciones As String
        Public Property a_str_diagnostico As String
        Public Property a_str_compromisos As String
        Public Property a_str_codigo As String
        Public Property a_dat_fecha_fh As Date
        Public Property a_dbl_duracion As Double
        ''' <summary>
        ''' Latitud and longitud are kept as text, so no numeric conversion happens on load or save.
        ''' </summary>
        Public Property a_str_latitud As String
        Public Property a_str_longitud As String
        Public Property a_int_id_canalAtencion As Integer
        Public Property a_int_id_programacion As Integer
        Public Property a_int_id_usuario As Integer
        ''' <summary>
        ''' Column id_gasto ties the report to a gas_gasto; left at 0 on a new record it is saved as
        ''' 0.
        ''' </summary>
        Public Property a_int_id_gasto As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    <Serializable>
    Public Class ort_canalAtencion
        Inherits registro
        Private Const m_str_tabla As String = "ort_canalAtencion"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        ''' <summary>
        ''' Reads view_ort_canalAtencion; only id is mapped on the record itself.
        ''' </summary>
        Public Shared Function f_dttort_canalAtenciones(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

End Namespace
