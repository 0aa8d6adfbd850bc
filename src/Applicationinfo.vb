'
' Table class of Application (master of ApplicationDetails and ApplicationPhoto)
'
Public Class cApplication
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    ''' <summary>
    ''' One public cField per column; the constructor fills each through NewField with the same
    ''' column name, and pages read and set values through them.
    ''' </summary>
    Public ApplicationID As AspNetMaker9_Travel_System_Centralized.cField
    Public ApplicationName As AspNetMaker9_Travel_System_Centralized.cField
    Public ApplicationName_EN As AspNetMaker9_Travel_System_Centralized.cField
    Public Description As AspNetMaker9_Travel_System_Centralized.cField
    Public Description_EN As AspNetMaker9_Travel_System_Centralized.cField
    Public Logo As AspNetMaker9_Travel_System_Centralized.cField
    Public Show_About As AspNetMaker9_Travel_System_Centralized.cField
    Public Show_Terms As AspNetMaker9_Travel_System_Centralized.cField
    Public Show_FAQ As AspNetMaker9_Travel_System_Centralized.cField
    Public Show_The_Travel_System_Website As AspNetMaker9_Travel_System_Centralized.cField
    Public URLTitleAR As AspNetMaker9_Travel_System_Centralized.cField
    Public URLTitleEN As AspNetMaker9_Travel_System_Centralized.cField
    Public BrowserTitleAR As AspNetMaker9_Travel_System_Centralized.cField
    Public BrowserTitleEN As AspNetMaker9_Travel_System_Centralized.cField
    Public MetaKeywordAR As AspNetMaker9_Travel_System_Centralized.cField
    Public MetaKeywordEN As AspNetMaker9_Travel_System_Centralized.cField
    Public MetaDescriptionAR As AspNetMaker9_Travel_System_Centralized.cField
    Public MetaDescriptionEN As AspNetMaker9_Travel_System_Centralized.cField
    Public ViewsAR As AspNetMaker9_Travel_System_Centralized.cField
    Public ViewsEN As AspNetMaker9_Travel_System_Centralized.cField
    Public UserID_Add As AspNetMaker9_Travel_System_Centralized.cField
    Public Date_Add As AspNetMaker9_Travel_System_Centralized.cField
    Public UserID_Edit As AspNetMaker9_Travel_System_Centralized.cField
    Public Date_Edit As AspNetMaker9_Travel_System_Centralized.cField

    Public SendEmail As Boolean = False
    Public CancelMessage As String = ""

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        ' The table variable and the table name are both Application.
        MyBase.New(APage, "Application", "Application")
        ApplicationID = NewField("ApplicationID")
        ApplicationName = NewField("ApplicationName")
        ApplicationName_EN = NewField("ApplicationName_EN")
        Description = NewField("Description")
        Description_EN = NewField("Description_EN")
        Logo = NewField("Logo")
        ' Logo is the only field of this table given an upload path, the shared destination
        ' constant, which is where its uploaded file goes.
        Logo.UploadPath = AspNetMaker9_Travel_System_Centralized.EW_UPLOAD_DEST_PATH
        Show_About = NewField("Show_About")
        Show_Terms = NewField("Show_Terms")
        Show_FAQ = NewField("Show_FAQ")
        Show_The_Travel_System_Website = NewField("Show_The_Travel_System_Website")
        URLTitleAR = NewField("URLTitleAR")
        URLTitleEN = NewField("URLTitleEN")
        BrowserTitleAR = NewField("BrowserTitleAR")
        BrowserTitleEN = NewField("BrowserTitleEN")
        MetaKeywordAR = NewField("MetaKeywordAR")
        MetaKeywordEN = NewField("MetaKeywordEN")
        MetaDescriptionAR = NewField("MetaDescriptionAR")
        MetaDescriptionEN = NewField("MetaDescriptionEN")
        ViewsAR = NewField("ViewsAR")
        ViewsEN = NewField("ViewsEN")
        UserID_Add = NewField("UserID_Add")
        Date_Add = NewField("Date_Add")
        UserID_Edit = NewField("UserID_Edit")
        Date_Edit = NewField("Date_Edit")
    End Sub

    ' Record key filter; the key is an integer
    Public ReadOnly Property KeyFilter() As String
        Get
            ' The current ApplicationID is converted to an integer before it is put into the SQL
            ' text: a current value of 15 gives the filter [ApplicationID] = 15.
            Return "[ApplicationID] = " & AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(ApplicationID.CurrentValue)
        End Get
    End Property

    ' Detail table shown with the record, kept in the session
    Public Property CurrentDetailTable() As String
        Get
            ' This session entry is what DetailUrl builds its link from, so setting it here
            ' changes which list page that link opens.
            Return Convert.ToString(TableSession("DetailTable"))
        End Get
        Set(ByVal value As String)
            TableSession("DetailTable") = value
        End Set
    End Property

    Public ReadOnly Property ViewUrl() As String
        Get
            ' The key is URL-encoded into the query string: ApplicationID 15 gives
            ' Applicationview.aspx?ApplicationID=15.
            Return "Applicationview.aspx?ApplicationID=" & AspNetMaker9_Travel_System_Centralized.ew_UrlEncode(ApplicationID.CurrentValue)
        End Get
    End Property

    ' List page of the current detail table, showing the details of this record
    Public ReadOnly Property DetailUrl() As String
        Get
            ' The page name is the detail table name plus list.aspx: with CurrentDetailTable
            ' ApplicationPhoto and ApplicationID 15 this is
            ' ApplicationPhotolist.aspx?showmaster=Application&ApplicationID=15; with no detail
            ' table set, the link starts with list.aspx.
            Return CurrentDetailTable & "list.aspx?showmaster=Application&ApplicationID=" & AspNetMaker9_Travel_System_Centralized.ew_UrlEncode(ApplicationID.CurrentValue)
        End Get
    End Property

    ' Row Selecting event
    Public Sub Row_Selecting(ByRef filter As String)
    End Sub

    ' Row Selected event
    Public Sub Row_Selected(ByRef rs As OrderedDictionary)
    End Sub

    ' Row Rendering event
    Public Sub Row_Rendering()
    End Sub

    ' Row Rendered event
    Public Sub Row_Rendered()
    End Sub

    ' Row Inserting event
    Public Function Row_Inserting(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary) As Boolean
        ' Always returns True, so this event never objects to an inserted row.
        Return True
    End Function

    ' Row Inserted event
    Public Sub Row_Inserted(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
    End Sub
End Class
