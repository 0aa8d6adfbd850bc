'
' Sign-in and the WebsiteInfo view page
'
Public Class WebsiteInfoViewTests
    ''' <summary>
    ''' Tests expect record 1 to be present in the database the site starts with.
    ''' </summary>
    Private Const ViewUrl As String = "WebsiteInfoview.aspx?WebsiteInfoID=1"

    <Fact>
    Public Sub SignedInUserSeesTheRecordWithUserNamesDatesAndLinks()
        Dim client As HttpClient = NewClient()
        ' An anonymous request is sent to login, and signing in then returns to the page first
        ' asked for.
        Assert.Equal("/Admin/login.aspx", Target(GetPage(client, ViewUrl)))
        Assert.Equal("/Admin/" & ViewUrl, Target(SignIn(client)))
        Dim html As String = Text(GetPage(client, ViewUrl))
        Assert.Contains("<td class=""ewTableHeader"">Website Name (English)</td>", html)
        Assert.Contains(">Travel System</div>", html)
        Assert.Contains(">Cairo, Egypt</div>", html)
        Assert.Contains(">Site Administrator</div>", html) ' added and edited by, by name
        ' Dates are shown as year/month/day with time.
        Assert.Contains(">2026/01/15 09:30:00</div>", html)
        Assert.Contains(">2026/02/01 14:05:00</div>", html)
        ' The logo file name becomes a link into the upload folder that opens in a new window.
        Assert.Contains("<a href=""/upload/logo.png"" target=""_blank"">logo.png</a>", html)
        Assert.Contains("<a href=""WebsiteInfoview.aspx?export=print&WebsiteInfoID=1"">Printer Friendly</a>", html)
        Assert.Contains("<a href=""WebsiteInfoedit.aspx?WebsiteInfoID=1"">Edit</a>", html)
        Assert.Contains("WebsiteInfo_view.ValidateRequired = true;", html)
        ' The view offers no Excel link even though the export itself answers, as the theory below
        ' shows.
        Assert.DoesNotContain("Export to Excel", html)
    End Sub

    <Fact>
    Public Sub SignInIsRefusedForAWrongPasswordOrAnEmptyField()
        Dim client As HttpClient = NewClient()
        Dim wrong As HttpResponseMessage = SignIn(client, "nottravel")
        ' A refused sign-in re-renders the login page with 200 and keeps the entered user name.
        Assert.Equal(HttpStatusCode.OK, wrong.StatusCode)
        Dim html As String = Text(wrong)
        Assert.Contains("<p class=""ewErrorMessage"">Incorrect user ID or password</p>", html)
        Assert.Contains("name=""username"" id=""username"" size=""20"" value=""admin""", html)
        Assert.Contains("Incorrect user ID or password", Text(SignIn(client, "")))
        ' After the failed attempts the session is still not signed in.
        Assert.Equal("/Admin/login.aspx", Target(GetPage(client, ViewUrl)))
    End Sub

    <Fact>
    Public Sub SignInWithoutASavedPageGoesToTheAddPage()
        ' With no page saved from an earlier redirect, signing in goes to the Application add
        ' page.
        Assert.Equal("/Admin/Applicationadd.aspx", Target(SignIn(NewClient())))
    End Sub

    <Fact>
    Public Sub RememberMeSignsInANewSessionFromTheCookieWithoutThePassword()
        Dim cookies As New CookieContainer()
        SignIn(NewClient(cookies), remember:=True)
        Dim remembered As Cookie = cookies.GetAllCookies().First(Function(c) c.Name = "Travel_System_Centralized")
        ' The capitalised word is removed first, so the check fails only if the lowercase password
        ' itself appears in the cookie value.
        Assert.DoesNotContain("travel", remembered.Value.Replace("Travel", ""))
        Dim fresh As New CookieContainer()
        ' The new container holds only the remember cookie, with no session cookie, so the page
        ' must sign the user in from that cookie alone.
        fresh.Add(remembered)
        Assert.Equal(HttpStatusCode.OK, GetPage(NewClient(fresh), ViewUrl).StatusCode)

        ' A tampered checksum signs nobody in
        Dim forged As New CookieContainer()
        ' Same cookie name and user, but a checksum equal to the plain password.
        forged.Add(New Cookie(remembered.Name, "UserName=admin&Checksum=travel", "/", remembered.Domain))
        Assert.Equal("/Admin/login.aspx", Target(GetPage(NewClient(forged), ViewUrl)))
    End Sub

    <Fact>
    Public Sub AnUnknownOrMissingIdLeavesForTheListAndTheMessageShowsOnce()
        Dim client As HttpClient = NewClient()
        SignIn(client)
        Assert.Equal("/Admin/WebsiteInfolist.aspx", Target(GetPage(client, "WebsiteInfoview.aspx")))
        Assert.Equal("/Admin/WebsiteInfolist.aspx", Target(GetPage(client, "WebsiteInfoview.aspx?WebsiteInfoID=999")))
        ' The message appears on the next page of the session and is gone on the one after.
        Assert.Contains("<p class=""ewErrorMessage"">No records found</p>", Text(GetPage(client, ViewUrl)))
        Assert.DoesNotContain("No records found", Text(GetPage(client, ViewUrl)))
    End Sub

    <Fact>
    Public Sub PrintViewHasTheRecordWithoutScriptsOrOtherLinks()
        Dim client As HttpClient = NewClient()
        SignIn(client)
        Dim html As String = Text(GetPage(client, "WebsiteInfoview.aspx?export=print&WebsiteInfoID=1"))
        Assert.Contains(">Travel System</div>", html)
        Assert.DoesNotContain("<script", html)
        Assert.DoesNotContain("Printer Friendly", html)
        Assert.DoesNotContain("Back to List", html)
        ' Exactly one anchor may remain: the logo link, made absolute from the site root.
        Assert.Single(System.Text.RegularExpressions.Regex.Matches(html, "<a "))
        Assert.Contains("<a href=""" & New Uri(New Uri(BaseUrl), "/upload/logo.png").AbsoluteUri & """", html)
    End Sub

    <Theory>
    <InlineData("excel", "application/vnd.ms-excel", "WebsiteInfo_1.xls")>
    <InlineData("word", "application/vnd.ms-word", "WebsiteInfo_1.doc")>
    Public Sub ExcelAndWordExportsAreDownloads(ByVal export As String, ByVal contentType As String, ByVal fileName As String)
        Dim client As HttpClient = NewClient()
        SignIn(client)
        Dim response As HttpResponseMessage = GetPage(client, "WebsiteInfoview.aspx?export=" & export & "&WebsiteInfoID=1")
        ' Each format must come as a download with its own media type and a file name built from
        ' the table and record id.
        Assert.Equal(contentType, response.Content.Headers.ContentType.MediaType)
        Assert.Equal("attachment; filename=" & fileName, response.Content.Headers.ContentDisposition.ToString())
        Assert.Contains(">Travel System</div>", Text(response))
    End Sub

    <Fact>
    Public Sub PdfExportAnswersThatTheExtensionIsMissing()
        Dim client As HttpClient = NewClient()
        SignIn(client)
        ' Trimmed, the whole body is just this message.
        Assert.Equal("Missing PDF Export extension.", Text(GetPage(client, "WebsiteInfoview.aspx?export=pdf&WebsiteInfoID=1")).Trim())
    End Sub
End Class
