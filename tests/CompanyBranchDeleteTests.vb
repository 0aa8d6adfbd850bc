'
' The CompanyBranch delete page
'
Public Class CompanyBranchDeleteTests
    ''' <summary>
    ''' Uses company, country and city id 2 and stores the name in Name_Unused. The new row's id
    ''' comes from last_insert_rowid in the same command.
    ''' </summary>
    Private Shared Function NewBranch(ByVal name As String) As Long
        Return CLng(Db("INSERT INTO CompanyBranch (CompanyID, CountryID, CityID, Name_Unused, Show, Sort) VALUES (2, 2, 2, '" & name & "', 1, 5); SELECT last_insert_rowid()"))
    End Function

    Private Shared Function Exists(ByVal id As Long) As Boolean
        ' True only when exactly one row has the id.
        Return CLng(Db("SELECT COUNT(*) FROM CompanyBranch WHERE CompanyBranchID = " & id)) = 1
    End Function

    <Fact>
    Public Sub ConfirmedDeleteRemovesTheBranchAndGoesToTheList()
        Dim id As Long = NewBranch("Branch to delete")
        Dim client As HttpClient = SignedInClient()
        Dim url As String = "CompanyBranchdelete.aspx?CompanyBranchID=" & id
        ' The confirm page shows the lookup names for the id-2 references, not the numbers.
        Dim html As String = Text(GetPage(client, url))
        Assert.Contains("<div>Desert Travel</div>", html)
        Assert.Contains("<div>Jordan</div>", html)
        Assert.Contains("<div>Amman</div>", html)
        Assert.Contains("<div>Branch to delete</div>", html)
        ' The Show flag appears as a checked checkbox that is disabled and reset on click.
        Assert.Contains("checked onclick=""this.form.reset();"" disabled=""disabled""", html)
        ' The keys to delete travel in hidden key_m fields.
        Assert.Contains("<input type=""hidden"" name=""key_m"" id=""key_m"" value=""" & id & """ />", html)
        Assert.Equal("/Admin/CompanyBranchlist.aspx", Target(PostForm(client, url, "t", "CompanyBranch", "a_delete", "D", "key_m", id.ToString())))
        Assert.False(Exists(id))
    End Sub

    <Fact>
    Public Sub SeveralKeysAreShownAndDeletedTogether()
        Dim a As Long = NewBranch("First of two"), b As Long = NewBranch("Second of two")
        Dim client As HttpClient = SignedInClient()
        ' key_m may repeat in the query string to list several branches on one page.
        Dim html As String = Text(GetPage(client, "CompanyBranchdelete.aspx?key_m=" & a & "&key_m=" & b))
        Assert.Contains("First of two", html)
        Assert.Contains("Second of two", html)
        ' Both keys posted in one form are deleted by a single request.
        Target(PostForm(client, "CompanyBranchdelete.aspx", "a_delete", "D", "key_m", a.ToString(), "key_m", b.ToString()))
        Assert.False(Exists(a))
        Assert.False(Exists(b))
    End Sub

    <Fact>
    Public Sub NoKeyOrAnUnknownKeyGoesBackToTheListWithoutDeleting()
        Dim client As HttpClient = SignedInClient()
        ' Taken before the three requests and compared after them to show nothing was deleted.
        Dim total As Long = CLng(Db("SELECT COUNT(*) FROM CompanyBranch"))
        Assert.Equal("/Admin/CompanyBranchlist.aspx", Target(GetPage(client, "CompanyBranchdelete.aspx")))
        Assert.Equal("/Admin/CompanyBranchlist.aspx", Target(GetPage(client, "CompanyBranchdelete.aspx?CompanyBranchID=99999")))
        ' Even a delete post for an unknown id only redirects.
        Assert.Equal("/Admin/CompanyBranchlist.aspx", Target(PostForm(client, "CompanyBranchdelete.aspx?CompanyBranchID=99999", "a_delete", "D")))
        Assert.Equal(total, CLng(Db("SELECT COUNT(*) FROM CompanyBranch")))
    End Sub

    <Fact>
    Public Sub AFailedDeleteRollsBackAllAndShowsTheDatabaseMessage()
        Dim a As Long = NewBranch("Kept first"), b As Long = NewBranch("Kept second")
        ' The trigger aborts deleting only the second branch. The first branch's delete in the
        ' same request must not survive either.
        Db("CREATE TRIGGER KeepBranch BEFORE DELETE ON CompanyBranch WHEN old.CompanyBranchID = " & b & " BEGIN SELECT RAISE(ABORT, 'branch is in use'); END")
        Try
            Dim response As HttpResponseMessage = PostForm(SignedInClient(), "CompanyBranchdelete.aspx", "a_delete", "D", "key_m", a.ToString(), "key_m", b.ToString())
            Assert.Equal(HttpStatusCode.OK, response.StatusCode)
            Assert.Matches("<p class=""ewErrorMessage"">[^<]*branch is in use", Text(response))
            ' Both rows remain, so the deletes of one request succeed or fail together.
            Assert.True(Exists(a))
            Assert.True(Exists(b))
        Finally
            ' Dropped in Finally so the trigger cannot block later deletes.
            Db("DROP TRIGGER KeepBranch")
        End Try
    End Sub
End Class
