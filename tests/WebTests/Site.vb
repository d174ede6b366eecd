' What the web tests share: a browser over HTTP that keeps its cookies and posts forms back,
' and plain access to the site's database.
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Browser
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("TORDALOR_URL"), "http://127.0.0.1:8080/")
    Private ReadOnly cookies As New CookieContainer
    Public Html As String
    Public Url As Uri
    Public Disposition As String

    Public Function Open(path As String, Optional body As String = Nothing, Optional type As String = "application/x-www-form-urlencoded", Optional follow As Boolean = True) As String
        Dim req = CType(WebRequest.Create(New Uri(New Uri(BaseUrl), path)), HttpWebRequest)
        req.CookieContainer = cookies
        req.AllowAutoRedirect = follow
        If body IsNot Nothing Then
            req.Method = "POST"
            req.ContentType = type
            Dim bytes = Encoding.UTF8.GetBytes(body)
            Using s = req.GetRequestStream()
                s.Write(bytes, 0, bytes.Length)
            End Using
        End If
        Dim resp As HttpWebResponse
        Try
            resp = CType(req.GetResponse(), HttpWebResponse)
        Catch ex As WebException When ex.Response IsNot Nothing
            Throw New Exception(New IO.StreamReader(ex.Response.GetResponseStream()).ReadToEnd(), ex)
        End Try
        Using reader As New IO.StreamReader(resp.GetResponseStream(), Encoding.UTF8)
            Url = resp.ResponseUri
            Disposition = resp.Headers("Content-Disposition")
            Html = reader.ReadToEnd()
            resp.Close()
        End Using
        Return Html
    End Function

    Public Shared Function Attr(tag As String, name As String) As String
        Dim m = Regex.Match(tag, "\s" & name & "=""([^""]*)""", RegexOptions.IgnoreCase)
        Return If(m.Success, WebUtility.HtmlDecode(m.Groups(1).Value), Nothing)
    End Function

    ''' <summary>The form name of the control whose ID is id (a control inside a user control is named ctlNN$id).</summary>
    Public Function FieldName(id As String) As String
        Dim m = Regex.Match(Html, "name=""([^""]*\$)?" & Regex.Escape(id) & """")
        If m.Success Then Return m.Groups(1).Value & id
        m = Regex.Match(Html, "__doPostBack\(&#39;([^&]*\$)?" & Regex.Escape(id) & "&#39;|__doPostBack\('([^']*\$)?" & Regex.Escape(id) & "'")
        Return If(m.Success, m.Groups(1).Value & m.Groups(2).Value & id, id)
    End Function

    ''' <summary>Posts the page's form back as a click on button (a submit button or a link button),
    ''' with the fields the page holds, changed by the id/value pairs given.</summary>
    Public Function Submit(button As String, ParamArray fields() As String) As String
        Dim form As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>", RegexOptions.IgnoreCase)
            Dim name = Attr(m.Value, "name"), type = If(Attr(m.Value, "type"), "text").ToLower()
            If name Is Nothing OrElse type = "submit" OrElse type = "button" OrElse type = "image" Then Continue For
            If (type = "checkbox" OrElse type = "radio") AndAlso Not m.Value.Contains("checked") Then Continue For
            form(name) = If(Attr(m.Value, "value"), If(type = "checkbox", "on", ""))
        Next
        For Each m As Match In Regex.Matches(Html, "<select[^>]*name=""([^""]+)""[^>]*>(.*?)</select>", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            Dim opt = Regex.Match(m.Groups(2).Value, "<option[^>]*selected[^>]*>", RegexOptions.IgnoreCase)
            If Not opt.Success Then opt = Regex.Match(m.Groups(2).Value, "<option[^>]*>", RegexOptions.IgnoreCase)
            If opt.Success Then form(m.Groups(1).Value) = Attr(opt.Value, "value")
        Next
        For i = 0 To fields.Length - 2 Step 2
            If fields(i + 1) Is Nothing Then form.Remove(FieldName(fields(i))) Else form(FieldName(fields(i))) = fields(i + 1)
        Next
        Dim target = FieldName(button)
        If Regex.IsMatch(Html, "<input[^>]*name=""" & Regex.Escape(target) & """") Then
            form(target) = "x"
        Else
            form("__EVENTTARGET") = target
            form("__EVENTARGUMENT") = ""
        End If
        Dim action = Attr(Regex.Match(Html, "<form[^>]*>", RegexOptions.IgnoreCase).Value, "action")
        Dim body = String.Join("&", form.Select(Function(kv) Uri.EscapeDataString(kv.Key) & "=" & Uri.EscapeDataString(kv.Value)))
        Return Open(New Uri(Url, action).ToString(), body)
    End Function

    ''' <summary>Signs in as the login page's script does: the hidden password is the first 22 characters
    ''' of Base64(MD5(typed password and challenge)).</summary>
    Public Function Login(user As String, password As String) As String
        Open("UI/Pages/login.aspx")
        Dim challenge = Attr(Regex.Match(Html, "<input[^>]*id=""challenge""[^>]*>").Value, "value")
        Dim hash = Convert.ToBase64String(System.Security.Cryptography.MD5.Create().ComputeHash(Encoding.ASCII.GetBytes(password & challenge)))
        Return Submit("btnStart", "txtUserName", user, "txtPassword", password, "password", hash.Substring(0, 22))
    End Function
End Class

Public Module Db
    Public ReadOnly ConnectionString As String = "Host=127.0.0.1;Port=" & If(Environment.GetEnvironmentVariable("TORDALOR_DB_PORT"), "5433") & ";Database=tordalor;Username=tordalor;Pooling=false"

    ''' <summary>Runs sql with the values as @p0, @p1, … and gives the first column of the first row.</summary>
    Public Function Exec(sql As String, ParamArray values() As Object) As Object
        Using c As New NpgsqlConnection(ConnectionString)
            c.Open()
            Using cmd As New NpgsqlCommand(sql, c)
                For i = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function
