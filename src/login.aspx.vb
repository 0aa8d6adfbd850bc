''' <summary>
''' Handles the sign-in page: on Load the outer page builds a clogin object, makes it the current
''' page, runs Page_Init and then Page_Main, and disposes it on Unload. Page_Main acts only on POST:
''' it checks the posted user name and password through the security object, writes the auto-login
''' cookie from the remember-me field and redirects to the last recorded URL or to
''' Applicationadd.aspx. A failed check adds a phrase to the failure message kept in session, which
''' ShowMessage writes once and then clears. Page_Terminate fires the unload events, disposes the
''' connection and Users object, and performs any redirect.
''' </summary>
Public Class login
    Inherits AspNetMaker9_Travel_System_Centralized

    ''' <summary>
    ''' Set only in Page_Load, so Page_Unload checks it for Nothing before disposing.
    ''' </summary>
    Public login_page As clogin

    '
    ' Page Load
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The constructor must run first: it sets the parent page and Users table that Page_Init
        ' and Page_Main rely on.
        login_page = New clogin(Me)
        CurrentPage = login_page
        login_page.Page_Init()
        ' Buffering lets Page_Terminate clear output already written, such as headers from
        ' ew_Header, before it redirects.
        Response.Buffer = True
        ew_Header(False)
        ' Runs after Page_Init because it uses the Security object created there.
        login_page.Page_Main()
    End Sub

    '
    ' Page Unload
    '
    Protected Sub Page_Unload(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Unload
        If login_page IsNot Nothing Then login_page.Dispose()
    End Sub

    '
    ' Page object for signing in: user name, password and "remember me"
    '
    Public Class clogin
        Inherits AspNetMakerPage
        Implements IDisposable

        Public Username As String = ""

        ' Failure message
        Public Property FailureMessage() As String
            Get
                Return CStr(ew_Session("Travel_System_Centralized_Failure_Message"))
            End Get
            Set(ByVal value As String)
                ' The new text is not stored directly: the current session text and the new one go
                ' to ew_AddMessage, and msg is written back, so whatever ew_AddMessage leaves in
                ' msg is what session keeps.
                Dim msg As String = Convert.ToString(ew_Session("Travel_System_Centralized_Failure_Message"))
                ew_AddMessage(msg, value)
                ew_Session("Travel_System_Centralized_Failure_Message") = msg
            End Set
        End Property

        ' Show message
        Public Sub ShowMessage()
            ' Message_Showing takes the text ByRef, so it can change or blank it before it is
            ' written; the session value is cleared only when the text is not empty.
            Dim sErrorMessage As String = FailureMessage
            Message_Showing(sErrorMessage, "failure")
            If ew_NotEmpty(sErrorMessage) Then
                ew_Write("<p class=""ewErrorMessage"">" & sErrorMessage & "</p>")
                ew_Session("Travel_System_Centralized_Failure_Message") = "" ' Clear message in Session
            End If
        End Sub

        ' Users
        Public Property Users() As cUsers
            Get
                ' The Users table object lives on the parent page, so this class and the parent
                ' share one instance.
                Return ParentPage.Users
            End Get
            Set(ByVal v As cUsers)
                ParentPage.Users = v
            End Set
        End Property

        '
        ' Page Class
        '
        Public Sub New(ByRef APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "login"
            m_PageObjName = "login_page"
            m_PageObjTypeName = "clogin"

            ' Initialize if not exists
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' Users writes through ParentPage, so m_ParentPage must be set above before this line.
            If Users Is Nothing Then Users = New cUsers(Me)

            ' Table object (Users)
            m_TableName = "Users"
            m_Table = Users
            CurrentTable = Users

            ' Initialize connection
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        '
        ' Initialize page
        '
        Public Sub Page_Init()
            Security = New cAdvancedSecurity(Me)

            ' Call Page Loading event
            ParentPage.Page_Loading()

            ' Call Page Load event
            Page_Load()
        End Sub

        '
        ' Dispose
        '
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Disposing is termination with an empty URL, so no redirect happens.
            Page_Terminate("")
        End Sub

        '
        ' Page terminate
        '
        Public Sub Page_Terminate(ByVal url As String)
            Page_Unload()
            ParentPage.Page_Unloaded()
            Dim sRedirectUrl As String = url
            ' The URL is ByRef here, so this event can change or cancel the redirect before it is
            ' checked below.
            Page_Redirecting(sRedirectUrl)
            Conn.Dispose()
            Users.Dispose()
            If ew_NotEmpty(sRedirectUrl) Then
                HttpContext.Current.Response.Clear()
                HttpContext.Current.Response.Redirect(sRedirectUrl)
            End If
        End Sub

        '
        ' Page main: check the posted user name and password, then go back to the page that sent
        ' the user here
        '
        Public Sub Page_Main()
            ' A GET only shows the form; nothing is validated.
            If HttpContext.Current.Request.HttpMethod <> "POST" Then Return
            ' Kept in the public field so the entered name stays available after a failed attempt.
            Username = ew_Post("username")
            Dim sPassword As String = ew_Post("password")
            If Security.ValidateUser(Username, sPassword, False) Then
                ' The cookie is asked to remember the user only when the rememberme field was
                ' posted with a value.
                Security.WriteAutoLoginCookie(ew_NotEmpty(ew_Post("rememberme")))
                If ew_NotEmpty(Security.LastUrl) Then
                    Page_Terminate(Security.LastUrl)
                Else
                    Page_Terminate("Applicationadd.aspx")
                End If
            Else
                ' No redirect on failure, so the page renders again with this phrase added to the
                ' session failure message.
                FailureMessage = Language.Phrase("InvalidUidPwd")
            End If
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
        Public Sub Message_Showing(ByRef msg As String, ByVal type As String)
        End Sub
    End Class
End Class
