' Defines plain data holders for a job. JobResult carries scalar fields plus nested type, site,
' stage, customer and section objects, and each JobSectionResult holds a list of
' JobDepartmentResult entries that each carry their own site. On JobResult, XML attributes split
' the shape in two: an XmlSerializer writes only the flat strings and integers, while the nested
' objects are never written. TaxCodes is not referenced by the other classes here. No member
' validates or converts anything; every property just stores and returns its field.
Imports System.Xml.Serialization

''' <summary>
''' Holds one job. In XML, the element names Type, Stage, LocationName and CompanyName come from the
''' flat ProjectType and v10 properties, not from the object properties of the same meaning.
''' </summary>
Public Class JobResult
    Private _JobID As Integer = 0
    Private _JobNo As String = ""
    Private _Description As String = ""
    Private _Notes As String = ""
    ''' <summary>
    ''' This field has no initializer, so it is Nothing until assigned, unlike the string fields,
    ''' which start empty.
    ''' </summary>
    Private _Type As JobTypeResult
    Private _ProjectType As Integer = 0
    Private _SalesPerson As String = ""
    Private _ProjectManger As String = ""
    Private _IssuedDate As String = ""
    Private _DueDate As String = ""
    Private _QuoteNo As String = ""
    Private _RequestNo As String = ""
    Private _v10Stage As String = ""
    Private _v10Site As String = ""
    Private _v10CompanyName As String = ""

    ''' <summary>
    ''' Like _Type, these four object fields start as Nothing. _Sections in particular must be given
    ''' a list before callers add sections to it.
    ''' </summary>
    Private _Site As JobSiteResult
    Private _Sections As IList(Of JobSectionResult)
    Private _Stage As JobStageResult
    Private _Customer As JobCustomerResult
    ''' <summary>
    ''' Starts empty and is written as an element named json, since it carries no attribute.
    ''' </summary>
    Private _json As String = ""

    ''' <summary>
    ''' Left out of XML, so a deserialized JobResult always has JobID 0 from the field default.
    ''' </summary>
    <XmlIgnoreAttribute()>
    Public Property JobID() As Integer
        Get
            Return _JobID
        End Get
        Set(Value As Integer)
            _JobID = Value
        End Set
    End Property

    Public Property JobNo() As String
        Get
            Return _JobNo
        End Get
        Set(Value As String)
            _JobNo = Value
        End Set
    End Property
    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(Value As String)
            _Description = Value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return _Notes
        End Get
        Set(Value As String)
            _Notes = Value
        End Set
    End Property

    ''' <summary>
    ''' Ignored because ProjectType below claims the element name Type. Two members mapped to one
    ''' element name in the same class make XmlSerializer fail when it builds the mapping.
    ''' </summary>
    <XmlIgnoreAttribute()>
    Public Property Type() As JobTypeResult
        Get
            Return _Type
        End Get
        Set(Value As JobTypeResult)
            _Type = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as element Type, so an XML Type value of 3 reads back as ProjectType = 3 while the
    ''' Type object stays Nothing.
    ''' </summary>
    <XmlElementAttribute(ElementName:="Type")>
    Public Property ProjectType() As Integer
        Get
            Return _ProjectType
        End Get
        Set(Value As Integer)
            _ProjectType = Value
        End Set
    End Property

    Public Property SalesPerson() As String
        Get
            Return _SalesPerson
        End Get
        Set(Value As String)
            _SalesPerson = Value
        End Set
    End Property

    ''' <summary>
    ''' Properties without an attribute, such as SalesPerson and ProjectManger, are written under
    ''' their own names, spelling included.
    ''' </summary>
    Public Property ProjectManger() As String
        Get
            Return _ProjectManger
        End Get
        Set(Value As String)
            _ProjectManger = Value
        End Set
    End Property

    ''' <summary>
    ''' Dates are kept as text with no parsing, so the XML element DateIssued carries whatever
    ''' string was set, in its exact format.
    ''' </summary>
    <XmlElementAttribute(ElementName:="DateIssued")>
    Public Property IssuedDate() As String
        Get
            Return _IssuedDate
        End Get
        Set(Value As String)
            _IssuedDate = Value
        End Set
    End Property

    Public Property DueDate() As String
        Get
            Return _DueDate
        End Get
        Set(Value As String)
            _DueDate = Value
        End Set
    End Property

    Public Property QuoteNo() As String
        Get
            Return _QuoteNo
        End Get
        Set(Value As String)
            _QuoteNo = Value
        End Set
    End Property

    Public Property RequestNo() As String
        Get
            Return _RequestNo
        End Get
        Set(Value As String)
            _RequestNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Takes the element name Stage, which is why the Stage object property is ignored. An XML
    ''' element Stage reads into this string.
    ''' </summary>
    <XmlElementAttribute(ElementName:="Stage")>
    Public Property v10Stage() As String
        Get
            Return _v10Stage
        End Get
        Set(Value As String)
            _v10Stage = Value
        End Set
    End Property
    ''' <summary>
    ''' Written as element LocationName. The Site object is not serialized, so this string is the
    ''' only site data in the XML.
    ''' </summary>
    <XmlElementAttribute(ElementName:="LocationName")>
    Public Property v10Site() As String
        Get
            Return _v10Site
        End Get
        Set(Value As String)
            _v10Site = Value
        End Set
    End Property

    ''' <summary>
    ''' Written as element CompanyName. The Customer object is not serialized, so only this string
    ''' reaches the XML.
    ''' </summary>
    <XmlElementAttribute(ElementName:="CompanyName")>
    Public Property v10CompanyName() As String
        Get
            Return _v10CompanyName
        End Get
        Set(Value As String)
            _v10CompanyName = Value
        End Set
    End Property

    <XmlIgnoreAttribute()>
    Public Property Site() As JobSiteResult
        Get
            Return _Site
        End Get
        Set(Value As JobSiteResult)
            _Site = Value
        End Set
    End Property

    ''' <summary>
    ''' Ignored in XML, which also keeps this interface-typed list away from XmlSerializer, which
    ''' cannot serialize interface types. No list is created by default.
    ''' </summary>
    <XmlIgnoreAttribute()>
    Public Property Sections() As IList(Of JobSectionResult)
        Get
            Return _Sections
        End Get
        Set(Value As IList(Of JobSectionResult))
            _Sections = Value
        End Set
    End Property

    ''' <summary>
    ''' Ignored so that v10Stage alone owns the element name Stage.
    ''' </summary>
    <XmlIgnoreAttribute()>
    Public Property Stage() As JobStageResult
        Get
            Return _Stage
        End Get
        Set(Value As JobStageResult)
            _Stage = Value
        End Set
    End Property

    <XmlIgnoreAttribute()>
    Public Property Customer() As JobCustomerResult
        Get
            Return _Customer
        End Get
        Set(Value As JobCustomerResult)
            _Customer = Value
        End Set
    End Property

    Public Property json() As String
        Get
            Return _json
        End Get
        Set(Value As String)
            _json = Value
        End Set
    End Property

End Class

''' <summary>
''' Holds one tax code as four strings. The rate is text, so a caller must parse a value such as
''' "10" before doing arithmetic with it.
''' </summary>
Public Class TaxCodes
    Private _TaxName As String = ""
    Private _TaxRate As String = ""
    Private _IncomeDefault As String = ""
    Private _PurchaseDefault As String = ""

    Public Property TaxName() As String
        Get
            Return _TaxName
        End Get
        Set(ByVal Value As String)
            _TaxName = Value
        End Set
    End Property
    Public Property TaxRate() As String
        Get
            Return _TaxRate
        End Get
        Set(ByVal Value As String)
            _TaxRate = Value
        End Set
    End Property
    ''' <summary>
    ''' IncomeDefault and PurchaseDefault are plain strings, and no format is enforced on them here.
    ''' </summary>
    Public Property IncomeDefault() As String
        Get
            Return _IncomeDefault
        End Get
        Set(ByVal Value As String)
            _IncomeDefault = Value
        End Set
    End Property
    Public Property PurchaseDefault() As String
        Get
            Return _PurchaseDefault
        End Get
        Set(ByVal Value As String)
            _PurchaseDefault = Value
        End Set
    End Property
