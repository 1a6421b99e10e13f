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

        Dim l_cfg As ConnectionStringSettings = ConfigurationManager.ConnectionStrings("samm")
        Using l_cnn As DbConnection = DbProviderFactories.GetFactory(l_cfg.ProviderName).CreateConnection()
            l_cnn.ConnectionString = l_cfg.ConnectionString
            l_cnn.Open()
            Using l_cmd As DbCommand = l_cnn.CreateCommand()
                l_cmd.CommandText = "select id, eid, id_rol from seg_usuario where active = 1 and usuario = @usuario"
                s_agregarParametro(l_cmd, "@usuario", l_str_usuario)
                Dim l_int_id As Integer, l_str_eid As String, l_int_rol As Integer
                Using l_rdr As DbDataReader = l_cmd.ExecuteReader()
                    If Not l_rdr.Read() Then Return
                    l_int_id = CInt(l_rdr("id"))
                    l_str_eid = Convert.ToString(l_rdr("eid"))
                    l_int_rol = If(IsDBNull(l_rdr("id_rol")), 0, CInt(l_rdr("id_rol")))
                End Using
                If l_ctx.Session("id_usuario") IsNot Nothing AndAlso CInt(l_ctx.Session("id_usuario")) = l_int_id Then Return

                l_cmd.Parameters.Clear()
                l_cmd.CommandText = "select t.id from ter_contacto c inner join ter_tercero t on t.id = c.id_tercero " &
                    "where c.active = 1 and t.active = 1 and t.esProveedor = 1 and c.id_usuario = @id_usuario"
                s_agregarParametro(l_cmd, "@id_usuario", l_int_id)
                Dim l_obj_proveedor As Object = l_cmd.ExecuteScalar()

                l_ctx.Session.Clear()
                l_ctx.Session("id_usuario") = l_int_id
                l_ctx.Session("eid") = l_str_eid
                l_ctx.Session("id_rol") = l_int_rol
                l_ctx.Session("id_tercero_proveedor") = If(l_obj_proveedor Is Nothing OrElse IsDBNull(l_obj_proveedor), 0, CInt(l_obj_proveedor))
            End Using
        End Using
    End Sub

    Private Shared Sub s_agregarParametro(p_cmd As DbCommand, p_str_nombre As String, p_obj_valor As Object)
        Dim l_par As DbParameter = p_cmd.CreateParameter()
        l_par.ParameterName = p_str_nombre
        l_par.Value = p_obj_valor
        p_cmd.Parameters.Add(l_par)
    End Sub

End Class
