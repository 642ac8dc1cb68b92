' Holds one supplier invoice as flat properties, shaped for XmlSerializer: XmlElement attributes
' give several properties a different element name, and XmlIgnore keeps some properties out of the
' XML. Most string properties start as empty strings rather than Nothing, so they are written as
' empty elements instead of being left out.
Imports System.Xml.Serialization

Public Class SupplierInvoiceResult
    ''' <summary>
    ''' OrderNo is not serialized; the string oldOrderNo is written under the element name OrderNo
    ''' instead, and nothing in this class keeps the two values in step.
    ''' </summary>
    <XmlIgnore>
    Public Property OrderNo As Integer = 0
    <XmlElement(ElementName:="OrderNo")>
    Public Property oldOrderNo As String = ""
    Public Property Reference As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' XML element names are case-sensitive, so this one is written as MailPostCode, not with the
    ''' property's casing.
    ''' </summary>
    <XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode() As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode() As String = ""
    ''' <summary>
    ''' Written as Country, not HomeCountry.
    ''' </summary>
    <XmlElement(ElementName:="Country")>
    Public Property HomeCountry() As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    Public Property PaymentTerm As String = ""
    Public Property PaymentTermType As String = ""
    Public Property DateIssued As String = ""
    Public Property PackingSlipNo As String = ""
    Public Property Description As String = ""
    Public Property Notes As String = ""

    ''' <summary>
    ''' The department list has no initializer and is never written to the XML.
    ''' </summary>
    <XmlIgnore>
    Public Property Departments() As IList(Of SupplierInvoiceDepartmentResult)

    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""

    Public Property AccPayReceiptID As String = ""
    ''' <summary>
    ''' AccPayReceiptID keeps its own name, so two separate elements result: AccPayReceiptID and
    ''' ReceiptID.
    ''' </summary>
    <XmlElement(ElementName:="ReceiptID")>
    Public Property AccPayReceiptNo As String = ""
    <XmlElement(ElementName:="SupplierInvoiceNo")>
    Public Property v10SupplierInvoiceNo As String = ""
    <XmlElement(ElementName:="ContractorInvoiceNo")>
    Public Property v10ContractorInvoiceNo As String = ""
    <XmlIgnore>
    Public Property CISTaxBreakdown() As IList(Of CISTaxBreakdown)
    <XmlIgnore>
    Public Property AccPayInvoiceNo As String = ""
    ''' <summary>
    ''' The contact ID and contact name are written as ID and CompanyName.
    ''' </summary>
    <XmlElement(ElementName:="ID")>
    Public Property AccPayContactID As String = ""
    <XmlElement(ElementName:="CompanyName")>
    Public Property AccPayContactName As String = ""
    Public Property Currency As String = ""
    Public Property ExchangeRate As String = ""
    Public Property Feight As String = ""
    Public Property Category As String = ""
    Public Property Type As String = ""
    Public Property json As String = ""
    ''' <summary>
    ''' These non-empty defaults are written as they stand unless a caller assigns other values.
    ''' </summary>
    Public Property Inclusive As String = "1"
    Public Property DeliveryStatus As String = "A"
    Public Property PurchaseStatus As String = "B"
    Public Property DiscountDays As String = "0"

    Public Property InvoiceType As String = ""

    'CIS NODE
    Public Property CISDate As String = ""
    Public Property CISAmount As String = ""
    Public Property CISAccount As String = ""
    Public Property hasCIS As Boolean = False
    ''' <summary>
    ''' hasCIS is written as true or false, and CISDecimal as a number, not as text.
    ''' </summary>
    Public Property CISDecimal As Decimal = 0.0

    ''' <summary>
    ''' Readers must match this element name exactly as spelled here; FreightAccount and
    ''' FreightTaxCode are kept out of the XML.
    ''' </summary>
    <XmlElement(ElementName:="FrieghtAmountIncTax")>
    Public Property FreightAmountIncTax As String = ""
    Public Property FreightAmountExTax As String = ""
    Public Property FreightGSTAmount As String = ""
    <XmlIgnore>
    Public Property FreightAccount As String = ""
    <XmlIgnore>
    Public Property FreightTaxCode As String = ""

    ''' <summary>
    ''' None of the restocking fee values appear in the serialized output.
    ''' </summary>
    <XmlIgnore>
    Public Property RestockingFeeAmountIncTax As String = ""
    <XmlIgnore>
    Public Property RestockingFeeAmountExTax As String = ""
    <XmlIgnore>
    Public Property RestockingFeeGSTAmount As String = ""
    <XmlIgnore>
    Public Property RestockingFeeAccount As String = ""
    <XmlIgnore>
    Public Property RestockingFeeTaxCode As String = ""
End Class
