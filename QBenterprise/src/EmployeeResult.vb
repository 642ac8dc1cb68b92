''' <summary>
''' Holds one employee record as string properties plus an integer payment term, each defaulting to
''' an empty string or zero so a new object has no Nothing values. When XmlSerializer reads or
''' writes the object, the XmlElement attributes map EmployeeID, HomePostcode and HomeCountry to the
''' elements ID, HomePostCode and Country, and all other properties use their own names.
''' </summary>
Public Class EmployeeResult
    <Xml.Serialization.XmlElement(ElementName:="ID")>
    Public Property EmployeeID As String = ""
    Public Property EmployeeName As String = ""
    Public Property HomeAddress As String = ""
    Public Property HomeSuburb As String = ""
    Public Property HomeState As String = ""
    <Xml.Serialization.XmlElement(ElementName:="HomePostCode")>
    Public Property HomePostcode As String = ""
    <Xml.Serialization.XmlElement(ElementName:="Country")>
    Public Property HomeCountry As String = ""
    Public Property Phone1 As String = ""
    Public Property Mobile As String = ""
    Public Property Fax As String = ""
    Public Property Email As String = ""
    Public Property PaymentTerm As Integer = 0
    Public Property PaymentTermType As String = ""
    Public Property Position As String = ""
    Public Property TaxFileNo As String = ""
    Public Property AccountName As String = ""
    Public Property BSB As String = ""
    Public Property AccountNo As String = ""
    Public Property DOB As String = ""
    Public Property DOC As String = ""
    Public Property json As String = ""
End Class
