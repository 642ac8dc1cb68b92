''' <summary>
''' Holds one contact record as a plain property bag: identifiers, name parts, two addresses, phone
''' and email text, and several list references. It has no methods and does no validation. Every
''' property starts as Nothing, so a caller can tell an unset field from an empty string.
''' Number-like values such as CreditLimit are kept as text and never parsed here.
''' </summary>
Public Class QBXMLClient

    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property Name As String = Nothing
    Public Property CompanyName As String = Nothing
    Public Property Salutation As String = Nothing
    Public Property FirstName As String = Nothing
    Public Property MiddleName As String = Nothing
    Public Property LastName As String = Nothing
    Public Property BillAddress As QBXMLAddress = Nothing
    Public Property ShipAddress As QBXMLAddress = Nothing
    Public Property Phone As String = Nothing
    Public Property AltPhone As String = Nothing
    Public Property Fax As String = Nothing
    Public Property Email As String = Nothing
    Public Property Contact As String = Nothing
    Public Property CustomerTypeRef As QBXMLListType = Nothing
    Public Property TermsRef As QBXMLListType = Nothing
    Public Property CreditLimit As String = Nothing
    Public Property CurrencyRef As QBXMLListType = Nothing
    Public Property ItemSalesTaxRef As QBXMLListType = Nothing
    Public Property TaxRegistrationNumber As String = Nothing
    Public Property Cc As String = Nothing

End Class
