' Part of the stand-in for the talreVo job-management server (see Program.vb): the vendor's
' update service.

Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

''' <summary>
''' The vendor's update service. It answers from the "Update" object of the data file:
''' {"Type": "QuickBooks", "LargeRevision": "1", "SmallRevision": "0", "File": "", "AlertMessage": ""}.
''' Replies are plain ASCII XML, since the program reads them with an ASCII decoder; other
''' characters are sent as character references.
''' </summary>
Public Class UpdateService
    Private ReadOnly _store As DataStore

    Public Sub New(store As DataStore)
        _store = store
    End Sub

    ''' <summary>
    ''' Answers a &lt;Tasks&gt; request holding CheckVersion and/or GetAlertMessage tasks, each
    ''' answered by an element of the same name.
    ''' </summary>
    Public Function HandleTasks(body As String) As String
        Dim reply As New XElement("Tasks")
        Dim request As XElement
        Try
            ' The program's request can start with stray characters where its byte-order mark was.
            Dim start As Integer = body.IndexOf("<"c)
            request = XDocument.Parse(If(start >= 0, body.Substring(start), body)).Root
        Catch ex As XmlException
            reply.Add(New XElement("Error", "The request is not XML: " & ex.Message))
            Return Ascii(reply)
        End Try
        If request.Name.LocalName <> "Tasks" Then
            reply.Add(New XElement("Error", "The request must be <Tasks>."))
            Return Ascii(reply)
        End If

        SyncLock _store.SyncRoot
            Dim update As JObject = UpdateInfo()
            For Each task As XElement In request.Elements()
                Select Case task.Name.LocalName
                    Case "CheckVersion"
                        Dim answer As New XElement("CheckVersion")
                        If IsNewer(update, Child(task, "Type"), Child(task, "LargeRevision"), Child(task, "SmallRevision")) Then
                            answer.Add(New XElement("Status", "Update"),
                                       New XElement("LargeRevision", Text(update, "LargeRevision")),
                                       New XElement("SmallRevision", Text(update, "SmallRevision")))
                        Else
                            answer.Add(New XElement("Status", "Ok"))
                        End If
                        reply.Add(answer)
                    Case "GetAlertMessage"
                        ' The program reads the text of an AlertMessage element inside an
                        ' AlertMessage element; with no message the reply holds neither.
                        Dim answer As New XElement("GetAlertMessage")
                        Dim message As String = Text(update, "AlertMessage")
                        If message.Trim() <> "" Then answer.Add(New XElement("AlertMessage", New XElement("AlertMessage", message)))
                        reply.Add(answer)
                    Case Else
                        reply.Add(New XElement(task.Name.LocalName, New XElement("Error", "Unknown task.")))
                End Select
            Next
        End SyncLock
        Return Ascii(reply)
    End Function

    ''' <summary>
    ''' The full path of the update file for that type and version, or Nothing when the data
    ''' offers no such version or names no file that exists. The path in the data is relative to
    ''' the data file's folder.
    ''' </summary>
    Public Function FindUpdateFile(type As String, large As String, small As String) As String
        SyncLock _store.SyncRoot
            Dim update As JObject = UpdateInfo()
            If Not SameType(update, type) Then Return Nothing
            If CompareRevision(large, Text(update, "LargeRevision")) <> 0 OrElse CompareRevision(small, Text(update, "SmallRevision")) <> 0 Then Return Nothing
            Dim file As String = Text(update, "File")
            If file.Trim() = "" Then Return Nothing
            Dim fullPath As String = Path.GetFullPath(Path.Combine(_store.Folder, file))
            Return If(IO.File.Exists(fullPath), fullPath, Nothing)
        End SyncLock
    End Function

    ''' <summary>
    ''' True when the data holds a later version of the same package than the one posted,
    ''' comparing revisions as numbers (so 1.10 is later than 1.9).
    ''' </summary>
    Private Shared Function IsNewer(update As JObject, type As String, large As String, small As String) As Boolean
        If Not SameType(update, type) Then Return False
        If Text(update, "LargeRevision") = "" Then Return False
        Dim byLarge As Integer = CompareRevision(Text(update, "LargeRevision"), large)
        If byLarge <> 0 Then Return byLarge > 0
        Return CompareRevision(Text(update, "SmallRevision"), small) > 0
    End Function

    Private Shared Function SameType(update As JObject, type As String) As Boolean
        Dim offered As String = Text(update, "Type")
        Return offered = "" OrElse String.Equals(offered, type.Trim(), StringComparison.OrdinalIgnoreCase)
    End Function

    Private Shared Function CompareRevision(a As String, b As String) As Integer
        Dim x, y As Integer
        If Integer.TryParse(a.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, x) AndAlso
           Integer.TryParse(b.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, y) Then
            Return x.CompareTo(y)
        End If
        Return String.CompareOrdinal(a.Trim(), b.Trim())
    End Function

    Private Function UpdateInfo() As JObject
        Dim update As JObject = TryCast(_store.Root("Update"), JObject)
        Return If(update, New JObject())
    End Function

    Private Shared Function Child(task As XElement, name As String) As String
        Dim element As XElement = task.Element(name)
        Return If(element Is Nothing, "", element.Value)
    End Function

    Private Shared Function Text(update As JObject, field As String) As String
        Dim token As JToken = update(field)
        If token Is Nothing OrElse token.Type = JTokenType.Null Then Return ""
        If TypeOf token Is JValue Then Return Convert.ToString(DirectCast(token, JValue).Value, CultureInfo.InvariantCulture)
        Return token.ToString()
    End Function

    Private Shared Function Ascii(element As XElement) As String
        Dim xml As String = element.ToString(SaveOptions.DisableFormatting)
        Dim result As New StringBuilder(xml.Length)
        Dim i As Integer = 0
        While i < xml.Length
            Dim c As Char = xml(i)
            If AscW(c) < 128 Then
                result.Append(c)
            ElseIf Char.IsHighSurrogate(c) AndAlso i + 1 < xml.Length AndAlso Char.IsLowSurrogate(xml(i + 1)) Then
                result.Append("&#").Append(Char.ConvertToUtf32(c, xml(i + 1))).Append(";"c)
                i += 1
            Else
                result.Append("&#").Append(AscW(c) And &HFFFF).Append(";"c)
            End If
            i += 1
        End While
        Return result.ToString()
    End Function
End Class
