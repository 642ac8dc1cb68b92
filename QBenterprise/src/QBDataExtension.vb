''' <summary>
''' Defaults target the talreVoPaymentID custom field on a ReceivePayment transaction.
''' </summary>
Public Class QBDataExtension

    Public Property EditSequence As String = Nothing
    Public Property OwnerID As String = ""
    Public Property DataExtName As String = "talreVoPaymentID"
    Public Property TxnDataExtType As String = "ReceivePayment"
    Public Property TxnID As String = ""
    Public Property TxnLineID As String = Nothing
    Public Property DataExtValue As String = ""

End Class
