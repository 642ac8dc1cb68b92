''' <summary>
''' Defines data holders for invoices and their department lines, shaped for XmlSerializer.
''' InvoiceResult carries contact, address, date, term and amount values, nearly all as strings,
''' plus a list of InvoiceDepartmentResult lines that XML serialization leaves out.
''' SupplierInvoiceDepartmentResult is a smaller, separate line shape, and no type here refers to
''' it. Several XmlElement attributes map properties to differently named XML elements.
''' </summary>
Public Class InvoiceResult
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    <Xml.Serialization.XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <Xml.Serialization.XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    <Xml.Serialization.XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Mobile As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    <Xml.Serialization.XmlElement(ElementName:="LocationName")>
    Public Property SiteName As String = ""
    <Xml.Serialization.XmlElement(ElementName:="SalesPerson")>
    Public Property Salesperson As String = ""
    Public Property OrderNo As String = ""
    Public Property Currency As String = ""
    Public Property ExchangeRate As String = ""
    Public Property Description As String = ""
    Public Property DateIssued As String = ""
    Public Property DateDue As String = ""
    Public Property PaymentTerm As String = ""
    Public Property PaymentTermType As String = ""
    Public Property Category As String = ""
    Public Property JobNo As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property AmountApplied As String = ""

    ''' <summary>
    ''' XmlSerializer cannot serialize a member typed as an interface such as IList, so this
    ''' attribute keeps the list out of XML entirely and it exists only on the in-memory object;
    ''' unlike the other properties it has no default, so it starts as Nothing.
    ''' </summary>
    <Xml.Serialization.XmlIgnore()>
    Public Property Departments As IList(Of InvoiceDepartmentResult)
    Public Property DepartmentXML As String = ""
    ''' <summary>
    ''' AccRecInvoiceNo, AccRecContactID and AccRecContactName read and write the XML elements
    ''' InvoiceNo, ID and CompanyName, so renaming these properties leaves the XML unchanged, but
    ''' editing an ElementName changes which element is matched.
    ''' </summary>
    <Xml.Serialization.XmlElement(ElementName:="InvoiceNo")>
    Public Property AccRecInvoiceNo As String = ""
    <Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property AccRecContactID As String = ""
    <Xml.Serialization.XmlElement(ElementName:="CompanyName")>
    Public Property AccRecContactName As String = ""
    Public Property Tracking As String = ""
    Public Property Type As String = ""
    Public Property json As String = ""
End Class

Public Class InvoiceDepartmentResult
    Public Property Name As String = ""
    ''' <summary>
    ''' Typed Object rather than String, so it can hold a value of any type even though its default
    ''' is an empty string.
    ''' </summary>
    Public Property CostCentreName As Object = ""
    Public Property Section As String = ""
    Public Property Description As String = ""
    Public Property AccountNo As String = ""
    Public Property TaxCode As String = ""
    Public Property Tracking As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    ''' <summary>
    ''' The only numeric amount in the line; AmountExTax and AmountIncTax stay strings, so
    ''' arithmetic combining them with GSTAmount needs parsing first.
    ''' </summary>
    Public Property GSTAmount As Double = 0.0
    Public Property InvoiceDescription As String = ""
    Public Property Job As String = ""
End Class

Public Class SupplierInvoiceDepartmentResult
    Public Property Name As String = ""
    Public Property Description As String = ""
    Public Property JobNo As String = ""
    Public Property AmountExTax As String = ""
    Public Property AmountIncTax As String = ""
    Public Property TaxCode As String = ""
    Public Property AccountNo As String = ""
    Public Property Tracking As String = ""
End Class
