''' <summary>
''' Holds host, company selection, type, credentials and host ID. Only selectedCompany defaults to
''' Nothing, while the other strings start empty and the type index starts at 0.
''' </summary>
Public Class talreVoConnectionInfo

    Public Property host As String = ""
    Public Property fullHost As String = ""
    Public Property selectedCompany As String = Nothing
    Public Property selectedCompanyID As String = ""
    Public Property talreVoType As String = ""
    Public Property talreVoTypeIndex As Integer = 0
    Public Property username As String = ""
    Public Property password As String = ""
    Public Property encPass As String = ""
    Public Property HostID As String = ""

End Class
