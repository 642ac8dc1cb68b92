''' <summary>
''' Version parts are strings defaulting to "0". Compared as text, "10" sorts before "9", so convert
''' parts to numbers before ordering versions.
''' </summary>
Public Class talreVoVersionInfo
    ''' <summary>
    ''' All six version parts start as "0". An instance whose parts are never assigned therefore
    ''' reads as version zero, with stage type and stage number also zero.
    ''' </summary>
    Private _Gen As String = "0"
    Private _Major As String = "0"
    Private _Minor As String = "0"
    Private _Bugfix As String = "0"
    Private _Stage_type As String = "0"
    Private _Stage_number As String = "0"
    ''' <summary>
    ''' Holds "Australia" until a value is assigned.
    ''' </summary>
    Private _Country As String = "Australia"

    ''' <summary>
    ''' The setters accept any string, including Nothing or non-numeric text. Code that converts
    ''' parts to numbers for ordering has to handle values that do not parse.
    ''' </summary>
    Public Property Gen() As String
        Get
            Return _Gen
        End Get
        Set(Value As String)
            _Gen = Value
        End Set
    End Property

    Public Property Major() As String
        Get
            Return _Major
        End Get
        Set(Value As String)
            _Major = Value
        End Set
    End Property

    Public Property Minor() As String
        Get
            Return _Minor
        End Get
        Set(Value As String)
            _Minor = Value
        End Set
    End Property

    Public Property Bugfix() As String
        Get
            Return _Bugfix
        End Get
        Set(Value As String)
            _Bugfix = Value
        End Set
    End Property

    ''' <summary>
    ''' Stage_type is free text like the numeric parts, and nothing here limits it to a fixed set of
    ''' values.
    ''' </summary>
    Public Property Stage_type() As String
        Get
            Return _Stage_type
        End Get
        Set(Value As String)
            _Stage_type = Value
        End Set
    End Property

    Public Property Stage_number() As String
        Get
            Return _Stage_number
        End Get
        Set(Value As String)
            _Stage_number = Value
        End Set
    End Property

    ''' <summary>
    ''' Assigning Nothing or "" replaces the default for good, because nothing restores "Australia"
    ''' afterwards.
    ''' </summary>
    Public Property Country() As String
        Get
            Return _Country
        End Get
        Set(Value As String)
            _Country = Value
        End Set
    End Property

End Class
