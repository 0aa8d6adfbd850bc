'
' Table classes of the details of Application: ApplicationDetails (titles) and ApplicationPhoto
' (photos), added in grids inside the Application add form
'
Public Class cApplicationDetails
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public ApplicationDetailsID As AspNetMaker9_Travel_System_Centralized.cField
    Public ApplicationID As AspNetMaker9_Travel_System_Centralized.cField
    Public Title As AspNetMaker9_Travel_System_Centralized.cField

    Public DetailAdd As Boolean = True
    Public CurrentMode As String = "" ' add or copy

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "ApplicationDetails", "ApplicationDetails")
        ApplicationDetailsID = NewField("ApplicationDetailsID")
        ApplicationID = NewField("ApplicationID")
        Title = NewField("Title")
    End Sub

    ' Parameters of the grid page
    Public ReadOnly Property DetailParms() As String
        Get
            Return "mode=" & CurrentMode
        End Get
    End Property
End Class

Public Class cApplicationPhoto
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public ApplicationPhotoID As AspNetMaker9_Travel_System_Centralized.cField
    Public ApplicationID As AspNetMaker9_Travel_System_Centralized.cField
    Public Photo As AspNetMaker9_Travel_System_Centralized.cField

    Public DetailAdd As Boolean = True
    Public CurrentMode As String = "" ' add or copy

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "ApplicationPhoto", "ApplicationPhoto")
        ApplicationPhotoID = NewField("ApplicationPhotoID")
        ApplicationID = NewField("ApplicationID")
        Photo = NewField("Photo")
        Photo.UploadPath = AspNetMaker9_Travel_System_Centralized.EW_UPLOAD_DEST_PATH
    End Sub

    ' Parameters of the grid page
    Public ReadOnly Property DetailParms() As String
        Get
            Return "mode=" & CurrentMode
        End Get
    End Property
End Class
