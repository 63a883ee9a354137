''' <summary>
''' Acts as a small browser whose state lives in the module. SignIn creates a client that does not
''' follow redirects and then signs in, so it must run before the other calls. Open keeps the last
''' URL, the response and the page text. PostBack sends the last page's hidden fields back to that
''' same URL. Sql reads the same database through the sqlite3 tool.
''' </summary>
Module Browser
    Private client As HttpClient, path As String
    Public Page As String, Response As HttpResponseMessage

    Public Sub SignIn(Optional query As String = "UserID=DOMAIN%5Cadmin")
        client = New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {
            .BaseAddress = New Uri("http://127.0.0.1:" & Environment.GetEnvironmentVariable("PORT"))}
        Open("/signin.axd?ScreenResolution=1920x1080&ReturnUrl=/folders.aspx&" & query)
        Open("/folders.aspx")
    End Sub

    Public Function Sql(text As String) As String
        Return Process.Start(New ProcessStartInfo("sqlite3", {Environment.GetEnvironmentVariable("DB"), text}) With {.RedirectStandardOutput = True}).StandardOutput.ReadToEnd()
    End Function

    Public Sub Open(url As String, Optional form As HttpContent = Nothing)
        path = url
        Response = If(form Is Nothing, client.GetAsync(url), client.PostAsync(url, form)).Result
        Page = Response.Content.ReadAsStringAsync().Result
    End Sub

    ' Posts the page's hidden fields and "name=value" fields.
    Public Sub PostBack(target As String, ParamArray fields() As String)
        ' Only inputs whose id starts with two underscores are carried over, such as __VIEWSTATE.
        ' Fields given by the caller then overwrite them.
        Dim form = Regex.Matches(Page, "id=""(__\w+)"" value=""(.*?)""").ToDictionary(Function(m) m.Groups(1).Value, Function(m) m.Groups(2).Value)
        form("__EVENTTARGET") = target
        For Each field In fields
            form(field.Split("=")(0)) = field.Split("=")(1)
        Next
        Open(path, New FormUrlEncodedContent(form))
    End Sub

    Public Function Location() As String
        Return Response.Headers.Location.OriginalString
    End Function

    Public Function Folders() As String
        Return String.Join(" ", Regex.Matches(Page, "EditFolderButton.*?>(.*?)<").Select(Function(m) m.Groups(1).Value))
    End Function
End Module
