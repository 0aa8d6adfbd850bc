'
' Table class of Users (the user names that the pages show for UserID_Add and UserID_Edit are
' looked up in this table; sign-in reads it too)
'
Public Class cUsers
    Inherits AspNetMaker9_Travel_System_Centralized.cTable

    Public Sub New(ByVal APage As AspNetMaker9_Travel_System_Centralized.AspNetMakerPage)
        MyBase.New(APage, "Users", "Users")
    End Sub
End Class
