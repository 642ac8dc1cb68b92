''' <summary>
''' Plain property bags for item, currency and terms records. Their string fields default to Nothing
''' rather than an empty string, so an unset field reads as Nothing.
''' </summary>
Public Class QBXMLItem
    Public Property Name As String = Nothing
    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property SalesTaxCodeRef As QBXMLListType = Nothing
    Public Property Type As String = Nothing
End Class

''' <summary>
''' IsActive defaults to False, and ExchangeRate is held as a string rather than a number.
''' </summary>
Public Class QBXMLCurrency
    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property Name As String = Nothing
    Public Property IsActive As Boolean = False
    Public Property ExchangeRate As String = Nothing
    Public Property CurrencyCode As String = Nothing
End Class

''' <summary>
''' Due days, discount days and discount percent are stored as strings, not converted to numbers.
''' </summary>
Public Class QBXMLTerms
    Public Property Type As String = Nothing
    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property Name As String = Nothing
    Public Property DayDue As String = Nothing
    Public Property DueDays As String = Nothing
    Public Property DiscountDays As String = Nothing
    Public Property DiscountPercent As String = Nothing
End Class
