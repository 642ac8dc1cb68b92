' Plain property holders describing invoices, customer payments, bill payments, inventory journals
' and a supplier card, with no behaviour of their own. Every reference to another record, such as
' a customer, account, item or class, is a QBXMLListType. Dates, amounts, rates and flags are all
' held as strings. Parent records own their child objects and lists, so a caller builds a
' transaction by filling the parent and then adding lines to its lists.
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
Imports QBXMLRP2Lib
Imports System.Management
Imports Newtonsoft.Json

''' <summary>
''' Every reference starts as Nothing until a caller sets it, while IsPending starts as the string
''' "false" rather than a Boolean.
''' </summary>
Public Class QBXMLInvoice
    Public Property CustomerRef As QBXMLListType = Nothing
    Public Property ClassRef As QBXMLListType = Nothing
    Public Property ARAccountRef As QBXMLListType = Nothing
    Public Property TxnDate As String = Nothing
    Public Property RefNumber As String = Nothing
    Public Property BillAddress As QBXMLAddress = Nothing
    Public Property ShipAddress As QBXMLAddress = Nothing
    Public Property IsPending As String = "false"
    Public Property PONumber As String = Nothing
    Public Property TermsRef As QBXMLListType = Nothing
    Public Property DueDate As String = Nothing
    Public Property ExchangeRate As String = Nothing
    Public Property ItemSalesTaxRef As QBXMLListType = Nothing
    ''' <summary>
    ''' Both line lists begin empty rather than Nothing, so callers can add lines directly without a
    ''' null check; credit memo lines reuse the invoice line shape.
    ''' </summary>
    Public Property InvoiceLineAdd As IList(Of QBXMLInvoiceLine) = New List(Of QBXMLInvoiceLine)
    Public Property CreditMemoLineAdd As IList(Of QBXMLInvoiceLine) = New List(Of QBXMLInvoiceLine)

End Class
Public Class QBXMLInvoiceLine
    Public Property ItemRef As QBXMLListType = Nothing
    Public Property Desc As String = Nothing
    Public Property Rate As String = Nothing
    Public Property ClassRef As QBXMLListType = Nothing
    Public Property SalesTaxCodeRef As QBXMLListType = Nothing
    Public Property ItemSalesTaxRef As QBXMLListType = Nothing
    Public Property OverrideItemAccountRef As QBXMLListType = Nothing

End Class

Public Class QBXMLPayment
    Public Property CustomerRef As QBXMLListType = Nothing
    Public Property ARAccountRef As QBXMLListType = Nothing
    Public Property CurrencyRef As QBXMLListType = Nothing
    Public Property ExchangeRate As String = Nothing
    Public Property TxnDate As String = Nothing
    Public Property RefNumber As String = Nothing
    ''' <summary>
    ''' TotalAmount starts as "0", unlike the other string fields here, which start as Nothing.
    ''' </summary>
    Public Property TotalAmount As String = "0"
    Public Property PaymentMethodRef As QBXMLListType = Nothing
    Public Property Memo As String = Nothing
    Public Property DepositToAccountRef As QBXMLListType = Nothing
    Public Property ExternalGUID As String = Nothing
    ''' <summary>
    ''' Each entry pairs a TxnID with the amount applied to that transaction, and both are held as
    ''' strings.
    ''' </summary>
    Public Property AppliedToTxnAdd As IList(Of QBXMLAppliedToTxn) = New List(Of QBXMLAppliedToTxn)

    Public Property OwnerID As String = Nothing

    Public Property talreVoPaymentID As String = Nothing
End Class

Public Class QBXMLBillPayment
    Public Property PayeeEntityRef As QBXMLListType = Nothing
    Public Property APAccountRef As QBXMLListType = Nothing
    Public Property TxnDate As String = Nothing
    Public Property BankAccountRef As QBXMLListType = Nothing
    Public Property RefNumber As String = Nothing
    Public Property Memo As String = Nothing
    Public Property ExchangeRate As String = Nothing
    Public Property AppliedToTxnAdd As IList(Of QBXMLAppliedToTxn) = New List(Of QBXMLAppliedToTxn)

End Class

Public Class QBXMLAppliedToTxn
    Public Property TxnID As String = Nothing
    Public Property PaymentAmount As String = Nothing
End Class

Public Class QBXMLInventoryJournal
    Public Property TxnDate As String = Nothing
    Public Property RefNumber As String = Nothing
    ''' <summary>
    ''' A journal carries exactly one debit line and one credit line, not lists of them.
    ''' </summary>
    Public Property JournalDebitLine As QBXMLJournalLine = Nothing
    Public Property JournalCreditLine As QBXMLJournalLine = Nothing

End Class
Public Class QBXMLJournalLine
    Public Property AccountRef As QBXMLListType = Nothing
    Public Property Amount As String = Nothing
    Public Property Memo As String = Nothing
End Class

''' <summary>
''' A reference can carry a FullName, a ListID or both, and each stays Nothing until it is set.
''' </summary>
Public Class QBXMLListType
    Public Property FullName As String = Nothing
    Public Property ListID As String = Nothing
End Class
''' <summary>
''' String fields here default to "" rather than Nothing. Address1 has no initializer, so it stays
''' Nothing until it is assigned.
''' </summary>
Public Class MYOBSupplier
    Public Property RecordID As String = ""
    Public Property CardID As String = ""
    Public Property Name As String = ""
    Public Property BankAccountName As String = ""
    Public Property BSB As String = ""
    Public Property BankAccountNumber As String = ""
    Public Property IsInactive As Boolean = False
    Public Property ABN As String = ""
    Public Property IsIndividual As Boolean = False
    Public Property LastName As String = ""
    Public Property FirstName As String = ""
    Public Property Address1 As MYOBAddress
    Public Property FormattedAddress As String = ""
End Class
