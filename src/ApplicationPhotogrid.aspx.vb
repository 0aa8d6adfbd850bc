Public Class ApplicationPhotogrid
    Inherits AspNetMaker9_Travel_System_Centralized

    '
    ' Page Load: the grid is rendered inside the Application add form (Server.Execute)
    '
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ApplicationPhoto_grid = New cApplicationPhoto_grid(Me)
        ApplicationPhoto_grid.LoadRows()
    End Sub
End Class

Partial Public Class AspNetMaker9_Travel_System_Centralized

    '
    ' Page object of the ApplicationPhoto grid: one photo upload a row; a copied row keeps its photo
    ' (o1_Photo, ...) unless a new file is chosen
    '
    Public Class cApplicationPhoto_grid
        Inherits AspNetMakerGridPage

        Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized)
            m_ParentPage = APage
            m_Page = Me
            m_PageID = "grid"
            m_PageObjName = "ApplicationPhoto_grid"
            m_PageObjTypeName = "cApplicationPhoto_grid"
            If Language Is Nothing Then Language = New cLanguage(Me)
            If ParentPage.ApplicationPhoto Is Nothing Then ParentPage.ApplicationPhoto = New cApplicationPhoto(Me)
            m_TableName = "ApplicationPhoto"
            m_Table = ParentPage.ApplicationPhoto
            m_Field = ParentPage.ApplicationPhoto.Photo
            m_KeyField = ParentPage.ApplicationPhoto.ApplicationID
            If Conn Is Nothing Then Conn = New cConnection()
        End Sub

        Protected Overrides Function PostedName(ByVal i As Integer) As String
            Return "o" & i & "_Photo"
        End Function

        ' A posted photo must be of an allowed type and at most 2,000,000 bytes
        Protected Overrides Sub ValidateRow(ByVal i As Integer)
            m_Field.Upload.Index = i
            m_Field.Upload.UploadFile()
            If Not ew_CheckFileType(m_Field.Upload.FileName) Then
                ew_AddMessage(gsFormError, Language.Phrase("WrongFileType"))
            End If
            If m_Field.Upload.FileSize > 2000000 Then
                ew_AddMessage(gsFormError, Language.Phrase("MaxFileSize").Replace("%s", Convert.ToString(2000000)))
            End If
        End Sub

        ' A row with a new file saves it under a name no file has yet; else it keeps its photo
        Protected Overrides Function RowValue(ByVal i As Integer) As Object
            m_Field.Upload.Index = i
            m_Field.Upload.UploadFile()
            If IsDBNull(m_Field.Upload.Value) Then
                Dim sKept As String = ObjForm.GetValue("o_Photo")
                Return If(sKept = "", Nothing, sKept)
            End If
            Dim sFileName As String = ew_UploadFileNameEx(ew_UploadPathEx(True, m_Field.UploadPath), m_Field.Upload.FileName)
            m_Field.Upload.SaveToFile(m_Field.UploadPath, sFileName, False)
            Return sFileName
        End Function
    End Class
End Class
