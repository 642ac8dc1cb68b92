Imports System.Reflection
Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Security.Cryptography
Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Sends one employee to talreVo and returns the new ID as a string. When V11 is set, a JSON
    ''' "EmployeeInsert" is POSTed straight to v11WebAddress and the ID comes back as "EMP" plus the
    ''' reply's result. Otherwise an XML Tasks document goes through common.getsimPROResponse and
    ''' the raw ID is read from its Status nodes. On success totalEmployeesExported, passed ByRef,
    ''' goes up by one. The function returns "" when no ID was obtained. A V11 error reply is thrown
    ''' rather than returned.
    ''' </summary>
    Function doEmployeeImportIntosimPRO(ByVal thisEmployee As EmployeeResult, ByVal v11WebAddress As String, ByRef totalEmployeesExported As Integer)

        ' The debug dump walks every public property of the employee by reflection and writes one
        ' "name :: value" line for each.
        If debug = True Then
            common.write_debug("[doEmployeeImportIntosimPRO] :: INPUT: ")
            common.write_debug(" :: Employee to Send: ")

            Dim properties() As PropertyInfo = thisEmployee.GetType.GetProperties()
            For Each item As PropertyInfo In properties
                common.write_debug(item.Name & " :: " & item.GetValue(thisEmployee, Nothing).ToString)
            Next
            common.write_debug(" :: Web Address: " & v11WebAddress)
            common.write_debug(" :: Total Exported: " & totalEmployeesExported)
        End If

        ' responseInfo stays "" on every path that does not reach a success branch, so the caller
        ' gets an empty string for an empty V11 reply or a V10 Errors reply.
        Dim responseInfo As String = ""
        Dim responseFromServer As String = ""
        Dim json As String = ""

        ' V11 picks the wire format. The If branch talks JSON over a WebRequest built here, and
        ' the Else branch builds the older XML Tasks request.
        If V11 = True Then


            'Lets build JSON to send to talreVo
            Dim myJSON As New StringBuilder
            ' The JsonTextWriter writes into this StringWriter, and the finished text is read back
            ' from its StringBuilder once the outer object is closed.
            Dim outputStream As New StringWriter()

            Dim writer As JsonWriter = New JsonTextWriter(outputStream)
            ' Indented layout only changes whitespace in the body and the debug log. The contact
            ' import leaves it off and sends compact JSON.
            writer.Formatting = Newtonsoft.Json.Formatting.Indented
            'Start Object
            writer.WriteStartObject()
            ' The finished body has the shape
            ' {"method":"EmployeeInsert","params":{"CompanyID":n,"EmployeeDetails":{...,"Export":"1"}}}.
            writer.WritePropertyName("method")
            writer.WriteValue("EmployeeInsert")
            writer.WritePropertyName("params")
            writer.WriteStartObject()
            writer.WritePropertyName("CompanyID")
            ' CInt converts company_ID before anything is sent. A value that is not numeric throws
            ' InvalidCastException here, and no request is made.
            writer.WriteValue(CInt(company_ID))
            writer.WritePropertyName("EmployeeDetails")
            writer.WriteStartObject()

            writer.WritePropertyName("EmployeeName")
            writer.WriteValue(thisEmployee.EmployeeName)
            writer.WritePropertyName("HomeAddress")
            writer.WriteValue(thisEmployee.HomeAddress)
            writer.WritePropertyName("HomeSuburb")
            writer.WriteValue(thisEmployee.HomeSuburb)
            writer.WritePropertyName("HomeState")
            writer.WriteValue(thisEmployee.HomeState)
            writer.WritePropertyName("HomePostcode")
            writer.WriteValue(thisEmployee.HomePostcode)
            writer.WritePropertyName("HomeCountry")
            writer.WriteValue(thisEmployee.HomeCountry)
            writer.WritePropertyName("Phone1")
            writer.WriteValue(thisEmployee.Phone1)
            writer.WritePropertyName("Fax")
            writer.WriteValue(thisEmployee.Fax)
            writer.WritePropertyName("Email")
            writer.WriteValue(thisEmployee.Email)
            writer.WritePropertyName("Mobile")
            writer.WriteValue(thisEmployee.Mobile)
            writer.WritePropertyName("TaxFileNo")
            writer.WriteValue(thisEmployee.TaxFileNo)
            writer.WritePropertyName("AccountName")
            writer.WriteValue(thisEmployee.AccountName)
            writer.WritePropertyName("BSB")
            writer.WriteValue(thisEmployee.BSB)
            writer.WritePropertyName("AccountNo")
            writer.WriteValue(thisEmployee.AccountNo)
            ' Both dates are only written when non-empty, so a blank date leaves the property out
            ' of the object rather than sending "". In VB a Nothing string also equals "", so
            ' Nothing is left out the same way.
            If Not thisEmployee.DOC = "" Then
                writer.WritePropertyName("DateOfCommencement")
                writer.WriteValue(thisEmployee.DOC)
            End If
            If Not thisEmployee.DOB = "" Then
                writer.WritePropertyName("DateOfBirth")
                writer.WriteValue(thisEmployee.DOB)
            End If
            ' Export goes out as the string "1", not as the number 1.
            writer.WritePropertyName("Export")
            writer.WriteValue("1")

            'end  of employee details object
            writer.WriteEndObject()
            'end  of params
            writer.WriteEndObject()

            'Close the main object and build the string
            writer.WriteEnd()
            ' The text is read after WriteEnd has closed the outermost object, so the string holds
            ' the complete JSON document.
            Dim jsonOutput = outputStream.GetStringBuilder().ToString()
            outputStream.Close()
            writer.Flush()

            json = jsonOutput

            If debug = True Then
                common.write_debug("[doEmployeeImportIntosimPRO] :: PROCESSING: ")
                common.write_debug(" :: json Request: ")
                common.write_debug(json)

            End If

            'Create request.
            Dim request As WebRequest = WebRequest.Create(v11WebAddress)
            Dim credentials As New NetworkCredential()
            ' The credentials are read from the form's text boxes at the moment of each call, so
            ' edits made on the form apply to the next employee sent.
            credentials.UserName = txt_talrevo_username.Text 'NOtE: This setting is from the settings form. They are stored passwords for AccountingLink proper
            credentials.Password = txt_talrevo_password.Text
            request.Credentials = credentials
            request.Method = "POST"
            If V11 Then
                request.ContentType = "application/json"
            Else
                request.ContentType = "text/xml"
            End If

            Dim encoding As Byte()
            If V11 Then
                encoding = System.Text.Encoding.UTF8.GetBytes(json)
            Else
                encoding = System.Text.Encoding.ASCII.GetBytes(json)
            End If

            ' WebRequest.Timeout is in milliseconds, so 110000 allows 110 seconds for both
            ' GetRequestStream and GetResponse.
            request.Timeout = 110000

            'Add proxy information if set in control panel
            If cb_proxy.Checked = True Then
                '--Proxy required to do an export?
                Dim proxobj As WebProxy
                ' A filled port is converted with CInt, so a port box holding non-numeric text
                ' throws before the request is sent. With no port, the WebProxy(address, True)
                ' overload is used, which bypasses the proxy for local addresses.
                If txt_proxyport.Text <> "" Then
                    proxobj = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    proxobj = New WebProxy(txt_proxy.Text, True)
                End If

                ' Proxy credentials are attached only when both the user name and the password
                ' boxes are filled. With either one empty, the proxy is used without credentials.
                If txt_proxyUN.Text <> "" And txt_proxyPass.Text <> "" Then
                    proxobj.Credentials =
                        New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If

                request.Proxy = proxobj
            End If

            ' ContentLength must equal the byte count and be set before GetRequestStream. With
            ' UTF-8 a name holding "é" takes two bytes, so the byte count can exceed the character
            ' count.
            request.ContentLength = encoding.Length

            ' The request stream is closed before GetResponse so the body is complete when the
            ' reply is requested.
            Dim requestStream As Stream = request.GetRequestStream()
            requestStream.Write(encoding, 0, encoding.Length)
            requestStream.Close()

            ' GetResponse throws a WebException for HTTP error statuses, so those never reach the
            ' empty-reply branch below and instead propagate to the caller.
            Dim response As WebResponse = request.GetResponse()


            ' The reply is decoded as UTF-8, matching the encoding of the JSON request body.
            responseFromServer = New StreamReader(response.GetResponseStream(), System.Text.Encoding.UTF8).ReadToEnd()

            'response will be json string
            If Not responseFromServer = "" Then
                If debug = True Then
                    common.write_debug("[doEmployeeImportIntosimPRO] :: RESPONSE: ")
                    common.write_debug(" :: json Response: ")
                    common.write_debug(responseFromServer)

                End If

                'An error reply is thrown, for the caller to report as a failed employee.
                If common.parseError(responseFromServer) Then Throw New ApplicationException(txttoadd)
                'We need to parse the response for the job ID.
                Dim valueOfResult = JObject.Parse(responseFromServer)("result")

                'This should be the employee ID.
                responseInfo = "EMP" & valueOfResult.ToString

                ' The counter rises only after the reply has parsed and held no error, so a thrown
                ' reply is never counted.
                totalEmployeesExported += 1

                Dim this_text As String = "Employee: " & thisEmployee.EmployeeName & " - Successful. "
                initial_import_progress.AppendText(this_text & vbNewLine)

                common.writeLogToTalreVo(thisEmployee.EmployeeName, "Initial Import", this_text, AppLogEnum.Success_Result, "")

            Else
                If debug = True Then
                    common.write_debug("[doEmployeeImportIntosimPRO] :: NO RESPONSE: ")
                End If

                ' An empty reply is logged twice: once as a general Error and once as a
                ' Failed_Result against the employee's name. The return value stays "".
                txttoadd = "Error getting response from talreVo: No Response Returned"
                common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")

                Dim this_text As String = "ERROR Employee: " & thisEmployee.EmployeeName & " - NOT Successful. "
                initial_import_progress.AppendText(this_text & vbNewLine)

                common.writeLogToTalreVo(thisEmployee.EmployeeName, "Initial Import", this_text, AppLogEnum.Failed_Result, "")

            End If

            '-------- V10 LOGIC HERE---------------------
        Else

            ' ServicePointManager.ServerCertificateValidationCallback is process-wide, so
            ' assigning it here also applies to later HTTPS requests made anywhere in this
            ' process.
            Dim myCallback As Net.Security.RemoteCertificateValidationCallback = AddressOf ValidateCertificate

            ServicePointManager.ServerCertificateValidationCallback = myCallback

            ' The XmlWriter buffers into this MemoryStream. It must be closed before the stream is
            ' handed on, otherwise part of the document may still sit in the writer's buffer.
            Dim stream1 As MemoryStream = New MemoryStream()
            Dim requestWriter As XmlWriter = XmlWriter.Create(stream1)

            ' The request has the shape
            ' <Tasks><Login><User/><Pass/>[CompanyID]</Login><InsertEmployee>[CompanyID]
            ' fields</InsertEmployee></Tasks>.
            requestWriter.WriteStartElement("Tasks")

            'Add Login
            requestWriter.WriteStartElement("Login")
            requestWriter.WriteElementString("User", talreVoConnectionInfo.username)
            requestWriter.WriteElementString("Pass", talreVoConnectionInfo.password)
            ' Where CompanyID goes depends on talreVoType. "L" and "S" put simprolite_ID inside
            ' Login, and "E" puts company_ID inside InsertEmployee. Any other type sends no
            ' CompanyID at all.
            If talreVoConnectionInfo.talreVoType = "L" Or talreVoConnectionInfo.talreVoType = "S" Then
                requestWriter.WriteElementString("CompanyID", simprolite_ID)
            End If

            requestWriter.WriteEndElement()


            requestWriter.WriteStartElement("InsertEmployee")
            If talreVoConnectionInfo.talreVoType = "E" Then
                requestWriter.WriteElementString("CompanyID", Me.company_ID)
            End If

            ' The V10 element names differ from the V11 property names. The employee's name goes
            ' in CompanyName, and the home address fields go in the Mail elements.
            requestWriter.WriteElementString("CompanyName", thisEmployee.EmployeeName)
            requestWriter.WriteElementString("MailAddress", thisEmployee.HomeAddress)
            requestWriter.WriteElementString("MailSuburb", thisEmployee.HomeSuburb)
            requestWriter.WriteElementString("MailState", thisEmployee.HomeState)
            requestWriter.WriteElementString("MailPostCode", thisEmployee.HomePostcode)
            requestWriter.WriteElementString("Country", thisEmployee.HomeCountry)
            requestWriter.WriteElementString("Phone1", thisEmployee.Phone1)
            requestWriter.WriteElementString("Mobile", thisEmployee.Mobile)
            requestWriter.WriteElementString("Fax", thisEmployee.Fax)
            requestWriter.WriteElementString("Email", thisEmployee.Email)
            requestWriter.WriteElementString("TaxFileNo", thisEmployee.TaxFileNo)
            requestWriter.WriteElementString("AccountName", thisEmployee.AccountName)
            requestWriter.WriteElementString("BSB", thisEmployee.BSB)
            requestWriter.WriteElementString("AccountNo", thisEmployee.AccountNo)
            ' As in the JSON branch, blank dates leave out their elements, and the V10 names here
            ' are DOC and DOB.
            If Not thisEmployee.DOC = "" Then
                requestWriter.WriteElementString("DOC", thisEmployee.DOC)
            End If
            If Not thisEmployee.DOB = "" Then
                requestWriter.WriteElementString("DOB", thisEmployee.DOB)
            End If


            requestWriter.WriteEndElement()

            requestWriter.WriteEndElement()

            requestWriter.Close()

            If debug = True Then
                common.write_debug("[doEmployeeImportIntosimPRO] :: V10 REQUEST: ")
                common.write_debug(" :: XML Response: ")
                common.write_debug(stream1.ToString)

            End If

            ' The finished stream is handed to common.getsimPROResponse, and the text it returns
            ' is the reply parsed below.
            responseFromServer = common.getsimPROResponse(stream1, False, "", "", Nothing, True, False, False)

            If debug = True Then
                common.write_debug("[doEmployeeImportIntosimPRO] :: V10 RESPONSE: ")
                common.write_debug(" :: XML Response: ")
                common.write_debug(responseFromServer)

            End If

            ' Everything before the first "<" is dropped so the text starts at the XML. If the
            ' reply holds no "<" at all, IndexOf gives -1 and Substring throws
            ' ArgumentOutOfRangeException.
            responseFromServer = responseFromServer.Substring(responseFromServer.IndexOf("<"))
            responseFromServer = common.decodeXML(responseFromServer, True)
            'Name and Name & Sons is firing off a warning about illegal characters.
            'Lets do this rather than load a entire file mapping
            responseFromServer = Replace(responseFromServer, " & ", " &amp; ", , , CompareMethod.Binary)

            ' LoadXml throws XmlException on text that is not well-formed, and the earlier Replace
            ' only repairs ampersands with a space on each side. "Smith & Sons" becomes "Smith
            ' &amp; Sons", while "A&B" is left as it stands.
            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml(responseFromServer)

            Dim list As XmlNodeList
            ' GetElementsByTagName finds Errors at any depth. The "//Error" XPath is absolute, so
            ' it searches the whole document and not only the first Errors node. Each Message
            ' found overwrites tmpErrMsg, so only the last one is reported.
            list = doc.GetElementsByTagName("Errors")
            If list.Count > 0 Then
                Dim lilist As XmlNodeList = list.Item(0).SelectNodes("//Error")
                Dim i As Integer = 0
                Dim tmpErrMsg As String = ""
                While (i < lilist.Count)
                    If Not lilist(i).SelectSingleNode("./Message") Is Nothing Then
                        tmpErrMsg = lilist(i).SelectSingleNode("./Message").InnerText

                    End If
                    i += 1
                End While

                ' DoEvents lets the status label repaint in the middle of the import loop. It also
                ' runs any queued input events before the next line.
                lbl_import_status.Text = "ERROR: Import of Employee " & thisEmployee.EmployeeName & " Not Successful"
                Application.DoEvents()

                Dim txt_append As String = "ERROR: Employee: " & thisEmployee.EmployeeName & " - Not Successful. " & tmpErrMsg
                initial_import_progress.AppendText(txt_append & vbNewLine)

                common.writeLogToTalreVo(thisEmployee.EmployeeName, "Initial Import", txt_append, AppLogEnum.Failed_Result, "")
                ' Only V10 failures are written to the import log. The V10 success branch writes
                ' to the progress box and talreVo log only.
                common.write_importlog(txt_append)

            Else
                list = doc.GetElementsByTagName("InsertEmployee")
                ' "//Status" also searches the whole document, and the last Status that has an ID
                ' child sets responseInfo. Unlike the V11 path, no "EMP" prefix is added to this
                ' ID.
                Dim lilist As XmlNodeList = list.Item(0).SelectNodes("//Status")
                Dim i As Integer = 0
                While (i < lilist.Count)
                    If Not lilist(i).SelectSingleNode("./ID") Is Nothing Then
                        responseInfo = lilist(i).SelectSingleNode("./ID").InnerText

                    End If
                    i += 1
                End While

                Dim txt_append As String = "Employee: " & thisEmployee.EmployeeName & " - Successful. "
                initial_import_progress.AppendText(txt_append & vbNewLine)

                common.writeLogToTalreVo(thisEmployee.EmployeeName, "Initial Import", txt_append, AppLogEnum.Success_Result, "")

                totalEmployeesExported += 1

            End If

        End If

        ' The function has no As clause, so it returns Object. The value is always a String:
        ' "EMP"-prefixed for V11, bare for V10, or "".
        Return responseInfo


    End Function

    ''' <summary>
    ''' Client wrapper: the JSON method becomes "AccRecContactInsert" with "AccRecContactDetails",
    ''' the V10 element becomes InsertClient, and a returned ID 17 comes back as "CLI17".
    ''' </summary>
    Function doClientImportIntosimPRO(ByVal thisClient As AccRecResult, ByVal v11WebAddress As String, ByRef totalClientsExported As Integer)
        Return doContactImportIntoTalreVo("Client", "AccRecContact", "CLI", thisClient.AccRecContactName, thisClient, v11WebAddress, totalClientsExported)
    End Function

    ''' <summary>
    ''' Supplier wrapper: the JSON method becomes "AccPayContactInsert" with "AccPayContactDetails",
    ''' the V10 element becomes InsertSupplier, and the ID is prefixed with "SUP".
    ''' </summary>
    Function doSupplierImportIntosimPRO(ByVal thisSupplier As AccPayResult, ByVal v11WebAddress As String, ByRef totalSuppliersExported As Integer)
        Return doContactImportIntoTalreVo("Supplier", "AccPayContact", "SUP", thisSupplier.AccPayContactName, thisSupplier, v11WebAddress, totalSuppliersExported)
    End Function

    ''' <summary>
    ''' Inserts one QuickBooks client or supplier into talreVo as the employee import does: the
    ''' record's fields go out as the kind's insert (JSON for version 11, XML before), and the new
    ''' ID comes back with idPrefix, or "" when the insert failed.
    ''' </summary>
    Private Function doContactImportIntoTalreVo(ByVal kind As String, ByVal v11Prefix As String, ByVal idPrefix As String, ByVal contactName As String, ByVal thisRecord As Object, ByVal v11WebAddress As String, ByRef totalExported As Integer) As String
        ' failure stays "" on success, and any other value, even a single space, marks the call as
        ' failed. Its text is appended to the error line, so a V10 Errors node with no Message
        ' yields "... - Not Successful. ".
        Dim responseInfo As String = ""
        Dim failure As String = ""
        ' The fields of the record, without its talreVo ID, its raw json and what XML leaves out.
        Dim fields As New List(Of PropertyInfo)
        ' The filter keeps every property except those whose names end in "ContactID", the one
        ' named "json", and any marked XmlIgnore. For example, AccRecContactID is never sent.
        ' GetProperties returns properties in no guaranteed order, so the field order in the
        ' request may vary.
        For Each prop As PropertyInfo In thisRecord.GetType.GetProperties()
            If Not prop.Name.EndsWith("ContactID") And prop.Name <> "json" And Not Attribute.IsDefined(prop, GetType(Serialization.XmlIgnoreAttribute)) Then fields.Add(prop)
        Next

        If V11 = True Then
            Dim outputStream As New StringWriter()
            Dim writer As JsonWriter = New JsonTextWriter(outputStream)
            ' The body has the same shape as the employee insert but is built from v11Prefix. For
            ' a client it is
            ' {"method":"AccRecContactInsert","params":{"CompanyID":n,"AccRecContactDetails":{...,"Export":"1"}}}.
            writer.WriteStartObject()
            writer.WritePropertyName("method")
            writer.WriteValue(v11Prefix & "Insert")
            writer.WritePropertyName("params")
            writer.WriteStartObject()
            writer.WritePropertyName("CompanyID")
            writer.WriteValue(CInt(company_ID))
            writer.WritePropertyName(v11Prefix & "Details")
            writer.WriteStartObject()
            For Each prop As PropertyInfo In fields
                writer.WritePropertyName(prop.Name)
                ' WriteValue(Object) writes each value by its runtime type. Numbers and booleans
                ' keep their JSON types, and a Nothing property is written as null.
                writer.WriteValue(prop.GetValue(thisRecord, Nothing))
            Next
            writer.WritePropertyName("Export")
            writer.WriteValue("1")
            writer.WriteEndObject()
            writer.WriteEndObject()
            writer.WriteEnd()
            Dim json As String = outputStream.GetStringBuilder().ToString()
            If debug = True Then common.write_debug("[doContactImportIntoTalreVo] :: json Request: " & json)

            Dim request As WebRequest = WebRequest.Create(v11WebAddress)
            request.Credentials = New NetworkCredential(txt_talrevo_username.Text, txt_talrevo_password.Text)
            request.Method = "POST"
            request.ContentType = "application/json"
            request.Timeout = 110000
            If cb_proxy.Checked = True Then
                Dim proxobj As WebProxy
                If txt_proxyport.Text <> "" Then
                    proxobj = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    proxobj = New WebProxy(txt_proxy.Text, True)
                End If
                If txt_proxyUN.Text <> "" And txt_proxyPass.Text <> "" Then
                    proxobj.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If
                request.Proxy = proxobj
            End If
            Dim encoding As Byte() = System.Text.Encoding.UTF8.GetBytes(json)
            request.ContentLength = encoding.Length
            Dim requestStream As Stream = request.GetRequestStream()
            requestStream.Write(encoding, 0, encoding.Length)
            requestStream.Close()
            ' GetResponse throws on HTTP error statuses. Such a call leaves before the logging at
            ' the end, so neither a success line nor a failure line is written for it.
            Dim responseFromServer As String = New StreamReader(request.GetResponse().GetResponseStream(), System.Text.Encoding.UTF8).ReadToEnd()
            If debug = True Then common.write_debug("[doContactImportIntoTalreVo] :: json Response: " & responseFromServer)

            ' There are three outcomes here: an empty reply, an error reply, and a parsed result.
            ' An error reply fails through the shared tail with txttoadd as the message text
            ' instead of being thrown, unlike the employee import.
            If responseFromServer = "" Then
                txttoadd = "Error getting response from talreVo: No Response Returned"
                common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
                failure = " " & txttoadd
            ElseIf common.parseError(responseFromServer) Then
                failure = " " & txttoadd
            Else
                ' The result token's text is joined to the prefix, so a result of 42 with idPrefix
                ' "CLI" gives "CLI42".
                responseInfo = idPrefix & JObject.Parse(responseFromServer)("result").ToString
            End If
        Else
            ' As in the employee import, this sets the process-wide certificate callback on every
            ' V10 call.
            Dim myCallback As Net.Security.RemoteCertificateValidationCallback = AddressOf ValidateCertificate
            ServicePointManager.ServerCertificateValidationCallback = myCallback

            Dim stream1 As MemoryStream = New MemoryStream()
            Dim requestWriter As XmlWriter = XmlWriter.Create(stream1)
            requestWriter.WriteStartElement("Tasks")
            requestWriter.WriteStartElement("Login")
            requestWriter.WriteElementString("User", talreVoConnectionInfo.username)
            requestWriter.WriteElementString("Pass", talreVoConnectionInfo.password)
            If talreVoConnectionInfo.talreVoType = "L" Or talreVoConnectionInfo.talreVoType = "S" Then
                requestWriter.WriteElementString("CompanyID", simprolite_ID)
            End If
            requestWriter.WriteEndElement()
            ' kind names the insert element, so "Client" gives InsertClient and "Supplier" gives
            ' InsertSupplier. The CompanyID rules by talreVoType are the same as for employees.
            requestWriter.WriteStartElement("Insert" & kind)
            If talreVoConnectionInfo.talreVoType = "E" Then
                requestWriter.WriteElementString("CompanyID", Me.company_ID)
            End If
            ' Version 10 takes the element names that the record's XmlElement attributes give.
            For Each prop As PropertyInfo In fields
                Dim element As Serialization.XmlElementAttribute = Attribute.GetCustomAttribute(prop, GetType(Serialization.XmlElementAttribute))
                ' The element name comes from the property's XmlElement attribute when it has one,
                ' otherwise from the property name. CStr(Nothing) is "", so a property with no
                ' value still writes an element with empty content.
                requestWriter.WriteElementString(If(element Is Nothing, prop.Name, element.ElementName), CStr(prop.GetValue(thisRecord, Nothing)))
            Next
            requestWriter.WriteEndElement()
            requestWriter.WriteEndElement()
            requestWriter.Close()

            Dim responseFromServer As String = common.getsimPROResponse(stream1, False, "", "", Nothing, True, False, False)
            If debug = True Then common.write_debug("[doContactImportIntoTalreVo] :: V10 Response: " & responseFromServer)
            ' This is the same clean-up as in the employee import: trim to the first "<", pass
            ' through common.decodeXML, then escape space-surrounded ampersands before LoadXml.
            responseFromServer = responseFromServer.Substring(responseFromServer.IndexOf("<"))
            responseFromServer = common.decodeXML(responseFromServer, True)
            responseFromServer = Replace(responseFromServer, " & ", " &amp; ", , , CompareMethod.Binary)

            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml(responseFromServer)
            Dim list As XmlNodeList = doc.GetElementsByTagName("Errors")
            ' failure is set to a space first, so the presence of an Errors node alone marks the
            ' call as failed. The absolute "//Error" search means the last Message anywhere in the
            ' document becomes the reported text.
            If list.Count > 0 Then
                failure = " "
                For Each errorNode As XmlNode In list.Item(0).SelectNodes("//Error")
                    If Not errorNode.SelectSingleNode("./Message") Is Nothing Then failure = " " & errorNode.SelectSingleNode("./Message").InnerText
                Next
                lbl_import_status.Text = "ERROR: Import of " & kind & " " & contactName & " Not Successful"
                Application.DoEvents()
            Else
                ' The insert element is looked up by the same "Insert" & kind name that was sent.
                ' The last Status with an ID child sets responseInfo, with idPrefix in front.
                For Each statusNode As XmlNode In doc.GetElementsByTagName("Insert" & kind).Item(0).SelectNodes("//Status")
                    If Not statusNode.SelectSingleNode("./ID") Is Nothing Then responseInfo = idPrefix & statusNode.SelectSingleNode("./ID").InnerText
                Next
            End If
        End If

        ' Both protocols share this tail, so each call appends exactly one line to
        ' initial_import_progress. Only a failure is also written to the import log, and only a
        ' success increments the ByRef total.
        Dim this_text As String
        If failure = "" Then
            totalExported += 1
            this_text = kind & ": " & contactName & " - Successful. "
            common.writeLogToTalreVo(contactName, "Initial Import", this_text, AppLogEnum.Success_Result, "")
        Else
            this_text = "ERROR: " & kind & ": " & contactName & " - Not Successful." & failure
            common.writeLogToTalreVo(contactName, "Initial Import", this_text, AppLogEnum.Failed_Result, "")
            common.write_importlog(this_text)
        End If
        initial_import_progress.AppendText(this_text & vbNewLine)
        Return responseInfo
    End Function

    ''' <summary>
    ''' Builds the NewCardInfo for one MYOB customer, copying RecordID, Name and the old CardID.
    ''' CardID is set only when thisID is not empty. With noOutput True nothing is shown or logged,
    ''' and only the card is filled. The ByRef record is read and never changed.
    ''' </summary>
    Function addNewClientCardID(ByRef thisRecord As MYOBCustomer, ByVal thisID As String, Optional ByVal noOutput As Boolean = False) As NewCardInfo

        Dim newCard As New NewCardInfo

        newCard.RecordID = thisRecord.RecordID
        newCard.Name = thisRecord.Name
        newCard.OldCardID = thisRecord.CardID

        If noOutput = False Then

            ' In VB, Nothing compares equal to String.Empty, so a Nothing ID takes the
            ' not-imported branch just as "" does.
            If Not thisID = String.Empty Then
                newCard.CardID = thisID

                lbl_import_status.Text = "Import of Client " & thisRecord.Name & " Successful"

                ' txttoadd is a form-level field, so this message replaces whatever text it held
                ' for any code that reads it afterwards.
                txttoadd = "Client: " & thisRecord.Name & " (CardID: " & thisID & ") - Successful"
                initial_import_progress.AppendText(txttoadd & vbNewLine)

                ' The talreVo log entry is filed under "QuickBooks Client" and prefixed with
                ' "Initial Import: ". The same text without the prefix goes to the import log.
                Dim logTxt As String = "Initial Import: " & txttoadd
                common.writeLogToTalreVo(thisRecord.Name, "QuickBooks Client", logTxt, AppLogEnum.Success_Result, "")
                common.write_importlog(txttoadd)
            Else

                txttoadd = thisRecord.Name & " not imported into talreVo."
                initial_import_progress.AppendText(txttoadd & vbNewLine)

                Dim logTxt As String = "Initial Import: " & txttoadd
                common.writeLogToTalreVo(thisRecord.Name, "QuickBooks Client", logTxt, AppLogEnum.Failed_Result, "")
                common.write_importlog(txttoadd)
            End If
        Else
            If Not thisID = String.Empty Then
                newCard.CardID = thisID
            End If
        End If

        If debug = True Then
            common.write_debug("[addNewClientCardID] :: New Card ID Contents: ")
            Dim properties() As PropertyInfo = newCard.GetType.GetProperties()
            For Each item As PropertyInfo In properties
                common.write_debug(item.Name & " :: " & item.GetValue(newCard, Nothing).ToString)
            Next
        End If

        Return newCard

    End Function

    ''' <summary>
    ''' This is the supplier counterpart of addNewClientCardID, with "Supplier" labels and the
    ''' "QuickBooks Supplier" log category. It has no As clause, so callers receive the NewCardInfo
    ''' typed as Object.
    ''' </summary>
    Function addNewSupplierCardID(ByRef thisRecord As MYOBSupplier, ByVal thisID As String, Optional ByVal noOutput As Boolean = False)

        Dim newCard As New NewCardInfo

        newCard.RecordID = thisRecord.RecordID
        newCard.Name = thisRecord.Name
        newCard.OldCardID = thisRecord.CardID

        If noOutput = False Then

            ' As for clients, an ID of "" or Nothing is reported as not imported, and CardID is
            ' left unset.
            If Not thisID = String.Empty Then
                newCard.CardID = thisID

                lbl_import_status.Text = "Import of Supplier " & thisRecord.Name & " Successful"

                txttoadd = "Supplier: " & thisRecord.Name & " (CardID: " & thisID & ") - Successful"
                initial_import_progress.AppendText(txttoadd & vbNewLine)

                Dim logTxt As String = "Initial Import: " & txttoadd
                common.writeLogToTalreVo(thisRecord.Name, "QuickBooks Supplier", logTxt, AppLogEnum.Success_Result, "")
                common.write_importlog(txttoadd)
            Else

                txttoadd = thisRecord.Name & " not imported into talreVo."
                initial_import_progress.AppendText(txttoadd & vbNewLine)

                Dim logTxt As String = "Initial Import: " & txttoadd
                common.writeLogToTalreVo(thisRecord.Name, "QuickBooks Supplier", logTxt, AppLogEnum.Failed_Result, "")
                common.write_importlog(txttoadd)
            End If
        Else
            If Not thisID = String.Empty Then
                newCard.CardID = thisID
            End If
        End If

        If debug = True Then
            common.write_debug("[addNewSupplierCardID] :: New Card ID Contents: ")
            Dim properties() As PropertyInfo = newCard.GetType.GetProperties()
            For Each item As PropertyInfo In properties
                common.write_debug(item.Name & " :: " & item.GetValue(newCard, Nothing).ToString)
            Next
        End If

        Return newCard

    End Function
    ''' <summary>
    ''' This is the employee counterpart, with "Employee" labels and the "QuickBooks Employee" log
    ''' category. Like the supplier version, it returns Object holding a NewCardInfo.
    ''' </summary>
    Function addNewEmployeeCardID(ByRef thisRecord As MYOBEmployee, ByVal thisID As String, Optional ByVal noOutput As Boolean = False)

        Dim newCard As New NewCardInfo

        newCard.RecordID = thisRecord.RecordID
        newCard.Name = thisRecord.Name
        newCard.OldCardID = thisRecord.CardID

        If noOutput = False Then

            ' As for clients, an ID of "" or Nothing is reported as not imported, and CardID is
            ' left unset.
            If Not thisID = String.Empty Then
                newCard.CardID = thisID

                lbl_import_status.Text = "Import of Employee " & thisRecord.Name & " Successful"

                txttoadd = "Employee: " & thisRecord.Name & " (CardID: " & thisID & ") - Successful"
                initial_import_progress.AppendText(txttoadd & vbNewLine)

                Dim logTxt As String = "Initial Import: " & txttoadd
                common.writeLogToTalreVo(thisRecord.Name, "QuickBooks Employee", logTxt, AppLogEnum.Success_Result, "")
                common.write_importlog(txttoadd)
            Else

                txttoadd = thisRecord.Name & " not imported into talreVo."
                initial_import_progress.AppendText(txttoadd & vbNewLine)

                Dim logTxt As String = "Initial Import: " & txttoadd
                common.writeLogToTalreVo(thisRecord.Name, "QuickBooks Employee", logTxt, AppLogEnum.Failed_Result, "")
                common.write_importlog(txttoadd)
            End If
        Else
            If Not thisID = String.Empty Then
                newCard.CardID = thisID
            End If
        End If

        If debug = True Then
            common.write_debug("[addNewEmployeeCardID] :: New Card ID Contents: ")
            Dim properties() As PropertyInfo = newCard.GetType.GetProperties()
            For Each item As PropertyInfo In properties
                common.write_debug(item.Name & " :: " & item.GetValue(newCard, Nothing).ToString)
            Next
        End If

        Return newCard

    End Function

    ''' <summary>
    ''' Looks up an existing talreVo client by name, and only when V11 is set. It fetches the list
    ''' that common.get_xml_from_talreVo returns for "Clients" with this name and gives back the
    ''' AccRecContactID of the first entry whose name is exactly equal. That ID has no "CLI" prefix,
    ''' unlike the one returned by the import.
    ''' </summary>
    Function searchClient(ByRef thisRecord As AccRecResult)

        'At this point we want to do a check to see if the company exists in talreVo.
        'This is to fix a bug that could rear it's ugly head if there is a transaction
        'deletion.

        If V11 = True Then
            Dim talreVoClients As IList(Of AccRecResult) = common.get_xml_from_talreVo("Clients", thisRecord.AccRecContactName, True, False, "", "", False, True, False, False, False, False)

            ' An empty list, no exact name match, or a V10 connection all end in "", which callers
            ' can read as not found.
            If talreVoClients.Count > 0 Then
                For Each simproclient As AccRecResult In talreVoClients
                    If simproclient.AccRecContactName = thisRecord.AccRecContactName Then
                        Return simproclient.AccRecContactID
                    End If
                Next
                Return ""
            End If
        End If

        Return ""

    End Function
    ''' <summary>
    ''' This is the supplier lookup, which works the same way over "Suppliers". It returns the first
    ''' exact name match's AccPayContactID without the "SUP" prefix, or "".
    ''' </summary>
    Function searchSupplier(ByRef thisRecord As AccPayResult)

        'At this point we want to do a check to see if the company exists in talreVo.
        'This is to fix a bug that could rear it's ugly head if there is a transaction
        'deletion.

        If V11 = True Then
            Dim talreVoSuppliers As IList(Of AccPayResult) = common.get_xml_from_talreVo("Suppliers", thisRecord.AccPayContactName, True, False, "", "", False, True, False, False, False, False)

            If talreVoSuppliers.Count > 0 Then
                For Each simprosupplier As AccPayResult In talreVoSuppliers
                    If simprosupplier.AccPayContactName = thisRecord.AccPayContactName Then
                        Return simprosupplier.AccPayContactID
                    End If
                Next

                Return ""

            End If

        End If
        Return ""

    End Function
    ''' <summary>
    ''' This is the employee lookup over "Employees". Unlike the client and supplier lookups, it
    ''' adds "EMP" to the matched EmployeeID, which gives the same form that
    ''' doEmployeeImportIntosimPRO returns on V11.
    ''' </summary>
    Function searchEmployee(ByRef thisRecord As EmployeeResult)

        'At this point we want to do a check to see if the employee exists in talreVo.
        'This is to fix a bug that could rear it's ugly head if there is a transaction
        'deletion.

        If V11 = True Then
            Dim talreVoEmployees As IList(Of EmployeeResult) = common.get_xml_from_talreVo("Employees", thisRecord.EmployeeName, True, False, "", "", False, True, False, False, False, False)

            ' A name that appears several times resolves to the first match in list order, and ""
            ' is returned when the list is empty or nothing matches.
            If talreVoEmployees.Count > 0 Then
                For Each simproemployee As EmployeeResult In talreVoEmployees
                    If simproemployee.EmployeeName = thisRecord.EmployeeName Then
                        Return "EMP" & simproemployee.EmployeeID
                    End If
                Next
                Return ""

            End If

        End If

        Return ""


    End Function

End Class
