'
' The CompanyAwardsDictionary add page
'
Public Class CompanyAwardsDictionaryAddTests
    ''' <summary>
    ''' Tests use this to show that a refused post added no row with the title.
    ''' </summary>
    Private Shared Function Count(ByVal title As String) As Long
        Return CLng(Db("SELECT COUNT(*) FROM CompanyAwardsDictionary WHERE Title = '" & title & "'"))
    End Function

    <Fact>
    Public Sub AnEntryIsAddedWithTheChosenAwardAndLanguage()
        Dim client As HttpClient = SignedInClient()
        Dim html As String = Text(GetPage(client, "CompanyAwardsDictionaryadd.aspx"))
        ' The lookups list names with their ids as option values. The line break after each option
        ' tag is part of the rendered markup.
        Assert.Contains("<option value=""2"">" & vbCrLf & "Best Service", html)
        Assert.Contains("<option value=""1"">" & vbCrLf & "Arabic", html)
        ' Client-side validation builds the Title message from a language phrase.
        Assert.Contains("ewLanguage.Phrase(""EnterRequiredField"") + "" - Title"");", html)
        ' "t" names the table. Award 2 and language 1 must be stored exactly as posted.
        Dim response As HttpResponseMessage = PostForm(client, "CompanyAwardsDictionaryadd.aspx", "t", "CompanyAwardsDictionary", "a_add", "A", "x_AwardsID", "2", "x_LanguageID", "1", "x_Title", "Service award title")
        Assert.Equal("/Admin/CompanyAwardsDictionarylist.aspx", Target(response))
        Assert.Equal("2|1", CStr(Db("SELECT AwardsID || '|' || LanguageID FROM CompanyAwardsDictionary WHERE Title = 'Service award title'")))
        ' The success message shows on the next GET of the add page.
        Assert.Contains("<p class=""ewSuccessMessage"">Add succeeded</p>", Text(GetPage(client, "CompanyAwardsDictionaryadd.aspx")))
    End Sub

    <Fact>
    Public Sub MissingLanguageOrTitleBringsTheFormBackWithTheEnteredValues()
        Dim client As HttpClient = SignedInClient()
        ' The language is empty while a title is given. The title and the chosen award must come
        ' back on the redisplayed form.
        Dim response As HttpResponseMessage = PostForm(client, "CompanyAwardsDictionaryadd.aspx", "a_add", "A", "x_AwardsID", "1", "x_LanguageID", "", "x_Title", "Entry without language")
        Assert.Equal(HttpStatusCode.OK, response.StatusCode)
        Dim html As String = Text(response)
        Assert.Contains("<p class=""ewErrorMessage"">Please enter required field - Language</p>", html)
        Assert.Contains("value=""Entry without language""", html)
        ' Award 1 stays selected in the redisplayed dropdown.
        Assert.Contains("<option value=""1"" selected=""selected"">", html)
        ' A second post with an empty title gets its own required-field message.
        Assert.Contains("Please enter required field - Title", Text(PostForm(client, "CompanyAwardsDictionaryadd.aspx", "a_add", "A", "x_LanguageID", "2", "x_Title", "")))
        Assert.Equal(0L, Count("Entry without language"))
    End Sub

    <Fact>
    Public Sub AnAwardFixedByItsMasterIsShownByNameAndStored()
        Dim client As HttpClient = SignedInClient()
        ' showmaster with AwardsID fixes the award. It is shown by name with a hidden input, and
        ' no select is rendered.
        Dim html As String = Text(GetPage(client, "CompanyAwardsDictionaryadd.aspx?showmaster=CompanyAwards&AwardsID=2"))
        Assert.Contains("<div>Best Service</div>", html)
        Assert.Contains("<input type=""hidden"" id=""x_AwardsID"" name=""x_AwardsID"" value=""2"">", html)
        Assert.DoesNotContain("<select id=""x_AwardsID""", html)
        ' The post sends award 1, but award 2 is stored, so the master key fixed in the session
        ' wins over the posted value.
        Target(PostForm(client, "CompanyAwardsDictionaryadd.aspx", "a_add", "A", "x_AwardsID", "1", "x_LanguageID", "2", "x_Title", "Fixed award title"))
        Assert.Equal(2L, CLng(Db("SELECT AwardsID FROM CompanyAwardsDictionary WHERE Title = 'Fixed award title'")))
    End Sub

    <Fact>
    Public Sub ACopyKeyFillsTheFormAndAnUnknownOneGoesToTheList()
        Dim id As Long = CLng(Db("INSERT INTO CompanyAwardsDictionary (AwardsID, LanguageID, Title) VALUES (1, 2, 'Copied title'); SELECT last_insert_rowid()"))
        Dim client As HttpClient = SignedInClient()
        ' A copy key fills the add form with the source row's values.
        Assert.Contains("value=""Copied title""", Text(GetPage(client, "CompanyAwardsDictionaryadd.aspx?CompanyAwardsDictionaryID=" & id)))
        ' An unknown copy key redirects to the list. Its message appears on the session's next
        ' page, here the add page.
        Assert.Equal("/Admin/CompanyAwardsDictionarylist.aspx", Target(GetPage(client, "CompanyAwardsDictionaryadd.aspx?CompanyAwardsDictionaryID=99999")))
        Assert.Contains("No records found", Text(GetPage(client, "CompanyAwardsDictionaryadd.aspx")))
    End Sub
End Class
