' Stand-in for the product's sign-in: signs in the login named in Web.config (appSettings
' "usuarioInicioSesion"), or the one in the query string parameter "usuarioPrueba", and puts
' id_usuario, eid, id_rol and id_tercero_proveedor in the session as the product's sign-in would.

Public Class InicioSesion
    Implements IHttpModule

    Public Sub Init(p_app As HttpApplication) Implements IHttpModule.Init
        AddHandler p_app.PostAcquireRequestState, AddressOf s_iniciarSesion
    End Sub

    Public Sub Dispose() Implements IHttpModule.Dispose
    End Sub

    Private Sub s_iniciarSesion(sender As Object, e As EventArgs)
        Dim l_ctx As HttpContext = CType(sender, HttpApplication).Context
        If l_ctx.Session Is Nothing Then Return
        Dim l_str_usuario As String = l_ctx.Request.QueryString("usuarioPrueba")
        If String.IsNullOrEmpty(l_str_usuario) Then
            If l_ctx.Session("id_usuario") IsNot Nothing Then Return
            l_str_usuario = ConfigurationManager.AppSettings("usuarioInicioSesion")
        End If

        Using l_cnn As DbConnection = registro.f_cnn_conexion()
            Dim l_dtt_usuario As DataTable = registro.f_dtt_ejecutar(l_cnn, Nothing,
                "select id, eid, id_rol from seg_usuario where active = 1 and usuario = @usuario", "@usuario", l_str_usuario)
            If l_dtt_usuario.Rows.Count = 0 Then Return
            Dim l_drw As DataRow = l_dtt_usuario.Rows(0)
            If l_ctx.Session("id_usuario") IsNot Nothing AndAlso CInt(l_ctx.Session("id_usuario")) = CInt(l_drw("id")) Then Return

            Dim l_dtt_proveedor As DataTable = registro.f_dtt_ejecutar(l_cnn, Nothing,
                "select t.id from ter_contacto c inner join ter_tercero t on t.id = c.id_tercero " &
                "where c.active = 1 and t.active = 1 and t.esProveedor = 1 and c.id_usuario = @id_usuario", "@id_usuario", l_drw("id"))

            l_ctx.Session.Clear()
            l_ctx.Session("id_usuario") = CInt(l_drw("id"))
            l_ctx.Session("eid") = Convert.ToString(l_drw("eid"))
            l_ctx.Session("id_rol") = If(IsDBNull(l_drw("id_rol")), 0, CInt(l_drw("id_rol")))
            l_ctx.Session("id_tercero_proveedor") = If(l_dtt_proveedor.Rows.Count = 0, 0, CInt(l_dtt_proveedor.Rows(0)("id")))
        End Using
    End Sub

End Class
