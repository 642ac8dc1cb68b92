' Defines two plain record classes for receivable and payable contacts whose public properties map
' to XML elements when handled by XmlSerializer. A property without an attribute uses its own name
' as the element name. The XmlElement attributes rename a few properties, and XmlIgnore leaves
' PriorityTaxCode out of the XML. Every property starts as "" or 0, so an element missing from the
' input leaves that default in place rather than Nothing.
Imports System.Xml.Serialization
Imports System.Xml

''' <summary>
''' Receivable contact record. When serialized, elements are written in declaration order.
''' </summary>
Public Class AccRecResult

    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property Contact As String = ""
    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    ''' <summary>
    ''' XML names are case-sensitive, so without this attribute an element spelled MailPostCode
    ''' would not bind to MailPostcode.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <System.Xml.Serialization.XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    ''' <summary>
    ''' HomeCountry reads and writes the element "Country", while MailCountry keeps its own name.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Mobile As String = ""
    Public Property Email As String = ""
    Public Property SecondaryEmail As String = ""
    ''' <summary>
    ''' For Integer properties, a missing element leaves 0, but non-numeric text in the element
    ''' makes deserialization throw.
    ''' </summary>
    Public Property PaymentTerm As Integer = 0
    Public Property PaymentTermType As String = ""
    Public Property Currency As String = ""
    Public Property Website As String = ""
    Public Property Notes As String = ""
    ''' <summary>
    ''' The ABN element is stored in TaxNumber.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ABN")>
    Public Property TaxNumber As String = ""
    Public Property OnStop As Integer = 0
    ''' <summary>
    ''' CreditLimit is a String, so the element's text is kept exactly as written, with no number
    ''' parsing.
    ''' </summary>
    Public Property CreditLimit As String = ""
    Public Property CompanyGroupID As Integer = 0
    Public Property CompanyGroupName As String = ""

    ''' <summary>
    ''' The generic ID and CompanyName elements fill the contact-specific ID and name properties.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property AccRecContactID As String = ""

    <System.Xml.Serialization.XmlElement(ElementName:="CompanyName")>
    Public Property AccRecContactName As String = ""

    ''' <summary>
    ''' Ignored in both directions, so after deserialization this stays "" until code sets it.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property PriorityTaxCode As String = ""

    Public Property Title As String = ""
    Public Property json As String = ""

End Class

''' <summary>
''' Payable contact record. It shares the receivable element names for common fields and adds bank
''' and tax fields.
''' </summary>
Public Class AccPayResult

    Public Property MailAddress As String = ""
    Public Property MailSuburb As String = ""
    Public Property MailState As String = ""
    <System.Xml.Serialization.XmlElement(ElementName:="MailPostCode")>
    Public Property MailPostcode As String = ""
    Public Property MailCountry As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <System.Xml.Serialization.XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    <System.Xml.Serialization.XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    ''' <summary>
    ''' Unlike AccRecResult, Phone2 is neither read nor written here.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property Phone2 As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property PaymentTerm As Integer = 0
    Public Property PaymentTermType As String = ""
    Public Property Website As String = ""
    Public Property Notes As String = ""
    <System.Xml.Serialization.XmlElement(ElementName:="ABN")>
    Public Property TaxNumber As String = ""
    Public Property AccountName As String = ""
    Public Property BSB As String = ""
    Public Property AccountNo As String = ""
    Public Property Account As String = ""
    Public Property Currency As String = ""

    ''' <summary>
    ''' Same ID and CompanyName mapping as the receivable class.
    ''' </summary>
    <System.Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property AccPayContactID As String = ""

    <System.Xml.Serialization.XmlElement(ElementName:="CompanyName")>
    Public Property AccPayContactName As String = ""

    Public Property ContactName As String = ""
    Public Property Contact As String = ""
    Public Property FirstName As String = ""
    Public Property LastName As String = ""
    Public Property Mobile As String = ""
    Public Property Position As String = ""
    Public Property Tax As String = ""
    Public Property TaxCode As String = ""
    Public Property Type As String = ""
    ''' <summary>
    ''' Excluded from XML, as in AccRecResult.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property PriorityTaxCode As String = ""
    Public Property json As String = ""

End Class
