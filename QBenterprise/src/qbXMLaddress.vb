''' <summary>
''' Holds one address as plain strings, with four free-form lines then city, state, county, postal
''' code and country. Every field starts as Nothing, so an unset part stays distinct from an empty
''' one. QBXMLEmployee keeps one in EmployeeAddress.
''' </summary>
Public Class QBXMLAddress
    Public Property Addr1 As String = Nothing
    Public Property Addr2 As String = Nothing
    Public Property Addr3 As String = Nothing
    Public Property Addr4 As String = Nothing
    Public Property City As String = Nothing
    Public Property State As String = Nothing
    Public Property County As String = Nothing
    Public Property PostalCode As String = Nothing
    Public Property Country As String = Nothing
End Class
