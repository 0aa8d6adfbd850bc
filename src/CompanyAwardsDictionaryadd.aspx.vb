Public Class CompanyAwardsDictionaryadd
    Inherits AspNetMaker9_Travel_System_Centralized

    Public CompanyAwardsDictionary_add As cCompanyAwardsDictionary_add

    '
    ' Page Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        CompanyAwardsDictionary_add = New cCompanyAwardsDictionary_add(Me)
        CurrentPage = CompanyAwardsDictionary_add
        CompanyAwardsDictionary_add.Page_Init()
        ' Output is buffered so that Page_Terminate can clear what was already written before it
        ' redirects.
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main must follow Page_Init, which creates the form object and security state it
        ' reads.
        CompanyAwardsDictionary_add.Page_Main()
    End Sub

    '
    ' Page Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Checked for Nothing because Page_Load may not have got as far as creating the object.
        If CompanyAwardsDictionary_add IsNot Nothing Then CompanyAwardsDictionary_add.Dispose()
    End Sub

    '
    ' Page object for adding a CompanyAwardsDictionary record, blank or copied from a key, under
    ' an award fixed by its master (showmaster=CompanyAwards&AwardsID=N) or chosen from a list
    '
    Public Class cCompanyAwardsDictionary_add
        Inherits AspNetMakerPage
        Implements IDisposable

        ' Message
        Public Property Message() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal value As String)
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ' Setting appends rather than replaces: the new text is added to what the session
                ' already holds, so two messages set in one request are shown together.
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
            Dim sMessage As String = Message
            ' Message_Showing gets the text ByRef and may rewrite it before it is written; the
            ' second argument names the kind, empty for a plain message.
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ' Each kind is cleared only once it has been written, so a shown message is not
                ' repeated on the next request.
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
            Dim sHeader As String = PageHeader
            ' Page_DataRendering may change the header through its ByRef argument; nothing is
            ' written when the result is empty.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        ' CompanyAwardsDictionary
        Public Property CompanyAwardsDictionary() As cCompanyAwardsDictionary
            Get
                ' The table object is held on the parent page, so this page object and the parent
                ' share the same instance.
                Return ParentPage.CompanyAwardsDictionary
            End Get
            Set(ByVal v As cCompanyAwardsDictionary)
                ParentPage.CompanyAwardsDictionary = v
            End Set
        End Property

        ''' <summary>
        ''' True only for a request with no posted form that carries a CompanyAwardsDictionaryID in
        ''' the query string; Page_Main uses it to choose the C action.
        ''' </summary>
        Public CopyRecord As Boolean

        '
        ' Page Class
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "CompanyAwardsDictionary_add"
            m_PageObjTypeName = "cCompanyAwardsDictionary_add"

            ' Initialize if not exists
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' A table object the parent already has is reused; otherwise one is created with this
            ' page as its owner.
            If CompanyAwardsDictionary Is Nothing Then CompanyAwardsDictionary = New cCompanyAwardsDictionary(Me)

            ' Table object (CompanyAwardsDictionary)
            m_TableName = "CompanyAwardsDictionary"
            m_Table = CompanyAwardsDictionary
            CurrentTable = CompanyAwardsDictionary

            ' Initialize connection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Initialize page
        '
        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried first; only if that fails too is the current URL saved
            ' and the user sent to login.aspx.
            If Not Security.IsLoggedIn() Then Security.AutoLogin()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                ' Page_Terminate redirects here, and the redirect ends the request, so the checks
                ' below run only for a logged-in user.
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            ' Permissions are loaded for this page's table between the two loading events, before
            ' add permission is tested.
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn() Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A user without add permission is sent back to the list page
            If Not Security.CanAdd Then
                Security.SaveLastUrl()
                Page_Terminate("CompanyAwardsDictionarylist.aspx")
            End If
            Security.UserID_Loading()
            If Security.IsLoggedIn() Then Security.LoadUserID()
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' Global Page Loading event (in userfn.vb)
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        '
        ' Page_Terminate: clean up and go to the URL if one is given
        '
        Public Sub Page_Terminate(ByVal url As String)
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            ' Page_Redirecting may change or blank the URL; an empty result means cleanup only,
            ' with no redirect.
            Page_Redirecting(sRedirectUrl)
            ' The connection and table object are disposed before any redirect, so nothing may use
            ' them after this call.
            Conn.Dispose()
            CompanyAwardsDictionary.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                ' Clearing drops the buffered output so the redirect response carries no
                ' half-rendered page.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page Main
        '
        Public Sub Page_Main()

            ' Set up master record parameters
            SetUpMasterParms()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then
                ' The posted a_add value becomes the action; the Select below acts only on A, C
                ' and I, so any other value leads straight to rendering.
                CompanyAwardsDictionary.CurrentAction = ObjForm.GetValue("a_add") ' Get form action
                LoadFormValues() ' Load form values

                ' Validate form
                If Not ValidateForm() Then
                    CompanyAwardsDictionary.CurrentAction = "I" ' Form error, reset action
                    CompanyAwardsDictionary.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                    ' gsFormError holds the text collected by ValidateForm.
                    FailureMessage = gsFormError
                End If
            Else
                ' A key in the query string starts a copy of that record
                CopyRecord = True
                ' A request with no posted form and CompanyAwardsDictionaryID=12 in the query
                ' string sets the key to 12 and the C action; without that value the key is
                ' cleared and a blank record is shown.
                If ew_Get("CompanyAwardsDictionaryID") <> "" Then
                    CompanyAwardsDictionary.CompanyAwardsDictionaryID.QueryStringValue = ew_Get("CompanyAwardsDictionaryID")
                    CompanyAwardsDictionary.SetKey("CompanyAwardsDictionaryID", CompanyAwardsDictionary.CompanyAwardsDictionaryID.CurrentValue) ' Set up key
                Else
                    CompanyAwardsDictionary.SetKey("CompanyAwardsDictionaryID", "") ' Clear key
                    CopyRecord = False
                End If
                If CopyRecord Then
                    CompanyAwardsDictionary.CurrentAction = "C" ' Copy record
                Else
                    CompanyAwardsDictionary.CurrentAction = "I" ' Display blank record
                    ' Defaults are loaded only for a blank record; a copy takes its values from
                    ' LoadRow.
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Perform action based on action code
            Select Case CompanyAwardsDictionary.CurrentAction
                Case "I" ' Blank record, no action required
                Case "C" ' Copy an existing record
                    If Not LoadRow() Then ' Load record based on key
                        ' The message goes to the session before the redirect, so the list page
                        ' can still show it.
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("CompanyAwardsDictionarylist.aspx") ' No matching record, return to list
                    End If
                Case "A" ' Add new record
                    If AddRow() Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message
                        ' The success message likewise survives the redirect through the session;
                        ' the target comes from the table's ReturnUrl.
                        Page_Terminate(CompanyAwardsDictionary.ReturnUrl) ' Return to caller
                    Else
                        CompanyAwardsDictionary.EventCancelled = True
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            CompanyAwardsDictionary.RowType = 2 ' Render add type

            ' Render row
            CompanyAwardsDictionary.ResetAttrs()
            ' RowType is set to 2 just above because RenderRow fills the edit values only for that
            ' row type.
            RenderRow()
        End Sub

        '
        ' Set up the master record: showmaster=CompanyAwards&AwardsID=N fixes the award, kept in
        ' the session; an other showmaster clears it
        '
        Public Sub SetUpMasterParms()
            ' Only a request that names showmaster touches the stored award: it clears it, then
            ' sets it when the master is CompanyAwards and AwardsID is numeric.
            ' showmaster=CompanyAwards&AwardsID=7 stores 7; AwardsID=abc or another master leaves
            ' it empty; a request without showmaster keeps what the session already held.
            If HttpContext.Current.Request.QueryString("showmaster") IsNot Nothing Then
                CompanyAwardsDictionary.AwardsID.SessionValue = ""
                CompanyAwardsDictionary.CurrentMasterTable = ew_Get("showmaster")
                If ew_Get("showmaster") = "CompanyAwards" AndAlso IsNumeric(ew_Get("AwardsID")) Then
                    CompanyAwardsDictionary.AwardsID.SessionValue = ew_Get("AwardsID")
                End If
            End If
            ' A stored award marks AwardsID as the detail key, which makes the default, form,
            ' restore, load and render steps keep this value.
            If ew_NotEmpty(CompanyAwardsDictionary.AwardsID.SessionValue) Then
                CompanyAwardsDictionary.AwardsID.FldIsDetailKey = True
                CompanyAwardsDictionary.AwardsID.CurrentValue = CompanyAwardsDictionary.AwardsID.SessionValue
            End If
        End Sub

        ' Load default values
        Public Sub LoadDefaultValues()
            ' A fixed award keeps the master's value; otherwise all three fields start as DBNull.
            If Not CompanyAwardsDictionary.AwardsID.FldIsDetailKey Then CompanyAwardsDictionary.AwardsID.CurrentValue = System.DBNull.Value
            CompanyAwardsDictionary.LanguageID.CurrentValue = System.DBNull.Value
            CompanyAwardsDictionary.Title.CurrentValue = System.DBNull.Value
        End Sub

        ' Load form values; a field fixed by the master keeps its value
        Public Sub LoadFormValues()
            If Not CompanyAwardsDictionary.AwardsID.FldIsDetailKey Then
                ' Skipped when the award is fixed, so a posted x_AwardsID cannot replace the
                ' master's award.
                CompanyAwardsDictionary.AwardsID.FormValue = ObjForm.GetValue("x_AwardsID")
            End If
            CompanyAwardsDictionary.LanguageID.FormValue = ObjForm.GetValue("x_LanguageID")
            CompanyAwardsDictionary.Title.FormValue = ObjForm.GetValue("x_Title")
        End Sub

        ' Restore form values
        Public Sub RestoreFormValues()
            ' Copies the posted text back into CurrentValue for redisplay; a fixed award is left
            ' as SetUpMasterParms set it.
            If Not CompanyAwardsDictionary.AwardsID.FldIsDetailKey Then CompanyAwardsDictionary.AwardsID.CurrentValue = CompanyAwardsDictionary.AwardsID.FormValue
            CompanyAwardsDictionary.LanguageID.CurrentValue = CompanyAwardsDictionary.LanguageID.FormValue
            CompanyAwardsDictionary.Title.CurrentValue = CompanyAwardsDictionary.Title.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Public Function LoadRow() As Boolean
            ' The filter comes from the key that Page_Main set; Row_Selecting may alter it before
            ' it becomes CurrentFilter.
            Dim sFilter As String = CompanyAwardsDictionary.KeyFilter

            ' Call Row Selecting event
            CompanyAwardsDictionary.Row_Selecting(sFilter)

            ' Load SQL based on filter
            CompanyAwardsDictionary.CurrentFilter = sFilter
            Try
                ' The key is also passed as an integer SQL parameter named
                ' @CompanyAwardsDictionaryID.
                Dim dr As SqlDataReader = Conn.GetTempDataReader(CompanyAwardsDictionary.SQL, New SqlParameter("@CompanyAwardsDictionaryID", ew_ConvertToInt(CompanyAwardsDictionary.CompanyAwardsDictionaryID.CurrentValue)))
                If Not dr.Read() Then Return False
                LoadRowValues(dr) ' Load row values
                Return True
            Catch
                ' Any exception is reported as no record found; the Finally still closes the
                ' temporary reader.
                Return False
            Finally
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset
        Public Sub LoadRowValues(ByRef dr As SqlDataReader)
            Dim rs As OrderedDictionary = Conn.GetRow(dr)
            CompanyAwardsDictionary.Row_Selected(rs)
            CompanyAwardsDictionary.CompanyAwardsDictionaryID.DbValue = rs("CompanyAwardsDictionaryID")
            ' With a fixed award the copied record's own award is ignored, so the copy goes under
            ' the master's award.
            If Not CompanyAwardsDictionary.AwardsID.FldIsDetailKey Then CompanyAwardsDictionary.AwardsID.DbValue = rs("AwardsID")
            CompanyAwardsDictionary.LanguageID.DbValue = rs("LanguageID")
            CompanyAwardsDictionary.Title.DbValue = rs("Title")
        End Sub

        '
        ' Render row values based on field settings
        '
        Public Sub RenderRow()
            CompanyAwardsDictionary.Row_Rendering()
            If CompanyAwardsDictionary.RowType = 2 Then ' Add row

                ' AwardsID: the fixed award by name, else the list of awards
                CompanyAwardsDictionary.AwardsID.EditCustomAttributes = ""
                ' With a fixed award the field is shown as text: first the ID, then the
                ' HTML-encoded AwardName if the award row is found. The Try has no Catch, so a
                ' query error still propagates after the reader is closed.
                If ew_NotEmpty(CompanyAwardsDictionary.AwardsID.SessionValue) Then
                    CompanyAwardsDictionary.AwardsID.ViewValue = CompanyAwardsDictionary.AwardsID.CurrentValue
                    Try
                        Dim dr As SqlDataReader = Conn.GetTempDataReader("SELECT [AwardName] FROM [dbo].[CompanyAwards] WHERE [AwardsID] = @AwardsID", New SqlParameter("@AwardsID", ew_ConvertToInt(CompanyAwardsDictionary.AwardsID.CurrentValue)))
                        If dr.Read() Then CompanyAwardsDictionary.AwardsID.ViewValue = ew_HtmlEncode(dr("AwardName"))
                    Finally
                        Conn.CloseTempDataReader()
                    End Try
                Else
                    ' Without a fixed award the user picks from every award, sorted by name.
                    CompanyAwardsDictionary.AwardsID.EditValue = cCompanyAwardsDictionary.LookupList("SELECT [AwardsID], [AwardName] FROM [dbo].[CompanyAwards] ORDER BY [AwardName]")
                End If

                ' LanguageID
                CompanyAwardsDictionary.LanguageID.EditCustomAttributes = ""
                CompanyAwardsDictionary.LanguageID.EditValue = cCompanyAwardsDictionary.LookupList("SELECT [LanguageID], [LanguageName] FROM [dbo].[Languages] ORDER BY [LanguageName]")

                ' Title
                CompanyAwardsDictionary.Title.EditCustomAttributes = ""
                ' The title is HTML-encoded before it goes into the edit box, so markup in it is
                ' shown as text.
                CompanyAwardsDictionary.Title.EditValue = ew_HtmlEncode(CompanyAwardsDictionary.Title.CurrentValue)
            End If
            CompanyAwardsDictionary.Row_Rendered()
        End Sub

        '
        ' Validate form
        '
        Public Function ValidateForm() As Boolean
            ' gsFormError is shared with Page_Main: it is reset here and then read back as the
            ' failure message.
            gsFormError = ""
            ' LanguageID and Title are required; AwardsID is not checked here.
            If ew_Empty(CompanyAwardsDictionary.LanguageID.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & CompanyAwardsDictionary.LanguageID.FldCaption)
            End If
            If ew_Empty(CompanyAwardsDictionary.Title.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & CompanyAwardsDictionary.Title.FldCaption)
            End If
            Dim bValidateForm As Boolean = ew_Empty(gsFormError)
            Dim sFormCustomError As String = ""
            ' AndAlso means the custom check runs only when both required fields are present; its
            ' error text, which stays empty if it did not run, is added afterwards.
            bValidateForm = bValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return bValidateForm
        End Function

        '
        ' Add record
        '
        Public Function AddRow() As Boolean
            Dim RsNew As New OrderedDictionary
            ' AwardsID is taken from CurrentValue, where SetUpMasterParms put any fixed award; the
            ' other two fields come from the posted FormValue.
            CompanyAwardsDictionary.AwardsID.SetDbValue(RsNew, CompanyAwardsDictionary.AwardsID.CurrentValue, System.DBNull.Value, False)
            CompanyAwardsDictionary.LanguageID.SetDbValue(RsNew, CompanyAwardsDictionary.LanguageID.FormValue, System.DBNull.Value, False)
            CompanyAwardsDictionary.Title.SetDbValue(RsNew, CompanyAwardsDictionary.Title.FormValue, "", False)

            ' Call Row Inserting event
            If Not CompanyAwardsDictionary.Row_Inserting(RsNew) Then
                ' A Row_Inserting that returns False stops the add with a cancel message and no
                ' insert.
                FailureMessage = Language.Phrase("InsertCancelled")
                Return False
            End If
            Try
                CompanyAwardsDictionary.Insert(RsNew)
            Catch e As SqlException
                ' Only a SqlException is caught, and only its first error message is kept; any
                ' other exception propagates.
                FailureMessage = e.Errors(0).Message
                Return False
            End Try
            ' The new record's key is read back from the connection right after the insert and
            ' stored in the key field before Row_Inserted runs.
            CompanyAwardsDictionary.CompanyAwardsDictionaryID.DbValue = Conn.GetLastInsertId() ' Get insert id
            CompanyAwardsDictionary.Row_Inserted(RsNew)
            Return True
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

        ' Form Custom Validate event
        Public Function Form_CustomValidate(ByRef CustomError As String) As Boolean
            ' Always returns True with CustomError left empty, so it never blocks a save.
            Return True
        End Function

        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing runs the full cleanup of Page_Terminate with no URL, so no redirect
            ' happens.
            Page_Terminate("")
        End Sub
    End Class
End Class
