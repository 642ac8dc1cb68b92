''' <summary>
''' Payment method record whose fields all start as Nothing until filled.
''' </summary>
Public Class QBPaymentMethods

    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property Name As String = Nothing
    Public Property AltName As String = Nothing

End Class
