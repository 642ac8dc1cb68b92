' Stand-in for the talreVo job-management server (version-11 JSON API) and for the vendor's
' update service, so that the QuickBooks link can be run and tested on one machine.
'
' One HTTPS listener on 127.0.0.1 serves:
'   POST /api/?input=json and POST /testing/api/?input=json
'        {"method": NAME, "params": {...}} with HTTP Basic credentials (see Api.vb)
'   POST /update/accountsUpdatev11.php
'        <Tasks><CheckVersion>...</CheckVersion></Tasks> or <Tasks><GetAlertMessage>... (UpdateService.vb)
'   GET  /update/<type>/<large>/<small>/QBenterprise.exe
'        the file that the data file names for that version
'
' Everything is answered from one JSON data file (talreVoData.json, see README.md). Calls that
' change something (flags, inserts, saved link version) write the file back at once.
'
' Usage: mono talreVoServer.exe [--port 443] --cert server.pfx [--cert-password ""] --data talreVoData.json

Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Public Module Program

    Private _certificate As X509Certificate2
    Private _store As DataStore
    Private _api As Api
    Private _updates As UpdateService

    Public Function Main(args As String()) As Integer
        Dim port As Integer = 443
        Dim certPath As String = ""
        Dim certPassword As String = ""
        Dim dataPath As String = ""

        Dim i As Integer = 0
        While i < args.Length
            Dim name As String = args(i)
            Dim value As String = If(i + 1 < args.Length, args(i + 1), "")
            Select Case name
                Case "--port"
                    If Not Integer.TryParse(value, port) Then Return Usage("bad port: " & value)
                Case "--cert"
                    certPath = value
                Case "--cert-password"
                    certPassword = value
                Case "--data"
                    dataPath = value
                Case Else
                    Return Usage("unknown argument: " & name)
            End Select
            i += 2
        End While
        If certPath = "" Or dataPath = "" Then Return Usage("--cert and --data are required")

        Try
            _certificate = New X509Certificate2(certPath, certPassword, X509KeyStorageFlags.Exportable)
            If Not _certificate.HasPrivateKey Then Return Usage("the certificate file holds no private key: " & certPath)
            _store = New DataStore(dataPath)
        Catch ex As Exception
            Console.Error.WriteLine("talreVoServer: " & ex.Message)
            Return 1
        End Try
        _api = New Api(_store)
        _updates = New UpdateService(_store)

        Dim listener As New TcpListener(IPAddress.Loopback, port)
        Try
            listener.Start()
        Catch ex As SocketException
            Console.Error.WriteLine("talreVoServer: cannot listen on 127.0.0.1:" & port & ": " & ex.Message)
            Return 1
        End Try
        Log("listening on https://127.0.0.1:" & port & "/ (data " & _store.FilePath & ")")

        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            ThreadPool.QueueUserWorkItem(AddressOf HandleClient, client)
        Loop
    End Function

    Private Function Usage(message As String) As Integer
        Console.Error.WriteLine("talreVoServer: " & message)
        Console.Error.WriteLine("usage: talreVoServer.exe [--port 443] --cert server.pfx [--cert-password PASS] --data talreVoData.json")
        Return 2
    End Function

    Public Sub Log(message As String)
        Console.WriteLine(DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message)
    End Sub

    ''' <summary>
    ''' One request per connection: TLS handshake, read the request, answer with Connection: close.
    ''' </summary>
    Private Sub HandleClient(state As Object)
        Dim client As TcpClient = DirectCast(state, TcpClient)
        Try
            client.ReceiveTimeout = 30000
            client.SendTimeout = 30000
            Using ssl As New SslStream(client.GetStream(), False)
                ssl.AuthenticateAsServer(_certificate, False, SslProtocols.Tls12, False)
                Dim request As HttpRequest = HttpRequest.Read(ssl)
                If request Is Nothing Then Return
                Dim response As HttpResponse = Route(request)
                Log(request.Method & " " & request.Target & " -> " & response.Status & If(request.Note <> "", " " & request.Note, ""))
                response.Write(ssl)
            End Using
        Catch ex As Exception
            Log("connection error: " & ex.Message)
        Finally
            client.Close()
        End Try
    End Sub

    Private Function Route(request As HttpRequest) As HttpResponse
        Dim path As String = request.Path

        If String.Equals(path, "/api/", StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(path, "/api", StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(path, "/testing/api/", StringComparison.OrdinalIgnoreCase) OrElse
           String.Equals(path, "/testing/api", StringComparison.OrdinalIgnoreCase) Then
            If request.Method <> "POST" Then Return HttpResponse.Text(405, "Method Not Allowed", "Only POST is served here.")
            Dim user As String = _api.Authenticate(request.Header("Authorization"))
            If user Is Nothing Then
                Dim challenge As HttpResponse = HttpResponse.Text(401, "Unauthorized", "Access denied. Wrong credentials.")
                challenge.AddHeader("WWW-Authenticate", "Basic realm=""talreVo""")
                Return challenge
            End If
            If Not String.Equals(request.Query("input"), "json", StringComparison.OrdinalIgnoreCase) Then
                Return HttpResponse.Json(Api.ErrorReply(Api.FaultBadRequest, "Only input=json is served."))
            End If
            Dim methodName As String = ""
            Dim reply As String = _api.Handle(request.BodyText(), user, methodName)
            request.Note = "[" & user & "] " & methodName & If(reply.StartsWith("{""result"":null,""error"":{", StringComparison.Ordinal), " (error)", "")
            Return HttpResponse.Json(reply)
        End If

        If String.Equals(path, "/update/accountsUpdatev11.php", StringComparison.OrdinalIgnoreCase) Then
            If request.Method <> "POST" Then Return HttpResponse.Text(405, "Method Not Allowed", "Only POST is served here.")
            Return HttpResponse.Xml(_updates.HandleTasks(request.BodyText()))
        End If

        Dim parts As String() = path.Split("/"c)
        ' "/update/QuickBooks/3/12/QBenterprise.exe" splits into "", update, type, large, small, file.
        If parts.Length = 6 AndAlso parts(1) = "update" AndAlso String.Equals(parts(5), "QBenterprise.exe", StringComparison.OrdinalIgnoreCase) Then
            If request.Method <> "GET" Then Return HttpResponse.Text(405, "Method Not Allowed", "Only GET is served here.")
            Dim file As String = _updates.FindUpdateFile(Uri.UnescapeDataString(parts(2)), parts(3), parts(4))
            If file Is Nothing Then Return HttpResponse.Text(404, "Not Found", "No such update.")
            Return New HttpResponse(200, "OK", "application/octet-stream", IO.File.ReadAllBytes(file))
        End If

        Return HttpResponse.Text(404, "Not Found", "Not found: " & path)
    End Function

End Module

''' <summary>
''' A minimal HTTP/1.1 request: request line, headers, and a body of Content-Length bytes.
''' </summary>
Public Class HttpRequest
    Public Property Method As String = ""
    Public Property Target As String = ""
    Public Property Path As String = ""
    Public Property Body As Byte() = New Byte() {}
    Public Property Note As String = ""
    Private ReadOnly _headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly _query As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Private Const MaxHeaderBytes As Integer = 65536

    Public Function Header(name As String) As String
        Dim value As String = Nothing
        If _headers.TryGetValue(name, value) Then Return value
        Return ""
    End Function

    Public Function Query(name As String) As String
        Dim value As String = Nothing
        If _query.TryGetValue(name, value) Then Return value
        Return ""
    End Function

    Public Function BodyText() As String
        Return Encoding.UTF8.GetString(Body)
    End Function

    ''' <summary>
    ''' Reads one request from the stream. Returns Nothing when the client closed the connection
    ''' before sending a complete header block.
    ''' </summary>
    Public Shared Function Read(stream As Stream) As HttpRequest
        Dim buffer(8191) As Byte
        Dim received As New MemoryStream()
        Dim headerEnd As Integer = -1
        While headerEnd < 0
            Dim count As Integer = stream.Read(buffer, 0, buffer.Length)
            If count <= 0 Then Return Nothing
            received.Write(buffer, 0, count)
            headerEnd = FindHeaderEnd(received.GetBuffer(), CInt(received.Length))
            If headerEnd < 0 AndAlso received.Length > MaxHeaderBytes Then Throw New InvalidDataException("request header too large")
        End While

        Dim all As Byte() = received.ToArray()
        Dim headerText As String = Encoding.ASCII.GetString(all, 0, headerEnd)
        Dim lines As String() = headerText.Split(New String() {vbCrLf}, StringSplitOptions.None)
        Dim requestLine As String() = lines(0).Split(" "c)
        If requestLine.Length < 2 Then Throw New InvalidDataException("bad request line: " & lines(0))

        Dim request As New HttpRequest With {
            .Method = requestLine(0).ToUpperInvariant(),
            .Target = requestLine(1)
        }
        For n As Integer = 1 To lines.Length - 1
            Dim colon As Integer = lines(n).IndexOf(":"c)
            If colon > 0 Then request._headers(lines(n).Substring(0, colon).Trim()) = lines(n).Substring(colon + 1).Trim()
        Next

        Dim questionMark As Integer = request.Target.IndexOf("?"c)
        If questionMark >= 0 Then
            request.Path = request.Target.Substring(0, questionMark)
            For Each pair As String In request.Target.Substring(questionMark + 1).Split("&"c)
                If pair = "" Then Continue For
                Dim equals As Integer = pair.IndexOf("="c)
                If equals < 0 Then
                    request._query(Uri.UnescapeDataString(pair)) = ""
                Else
                    request._query(Uri.UnescapeDataString(pair.Substring(0, equals))) = Uri.UnescapeDataString(pair.Substring(equals + 1).Replace("+", " "))
                End If
            Next
        Else
            request.Path = request.Target
        End If

        ' Only Content-Length frames a request body here, so a body sent with chunked
        ' Transfer-Encoding and no Content-Length is read as empty, whereas an HTTP/1.1 server
        ' must accept chunked bodies.
        Dim length As Integer = 0
        If request.Header("Content-Length") <> "" AndAlso Not Integer.TryParse(request.Header("Content-Length"), length) Then
            Throw New InvalidDataException("bad Content-Length")
        End If

        ' A client that waits for "100 Continue" gets it before the body is read.
        If request.Header("Expect").IndexOf("100-continue", StringComparison.OrdinalIgnoreCase) >= 0 Then
            Dim goOn As Byte() = Encoding.ASCII.GetBytes("HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
            stream.Write(goOn, 0, goOn.Length)
            stream.Flush()
        End If

        Dim body As New MemoryStream()
        Dim already As Integer = all.Length - (headerEnd + 4)
        If already > 0 Then body.Write(all, headerEnd + 4, Math.Min(already, length))
        While body.Length < length
            Dim count As Integer = stream.Read(buffer, 0, CInt(Math.Min(buffer.Length, length - body.Length)))
            If count <= 0 Then Throw New EndOfStreamException("request body cut short")
            body.Write(buffer, 0, count)
        End While
        request.Body = body.ToArray()
        Return request
    End Function

    Private Shared Function FindHeaderEnd(data As Byte(), length As Integer) As Integer
        For n As Integer = 0 To length - 4
            If data(n) = 13 AndAlso data(n + 1) = 10 AndAlso data(n + 2) = 13 AndAlso data(n + 3) = 10 Then Return n
        Next
        Return -1
    End Function
End Class

''' <summary>
''' A complete response, always sent with Content-Length and Connection: close.
''' </summary>
Public Class HttpResponse
    Public Property Status As Integer
    Public Property Reason As String
    Public Property ContentType As String
    Public Property Body As Byte()
    Private ReadOnly _headers As New List(Of KeyValuePair(Of String, String))

    Public Sub New(status As Integer, reason As String, contentType As String, body As Byte())
        Me.Status = status
        Me.Reason = reason
        Me.ContentType = contentType
        Me.Body = body
    End Sub

    Public Shared Function Json(text As String) As HttpResponse
        Return New HttpResponse(200, "OK", "application/json; charset=utf-8", New UTF8Encoding(False).GetBytes(text))
    End Function

    Public Shared Function Xml(text As String) As HttpResponse
        Return New HttpResponse(200, "OK", "text/xml; charset=us-ascii", Encoding.ASCII.GetBytes(text))
    End Function

    Public Shared Function Text(status As Integer, reason As String, message As String) As HttpResponse
        Return New HttpResponse(status, reason, "text/plain; charset=utf-8", New UTF8Encoding(False).GetBytes(message))
    End Function

    Public Sub AddHeader(name As String, value As String)
        _headers.Add(New KeyValuePair(Of String, String)(name, value))
    End Sub

    Public Sub Write(stream As Stream)
        Dim head As New StringBuilder()
        head.Append("HTTP/1.1 ").Append(Status).Append(" "c).Append(Reason).Append(vbCrLf)
        head.Append("Date: ").Append(DateTime.UtcNow.ToString("r")).Append(vbCrLf)
        head.Append("Server: talreVoServer").Append(vbCrLf)
        head.Append("Content-Type: ").Append(ContentType).Append(vbCrLf)
        head.Append("Content-Length: ").Append(Body.Length).Append(vbCrLf)
        For Each header In _headers
            head.Append(header.Key).Append(": ").Append(header.Value).Append(vbCrLf)
        Next
        head.Append("Connection: close").Append(vbCrLf).Append(vbCrLf)
        Dim headBytes As Byte() = Encoding.ASCII.GetBytes(head.ToString())
        stream.Write(headBytes, 0, headBytes.Length)
        stream.Write(Body, 0, Body.Length)
        stream.Flush()
    End Sub
End Class
