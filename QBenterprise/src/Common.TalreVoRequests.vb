Imports System.IO
Imports System.Net
Imports System.Text

Imports System.Windows.Forms
Imports System.Xml
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports INIFileParser
Imports System.Security.Cryptography
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Management
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions

Partial Public Class Common

    ''' <summary>
    ''' Runs the connection test shown in txt_test and returns True only when at least one company
    ''' was read from the reply. The V11 path parses a JSON company list, and any other setting
    ''' parses a line-based XML reply. Either way the company names and IDs are stored in
    ''' company_Name and company_ID_Array from index 0, in reply order.
    ''' </summary>
    Public Function test_talrevo()
        Dim stepsComplete As Boolean = False

        'Begin talreVo connection test
        AccountingLinkMain.txt_test.Text = "-----------------------------------------------" & vbCrLf.ToString
        AccountingLinkMain.txt_test.Text += "TESTING CONNECTION TO talreVo" & vbCrLf.ToString
        AccountingLinkMain.txt_test.Text += "Opening communications to talreVo..." & vbCrLf.ToString
        ' Lets the text box repaint before the request blocks the UI thread. The request can run
        ' up to the 110 second timeout set in getsimPROResponse.
        Application.DoEvents()

        Try

            If AccountingLinkMain.V11 = True Then


                ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

                ' The optional list is Nothing, so the JSON params object is sent empty. isTest
                ' routes a 401 message into txt_test instead of a message box.
                Dim result As String = getsimPROResponse(Nothing, False, "", "CompanySearch", Nothing, False, True)
                write_debug("[test_talrevo] :: V11 RESPONSE: ")
                write_debug(result)

                ' An empty string is what getsimPROResponse returns on any failure or when no host
                ' is set. The test then falls through and returns False without adding a message
                ' of its own.
                If result <> "" Then

                    ' A reply with no "result" member falls back to an empty array, so the loop
                    ' below adds nothing and u stays empty.
                    Dim converted = If(JObject.Parse(result).Item("result"), New JArray()).Children

                    Dim u As IList(Of CompaniesResult) = New List(Of CompaniesResult)()

                    For Each i As JToken In converted

                        Dim serializerSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}

                        Dim a As CompaniesResult = JsonConvert.DeserializeObject(Of CompaniesResult)(i.ToString, serializerSettings)

                        u.Add(a)
                    Next

                    ' Companies are deserialized before the error check. If parseError finds an
                    ' "error" object, it writes the FAILED line to txt_test itself, and that list
                    ' is discarded.
                    If parseError(result, True) Then
                        stepsComplete = False
                        Return stepsComplete
                    Else

                        If u.Count > 0 Then
                            Dim i As Integer = 0

                            For Each company As CompaniesResult In u

                                AccountingLinkMain.company_Name(i) = (company.CompanyName)
                                AccountingLinkMain.company_ID_Array(i) = (company.CompanyID)

                                i = i + 1
                            Next


                            ' After the loop, i equals the company count. With one company, its
                            ' name also goes on the company label. With more, only the list is
                            ' written.
                            If i = 1 Then
                                AccountingLinkMain.txt_test.Text += "SUCCESS - connected to " & decodeXML(u(0).CompanyName, False) & vbCrLf.ToString
                                writeLogToTalreVo("", "Info", "talreVo Test Success: " & decodeXML(u(0).CompanyName, False), AppLogEnum.App_Info_result)
                                AccountingLinkMain.lbl_talrevo_company_name.Text = decodeXML(u(0).CompanyName, False)
                                stepsComplete = True
                            Else
                                AccountingLinkMain.txt_test.Text += "SUCCESS - Multiple companies found:" & vbCrLf
                                writeLogToTalreVo("", "Info", "talreVo Test Success: Multiple companies found", AppLogEnum.App_Info_result)

                                Dim y As Short = 0
                                For Each company As CompaniesResult In u
                                    AccountingLinkMain.txt_test.Text += decodeXML(company.CompanyName, False) & ", "
                                    AccountingLinkMain.txttoadd = y.ToString & ": " & decodeXML(company.CompanyName, False) & vbCrLf
                                    y += 1
                                Next
                                ' Drops the trailing ", " left by the loop. For example, "A, B, "
                                ' becomes "A, B".
                                AccountingLinkMain.txt_test.Text = AccountingLinkMain.txt_test.Text.Substring(0, AccountingLinkMain.txt_test.Text.Length - 2)
                                AccountingLinkMain.txt_test.Text += vbCrLf
                                stepsComplete = True
                            End If
                        End If
                    End If

                End If

            Else


                ' The callback is process-wide, so it also applies to every later request this
                ' program makes.
                ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

                Dim xmlRequest As MemoryStream = New MemoryStream()
                Dim writer As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(xmlRequest)

                writer.WriteStartElement("Details")
                writer.WriteStartElement("Login")
                ' The test uses what is typed in the username and password boxes now, not the
                ' saved talreVoConnectionInfo values that the exist checks send.
                writer.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                writer.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If
                writer.WriteEndElement()


                ' For type "E" the company goes inside RequestCompanies using company_ID. Types
                ' "L" and "S" send simprolite_ID in the Login block instead.
                writer.WriteStartElement("RequestCompanies")
                writer.WriteElementString("Search", "")
                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If
                writer.WriteEndElement()
                writer.WriteEndElement()

                writer.Close()

                Dim result As String = getsimPROResponse(xmlRequest, False, "", "", Nothing)
                write_debug("[test_talrevo] :: V10 RESPONSE: ")
                write_debug(result)

                If result = "" Then
                    stepsComplete = False
                    Return stepsComplete
                End If

                'Initialize variables
                result = result.Substring(result.IndexOf("<"))

                Dim y As Short = 0
                ' The checks below depend on line positions, so the reply must be split on CRLF. A
                ' reply with fewer than five lines makes the index checks throw into the Catch.
                Dim responsearray As String() = Split(result, vbCrLf)
                Dim x As Long

                'Look for error
                If InStr(responsearray(2), "</Companies>") Then
                    AccountingLinkMain.txt_test.Text += "talreVo Test Failed: No companies returned." & vbCrLf
                    AccountingLinkMain.txttoadd = "talreVo Test Failed: No companies returned."
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
                    stepsComplete = False
                    Return stepsComplete
                ElseIf InStr(result, "Account details specified are incorrect") Then
                    AccountingLinkMain.txt_test.Text += "Incorrect username/password specified." & vbCrLf & "Please re-type your talreVo username and password, then save your settings." & vbCrLf
                    AccountingLinkMain.txttoadd = "talreVo Test Failed: Incorrect username/password specified."
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
                    stepsComplete = False
                    Return stepsComplete
                ElseIf InStr(responsearray(2), "<Error>") Then
                    Dim u As String
                    ' The message is cut out by position: 11 characters are dropped from the front
                    ' and 10 from the end. For example, a 30-character fifth line leaves
                    ' characters 11 to 19, which is 9 characters.
                    u = responsearray(4).Substring(11)
                    AccountingLinkMain.txt_test.Text += "FAILED - " & u.Substring(0, u.Length - 10) & vbCrLf
                    AccountingLinkMain.txttoadd = "talreVo Test Failed: " & u.Substring(0, u.Length - 10)
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
                    stepsComplete = False
                    Return stepsComplete
                End If

                'No errors.  Get company data

                x = 0
                ' Each Company block is expected to hold a CompanyName line right after it, or one
                ' line later, followed somewhere by an ID line. stepsComplete becomes True as soon
                ' as one ID is read.
                While x < responsearray.Length
                    If InStr(responsearray(x), "<Company>") Then
                        x += 1
                        If InStr(responsearray(x), "</CompanyName>") Then
                            Dim strcompname As String
                            ' The value runs from the first ">" to the next "<" at or after index
                            ' 13. For "<CompanyName>Acme</CompanyName>", ">" is at 12 and "<" at
                            ' 17, so Substring(13, 4) gives "Acme".
                            strcompname = responsearray(x).Substring(responsearray(x).IndexOf(">") + 1, responsearray(x).IndexOf("<", 13) - responsearray(x).IndexOf(">") - 1)
                            AccountingLinkMain.company_Name(y) = decodeXML(strcompname, False)
                        Else
                            x += 1
                        End If
                        Do
                            x += 1
                        Loop Until InStr(responsearray(x), "</ID>")
                        Dim strcompid As String
                        ' The same scheme for the ID, searching from index 5. For "<ID>42</ID>",
                        ' ">" is at 3 and "<" at 6, so Substring(4, 2) gives "42".
                        strcompid = responsearray(x).Substring(responsearray(x).IndexOf(">") + 1, responsearray(x).IndexOf("<", 5) - responsearray(x).IndexOf(">") - 1)
                        AccountingLinkMain.company_ID_Array(y) = strcompid
                        y = y + 1
                        stepsComplete = True
                    Else
                        x += 1
                    End If
                End While

                ' When y is 0 and no error matched, nothing is written and the method returns
                ' False.
                If y = 1 Then
                    AccountingLinkMain.txt_test.Text += "SUCCESS - connected to " & decodeXML(AccountingLinkMain.company_Name(0), False) & vbCrLf.ToString
                    writeLogToTalreVo("", "Info", "talreVo Test Success: " & decodeXML(AccountingLinkMain.company_Name(0), False), AppLogEnum.App_Info_result)
                    AccountingLinkMain.lbl_talrevo_company_name.Text = decodeXML(AccountingLinkMain.company_Name(0), False)
                End If

                If y > 1 Then
                    AccountingLinkMain.txt_test.Text += "SUCCESS - Multiple companies found:" & vbCrLf
                    writeLogToTalreVo("", "Info", "talreVo Test Success: Multiple companies found", AppLogEnum.App_Info_result)
                    ' x is reused here as the loop index over the stored companies.
                    For x = 0 To y - 1
                        AccountingLinkMain.txt_test.Text += decodeXML(AccountingLinkMain.company_Name(x), False) & ", "
                        AccountingLinkMain.txttoadd = x.ToString & ": " & decodeXML(AccountingLinkMain.company_Name(x), False) & vbCrLf
                    Next
                    AccountingLinkMain.txt_test.Text = AccountingLinkMain.txt_test.Text.Substring(0, AccountingLinkMain.txt_test.Text.Length - 2)
                    AccountingLinkMain.txt_test.Text += vbCrLf
                End If
            End If

        Catch ex1 As WebException
            AccountingLinkMain.txt_test.Text += "FAILED " & ex1.Message & vbCrLf
            AccountingLinkMain.txttoadd = "talreVo Test Failed: " & ex1.Message & " Host: " & AccountingLinkMain.txt_talrevo_server.Text
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
            stepsComplete = False
        Catch ex As UriFormatException
            AccountingLinkMain.txt_test.Text += "FAILED " & ex.Message & vbCrLf
            AccountingLinkMain.txttoadd = "talreVo Test Failed: " & ex.Message & " Host: " & AccountingLinkMain.txt_talrevo_server.Text
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
            stepsComplete = False
        Catch ex As Exception
            AccountingLinkMain.txt_test.Text += "FAILED " & ex.Message & vbCrLf
            AccountingLinkMain.txttoadd = "talreVo Test Failed: " & ex.Message & " Host: " & AccountingLinkMain.txt_talrevo_server.Text
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
            stepsComplete = False

        End Try
        Return stepsComplete
    End Function

    ''' <summary>
    ''' Formats one log line, appends it to the history box, then appends it to the log file named
    ''' by getLogFileName in Log_file_Dir. The method is Shared, so it can be called without a
    ''' Common instance.
    ''' </summary>
    Public Shared Function writeLogToTalreVo(reference As String, type As String, message As String, Optional result As Integer = AppLogEnum.Error_Result, Optional linenumber As String = "")
        Try
            Dim logFileName As String = getLogFileName()

            logFileName = AccountingLinkMain.Log_file_Dir & logFileName & ".log"
            Dim l_result As String = ""

            ' A result value with no matching Case leaves the tag empty. l_result is still ""
            ' here, so concatenating it adds nothing.
            Select Case result
                Case AppLogEnum.Error_Result
                    l_result = "[error] " & l_result
                Case AppLogEnum.Success_Result
                    l_result = "[tran_success] " & l_result
                Case AppLogEnum.Warning_Result
                    l_result = "[warning] " & l_result
                Case AppLogEnum.Failed_Result
                    l_result = "[tran_fail] " & l_result
                Case AppLogEnum.Version_Success
                    l_result = "[tran_ver_success] " & l_result
                Case AppLogEnum.Version_Failed
                    l_result = "[tran_ver_fail] " & l_result
                Case AppLogEnum.Flag_Success
                    l_result = "[tran_flag_success] " & l_result
                Case AppLogEnum.Flag_Failed
                    l_result = "[tran_flag_fail] " & l_result
                Case AppLogEnum.App_Warning_result
                    l_result = "[app_warning] " & l_result
                Case AppLogEnum.App_Info_result
                    l_result = "[app_info] " & l_result
                Case AppLogEnum.Default_result
                    l_result = "[debug] " & l_result
            End Select

            ' The timestamp comes from Now converted to text with the current culture. A line
            ' looks like "<time> :: [error]  :: Error :: message", with " (ref) :: " inserted
            ' before the message when a reference is given.
            l_result = Now() & " :: " & l_result & " :: " & type & " :: "

            If reference <> "" Then
                l_result = l_result & " (" & reference & ") :: "
            End If

            l_result = l_result & message

            ' The history box is updated before the file write. The entry therefore still shows on
            ' screen when writing the file fails.
            AccountingLinkMain.txt_history.AppendText(l_result & vbCrLf)

            Dim txtwriter As StreamWriter
            ' Passing True appends to the file and creates it when it does not exist.
            txtwriter = New StreamWriter(logFileName, True)
            txtwriter.WriteLine(l_result)
            txtwriter.Close()
        Catch ex As Exception
            ' Each failed write shows its own blocking message box, so repeated failures prompt
            ' once per call.
            MsgBox("Warning: Unable to save the log file." & vbCrLf.ToString + ex.Message)
        End Try

        ' Returns True even when the write failed, so the return value says nothing about success.
        Return True
    End Function

    ''' <summary>
    ''' Builds the request body, posts it to the talreVo host and returns the reply text. It returns
    ''' "" when no host is set or on any exception. V11 sends JSON built from procedure and
    ''' optionals. Otherwise the caller's finished XML stream is sent as is.
    ''' </summary>
    Public Function getsimPROResponse(xmlRequest As MemoryStream, Optional useWeb2 As Boolean = False, Optional otherHost As String = "", Optional procedure As String = "", Optional optionals As IList(Of ExtraList) = Nothing, Optional ByVal sendCompanyID As Boolean = True, Optional ByVal isTest As Boolean = False, Optional ByVal supressErrors As Boolean = False)
        Try
            'Initialize variables
            If AccountingLinkMain.talreVoConnectionInfo.fullHost <> "https://" Then
                'Add the staff interface path for the full connection
                Dim surl As String = AccountingLinkMain.talreVoConnectionInfo.fullHost

                ' The base URL is fullHost plus /api/, or /testing/api/ when test mode is ticked,
                ' for V11. Older servers use /staff/interface/.
                If AccountingLinkMain.V11 = True Then
                    If AccountingLinkMain.cb_testmode.Checked = True Then
                        surl = surl & "/testing/api/"
                    Else
                        surl = surl & "/api/"
                    End If

                Else
                    surl = surl & "/staff/interface/"
                End If

                ' otherHost replaces fullHost completely but keeps the same path rules, with https
                ' forced.
                If otherHost <> "" Then

                    If AccountingLinkMain.V11 = True Then
                        If AccountingLinkMain.cb_testmode.Checked = True Then
                            surl = "https://" & otherHost.ToString & "/testing/api/"
                        Else
                            surl = "https://" & otherHost.ToString & "/api/"
                        End If

                    Else
                        surl = "https://" & otherHost.ToString & "/staff/interface/"
                    End If

                End If


                write_debug("[getsimPROResponse] :: URL: ")
                write_debug(surl)

                'Initialize XML converter
                Dim result2 As String = ""
                Dim request As WebRequest
                Dim responseArray As Array
                Dim response As WebResponse

                Dim sWriter As StringWriter
                Dim writer As JsonWriter

                ' The V11 body has the shape {"method": procedure, "params": {...}}, with one
                ' param for each list entry.
                If AccountingLinkMain.V11 = True Then
                    surl = surl & "?input=json"

                    Dim sb As New StringBuilder()


                    sWriter = New StringWriter()


                    writer = New JsonTextWriter(sWriter)
                    writer.Formatting = Newtonsoft.Json.Formatting.Indented
                    writer.WriteStartObject()
                    writer.WritePropertyName("method")
                    writer.WriteValue(procedure)
                    writer.WritePropertyName("params")
                    writer.WriteStartObject()
                    If Not optionals Is Nothing Then

                        Dim value As String


                        For Each combinedoptional In optionals

                            ' A CompanyID entry always sends company_ID converted to Integer,
                            ' whatever the entry's own value. Callers therefore pass an empty
                            ' value. A non-numeric company_ID throws, and the method returns "".
                            If combinedoptional.key = "CompanyID" Then
                                writer.WritePropertyName("CompanyID")
                                writer.WriteValue(CType(AccountingLinkMain.company_ID, Integer))
                            Else

                                value = combinedoptional.type
                                ' The declared type chooses the JSON type. An entry whose type is
                                ' not one of these five is left out of params with no error.
                                ' Converting "" as Integer throws.
                                Select Case value
                                    Case "Integer"
                                        writer.WritePropertyName(combinedoptional.key)
                                        writer.WriteValue(CType(combinedoptional.value, Integer))
                                    Case "String"
                                        writer.WritePropertyName(combinedoptional.key)
                                        writer.WriteValue(CType(combinedoptional.value, String))
                                    Case "Double"
                                        writer.WritePropertyName(combinedoptional.key)
                                        writer.WriteValue(CType(combinedoptional.value, Double))
                                    Case "Boolean"
                                        writer.WritePropertyName(combinedoptional.key)
                                        writer.WriteValue(CType(combinedoptional.value, Boolean))
                                    Case "Array"
                                        writer.WritePropertyName(combinedoptional.key)
                                        Dim R As String()

                                        ' Array values are split on "|". For example, "a|b" is
                                        ' sent as ["a","b"].
                                        R = combinedoptional.value.ToString.Split(New [Char]() {"|"c})
                                        writer.WriteStartArray()
                                        For Each EST In R
                                            writer.WriteValue(EST)
                                        Next
                                        writer.WriteEndArray()

                                End Select
                            End If

                        Next
                    End If

                    writer.WriteEndObject()
                    writer.WriteEnd()

                    Dim output As String = sWriter.GetStringBuilder().ToString()
                    sWriter.Close()

                    writer.Flush()
                    result2 = output
                    If AccountingLinkMain.debug = True Then
                        writeLogToTalreVo("", "", "Message Sent: " & result2 & vbCrLf, "10")
                    End If

                Else
                    Dim str As String
                    str = ""
                    ' XmlWriter.Create writes UTF-8 with a byte order mark by default. Read as
                    ' ASCII, those three bytes become "???", which the next line removes. Any
                    ' other non-ASCII character also becomes "?".
                    str = System.Text.Encoding.ASCII.GetString(xmlRequest.ToArray) 'old format
                    str = str.Replace("???", "")
                    ' The password element is masked before logging. Singleline lets the match
                    ' span line breaks, and the lazy match stops at the first closing tag.
                    write_debug("    XML Request: " & Regex.Replace(str, "<Pass>.*?</Pass>", "<Pass>********</Pass>", RegexOptions.Singleline))
                    result2 = str
                End If

                write_debug("[getsimPROResponse] :: POST DATA: ")
                write_debug(Regex.Replace(result2, "<Pass>.*?</Pass>", "<Pass>********</Pass>", RegexOptions.Singleline))

                'Try To Connect talreVo API server
                request = WebRequest.Create(surl)
                ' V11 authenticates with HTTP credentials from the text boxes. V10 sends the
                ' credentials inside the XML body instead.
                If AccountingLinkMain.V11 = True Then
                    Dim credentials As New NetworkCredential With {
                                .UserName = AccountingLinkMain.txt_talrevo_username.Text,
                                .Password = AccountingLinkMain.txt_talrevo_password.Text
                            }
                    request.Credentials = credentials
                End If

                request.Method = "POST"


                If AccountingLinkMain.V11 = True Then
                    request.ContentType = "application/json"
                Else
                    request.ContentType = "text/xml"
                End If

                'Define buffer
                If AccountingLinkMain.V11 = True Then
                    ' The body is encoded to match each format: UTF-8 for JSON, ASCII for the
                    ' older XML.
                    responseArray = System.Text.Encoding.UTF8.GetBytes(result2)
                Else
                    responseArray = System.Text.Encoding.ASCII.GetBytes(result2)
                End If
                ' Timeout is in milliseconds, so this allows 110 seconds for the response.
                request.Timeout = 110000

                If AccountingLinkMain.cb_proxy.Checked = True Then
                    Dim pxy As WebProxy
                    ' With a port, the proxy is host plus port. Without one, it is the address
                    ' alone, with local addresses bypassed. A non-numeric port makes CInt throw,
                    ' and the method returns "".
                    If AccountingLinkMain.txt_proxyport.Text <> "" Then
                        pxy = New WebProxy(AccountingLinkMain.txt_proxy.Text, CInt(AccountingLinkMain.txt_proxyport.Text))
                    Else
                        pxy = New WebProxy(AccountingLinkMain.txt_proxy.Text, True)
                    End If

                    ' Proxy credentials are set only when both the user and password boxes are
                    ' filled.
                    If AccountingLinkMain.txt_proxyUN.Text <> "" And AccountingLinkMain.txt_proxyPass.Text <> "" Then
                        pxy.Credentials = New NetworkCredential(AccountingLinkMain.txt_proxyUN.Text, AccountingLinkMain.txt_proxyPass.Text)
                    End If
                    request.Proxy = pxy
                End If


                ' ContentLength must be set before the request stream is opened.
                request.ContentLength = responseArray.Length

                Dim dataStream As Stream = request.GetRequestStream()
                dataStream.Write(responseArray, 0, responseArray.Length)
                dataStream.Close()

                ' GetResponse throws for a non-success status, so an error reply body is never
                ' returned. It ends in the Catch below as "".
                response = request.GetResponse()
                Using response
                    If AccountingLinkMain.V11 = True Then
                        Dim result As String
                        Using reader As New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8)
                            result = reader.ReadToEnd()
                        End Using

                        write_debug("[getsimPROResponse] :: V11 Response: ")
                        write_debug(result)
                        Return result
                    Else
                        Dim result As String
                        Using reader As New StreamReader(response.GetResponseStream(), System.Text.Encoding.ASCII)
                            result = reader.ReadToEnd()
                        End Using
                        result = decodeXML(result, True)

                        write_debug("[getsimPROResponse] :: V10 Response: ")
                        write_debug(result)
                        Return result
                    End If
                End Using


            Else
                Return ""
            End If


        Catch ex As Exception
            ' supressErrors only skips the log entry. The 401 notice below still appears.
            If supressErrors = False Then
                AccountingLinkMain.txttoadd = "Error getting response from talreVo: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result)
            End If

            ' A 401 is detected by searching the exception message for "(401) Unauthorized".
            ' isTest decides whether the notice goes to txt_test or to a message box.
            If ex.Message.IndexOf("(401) Unauthorized") >= 0 Then
                If isTest Then
                    AccountingLinkMain.txt_test.AppendText("talreVo Authentication Details are Invalid.  Please check your username and password." & vbCrLf)
                Else
                    MsgBox("talreVo Authentication Details are Invalid.  Please check your username and password.")
                End If
            End If

            Return ""

        End Try

    End Function

End Class
