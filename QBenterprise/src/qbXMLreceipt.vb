''' <summary>
''' Holds one transaction header made of references, dates and text fields, plus two lists of detail
''' lines: one for account-based lines and one for item-based lines. It only stores values and does
''' no parsing or checking.
''' </summary>
Public Class QBXMLReceipt

    Public Property VendorRef As QBXMLListType = Nothing
    Public Property APAccountRef As QBXMLListType = Nothing
    Public Property TxnDate As String = Nothing
    Public Property DueDate As String = Nothing
    Public Property RefNumber As String = Nothing
    Public Property TermsRef As QBXMLListType = Nothing
    Public Property Memo As String = Nothing
    ''' <summary>
    ''' This is a string rather than a Boolean, so any text passes through unchecked.
    ''' </summary>
    Public Property IsTaxIncluded As String = Nothing
    Public Property SalesTaxCodeRef As QBXMLListType = Nothing
    Public Property ExchangeRate As String = Nothing
    ''' <summary>
    ''' Both line lists start empty rather than Nothing, so callers can Add lines at once, and a
    ''' header with no lines still holds two empty lists.
    ''' </summary>
    Public Property ExpenseLineAdd As IList(Of QBXMLReceiptLine) = New List(Of QBXMLReceiptLine)()
    Public Property ItemLineAdd As IList(Of QBXMLItemLine) = New List(Of QBXMLItemLine)()

End Class

Public Class QBXMLItemLine

    ''' <summary>
    ''' The reference properties here have no initializer but still default to Nothing, like the
    ''' explicit ones.
    ''' </summary>
    Public Property ItemRef As QBXMLListType
    Public Property InventorySiteRef As QBXMLListType
    Public Property Desc As String = Nothing
    Public Property Quantity As String = Nothing
    Public Property UnitOfMeasure As String = Nothing
    Public Property Cost As String = Nothing
    Public Property Amount As String = Nothing
    Public Property CustomerRef As QBXMLListType
    Public Property ClassRef As QBXMLListType
    Public Property SalesTaxCodeRef As QBXMLListType
    Public Property OverrideItemAccountRef As QBXMLListType

End Class

Public Class QBXMLReceiptLine

    Public Property AccountRef As QBXMLListType
    Public Property Amount As String = Nothing
    Public Property Memo As String = Nothing
    Public Property CustomerRef As QBXMLListType
    Public Property ClassRef As QBXMLListType
    Public Property SalesTaxCodeRef As QBXMLListType

End Class
