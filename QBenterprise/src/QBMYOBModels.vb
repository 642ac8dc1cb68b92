''' <summary>
''' Plain data holders with auto-implemented properties and no methods, so every value is set by
''' whatever code creates or fills an instance. Most string properties start as empty strings, so
''' they can be read without a null check. Address, item and edit-sequence references start as
''' Nothing instead.
''' </summary>
Public Class MYOBEmployee
    Property RecordID As String = ""
    Property CardID As String = ""
    Property Name As String = ""
    Property BankAccountName As String = ""
    Property BSB As String = ""
    Property BankAccountNumber As String = ""
    Property StartDate As String = ""
    Property DateofBirth As String = ""
    Property IsInactive As Boolean = False
    Property TaxFileNumber As String = ""
    Property IsIndividual As Boolean = False
    Property LastName As String = ""
    Property FirstName As String = ""
    ''' <summary>
    ''' Address1 has no initializer, so it stays Nothing until assigned; check it before reading its
    ''' members.
    ''' </summary>
    Property Address1 As MYOBAddress
    Property FormattedAddress As String = ""
End Class
Public Class MYOBCustomer
    Property RecordID As String = ""
    Property CardID As String = ""
    Property Name As String = ""
    Property BankAccountName As String = ""
    Property BSB As String = ""
    Property BankAccountNumber As String = ""
    Property TermsOfPayment As String = ""
    Property BalanceDays As String = ""
    Property IsInactive As Boolean = False
    Property TaxFileNumber As String = ""
    Property IsIndividual As Boolean = False
    Property LastName As String = ""
    Property FirstName As String = ""
    ''' <summary>
    ''' Both address references start as Nothing, independently of the two formatted-address
    ''' strings.
    ''' </summary>
    Property Address1 As MYOBAddress
    Property Address2 As MYOBAddress
    Property FormattedAddress As String = ""
    Property FormattedAddress2 As String = ""
    ''' <summary>
    ''' An unset limit reads as 0, the same as a limit explicitly set to zero.
    ''' </summary>
    Property CreditLimit As Double = 0
End Class
Public Class NewCardInfo
    Property RecordID As String = ""
    Property CardID As String = ""
    Property Name As String = ""
    Property OldCardID As String = ""
End Class
Public Class QBCompanyInfo
    Property CompanyName As String = ""
    Property LegalCompanyName As String = ""
    Property CompanyType As String = ""
End Class
Public Class QBHostInfo
    Property ProductName As String = ""
    Property MajorVersion As String = ""
    Property MinorVersion As String = ""
    Property Country As String = ""
    ''' <summary>
    ''' CountryMode starts as "GLOBAL" while Country starts empty, so an instance whose mode was
    ''' never set still reports "GLOBAL".
    ''' </summary>
    Property CountryMode As String = "GLOBAL"
    Property SupportsMultiCurrency As Boolean = False
    Property SupportedQBXMLVersion As String = ""
    Property QBFileMode As String = ""
    ''' <summary>
    ''' Each instance gets its own new list, so callers can Add items right away.
    ''' </summary>
    Property TaxItems As New List(Of QBXMLItem)

    ''' <summary>
    ''' All of these item references start as Nothing and stay so until assigned.
    ''' </summary>
    Property ItemFreight As QBXMLItem = Nothing
    Property ItemRestock As QBXMLItem = Nothing
    Property ItemCIS As QBXMLItem = Nothing
    Property ItemRoundingSales As QBXMLItem = Nothing
    Property ItemRoundingPurchase As QBXMLItem = Nothing
    Property ItemDefaultSales As QBXMLItem = Nothing
    Property ItemDefaultPurchase As QBXMLItem = Nothing
    Property ItemDefaultNoTaxSales As QBXMLItem = Nothing
    Property ItemDefaultNoTaxPurchase As QBXMLItem = Nothing
End Class
Public Class QBDataExtensionDefinition
    ''' <summary>
    ''' EditSequence starts as Nothing rather than "", unlike OwnerID.
    ''' </summary>
    Property EditSequence As String = Nothing
    Property OwnerID As String = ""
    ''' <summary>
    ''' With these three defaults, a new instance is already fully described without further setup.
    ''' </summary>
    Property DataExtName As String = "talreVoPaymentID"
    Property DataExtType As String = "INTTYPE"
    Property AssignToObject As String = "ReceivePayment"

End Class
