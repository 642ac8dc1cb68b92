''' <summary>
''' Outcome for one record: IDs start empty, both flags false, and errorMessage Nothing.
''' </summary>
Public Class QBRecordInfo

    Public Property ListID As String = ""
    Public Property EditSequence As String = ""
    Public Property Exists As Boolean = False
    Public Property isError As Boolean = False
    Public Property errorMessage As QBErrorInfo = Nothing

End Class
