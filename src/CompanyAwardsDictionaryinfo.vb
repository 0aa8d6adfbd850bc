'
' Table class of CompanyAwardsDictionary (a detail table of CompanyAwards)
'
Public Class cCompanyAwardsDictionary
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public CompanyAwardsDictionaryID As AspNetMaker9_Travel_System_Centralized.cField
    Public AwardsID As AspNetMaker9_Travel_System_Centralized.cField
    Public LanguageID As AspNetMaker9_Travel_System_Centralized.cField
    Public Title As AspNetMaker9_Travel_System_Centralized.cField

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "CompanyAwardsDictionary", "CompanyAwardsDictionary")
        CompanyAwardsDictionaryID = NewField("CompanyAwardsDictionaryID")
        AwardsID = NewField("AwardsID")
        LanguageID = NewField("LanguageID")
        Title = NewField("Title")
    End Sub

    ' Record key filter, with the key as parameter @CompanyAwardsDictionaryID
    Public ReadOnly Property KeyFilter() As String
        Get
            Return "[CompanyAwardsDictionaryID] = @CompanyAwardsDictionaryID"
        End Get
    End Property

    ' Award list (master table CompanyAwards) and language list for the add form: entries of
    ' key "0" the value, key "1" the text, after an empty choice
    Public Shared Function LookupList(ByVal sql As String) As ArrayList
        Dim list As New ArrayList()
        Dim od As New OrderedDictionary()
        od.Add("0", "")
        od.Add("1", AspNetMaker9_Travel_System_Centralized.Language.Phrase("PleaseSelect"))
        list.Add(od)
        Try
            Dim dr As SqlDataReader = AspNetMaker9_Travel_System_Centralized.Conn.GetTempDataReader(sql)
            While dr.Read()
                od = New OrderedDictionary()
                od.Add("0", Convert.ToString(dr(0)))
                od.Add("1", AspNetMaker9_Travel_System_Centralized.ew_HtmlEncode(dr(1)))
                list.Add(od)
            End While
        Finally
            AspNetMaker9_Travel_System_Centralized.Conn.CloseTempDataReader()
        End Try
        Return list
    End Function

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
    Public Function Row_Inserting(ByVal rsnew As OrderedDictionary) As Boolean
        Return True
    End Function

    ' Row Inserted event
    Public Sub Row_Inserted(ByVal rsnew As OrderedDictionary)
    End Sub
End Class
