''' <summary>
''' Holds a total count, which starts at -1 until a caller assigns a value.
''' </summary>
Public Class CountResult
    Private _TotalCount As Integer = -1


    Public Property TotalCount() As Integer
        Get
            Return _TotalCount
        End Get
        Set(Value As Integer)
            _TotalCount = Value
        End Set
    End Property

End Class
