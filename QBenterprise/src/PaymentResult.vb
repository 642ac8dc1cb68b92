' Holds one payment record as plain string properties, laid out for XmlSerializer. Attributes give
' several properties a different XML element name, and the list properties are kept out of XML, so
' invoice and fee lines reach XML only as whatever strings are set on the flat properties. Every
' string starts as "", so an unset field is written as an empty element rather than left out.
Imports System.Xml.Serialization

Public Class PaymentResult
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' The XML name differs from the property name, so renaming the property keeps the XML the
    ''' same, but changing ElementName changes the XML contract.
    ''' </summary>
    <XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode As String = ""
    <XmlElement(ElementName:="Country")>
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Mobile As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    Public Property Currency As String = ""
    Public Property DateIssued As String = ""
    Public Property PaymentMethod As String = ""
    Public Property AccountNo As String = ""
    Public Property PaymentDetails As String = ""
    Public Property Notes As String = ""
    Public Property ExchangeRate As String = ""
    ''' <summary>
    ''' Ignoring this list leaves the element name "FinanceFee" free for FinanceFeeAmount, so the
    ''' XML carries only that single amount string.
    ''' </summary>
    <XmlIgnore>
    Public Property FinanceFee As IList(Of FinanceFeeBreakdown)
    <XmlElement(ElementName:="FinanceFee")>
    Public Property FinanceFeeAmount As String = ""
    <XmlElement(ElementName:="FinanceAccountNo")>
    Public Property FinanceAccountNo As String = ""
    <XmlIgnore>
    Public Property FinanceFeeBreakdown As IList(Of FinanceFeeBreakdown)
    <XmlIgnore>
    Public Property Invoices As IList(Of paymentInvoice)
    <XmlElement(ElementName:="PaymentNo")>
    Public Property AccRecPaymentNo As String = ""
    ''' <summary>
    ''' Written to XML as CompanyName, although the property name says contact name.
    ''' </summary>
    <XmlElement(ElementName:="CompanyName")>
    Public Property AccRecContactName As String = ""
    <XmlElement(ElementName:="ID")>
    Public Property AccRecContactID As String = ""
    Public Property json As String = ""
    Public Property ChequeNo As String = ""
    Public Property CardNo As String = ""
    Public Property CardName As String = ""
    Public Property CardExpiry As String = ""
    Public Property CardAuthNo As String = ""
    Public Property BSB As String = ""
    Public Property BankAccountNo As String = ""
    Public Property BankAccountName As String = ""
End Class
''' <summary>
''' Amount is kept as a string, so any parsing or summing happens outside this class.
''' </summary>
Public Class paymentInvoice
    Public Property InvoiceNo As String = ""
    Public Property JobNo As String = ""
    Public Property Amount As String = ""
End Class
Public Class FinanceFeeBreakdown
    Public Property TaxCode As String = ""
    Public Property AmountIncTax As String = ""
    Public Property AmountExTax As String = ""
    Public Property TaxAmount As String = ""
    Public Property Category As String = ""
    Public Property AccountNo As String = ""
End Class
''' <summary>
''' All four amounts are strings with no check that TaxAmount equals AmountIncTax minus AmountExTax.
''' </summary>
Public Class CISTaxBreakdown
    Public Property TaxCode As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property TaxAmount As String = ""
End Class
