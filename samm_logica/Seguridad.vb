' Permisos de los roles sobre las acciones de la barra de herramientas (seg_permisoBarra).
Public Class Seguridad

    Private m_int_rol As Integer
    Private m_dtt_permisos As DataTable

    ''' <summary>Carga las acciones permitidas al rol.</summary>
    Public Sub s_setPermisos(p_int_rol As Integer)
        m_int_rol = p_int_rol
        m_dtt_permisos = f_dtt_consultar("select tabla, accion from [seg_permisoBarra] where active = 1 and id_rol = @rol", "@rol", p_int_rol)
    End Sub

    ''' <summary>True cuando el rol tiene permitida la acción de la barra sobre la tabla.</summary>
    Public Function f_bol_tienePermisoEnBarraHerramientas(p_int_rol As Integer, p_str_tabla As String, p_str_accion As String) As Boolean
        If m_dtt_permisos Is Nothing OrElse m_int_rol <> p_int_rol Then s_setPermisos(p_int_rol)
        For Each l_drw As DataRow In m_dtt_permisos.Rows
            If String.Equals(l_drw("tabla").ToString(), p_str_tabla, StringComparison.OrdinalIgnoreCase) AndAlso
               String.Equals(l_drw("accion").ToString(), p_str_accion, StringComparison.OrdinalIgnoreCase) Then Return True
        Next
        Return False
    End Function

End Class
