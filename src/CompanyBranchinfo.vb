'
' Table class of CompanyBranch
'
Public Class cCompanyBranch
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public CompanyBranchID As AspNetMaker9_Travel_System_Centralized.cField
    Public CompanyID As AspNetMaker9_Travel_System_Centralized.cField
    Public CountryID As AspNetMaker9_Travel_System_Centralized.cField
    Public CityID As AspNetMaker9_Travel_System_Centralized.cField
    Public Name_Unused As AspNetMaker9_Travel_System_Centralized.cField
    Public Show As AspNetMaker9_Travel_System_Centralized.cField
    Public Sort As AspNetMaker9_Travel_System_Centralized.cField

    ''' <summary>
    ''' Each NewField call also registers the field in Fields, so ResetAttrs and SetupFieldTitles
    ''' cover all seven fields.
    ''' </summary>
    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "CompanyBranch", "CompanyBranch")
        CompanyBranchID = NewField("CompanyBranchID")
        CompanyID = NewField("CompanyID")
        CountryID = NewField("CountryID")
        CityID = NewField("CityID")
        Name_Unused = NewField("Name_Unused")
        Show = NewField("Show")
        Sort = NewField("Sort")
    End Sub

    ' SQL of the table with the current filter, in key order
    Public Overrides ReadOnly Property SQL() As String
        Get
            ' The base SQL adds WHERE with CurrentFilter when one is set, giving for one key
            ' "SELECT * FROM [dbo].[CompanyBranch] WHERE [CompanyBranchID] IN (@key0) ORDER BY
            ' [CompanyBranchID]".
            Return MyBase.SQL & " ORDER BY [CompanyBranchID]"
        End Get
    End Property

    ' Filter of the given record keys as parameters @key0, @key1, ...
    Public Shared Function KeysFilter(ByVal count As Integer) As String
        ' A count of 2 gives "[CompanyBranchID] IN (@key0, @key1)"; values are bound separately by
        ' KeysParameters.
        Dim names As New List(Of String)
        For i As Integer = 0 To count - 1
            names.Add("@key" & i)
        Next
        Return "[CompanyBranchID] IN (" & String.Join(", ", names) & ")"
    End Function

    Public Shared Function KeysParameters(ByVal keys As ArrayList) As SqlParameter()
        Dim params As New List(Of SqlParameter)
        For i As Integer = 0 To keys.Count - 1
            params.Add(New SqlParameter("@key" & i, keys(i)))
        Next
        Return params.ToArray()
    End Function

    ' Delete one record by its key
    Public Function Delete(ByVal key As Object) As Integer
        ' Runs on the main connection inside any open transaction and returns the rows affected, 0
        ' when no record has the key.
        Return AspNetMaker9_Travel_System_Centralized.Conn.Execute("DELETE FROM [dbo].[CompanyBranch] WHERE [CompanyBranchID] = @CompanyBranchID", New SqlParameter("@CompanyBranchID", key))
    End Function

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
