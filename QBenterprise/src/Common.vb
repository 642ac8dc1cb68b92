Imports QBenterprise.clsObjects
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Net
Imports System.Xml
Imports System.Net.Security
Imports System.Xml.Serialization

Partial Public Class Common

#Region "Get Company ID"


    ''' <summary>
    ''' Finds which company ID to use on the remote system and fills the shared name and ID arrays
    ''' and the company picker on AccountingLinkMain. A single company yields its ID, and several
    ''' yield "Multiples" so the user must choose. When talrevo_changed is False it yields the
    ''' stored company_ID. It yields "" on an empty answer, on no companies or on a caught
    ''' exception. V11, set beforehand by checkVersion, chooses between a JSON "CompanySearch" call
    ''' and the XML RequestCompanies call.
    ''' </summary>
    Function get_company_id()
        ' V11 picks the protocol: the JSON method-call API when True, the XML Details/Login
        ' request otherwise.
        If AccountingLinkMain.V11 Then
            Try
                ' ServicePointManager is process-wide, so ValidateCertificate stays the
                ' certificate check for every later web request in the process, not just this one.
                ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
                Dim response As String = getsimPROResponse(Nothing, False, "", "CompanySearch", Nothing, False, False, False)

                If response <> "" Then
                    Dim obj As JToken = JObject.Parse(response)
                    ' Each child of the JSON "result" array is one company. A missing "result" key
                    ' makes obj("result") Nothing, and the resulting exception lands in the
                    ' general catch below.
                    Dim results As JEnumerable(Of JToken) = obj("result").Children()
                    Dim companies As IList(Of CompaniesResult) = New List(Of CompaniesResult)
                    For Each result As JToken In results
                        ' Null-valued JSON properties are skipped rather than assigned, so
                        ' CompaniesResult members keep their defaults.
                        Dim JS As New JsonSerializerSettings()
                        JS.NullValueHandling = NullValueHandling.Ignore
                        Dim company As CompaniesResult = JsonConvert.DeserializeObject(Of CompaniesResult)(result.ToString(), JS)
                        companies.Add(company)
                    Next
                    Dim parsedError As Boolean = parseError(response, True)
                    If companies.Count > 0 Then
                        ' i counts companies copied into the shared arrays, so after the loop it
                        ' equals companies.Count, and slot n of company_Name pairs with slot n of
                        ' company_ID_Array.
                        Dim i As Integer = 0
                        For Each company In companies
                            AccountingLinkMain.company_Name(i) = company.CompanyName
                            AccountingLinkMain.company_ID_Array(i) = company.CompanyID
                            i = i + 1
                        Next
                        ' The picker is rebuilt only after the connection settings changed.
                        ' Otherwise the stored company_ID is kept and the fresh arrays only
                        ' refresh the names.
                        If AccountingLinkMain.talrevo_changed = True Then
                            AccountingLinkMain.cb_talrevo_company.Items.Clear()
                            AccountingLinkMain.cb_talrevo_company.Text = ""
                            ' Exactly one company needs no choice, so its name goes on the label,
                            ' the picker is disabled and its ID comes back directly.
                            If i = 1 Then
                                AccountingLinkMain.lbl_talrevo_company_name.Text = companies(0).CompanyName
                                AccountingLinkMain.cb_talrevo_company.Enabled = False
                                writeLogToTalreVo("", "Info", "talreVo Company Changed", AppLogEnum.App_Info_result, "")
                                writeLogToTalreVo("", "Info", "talreVo Host: " & AccountingLinkMain.talreVoConnectionInfo.host, AppLogEnum.App_Info_result, "")
                                writeLogToTalreVo("", "Info", "talreVo Company: " & AccountingLinkMain.company_Name(AccountingLinkMain.talreVoConnectionInfo.selectedCompany), AppLogEnum.App_Info_result, "")
                                writeLogToTalreVo("", "Info", "talreVo Country: " & AccountingLinkMain.talreVoVersion.Country, AppLogEnum.App_Info_result, "")
                                writeLogToTalreVo("", "Info", "talreVo Version: " & AccountingLinkMain.talreVoVersion.Gen & "." & AccountingLinkMain.talreVoVersion.Minor, AppLogEnum.App_Info_result, "")
                                Return AccountingLinkMain.company_ID_Array(0)
                            ElseIf i > 1 Then
                                AccountingLinkMain.lbl_talrevo_company_name.Text = "Please Select Company:"
                                AccountingLinkMain.cb_talrevo_company.Enabled = True
                                For Each company In companies
                                    AccountingLinkMain.cb_talrevo_company.Items.Add(company.CompanyName)
                                Next
                                Return "Multiples"
                            End If
                            AccountingLinkMain.talrevo_changed = False
                        Else
                            Return AccountingLinkMain.company_ID
                        End If
                    End If
                End If
            Catch e As Net.WebException
                ' All three handlers do the same thing: they put the message into txttoadd, log it
                ' as an error and fall through to the final Return "".
                Dim st As StackTrace = New StackTrace(e, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & e.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Catch e As UriFormatException
                Dim st As StackTrace = New StackTrace(e, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & e.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Catch ex As System.Exception
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            End Try
        Else
            Try
                ServicePointManager.ServerCertificateValidationCallback = AddressOf ValidateCertificate
                ' The XML request is built in memory and ends up shaped like
                ' <Details><Login><User/><Pass/>[<CompanyID/>]</Login><RequestCompanies><Search/></RequestCompanies></Details>.
                Dim MemStream As New System.IO.MemoryStream()
                Dim XMLWriter As XmlWriter = XmlWriter.Create(MemStream)
                XMLWriter.WriteStartElement("Details")
                XMLWriter.WriteStartElement("Login")
                XMLWriter.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                XMLWriter.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
                ' The CompanyID element is added to the login block only for connection types "L"
                ' and "S", using simprolite_ID.
                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                    XMLWriter.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If
                XMLWriter.WriteEndElement()
                XMLWriter.WriteStartElement("RequestCompanies")
                XMLWriter.WriteElementString("Search", "")
                XMLWriter.WriteEndElement()
                XMLWriter.WriteEndElement()
                ' Closing the writer flushes the XML into MemStream, which has to happen before
                ' the stream is handed to getsimPROResponse.
                XMLWriter.Close()
                Dim response As String = getsimPROResponse(MemStream, False, "", "", Nothing, True, False, False)
                ' An HTML page counts as no usable answer, like an empty string, and the method
                ' returns the stored company_ID unchanged.
                If response <> "" And Not response.Contains("<!DOCTYPE html>") Then
                    ' Anything before the first "<" is dropped so LoadXml starts at markup. For
                    ' example, "  <Details>…" becomes "<Details>…".
                    response = response.Substring(response.IndexOf("<"))
                    Dim i As Int16 = 0
                    Dim newresponse() As String
                    ' The reply is split on CRLF only to inspect its third line. A reply with
                    ' fewer than three lines makes newresponse(2) throw, which the general catch
                    ' logs.
                    newresponse = Split(response, vbCrLf)
                    AccountingLinkMain.CompanyIDErrorCheck = ""
                    ' A closing </Companies> already on the third line is taken to mean an empty
                    ' list. CompanyIDErrorCheck is set to "error" and "Multiples" is returned, so
                    ' the caller does not go on with a blank ID.
                    If InStr(newresponse(2), "</Companies>") Then
                        AccountingLinkMain.txttoadd = "Error: Could not get a list of company names from talreVo. Please contact talreVo Support."
                        writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
                        AccountingLinkMain.CompanyIDErrorCheck = "error"
                        Return "Multiples"
                    Else
                        Dim doc As New System.Xml.XmlDocument
                        doc.LoadXml(response)
                        ' "//Company" is an absolute XPath, so it matches Company elements
                        ' anywhere in the document, not only under the first Companies element. If
                        ' no Companies element exists, Item(0) is Nothing and the general catch
                        ' handles it.
                        Dim the_result_nodelist As XmlNodeList = doc.GetElementsByTagName("Companies").Item(0).SelectNodes("//Company")
                        For xc As Integer = 0 To the_result_nodelist.Count - 1
                            If the_result_nodelist.Item(xc).SelectSingleNode("./CompanyName") IsNot Nothing Then
                                AccountingLinkMain.company_Name(i) = decodeXML(the_result_nodelist.Item(xc).SelectSingleNode("./CompanyName").InnerText, False)
                            End If
                            ' i advances only when an ID node exists. A name read for a node
                            ' without an ID stays in slot i and is overwritten by the next node's
                            ' name.
                            If the_result_nodelist.Item(xc).SelectSingleNode("./ID") IsNot Nothing Then
                                AccountingLinkMain.company_ID_Array(i) = the_result_nodelist.Item(xc).SelectSingleNode("./ID").InnerText
                                i = i + 1
                            End If
                        Next
                        ' This branch follows the same single/multiple/unchanged rules as the JSON
                        ' branch, but it reads names back from the shared array instead of from a
                        ' result list.
                        If AccountingLinkMain.talrevo_changed = True Then
                            AccountingLinkMain.cb_talrevo_company.Items.Clear()
                            AccountingLinkMain.cb_talrevo_company.Text = ""
                            If i = 1 Then
                                AccountingLinkMain.lbl_talrevo_company_name.Text = AccountingLinkMain.company_Name(0)
                                AccountingLinkMain.cb_talrevo_company.Enabled = False
                                Return AccountingLinkMain.company_ID_Array(0)
                            ElseIf i > 1 Then
                                AccountingLinkMain.lbl_talrevo_company_name.Text = "Please Select Company:"
                                AccountingLinkMain.cb_talrevo_company.Enabled = True
                                For a As Int16 = 0 To i - 1
                                    AccountingLinkMain.cb_talrevo_company.Items.Add(AccountingLinkMain.company_Name(a))
                                Next
                                Return "Multiples"
                            End If
                            AccountingLinkMain.talrevo_changed = False
                        Else
                            Return AccountingLinkMain.company_ID
                        End If
                    End If
                Else
                    ' Empty or HTML replies keep the current selection by returning the stored
                    ' company_ID.
                    Return AccountingLinkMain.company_ID
                End If
            Catch e As Net.WebException
                Dim st As StackTrace = New StackTrace(e, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & e.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Catch e As UriFormatException
                Dim st As StackTrace = New StackTrace(e, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & e.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Catch ex As System.Exception
                Dim st As StackTrace = New StackTrace(ex, True)
                AccountingLinkMain.txttoadd = "Error Getting Company ID: " & ex.Message
                writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            End Try
        End If
        ' Reached after a caught exception, after an empty JSON reply, or when no company was
        ' found while talrevo_changed was True.
        Return ""
    End Function

#End Region

#Region "AddressHelpers"

    ''' <summary>
    ''' Builds the address lines to send on: the client name first, then Address1, both passed
    ''' through correctXML. Address1 is cut to 41 characters in the caller's collection, and a note
    ''' is added to warning.
    ''' </summary>
    Function returnQBAddress(MYOBAddress As System.Collections.Specialized.NameValueCollection, thisClientName As String, thisContactName As String, ByRef warning As String)
        Dim FinalAddress As New ArrayList
        ' The "Address1" key must be present, since a missing key gives Nothing and .Length
        ' throws. For a 50-character line, Substring(0, 41) keeps characters 0–40 and drops the
        ' last 9.
        If MYOBAddress("Address1").Length > 41 Then
            MYOBAddress("Address1") = MYOBAddress("Address1").Substring(0, 41)
            warning = warning & "Client Mail Address Line 1 truncated to " & MYOBAddress("Address1")
        End If
        ' Index 0 is always the client name and index 1 the address line, so callers can rely on
        ' that order.
        FinalAddress.Add(correctXML(thisClientName))
        FinalAddress.Add(correctXML(MYOBAddress("Address1")))
        Return FinalAddress
    End Function

    ''' <summary>
    ''' Returns a new list holding the address lines that are not equal to the client name or the
    ''' contact name, keeping their order. The input list is left as it is, and an empty input gives
    ''' an empty list.
    ''' </summary>
    Function returnAddress(thisAddress As ArrayList, thisClientName As String, thisContactName As String)
        Dim NewAddress As New ArrayList
        If thisAddress.Count > 0 Then
            For Each address As String In thisAddress
                ' The comparison ignores case. For example, with client "Acme Pty" and lines
                ' {"ACME PTY", "1 Main St"}, only "1 Main St" is kept.
                If String.Compare(address, thisClientName, True) = 0 Or String.Compare(address, thisContactName, True) = 0 Then
                Else
                    NewAddress.Add(address)
                End If
            Next
        End If
        Return NewAddress
    End Function

#End Region

#Region "Check Version"


    ''' <summary>
    ''' Detects the server generation and returns it split into a talreVoVersionInfo. The JSON
    ''' VersionRetrieve call is tried first, and an empty reply falls back to the XML RequestVersion
    ''' request. The method leaves V11 True only when the generation is 11 or higher, and other
    ''' methods read V11 to pick a protocol. On failure it assumes 10.3.0.
    ''' </summary>
    Function checkVersion(Optional host As String = "")
        Dim FinaliSPVersion As New talreVoVersionInfo
        Dim talreVoAddress As String
        ' An explicit host lets a candidate address be tested before it is saved into
        ' talreVoConnectionInfo.
        If host = "" Then
            talreVoAddress = AccountingLinkMain.talreVoConnectionInfo.host
        Else
            talreVoAddress = host
        End If
        Try
            writeLogToTalreVo("", "Event", "Checking for Version 11", AppLogEnum.App_Info_result, "")
            Dim method As Object = "VersionRetrieve"
            Dim versionResponse As New VersionResult
            ' V11 is set True for the JSON attempt and is recomputed from the parsed generation
            ' after all branches.
            AccountingLinkMain.V11 = True
            Dim response As String = getsimPROResponse(Nothing, False, talreVoAddress, method, Nothing, False, False, True)

            ' On a credentials failure the setup wizard runs and the call is retried once. The
            ' host is re-read from the connection settings only when no explicit host was passed,
            ' because the wizard may have changed it.
            If response.Contains("Access denied. Wrong credentials") Then
                AccountingLinkMain.run_setup_wizard()
                If host = "" Then talreVoAddress = AccountingLinkMain.talreVoConnectionInfo.host
                response = getsimPROResponse(Nothing, False, talreVoAddress, method, Nothing, False, False, True)
            End If
            ' A non-empty reply is taken to be JSON, and its "result" object is deserialized into
            ' VersionResult. An empty reply means the JSON endpoint gave nothing, so the XML
            ' protocol is tried.
            If response <> "" Then
                Dim obj As JToken = JObject.Parse(response)("result")
                Dim JS As New JsonSerializerSettings()
                JS.NullValueHandling = NullValueHandling.Ignore
                versionResponse = JsonConvert.DeserializeObject(Of VersionResult)(obj.ToString(), JS)
                Dim parsedError As Boolean = parseError(response, False)
            Else
                writeLogToTalreVo("", "Event", "Checking for Version 10", AppLogEnum.App_Info_result, "")
                AccountingLinkMain.V11 = False
                Dim MemStream As New System.IO.MemoryStream()
                Dim XMLWriter As XmlWriter = XmlWriter.Create(MemStream)

                XMLWriter.WriteStartElement("Details")
                XMLWriter.WriteStartElement("Login")
                XMLWriter.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                XMLWriter.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
                XMLWriter.WriteEndElement()
                XMLWriter.WriteStartElement("RequestVersion")
                XMLWriter.WriteElementString("Search", "")
                XMLWriter.WriteEndElement()
                XMLWriter.WriteEndElement()
                XMLWriter.Close()
                response = getsimPROResponse(MemStream, False, "", "", Nothing, True, False, False)
                If response <> "" And Not response.Contains("<!DOCTYPE html>") Then
                    response = response.Substring(response.IndexOf("<"))

                    Dim doc As New System.Xml.XmlDocument
                    doc.LoadXml(response)
                    Dim the_result_nodelist As XmlNodeList = doc.GetElementsByTagName("Versions").Item(0).SelectNodes("//Version")
                    Dim thisNode As XmlNode = the_result_nodelist.Item(0)
                    ' XmlSerializer for VersionResult expects a root element named VersionResult,
                    ' so the first Version node's tags are renamed before it is deserialized.
                    Dim serializer As XmlSerializer = New XmlSerializer(versionResponse.GetType)
                    Dim xmlString As String = thisNode.OuterXml
                    xmlString = xmlString.Replace("<Version>", "<VersionResult>")
                    xmlString = xmlString.Replace("</Version>", "</VersionResult>")
                    versionResponse = serializer.Deserialize(New System.IO.StringReader(xmlString))
                End If

            End If
            ' VB treats Nothing = "" as True, so a VersionResult left unfilled by an empty or HTML
            ' XML reply also gets the default "10.10.3" with a blank country.
            If versionResponse.VersionNumber = "" Then
                versionResponse.VersionNumber = "10.10.3"
                versionResponse.Country = ""
            End If
            ' The version string is split on dots into Gen, Major, Minor, Bugfix, Stage_type and
            ' Stage_number in that order.
            Dim iSPVersion As Object = Split(versionResponse.VersionNumber, ".")
            ' Short version strings are normal. For "10.10.3", Gen="10", Major="10" and Minor="3";
            ' then iSPVersion(3) throws, and the empty catch leaves Bugfix and the stage fields at
            ' their defaults.
            Try
                FinaliSPVersion.Gen = iSPVersion(0)
                FinaliSPVersion.Major = iSPVersion(1)
                FinaliSPVersion.Minor = iSPVersion(2)
                FinaliSPVersion.Bugfix = iSPVersion(3)
                FinaliSPVersion.Stage_type = iSPVersion(4)
                FinaliSPVersion.Stage_number = iSPVersion(5)
            Catch ex As System.Exception
            End Try

            Try
                FinaliSPVersion.Country = versionResponse.Country
            Catch ex As System.Exception

            End Try

            Try
                ' In US country mode the version label is left blank. Otherwise it shows only
                ' Gen.Major, for example "Current talreVo Version: 10.10".
                If AccountingLinkMain.QBHostInfo.CountryMode = "US" Then
                    AccountingLinkMain.lbl_talrevo_version.Text = ""
                Else
                    AccountingLinkMain.lbl_talrevo_version.Text = "Current talreVo Version: " & FinaliSPVersion.Gen & "." & FinaliSPVersion.Major
                End If
            Catch ex As System.Exception

            End Try

        Catch ex As System.Exception
            ' Any earlier failure, including a JSON parse error, leaves the caller with a usable
            ' 10.3.0 version and a generic "10.x" label.
            FinaliSPVersion.Gen = "10"
            FinaliSPVersion.Major = "3"
            FinaliSPVersion.Minor = "0"
            AccountingLinkMain.lbl_talrevo_version.Text = "Current talreVo Version: " & "10.x"
        End Try
        ' V11 is reset and then set from the parsed generation, so its final value reflects this
        ' check rather than the temporary True set above.
        AccountingLinkMain.V11 = False
        ' Gen is a string here, so this is a string comparison with "11". For generation 11 or
        ' higher the add-on's version is reported to the server; otherwise the dependents option
        ' is hidden.
        If FinaliSPVersion.Gen >= "11" Then
            AccountingLinkMain.V11 = True
            saveAccountingLinkVersion(talreVoAddress)
        Else
            AccountingLinkMain.cb_load_dependents.Visible = False

        End If
        Return FinaliSPVersion
    End Function

    ''' <summary>
    ''' Reports the add-on's own version to the server with a JSON
    ''' "VersionSaveAccountingLinkVersion" call that carries CompanyID, PackageType and
    ''' LargeRevision.SmallRevision. Every error is swallowed, the reply is read but ignored, and
    ''' True is returned in all cases.
    ''' </summary>
    Function saveAccountingLinkVersion(thisWebAddress As String)
        Dim strRequest As String = ""
        thisWebAddress = "https://" & thisWebAddress & "/api/?input=json"
        Try
            Dim sb As New Text.StringBuilder()
            Dim sw As New System.IO.StringWriter()
            Dim jw As New JsonTextWriter(sw)
            With jw
                .Formatting = Newtonsoft.Json.Formatting.Indented
                .WriteStartObject()
                .WritePropertyName("method")
                .WriteValue("VersionSaveAccountingLinkVersion")
                .WritePropertyName("params")
                .WriteStartObject()
                .WritePropertyName("CompanyID")
                ' CInt requires company_ID to be numeric. A blank or non-numeric ID throws before
                ' any request is made, the exception is swallowed, and nothing is sent.
                .WriteValue(CInt(AccountingLinkMain.company_ID))
                .WritePropertyName("PackageType")
                .WriteValue(AccountingLinkMain.accountingLinkType)
                .WritePropertyName("AccountingLinkVersion")
                .WriteValue(AccountingLinkMain.LargeRevision & "." & AccountingLinkMain.SmallRevision)
                .WriteEndObject()
                ' WriteEnd closes the outer object, after the params object was closed just above,
                ' so the JSON is complete before the string is taken.
                .WriteEnd()
            End With
            Dim writtenContent = sw.GetStringBuilder().ToString()
            sw.Close()
            jw.Flush()
            strRequest = writtenContent

            ' Create a new 'WebRequest' Object.
            Dim webRequestObject As Net.WebRequest = Net.WebRequest.Create(thisWebAddress)
            Dim myNetworkCredential As New Net.NetworkCredential()
            myNetworkCredential.UserName = AccountingLinkMain.txt_talrevo_username.Text
            myNetworkCredential.Password = AccountingLinkMain.txt_talrevo_password.Text

            webRequestObject.Credentials = myNetworkCredential
            ' Assign the POST value  to the 'Method' property of 'WebRequest'.
            webRequestObject.Method = "POST"
            ' The content type follows V11. checkVersion calls this only after setting V11 True,
            ' so from there the body is sent as application/json.
            If AccountingLinkMain.V11 Then
                webRequestObject.ContentType = "application/json"
            Else
                webRequestObject.ContentType = "text/xml"
            End If
            Dim RequestBytes As Array = System.Text.Encoding.UTF8.GetBytes(strRequest)
            ' Timeout is in milliseconds, so 110000 allows 110 seconds for the request and
            ' response.
            webRequestObject.Timeout = 110000 ' Add Timeouts
            ' Get and set proxy 
            If AccountingLinkMain.cb_proxy.Checked = True Then
                Dim proxyObject As Net.WebProxy
                ' With a port, the proxy is built from host and port. Without one, the text is
                ' used as the proxy address, and the True argument bypasses the proxy for local
                ' addresses.
                If AccountingLinkMain.txt_proxyport.Text <> "" Then
                    proxyObject = New Net.WebProxy(AccountingLinkMain.txt_proxy.Text, CInt(AccountingLinkMain.txt_proxyport.Text))
                Else
                    proxyObject = New Net.WebProxy(AccountingLinkMain.txt_proxy.Text, True)
                End If

                ' Proxy credentials are set only when both user name and password are filled in.
                ' Otherwise the proxy gets no explicit credentials.
                If AccountingLinkMain.txt_proxyUN.Text <> "" And AccountingLinkMain.txt_proxyPass.Text <> "" Then
                    proxyObject.Credentials = New System.Net.NetworkCredential(AccountingLinkMain.txt_proxyUN.Text, AccountingLinkMain.txt_proxyPass.Text)
                End If

                webRequestObject.Proxy = proxyObject
            End If
            ' ContentLength must be set before GetRequestStream, because the request headers are
            ' fixed once the stream is opened.
            webRequestObject.ContentLength = RequestBytes.Length
            Dim requestStream As IO.Stream = webRequestObject.GetRequestStream()

            requestStream.Write(RequestBytes, 0, RequestBytes.Length)
            requestStream.Close()

            ' Get response  
            Dim respon As WebResponse = webRequestObject.GetResponse()

            ' Get the response stream into a reader
            Dim reader As New IO.StreamReader(respon.GetResponseStream(), System.Text.Encoding.UTF8)

            ' Read the whole contents and return as a string
            Dim response As String = reader.ReadToEnd()
            ' The reply body is read to the end and closed only so the connection is released. Its
            ' content does not affect the result.
            reader.Close()
            respon.Close()
        Catch ex As Exception

        End Try
        ' Callers cannot tell from this value whether the report reached the server.
        Return True
    End Function

#End Region

End Class
