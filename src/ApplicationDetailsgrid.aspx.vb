''' <summary>
''' Renders the ApplicationDetails grid: on load it builds a cApplicationDetails_grid and has it
''' load its rows. The grid object is tied to the parent page, reusing that page's
''' ApplicationDetails table object or creating one, and names Title as the row value field and
''' ApplicationID as the key. Its two overrides give the grid base the posted field name of row i
''' and the value of a row.
''' </summary>
Public Class ApplicationDetailsgrid
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page Load: the grid is rendered inside the Application add form (Server.Execute)
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ApplicationDetails_grid = New cApplicationDetails_grid(Me)
        ApplicationDetails_grid.LoadRows()
    End Sub
End Class

Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Page object of the ApplicationDetails grid: one title a row
    '
    Public Class cApplicationDetails_grid
        Inherits AspNetMakerGridPage

        Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "grid"
            m_PageObjName = "ApplicationDetails_grid"
            m_PageObjTypeName = "cApplicationDetails_grid"
            If Language Is Nothing Then Language = New cLanguage(Me)
            ' The table object lives on the parent page, so one already made there is reused
            ' rather than replaced.
            If ParentPage.ApplicationDetails Is Nothing Then ParentPage.ApplicationDetails = New cApplicationDetails(Me)
            m_TableName = "ApplicationDetails"
            m_Table = ParentPage.ApplicationDetails
            m_Field = ParentPage.ApplicationDetails.Title
            m_KeyField = ParentPage.ApplicationDetails.ApplicationID
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        Protected Overrides Function PostedName(ByVal i As Integer) As String
            ' Row 3, for example, is posted as x3_Title.
            Return "x" & i & "_Title"
        End Function

        ' A row with a title is filled
        Protected Overrides Function RowValue(ByVal i As Integer) As Object
            Dim sTitle As String = ObjForm.GetValue("x_Title")
            ' An empty title yields Nothing rather than an empty string.
            Return If(sTitle = "", Nothing, sTitle)
        End Function
    End Class
End Class
