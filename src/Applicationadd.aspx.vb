' Runs the add page for one record of the Application table. The outer page's load handler keeps a
' copy of the posted form in session, builds the inner cApplication_add controller, runs its
' security checks in Page_Init and then Page_Main. Page_Main picks an action code ("I" blank form,
' "C" copy an existing record by key, "A" insert a posted form) and loads values into the field
' objects of the shared Application table object. It validates, then calls AddRow, which builds a
' new row dictionary, saves any uploaded logo, inserts the row and, when a detail table is
' current, inserts detail grid rows in one transaction. RenderRow then prepares edit values for
' the form, while messages travel through session so they survive the redirect that Page_Terminate
' issues after closing the connection and disposing the table objects.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Collections.Specialized

Partial Public Class Applicationadd
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Controller for this request, created in Page_Load and disposed in Page_Unload; all page
    ''' logic runs through it.
    ''' </summary>
    Public Application_add As cApplication_add

    '
    ' Page Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim FormValues As NameValueCollection
        Application_add = New cApplication_add(Me)
        FormValues = New NameValueCollection()
        ' The posted form is copied into a new collection and stored in session under
        ' "EW_FORM_VALUES" for the length of this request only; Page_Unload clears and removes the
        ' same key, so nothing carries over to the next request.
        FormValues.Add(Request.Form)
        Session("EW_FORM_VALUES") = FormValues
        ' CurrentPage is set before Page_Init, so the controller is already registered as the
        ' current page while the security checks and page events run.
        CurrentPage = Application_add
        Application_add.Page_Init()
        ' Output is buffered so that Page_Terminate can still call Response.Clear and
        ' Response.Redirect after content has been written; without buffering, a redirect after
        ' output would fail.
        Response.Buffer = True
        ew_Header(False)
        ' Page_Main runs only if Page_Init did not redirect, because Response.Redirect with its
        ' default arguments ends the request by throwing, so a login or list redirect never
        ' reaches the main logic.
        Application_add.Page_Main()
    End Sub

    '
    ' Page Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        ' The form snapshot is cleared before removal, so any other reference to the same
        ' collection is emptied as well.
        If Session("EW_FORM_VALUES") IsNot Nothing Then
            CType(Session("EW_FORM_VALUES"), NameValueCollection).Clear()
            Session.Remove("EW_FORM_VALUES")
        End If
        ' Dispose calls Page_Terminate with an empty URL, which raises the unload events and
        ' disposes the connection and table objects without redirecting.
        If Application_add IsNot Nothing Then Application_add.Dispose()
    End Sub

    ''' <summary>
    ''' Per-request controller for the add page. It holds the copy flag, the old record reader and
    ''' scratch lookup state, and reaches the table objects through the parent page. Page_Init must
    ''' run before Page_Main, because Page_Init creates ObjForm and the Security object that
    ''' Page_Main and the form-loading methods depend on.
    ''' </summary>
    Public Class cApplication_add
        Inherits AspNetMaker9_Travel_System_Centralized.AspNetMakerPage
        Implements IDisposable

        Private RsWrk As ArrayList
        ''' <summary>
        ''' Scratch reader and SQL strings reused by RenderRow for the user-name lookups; each
        ''' lookup builds its own query and closes the temporary reader before the next one starts.
        ''' </summary>
        Private drWrk As System.Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As OrderedDictionary
        Private armultiwrk() As String
        ''' <summary>
        ''' Optional text written by ShowPageHeader and ShowPageFooter, after the rendering events
        ''' have had a chance to change it; an empty value writes nothing.
        ''' </summary>
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        Public DbMasterFilter As String
        Public DbDetailFilter As String
        Public Priv As Integer

        ' Load old record
        Public OldRecordset As SqlDataReader = Nothing
        ''' <summary>
        ''' True when the request copies an existing record: on a first visit when ApplicationID is
        ''' in the query string, on a post back when LoadOldRecord found a key in session.
        ''' SetUpDetailParms uses it to put detail grids into "copy" rather than "add" mode.
        ''' </summary>
        Public CopyRecord As Boolean

        '
        ' Message
        '
        Public Property Message() As String
            Get
                ' Reading the message does not clear it; only ShowMessage empties the session
                ' value after writing it out.
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal value As String)
                ' Setting appends instead of replacing: the current session text is read,
                ' ew_AddMessage merges the new value into it, and the result is written back, so
                ' two assignments in one request are both kept.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Message") = msg
            End Set
        End Property

        '
        ' Failure message
        '
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal value As String)
                ' Same accumulation under its own session key; validation errors from gsFormError,
                ' insert exceptions and cancellation messages all end up here.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        '
        ' Success message
        '
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal value As String)
                ' Set in Page_Main right before the redirect after a successful insert; keeping it
                ' in session lets the next page show it.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Success_Message") = msg
            End Set
        End Property

        '
        ' Show message
        '
        Public Sub ShowMessage()
            Dim sErrorMessage As String
            ' The three message kinds are written in a fixed order (general, success, failure).
            ' Each passes through Message_Showing by reference with type "", "success" or
            ' "failure", is written only when non-empty, and is then cleared in session so it
            ' appears once.
            Dim sMessage As String = Message
            Message_Showing(sMessage, "")
            If ew_NotEmpty(sMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewMessage"">" & sMessage & "</p>")
                ew_Session("Travel_System_Centralized_Message") = "" ' Clear message in Session
            End If

            ' Success message
            Dim sSuccessMessage As String = SuccessMessage
            Message_Showing(sSuccessMessage, "success")
            If ew_NotEmpty(sSuccessMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewSuccessMessage"">" & sSuccessMessage & "</p>")
                ew_Session("Travel_System_Centralized_Success_Message") = "" ' Clear message in Session
            End If

            ' Failure message
            sErrorMessage = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then ' Message in Session, display
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        '
        ' Page URL
        '
        Public ReadOnly Property PageUrl() As String
            Get
                ' Builds a base URL that always ends in "?" or "&" so callers can append
                ' parameters. For example, with the token enabled and a TableVar of X, the result
                ' is the current page name followed by "?t=X&"; without the token it is the page
                ' name followed by "?".
                Dim sUrl As String = ew_CurrentPage() & "?"
                If Application.UseTokenInUrl Then sUrl = sUrl & "t=" & Application.TableVar & "&"
                Return sUrl
            End Get
        End Property

        '
        ' Show page header
        '
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            ' The header text is passed by reference to Page_DataRendering, which can replace or
            ' clear it before it is written.
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
        End Sub

        '
        ' Show page footer
        '
        Public Sub ShowPageFooter()
            Dim sFooter As String = PageFooter
            ' The footer goes through Page_DataRendered in the same way, after the data has been
            ' rendered.
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
        End Sub

        '
        ' Validate page request
        '
        Public Function IsPageRequest() As Boolean
            ' With the URL token enabled, the request belongs to this page only when "t" matches
            ' TableVar. The query string is checked after the form, so a non-empty query "t"
            ' overrides the form value. With no "t" at all the result stays False; without the
            ' token every request is accepted.
            If Application.UseTokenInUrl Then
                Dim bResult As Boolean = False
                If ObjForm IsNot Nothing Then bResult = (Application.TableVar = ObjForm.GetValue("t"))
                If ew_Get("t") <> "" Then bResult = (Application.TableVar = ew_Get("t"))
                Return bResult
            Else
                Return True
            End If
        End Function

        '
        ' ASP.NET page object
        '
        Public ReadOnly Property AspNetPage() As Applicationadd
            Get
                ' The cast throws if the parent page is not an Applicationadd, so this property is
                ' valid only for the page that built the controller.
                Return CType(m_ParentPage, Applicationadd)
            End Get
        End Property

        ' Application
        Public Property Application() As cApplication
            Get
                ' Table objects are stored on the parent page rather than in the controller, so
                ' the controller, the detail grid objects built with Me.ParentPage, and anything
                ' else using the parent page all share the same instances.
                Return ParentPage.Application
            End Get
            Set(ByVal v As cApplication)
                ParentPage.Application = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' ApplicationDetails_grid
        Public Property ApplicationDetails_grid() As cApplicationDetails_grid
            Get
                ' ValidateForm and AddRow replace this with a fresh grid object before each use
                ' and dispose it afterwards.
                Return ParentPage.ApplicationDetails_grid
            End Get
            Set(ByVal v As cApplicationDetails_grid)
                ParentPage.ApplicationDetails_grid = v
            End Set
        End Property

        ' ApplicationDetails
        Public Property ApplicationDetails() As cApplicationDetails
            Get
                Return ParentPage.ApplicationDetails
            End Get
            Set(ByVal v As cApplicationDetails)
                ParentPage.ApplicationDetails = v
            End Set
        End Property

        ' ApplicationPhoto_grid
        Public Property ApplicationPhoto_grid() As cApplicationPhoto_grid
            Get
                Return ParentPage.ApplicationPhoto_grid
            End Get
            Set(ByVal v As cApplicationPhoto_grid)
                ParentPage.ApplicationPhoto_grid = v
            End Set
        End Property

        ' ApplicationPhoto
        Public Property ApplicationPhoto() As cApplicationPhoto
            Get
                Return ParentPage.ApplicationPhoto
            End Get
            Set(ByVal v As cApplicationPhoto)
                ParentPage.ApplicationPhoto = v
            End Set
        End Property

        '
        ' Page Class
        '
        Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Page identity values are set first; the rest of the constructor builds the table
            ' objects on the parent page only when they are still missing, so instances that
            ' already exist are reused.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "add"
            m_PageObjName = "Application_add"
            m_PageObjTypeName = "cApplication_add"

            ' Initialize if not exists
            If Language Is Nothing Then Language = New cLanguage(Me)
            If Application Is Nothing Then Application = New cApplication(Me)
            If Users Is Nothing Then Users = New cUsers(Me)
            ' Grid objects receive the parent page, while table objects receive the controller
            ' itself.
            If ApplicationDetails_grid Is Nothing Then ApplicationDetails_grid = New cApplicationDetails_grid(Me.ParentPage)
            If ApplicationDetails Is Nothing Then ApplicationDetails = New cApplicationDetails(Me)
            If ApplicationPhoto_grid Is Nothing Then ApplicationPhoto_grid = New cApplicationPhoto_grid(Me.ParentPage)
            If ApplicationPhoto Is Nothing Then ApplicationPhoto = New cApplicationPhoto(Me)

            ' Table object (Application)
            m_TableName = "Application"
            ' m_Table and CurrentTable refer to the same Application object, which holds every
            ' field value, the key and the current action for this request.
            m_Table = Application
            CurrentTable = Application

            ' Initialize connection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Initialize page
        '
        Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' An automatic login is tried before giving up; if the user is still not logged in,
            ' the current URL is saved so the login page can return here.
            If (Not Security.IsLoggedIn()) Then Security.AutoLogin()
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' The user level for this table is loaded between the loading and loaded permission
            ' events, and CanAdd below depends on it.
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            ' The login test is repeated after the permission events, so a change to the login
            ' state made in those events still sends the user to the login page.
            If (Not Security.IsLoggedIn()) Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A user without add permission is sent back to the list page, with the URL saved
            ' first.
            If (Not Security.CanAdd) Then
                Security.SaveLastUrl()
                Page_Terminate("Applicationlist.aspx")
            End If

            ' Load user ID
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in user, between its two events; AddRow
            ' later stores CurrentUserID in UserID_Add.
            If (Security.IsLoggedIn()) Then
                Security.LoadUserID()
            End If
            Security.UserID_Loaded()

            ' Create form object
            ObjForm = New cFormObj

            ' Call Page Loading event
            ParentPage.Page_Loading()

            ' Call Page Load event
            Page_Load()

        End Sub

        '
        ' Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Full termination with no redirect target, so only the unload events and disposals
            ' happen.
            Page_Terminate("")
        End Sub

        '
        ' Page terminate
        '
        Sub Page_Terminate(ByVal url As String)

            ' Page Unload event
            Page_Unload()

            ' Call Page UnLoaded event
            ParentPage.Page_Unloaded()

            ' The target URL is passed by reference to Page_Redirecting, which can change it or
            ' clear it to suppress the redirect.
            Dim sRedirectUrl As String
            sRedirectUrl = url
            Page_Redirecting(sRedirectUrl)

            ' Close connection
            Conn.Dispose()

            ' Dispose objects
            Application.Dispose()
            ' All table and grid objects are disposed after the connection, so none of them can be
            ' used once termination has run.
            Users.Dispose()
            ApplicationDetails_grid.Dispose()
            ApplicationDetails.Dispose()
            ApplicationPhoto_grid.Dispose()
            ApplicationPhoto.Dispose()

            ' Go to URL if specified
            If ew_NotEmpty(sRedirectUrl) Then
                ' Buffered output is discarded before redirecting so no partial page is sent; the
                ' redirect ends the request, so code after a Page_Terminate call with a URL does
                ' not run.
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If

        End Sub

        '
        ' Page Main
        '
        Sub Page_Main()

            ' Process form if post back
            If ew_NotEmpty(ObjForm.GetValue("a_add")) Then
                ' A non-empty "a_add" form value marks a post back, and that value becomes the
                ' action code the Select Case acts on ("A" to insert).
                Application.CurrentAction = CStr(ObjForm.GetValue("a_add")) ' Get form action
                ' The old record is loaded before the form values. Its result (True when a key is
                ' stored in session) becomes CopyRecord, and the reader it opens is later turned
                ' into the RsOld dictionary for AddRow.
                CopyRecord = LoadOldRecord() ' Load old recordset
                LoadFormValues() ' Load form values

                ' Set up detail parameters
                SetUpDetailParms()

                ' Validate form
                If Not ValidateForm() Then
                    ' On validation failure the action becomes "I", so the Select Case does
                    ' nothing and the form is shown again with the posted values restored and the
                    ' errors collected in gsFormError.
                    Application.CurrentAction = "I" ' Form error, reset action
                    Application.EventCancelled = True
                    RestoreFormValues() ' Restore form values
                    FailureMessage = gsFormError
                End If
            Else
                ' On a first visit, copying is assumed and is switched off only when no
                ' ApplicationID query parameter is present.
                CopyRecord = True

                ' Load key values from QueryString
                If ew_Get("ApplicationID") <> "" Then
                    ' The key is stored with SetKey so that the following post back can read it
                    ' through GetKey in LoadOldRecord.
                    Application.ApplicationID.QueryStringValue = ew_Get("ApplicationID")
                    Application.SetKey("ApplicationID", Application.ApplicationID.CurrentValue) ' Set up key
                Else
                    ' Clearing the stored key keeps a later post from loading a record left over
                    ' from an earlier copy.
                    Application.SetKey("ApplicationID", "") ' Clear key
                    CopyRecord = False
                End If
                If (CopyRecord) Then
                    Application.CurrentAction = "C" ' Copy record
                Else
                    Application.CurrentAction = "I" ' Display blank record
                    ' A blank form starts with every field set to DBNull through
                    ' LoadDefaultValues.
                    LoadDefaultValues() ' Load default values
                End If
            End If

            ' Set up detail parameters
            SetUpDetailParms()

            ' Perform action based on action code
            Select Case Application.CurrentAction
                Case "I" ' Blank record, no action required
                Case "C" ' Copy an existing record
                    ' LoadRow reads the record by the key set above; if it finds nothing, or the
                    ' query throws, the user is sent to the list page with a "NoRecord" message.
                    If Not LoadRow() Then  ' Load record based on key
                        FailureMessage = Language.Phrase("NoRecord") ' No record found
                        Page_Terminate("Applicationlist.aspx") ' No matching record, return to list
                    End If

                Case "A" ' Add new record

                    ' Enable sending e-mail
                    Application.SendEmail = True

                    ' OldRecordset (opened by LoadOldRecord) is converted to a dictionary and
                    ' passed as RsOld; for a plain add with no stored key it is Nothing.
                    If AddRow(Conn.GetRow(OldRecordset)) Then ' Add successful
                        SuccessMessage = Language.Phrase("AddSuccess") ' Set up success message

                        ' Return to detail page or caller
                        Dim sReturnUrl As String
                        ' After a successful add, the user goes to the detail URL when a detail
                        ' table is current, otherwise to ReturnUrl. If that target is the view
                        ' page, ViewUrl is used in its place.
                        If ew_NotEmpty(Application.CurrentDetailTable) Then
                            sReturnUrl = Application.DetailUrl
                        Else
                            sReturnUrl = Application.ReturnUrl
                        End If
                        If ew_GetPageName(sReturnUrl) = "Applicationview.aspx" Then
                            sReturnUrl = Application.ViewUrl
                        End If
                        Page_Terminate(sReturnUrl) ' Return to caller
                    Else
                        ' A failed insert marks the event as cancelled and puts the posted values
                        ' back into the fields, so the form is shown again as the user entered it.
                        Application.EventCancelled = True
                        RestoreFormValues() ' Add failed, restore form values
                    End If
            End Select

            ' Render row based on row type
            Application.RowType = 2 ' Render add type

            ' Reset attributes for add row
            Application.ResetAttrs()
            ' Page_Main always sets RowType 2 just before this call, which selects the add branch
            ' of RenderRow.
            RenderRow()

        End Sub

        '
        ' Get upload files
        '
        Sub GetUploadFiles()
            Dim bConfirm As Boolean

            ' Get upload data
            Dim index As Integer = ObjForm.Index
            ' The form index is set to 0 to read "a_confirm" and then restored, so the confirm
            ' flag is always taken from the first form row whatever row is current.
            ObjForm.Index = 0
            bConfirm = ew_NotEmpty(ObjForm.GetValue("a_confirm"))
            ObjForm.Index = index

            Application.Logo.Upload.Index = ObjForm.Index
            ' The stored database value of the upload is restored from session in both branches;
            ' only the file content handling differs.
            Application.Logo.Upload.RestoreDbFromSession()
            If bConfirm Then
                ' On a confirm step the file is not read again from the request; the upload saved
                ' to session by an earlier step is restored instead.
                Application.Logo.Upload.RestoreFromSession()
            Else
                Application.Logo.Upload.SetForm(ObjForm)
                ' If reading the uploaded file fails, its message is written, the page is
                ' terminated without a redirect, and ew_End stops the response so no further
                ' processing happens.
                If Not Application.Logo.Upload.UploadFile() Then
                    ew_Write(Application.Logo.Upload.Message)
                    Page_Terminate("")
                    ew_End()
                End If
                ' The new upload is saved to session so a later confirm step can restore it, and
                ' the field's current value becomes the uploaded file name.
                Application.Logo.Upload.SaveToSession()
                Application.Logo.CurrentValue = Application.Logo.Upload.FileName
            End If

        End Sub

        ' Load default values
        Sub LoadDefaultValues()
            ' Each field's current and old values are set to DBNull so the blank form and any
            ' later change tracking start from the same empty state.
            Application.ApplicationName.CurrentValue = System.DBNull.Value
            Application.ApplicationName.OldValue = Application.ApplicationName.CurrentValue
            Application.ApplicationName_EN.CurrentValue = System.DBNull.Value
            Application.ApplicationName_EN.OldValue = Application.ApplicationName_EN.CurrentValue
            Application.Description.CurrentValue = System.DBNull.Value
            Application.Description.OldValue = Application.Description.CurrentValue
            Application.Description_EN.CurrentValue = System.DBNull.Value
            Application.Description_EN.OldValue = Application.Description_EN.CurrentValue
            ' The logo's database value is held on its upload object, so the old value is taken
            ' from there and the current value is cleared separately.
            Application.Logo.Upload.DbValue = System.DBNull.Value
            Application.Logo.OldValue = Application.Logo.Upload.DbValue
            Application.Logo.CurrentValue = System.DBNull.Value ' Clear file related field
            Application.Show_About.CurrentValue = System.DBNull.Value
            Application.Show_About.OldValue = Application.Show_About.CurrentValue
            Application.Show_Terms.CurrentValue = System.DBNull.Value
            Application.Show_Terms.OldValue = Application.Show_Terms.CurrentValue
            Application.Show_FAQ.CurrentValue = System.DBNull.Value
            Application.Show_FAQ.OldValue = Application.Show_FAQ.CurrentValue
            Application.Show_The_Travel_System_Website.CurrentValue = System.DBNull.Value
            Application.Show_The_Travel_System_Website.OldValue = Application.Show_The_Travel_System_Website.CurrentValue
            Application.URLTitleAR.CurrentValue = System.DBNull.Value
            Application.URLTitleAR.OldValue = Application.URLTitleAR.CurrentValue
            Application.URLTitleEN.CurrentValue = System.DBNull.Value
            Application.URLTitleEN.OldValue = Application.URLTitleEN.CurrentValue
            Application.BrowserTitleAR.CurrentValue = System.DBNull.Value
            Application.BrowserTitleAR.OldValue = Application.BrowserTitleAR.CurrentValue
            Application.BrowserTitleEN.CurrentValue = System.DBNull.Value
            Application.BrowserTitleEN.OldValue = Application.BrowserTitleEN.CurrentValue
            Application.MetaKeywordAR.CurrentValue = System.DBNull.Value
            Application.MetaKeywordAR.OldValue = Application.MetaKeywordAR.CurrentValue
            Application.MetaKeywordEN.CurrentValue = System.DBNull.Value
            Application.MetaKeywordEN.OldValue = Application.MetaKeywordEN.CurrentValue
            Application.MetaDescriptionAR.CurrentValue = System.DBNull.Value
            Application.MetaDescriptionAR.OldValue = Application.MetaDescriptionAR.CurrentValue
            Application.MetaDescriptionEN.CurrentValue = System.DBNull.Value
            Application.MetaDescriptionEN.OldValue = Application.MetaDescriptionEN.CurrentValue
            Application.UserID_Add.CurrentValue = System.DBNull.Value
            Application.UserID_Add.OldValue = Application.UserID_Add.CurrentValue
            Application.Date_Add.CurrentValue = System.DBNull.Value
            Application.Date_Add.OldValue = Application.Date_Add.CurrentValue
        End Sub

        '
        ' Load form values
        '
        Sub LoadFormValues()

            ' Uploads are read first so that the logo's file name, size and action are ready when
            ' ValidateForm runs.
            GetUploadFiles() ' Get upload files

            ' A field marked as a detail key keeps the value set for it elsewhere and does not
            ' take one from the form; the same test guards every field below.
            If Not Application.ApplicationName.FldIsDetailKey Then
                Application.ApplicationName.FormValue = ObjForm.GetValue("x_ApplicationName")
            End If
            If Not Application.ApplicationName_EN.FldIsDetailKey Then
                Application.ApplicationName_EN.FormValue = ObjForm.GetValue("x_ApplicationName_EN")
            End If
            If Not Application.Description.FldIsDetailKey Then
                Application.Description.FormValue = ObjForm.GetValue("x_Description")
            End If
            If Not Application.Description_EN.FldIsDetailKey Then
                Application.Description_EN.FormValue = ObjForm.GetValue("x_Description_EN")
            End If
            If Not Application.Show_About.FldIsDetailKey Then
                Application.Show_About.FormValue = ObjForm.GetValue("x_Show_About")
            End If
            If Not Application.Show_Terms.FldIsDetailKey Then
                Application.Show_Terms.FormValue = ObjForm.GetValue("x_Show_Terms")
            End If
            If Not Application.Show_FAQ.FldIsDetailKey Then
                Application.Show_FAQ.FormValue = ObjForm.GetValue("x_Show_FAQ")
            End If
            If Not Application.Show_The_Travel_System_Website.FldIsDetailKey Then
                Application.Show_The_Travel_System_Website.FormValue = ObjForm.GetValue("x_Show_The_Travel_System_Website")
            End If
            If Not Application.URLTitleAR.FldIsDetailKey Then
                Application.URLTitleAR.FormValue = ObjForm.GetValue("x_URLTitleAR")
            End If
            If Not Application.URLTitleEN.FldIsDetailKey Then
                Application.URLTitleEN.FormValue = ObjForm.GetValue("x_URLTitleEN")
            End If
            If Not Application.BrowserTitleAR.FldIsDetailKey Then
                Application.BrowserTitleAR.FormValue = ObjForm.GetValue("x_BrowserTitleAR")
            End If
            If Not Application.BrowserTitleEN.FldIsDetailKey Then
                Application.BrowserTitleEN.FormValue = ObjForm.GetValue("x_BrowserTitleEN")
            End If
            If Not Application.MetaKeywordAR.FldIsDetailKey Then
                Application.MetaKeywordAR.FormValue = ObjForm.GetValue("x_MetaKeywordAR")
            End If
            If Not Application.MetaKeywordEN.FldIsDetailKey Then
                Application.MetaKeywordEN.FormValue = ObjForm.GetValue("x_MetaKeywordEN")
            End If
            If Not Application.MetaDescriptionAR.FldIsDetailKey Then
                Application.MetaDescriptionAR.FormValue = ObjForm.GetValue("x_MetaDescriptionAR")
            End If
            If Not Application.MetaDescriptionEN.FldIsDetailKey Then
                Application.MetaDescriptionEN.FormValue = ObjForm.GetValue("x_MetaDescriptionEN")
            End If
            If Not Application.UserID_Add.FldIsDetailKey Then
                Application.UserID_Add.FormValue = ObjForm.GetValue("x_UserID_Add")
            End If
            If Not Application.Date_Add.FldIsDetailKey Then
                Application.Date_Add.FormValue = ObjForm.GetValue("x_Date_Add")
                ' The current value is converted from date format code 11 only when the form
                ' actually contained x_Date_Add; the same code is used for display in RenderRow.
                If ObjForm.HasValue("x_Date_Add") Then
                    Application.Date_Add.CurrentValue = ew_UnFormatDateTime(Application.Date_Add.CurrentValue, 11)
                End If
            End If

        End Sub

        ' Restore form values
        Sub RestoreFormValues()
            ' The old record is loaded again first, and then every current value is overwritten
            ' with the posted form value, so the re-shown form keeps what the user typed.
            LoadOldRecord()
            Application.ApplicationName.CurrentValue = Application.ApplicationName.FormValue
            Application.ApplicationName_EN.CurrentValue = Application.ApplicationName_EN.FormValue
            Application.Description.CurrentValue = Application.Description.FormValue
            Application.Description_EN.CurrentValue = Application.Description_EN.FormValue
            Application.Show_About.CurrentValue = Application.Show_About.FormValue
            Application.Show_Terms.CurrentValue = Application.Show_Terms.FormValue
            Application.Show_FAQ.CurrentValue = Application.Show_FAQ.FormValue
            Application.Show_The_Travel_System_Website.CurrentValue = Application.Show_The_Travel_System_Website.FormValue
            Application.URLTitleAR.CurrentValue = Application.URLTitleAR.FormValue
            Application.URLTitleEN.CurrentValue = Application.URLTitleEN.FormValue
            Application.BrowserTitleAR.CurrentValue = Application.BrowserTitleAR.FormValue
            Application.BrowserTitleEN.CurrentValue = Application.BrowserTitleEN.FormValue
            Application.MetaKeywordAR.CurrentValue = Application.MetaKeywordAR.FormValue
            Application.MetaKeywordEN.CurrentValue = Application.MetaKeywordEN.FormValue
            Application.MetaDescriptionAR.CurrentValue = Application.MetaDescriptionAR.FormValue
            Application.MetaDescriptionEN.CurrentValue = Application.MetaDescriptionEN.FormValue
            Application.UserID_Add.CurrentValue = Application.UserID_Add.FormValue
            Application.Date_Add.CurrentValue = Application.Date_Add.FormValue
            ' The restored date is converted back from format code 11, matching the conversion in
            ' LoadFormValues.
            Application.Date_Add.CurrentValue = ew_UnFormatDateTime(Application.Date_Add.CurrentValue, 11)
            Application.ApplicationID.CurrentValue = Application.ApplicationID.FormValue
        End Sub

        '
        ' Load row based on key values
        '
        Function LoadRow() As Boolean
            Dim dr As SqlDataReader = Nothing
            ' The filter comes from the key set by SetKey, and Row_Selecting receives it by
            ' reference, so the event can narrow or change it before the SQL is built.
            Dim sFilter As String = Application.KeyFilter

            ' Call Row Selecting event
            Application.Row_Selecting(sFilter)

            ' Load SQL based on filter
            Application.CurrentFilter = sFilter
            ' Application.SQL is built from CurrentFilter, so the filter has to be assigned before
            ' this read.
            Dim sSql As String = Application.SQL
            Try
                dr = Conn.GetTempDataReader(sSql)
                ' No matching row gives False and leaves the field values untouched.
                If Not dr.Read() Then
                    LoadRow = False
                Else
                    LoadRowValues(dr) ' Load row values
                    LoadRow = True
                End If
            Catch
                ' Any exception while querying or loading is treated as record not found, so the
                ' copy path sends the user to the list page instead of failing.
                LoadRow = False
            Finally
                ' The temporary reader is closed in every case, including after an exception.
                Conn.CloseTempDataReader()
            End Try
            Return LoadRow
        End Function

        '
        ' Load row values from recordset
        '
        Sub LoadRowValues(ByRef dr As SqlDataReader)
            Dim RsRow As OrderedDictionary
            ' A Nothing reader is ignored and leaves the fields as they were.
            If dr Is Nothing Then
                Exit Sub
            Else
                ' The current reader row is turned into a dictionary; Row_Selected sees and can
                ' change it before its values are copied into the fields.
                RsRow = Conn.GetRow(dr)
            End If

            ' Call Row Selected event
            Application.Row_Selected(RsRow)
            Application.ApplicationID.DbValue = RsRow("ApplicationID")
            Application.ApplicationName.DbValue = RsRow("ApplicationName")
            Application.ApplicationName_EN.DbValue = RsRow("ApplicationName_EN")
            Application.Description.DbValue = RsRow("Description")
            Application.Description_EN.DbValue = RsRow("Description_EN")
            ' The logo value goes to the upload object's database value, which RenderRow and
            ' AddRow read from there.
            Application.Logo.Upload.DbValue = RsRow("Logo")
            ' The four boolean columns become the strings "1" or "0"; for example, a stored True
            ' becomes "1", matching the radio values built in RenderRow and the "1" test in its
            ' view branch.
            Application.Show_About.DbValue = IIf(ew_ConvertToBool(RsRow("Show_About")), "1", "0")
            Application.Show_Terms.DbValue = IIf(ew_ConvertToBool(RsRow("Show_Terms")), "1", "0")
            Application.Show_FAQ.DbValue = IIf(ew_ConvertToBool(RsRow("Show_FAQ")), "1", "0")
            Application.Show_The_Travel_System_Website.DbValue = IIf(ew_ConvertToBool(RsRow("Show_The_Travel_System_Website")), "1", "0")
            Application.URLTitleAR.DbValue = RsRow("URLTitleAR")
            Application.URLTitleEN.DbValue = RsRow("URLTitleEN")
            Application.BrowserTitleAR.DbValue = RsRow("BrowserTitleAR")
            Application.BrowserTitleEN.DbValue = RsRow("BrowserTitleEN")
            Application.MetaKeywordAR.DbValue = RsRow("MetaKeywordAR")
            Application.MetaKeywordEN.DbValue = RsRow("MetaKeywordEN")
            Application.MetaDescriptionAR.DbValue = RsRow("MetaDescriptionAR")
            Application.MetaDescriptionEN.DbValue = RsRow("MetaDescriptionEN")
            Application.ViewsAR.DbValue = RsRow("ViewsAR")
            Application.ViewsEN.DbValue = RsRow("ViewsEN")
            Application.UserID_Add.DbValue = RsRow("UserID_Add")
            Application.Date_Add.DbValue = RsRow("Date_Add")
            Application.UserID_Edit.DbValue = RsRow("UserID_Edit")
            Application.Date_Edit.DbValue = RsRow("Date_Edit")
        End Sub

        ' Load old record
        Function LoadOldRecord() As Boolean
            ' Load key values from Session
            Dim bValidKey As Boolean = True
            ' The key comes from session, where Page_Main stored it with SetKey on the first
            ' visit.
            If ew_NotEmpty(Application.GetKey("ApplicationID")) Then
                Application.ApplicationID.CurrentValue = Application.GetKey("ApplicationID")
            Else
                bValidKey = False
            End If

            ' Load old recordset
            If bValidKey Then
                ' The filter for the old record is built from the key just copied into
                ' ApplicationID.
                Application.CurrentFilter = Application.KeyFilter
                Dim sSql As String = Application.SQL
                OldRecordset = Conn.GetTempDataReader(sSql)
                ' When the row is found, its values are loaded and True is returned. The reader
                ' stays assigned to OldRecordset for Page_Main to convert into RsOld.
                If OldRecordset IsNot Nothing AndAlso OldRecordset.Read Then
                    LoadRowValues(OldRecordset) ' Load row values
                    Return True
                End If
            Else
                OldRecordset = Nothing
            End If
            ' A key with no matching row still returns True here, so CopyRecord is True on that
            ' path too; only a missing key gives False.
            Return bValidKey
        End Function

        '
        ' Render row values based on field settings
        '
        Sub RenderRow()
            ' Call Row_Rendering event
            Application.Row_Rendering()

            ' RowType 1 renders display values, and RowType 2 renders edit values; any other type
            ' skips both branches.
            If (Application.RowType = 1) Then ' View row

                ' View refer script
                ' ApplicationName
                Application.ApplicationName.ViewValue = Application.ApplicationName.CurrentValue
                Application.ApplicationName.ViewCustomAttributes = ""

                ' ApplicationName_EN
                Application.ApplicationName_EN.ViewValue = Application.ApplicationName_EN.CurrentValue
                Application.ApplicationName_EN.ViewCustomAttributes = ""

                ' Description
                Application.Description.ViewValue = Application.Description.CurrentValue
                Application.Description.ViewCustomAttributes = ""

                ' Description_EN
                Application.Description_EN.ViewValue = Application.Description_EN.CurrentValue
                Application.Description_EN.ViewCustomAttributes = ""

                ' Logo
                If Not IsDBNull(Application.Logo.Upload.DbValue) Then
                    ' The logo shows its stored file name, or an empty string when the database
                    ' value is DBNull.
                    Application.Logo.ViewValue = Application.Logo.Upload.DbValue
                Else
                    Application.Logo.ViewValue = ""
                End If
                Application.Logo.ViewCustomAttributes = ""

                ' Show_About
                If Convert.ToString(Application.Show_About.CurrentValue) = "1" Then
                    ' The value "1" shows the field's first tag caption, or "Y" when that caption
                    ' is empty; any other value, including DBNull, shows the second caption or
                    ' "N".
                    Application.Show_About.ViewValue = IIf(Application.Show_About.FldTagCaption(1) <> "", Application.Show_About.FldTagCaption(1), "Y")
                Else
                    Application.Show_About.ViewValue = IIf(Application.Show_About.FldTagCaption(2) <> "", Application.Show_About.FldTagCaption(2), "N")
                End If
                Application.Show_About.ViewCustomAttributes = ""

                ' Show_Terms
                If Convert.ToString(Application.Show_Terms.CurrentValue) = "1" Then
                    Application.Show_Terms.ViewValue = IIf(Application.Show_Terms.FldTagCaption(1) <> "", Application.Show_Terms.FldTagCaption(1), "Y")
                Else
                    Application.Show_Terms.ViewValue = IIf(Application.Show_Terms.FldTagCaption(2) <> "", Application.Show_Terms.FldTagCaption(2), "N")
                End If
                Application.Show_Terms.ViewCustomAttributes = ""

                ' Show_FAQ
                If Convert.ToString(Application.Show_FAQ.CurrentValue) = "1" Then
                    Application.Show_FAQ.ViewValue = IIf(Application.Show_FAQ.FldTagCaption(1) <> "", Application.Show_FAQ.FldTagCaption(1), "Y")
                Else
                    Application.Show_FAQ.ViewValue = IIf(Application.Show_FAQ.FldTagCaption(2) <> "", Application.Show_FAQ.FldTagCaption(2), "N")
                End If
                Application.Show_FAQ.ViewCustomAttributes = ""

                ' Show_The_Travel_System_Website
                If Convert.ToString(Application.Show_The_Travel_System_Website.CurrentValue) = "1" Then
                    Application.Show_The_Travel_System_Website.ViewValue = IIf(Application.Show_The_Travel_System_Website.FldTagCaption(1) <> "", Application.Show_The_Travel_System_Website.FldTagCaption(1), "Y")
                Else
                    Application.Show_The_Travel_System_Website.ViewValue = IIf(Application.Show_The_Travel_System_Website.FldTagCaption(2) <> "", Application.Show_The_Travel_System_Website.FldTagCaption(2), "N")
                End If
                Application.Show_The_Travel_System_Website.ViewCustomAttributes = ""

                ' URLTitleAR
                Application.URLTitleAR.ViewValue = Application.URLTitleAR.CurrentValue
                Application.URLTitleAR.ViewCustomAttributes = ""

                ' URLTitleEN
                Application.URLTitleEN.ViewValue = Application.URLTitleEN.CurrentValue
                Application.URLTitleEN.ViewCustomAttributes = ""

                ' BrowserTitleAR
                Application.BrowserTitleAR.ViewValue = Application.BrowserTitleAR.CurrentValue
                Application.BrowserTitleAR.ViewCustomAttributes = ""

                ' BrowserTitleEN
                Application.BrowserTitleEN.ViewValue = Application.BrowserTitleEN.CurrentValue
                Application.BrowserTitleEN.ViewCustomAttributes = ""

                ' MetaKeywordAR
                Application.MetaKeywordAR.ViewValue = Application.MetaKeywordAR.CurrentValue
                Application.MetaKeywordAR.ViewCustomAttributes = ""

                ' MetaKeywordEN
                Application.MetaKeywordEN.ViewValue = Application.MetaKeywordEN.CurrentValue
                Application.MetaKeywordEN.ViewCustomAttributes = ""

                ' MetaDescriptionAR
                Application.MetaDescriptionAR.ViewValue = Application.MetaDescriptionAR.CurrentValue
                Application.MetaDescriptionAR.ViewCustomAttributes = ""

                ' MetaDescriptionEN
                Application.MetaDescriptionEN.ViewValue = Application.MetaDescriptionEN.CurrentValue
                Application.MetaDescriptionEN.ViewCustomAttributes = ""

                ' ViewsAR
                Application.ViewsAR.ViewValue = Application.ViewsAR.CurrentValue
                Application.ViewsAR.ViewCustomAttributes = ""

                ' ViewsEN
                Application.ViewsEN.ViewValue = Application.ViewsEN.CurrentValue
                Application.ViewsEN.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(Application.UserID_Add.CurrentValue) Then
                    ' The user ID is looked up in the Users table to show the full name. The WHERE
                    ' clause is assembled from the filter, and if no row matches, the raw ID is
                    ' shown instead.
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Application.UserID_Add.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If

                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        Application.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        Application.UserID_Add.ViewValue = Application.UserID_Add.CurrentValue
                    End If
                    ' The temporary reader is closed before the next lookup reuses the same
                    ' working fields.
                    Conn.CloseTempDataReader()
                Else
                    Application.UserID_Add.ViewValue = System.DBNull.Value
                End If
                Application.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                Application.Date_Add.ViewValue = Application.Date_Add.CurrentValue
                ' Dates are shown with format code 11, the same code LoadFormValues and
                ' RestoreFormValues use to convert them back.
                Application.Date_Add.ViewValue = ew_FormatDateTime(Application.Date_Add.ViewValue, 11)
                Application.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(Application.UserID_Edit.CurrentValue) Then
                    sFilterWrk = "[UserID] = " & ew_AdjustSql(Application.UserID_Edit.CurrentValue) & ""
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then sWhereWrk = sWhereWrk & " AND "
                        sWhereWrk = sWhereWrk & "(" & sFilterWrk & ")"
                    End If

                    If sWhereWrk <> "" Then
                        sSqlWrk = sSqlWrk & " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read() Then
                        Application.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        Application.UserID_Edit.ViewValue = Application.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    Application.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                Application.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                Application.Date_Edit.ViewValue = Application.Date_Edit.CurrentValue
                Application.Date_Edit.ViewValue = ew_FormatDateTime(Application.Date_Edit.ViewValue, 11)
                Application.Date_Edit.ViewCustomAttributes = ""

                ' ApplicationName
                Application.ApplicationName.LinkCustomAttributes = ""
                Application.ApplicationName.HrefValue = ""
                Application.ApplicationName.TooltipValue = ""

                ' ApplicationName_EN
                Application.ApplicationName_EN.LinkCustomAttributes = ""
                Application.ApplicationName_EN.HrefValue = ""
                Application.ApplicationName_EN.TooltipValue = ""

                ' Description
                Application.Description.LinkCustomAttributes = ""
                Application.Description.HrefValue = ""
                Application.Description.TooltipValue = ""

                ' Description_EN
                Application.Description_EN.LinkCustomAttributes = ""
                Application.Description_EN.HrefValue = ""
                Application.Description_EN.TooltipValue = ""

                ' Logo
                Application.Logo.LinkCustomAttributes = ""
                If Not IsDBNull(Application.Logo.Upload.DbValue) Then
                    ' The link is the upload folder path plus the displayed file name, falling
                    ' back to the current value; it opens in a new window, and during export it
                    ' becomes a full URL.
                    Application.Logo.HrefValue = ew_UploadPathEx(False, Application.Logo.UploadPath) & IIf(ew_NotEmpty(Application.Logo.ViewValue), Convert.ToString(Application.Logo.ViewValue), Convert.ToString(Application.Logo.CurrentValue)) ' Add prefix/suffix
                    Application.Logo.LinkAttrs("target") = "_blank" ' Add target
                    If Application.Export <> "" Then Application.Logo.HrefValue = ew_ConvertFullUrl(Convert.ToString(Application.Logo.HrefValue))
                Else
                    Application.Logo.HrefValue = ""
                End If
                Application.Logo.TooltipValue = ""

                ' Show_About
                Application.Show_About.LinkCustomAttributes = ""
                Application.Show_About.HrefValue = ""
                Application.Show_About.TooltipValue = ""

                ' Show_Terms
                Application.Show_Terms.LinkCustomAttributes = ""
                Application.Show_Terms.HrefValue = ""
                Application.Show_Terms.TooltipValue = ""

                ' Show_FAQ
                Application.Show_FAQ.LinkCustomAttributes = ""
                Application.Show_FAQ.HrefValue = ""
                Application.Show_FAQ.TooltipValue = ""

                ' Show_The_Travel_System_Website
                Application.Show_The_Travel_System_Website.LinkCustomAttributes = ""
                Application.Show_The_Travel_System_Website.HrefValue = ""
                Application.Show_The_Travel_System_Website.TooltipValue = ""

                ' URLTitleAR
                Application.URLTitleAR.LinkCustomAttributes = ""
                Application.URLTitleAR.HrefValue = ""
                Application.URLTitleAR.TooltipValue = ""

                ' URLTitleEN
                Application.URLTitleEN.LinkCustomAttributes = ""
                Application.URLTitleEN.HrefValue = ""
                Application.URLTitleEN.TooltipValue = ""

                ' BrowserTitleAR
                Application.BrowserTitleAR.LinkCustomAttributes = ""
                Application.BrowserTitleAR.HrefValue = ""
                Application.BrowserTitleAR.TooltipValue = ""

                ' BrowserTitleEN
                Application.BrowserTitleEN.LinkCustomAttributes = ""
                Application.BrowserTitleEN.HrefValue = ""
                Application.BrowserTitleEN.TooltipValue = ""

                ' MetaKeywordAR
                Application.MetaKeywordAR.LinkCustomAttributes = ""
                Application.MetaKeywordAR.HrefValue = ""
                Application.MetaKeywordAR.TooltipValue = ""

                ' MetaKeywordEN
                Application.MetaKeywordEN.LinkCustomAttributes = ""
                Application.MetaKeywordEN.HrefValue = ""
                Application.MetaKeywordEN.TooltipValue = ""

                ' MetaDescriptionAR
                Application.MetaDescriptionAR.LinkCustomAttributes = ""
                Application.MetaDescriptionAR.HrefValue = ""
                Application.MetaDescriptionAR.TooltipValue = ""

                ' MetaDescriptionEN
                Application.MetaDescriptionEN.LinkCustomAttributes = ""
                Application.MetaDescriptionEN.HrefValue = ""
                Application.MetaDescriptionEN.TooltipValue = ""

                ' UserID_Add
                Application.UserID_Add.LinkCustomAttributes = ""
                Application.UserID_Add.HrefValue = ""
                Application.UserID_Add.TooltipValue = ""

                ' Date_Add
                Application.Date_Add.LinkCustomAttributes = ""
                Application.Date_Add.HrefValue = ""
                Application.Date_Add.TooltipValue = ""

            ElseIf (Application.RowType = 2) Then ' Add row
                ' ApplicationName
                Application.ApplicationName.EditCustomAttributes = ""
                ' Text field values are HTML-encoded into EditValue before being placed in the
                ' form inputs.
                Application.ApplicationName.EditValue = ew_HtmlEncode(Application.ApplicationName.CurrentValue)

                ' ApplicationName_EN
                Application.ApplicationName_EN.EditCustomAttributes = ""
                Application.ApplicationName_EN.EditValue = ew_HtmlEncode(Application.ApplicationName_EN.CurrentValue)

                ' Description
                Application.Description.EditCustomAttributes = ""
                Application.Description.EditValue = ew_HtmlEncode(Application.Description.CurrentValue)

                ' Description_EN
                Application.Description_EN.EditCustomAttributes = ""
                Application.Description_EN.EditValue = ew_HtmlEncode(Application.Description_EN.CurrentValue)

                ' Logo
                Application.Logo.EditCustomAttributes = ""
                If Not IsDBNull(Application.Logo.Upload.DbValue) Then
                    ' The edit value is the stored logo file name, or an empty string when there
                    ' is none.
                    Application.Logo.EditValue = Application.Logo.Upload.DbValue
                Else
                    Application.Logo.EditValue = ""
                End If

                ' Show_About
                Application.Show_About.EditCustomAttributes = ""
                ' Radio options are a list of dictionaries holding the value under key "0" and the
                ' caption under key "1": first ("1", first tag caption or "Yes"), then ("0",
                ' second tag caption or "No"). The values match what LoadRowValues produces.
                alwrk = New ArrayList
                odwrk = New OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_About.FldTagCaption(1)), Application.Show_About.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_About.FldTagCaption(2)), Application.Show_About.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Application.Show_About.EditValue = alwrk

                ' Show_Terms
                Application.Show_Terms.EditCustomAttributes = ""
                alwrk = New ArrayList
                odwrk = New OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_Terms.FldTagCaption(1)), Application.Show_Terms.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_Terms.FldTagCaption(2)), Application.Show_Terms.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Application.Show_Terms.EditValue = alwrk

                ' Show_FAQ
                Application.Show_FAQ.EditCustomAttributes = ""
                alwrk = New ArrayList
                odwrk = New OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_FAQ.FldTagCaption(1)), Application.Show_FAQ.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_FAQ.FldTagCaption(2)), Application.Show_FAQ.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Application.Show_FAQ.EditValue = alwrk

                ' Show_The_Travel_System_Website
                Application.Show_The_Travel_System_Website.EditCustomAttributes = ""
                alwrk = New ArrayList
                odwrk = New OrderedDictionary
                odwrk.Add("0", "1")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_The_Travel_System_Website.FldTagCaption(1)), Application.Show_The_Travel_System_Website.FldTagCaption(1), "Yes"))
                alwrk.Add(odwrk)
                odwrk = New OrderedDictionary
                odwrk.Add("0", "0")
                odwrk.Add("1", IIf(ew_NotEmpty(Application.Show_The_Travel_System_Website.FldTagCaption(2)), Application.Show_The_Travel_System_Website.FldTagCaption(2), "No"))
                alwrk.Add(odwrk)
                Application.Show_The_Travel_System_Website.EditValue = alwrk

                ' URLTitleAR
                Application.URLTitleAR.EditCustomAttributes = ""
                Application.URLTitleAR.EditValue = ew_HtmlEncode(Application.URLTitleAR.CurrentValue)

                ' URLTitleEN
                Application.URLTitleEN.EditCustomAttributes = ""
                Application.URLTitleEN.EditValue = ew_HtmlEncode(Application.URLTitleEN.CurrentValue)

                ' BrowserTitleAR
                Application.BrowserTitleAR.EditCustomAttributes = ""
                Application.BrowserTitleAR.EditValue = ew_HtmlEncode(Application.BrowserTitleAR.CurrentValue)

                ' BrowserTitleEN
                Application.BrowserTitleEN.EditCustomAttributes = ""
                Application.BrowserTitleEN.EditValue = ew_HtmlEncode(Application.BrowserTitleEN.CurrentValue)

                ' MetaKeywordAR
                Application.MetaKeywordAR.EditCustomAttributes = ""
                Application.MetaKeywordAR.EditValue = ew_HtmlEncode(Application.MetaKeywordAR.CurrentValue)

                ' MetaKeywordEN
                Application.MetaKeywordEN.EditCustomAttributes = ""
                Application.MetaKeywordEN.EditValue = ew_HtmlEncode(Application.MetaKeywordEN.CurrentValue)

                ' MetaDescriptionAR
                Application.MetaDescriptionAR.EditCustomAttributes = ""
                Application.MetaDescriptionAR.EditValue = ew_HtmlEncode(Application.MetaDescriptionAR.CurrentValue)

                ' MetaDescriptionEN
                Application.MetaDescriptionEN.EditCustomAttributes = ""
                Application.MetaDescriptionEN.EditValue = ew_HtmlEncode(Application.MetaDescriptionEN.CurrentValue)

                ' Edit refer script
                ' ApplicationName
                Application.ApplicationName.HrefValue = ""

                ' ApplicationName_EN
                Application.ApplicationName_EN.HrefValue = ""

                ' Description
                Application.Description.HrefValue = ""

                ' Description_EN
                Application.Description_EN.HrefValue = ""

                ' Logo
                If Not IsDBNull(Application.Logo.Upload.DbValue) Then
                    ' Same link rule as the view branch, but it falls back from EditValue to the
                    ' current value.
                    Application.Logo.HrefValue = ew_UploadPathEx(False, Application.Logo.UploadPath) & IIf(ew_NotEmpty(Application.Logo.EditValue), Convert.ToString(Application.Logo.EditValue), Convert.ToString(Application.Logo.CurrentValue)) ' Add prefix/suffix
                    Application.Logo.LinkAttrs("target") = "_blank" ' Add target
                    If Application.Export <> "" Then Application.Logo.HrefValue = ew_ConvertFullUrl(Convert.ToString(Application.Logo.HrefValue))
                Else
                    Application.Logo.HrefValue = ""
                End If

                ' Show_About
                Application.Show_About.HrefValue = ""

                ' Show_Terms
                Application.Show_Terms.HrefValue = ""

                ' Show_FAQ
                Application.Show_FAQ.HrefValue = ""

                ' Show_The_Travel_System_Website
                Application.Show_The_Travel_System_Website.HrefValue = ""

                ' URLTitleAR
                Application.URLTitleAR.HrefValue = ""

                ' URLTitleEN
                Application.URLTitleEN.HrefValue = ""

                ' BrowserTitleAR
                Application.BrowserTitleAR.HrefValue = ""

                ' BrowserTitleEN
                Application.BrowserTitleEN.HrefValue = ""

                ' MetaKeywordAR
                Application.MetaKeywordAR.HrefValue = ""

                ' MetaKeywordEN
                Application.MetaKeywordEN.HrefValue = ""

                ' MetaDescriptionAR
                Application.MetaDescriptionAR.HrefValue = ""

                ' MetaDescriptionEN
                Application.MetaDescriptionEN.HrefValue = ""

                ' UserID_Add
                Application.UserID_Add.HrefValue = ""

                ' Date_Add
                Application.Date_Add.HrefValue = ""

            End If

            If (Application.RowType = 2 OrElse Application.RowType = 3 OrElse Application.RowType = 4) Then ' Add/Edit/Search row
                ' Field titles are set up for add, edit and search row types (2, 3 and 4); here
                ' that means the add row.
                Application.SetupFieldTitles()
            End If

            ' Call Row Rendered event
            If (Application.RowType <> 6) Then
                ' Row_Rendered is raised for every row type except 6.
                Application.Row_Rendered()
            End If
        End Sub

        '
        ' Validate form
        '
        Function ValidateForm() As Boolean
            ' Initialize form error message
            gsFormError = ""

            ' Validate file extension
            If Not ew_CheckFileType(Application.Logo.Upload.FileName) Then
                ' Every problem found is appended to gsFormError rather than returned early, so
                ' the user sees all errors at once.
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If
            ' The logo may be at most 2000000 bytes; for example, a 2500000-byte file adds the
            ' MaxFileSize phrase with "%s" replaced by 2000000.
            If Application.Logo.Upload.FileSize > 0 AndAlso Application.Logo.Upload.FileSize > 2000000 Then
                If Application.Logo.Upload.FileSize > 2000000 Then
                    ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
                End If
            End If

            ' Validate required fields
            If ew_Empty(Application.ApplicationName.FormValue) Then
                ' The required text fields are ApplicationName, Description, URLTitleAR,
                ' BrowserTitleAR, MetaKeywordAR and MetaDescriptionAR; each missing one adds the
                ' phrase followed by the field's caption.
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.ApplicationName.FldCaption)
            End If

            If ew_Empty(Application.Description.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.Description.FldCaption)
            End If

            ' The logo counts as missing only when its upload action is "3" and it has no value.
            If (Application.Logo.Upload.Action = "3" AndAlso IsDBNull(Application.Logo.Upload.Value)) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.Logo.FldCaption)
            End If

            If ew_Empty(Application.URLTitleAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.URLTitleAR.FldCaption)
            End If

            If ew_Empty(Application.BrowserTitleAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.BrowserTitleAR.FldCaption)
            End If

            If ew_Empty(Application.MetaKeywordAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.MetaKeywordAR.FldCaption)
            End If
            If ew_Empty(Application.MetaDescriptionAR.FormValue) Then
                ew_AddMessage(gsFormError, Language.Phrase("EnterRequiredField") & " - " & Application.MetaDescriptionAR.FldCaption)
            End If

            ' Validate detail grid
            If (Application.CurrentDetailTable = "ApplicationDetails" AndAlso ApplicationDetails.DetailAdd) Then
                ' Detail grid rows are validated through a fresh grid object that is disposed
                ' straight away; the result below is read only from gsFormError and the custom
                ' event, so grid errors count only if ValidateGridForm adds them there.
                ApplicationDetails_grid = New cApplicationDetails_grid(Me.ParentPage)
                ApplicationDetails_grid.ValidateGridForm()
                ApplicationDetails_grid.Dispose()
            End If
            If (Application.CurrentDetailTable = "ApplicationPhoto" AndAlso ApplicationPhoto.DetailAdd) Then
                ApplicationPhoto_grid = New cApplicationPhoto_grid(Me.ParentPage)
                ApplicationPhoto_grid.ValidateGridForm()
                ApplicationPhoto_grid.Dispose()
            End If

            ' Return validate result
            Dim bValidateForm As Boolean = ew_Empty(gsFormError)

            ' Call Form_CustomValidate event
            Dim sFormCustomError As String = ""
            ' AndAlso means Form_CustomValidate runs only when the built-in checks passed; its
            ' error text is appended to gsFormError in either case.
            bValidateForm = bValidateForm AndAlso Form_CustomValidate(sFormCustomError)
            ew_AddMessage(gsFormError, sFormCustomError)
            Return bValidateForm
        End Function

        '
        ' Add record
        '
        Function AddRow(ByVal RsOld As OrderedDictionary) As Boolean
            Dim bInsertRow As Boolean = False
            Dim dr As SqlDataReader = Nothing

            ' Load db values from rsold
            Dim RsNew As OrderedDictionary = New OrderedDictionary
            Dim sSql As String = ""
            ' A transaction is opened only when a detail table is current, so the master insert
            ' and the detail grid inserts are committed or rolled back together.
            If ew_NotEmpty(Application.CurrentDetailTable) Then Conn.BeginTrans()

            ' Field values are copied into the RsNew dictionary; ApplicationName falls back to an
            ' empty string and the other fields to DBNull. Any exception here sets FailureMessage
            ' to its text and returns False before anything is inserted.
            Try

                ' Field ApplicationName
                Application.ApplicationName.SetDbValue(RsNew, Application.ApplicationName.CurrentValue, "", False)

                ' Field ApplicationName_EN
                Application.ApplicationName_EN.SetDbValue(RsNew, Application.ApplicationName_EN.CurrentValue, System.DBNull.Value, False)

                ' Field Description
                Application.Description.SetDbValue(RsNew, Application.Description.CurrentValue, System.DBNull.Value, False)

                ' Field Description_EN
                Application.Description_EN.SetDbValue(RsNew, Application.Description_EN.CurrentValue, System.DBNull.Value, False)

                ' Field Logo
                If Application.Logo.Upload.Action = "1" Then ' Keep
                    ' Action "1" keeps the logo: its value is copied from the old record when one
                    ' exists, otherwise Logo is left out of the new row.
                    If RsOld IsNot Nothing Then RsNew("Logo") = RsOld("Logo")
                ElseIf Application.Logo.Upload.Action = "2" OrElse Application.Logo.Upload.Action = "3" Then ' Update/Remove
                    If IsDBNull(Application.Logo.Upload.Value) Then
                        RsNew("Logo") = System.DBNull.Value
                    Else
                        ' A new upload is stored under a file name chosen by ew_UploadFileNameEx
                        ' inside the physical upload folder, and that name goes into the new row.
                        RsNew("Logo") = ew_UploadFileNameEx(ew_UploadPathEx(True, Application.Logo.UploadPath), Application.Logo.Upload.FileName)
                    End If
                End If

                ' Field Show_About
                Application.Show_About.SetDbValue(RsNew, ew_ConvertToBool(Application.Show_About.CurrentValue), System.DBNull.Value, False)

                ' Field Show_Terms
                Application.Show_Terms.SetDbValue(RsNew, ew_ConvertToBool(Application.Show_Terms.CurrentValue), System.DBNull.Value, False)

                ' Field Show_FAQ
                Application.Show_FAQ.SetDbValue(RsNew, ew_ConvertToBool(Application.Show_FAQ.CurrentValue), System.DBNull.Value, False)

                ' Field Show_The_Travel_System_Website
                Application.Show_The_Travel_System_Website.SetDbValue(RsNew, ew_ConvertToBool(Application.Show_The_Travel_System_Website.CurrentValue), System.DBNull.Value, False)

                ' Field URLTitleAR
                Application.URLTitleAR.SetDbValue(RsNew, Application.URLTitleAR.CurrentValue, System.DBNull.Value, False)

                ' Field URLTitleEN
                Application.URLTitleEN.SetDbValue(RsNew, Application.URLTitleEN.CurrentValue, System.DBNull.Value, False)

                ' Field BrowserTitleAR
                Application.BrowserTitleAR.SetDbValue(RsNew, Application.BrowserTitleAR.CurrentValue, System.DBNull.Value, False)

                ' Field BrowserTitleEN
                Application.BrowserTitleEN.SetDbValue(RsNew, Application.BrowserTitleEN.CurrentValue, System.DBNull.Value, False)

                ' Field MetaKeywordAR
                Application.MetaKeywordAR.SetDbValue(RsNew, Application.MetaKeywordAR.CurrentValue, System.DBNull.Value, False)

                ' Field MetaKeywordEN
                Application.MetaKeywordEN.SetDbValue(RsNew, Application.MetaKeywordEN.CurrentValue, System.DBNull.Value, False)

                ' Field MetaDescriptionAR
                Application.MetaDescriptionAR.SetDbValue(RsNew, Application.MetaDescriptionAR.CurrentValue, System.DBNull.Value, False)

                ' Field MetaDescriptionEN
                Application.MetaDescriptionEN.SetDbValue(RsNew, Application.MetaDescriptionEN.CurrentValue, System.DBNull.Value, False)

                ' UserID_Add
                Application.UserID_Add.DbValue = CurrentUserID()
                ' UserID_Add and Date_Add come from the logged-in user and the current time, not
                ' from the posted form.
                RsNew("UserID_Add") = Application.UserID_Add.DbValue

                ' Date_Add
                Application.Date_Add.DbValue = ew_CurrentDateTime()
                RsNew("Date_Add") = Application.Date_Add.DbValue

            Catch e As Exception
                FailureMessage = e.Message
                Return False
            End Try

            ' Call Row Inserting event
            If Application.Row_Inserting(RsOld, RsNew) Then

                ' Save upload files
                If (Not IsDBNull(Application.Logo.Upload.Value)) Then
                    ' When the uploaded file name matches the stored one, the file is saved with
                    ' the third argument True and the database value is cleared, so the delete
                    ' step below finds it empty and removes nothing.
                    If ew_SameText(Application.Logo.Upload.FileName, Application.Logo.Upload.DbValue) Then
                        Application.Logo.Upload.SaveToFile(Application.Logo.UploadPath, RsNew("Logo"), True)
                        Application.Logo.Upload.DbValue = "" ' No need to save anymore
                    Else
                        Application.Logo.Upload.SaveToFile(Application.Logo.UploadPath, RsNew("Logo"), False)
                    End If
                End If
                ' A copy's stored logo file belongs to its source record, so it is never deleted.
                If Not CopyRecord AndAlso (Application.Logo.Upload.Action = "2" OrElse Application.Logo.Upload.Action = "3") Then ' Update/Remove
                    If ew_NotEmpty(Application.Logo.Upload.DbValue) Then
                        ' The previous file is addressed by the physical upload folder plus its
                        ' stored name.
                        ew_DeleteFile(ew_UploadPathEx(True, Application.Logo.UploadPath) & Application.Logo.Upload.DbValue)
                    End If
                End If

                ' Insert new row
                Try
                    ' An exception from the insert is reported through FailureMessage and turns
                    ' the whole add into a failure.
                    Application.Insert(RsNew)
                    bInsertRow = True
                Catch e As Exception
                    FailureMessage = e.Message
                    bInsertRow = False
                End Try
            Else
                ' Row_Inserting returning False cancels the insert; its custom cancel message is
                ' used once and then cleared, otherwise the generic "InsertCancelled" phrase is
                ' shown.
                If Application.CancelMessage <> "" Then
                    FailureMessage = Application.CancelMessage
                    Application.CancelMessage = ""
                Else
                    FailureMessage = Language.Phrase("InsertCancelled")
                End If
                bInsertRow = False
            End If
            If (bInsertRow) Then
                ' The new identity value is written into both the field and RsNew, because the
                ' detail inserts below and Row_Inserted need the new key.
                Application.ApplicationID.DbValue = Conn.GetLastInsertId() ' Get insert id
                RsNew("ApplicationID") = Application.ApplicationID.DbValue ' Update auto increment field
            End If

            ' Add detail record
            If (bInsertRow) Then
                ' The new master key reaches the detail table through SessionValue. The grid's
                ' GridInsert result replaces bInsertRow, so a failed detail insert makes the whole
                ' add fail and triggers the rollback below.
                If (Application.CurrentDetailTable = "ApplicationDetails" AndAlso ApplicationDetails.DetailAdd) Then
                    ApplicationDetails.ApplicationID.SessionValue = Application.ApplicationID.CurrentValue ' Set master key
                    ParentPage.ApplicationDetails_grid = New cApplicationDetails_grid(Me.ParentPage)
                    bInsertRow = ParentPage.ApplicationDetails_grid.GridInsert()
                    ParentPage.ApplicationDetails_grid.Dispose()
                End If
                If (Application.CurrentDetailTable = "ApplicationPhoto" AndAlso ApplicationPhoto.DetailAdd) Then
                    ApplicationPhoto.ApplicationID.SessionValue = Application.ApplicationID.CurrentValue ' Set master key
                    ParentPage.ApplicationPhoto_grid = New cApplicationPhoto_grid(Me.ParentPage)
                    bInsertRow = ParentPage.ApplicationPhoto_grid.GridInsert()
                    ParentPage.ApplicationPhoto_grid.Dispose()
                End If
            End If

            ' Commit/Rollback transaction
            If ew_NotEmpty(Application.CurrentDetailTable) Then
                ' The commit or rollback is decided by the final combined result of the master and
                ' detail inserts.
                If bInsertRow Then
                    Conn.CommitTrans() ' Commit transaction
                Else
                    Conn.RollbackTrans() ' Rollback transaction
                End If
            End If

            ' Row_Inserted is raised only after a successful insert, and only after any commit.
            If bInsertRow Then

                ' Call Row Inserted event
                Application.Row_Inserted(RsOld, RsNew)
            End If
            ' Upload data kept in session is removed on every outcome that reaches this point,
            ' successful or not.
            Application.Logo.Upload.RemoveFromSession()
            Return bInsertRow
        End Function

        '
        ' Setup detail parameters based on current detail table
        '
        Sub SetUpDetailParms()

            ' Get the keys for master table
            Dim sDetailTblVar As String = ""
            ' A "showdetail" query parameter, even an empty one, overrides and overwrites
            ' CurrentDetailTable; otherwise the stored value is used. For example,
            ' "?showdetail=ApplicationPhoto" prepares the photo grid, while "?showdetail=" clears
            ' the detail table.
            If System.Web.HttpContext.Current.Request.QueryString("showdetail") IsNot Nothing Then
                sDetailTblVar = ew_Get("showdetail")

                ' Remove this line if you want to
                ' load the detail records based on
                ' current selected detail table
                Application.CurrentDetailTable = sDetailTblVar
            Else
                sDetailTblVar = Application.CurrentDetailTable
            End If

            If ew_NotEmpty(sDetailTblVar) Then
                If sDetailTblVar = "ApplicationDetails" Then
                    If ApplicationDetails Is Nothing Then ApplicationDetails = New cApplicationDetails(Me)
                    ' Detail setup happens only when adding detail rows is enabled. Grid mode
                    ' follows CopyRecord, the grid starts at record 1, and its ApplicationID takes
                    ' the master's current key in both the current and session values.
                    If ApplicationDetails.DetailAdd Then
                        If CopyRecord Then
                            ApplicationDetails.CurrentMode = "copy"
                        Else
                            ApplicationDetails.CurrentMode = "add"
                        End If
                        ApplicationDetails.CurrentAction = "gridadd"

                        ' Save current master table to detail table
                        ApplicationDetails.CurrentMasterTable = Application.TableVar
                        ApplicationDetails.StartRecordNumber = 1
                        ' Marking ApplicationID as a detail key keeps the grid from taking that
                        ' value from its own form input.
                        ApplicationDetails.ApplicationID.FldIsDetailKey = True
                        ApplicationDetails.ApplicationID.CurrentValue = Application.ApplicationID.CurrentValue
                        ApplicationDetails.ApplicationID.SessionValue = ApplicationDetails.ApplicationID.CurrentValue
                    End If
                End If
                If sDetailTblVar = "ApplicationPhoto" Then
                    If ApplicationPhoto Is Nothing Then ApplicationPhoto = New cApplicationPhoto(Me)
                    ' Same setup for the photo detail table, with mode, action, start record and
                    ' master key set the same way.
                    If ApplicationPhoto.DetailAdd Then
                        If CopyRecord Then
                            ApplicationPhoto.CurrentMode = "copy"
                        Else
                            ApplicationPhoto.CurrentMode = "add"
                        End If
                        ApplicationPhoto.CurrentAction = "gridadd"

                        ' Save current master table to detail table
                        ApplicationPhoto.CurrentMasterTable = Application.TableVar
                        ApplicationPhoto.StartRecordNumber = 1
                        ApplicationPhoto.ApplicationID.FldIsDetailKey = True
                        ApplicationPhoto.ApplicationID.CurrentValue = Application.ApplicationID.CurrentValue
                        ApplicationPhoto.ApplicationID.SessionValue = ApplicationPhoto.ApplicationID.CurrentValue
                    End If
                End If
            End If
        End Sub

        '
        ' Page Load event
        '
        Sub Page_Load()
        End Sub

        '
        ' Page Unload event
        '
        Sub Page_Unload()
        End Sub

        '
        ' Page Redirecting event
        '
        Sub Page_Redirecting(ByRef url As String)
        End Sub

        '
        ' Message Showing event
        '
        ' type = ""|"success"|"failure"
        Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        '
        ' Page Data Rendering event
        '
        Sub Page_DataRendering(ByRef header As String)
        End Sub

        '
        ' Page Data Rendered event
        '
        Sub Page_DataRendered(ByRef footer As String)
        End Sub

        '
        ' Form Custom Validate event
        '
        Function Form_CustomValidate(ByRef CustomError As String) As Boolean

            'Return error message in CustomError
            Return True
        End Function
    End Class
End Class
