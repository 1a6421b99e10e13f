' Registros y consultas de documentos (doc_).
Namespace samm_datos

    ''' <summary>
    ''' Insert and update write only columns that have a property, so columns of doc_documento other
    ''' than id and the three below are left out of the statement.
    ''' </summary>
    <Serializable>
    Public Class doc_documento
        Inherits registro
        Private Const m_str_tabla As String = "doc_documento"
        ''' <summary>
        ''' Integers have no null: a new record that never sets one writes 0, while one loaded as
        ''' null is written back null as long as it still holds 0.
        ''' </summary>
        Public Property a_int_id_subtipoDocumento As Integer
        Public Property a_int_id_usuario_asignado As Integer
        Public Property a_int_id_estadoTipoDocumento As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_documentos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_documento_ot
        Inherits registro
        ''' <summary>
        ''' Both constructors take an id and load that row of doc_documento.ot; the dot is kept
        ''' inside the bracketed name.
        ''' </summary>
        Private Const m_str_tabla As String = "doc_documento.ot"
        Public Property a_int_id_equipo As Integer
        Public Property a_int_id_tercero_proveedor As Integer
        ''' <summary>
        ''' A null diagnosticoInicial loads as Nothing and, while left Nothing, is written back as
        ''' null.
        ''' </summary>
        Public Property a_str_diagnosticoInicial As String
        ''' <summary>
        ''' Same load as the two-argument constructor, with usuario fixed at -1.
        ''' </summary>
        Public Sub New(id As Integer)
            MyBase.New(m_str_tabla, id, -1)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    <Serializable>
    Public Class doc_subtipoDocumento
        Inherits registro
        Private Const m_str_tabla As String = "doc_subtipoDocumento"
        ''' <summary>
        ''' Maps column cantidadAuxiliar; a null loads as False and is written back null unless set
        ''' to True.
        ''' </summary>
        Public Property a_bol_cantidadAuxiliar As Boolean
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    <Serializable>
    Public Class doc_tipoDocumento
        Inherits registro
        Private Const m_str_tabla As String = "doc_tipoDocumento"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        ''' <summary>
        ''' Only id is mapped for this class; names and other columns come from
        ''' view_doc_tipoDocumento through this query.
        ''' </summary>
        Public Shared Function f_dttdoc_tipoDocumentos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    ''' <summary>
    ''' With no active property here, f_strActivar on an item writes active = true; rows with active
    ''' = 1 are the ones f_dtt_ejecutar_actividadesReporteUnificado lists.
    ''' </summary>
    <Serializable>
    Public Class doc_itemDocumento
        Inherits registro
        Private Const m_str_tabla As String = "doc_itemDocumento"
        Public Property a_int_id_documento As Integer
        Public Property a_str_itemDocumento As String
        ''' <summary>
        ''' Matches column id_itemDocumento_superior, or id_itemDocumento.superior since a dot maps
        ''' to an underscore; a new item that leaves it unset writes 0, not null.
        ''' </summary>
        Public Property a_int_id_itemDocumento_superior As Integer
        ''' <summary>
        ''' The activities query joins this id_catalogo to cat_catalogo.actividad, so an item
        ''' appears there only when it points to an activity.
        ''' </summary>
        Public Property a_int_id_catalogo As Integer
        ''' <summary>
        ''' Planned and executed quantities are stored as given; nothing in this class derives one
        ''' from the other.
        ''' </summary>
        Public Property a_dbl_cantidadEjecutado As Double
        Public Property a_dbl_cantidadPlaneado As Double
        Public Property a_bol_esUrgente As Boolean
        ''' <summary>
        ''' Example of the null rule: loaded null, this holds 0.0 and is recorded; an update writes
        ''' null while it is still 0.0 and writes 2.5 once it is set to 2.5.
        ''' </summary>
        Public Property a_dbl_cantAuxiliar As Double
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_itemDocumentos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_tarea
        Inherits registro
        Private Const m_str_tabla As String = "doc_tarea"
        ''' <summary>
        ''' Column porcentajeAvance, stored as given with no range check in this class.
        ''' </summary>
        Public Property a_int_porcentajeAvance As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_tareas(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_evaluacion
        Inherits registro
        Private Const m_str_tabla As String = "doc_evaluacion"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_evaluaciones(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_pregunta
        Inherits registro
        Private Const m_str_tabla As String = "doc_pregunta"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_preguntas(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_opcionRespuesta
        Inherits registro
        Private Const m_str_tabla As String = "doc_opcionRespuesta"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_opcionRespuestas(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_documento_evaluacion
        Inherits registro
        Private Const m_str_tabla As String = "doc_documento_evaluacion"
        Public Property a_int_id_documento As Integer
        Public Property a_int_id_evaluacion As Integer
        Public Property a_str_personaEncuestada As String
        ''' <summary>
        ''' Column fechaEncuesta_ff; while it holds Date.MinValue, the value of a date never set,
        ''' insert and update write null.
        ''' </summary>
        Public Property a_dat_fechaEncuesta_ff As Date
        ''' <summary>
        ''' Nothing loads and saves as null, so an empty string and no observation are kept apart.
        ''' </summary>
        Public Property a_str_observaciones As String
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_documento_evaluaciones(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_documento_opcionRespuesta
        Inherits registro
        ''' <summary>
        ''' Links a document, a question and an option by their ids in table
        ''' doc_documento_opcionRespuesta.
        ''' </summary>
        Private Const m_str_tabla As String = "doc_documento_opcionRespuesta"
        Public Property a_int_id_documento As Integer
        Public Property a_int_id_pregunta As Integer
        Public Property a_int_id_opcionRespuesta As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_documento_opcionRespuestas(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_documentoComentario
        Inherits registro
        Private Const m_str_tabla As String = "doc_documentoComentario"
        Public Property a_int_id_documento As Integer
        Public Property a_str_documentoComentario As String
        Public Property a_str_comentario As String
        ''' <summary>
        ''' Unset dates here, fechaRecordar_fh included, are written as null because Date.MinValue
        ''' becomes null when saved.
        ''' </summary>
        Public Property a_dat_fechaRecordar_fh As Date
        Public Property a_dat_fechaOriginal As Date
        ''' <summary>
        ''' Set by the caller, as is a_int_id_usuario; the usuario passed to the constructor does
        ''' not fill either.
        ''' </summary>
        Public Property a_int_id_usuarioOriginal As Integer
        Public Property a_int_id_usuario As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    <Serializable>
    Public Class doc_documento_ot_pruebaCheckList
        Inherits registro
        ''' <summary>
        ''' A bracketed name with a dot; a_int_id_documento_ot matches column id_documento.ot or
        ''' id_documento_ot, as dots map to underscores.
        ''' </summary>
        Private Const m_str_tabla As String = "doc_documento.ot_pruebaCheckList"
        Public Property a_int_id_documento_ot As Integer
        Public Property a_int_id_pruebaCheckList As Integer
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_documento_ot_pruebaCheckListes(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class doc_pendienteDocumento
        Inherits registro
        Private Const m_str_tabla As String = "doc_pendienteDocumento"
        Public Property a_int_id_documento As Integer
        Public Property a_int_id_tipoDocumento As Integer
        Public Property a_int_id_catalogo As Integer
        ''' <summary>
        ''' Column id_reporteTecnico; left at 0 on a new record it is saved as 0.
        ''' </summary>
        Public Property a_int_id_reporteTecnico As Integer
        ''' <summary>
        ''' Column cantidad, a Double, so a decimal column value is converted to Double on load.
        ''' </summary>
        Public Property a_dbl_cantidad As Double
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    ''' <summary>
    ''' Declares no a_ properties, so a load by id fills only a_int_id; other columns are read
    ''' through f_dttdoc_documento_catalogo_temparios.
    ''' </summary>
    <Serializable>
    Public Class doc_documento_catalogo_tempario
        Inherits registro
        ''' <summary>
        ''' The shared query reads view_doc_documento_catalogo.tempario, the dot kept inside one
        ''' bracketed name.
        ''' </summary>
        Private Const m_str_tabla As String = "doc_documento_catalogo.tempario"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttdoc_documento_catalogo_temparios(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

End Namespace
