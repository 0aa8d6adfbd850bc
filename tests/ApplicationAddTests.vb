'
' The Application add page with its logo upload and detail grids
'
Public Class ApplicationAddTests
    ''' <summary>
    ''' Read once for the class from the test output folder. Several tests post these bytes as a
    ''' logo or photo and then compare the uploaded file with them byte for byte.
    ''' </summary>
    Private Shared ReadOnly Png As Byte() = IO.File.ReadAllBytes(IO.Path.Combine(AppContext.BaseDirectory, "logo.png"))

    ' The add form's fields, filled, with the given name and changes (name, value, ...)
    Private Shared Function Form(ByVal name As String, ParamArray changes() As String) As String()
        ' Names and values alternate, so even indexes hold names. a_Logo starts as 3 and
        ' x_Show_About as 1, while the other Show flags are not posted at all.
        Dim fields As New List(Of String) From {"a_add", "A", "a_Logo", "3", "x_ApplicationName", name, "x_Description", "About " & name,
            "x_Show_About", "1", "x_URLTitleAR", "url-" & name, "x_BrowserTitleAR", "Title " & name, "x_MetaKeywordAR", "keywords", "x_MetaDescriptionAR", "description"}
        ' Each change pair either overwrites an existing field's value or is appended. Example:
        ' Form("X", "x_URLTitleAR", "kept url") finds x_URLTitleAR at index 10 and sets index 11,
        ' while Form("X", "key_count", "3") finds nothing and adds both items at the end.
        For i As Integer = 0 To changes.Length - 1 Step 2
            Dim at As Integer = fields.IndexOf(changes(i))
            ' An odd index means the text matched a value rather than a name, so the pair is
            ' appended instead of overwriting that value.
            If at >= 0 AndAlso at Mod 2 = 0 Then
                fields(at + 1) = changes(i + 1)
            Else
                fields.Add(changes(i))
                fields.Add(changes(i + 1))
            End If
        Next
        Return fields.ToArray()
    End Function

    ''' <summary>
    ''' Tests use this count of rows with exactly this name to show that a refused post stored
    ''' nothing.
    ''' </summary>
    Private Shared Function Count(ByVal name As String) As Long
        Return CLng(Db("SELECT COUNT(*) FROM Application WHERE ApplicationName = '" & name & "'"))
    End Function

    <Fact>
    Public Sub AnApplicationIsAddedWithItsLogoFlagsUserAndDate()
        Dim client As HttpClient = SignedInClient()
        ' The blank form must carry a file input for the logo, no unrendered server tags, and the
        ' client-side required-field script for the name.
        Dim blank As String = Text(GetPage(client, "Applicationadd.aspx"))
        Assert.Contains("<input type=""file"" name=""x_Logo""", blank)
        Assert.DoesNotContain("<%", blank)
        Assert.Contains(""" - Application Name"");", blank)
        ' x_Show_Terms is appended as "0". Show_FAQ and the website flag are never posted, yet the
        ' row is expected to hold 0 for them.
        Dim response As HttpResponseMessage = PostMultipart(client, "Applicationadd.aspx", Form("Added app", "x_Show_Terms", "0"), "x_Logo", "added.png", Png)
        Assert.Equal("/Admin/Applicationlist.aspx", Target(response))
        ' Joining the columns with || lets one query check five values. The final 1 is the user id
        ' expected for the signed-in user.
        Assert.Equal("1|0|0|0|1", CStr(Db("SELECT Show_About || '|' || Show_Terms || '|' || Show_FAQ || '|' || Show_The_Travel_System_Website || '|' || UserID_Add FROM Application WHERE ApplicationName = 'Added app'")))
        Dim added As DateTime = DateTime.Parse(CStr(Db("SELECT Date_Add FROM Application WHERE ApplicationName = 'Added app'")))
        ' Date_Add only has to fall within five minutes of the test machine's clock, which leaves
        ' room for request time and small clock drift.
        Assert.True(Math.Abs((DateTime.Now - added).TotalMinutes) < 5)
        Dim logo As String = CStr(Db("SELECT Logo FROM Application WHERE ApplicationName = 'Added app'"))
        ' The stored name starts with the uploaded file's base name, and the file in the upload
        ' folder must hold exactly the posted bytes.
        Assert.StartsWith("added", logo)
        Assert.Equal(Png, IO.File.ReadAllBytes(IO.Path.Combine(UploadFolder, logo)))
        ' The success message is carried to the next request in the same session.
        Assert.Contains("Add succeeded", Text(GetPage(client, "Applicationadd.aspx")))
    End Sub

    <Fact>
    Public Sub MissingFieldsBringTheFormBackWithAMessageEach()
        ' The name and browser title are emptied and no file is sent, so three required fields are
        ' missing. The URL title is changed to check that entered values survive the failed post.
        Dim response As HttpResponseMessage = PostMultipart(SignedInClient(), "Applicationadd.aspx", Form("", "x_BrowserTitleAR", "", "x_URLTitleAR", "kept url"))
        ' A failed validation re-renders the form with 200 instead of redirecting.
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Dim html As String = Text(response)
        ' There is one message per missing field, in form order, joined by <br />.
        Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Application Name<br />Please enter required field - Logo<br />Please enter required field - Browser Title (Arabic)</p>", html)
        Assert.Contains("value=""kept url""", html)
        ' The description was built from the empty name, so it comes back as exactly "About ".
        Assert.Contains("<textarea name=""x_Description"" id=""x_Description"" cols=""35"" rows=""4"">About </textarea>", html)
    End Sub

    <Fact>
    Public Sub ALogoOfAWrongTypeOrOverTheSizeLimitIsRefused()
        Dim client As HttpClient = SignedInClient()
        ' The .txt name is refused even though the bytes are a real PNG, so the type check goes by
        ' the file name.
        Assert.Contains("File type is not allowed.", Text(PostMultipart(client, "Applicationadd.aspx", Form("Text logo"), "x_Logo", "logo.txt", Png)))
        ' A VB upper bound of 2000000 gives 2000001 bytes, one byte over the limit named in the
        ' message.
        Dim big(2000000) As Byte
        Assert.Contains("Max. file size (2000000 bytes) exceeded.", Text(PostMultipart(client, "Applicationadd.aspx", Form("Big logo"), "x_Logo", "big.png", big)))
        Assert.Equal(0L, Count("Text logo") + Count("Big logo"))
    End Sub

    <Fact>
    Public Sub ACopyKeepsTheSourceLogo()
        ' The insert and last_insert_rowid run in one command on one connection, so ExecuteScalar
        ' returns the new row's id.
        Dim id As Long = CLng(Db("INSERT INTO Application (ApplicationName, Description, Logo, URLTitleAR, BrowserTitleAR, MetaKeywordAR, MetaDescriptionAR) VALUES ('Source app', 'd', 'source.png', 'u', 'b', 'k', 'm'); SELECT last_insert_rowid()"))
        Dim client As HttpClient = SignedInClient()
        ' Passing ApplicationID fills the add form from the source row and sets the logo radio to
        ' 1 instead of the default 3.
        Dim html As String = Text(GetPage(client, "Applicationadd.aspx?ApplicationID=" & id))
        Assert.Contains("value=""Source app""", html)
        Assert.Contains("<input type=""radio"" name=""a_Logo"" id=""a_Logo"" value=""1"" checked=""checked"">", html)
        ' No file is posted, so the stored logo can only come from the source row through
        ' a_Logo=1. Target is called only to assert the redirect.
        Target(PostMultipart(client, "Applicationadd.aspx", Form("Copied app", "a_Logo", "1")))
        Assert.Equal("source.png", CStr(Db("SELECT Logo FROM Application WHERE ApplicationName = 'Copied app'")))
        ' The copy adds a new row and leaves the source untouched.
        Assert.Equal(1L, Count("Source app"))
    End Sub

    <Fact>
    Public Sub DetailTitlesAreAddedWithTheMasterAndBlankRowsSkipped()
        Dim client As HttpClient = SignedInClient()
        ' showdetail=ApplicationDetails adds detail rows whose fields carry a row-number prefix,
        ' and a third row must be rendered.
        Assert.Contains("<input type=""text"" name=""x3_Title""", Text(GetPage(client, "Applicationadd.aspx?showdetail=ApplicationDetails")))
        ' key_count tells the page how many detail rows to read. Row 2's title is empty.
        Dim response As HttpResponseMessage = PostMultipart(client, "Applicationadd.aspx", Form("App with details", "key_count", "3", "x1_Title", "First detail", "x2_Title", "", "x3_Title", "Third detail"), "x_Logo", "d.png", Png)
        Dim id As Long = CLng(Db("SELECT ApplicationID FROM Application WHERE ApplicationName = 'App with details'"))
        ' When details are posted, the redirect goes to the detail list filtered by the new
        ' master's id.
        Assert.Equal("/Admin/ApplicationDetailslist.aspx?showmaster=Application&ApplicationID=" & id, Target(response))
        ' Ordered by detail id, only rows 1 and 3 are present, so the blank row was skipped rather
        ' than stored.
        Assert.Equal("First detail|Third detail", CStr(Db("SELECT group_concat(Title, '|') FROM (SELECT Title FROM ApplicationDetails WHERE ApplicationID = " & id & " ORDER BY ApplicationDetailsID)")))
    End Sub

    <Fact>
    Public Sub APhotoRowIsSavedAndAWrongPhotoStopsTheAdd()
        Dim client As HttpClient = SignedInClient()
        ' The posts carry no showdetail, so this earlier GET in the same session is what makes the
        ' page read photo rows.
        GetPage(client, "Applicationadd.aspx?showdetail=ApplicationPhoto")
        ' A .txt photo in row 1 refuses the whole add, master included.
        Assert.Contains("File type is not allowed.", Text(PostMultipart(client, "Applicationadd.aspx", Form("App with a text photo", "key_count", "3"), "x_Logo", "p.png", Png, "x1_Photo", "photo.txt", Png)))
        Assert.Equal(0L, Count("App with a text photo"))
        ' Only row 2 gets a photo; rows 1 and 3 are left without one.
        Target(PostMultipart(client, "Applicationadd.aspx", Form("App with a photo", "key_count", "3"), "x_Logo", "p.png", Png, "x2_Photo", "photo.png", Png))
        Dim photo As String = CStr(Db("SELECT Photo FROM ApplicationPhoto p JOIN Application a ON a.ApplicationID = p.ApplicationID WHERE a.ApplicationName = 'App with a photo'"))
        Assert.Equal(Png, IO.File.ReadAllBytes(IO.Path.Combine(UploadFolder, photo)))
    End Sub

    <Fact>
    Public Sub AFailedDetailInsertRollsTheMasterBack()
        ' The trigger aborts only the second detail's insert, which comes after the master and
        ' first detail would have been written.
        Db("CREATE TRIGGER RefuseDetail BEFORE INSERT ON ApplicationDetails WHEN new.Title = 'Refused detail' BEGIN SELECT RAISE(ABORT, 'detail refused'); END")
        ' Finally drops the trigger even when an assertion fails, so it cannot reach other tests
        ' using the same database file.
        Try
            Dim client As HttpClient = SignedInClient()
            GetPage(client, "Applicationadd.aspx?showdetail=ApplicationDetails")
            Dim response As HttpResponseMessage = PostMultipart(client, "Applicationadd.aspx", Form("Rolled back app", "key_count", "2", "x1_Title", "Good detail", "x2_Title", "Refused detail"), "x_Logo", "r.png", Png)
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Dim html As String = Text(response)
            ' The RAISE text from the database appears inside the error message.
            Assert.Matches("<p class=""ewErrorMessage"">[^<]*detail refused", html)
            Assert.Contains("value=""Refused detail""", html)
            ' Neither the master nor the first detail remains, so the whole add was rolled back
            ' together.
            Assert.Equal(0L, Count("Rolled back app"))
            Assert.Equal(0L, CLng(Db("SELECT COUNT(*) FROM ApplicationDetails WHERE Title = 'Good detail'")))
        Finally
            Db("DROP TRIGGER RefuseDetail")
        End Try
    End Sub
End Class
