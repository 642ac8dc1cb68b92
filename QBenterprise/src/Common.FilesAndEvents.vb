Option Strict Off
Option Explicit On
Imports System.IO
Imports Interop.QBXMLRP2
Imports INIFileParser
Imports Newtonsoft.Json
Imports System.Net.Http.Headers
Imports System.Net.Http
Imports System.Management


Partial Public Class Common
    Public Function CharCount(ByVal OrigString As String, ByVal Chars As String, Optional ByVal CaseSensitive As Boolean = False) As Long

        ' Description: Counts the number of occurances of a string within a larger string (aka OrigString IN (Chars) ).

        ' Parameters:
        '     1. OrigString (IN) - the string to be searched.[String]
        '     2. Chars (IN) - the characters to be searched for.[String]
        '     3. CaseSensitive (IN-OPTIONAL) - Specifies whether the search should be case-sensitive.  True = case sensitive.  False = case insensitive.  Default is Off.[Boolean]
        ' Returns:  CHARCOUNT_THIS [Long]

        Dim CHARCOUNT_THIS As Long
        Dim this_left As Long
        Dim A1 As Long
        Dim this_cnt As Long

        ' An empty or Nothing OrigString equals "" here, so the result stays 0.
        Select Case OrigString
            Case ""
            Case Else
                this_left = Len(OrigString)
                A1 = Len(Chars)

                Dim CaseCompare As Byte, X As Long

                ' vbBinaryCompare and vbTextCompare are 0 and 1, so they fit in a Byte. Text
                ' compare ignores case.
                CaseCompare = IIf(CaseSensitive, vbBinaryCompare, vbTextCompare)

                ' Matches may overlap because the start moves one character at a time, so "aaa"
                ' searched for "aa" gives 2. A search string longer than OrigString never enters
                ' the loop and returns 0.
                For X = 1 To this_left - A1 + 1
                    If StrComp(Mid(OrigString, X, A1), Chars, CaseCompare) = 0 Then this_cnt = this_cnt + 1
                Next X

                CHARCOUNT_THIS = this_cnt
        End Select

        CharCount = CHARCOUNT_THIS
    End Function

    Public Function write_excel(thisPath As String, line As String, thisFileName As String)
        Try
            ' The path and file name are joined directly, so thisPath must end with a separator.
            ' True appends to an existing file instead of replacing it.
            Dim objWriter As New System.IO.StreamWriter(thisPath & thisFileName, True)
            objWriter.WriteLine(line)

            'It's good practice to close resources when you're done with them
            objWriter.Close()
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error writing CSV File: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            ' The failure is logged before returning False, so callers only need to check the
            ' result.
            Return False
        End Try
        Return True
    End Function

    Public Sub UnhandledExceptionEventRaised(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)

        ' Check if the exception will crash the application.
        If e.IsTerminating Then
            ' ExceptionObject is typed as Object, so ToString is used rather than Exception
            ' members.
            Dim objException As Object = e.ExceptionObject
            writeLogToTalreVo("", "Error", objException.ToString, AppLogEnum.Error_Result, "")
            WriteToEventLog(objException.ToString, "talreVo Accounting Link")
        End If

    End Sub

    Public Function WriteToEventLog(ByVal Entry As String, Optional ByVal AppName As String = "talreVo Accounting Link", Optional ByVal EventType As EventLogEntryType = EventLogEntryType.Information, Optional ByVal LogName As String = "Application") As Boolean

        ' IN:   Source (usually name of the application writing the entry),
        '       Event Type:
        '            - Information
        '            - FailureAudit
        '            - SuccessAudit
        '            - Error
        '            - Warning
        '       Entry to write to log (max 32766 characters)
        '
        ' OUT:  True  - Entry successfully logged
        '       False - Failure

        ' Declare variable.

        Dim EventLogEntry As New EventLog

        ' Creating a new source needs administrative rights. Any failure is swallowed and returns
        ' False.
        Try
            ' Register Source and specify log file to write to if Source not registered.
            If Not EventLog.SourceExists(AppName) Then
                EventLog.CreateEventSource(AppName, LogName)
            End If

            ' Define event source.
            EventLogEntry.Source = AppName

            ' Write to the event log.
            EventLogEntry.WriteEntry(Entry, EventType)

            Return True

        Catch ex As Exception
            Return False    ' Abnormal exit.
        End Try

    End Function
    Public Sub save_xml_file(thistype As String, thisxml As String)

        Try
            write_debug("-----------------------------")
            write_debug("Saving XML File for " & thistype)
            Dim myStr As String = thisxml
            ' The shared xmllog.txt is removed on every save, so only per-type files remain.
            If File.Exists(AccountingLinkMain.settingsPath & "\xmllog.txt") = True Then
                IO.File.Delete(AccountingLinkMain.settingsPath & "\xmllog.txt")
            End If

            If File.Exists(AccountingLinkMain.settingsPath & "\xmllog" & thistype & ".txt") = True Then
                IO.File.Delete(AccountingLinkMain.settingsPath & "\xmllog" & thistype & ".txt")
            End If

            Dim objWriter As New System.IO.StreamWriter(AccountingLinkMain.settingsPath & "\xmllog" & thistype & ".txt")
            objWriter.Write(myStr)
            objWriter.Close()
            ' The pending XML buffer is cleared only after a successful write.
            Search_Data.xml_save = ""
            write_debug("-----------------------------")
        Catch ex As Exception
            write_debug(" *** XML Save Failed in save_xml_file routine")
            write_debug("-----------------------------")
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, "Error")
        End Try

    End Sub

End Class
