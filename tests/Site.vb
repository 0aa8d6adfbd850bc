'
' The running site (started by ./test) and its database file
'
Public Module Site
    ''' <summary>
    ''' Built from environment variables set before the run. The trailing slash makes relative page
    ''' names resolve under /Admin/.
    ''' </summary>
    Public ReadOnly BaseUrl As String = Environment.GetEnvironmentVariable("SITE_URL") & "/Admin/"
    Public ReadOnly DbFile As String = Environment.GetEnvironmentVariable("DB_FILE")
    ''' <summary>
    ''' Tests look here for uploaded files to compare their bytes.
    ''' </summary>
    Public ReadOnly UploadFolder As String = IO.Path.Combine(Environment.GetEnvironmentVariable("SITE_DIR"), "upload")

    ' A browser-like client: cookies kept, redirects left to the test
    Public Function NewClient(Optional ByVal cookies As CookieContainer = Nothing) As HttpClient
        ' A passed container lets tests prepare or move cookies between clients. With redirects
        ' off, a test sees the 302 itself and reads it through Target.
        Dim handler As New HttpClientHandler With {.CookieContainer = If(cookies, New CookieContainer()), .AllowAutoRedirect = False}
        Return New HttpClient(handler) With {.BaseAddress = New Uri(BaseUrl)}
    End Function

    Public Function GetPage(ByVal client As HttpClient, ByVal url As String) As HttpResponseMessage
        ' Blocks on the task with .Result, so tests stay synchronous.
        Return client.GetAsync(url).Result
    End Function

    Public Function Text(ByVal response As HttpResponseMessage) As String
        Return response.Content.ReadAsStringAsync().Result
    End Function

    Public Function PostForm(ByVal client As HttpClient, ByVal url As String, ByVal ParamArray fields() As String) As HttpResponseMessage
        Dim pairs As New List(Of KeyValuePair(Of String, String))
        ' Arguments alternate name and value. Repeated names are kept as separate pairs, which
        ' lets key_m be sent more than once.
        For i As Integer = 0 To fields.Length - 1 Step 2
            pairs.Add(New KeyValuePair(Of String, String)(fields(i), fields(i + 1)))
        Next
        Return client.PostAsync(url, New FormUrlEncodedContent(pairs)).Result
    End Function

    ' A multipart post as a form with enctype="multipart/form-data" sends it: name/value pairs,
    ' then files as name, file name, content
    Public Function PostMultipart(ByVal client As HttpClient, ByVal url As String, ByVal fields() As String, ParamArray files() As Object) As HttpResponseMessage
        Dim content As New MultipartFormDataContent()
        For i As Integer = 0 To fields.Length - 1 Step 2
            content.Add(New StringContent(fields(i + 1)), fields(i))
        Next
        ' Files come in triples of field name, file name and bytes. The third item must be a Byte
        ' array for the cast to succeed.
        For i As Integer = 0 To files.Length - 1 Step 3
            content.Add(New ByteArrayContent(CType(files(i + 2), Byte())), CStr(files(i)), CStr(files(i + 1)))
        Next
        Return client.PostAsync(url, content).Result
    End Function

    Public Function SignIn(ByVal client As HttpClient, Optional ByVal password As String = "travel", Optional ByVal remember As Boolean = False) As HttpResponseMessage
        ' Always signs in as admin. rememberme is sent as "1" or as an empty value.
        Return PostForm(client, "login.aspx", "username", "admin", "password", password, "rememberme", If(remember, "1", ""))
    End Function

    ' Run SQL straight on the database file, return the first value
    Public Function Db(ByVal sql As String) As Object
        ' Each call opens its own connection with no explicit transaction, so each statement is
        ' committed on its own and sees what the site has written.
        Using conn As New Microsoft.Data.Sqlite.SqliteConnection("Data Source=" & DbFile)
            conn.Open()
            Using cmd As Microsoft.Data.Sqlite.SqliteCommand = conn.CreateCommand()
                cmd.CommandText = sql
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Function SignedInClient() As HttpClient
        Dim client As HttpClient = NewClient()
        ' The response is ignored; what counts is the session cookie now stored in the client's
        ' container.
        SignIn(client)
        Return client
    End Function

    ' Redirect target of a response, as a path of the site
    Public Function Target(ByVal response As HttpResponseMessage) As String
        ' Fails the test unless the response is a 302.
        Assert.Equal(HttpStatusCode.Found, response.StatusCode)
        ' Location may be relative, so it is resolved against BaseUrl before taking the path and
        ' query.
        Return New Uri(New Uri(BaseUrl), response.Headers.Location).PathAndQuery
    End Function
End Module
