' Registros y consultas de equipos (equ_).
Namespace samm_datos

    ''' <summary>
    ''' a_int_id_catalogo_equipo maps to column id_catalogo_equipo or id_catalogo.equipo, since dots
    ''' map to underscores.
    ''' </summary>
    <Serializable>
    Public Class equ_equipo
        Inherits registro
        Private Const m_str_tabla As String = "equ_equipo"
        Public Property a_int_id_catalogo_equipo As Integer
        Public Property a_int_id_estadoEquipo As Integer
        Public Property a_int_id_tercero As Integer
        Public Property a_int_id_tercero_servicio As Integer
        Public Property a_int_id_sucursal As Integer
        ''' <summary>
        ''' horometroActual and ultimaLectura_fh are stored as given; nothing in this class updates
        ''' them from equ_trazabilidad rows.
        ''' </summary>
        Public Property a_dbl_horometroActual As Double
        ''' <summary>
        ''' Left at Date.MinValue it is saved as null.
        ''' </summary>
        Public Property a_dat_ultimaLectura_fh As Date
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttequ_equipos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    ''' <summary>
    ''' Links an equipment and an attribute with an option id, a text value and a date, plus
    ''' optional ids of a documento.ot, a reporteTecnico and a pruebaCheckList.
    ''' </summary>
    <Serializable>
    Public Class equ_equipoAtributo
        Inherits registro
        Private Const m_str_tabla As String = "equ_equipoAtributo"
        Public Property a_int_id_equipo As Integer
        Public Property a_int_id_atributo As Integer
        Public Property a_int_id_opcionAtributo As Integer
        Public Property a_str_equipoAtributo As String
        Public Property a_dat_fecha_ff As Date
        Public Property a_int_id_documento_ot As Integer
        Public Property a_int_id_reporteTecnico As Integer
        Public Property a_int_id_pruebaCheckList As Integer
        ''' <summary>
        ''' f_strActivar finds this property through the active column and writes its value, so
        ''' setting it to False and calling f_strActivar deactivates the row; classes without it get
        ''' true.
        ''' </summary>
        Public Property a_bol_active As Boolean
        ' Un registro nuevo (o un id sin fila) nace activo: la base escribe a_bol_active al insertar.
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
            a_bol_active = True
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
            ' A load sets a_int_id from the id column, so 0 here means no row was found; a loaded
            ' row keeps its stored active value, false included.
            If a_int_id = 0 Then a_bol_active = True
        End Sub
        Public Shared Function f_dttequ_equipoAtributos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    ''' <summary>
    ''' One movement in an equipment's history, tying state, movement type, document, report, third
    ''' party and branch ids to a date and a note.
    ''' </summary>
    <Serializable>
    Public Class equ_trazabilidad
        Inherits registro
        Private Const m_str_tabla As String = "equ_trazabilidad"
        Public Property a_int_id_equipo As Integer
        Public Property a_int_id_estadoEquipo As Integer
        Public Property a_int_id_tipoTrazabilidad As Integer
        Public Property a_int_id_documento As Integer
        Public Property a_int_id_reporteTecnico As Integer
        Public Property a_int_id_tercero As Integer
        Public Property a_int_id_sucursal As Integer
        ' Sin valor (Nothing) en un movimiento que no lee el horómetro: se guarda nulo.
        Public Property a_dbl_horometro As Double?
        Public Property a_str_observacion As String
        ''' <summary>
        ''' Left at Date.MinValue it is saved as null.
        ''' </summary>
        Public Property a_dat_fecha_ff As Date
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
    End Class

    <Serializable>
    Public Class equ_estadoEquipo
        Inherits registro
        Private Const m_str_tabla As String = "equ_estadoEquipo"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        ''' <summary>
        ''' Read through view_equ_estadoEquipo; only id is mapped on the record itself.
        ''' </summary>
        Public Shared Function f_dttequ_estadoEquipos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class equ_opcionAtributo
        Inherits registro
        Private Const m_str_tabla As String = "equ_opcionAtributo"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttequ_opcionAtributos(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

    <Serializable>
    Public Class equ_analisisFalla
        Inherits registro
        Private Const m_str_tabla As String = "equ_analisisFalla"
        Public Sub New(usuario As Integer)
            MyBase.New(m_str_tabla, usuario)
        End Sub
        Public Sub New(id As Integer, usuario As Integer)
            MyBase.New(m_str_tabla, id, usuario)
        End Sub
        Public Shared Function f_dttequ_analisisFallas(filtro As String, Optional orden As String = "", Optional campos As String = "", Optional eid As String = "") As DataTable
            Return f_dtt_consultar(m_str_tabla, filtro, orden, campos, eid)
        End Function
    End Class

End Namespace
