''' <summary>
''' Carries one employee's fields, with the address nested as a QBXMLAddress. Every property starts
''' as Nothing, so a reader can tell which were never set. Hired and birth dates are plain strings,
''' so nothing here parses or checks their format.
''' </summary>
Public Class QBXMLEmployee
    Public Property ListID As String = Nothing
    Public Property EditSequence As String = Nothing
    Public Property FirstName As String = Nothing
    Public Property MiddleName As String = Nothing
    Public Property LastName As String = Nothing
    Public Property EmployeeAddress As QBXMLAddress = Nothing
    Public Property PrintAs As String = Nothing
    Public Property Phone As String = Nothing
    Public Property Mobile As String = Nothing
    Public Property Fax As String = Nothing
    Public Property Email As String = Nothing
    Public Property HiredDate As String = Nothing
    Public Property BirthDate As String = Nothing
End Class
