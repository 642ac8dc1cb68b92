Imports System.Xml.Serialization
''' <summary>
''' Inventory journal record exchanged as XML. Amount and the account numbers are text and are not
''' parsed here.
''' </summary>
Public Class InventoryJournalResult
    ''' <summary>
    ''' Nothing links this field to _JournalNoString. Setting either JournalNo or JournalNoString
    ''' leaves the other unchanged, so code that needs both must set both.
    ''' </summary>
    Private _JournalNo As Integer = 0
    ''' <summary>
    ''' Like every string field here, this starts as "" rather than Nothing. XmlSerializer therefore
    ''' writes an empty element for any value that was never set, instead of leaving the element
    ''' out.
    ''' </summary>
    Private _JournalNoString As String = ""
    Private _DateIssued As String = ""
    Private _Description As String = ""
    Private _Amount As String = ""
    Private _InventoryAccountNo As String = ""
    Private _AccountNo As String = ""
    Private _json As String = ""

    ''' <summary>
    ''' XmlIgnore keeps this integer out of serialization in both directions. After a round trip
    ''' through XML it stays 0, and the number exists only as text in JournalNoString.
    ''' </summary>
    <XmlIgnoreAttribute()>
    Public Property JournalNo() As Integer
        Get
            Return _JournalNo
        End Get
        Set(Value As Integer)
            _JournalNo = Value
        End Set
    End Property

    ''' <summary>
    ''' Written under the name "JournalNo". That name is free only because the integer property is
    ''' ignored.
    ''' </summary>
    <XmlElementAttribute(ElementName:="JournalNo")>
    Public Property JournalNoString() As String
        Get
            Return _JournalNoString
        End Get
        Set(Value As String)
            _JournalNoString = Value
        End Set
    End Property

    ''' <summary>
    ''' This is stored as free text with no date parsing, so the XML carries whatever format the
    ''' caller supplied.
    ''' </summary>
    Public Property DateIssued() As String
        Get
            Return _DateIssued
        End Get
        Set(Value As String)
            _DateIssued = Value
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


    Public Property Amount() As String
        Get
            Return _Amount
        End Get
        Set(Value As String)
            _Amount = Value
        End Set
    End Property

    Public Property InventoryAccountNo() As String
        Get
            Return _InventoryAccountNo
        End Get
        Set(Value As String)
            _InventoryAccountNo = Value
        End Set
    End Property
    Public Property AccountNo() As String
        Get
            Return _AccountNo
        End Get
        Set(Value As String)
            _AccountNo = Value
        End Set
    End Property

    ''' <summary>
    ''' This is written as an ordinary element named "json". Its text is escaped like any other
    ''' string, so it appears as element text rather than as nested markup.
    ''' </summary>
    Public Property json() As String
        Get
            Return _json
        End Get
        Set(Value As String)
            _json = Value
        End Set
    End Property

End Class
