' Stand-in for QuickBooks' qbXML request processor (a whole host program; no COM here).
' It keeps the company in an XML company file and answers qbXML requests from it.
' BeginSession names the company file (an empty name means the company "open in QuickBooks":
' %APPDATA%\QuickBooks\company.xml, under Mono ~/.config/QuickBooks/company.xml); the answering
' itself is in QBCompany.vb. A sample company file is sampleCompany.xml beside this file.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic

Namespace Interop.QBXMLRP2
    Public Enum QBXMLRPUnattendedModePrefType
        umpRequired = 1
    End Enum
    Public Enum QBXMLRPPersonalDataPrefType
        pdpRequired = 1
    End Enum
    Public Enum QBXMLRPConnectionType
        ctLocalQBD = 1
    End Enum
    Public Enum QBFileMode
        qbFileOpenDoNotCare = 2
    End Enum

    Public Class AuthPreferences
        Public Sub PutUnattendedModePref(pref As QBXMLRPUnattendedModePrefType)
        End Sub
        Public Sub PutPersonalDataPref(pref As QBXMLRPPersonalDataPrefType)
        End Sub
    End Class

    Public Class RequestProcessor2
        ' ticket -> company file; shared so that a ticket works on any instance.
        Private Shared ReadOnly sessions As New Dictionary(Of String, String)

        Public ReadOnly Property AuthPreferences As New AuthPreferences

        Public Sub OpenConnection(appID As String, appName As String)
        End Sub
        Public Sub OpenConnection2(appID As String, appName As String, connType As QBXMLRPConnectionType)
        End Sub

        ''' <summary>Opens the company file (empty: the default one) and returns a ticket for it.
        ''' A missing or unreadable file throws, as QuickBooks does when it cannot start.</summary>
        Public Function BeginSession(qbFile As String, mode As QBFileMode) As String
            Dim companyFile As String = If(String.IsNullOrEmpty(qbFile), QBCompany.DefaultPath(), qbFile)
            Dim check As New QBCompany(companyFile)
            Dim ticket As String = "{" & Guid.NewGuid().ToString() & "}"
            SyncLock sessions
                sessions(ticket) = companyFile
            End SyncLock
            Return ticket
        End Function

        ''' <summary>Answers a qbXML request from the ticket's company file, saved after changes.</summary>
        Public Function ProcessRequest(ticket As String, request As String) As String
            Dim companyFile As String = Nothing
            SyncLock sessions
                If ticket Is Nothing OrElse Not sessions.TryGetValue(ticket, companyFile) Then
                    Throw New Exception("Invalid ticket parameter. The session has not been begun or has ended.")
                End If
                Return New QBCompany(companyFile).Process(request)
            End SyncLock
        End Function

        Public Sub EndSession(ticket As String)
            If ticket Is Nothing Then Return
            SyncLock sessions
                sessions.Remove(ticket)
            End SyncLock
        End Sub

        Public Sub CloseConnection()
        End Sub
    End Class
End Namespace

Namespace QBXMLRP2Lib
    ''' <summary>The type library's name for the request processor.</summary>
    Public Class RequestProcessor2Class
        Inherits Global.Interop.QBXMLRP2.RequestProcessor2
    End Class
End Namespace
