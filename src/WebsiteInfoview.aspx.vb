' Shows one WebsiteInfo record read-only. The outer page's load handler builds the inner page
' object, which checks login and view permission, reads the record key from the query string,
' loads that row and prepares display values for each field. Control runs through the constructor,
' then Page_Init, then Page_Main (LoadRow, LoadRowValues, RenderRow). Page_Terminate releases the
' connection and table objects, and it redirects when it is given a URL. The WebsiteInfo and Users
' table objects are stored on the parent page and reached through properties, so every part of the
' request shares them. Messages travel between requests in session keys and are cleared once
' shown.
Imports System.Web
Imports System.Web.UI

Public Class WebsiteInfoview
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Holds the inner page object in a public field, so the Load and Unload handlers work on the
    ''' same instance.
    ''' </summary>
    Public WebsiteInfo_view As cWebsiteInfo_view

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The inner object must exist first, because its constructor sets up the language, the
        ' table objects, the connection and the export URLs that Page_Init relies on.
        WebsiteInfo_view = New cWebsiteInfo_view(Me)

        ' Page init
        CurrentPage = WebsiteInfo_view
        ' Page_Init may redirect to the login or list page. Response.Redirect with one argument
        ' ends the response, so the lines below run only for a logged-in user who may view this
        ' table.
        WebsiteInfo_view.Page_Init()
        Response.Buffer = True

        ' Page main
        ew_Header(False)
        ' Page_Main may redirect back to the list page when the key is missing or has no matching
        ' row.
        WebsiteInfo_view.Page_Main()
        ' Export is set in Page_Init from the "export" query value or the posted "exporttype", so
        ' this check runs after the row has already been loaded and rendered.
        If WebsiteInfo.Export = "pdf" Then WebsiteInfo_view.ExportPDF("")
    End Sub

    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispose runs Page_Terminate with an empty URL, which releases the connection and table
        ' objects without redirecting. The check covers a request in which the inner object was
        ' never built.
        If Not WebsiteInfo_view Is Nothing Then
            WebsiteInfo_view.Dispose()
        End If
    End Sub

    Public Class cWebsiteInfo_view
        Inherits AspNetMakerPage
        Implements IDisposable

        Private RsWrk As ArrayList
        ''' <summary>
        ''' Reader and SQL pieces reused by RenderRow for the user-name lookups. Each lookup
        ''' overwrites them, so they hold only the last lookup's values.
        ''' </summary>
        Private drWrk As Data.Common.DbDataReader
        Private sSqlWrk As String
        Private sWhereWrk As String
        Private sFilterWrk As String
        Private arwrk() As String
        Private alwrk As ArrayList
        Private odwrk As System.Collections.Specialized.OrderedDictionary
        Private armultiwrk() As String

        ' Message
        Public Property Message() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Message"))
            End Get
            Set(ByVal value As String)
                ' The current session text is handed to ew_AddMessage together with the new value,
                ' and sMsg after that call is written back to the same key. Only ShowMessage
                ' empties it.
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Message"))
                ew_AddMessage(sMsg, value)
                ew_Session("Travel_System_Centralized_Message") = sMsg
            End Set
        End Property

        ' Failure Message
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal value As String)
                ' Same pattern as Message, under the failure key.
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(sMsg, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = sMsg
            End Set
        End Property

        ' Success Message
        Public Property SuccessMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Success_Message"))
            End Get
            Set(ByVal value As String)
                ' Same pattern as Message, under the success key.
                Dim sMsg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Success_Message"))
                ew_AddMessage(sMsg, value)
                ew_Session("Travel_System_Centralized_Success_Message") = sMsg
            End Set
        End Property

        ' Show Message
        Public Sub ShowMessage()
            ' The three message kinds are handled in the order plain, success, failure. Each is
            ' read from session and passed to Message_Showing, which may rewrite it through its
            ' ByRef argument. It is then written in its own CSS class, and its session key is
            ' emptied so it appears only once.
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

        ' Page URL
        Public ReadOnly Property PageUrl() As String
            Get
                ' Yields the current page name followed by "?", plus "t=" and TableVar and "&"
                ' when UseTokenInUrl is on. Callers can then append "name=value" pairs directly,
                ' and the constructor builds every export link this way.
                Dim sUrl As String = ew_CurrentPage() & "?"
                If WebsiteInfo.UseTokenInUrl Then sUrl = sUrl & "t=" & WebsiteInfo.TableVar & "&"
                Return sUrl
            End Get
        End Property

        ' Show Page Header
        Public AddUrl As String = ""
        Public EditUrl As String = ""
        Public CopyUrl As String = ""
        Public DeleteUrl As String = ""
        Public ViewUrl As String = ""
        Public ListUrl As String = ""
        Public ExportPrintUrl As String = ""
        Public ExportHtmlUrl As String = ""
        Public ExportExcelUrl As String = ""
        Public ExportWordUrl As String = ""
        Public ExportXmlUrl As String = ""
        Public ExportCsvUrl As String = ""
        Public ExportPdfUrl As String = ""
        Public InlineAddUrl As String = ""
        Public InlineCopyUrl As String = ""
        Public InlineEditUrl As String = ""
        Public GridAddUrl As String = ""
        Public GridEditUrl As String = ""
        Public MultiDeleteUrl As String = ""
        Public MultiUpdateUrl As String = ""
        Public PageHeader As String = ""
        Public PageFooter As String = ""
        ''' <summary>
        ''' The header is passed by reference through Page_DataRendering before output, so that hook
        ''' may replace or blank it. Nothing is written when the result is empty.
        ''' </summary>
        Public Sub ShowPageHeader()
            Dim sHeader As String = PageHeader
            Page_DataRendering(sHeader)
            If ew_NotEmpty(sHeader) Then ' Header exists, display
                ew_Write("<p class=""aspnetmaker"">" & sHeader & "</p>")
            End If
        End Sub

        ' Show Page Footer
        Public Sub ShowPageFooter()
            ' Same pattern as the header, using the Page_DataRendered hook.
            Dim sFooter As String = PageFooter
            Page_DataRendered(sFooter)
            If ew_NotEmpty(sFooter) Then ' Footer exists, display
                ew_Write("<p class=""aspnetmaker"">" & sFooter & "</p>")
            End If
        End Sub

        ' Validate Page Request
        Public Function IsPageRequest() As Boolean
            ' With the token on, a request counts as this page's only when its "t" value equals
            ' TableVar. A non-empty query-string "t" is checked after the form value and overrides
            ' it: a matching form "t" with a different query "t" gives False. With the token off,
            ' every request is accepted.
            If WebsiteInfo.UseTokenInUrl Then
                Dim bPageRequest As Boolean = False
                If Not ObjForm Is Nothing Then
                    bPageRequest = (WebsiteInfo.TableVar = ObjForm.GetValue("t"))
                End If
                If ew_Get("t") <> "" Then
                    bPageRequest = (WebsiteInfo.TableVar = ew_Get("t"))
                End If
                Return bPageRequest
            Else
                Return True
            End If
        End Function

        ' Parent page
        Public ReadOnly Property AspNetPage() As WebsiteInfoview
            Get
                ' Casts the base class's parent reference, so it is valid only when the object was
                ' built for a WebsiteInfoview page.
                Return CType(m_ParentPage, WebsiteInfoview)
            End Get
        End Property

        ' WebsiteInfo
        Public Property WebsiteInfo() As cWebsiteInfo
            Get
                ' Reads and writes go to the parent page, so the table object is shared with the
                ' rest of that page rather than held here.
                Return ParentPage.WebsiteInfo
            End Get
            Set(ByVal v As cWebsiteInfo)
                ParentPage.WebsiteInfo = v
            End Set
        End Property

        ' Users
        Public Property Users() As cUsers
            Get
                ' Same sharing through the parent page as WebsiteInfo.
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        ' Get export HTML tag
        Public ExportOptions As cListOptions ' Export options
        ' Paging variables
        Public DisplayRecs As Integer
        ''' <summary>
        ''' Paging state used by SetUpStartRec; the view itself shows a single record.
        ''' </summary>
        Public StartRec As Integer
        Public StopRec As Integer
        Public TotalRecs As Integer
        Public RecRange As Integer
        Public RecCnt As Integer
        ''' <summary>
        ''' Key values of the requested record, filled from the query string in the constructor and
        ''' again in Page_Main. It is also serialised into the email export link.
        ''' </summary>
        Public RecKey As New Hashtable()
        Public SearchWhere As String = "" ' Search WHERE clause
        Public DbMasterFilter As String ' Master filter
        Public DbDetailFilter As String ' Detail filter
        Public MasterRecordExists As Boolean
        Public Pager As Object

        ' Class initializer
        ' APage is table Self pointer

        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            ' Registers this object as the current page and table. It creates Language,
            ' WebsiteInfo, Users and the connection only when they are still Nothing, then builds
            ' the export links.
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "view"
            m_PageObjName = "WebsiteInfo_view"
            m_PageObjTypeName = "cWebsiteInfo_view"

            ' Initialize
            If Language Is Nothing Then Language = New cLanguage(Me)

            ' Create WebsiteInfo object
            If WebsiteInfo Is Nothing Then
                WebsiteInfo = New cWebsiteInfo(Me)
            End If

            ' Create Users object
            If Users Is Nothing Then
                Users = New cUsers(Me)
            End If

            ' Table name
            m_TableName = "WebsiteInfo"
            m_Table = WebsiteInfo
            ' m_Table and CurrentTable point at the same shared WebsiteInfo object that
            ' Page_Terminate disposes.
            CurrentTable = WebsiteInfo

            ' Initialize URLs
            Dim sKeyUrl As String = ""
            ' When a WebsiteInfoID is in the query string, it is remembered and URL-encoded into a
            ' suffix shared by every export link. With WebsiteInfoID=5 and the token off,
            ' ExportPrintUrl becomes the current page plus "?export=print&WebsiteInfoID=5".
            If ew_NotEmpty(ew_Get("WebsiteInfoID")) Then
                RecKey("WebsiteInfoID") = ew_Get("WebsiteInfoID")
                sKeyUrl &= "&WebsiteInfoID=" & ew_UrlEncode(RecKey("WebsiteInfoID"))
            End If
            ExportPrintUrl = PageUrl & "export=print" & sKeyUrl
            ExportHtmlUrl = PageUrl & "export=html" & sKeyUrl
            ExportExcelUrl = PageUrl & "export=excel" & sKeyUrl
            ExportWordUrl = PageUrl & "export=word" & sKeyUrl
            ExportXmlUrl = PageUrl & "export=xml" & sKeyUrl
            ExportCsvUrl = PageUrl & "export=csv" & sKeyUrl
            ExportPdfUrl = PageUrl & "export=pdf" & sKeyUrl

            ' Open connection
            If Conn Is Nothing Then Conn = New cConnection()

            ' Setup export options
            ExportOptions = New cListOptions()
            ' Export links are rendered inside span tags and separated by two non-breaking spaces.
            ExportOptions.Tag = "span"
            ExportOptions.Separator = "&nbsp;&nbsp;"
        End Sub

        ' Page_Init

        Public Sub Page_Init()

            ' Security
            Security = New cAdvancedSecurity(Me)
            ' Login is checked twice: first to try automatic login, and again after the user level
            ' and permission events have run. Each failure saves the current URL before leaving
            ' for the login page.
            If Not Security.IsLoggedIn Then Security.AutoLogin()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            Security.TablePermission_Loading()
            Security.LoadCurrentUserLevel(TableName)
            Security.TablePermission_Loaded()
            If Not Security.IsLoggedIn Then
                Security.SaveLastUrl()
                Page_Terminate("login.aspx")
            End If
            ' A logged-in user without view rights on this table is sent to the list page instead
            ' of the login page.
            If Not Security.CanView Then
                Security.SaveLastUrl()
                Page_Terminate("WebsiteInfolist.aspx")
            End If

            ' Get export parameters
            Security.UserID_Loading()
            ' The user ID is loaded only for a logged-in session, between its loading and loaded
            ' events.
            If Security.IsLoggedIn Then Security.LoadUserID()
            Security.UserID_Loaded()
            ' The query value takes precedence over the posted one. When neither is present this
            ' is a normal view, and the current URL is kept as the export return address.
            If ew_Get("export") <> "" Then
                WebsiteInfo.Export = ew_Get("export")
            ElseIf ew_Post("exporttype") <> "" Then
                WebsiteInfo.Export = ew_Post("exporttype")
            Else
                WebsiteInfo.ExportReturnUrl = ew_CurrentUrl()
            End If
            gsExport = WebsiteInfo.Export ' Get export parameter, used in header
            ' The export file name starts from TableVar. When a record key is given, "_" and the
            ' key are appended, so key 5 yields TableVar followed by "_5".
            gsExportFile = WebsiteInfo.TableVar ' Get export file, used in header
            Dim sCharset As String = CStr(IIf(ew_NotEmpty("utf-8"), ";charset=utf-8", ""))
            If ew_Get("WebsiteInfoID") <> "" Then
                If gsExportFile <> "" Then gsExportFile &= "_"
                gsExportFile &= ew_Get("WebsiteInfoID")
            End If

            ' Get export options
            SetupExportOptions()

            ' Global Page Loading event (in userfn.vb)
            ParentPage.Page_Loading()

            ' Page Load event
            Page_Load()
        End Sub

        ' Page_Terminate
        ' - called when exit page
        ' - clean up connection and objects
        ' - if url is specified, go to url automatically

        Public Sub Page_Terminate(ByVal url As String)

            ' Page unload event
            Page_Unload()

            ' Global Page Unloaded event (in userfn.vb)
            ParentPage.Page_Unloaded()

            ' Go to URL if specified
            Dim sRedirectUrl As String = url
            ' The Page_Redirecting hook may change the target through its ByRef argument before
            ' the connection and both table objects are disposed. Only a non-empty URL causes a
            ' redirect, and buffered output is cleared first.
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()
            WebsiteInfo.Dispose()
            Users.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        ' Page main procedure
        Public Sub Page_Main()
            ' Decides whether to show the record or return to the list. A missing ID, a request
            ' not meant for this page, or a key with no matching row each set a return URL, and
            ' Page_Terminate then redirects before rendering.
            Dim bLoadCurrentRecord As Boolean
            Dim sReturnUrl As String = ""

            ' Initialize
            bLoadCurrentRecord = False

            ' Check for Startup Message
            If IsPageRequest() Then
                If ew_Get("WebsiteInfoID") <> "" Then
                    ' The key field is set before LoadRow runs, because LoadRow filters by
                    ' WebsiteInfo.KeyFilter.
                    WebsiteInfo.WebsiteInfoID.QueryStringValue = ew_Get("WebsiteInfoID")
                    RecKey("WebsiteInfoID") = WebsiteInfo.WebsiteInfoID.QueryStringValue
                Else
                    sReturnUrl = "WebsiteInfolist.aspx" ' Return to list
                End If

                ' Get action
                WebsiteInfo.CurrentAction = "I" ' Display form
                ' The action is forced to "I" just above, so this always takes the load branch.
                ' Even with no ID, the row load is attempted before the redirect.
                Select Case WebsiteInfo.CurrentAction
                    Case "I" ' Get a record to display
                        If Not LoadRow() Then
                            ' The no-record message is added only when no success or failure
                            ' message is already queued in session.
                            If ew_Empty(SuccessMessage) AndAlso ew_Empty(FailureMessage) Then
                                FailureMessage = Language.Phrase("NoRecord") ' Set no record message
                            End If
                            sReturnUrl = "WebsiteInfolist.aspx" ' No matching record, return to list
                        End If
                End Select
            Else
                sReturnUrl = "WebsiteInfolist.aspx" ' Not page request, return to list
            End If
            If sReturnUrl <> "" Then
                Page_Terminate(sReturnUrl)
            End If
            ' RowType 1 selects the view branch in RenderRow.
            WebsiteInfo.RowType = 1 ' View

            ' Render row
            WebsiteInfo.ResetAttrs()
            RenderRow()
        End Sub

        ' Set up starting record parameters

        Public Sub SetUpStartRec()
            ' Turns "start" or "pageno" from the query string into a 1-based first record that
            ' sits on a page boundary within TotalRecs, and stores it in
            ' WebsiteInfo.StartRecordNumber. With DisplayRecs of zero nothing changes.
            If DisplayRecs = 0 Then Return
            If IsPageRequest() Then ' Validate request
                If ew_Get("start") <> "" AndAlso IsNumeric(ew_Get("start")) Then ' Check for "start" parameter
                    StartRec = ew_ConvertToInt(ew_Get("start"))
                    WebsiteInfo.StartRecordNumber = StartRec
                ElseIf ew_Get("pageno") <> "" AndAlso IsNumeric(ew_Get("pageno")) Then
                    Dim PageNo As Integer = ew_ConvertToInt(ew_Get("pageno"))
                    ' With DisplayRecs 10 and TotalRecs 25, pageno 5 gives 41. That is past the
                    ' last page start ((25-1)\10)*10+1 = 21, so it becomes 21. Pageno 0 gives -9,
                    ' which is raised to 1.
                    StartRec = (PageNo - 1) * DisplayRecs + 1
                    If StartRec <= 0 Then
                        StartRec = 1
                    ElseIf StartRec >= ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1 Then
                        StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                    End If
                    WebsiteInfo.StartRecordNumber = StartRec
                End If
            End If
            ' The stored value is read back even when no parameter was given, so the position kept
            ' on the table object carries over.
            StartRec = WebsiteInfo.StartRecordNumber

            ' Check if correct start record counter
            If StartRec <= 0 Then ' Avoid invalid start record counter
                StartRec = 1
                WebsiteInfo.StartRecordNumber = StartRec
            ElseIf StartRec > TotalRecs Then ' Avoid starting record > total records
                StartRec = ((TotalRecs - 1) \ DisplayRecs) * DisplayRecs + 1
                WebsiteInfo.StartRecordNumber = StartRec
            ElseIf ((StartRec - 1) Mod DisplayRecs) <> 0 Then
                StartRec = ((StartRec - 1) \ DisplayRecs) * DisplayRecs + 1
                WebsiteInfo.StartRecordNumber = StartRec ' Point to page boundary
            End If
        End Sub

        ' Load row based on key values

        Public Function LoadRow() As Boolean
            ' Takes the key filter, lets Row_Selecting change it by reference, sets it as
            ' CurrentFilter and reads the SQL built from it. Returns True only when a row is read;
            ' any exception also gives False.
            Dim dr As System.Data.SqlClient.SqlDataReader = Nothing
            Dim sSql As String
            Dim sFilter As String = WebsiteInfo.KeyFilter

            ' Call Row Selecting event
            WebsiteInfo.Row_Selecting(sFilter)

            ' Load SQL based on filter
            WebsiteInfo.CurrentFilter = sFilter
            sSql = WebsiteInfo.SQL
            Try
                dr = Conn.GetTempDataReader(sSql)
                If Not dr.Read Then
                    LoadRow = False
                Else

                    ' Load row values
                    LoadRowValues(dr)
                    LoadRow = True
                End If
            Catch
                LoadRow = False
            Finally
                ' The temporary reader is closed on success, on an empty result and after an
                ' exception alike.
                Conn.CloseTempDataReader()
            End Try
        End Function

        ' Load row values from recordset

        Public Sub LoadRowValues(ByRef dr As System.Data.SqlClient.SqlDataReader)
            ' Returns without effect on a Nothing reader. The current row is copied into an
            ' ordered dictionary and passed to Row_Selected, then each column is assigned to its
            ' field's DbValue. The logo column goes to the upload object rather than to the field
            ' itself.
            Dim rs As System.Collections.Specialized.OrderedDictionary
            If dr Is Nothing Then Exit Sub

            ' Call Row Selected event
            rs = Conn.GetRow(dr)
            ' Row_Selected receives the dictionary, a reference type, before the fields are
            ' filled, so any entries it changes are what the fields receive.
            WebsiteInfo.Row_Selected(rs)
            WebsiteInfo.WebsiteInfoID.DbValue = rs("WebsiteInfoID")
            WebsiteInfo.WebsiteName_AR.DbValue = rs("WebsiteName_AR")
            WebsiteInfo.WebsiteName_EN.DbValue = rs("WebsiteName_EN")
            WebsiteInfo.AddressAR.DbValue = rs("AddressAR")
            WebsiteInfo.AddressEN.DbValue = rs("AddressEN")
            WebsiteInfo.Hotline.DbValue = rs("Hotline")
            WebsiteInfo.Mobile.DbValue = rs("Mobile")
            WebsiteInfo.Phone.DbValue = rs("Phone")
            WebsiteInfo.Logo.Upload.DbValue = rs("Logo")
            WebsiteInfo.Domain.DbValue = rs("Domain")
            WebsiteInfo.BCC_Emails.DbValue = rs("BCC_Emails")
            WebsiteInfo.Sender_Email.DbValue = rs("Sender_Email")
            WebsiteInfo.AboutMailEn.DbValue = rs("AboutMailEn")
            WebsiteInfo.AboutMailAr.DbValue = rs("AboutMailAr")
            WebsiteInfo.Map.DbValue = rs("Map")
            WebsiteInfo.FacebookBlugen.DbValue = rs("FacebookBlugen")
            WebsiteInfo.UserID_Add.DbValue = rs("UserID_Add")
            WebsiteInfo.Date_Add.DbValue = rs("Date_Add")
            WebsiteInfo.UserID_Edit.DbValue = rs("UserID_Edit")
            WebsiteInfo.Date_Edit.DbValue = rs("Date_Edit")
        End Sub

        ' Render row values based on field settings

        Public Sub RenderRow()
            ' Initialize URLs
            ' Call Row_Rendering event

            AddUrl = WebsiteInfo.AddUrl
            ' Copies the action URLs from the table object, then, for view rows, sets each field's
            ' ViewValue from its current value and clears attributes, links and tooltips. The logo
            ' and the two user-ID fields get their own handling. Row_Rendering runs before the
            ' view values are set and Row_Rendered after them, except when RowType is 6.
            EditUrl = WebsiteInfo.EditUrl
            CopyUrl = WebsiteInfo.CopyUrl
            DeleteUrl = WebsiteInfo.DeleteUrl
            ListUrl = WebsiteInfo.ListUrl
            WebsiteInfo.Row_Rendering()

            ' View row

            If WebsiteInfo.RowType = 1 Then

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.ViewValue = WebsiteInfo.WebsiteName_AR.CurrentValue
                WebsiteInfo.WebsiteName_AR.ViewCustomAttributes = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.ViewValue = WebsiteInfo.WebsiteName_EN.CurrentValue
                WebsiteInfo.WebsiteName_EN.ViewCustomAttributes = ""

                ' AddressAR
                WebsiteInfo.AddressAR.ViewValue = WebsiteInfo.AddressAR.CurrentValue
                WebsiteInfo.AddressAR.ViewCustomAttributes = ""

                ' AddressEN
                WebsiteInfo.AddressEN.ViewValue = WebsiteInfo.AddressEN.CurrentValue
                WebsiteInfo.AddressEN.ViewCustomAttributes = ""

                ' Hotline
                WebsiteInfo.Hotline.ViewValue = WebsiteInfo.Hotline.CurrentValue
                WebsiteInfo.Hotline.ViewCustomAttributes = ""

                ' Mobile
                WebsiteInfo.Mobile.ViewValue = WebsiteInfo.Mobile.CurrentValue
                WebsiteInfo.Mobile.ViewCustomAttributes = ""

                ' Phone
                WebsiteInfo.Phone.ViewValue = WebsiteInfo.Phone.CurrentValue
                WebsiteInfo.Phone.ViewCustomAttributes = ""

                ' Logo
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' The logo shows its stored value, or an empty string for a database null.
                    WebsiteInfo.Logo.ViewValue = WebsiteInfo.Logo.Upload.DbValue
                Else
                    WebsiteInfo.Logo.ViewValue = ""
                End If
                WebsiteInfo.Logo.ViewCustomAttributes = ""

                ' Domain
                WebsiteInfo.Domain.ViewValue = WebsiteInfo.Domain.CurrentValue
                WebsiteInfo.Domain.ViewCustomAttributes = ""

                ' BCC_Emails
                WebsiteInfo.BCC_Emails.ViewValue = WebsiteInfo.BCC_Emails.CurrentValue
                WebsiteInfo.BCC_Emails.ViewCustomAttributes = ""

                ' Sender_Email
                WebsiteInfo.Sender_Email.ViewValue = WebsiteInfo.Sender_Email.CurrentValue
                WebsiteInfo.Sender_Email.ViewCustomAttributes = ""

                ' AboutMailEn
                WebsiteInfo.AboutMailEn.ViewValue = WebsiteInfo.AboutMailEn.CurrentValue
                WebsiteInfo.AboutMailEn.ViewCustomAttributes = ""

                ' AboutMailAr
                WebsiteInfo.AboutMailAr.ViewValue = WebsiteInfo.AboutMailAr.CurrentValue
                WebsiteInfo.AboutMailAr.ViewCustomAttributes = ""

                ' Map
                WebsiteInfo.Map.ViewValue = WebsiteInfo.Map.CurrentValue
                WebsiteInfo.Map.ViewCustomAttributes = ""

                ' FacebookBlugen
                WebsiteInfo.FacebookBlugen.ViewValue = WebsiteInfo.FacebookBlugen.CurrentValue
                WebsiteInfo.FacebookBlugen.ViewCustomAttributes = ""

                ' UserID_Add
                If ew_NotEmpty(WebsiteInfo.UserID_Add.CurrentValue) Then
                    ' The user ID is looked up in the Users table so the user's FullName is shown
                    ' instead. UserID_Add 7 yields SELECT [FullName] FROM [dbo].[Users] WHERE
                    ' ([UserID] = '7'). With no matching row the raw ID is shown, and an empty ID
                    ' becomes DBNull without a query.
                    sFilterWrk = "[UserID] = '" & ew_AdjustSql(WebsiteInfo.UserID_Add.CurrentValue) & "'"
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        WebsiteInfo.UserID_Add.ViewValue = drWrk("FullName")
                    Else
                        WebsiteInfo.UserID_Add.ViewValue = WebsiteInfo.UserID_Add.CurrentValue
                    End If
                    ' Closed before the next lookup opens its own temporary reader on the same
                    ' connection.
                    Conn.CloseTempDataReader()
                Else
                    WebsiteInfo.UserID_Add.ViewValue = System.DBNull.Value
                End If
                WebsiteInfo.UserID_Add.ViewCustomAttributes = ""

                ' Date_Add
                WebsiteInfo.Date_Add.ViewValue = WebsiteInfo.Date_Add.CurrentValue
                ' The raw date is copied first and then replaced by ew_FormatDateTime's result;
                ' Date_Edit below does the same.
                WebsiteInfo.Date_Add.ViewValue = ew_FormatDateTime(WebsiteInfo.Date_Add.ViewValue, 11)
                WebsiteInfo.Date_Add.ViewCustomAttributes = ""

                ' UserID_Edit
                If ew_NotEmpty(WebsiteInfo.UserID_Edit.CurrentValue) Then
                    ' Same lookup as for UserID_Add, for the editing user's ID, reusing the shared
                    ' work fields.
                    sFilterWrk = "[UserID] = '" & ew_AdjustSql(WebsiteInfo.UserID_Edit.CurrentValue) & "'"
                    sSqlWrk = "SELECT [FullName] FROM [dbo].[Users]"
                    sWhereWrk = ""
                    If sFilterWrk <> "" Then
                        If sWhereWrk <> "" Then
                            sWhereWrk &= " AND "
                        End If
                        sWhereWrk &= "(" & sFilterWrk & ")"
                    End If
                    If sWhereWrk <> "" Then
                        sSqlWrk &= " WHERE " & sWhereWrk
                    End If
                    drWrk = Conn.GetTempDataReader(sSqlWrk)
                    If drWrk.Read Then
                        WebsiteInfo.UserID_Edit.ViewValue = drWrk("FullName")
                    Else
                        WebsiteInfo.UserID_Edit.ViewValue = WebsiteInfo.UserID_Edit.CurrentValue
                    End If
                    Conn.CloseTempDataReader()
                Else
                    WebsiteInfo.UserID_Edit.ViewValue = System.DBNull.Value
                End If
                WebsiteInfo.UserID_Edit.ViewCustomAttributes = ""

                ' Date_Edit
                WebsiteInfo.Date_Edit.ViewValue = WebsiteInfo.Date_Edit.CurrentValue
                WebsiteInfo.Date_Edit.ViewValue = ew_FormatDateTime(WebsiteInfo.Date_Edit.ViewValue, 11)
                WebsiteInfo.Date_Edit.ViewCustomAttributes = ""

                ' WebsiteName_AR
                WebsiteInfo.WebsiteName_AR.LinkCustomAttributes = ""
                WebsiteInfo.WebsiteName_AR.HrefValue = ""
                WebsiteInfo.WebsiteName_AR.TooltipValue = ""

                ' WebsiteName_EN
                WebsiteInfo.WebsiteName_EN.LinkCustomAttributes = ""
                WebsiteInfo.WebsiteName_EN.HrefValue = ""
                WebsiteInfo.WebsiteName_EN.TooltipValue = ""

                ' AddressAR
                WebsiteInfo.AddressAR.LinkCustomAttributes = ""
                WebsiteInfo.AddressAR.HrefValue = ""
                WebsiteInfo.AddressAR.TooltipValue = ""

                ' AddressEN
                WebsiteInfo.AddressEN.LinkCustomAttributes = ""
                WebsiteInfo.AddressEN.HrefValue = ""
                WebsiteInfo.AddressEN.TooltipValue = ""

                ' Hotline
                WebsiteInfo.Hotline.LinkCustomAttributes = ""
                WebsiteInfo.Hotline.HrefValue = ""
                WebsiteInfo.Hotline.TooltipValue = ""

                ' Mobile
                WebsiteInfo.Mobile.LinkCustomAttributes = ""
                WebsiteInfo.Mobile.HrefValue = ""
                WebsiteInfo.Mobile.TooltipValue = ""

                ' Phone
                WebsiteInfo.Phone.LinkCustomAttributes = ""
                WebsiteInfo.Phone.HrefValue = ""
                WebsiteInfo.Phone.TooltipValue = ""

                ' Logo
                WebsiteInfo.Logo.LinkCustomAttributes = ""
                If Not IsDBNull(WebsiteInfo.Logo.Upload.DbValue) Then
                    ' The link is the upload path followed by the view value, or by the current
                    ' value when the view value is empty.
                    WebsiteInfo.Logo.HrefValue = ew_UploadPathEx(False, WebsiteInfo.Logo.UploadPath) & IIf(ew_NotEmpty(WebsiteInfo.Logo.ViewValue), Convert.ToString(WebsiteInfo.Logo.ViewValue), Convert.ToString(WebsiteInfo.Logo.CurrentValue))
                    ' The link opens in a new browser window.
                    WebsiteInfo.Logo.LinkAttrs("target") = "_blank" ' Add target
                    ' During any export, the link is turned into a full URL by ew_ConvertFullUrl.
                    If WebsiteInfo.Export <> "" Then WebsiteInfo.Logo.HrefValue = ew_ConvertFullUrl(Convert.ToString(WebsiteInfo.Logo.HrefValue))
                Else
                    WebsiteInfo.Logo.HrefValue = ""
                End If
                WebsiteInfo.Logo.TooltipValue = ""

                ' Domain
                WebsiteInfo.Domain.LinkCustomAttributes = ""
                WebsiteInfo.Domain.HrefValue = ""
                WebsiteInfo.Domain.TooltipValue = ""

                ' BCC_Emails
                WebsiteInfo.BCC_Emails.LinkCustomAttributes = ""
                WebsiteInfo.BCC_Emails.HrefValue = ""
                WebsiteInfo.BCC_Emails.TooltipValue = ""

                ' Sender_Email
                WebsiteInfo.Sender_Email.LinkCustomAttributes = ""
                WebsiteInfo.Sender_Email.HrefValue = ""
                WebsiteInfo.Sender_Email.TooltipValue = ""

                ' AboutMailEn
                WebsiteInfo.AboutMailEn.LinkCustomAttributes = ""
                WebsiteInfo.AboutMailEn.HrefValue = ""
                WebsiteInfo.AboutMailEn.TooltipValue = ""

                ' AboutMailAr
                WebsiteInfo.AboutMailAr.LinkCustomAttributes = ""
                WebsiteInfo.AboutMailAr.HrefValue = ""
                WebsiteInfo.AboutMailAr.TooltipValue = ""

                ' Map
                WebsiteInfo.Map.LinkCustomAttributes = ""
                WebsiteInfo.Map.HrefValue = ""
                WebsiteInfo.Map.TooltipValue = ""

                ' FacebookBlugen
                WebsiteInfo.FacebookBlugen.LinkCustomAttributes = ""
                WebsiteInfo.FacebookBlugen.HrefValue = ""
                WebsiteInfo.FacebookBlugen.TooltipValue = ""

                ' UserID_Add
                WebsiteInfo.UserID_Add.LinkCustomAttributes = ""
                WebsiteInfo.UserID_Add.HrefValue = ""
                WebsiteInfo.UserID_Add.TooltipValue = ""

                ' Date_Add
                WebsiteInfo.Date_Add.LinkCustomAttributes = ""
                WebsiteInfo.Date_Add.HrefValue = ""
                WebsiteInfo.Date_Add.TooltipValue = ""

                ' UserID_Edit
                WebsiteInfo.UserID_Edit.LinkCustomAttributes = ""
                WebsiteInfo.UserID_Edit.HrefValue = ""
                WebsiteInfo.UserID_Edit.TooltipValue = ""

                ' Date_Edit
                WebsiteInfo.Date_Edit.LinkCustomAttributes = ""
                WebsiteInfo.Date_Edit.HrefValue = ""
                WebsiteInfo.Date_Edit.TooltipValue = ""
            End If

            ' Call Row Rendered event
            If WebsiteInfo.RowType <> 6 Then
                WebsiteInfo.Row_Rendered()
            End If
        End Sub

        ' Set up export options

        Public Sub SetupExportOptions()
            ' Adds eight export links in a fixed order with labels from Language phrases. Only the
            ' printer-friendly link starts visible, and when an export is already running every
            ' option is hidden.
            Dim Item As cListOption

            ' Printer friendly
            Item = ExportOptions.Add("print")
            Item.Body = "<a href=""" & ExportPrintUrl & """>" & Language.Phrase("PrinterFriendly") & "</a>"
            Item.Visible = True

            ' Export to Excel
            Item = ExportOptions.Add("excel")
            Item.Body = "<a href=""" & ExportExcelUrl & """>" & Language.Phrase("ExportToExcel") & "</a>"
            Item.Visible = False

            ' Export to Word
            Item = ExportOptions.Add("word")
            Item.Body = "<a href=""" & ExportWordUrl & """>" & Language.Phrase("ExportToWord") & "</a>"
            Item.Visible = False

            ' Export to Html
            Item = ExportOptions.Add("html")
            Item.Body = "<a href=""" & ExportHtmlUrl & """>" & Language.Phrase("ExportToHtml") & "</a>"
            Item.Visible = False

            ' Export to Xml
            Item = ExportOptions.Add("xml")
            Item.Body = "<a href=""" & ExportXmlUrl & """>" & Language.Phrase("ExportToXml") & "</a>"
            Item.Visible = False

            ' Export to Csv
            Item = ExportOptions.Add("csv")
            Item.Body = "<a href=""" & ExportCsvUrl & """>" & Language.Phrase("ExportToCsv") & "</a>"
            Item.Visible = False

            ' Export to Pdf
            Item = ExportOptions.Add("pdf")
            Item.Body = "<a href=""" & ExportPdfUrl & """>" & Language.Phrase("ExportToPDF") & "</a>"
            Item.Visible = False

            ' Export to Email
            Item = ExportOptions.Add("email")
            ' The email option opens a client-side dialog and passes RecKey as a JSON attribute.
            ' The constructor fills RecKey before Page_Init calls this method.
            Item.Body = "<a name=""emf_WebsiteInfo"" id=""emf_WebsiteInfo"" href=""javascript:void(0)"" onclick=""ew_EmailDialogShow({lnk:'emf_WebsiteInfo',hdr:ewLanguage.Phrase('ExportToEmail'),key:" & ew_ArrayToJsonAttr(RecKey) & ",sel:false})"">" & Language.Phrase("ExportToEmail") & "</a>"
            Item.Visible = False

            ' Hide options for export
            If ew_NotEmpty(WebsiteInfo.Export) Then
                ExportOptions.HideAllOptions()
            End If
        End Sub

        ' Export PDF
        Public Sub ExportPDF(ByVal html As String)
            ' Temporary images are deleted before anything is written, and ew_End then stops the
            ' response.
            ew_DeleteTmpImages()

            ' No PDF export extension is provided.
            ew_Write("Missing PDF Export extension.")
            ew_End()
        End Sub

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
        ' # type = ""|"success"|"failure"

        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub

        ' Page Data Rendering event

        Public Sub Page_DataRendering(ByRef header As String)
        End Sub

        ' Page Data Rendered event

        Public Sub Page_DataRendered(ByRef footer As String)
        End Sub
#Region "Page Class end"
        ' IDisposable
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Called from the outer page's Page_Unload. It terminates with an empty URL, so
            ' resources are released and no redirect happens.
            Page_Terminate("")
        End Sub
#End Region
    End Class

End Class
