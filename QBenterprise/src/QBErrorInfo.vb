''' <summary>
''' Status code, severity and message strings, with a flag marking an error.
''' </summary>
Public Class QBErrorInfo

    Public Property statusCode As String = ""
    Public Property statusSeverity As String = ""
    Public Property statusMessage As String = ""
    Public Property isError As Boolean = False

End Class
