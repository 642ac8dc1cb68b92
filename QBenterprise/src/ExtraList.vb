''' <summary>
''' Carries one key, value and type entry. The value is typed Object, so it can hold any kind of
''' data.
''' </summary>
Public Class ExtraList
    Private _key As String = ""
    ''' <summary>
    ''' The value starts as an empty String rather than Nothing, so an unset entry still returns a
    ''' string.
    ''' </summary>
    Private _value As Object = ""
    Private _type As String = ""

    Public Property key() As String
        Get
            Return _key
        End Get
        Set(Value As String)
            _key = Value
        End Set
    End Property

    Public Property value() As Object
        Get
            Return _value
        End Get
        Set(Value As Object)
            _value = Value
        End Set
    End Property

    Public Property type() As String
        Get
            Return _type
        End Get
        Set(Value As String)
            _type = Value
        End Set
    End Property
End Class
