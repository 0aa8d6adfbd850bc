'
' Table classes of the details of Application: ApplicationDetails (titles) and ApplicationPhoto
' (photos), added in grids inside the Application add form
'

' Base of the detail tables
Public MustInherit Class cDetailTable
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public DetailAdd As Boolean = True
    ''' <summary>
    ''' Its text goes straight into DetailParms, so the grid page sees whatever mode the form set
    ''' here.
    ''' </summary>
    Public CurrentMode As String = "" ' add or copy

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage, ByVal tblVar As String)
        ' The table variable name doubles as the table name; the base takes both.
        MyBase.New(APage, tblVar, tblVar)
    End Sub

    ' Parameters of the grid page
    Public ReadOnly Property DetailParms() As String
        Get
            ' With CurrentMode "copy" this gives mode=copy; left at its default empty string it
            ' gives "mode=" with no value.
            Return "mode=" & CurrentMode
        End Get
    End Property
End Class

Public Class cApplicationDetails
    Inherits cDetailTable

    Public ApplicationDetailsID As AspNetMaker9_Travel_System_Centralized.cField
    Public ApplicationID As AspNetMaker9_Travel_System_Centralized.cField
    Public Title As AspNetMaker9_Travel_System_Centralized.cField

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "ApplicationDetails")
        ' Each field comes from the base's NewField with its column name and is kept in a public
        ' field so the grid pages can reach it.
        ApplicationDetailsID = NewField("ApplicationDetailsID")
        ApplicationID = NewField("ApplicationID")
        Title = NewField("Title")
    End Sub
End Class

Public Class cApplicationPhoto
    Inherits cDetailTable

    Public ApplicationPhotoID As AspNetMaker9_Travel_System_Centralized.cField
    Public ApplicationID As AspNetMaker9_Travel_System_Centralized.cField
    Public Photo As AspNetMaker9_Travel_System_Centralized.cField

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "ApplicationPhoto")
        ApplicationPhotoID = NewField("ApplicationPhotoID")
        ApplicationID = NewField("ApplicationID")
        Photo = NewField("Photo")
        ' Only the Photo field gets an upload path, the application-wide destination constant, so
        ' the photo grid saves uploaded files there.
        Photo.UploadPath = AspNetMaker9_Travel_System_Centralized.EW_UPLOAD_DEST_PATH
    End Sub
End Class
