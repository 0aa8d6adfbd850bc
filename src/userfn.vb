'
' Global page events, called by every page object
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Page Loading event
    Public Sub Page_Loading()
    End Sub

    ' Page Unloaded event
    Public Sub Page_Unloaded()
    End Sub
End Class