End Class

''' <summary>
''' Reached through JobResult.Customer. Holds only a company name, which is empty by default.
''' </summary>
Public Class JobCustomerResult
    Private _CompanyName As String = ""

    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal Value As String)
            _CompanyName = Value
        End Set
    End Property
End Class

''' <summary>
''' Shared shape for site data, used both by JobResult.Site and by each JobDepartmentResult.Site.
''' </summary>
Public Class JobSiteResult
    Private _SiteName As String = ""

    Public Property SiteName() As String
        Get
            Return _SiteName
        End Get
        Set(ByVal Value As String)
            _SiteName = Value
        End Set
    End Property
End Class

''' <summary>
''' One section of a job, reached through JobResult.Sections. Its Departments list starts as Nothing
''' and must be assigned before use.
''' </summary>
Public Class JobSectionResult
    Private _SectionName As String = ""
    Private _Departments As IList(Of JobDepartmentResult)

    Public Property SectionName() As String
        Get
            Return _SectionName
        End Get
        Set(ByVal Value As String)
            _SectionName = Value
        End Set
    End Property

    Public Property Departments() As IList(Of JobDepartmentResult)
        Get
            Return _Departments
        End Get
        Set(ByVal Value As IList(Of JobDepartmentResult))
            _Departments = Value
        End Set
    End Property

