' Part of the stand-in for the talreVo job-management server (see Program.vb): its data file.

Imports System.IO
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' The server's data: one JSON file, read at start and written back after every change. All
''' access goes through SyncRoot, since each connection is served on its own thread.
''' </summary>
Public Class DataStore
    Public ReadOnly Property FilePath As String
    Public ReadOnly Property Root As JObject
    Public ReadOnly Property SyncRoot As New Object()

    Public Sub New(path As String)
        FilePath = IO.Path.GetFullPath(path)
        Root = ParseObject(File.ReadAllText(FilePath, Encoding.UTF8))
    End Sub

    ''' <summary>
    ''' Folder of the data file; paths named in the data are relative to it.
    ''' </summary>
    Public ReadOnly Property Folder As String
        Get
            Return IO.Path.GetDirectoryName(FilePath)
        End Get
    End Property

    ''' <summary>
    ''' Writes the data to a temporary file next to the data file and then moves it into place, so
    ''' an interrupted write never leaves half a file.
    ''' </summary>
    Public Sub Save()
        Dim temporary As String = FilePath & ".tmp"
        File.WriteAllText(temporary, Root.ToString(Formatting.Indented) & vbLf, New UTF8Encoding(False))
        If File.Exists(FilePath) Then File.Delete(FilePath)
        File.Move(temporary, FilePath)
    End Sub

    ''' <summary>
    ''' Parses JSON text into an object, leaving date-like strings as strings.
    ''' </summary>
    Public Shared Function ParseObject(text As String) As JObject
        Using reader As New JsonTextReader(New StringReader(text))
            reader.DateParseHandling = DateParseHandling.None
            reader.FloatParseHandling = FloatParseHandling.Decimal
            Return JObject.Load(reader)
        End Using
    End Function
End Class
