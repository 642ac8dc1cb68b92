''' <summary>
''' Holds one supplier record as a property bag shaped like the client holder. It has a
''' VendorAddress in place of BillAddress, and adds AccountNumber and SalesTaxCodeRef. It lacks
''' MiddleName, Contact and Cc. All properties default to Nothing, and values such as CreditLimit
''' are kept as unchecked text.
''' </summary>
Public Class QBXMLSupplier

    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property Name As String = Nothing
    Public Property CompanyName As String = Nothing
    Public Property Salutation As String = Nothing
    Public Property FirstName As String = Nothing
    Public Property LastName As String = Nothing
    Public Property VendorAddress As QBXMLAddress = Nothing
    Public Property ShipAddress As QBXMLAddress = Nothing
    Public Property Phone As String = Nothing
    Public Property AltPhone As String = Nothing
    Public Property Fax As String = Nothing
    Public Property Email As String = Nothing
    Public Property AccountNumber As String = Nothing
    Public Property VendorTypeRef As QBXMLListType = Nothing
    Public Property TermsRef As QBXMLListType = Nothing
    Public Property CreditLimit As String = Nothing
    Public Property CurrencyRef As QBXMLListType = Nothing
    Public Property SalesTaxCodeRef As QBXMLListType = Nothing
    Public Property ItemSalesTaxRef As QBXMLListType = Nothing
    Public Property TaxRegistrationNumber As String = Nothing

End Class
