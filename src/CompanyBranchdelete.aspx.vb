''' <summary>
''' Deletes CompanyBranch records chosen by key. The ASP.NET page builds a cCompanyBranch_delete
''' object, which checks sign-in and delete rights and collects numeric keys from the query string
''' or form. It then either shows those records for confirmation or, on a post with a_delete=D,
''' deletes them in one transaction and redirects to the table's return URL. Conn, Language,
''' CurrentPage and the CompanyBranch table object held on the parent page are shared for the
''' request. Messages live in the session, so they survive the redirect and ShowMessage writes each
''' one once.
''' </summary>
Public Class CompanyBranchdelete
    Inherits AspNetMaker9_Travel_System_Centralized

    Public CompanyBranch_delete As cCompanyBranch_delete

    '
    ' Page Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' CurrentPage is set before Page_Init so shared code can reach this page object, and
        ' Page_Init may redirect to the login or list page before Page_Main runs.
        CompanyBranch_delete = New cCompanyBranch_delete(Me)
        CurrentPage = CompanyBranch_delete
        CompanyBranch_delete.Page_Init()
        ' Buffering holds the output back, so Page_Terminate can clear it before redirecting after
        ' a delete.
        Response.Buffer = True
        ' False turns off caching of the confirmation page; the export content types apply only
        ' when gsExport is set.
        ew_Header(False)
        CompanyBranch_delete.Page_Main()
    End Sub

    '
    ' Page Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose runs Page_Terminate with no URL, so the connection is closed, and any open
        ' transaction rolled back, without a redirect.
        If CompanyBranch_delete IsNot Nothing Then CompanyBranch_delete.Dispose()
    End Sub

    '
    ' Page object for deleting CompanyBranch records: the chosen records are shown for
    ' confirmation, and a post with a_delete=D deletes them all in one transaction.
    '
    Public Class cCompanyBranch_delete
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Message
        Public Property Message() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal value As String)
                ' Setting appends rather than replaces: after Message = "A" and then Message = "B"
                ' the session holds "A<br />B", and an empty value adds nothing.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        ' Failure Message
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal value As String)
                ' DeleteRows sets this before returning False, so the reason is still in the
                ' session when the confirmation page is shown again.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Success Message
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal value As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        ' Show Message
        Public Sub ShowMessage()
            ' Each kind of message goes through Message_Showing, which may change it. It is
            ' written as raw HTML only when not empty, then cleared in the session so it shows
            ' once. A message set before a redirect stays in the session until a ShowMessage call
            ' writes it.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Show Page Header
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public Sub ShowPageHeader()
            ' Page_DataRendering may replace the header before it is written; the footer goes
            ' through Page_DataRendered the same way.
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' CompanyBranch
        Public Property CompanyBranch() As cCompanyBranch
            Get
                ' The table object lives on the ASP.NET page, so this page object and the page's
                ' markup work on one instance.
                Return ParentPage.CompanyBranch
            End Get
            Set(ByVal v As cCompanyBranch)
                ParentPage.CompanyBranch = v
            End Set
        End Property

        ''' <summary>
        ''' LoadRecordset sets TotalRecs from a COUNT over the same key filter as the reader.
        ''' </summary>
        Public TotalRecs As Integer
        Public RecCnt As Integer
        Public RecKeys As New ArrayList()
        Public Recordset As SqlDataReader

        '
        ' Page Class
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "delete"
            m_PageObjName = "CompanyBranch_delete"
            m_PageObjTypeName = "cCompanyBranch_delete"

            ' Initialize if not exists
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' Created only when absent, so a table object already on the parent page in this
            ' request is reused; Language and Conn follow the same rule and are request-scoped.
            If CompanyBranch Is Nothing Then CompanyBranch = New cCompanyBranch(Me)

            ' Table object (CompanyBranch)
            m_TableName = "CompanyBranch"
            m_Table = CompanyBranch
            ' Shared code that reads CurrentTable works on CompanyBranch for this request.
            CurrentTable = CompanyBranch

            ' Initialize connection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Initialize page
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' A "remember me" cookie may sign the user in here; otherwise the current URL is saved
            ' for after sign-in and the user goes to login.aspx.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Rights are granted exactly when the user is signed in, so CanDelete below is False
            ' only for a user who is not signed in.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A user who may not delete is sent back to the list page
            If Not Security.CanDelete Then
                Security.SaveLastUrl()
                Page_Terminate("CompanyBranchlist.aspx")
            End If
            Security.UserID_Loading()
            ' The user ID was stored in the session at sign-in; LoadUserID adds nothing.
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Global Page Loading event (in userfn.vb)
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Page_Terminate: clean up and go to the URL if one is given
        '
        Public Sub Page_Terminate(ByVal url As String)
            ' Page_Redirecting may change or blank the URL. Disposing the connection first rolls
            ' back any uncommitted transaction, and only a non-empty URL clears the buffered
            ' output and redirects.
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()
            CompanyBranch.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                HttpContext.Current.Response.Clear()
                ' Response.Redirect with one argument ends the response, so lines after a
                ' Page_Terminate(url) call do not run.
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page main: load the record keys, delete on a post with a_delete=D
        '
        Public Sub Page_Main()
            ' The keys are CompanyBranchID, else one key_m per record (as the form posts them)
            Dim arKeys() As String = HttpContext.Current.Request.Form.GetValues("key_m")
            ' Keys come from CompanyBranchID in the query first, else every posted key_m, else
            ' key_m in the query. For example, key_m=5, key_m=abc and key_m=7 keep "5" and "7" and
            ' give "[CompanyBranchID] IN (@key0, @key1)".
            If ew_Get("CompanyBranchID") <> "" Then
                arKeys = New String() {ew_Get("CompanyBranchID")}
            ElseIf arKeys Is Nothing Then
                arKeys = HttpContext.Current.Request.QueryString.GetValues("key_m")
            End If
            If arKeys IsNot Nothing Then
                For Each sKey As String In arKeys
                    ' Non-numeric keys are dropped before they reach the filter and parameters.
                    If IsNumeric(sKey) Then RecKeys.Add(sKey)
                Next
            End If
            ' The redirect ends the request, so the filter is never built over zero keys.
            If RecKeys.Count = 0 Then Page_Terminate("CompanyBranchlist.aspx") ' No key, return to list
            CompanyBranch.CurrentFilter = cCompanyBranch.KeysFilter(RecKeys.Count)

            ' Get action
            If ew_Post("a_delete") <> "" Then
                CompanyBranch.CurrentAction = ew_Post("a_delete")
            Else
                ' Without a posted action, the records are only shown for confirmation.
                CompanyBranch.CurrentAction = "I" ' Display record
            End If
            ' Only "D" acts; any other posted value shows the confirmation view. The return URL is
            ' the list page unless another page stored one. On failure no redirect happens, and
            ' FailureMessage is left for ShowMessage.
            Select Case CompanyBranch.CurrentAction
                Case "D" ' Delete
                    If DeleteRows() Then
                        SuccessMessage = Language.Phrase("DeleteSuccess")
                        Page_Terminate(CompanyBranch.ReturnUrl) ' Return to caller
                    End If
            End Select
        End Sub

        ' Reader over the chosen records; TotalRecs is their count
        Public Function LoadRecordset() As SqlDataReader
            ' The count and the reader each get their own parameter array, because a SqlParameter
            ' can belong to only one command's collection. The reader stays open on the main
            ' connection, so lookups during rendering use the temp connection.
            TotalRecs = ew_ConvertToInt(Conn.ExecuteScalar("SELECT COUNT(*) FROM [dbo].[CompanyBranch] WHERE " & CompanyBranch.CurrentFilter, cCompanyBranch.KeysParameters(RecKeys)))
            Return Conn.GetDataReader(CompanyBranch.SQL, cCompanyBranch.KeysParameters(RecKeys))
        End Function

        '
        ' Delete the chosen records in one transaction; on a failure nothing is deleted and the
        ' database's message is shown
        '
        Public Function DeleteRows() As Boolean
            ' Every delete runs in one transaction on the main connection, and nDeleted sums the
            ' rows affected. With keys 5 and 7 where 7 is already gone, nDeleted is 1 and the
            ' deletion of 5 is committed.
            Dim nDeleted As Integer = 0
            Conn.BeginTrans()
            Try
                For Each sKey As String In RecKeys
                    nDeleted += CompanyBranch.Delete(CInt(sKey))
                Next
            Catch e As SqlException
                ' A database error undoes every delete so far and shows its first error text.
                ' Other exceptions propagate, and the open transaction is rolled back when the
                ' connection is disposed.
                Conn.RollbackTrans()
                FailureMessage = e.Errors(0).Message
                Return False
            End Try
            If nDeleted = 0 Then ' No record found
                Conn.RollbackTrans()
                FailureMessage = Language.Phrase("NoRecord")
                Return False
            End If
            Conn.CommitTrans()
            Return True
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            If dr Is Nothing Then Exit Sub
            Dim rs As OrderedDictionary = Conn.GetRow(dr)
            ' Row_Selected may change the values before they are copied. Setting DbValue also sets
            ' CurrentValue, which RenderRow reads.
            CompanyBranch.Row_Selected(rs)
            CompanyBranch.CompanyBranchID.DbValue = rs("CompanyBranchID")
            CompanyBranch.CompanyID.DbValue = rs("CompanyID")
            CompanyBranch.CountryID.DbValue = rs("CountryID")
            CompanyBranch.CityID.DbValue = rs("CityID")
            CompanyBranch.Name_Unused.DbValue = rs("Name_Unused")
            ' Flags are kept as "1" or "0", as the page compares them
            CompanyBranch.Show.DbValue = IIf(ew_ConvertToBool(rs("Show")), "1", "0")
            CompanyBranch.Sort.DbValue = rs("Sort")
        End Sub

        ' Render row values based on field settings
        Public Sub RenderRow()
            CompanyBranch.Row_Rendering()
            ' Only view rows get display values; for other row types only the two events run.
            If CompanyBranch.RowType = 1 Then ' View row
                ' Each id is shown as the name from its own table, as the raw id when no row
                ' matches, and as DBNull when the id is empty.
                CompanyBranch.CompanyID.ViewValue = LookupName("SELECT [CompanyName] FROM [dbo].[Company] WHERE [CompanyID] = @ID", CompanyBranch.CompanyID.CurrentValue)
                CompanyBranch.CountryID.ViewValue = LookupName("SELECT [CountryName] FROM [dbo].[Country] WHERE [CountryID] = @ID", CompanyBranch.CountryID.CurrentValue)
                CompanyBranch.CityID.ViewValue = LookupName("SELECT [CityName] FROM [dbo].[City] WHERE [CityID] = @ID", CompanyBranch.CityID.CurrentValue)
                CompanyBranch.Name_Unused.ViewValue = CompanyBranch.Name_Unused.CurrentValue
                If Convert.ToString(CompanyBranch.Show.CurrentValue) = "1" Then
                    ' Captions come from the language file's FldTagCaption1 and FldTagCaption2 for
                    ' Show, else "Y" or "N".
                    CompanyBranch.Show.ViewValue = IIf(CompanyBranch.Show.FldTagCaption(1) <> "", CompanyBranch.Show.FldTagCaption(1), "Y")
                Else
                    CompanyBranch.Show.ViewValue = IIf(CompanyBranch.Show.FldTagCaption(2) <> "", CompanyBranch.Show.FldTagCaption(2), "N")
                End If
                CompanyBranch.Sort.ViewValue = CompanyBranch.Sort.CurrentValue
            End If
            CompanyBranch.Row_Rendered()
        End Sub

        ' Name of a lookup value, the value itself when there is none
        Private Function LookupName(ByVal sql As String, ByVal value As Object) As Object
            ' DBNull makes ListViewValue render a blank cell.
            If ew_Empty(value) Then Return System.DBNull.Value
            Try
                Dim dr As SqlDataReader = Conn.GetTempDataReader(sql, New SqlParameter("@ID", value))
                ' Only the first column of the first row is used; Finally closes the temp reader
                ' and its connection on every path, including both returns.
                If dr.Read() Then Return dr(0)
                Return value
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Page Load event
        Public Sub Page_Load()
        End Sub

        ' Page Unload event
        Public Sub Page_Unload()
        End Sub

        ' Page Redirecting event
        Public Sub Page_Redirecting(ByRef url As String)
        End Sub

        ' Message Showing event
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event
        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event
        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub

        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Runs the terminate steps with no URL, so resources are released without a redirect.
            Page_Terminate("")
        End Sub
    End Class
End Class