End Class

''' <summary>
''' One department line within a section. It holds its own IDs, amounts, text and Site, and none of
''' these is derived from another.
''' </summary>
Public Class JobDepartmentResult
    Private _DepartmentID As Integer = 0
    ''' <summary>
    ''' A plain integer; nothing here ties it to the JobSectionResult whose list holds this
    ''' department.
    ''' </summary>
    Private _DepartmentSectionID As Integer = 0
    Private _DepartmentName As String = ""
    Private _DepartmentHeader As String = ""
    ''' <summary>
    ''' The ex-tax and inc-tax amounts are stored independently, and setting one never updates the
    ''' other. A caller storing 100 ex tax must set the inc-tax figure itself.
    ''' </summary>
    Private _AmountExTax As Double = 0
    Private _AmountIncTax As Double = 0
    Private _Description As String = ""
    Private _Notes As String = ""

    ''' <summary>
    ''' Nothing until assigned, and a separate reference from JobResult.Site, so a department may
    ''' carry a different site or none at all.
    ''' </summary>
    Private _Site As JobSiteResult

    Public Property DepartmentID() As Integer
        Get
            Return _DepartmentID
        End Get
        Set(value As Integer)
            _DepartmentID = value
        End Set
    End Property

    Public Property DepartmentSectionID() As Integer
        Get
            Return _DepartmentSectionID
        End Get
        Set(value As Integer)
            _DepartmentSectionID = value
        End Set
    End Property

    Public Property DepartmentName() As String
        Get
            Return _DepartmentName
        End Get
        Set(value As String)
            _DepartmentName = value
        End Set
    End Property

    Public Property DepartmentHeader() As String
        Get
            Return _DepartmentHeader
        End Get
        Set(value As String)
            _DepartmentHeader = value
        End Set
    End Property

    Public Property AmountExTax() As Double
        Get
            Return _AmountExTax
        End Get
        Set(value As Double)
            _AmountExTax = value
        End Set
    End Property

    Public Property AmountIncTax() As Double
        Get
            Return _AmountIncTax
        End Get
        Set(value As Double)
            _AmountIncTax = value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return _Description
        End Get
        Set(value As String)
            _Description = value
        End Set
    End Property

    Public Property Notes() As String
        Get
            Return _Notes
        End Get
        Set(value As String)
            _Notes = value
        End Set
    End Property

    Public Property Site() As JobSiteResult
        Get
            Return _Site
        End Get
        Set(value As JobSiteResult)
            _Site = value
        End Set
    End Property

End Class
