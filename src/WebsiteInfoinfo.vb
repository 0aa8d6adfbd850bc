'
' Table class of WebsiteInfo
'
Public Class cWebsiteInfo
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public WebsiteInfoID As AspNetMaker9_Travel_System_Centralized.cField
    Public WebsiteName_AR As AspNetMaker9_Travel_System_Centralized.cField
    Public WebsiteName_EN As AspNetMaker9_Travel_System_Centralized.cField
    Public AddressAR As AspNetMaker9_Travel_System_Centralized.cField
    Public AddressEN As AspNetMaker9_Travel_System_Centralized.cField
    Public Hotline As AspNetMaker9_Travel_System_Centralized.cField
    Public Mobile As AspNetMaker9_Travel_System_Centralized.cField
    Public Phone As AspNetMaker9_Travel_System_Centralized.cField
    Public Logo As AspNetMaker9_Travel_System_Centralized.cField
    Public Domain As AspNetMaker9_Travel_System_Centralized.cField
    Public BCC_Emails As AspNetMaker9_Travel_System_Centralized.cField
    Public Sender_Email As AspNetMaker9_Travel_System_Centralized.cField
    Public AboutMailEn As AspNetMaker9_Travel_System_Centralized.cField
    Public AboutMailAr As AspNetMaker9_Travel_System_Centralized.cField
    Public Map As AspNetMaker9_Travel_System_Centralized.cField
    Public FacebookBlugen As AspNetMaker9_Travel_System_Centralized.cField
    Public UserID_Add As AspNetMaker9_Travel_System_Centralized.cField
    Public Date_Add As AspNetMaker9_Travel_System_Centralized.cField
    Public UserID_Edit As AspNetMaker9_Travel_System_Centralized.cField
    Public Date_Edit As AspNetMaker9_Travel_System_Centralized.cField

    ''' <summary>
    ''' NewField registers each field in Fields under its column name, so the base class's attribute
    ''' and title helpers cover all twenty fields.
    ''' </summary>
    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "WebsiteInfo", "WebsiteInfo")
        WebsiteInfoID = NewField("WebsiteInfoID")
        WebsiteName_AR = NewField("WebsiteName_AR")
        WebsiteName_EN = NewField("WebsiteName_EN")
        AddressAR = NewField("AddressAR")
        AddressEN = NewField("AddressEN")
        Hotline = NewField("Hotline")
        Mobile = NewField("Mobile")
        Phone = NewField("Phone")
        Logo = NewField("Logo")
        ' Logo's upload folder is read from the UploadDestPath app setting, relative to the site
        ' root, when the table object is created.
        Logo.UploadPath = AspNetMaker9_Travel_System_Centralized.EW_UPLOAD_DEST_PATH
        Domain = NewField("Domain")
        BCC_Emails = NewField("BCC_Emails")
        Sender_Email = NewField("Sender_Email")
        AboutMailEn = NewField("AboutMailEn")
        AboutMailAr = NewField("AboutMailAr")
        Map = NewField("Map")
        FacebookBlugen = NewField("FacebookBlugen")
        UserID_Add = NewField("UserID_Add")
        Date_Add = NewField("Date_Add")
        UserID_Edit = NewField("UserID_Edit")
        Date_Edit = NewField("Date_Edit")
    End Sub

    ' Record key filter; the key is an integer
    Public ReadOnly Property KeyFilter() As String
        Get
            ' The key goes through ew_ConvertToInt, so "12" gives "[WebsiteInfoID] = 12", while an
            ' empty value or one that cannot be converted gives "[WebsiteInfoID] = 0".
            Return "[WebsiteInfoID] = " & AspNetMaker9_Travel_System_Centralized.ew_ConvertToInt(WebsiteInfoID.CurrentValue)
        End Get
    End Property

    Private ReadOnly Property KeyUrl() As String
        Get
            ' Query-string form of the current key, URL-encoded: 12 gives "WebsiteInfoID=12". The
            ' edit, copy and delete URLs append it.
            Return "WebsiteInfoID=" & AspNetMaker9_Travel_System_Centralized.ew_UrlEncode(WebsiteInfoID.CurrentValue)
        End Get
    End Property

    Public ReadOnly Property ListUrl() As String
        Get
            ' The list and add pages take no key.
            Return "WebsiteInfolist.aspx"
        End Get
    End Property

    Public ReadOnly Property AddUrl() As String
        Get
            Return "WebsiteInfoadd.aspx"
        End Get
    End Property

    Public ReadOnly Property EditUrl() As String
        Get
            ' Edit, copy and delete links carry the current record's key; a copy opens the add
            ' page with the source record's key.
            Return "WebsiteInfoedit.aspx?" & KeyUrl
        End Get
    End Property

    Public ReadOnly Property CopyUrl() As String
        Get
            Return "WebsiteInfoadd.aspx?" & KeyUrl
        End Get
    End Property

    Public ReadOnly Property DeleteUrl() As String
        Get
            Return "WebsiteInfodelete.aspx?" & KeyUrl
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
End Class
