' Test helper: fresh databases, the site served by nginx + fastcgi-mono-server4 (./run serve) once for
' the collection "sitio", a client that opens pages and posts them back as a browser would, and the
' helpers the tests share (blocks, fields and checkboxes of the page, the report's save, SQL on both databases).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Every class marked Collection("sitio") shares one Sitio, created before the first of their tests
''' and disposed after the last. Parallel runs are switched off for the whole assembly because this
''' constructor also rebuilds the test database that LogicaPruebas uses.
''' </summary>
<CollectionDefinition("sitio")>
Public Class ColeccionSitio
    Implements ICollectionFixture(Of Sitio)
End Class

''' <summary>
''' Each request stores Pagina, UltimaUrl, Estado and Redireccion, and Enviar, f_str_bloque,
''' f_str_error and the other helpers read that last page. A test therefore calls Abrir or Enviar
''' first and then inspects the result.
''' </summary>
Public Class Sitio
    Implements IDisposable

    ''' <summary>
    ''' Computed once, when the type is first used. It is Nothing if no folder above the binaries
    ''' holds both run and src, and then every Path.Combine with it throws.
    ''' </summary>
    Public Shared ReadOnly Raiz As String = f_str_raiz()
    Public ReadOnly Url As String
    Public Property Pagina As String = ""
    Public Property UltimaUrl As Uri
    Public Property Estado As Integer
    Public Property Redireccion As String
    ''' <summary>
    ''' Holds the session cookies for every request; NuevaSesion replaces it.
    ''' </summary>
    Private m_ckc_cookies As New CookieContainer()
    Private m_prc_host As Process
    ''' <summary>
    ''' Collects the host's stdout and stderr for error messages. The data events arrive on other
    ''' threads, hence the SyncLock in s_anotar.
    ''' </summary>
    Private m_sb_salida As New StringBuilder()

    Public Sub New()
        ' Both databases are rebuilt before the host starts, so the site never sees a half-written
        ' file.
        NuevaBaseSitio()
        CrearBase(BasePruebas())
        ' Two distinct free ports, one for HTTP and one for FastCGI, each taken after the previous
        ' listener is stopped.
        Dim l_int_puerto As Integer = f_int_puerto_libre()
        Dim l_int_fastcgi As Integer = f_int_puerto_libre()
        Url = "http://127.0.0.1:" & l_int_puerto
        Dim l_psi As New ProcessStartInfo("bash", """" & Path.Combine(Raiz, "run") & """ serve " & l_int_puerto & " " & l_int_fastcgi)
        l_psi.UseShellExecute = False
        l_psi.RedirectStandardOutput = True
        l_psi.RedirectStandardError = True
        l_psi.EnvironmentVariables("SAMM_PADRE") = Process.GetCurrentProcess().Id.ToString()
        m_prc_host = New Process()
        m_prc_host.StartInfo = l_psi
        ' The handlers are attached before Start, and BeginOutputReadLine/BeginErrorReadLine only
        ' work after Start. Reading both streams asynchronously keeps the pipes drained so the
        ' host cannot block on a full pipe.
        AddHandler m_prc_host.OutputDataReceived, Sub(s, e) s_anotar(e.Data)
        AddHandler m_prc_host.ErrorDataReceived, Sub(s, e) s_anotar(e.Data)
        m_prc_host.Start()
        m_prc_host.BeginOutputReadLine()
        m_prc_host.BeginErrorReadLine()
        ' Blocks until the site answers, or throws with the collected output.
        s_esperar_host()
    End Sub

    ' Database file named by the test assembly's connection string "samm" (App.config).
    Public Shared Function BasePruebas() As String
        Dim l_csb As New System.Data.Common.DbConnectionStringBuilder()
        l_csb.ConnectionString = System.Configuration.ConfigurationManager.ConnectionStrings("samm").ConnectionString
        Dim l_str_dir As String = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
        If String.IsNullOrEmpty(l_str_dir) Then l_str_dir = AppDomain.CurrentDomain.BaseDirectory
        ' Example: Data Source "|DataDirectory|x.db" with directory "/a/bin" gives "/a/bin/x.db".
        ' TrimEnd then "/" avoids a doubled slash whether or not the directory ends in one.
        Return Path.GetFullPath(l_csb("Data Source").ToString().Replace("|DataDirectory|", l_str_dir.TrimEnd("/"c) & "/"))
    End Function

    ' A fresh database: schema files, then tests/datos.sql (./run db --nuevo).
    Public Shared Sub CrearBase(archivo As String)
        Dim l_psi As New ProcessStartInfo("bash", """" & Path.Combine(Raiz, "run") & """ db --nuevo """ & archivo & """")
        l_psi.UseShellExecute = False
        l_psi.RedirectStandardError = True
        l_psi.RedirectStandardOutput = True
        Using l_prc As Process = Process.Start(l_psi)
            ' Standard error and output are joined only for the exception message. A non-zero exit
            ' code is the sole failure signal.
            Dim l_str_error As String = l_prc.StandardError.ReadToEnd() & l_prc.StandardOutput.ReadToEnd()
            l_prc.WaitForExit()
            If l_prc.ExitCode <> 0 Then Throw New Exception("./run db " & archivo & ": " & l_str_error)
        End Using
    End Sub

    ' The site's database made anew from the schema and the sample data, for a test that writes.
    Public Shared Sub NuevaBaseSitio()
        ' Same file that f_str_sql opens with the sqlite3 CLI.
        CrearBase(Path.Combine(Raiz, "src", "App_Data", "samm.db"))
    End Sub

    ' Forgets the cookies (a new session, nobody signed in).
    Public Sub NuevaSesion()
        ' Needed between users, since the sign-in lives in the session cookie.
        m_ckc_cookies = New CookieContainer()
    End Sub

    ' GET of url ("/interfaces/..." or absolute); usuario signs that login in through the sign-in stand-in.
    Public Function Abrir(url As String, Optional usuario As String = Nothing) As String
        If usuario IsNot Nothing Then
            ' Example: "/p.aspx?idot=1" with "tecnico1" becomes
            ' "/p.aspx?idot=1&usuarioPrueba=tecnico1"; a path with no query gets "?" instead.
            url &= If(url.Contains("?"), "&", "?") & "usuarioPrueba=" & Uri.EscapeDataString(usuario)
        End If
        ' A relative path is resolved against Url, and an absolute URL replaces it. A Nothing body
        ' makes f_str_pedir send a GET.
        Return f_str_pedir(New Uri(New Uri(Me.Url), url), Nothing)
    End Function

    ' Postback of the last page: its form fields as a browser sends them, campos overriding them
    ' (a value Nothing removes the field), control as __EVENTTARGET, or its name=value when it is a
    ' submit button (name.x/name.y for an image button).
    Public Function Enviar(control As String, Optional campos As Dictionary(Of String, String) = Nothing, Optional argumento As String = "") As String
        ' Takes the first form of the last page. The lazy .*? ends it at the first </form>, and
        ' m_str_atributos lets a ">" inside a quoted attribute value stay inside the tag.
        Dim l_mt_form As Match = Regex.Match(Pagina, "<form\b(" & m_str_atributos & ")>(.*?)</form>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        If Not l_mt_form.Success Then Throw New Exception("no form in the last page " & UltimaUrl.ToString())
        Dim l_str_accion As String = f_str_atributo(l_mt_form.Groups(1).Value, "action")
        Dim l_lst As New List(Of KeyValuePair(Of String, String))
        ' Defaults to control itself, so a link such as lnk_guardar, which is not a form field, is
        ' sent as given. If a field's id equals control, its name (with ASP.NET's "$" separators)
        ' is used instead.
        Dim l_str_objetivo As String = control
        Dim l_bol_boton As Boolean = False
        ' Groups: 1 input attributes, 2 select attributes, 3 select body, 4 textarea attributes, 5
        ' textarea body.
        Dim l_str_patron As String = "<input\b(" & m_str_atributos & ")>|<select\b(" & m_str_atributos & ")>(.*?)</select>|<textarea\b(" & m_str_atributos & ")>(.*?)</textarea>"
        For Each l_mt As Match In Regex.Matches(l_mt_form.Groups(2).Value, l_str_patron, RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            ' Only one of groups 1, 2 and 4 matches for a given element, so joining them yields
            ' that element's attributes.
            Dim l_str_atr As String = l_mt.Groups(1).Value & l_mt.Groups(2).Value & l_mt.Groups(4).Value
            Dim l_str_nombre As String = f_str_atributo(l_str_atr, "name")
            Dim l_str_id As String = f_str_atributo(l_str_atr, "id")
            ' Checked before the disabled filter, so a disabled field still supplies the target
            ' name.
            If l_str_nombre IsNot Nothing AndAlso l_str_id = control Then l_str_objetivo = l_str_nombre
            ' Unnamed and disabled fields are left out, as a browser leaves them out.
            If l_str_nombre Is Nothing OrElse f_str_atributo(l_str_atr, "disabled") IsNot Nothing Then Continue For
            If l_mt.Groups(1).Success Then
                Dim l_str_tipo As String = If(f_str_atributo(l_str_atr, "type"), "text").ToLowerInvariant()
                Dim l_str_valor As String = If(f_str_atributo(l_str_atr, "value"), "")
                Dim l_bol_este As Boolean = (l_str_nombre = control OrElse l_str_id = control)
                Select Case l_str_tipo
                    Case "checkbox", "radio"
                        ' Only checked boxes and radios are sent; without a value attribute a
                        ' browser sends "on".
                        If f_str_atributo(l_str_atr, "checked") IsNot Nothing Then l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre, If(f_str_atributo(l_str_atr, "value"), "on")))
                    Case "submit"
                        If l_bol_este Then l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre, l_str_valor)) : l_bol_boton = True
                    Case "image"
                        If l_bol_este Then
                            l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre & ".x", "1"))
                            l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre & ".y", "1"))
                            l_bol_boton = True
                        End If
                    ' These types are never part of the posted data.
                    Case "button", "reset", "file"
                    Case Else
                        l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre, l_str_valor))
                End Select
            ElseIf l_mt.Groups(2).Success Then
                Dim l_lst_opciones As New List(Of String)
                Dim l_str_primera As String = Nothing
                For Each l_mt_op As Match In Regex.Matches(l_mt.Groups(3).Value, "<option\b(" & m_str_atributos & ")>(.*?)</option>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
                    ' An option without a value attribute posts its decoded, trimmed text.
                    Dim l_str_op As String = If(f_str_atributo(l_mt_op.Groups(1).Value, "value"), WebUtility.HtmlDecode(l_mt_op.Groups(2).Value).Trim())
                    If l_str_primera Is Nothing Then l_str_primera = l_str_op
                    If f_str_atributo(l_mt_op.Groups(1).Value, "selected") IsNot Nothing Then l_lst_opciones.Add(l_str_op)
                Next
                ' A single select with nothing selected posts its first option, as a browser does.
                ' A multiple select with nothing selected posts nothing.
                If l_lst_opciones.Count = 0 AndAlso l_str_primera IsNot Nothing AndAlso f_str_atributo(l_str_atr, "multiple") Is Nothing Then l_lst_opciones.Add(l_str_primera)
                For Each l_str_op As String In l_lst_opciones
                    l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre, l_str_op))
                Next
            Else
                ' A browser drops one leading newline after <textarea>, CRLF or LF, and the same
                ' is done here.
                Dim l_str_texto As String = WebUtility.HtmlDecode(l_mt.Groups(5).Value)
                If l_str_texto.StartsWith(vbCrLf) Then
                    l_str_texto = l_str_texto.Substring(2)
                ElseIf l_str_texto.StartsWith(vbLf) Then
                    l_str_texto = l_str_texto.Substring(1)
                End If
                l_lst.Add(New KeyValuePair(Of String, String)(l_str_nombre, l_str_texto))
            End If
        Next
        Dim l_dic As New Dictionary(Of String, String)
        If campos IsNot Nothing Then
            For Each l_kv In campos
                l_dic(l_kv.Key) = l_kv.Value
            Next
        End If
        ' Set after campos is copied, so these two always override any entries of the same name in
        ' campos.
        l_dic("__EVENTTARGET") = If(l_bol_boton, "", l_str_objetivo)
        l_dic("__EVENTARGUMENT") = argumento
        For Each l_kv In l_dic
            ' Overrides keep the place of the field's first occurrence and remove all its
            ' occurrences. Example: a, b, b, c with b overridden gives a, b', c, and a Nothing
            ' value leaves a, c. A new name is appended.
            Dim l_int_pos As Integer = l_lst.FindIndex(Function(p) p.Key = l_kv.Key)
            l_lst.RemoveAll(Function(p) p.Key = l_kv.Key)
            If l_kv.Value Is Nothing Then Continue For
            If l_int_pos < 0 OrElse l_int_pos > l_lst.Count Then l_int_pos = l_lst.Count
            l_lst.Insert(l_int_pos, New KeyValuePair(Of String, String)(l_kv.Key, l_kv.Value))
        Next
        ' Form encoding as a browser sends it: UrlEncode turns spaces into "+".
        Dim l_str_cuerpo As String = String.Join("&", l_lst.Select(Function(p) WebUtility.UrlEncode(p.Key) & "=" & WebUtility.UrlEncode(p.Value)))
        ' With no action attribute the form posts back to the page it came from.
        Dim l_uri As Uri = If(String.IsNullOrEmpty(l_str_accion), UltimaUrl, New Uri(UltimaUrl, l_str_accion))
        Return f_str_pedir(l_uri, l_str_cuerpo)
    End Function

    ' El elemento <p_str_etiqueta id="p_str_id"> de la última página, decodificado; sin p_bol_exigir, "" si no está.
    Public Function f_str_bloque(p_str_etiqueta As String, p_str_id As String, Optional p_bol_exigir As Boolean = True) As String
        ' The id must be exact and double-quoted. The match ends at the first closing tag of the
        ' same name, so a nested element of that tag ends the block early. A failed match gives ""
        ' when p_bol_exigir is False.
        Dim l_mt As Match = Regex.Match(Pagina, "<" & p_str_etiqueta & "\b[^>]*\bid=""" & p_str_id & """.*?</" & p_str_etiqueta & ">", RegexOptions.Singleline)
        Assert.True(l_mt.Success OrElse Not p_bol_exigir, "no " & p_str_id & " in the page")
        Return WebUtility.HtmlDecode(l_mt.Value)
    End Function

    ' El grupo 1 de p_str_patron en la última página (un nombre de campo); sin p_bol_exigir, "" si no está.
    Public Function f_str_nombre(p_str_patron As String, Optional p_bol_exigir As Boolean = True) As String
        Dim l_mt As Match = Regex.Match(Pagina, p_str_patron, RegexOptions.Singleline)
        Assert.True(l_mt.Success OrElse Not p_bol_exigir, "no field for " & p_str_patron)
        ' A failed match yields "" for group 1, which f_dic_reporte relies on.
        Return l_mt.Groups(1).Value
    End Function

    ' La casilla (input y etiqueta) cuya etiqueta es p_str_texto en la última página.
    Public Function f_str_casilla(p_str_texto As String) As String
        ' The checkbox must be a self-closing input immediately followed by its label with exactly
        ' this text.
        Dim l_mt As Match = Regex.Match(Pagina, "<input[^>]*type=""checkbox""[^>]*/><label for=""[^""]*"">" & Regex.Escape(p_str_texto) & "</label>")
        Assert.True(l_mt.Success, "no checkbox " & p_str_texto)
        Return l_mt.Value
    End Function

    ' Marca (o desmarca) esa casilla con su postback, junto con los campos de p_dic; devuelve la página.
    Public Function f_str_marcar(p_str_texto As String, Optional p_bol_marcar As Boolean = True, Optional p_dic As Dictionary(Of String, String) = Nothing) As String
        Dim l_str_casilla As String = f_str_casilla(p_str_texto)
        Dim l_str_nombre As String = Regex.Match(l_str_casilla, "name=""([^""]+)""").Groups(1).Value
        Dim l_mt_valor As Match = Regex.Match(l_str_casilla, "value=""([^""]*)""")
        ' When p_dic is given it is the same dictionary, so the caller's dictionary gains this
        ' entry.
        Dim l_dic As Dictionary(Of String, String) = If(p_dic, New Dictionary(Of String, String))
        ' Unmarking uses Nothing, which Enviar removes so the box posts as unchecked. The box's
        ' name is also the postback target, since a checkbox has no id match in Enviar.
        l_dic(l_str_nombre) = If(p_bol_marcar, If(l_mt_valor.Success, l_mt_valor.Groups(1).Value, "on"), Nothing)
        Return Enviar(l_str_nombre, l_dic)
    End Function

    ' El mensaje de msg_Error en la última página, decodificado; "" si no está.
    Public Function f_str_error() As String
        ' Inner text of the msg_Error list, decoded and trimmed; "" when the list is absent.
        Return WebUtility.HtmlDecode(Regex.Match(Pagina, "<ul\b[^>]*\bid=""msg_Error""[^>]*>(.*?)</ul>", RegexOptions.Singleline).Groups(1).Value).Trim()
    End Function

    ' Los pares nombre, valor como diccionario (un valor Nothing quita el campo en Enviar).
    Public Shared Function f_dic(ParamArray p_arr_pares() As String) As Dictionary(Of String, String)
        Dim l_dic As New Dictionary(Of String, String)
        ' Pairs are read two at a time, and a trailing odd name is ignored. A later pair with the
        ' same name overwrites an earlier one.
        For l_int As Integer = 0 To p_arr_pares.Length - 2 Step 2
            l_dic(p_arr_pares(l_int)) = p_arr_pares(l_int + 1)
        Next
        Return l_dic
    End Function

    ' Lo que un reporte completo pide (fechas, trabajos, horómetro, canal, duración de la actividad, presión de la
    ' lista de chequeo) y los pares dados; solo los campos que la última página tiene.
    Public Function f_dic_reporte(p_str_dia As String, p_str_desde As String, p_str_hasta As String, ParamArray p_arr_pares() As String) As Dictionary(Of String, String)
        Dim l_lst As New List(Of String) From {"txt_inicio", p_str_dia, "txt_horaInicio", p_str_desde, "txt_fin", p_str_dia, "txt_horaFin", p_str_hasta,
            "txt_trabajos", "Se cambió el aceite", "txt_horometro", "1300", "drp_canalServicio", "1", "grd_tiempos$ctl02$txt_duracion", "1",
            f_str_nombre("name=""(grd_chequeo[^""]*\$)hdd_idatributo""[^>]*value=""2""", False) & "txt_valor", "100"}
        ' The caller's pairs come after the defaults, so f_dic lets them override.
        l_lst.AddRange(p_arr_pares)
        Dim l_dic As Dictionary(Of String, String) = f_dic(l_lst.ToArray())
        ' Keeping only the names present in the page lets the same defaults fit pages with hidden
        ' sections. ToList copies the keys because a dictionary cannot change while its Keys are
        ' enumerated.
        For Each l_str As String In l_dic.Keys.ToList()
            If Not Pagina.Contains("name=""" & l_str & """") Then l_dic.Remove(l_str)
        Next
        Return l_dic
    End Function

    ' Lo que f_dic_reporte da para un reporte de ayer de p_int_hora a una hora más, con "Inspección general"
    ' marcada antes (su postback) si no lo está.
    Public Function f_dic_guardar(p_int_hora As Integer, ParamArray p_arr_pares() As String) As Dictionary(Of String, String)
        ' Marking posts back and replaces Pagina, so f_dic_reporte then reads the field names of
        ' the refreshed page.
        If Not f_str_casilla("Inspección general").Contains("checked") Then f_str_marcar("Inspección general")
        ' Example: hora 9 gives yesterday, 09:00 to 10:00, in dd/MM/yyyy format.
        Return f_dic_reporte(Date.Today.AddDays(-1).ToString("dd/MM/yyyy"), p_int_hora.ToString("00") & ":00", (p_int_hora + 1).ToString("00") & ":00", p_arr_pares)
    End Function

    ' Guarda ese reporte, que debe quedar guardado: vuelve a la orden 1.
    Public Sub s_guardar(p_int_hora As Integer, ParamArray p_arr_pares() As String)
        Enviar("lnk_guardar", f_dic_guardar(p_int_hora, p_arr_pares))
        ' A saved report answers with a 302 to order 1's form. AndAlso skips Redireccion, which
        ' has no value without a Location header, when the status differs. The page's error
        ' becomes the assertion message.
        Assert.True(Estado = 302 AndAlso Redireccion.EndsWith("/forms/doc/doc_documento_ot.aspx?id=1"), f_str_error())
    End Sub

    ' Lo que el CLI sqlite3 responde a p_str_sql sobre la base del sitio; @r es el último reporte.
    Public Shared Function f_str_sql(p_str_sql As String) As String
        Using l_prc As Process = Process.Start(New ProcessStartInfo("sqlite3", """" & Path.Combine(Raiz, "src", "App_Data", "samm.db") & """") With {
                .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True, .StandardOutputEncoding = Encoding.UTF8})
            ' Every "@r" in the text is replaced with a subquery for the highest report id, so the
            ' SQL can name the last report.
            l_prc.StandardInput.Write(p_str_sql.Replace("@r", "(select max(id) from ort_reporteTecnico)"))
            l_prc.StandardInput.Close()
            Dim l_str As String = l_prc.StandardOutput.ReadToEnd()
            l_prc.WaitForExit()
            ' Rows come back one per line in sqlite3's default list format; carriage returns are
            ' removed for comparisons.
            Return l_str.Trim().Replace(vbCr, "")
        End Using
    End Function

    ' p_str_sql (parámetros como pares @nombre, valor) sobre la base de pruebas, por la capa de datos.
    Public Shared Function f_dtt_consultar(p_str_sql As String, ParamArray p_arr_parametros() As Object) As DataTable
        ' Runs on the test database through the data layer, unlike f_str_sql, which runs on the
        ' site database. The connection is closed once the table is filled.
        Using l_cnn As System.Data.Common.DbConnection = registro.f_cnn_conexion()
            Return registro.f_dtt_ejecutar(l_cnn, Nothing, p_str_sql, p_arr_parametros)
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Sends TERM to the host process, then waits up to 20 s for it to end. The guard covers a
        ' host that has already ended.
        If m_prc_host IsNot Nothing AndAlso Not m_prc_host.HasExited Then
            Process.Start("kill", "-TERM " & m_prc_host.Id).WaitForExit()
            m_prc_host.WaitForExit(20000)
        End If
    End Sub

    ''' <summary>
    ''' An attribute run is any mix of characters other than "&gt;" and quotes, plus whole quoted
    ''' strings.
    ''' </summary>
    Private Const m_str_atributos As String = "(?:[^>""']|""[^""]*""|'[^']*')*"

    Private Shared Function f_str_atributo(p_str_atributos As String, p_str_nombre As String) As String
        ' Each attribute is a name with an optional double-quoted, single-quoted or unquoted
        ' value. Only one value group matches, so joining them gives the value. A bare attribute
        ' such as checked yields "", not Nothing, which is why callers test for Nothing to detect
        ' presence.
        For Each l_mt As Match In Regex.Matches(p_str_atributos, "([^\s=/>]+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")
            If String.Equals(l_mt.Groups(1).Value, p_str_nombre, StringComparison.OrdinalIgnoreCase) Then
                Return WebUtility.HtmlDecode(l_mt.Groups(2).Value & l_mt.Groups(3).Value & l_mt.Groups(4).Value)
            End If
        Next
        Return Nothing
    End Function

    Private Function f_str_pedir(p_uri As Uri, p_str_cuerpo As String) As String
        Dim l_req As HttpWebRequest = CType(WebRequest.Create(p_uri), HttpWebRequest)
        l_req.CookieContainer = m_ckc_cookies
        ' Redirects are not followed, so a test sees the 302 and its Location. The shared
        ' container carries the session across requests.
        l_req.AllowAutoRedirect = False
        l_req.Timeout = 300000
        l_req.ReadWriteTimeout = 300000
        If p_str_cuerpo IsNot Nothing Then
            l_req.Method = "POST"
            l_req.ContentType = "application/x-www-form-urlencoded"
            Dim l_byt As Byte() = Encoding.UTF8.GetBytes(p_str_cuerpo)
            Using l_st As Stream = l_req.GetRequestStream()
                l_st.Write(l_byt, 0, l_byt.Length)
            End Using
        End If
        Dim l_resp As HttpWebResponse
        Try
            l_resp = CType(l_req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            l_resp = CType(ex.Response, HttpWebResponse)
        End Try
        Using l_resp
            Using l_rd As New StreamReader(l_resp.GetResponseStream(), Encoding.UTF8)
                ' Every response, including a redirect, replaces the state the helpers read.
                Pagina = l_rd.ReadToEnd()
            End Using
            UltimaUrl = p_uri
            Estado = CInt(l_resp.StatusCode)
            Redireccion = l_resp.Headers("Location")
        End Using
        If Estado >= 500 Then
            ' Server errors fail the test at once. The message holds the page text with style and
            ' script removed and tags and blank lines collapsed into line breaks.
            Throw New Exception("HTTP " & Estado & " " & p_uri.ToString() & vbLf & Regex.Replace(Regex.Replace(Pagina, "<style.*?</style>|<script.*?</script>", "", RegexOptions.Singleline), "<[^>]*>|(\s*\n)+", vbLf).Trim())
        End If
        Return Pagina
    End Function

    Private Sub s_anotar(p_str As String)
        ' Nothing marks the end of a stream and is not recorded.
        If p_str Is Nothing Then Return
        SyncLock m_sb_salida
            m_sb_salida.AppendLine(p_str)
        End SyncLock
    End Sub

    Private Sub s_esperar_host()
        Dim l_dat_limite As DateTime = DateTime.Now.AddSeconds(180)
        Do
            ' A host that has already ended fails at once with its output, instead of waiting out
            ' the limit.
            If m_prc_host.HasExited Then Throw New Exception("./run serve ended: " & m_sb_salida.ToString())
            Try
                Dim l_req As HttpWebRequest = CType(WebRequest.Create(Url & "/"), HttpWebRequest)
                l_req.Timeout = 60000
                Using l_resp As WebResponse = l_req.GetResponse()
                End Using
                Return
            Catch ex As WebException When ex.Response IsNot Nothing AndAlso CInt(CType(ex.Response, HttpWebResponse).StatusCode) < 502
                Return
            Catch ex As WebException
            End Try
            If DateTime.Now > l_dat_limite Then
                ' Stops the host before failing, so no server is left running.
                Dispose()
                Throw New Exception("the site did not answer at " & Url & ": " & m_sb_salida.ToString())
            End If
            System.Threading.Thread.Sleep(500)
        Loop
    End Sub

    Private Shared Function f_int_puerto_libre() As Integer
        ' Port 0 makes the system pick a free loopback port. The listener is stopped so the host
        ' can bind that port.
        Dim l_tcp As New System.Net.Sockets.TcpListener(IPAddress.Loopback, 0)
        l_tcp.Start()
        Dim l_int As Integer = CType(l_tcp.LocalEndpoint, IPEndPoint).Port
        l_tcp.Stop()
        Return l_int
    End Function

    Private Shared Function f_str_raiz() As String
        Dim l_str As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the binaries to the first folder holding both the run file and a src
        ' folder. TrimEnd makes GetDirectoryName go up one level, and at the root it returns
        ' Nothing, which ends the loop.
        Do While l_str IsNot Nothing AndAlso Not (File.Exists(Path.Combine(l_str, "run")) AndAlso Directory.Exists(Path.Combine(l_str, "src")))
            l_str = Path.GetDirectoryName(l_str.TrimEnd("/"c))
        Loop
        Return l_str
    End Function
End Class
