''' <summary>
''' Carries a group name deserialized from a group lookup reply, empty by default.
''' </summary>
Public Class CompanyGroupResult
    Public Property group_name As String = ""
End Class