End Module

''' <summary>The site's switches: its two CFG files, read when the application starts, and its run mode in the registry.</summary>
Public Module SiteConfig
    Public ReadOnly Root As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../../TORDALORWebUIPages/src"))

    ''' <summary>Sets KEY=VALUE lines in IBMISSVR.CFG / IBMISLIS.CFG, then restarts the application so that it reads them.</summary>
    Public Sub Configure(ParamArray settings() As String)
        For Each file In {"IBMISSVR.CFG", "IBMISLIS.CFG"}
            Dim path = IO.Path.Combine(Root, file), text = IO.File.ReadAllText(path)
            For Each setting In settings
                text = Regex.Replace(text, "(?m)^" & setting.Split("="c)(0) & "=[^\r\n]*", setting)
            Next
            IO.File.WriteAllText(path, text)
        Next
        IO.File.SetLastWriteTimeUtc(IO.Path.Combine(Root, "web.config"), DateTime.UtcNow)
        Threading.Thread.Sleep(3000)
        Call New Browser().Open("UI/Pages/login.aspx")
    End Sub

    ''' <summary>The texts of the site's event log entries: Mono writes them as files below MONO_EVENTLOG_TYPE=local:folder.</summary>
    Public Function EventLogEntries() As List(Of String)
        Dim folder = Environment.GetEnvironmentVariable("MONO_EVENTLOG_TYPE").Substring("local:".Length)
        Return IO.Directory.GetFiles(folder, "*", IO.SearchOption.AllDirectories).Select(AddressOf IO.File.ReadAllText).ToList()
    End Function

    ''' <summary>Writes the run mode as the site keeps it (Mono's registry, MONO_REGISTRY_PATH).</summary>
    Public Sub SetRunMode(mode As Integer)
        Using key = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\ISec\Server")
            key.SetValue("RunMode", mode)
        End Using
    End Sub
End Module
