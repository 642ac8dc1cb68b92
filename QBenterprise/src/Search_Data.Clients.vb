' Turns talreVo client records into QuickBooks customer-add requests and lists them in the main
' grid for import, and also reports whether a talreVo record is flagged. process_client_v11 drives
' this: for each client it fills a QBXMLClient with names, addresses, terms, tax number, currency
' and credit limit. When company groups are enabled, it resolves the group ID to a name with
' getCompanyGroup, using the JSON API when V11 is set and an XML request otherwise. It then
' ensures QuickBooks has a matching customer type through get_customerTypeID before referencing
' it. Connection details, QuickBooks host capabilities, the client ID list and the grid are all
' shared state on AccountingLinkMain.
Imports System.Xml
Imports System.Net
Imports System.IO
Imports System.Management
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True when QuickBooks already has a customer type with this full name, otherwise the
    ''' result of adding one, and False if anything throws (the error is logged). The name is
    ''' escaped before it goes into the qbXML so characters such as &amp; or &lt; cannot break the
    ''' request.
    ''' </summary>
    Public Function get_customerTypeID(CompanyGroup As String)
        Dim xmlRequest As String = ""
        xmlRequest += "<?xml version=""1.0"" ?>"
        xmlRequest += "<?qbxml version="""
        xmlRequest += AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion
        xmlRequest += """?>"
        xmlRequest += "<QBXML>"
        xmlRequest += "<QBXMLMsgsRq onError=""stopOnError"">"
        xmlRequest += "<CustomerTypeQueryRq>"
        xmlRequest = xmlRequest + "<FullName>" + System.Security.SecurityElement.Escape(CompanyGroup) + "</FullName>"
        xmlRequest += "</CustomerTypeQueryRq>"
        xmlRequest += "</QBXMLMsgsRq>"
        xmlRequest += "</QBXML>"

        Try
            Dim reply As String = AccountingLinkMain.getQBReply(xmlRequest, False)
            Dim qbError As New QBErrorInfo
            qbError = AccountingLinkMain.getQBError("CustomerTypeQueryRs", reply)
            Dim hasStatusMessage As Boolean = qbError.statusMessage <> ""

            ' Success is judged by a plain substring search for statusCode="0" anywhere in the
            ' reply, so any non-zero status, such as a not-found result, falls through to creating
            ' the type.
            If InStr(reply, "statusCode=""0""") <> 0 Then
                Return True
            End If

            Return addCustomerTypetoQB(CompanyGroup)
        Catch ex As Exception
            common.writeLogToTalreVo("", "Error", ex.Message, AppLogEnum.Error_Result, "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Looks up a company group's name by ID and returns "" on an empty response, an API error
    ''' line, a not-found reply or any exception. V11 connections use the JSON CustomerGroupRetrieve
    ''' command; other connections post an XML Details document.
    ''' </summary>
    Public Function getCompanyGroup(companyGroupID As String)
        Dim groupName As String = ""

        Try
            If AccountingLinkMain.V11 Then
                Dim extraLists As IList(Of ExtraList) = New List(Of ExtraList)
                ' CompanyID is sent with an empty value, and the group ID travels as an
                ' Integer-typed extra parameter.
                Dim extralist As New ExtraList With {.key = "CompanyID", .type = "Integer", .value = ""}
                extraLists.Add(extralist)
                extralist = New ExtraList With {.key = "CustomerGroupID", .type = "Integer", .value = companyGroupID}
                extraLists.Add(extralist)

                Dim jsonResponse As String = common.getsimPROResponse(Nothing, False, "", "CustomerGroupRetrieve", extraLists, False, False, False)
                If jsonResponse = "" Then
                    Exit Try
                End If

                Dim jsonObject As JObject = JObject.Parse(jsonResponse)
                Dim results = jsonObject("result").Children()
                ' Null JSON fields are skipped during deserialisation, so a missing group_name
                ' stays at its default instead of failing the conversion.
                Dim settings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
                Dim groupResult As CompanyGroupResult = JsonConvert.DeserializeObject(Of CompanyGroupResult)(jsonObject("result").ToString(), settings)
                Dim hasError As Boolean = common.parseError(jsonResponse, True)

                groupName = groupResult.group_name
                If groupName = "" Then
                    Return ""
                End If
                Return groupName
            End If

            ' Setting this callback on ServicePointManager applies to every later HTTPS request in
            ' the process, not just this one, and accepts only certificates with no policy errors.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
            Application.DoEvents()

            Dim memStream As New MemoryStream
            Dim writer As XmlWriter = XmlWriter.Create(memStream)
            writer.WriteStartElement("Details")
            writer.WriteStartElement("Login")
            writer.WriteElementString("User", AccountingLinkMain.talreVoConnectionInfo.username)
            writer.WriteElementString("Pass", AccountingLinkMain.talreVoConnectionInfo.password)
            ' Where CompanyID goes depends on the connection type: L and S put it inside Login
            ' using simprolite_ID, while E puts it inside RequestCompanyGroups using company_ID.
            If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                writer.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
            End If
            writer.WriteEndElement()
            writer.WriteStartElement("RequestCompanyGroups")
            writer.WriteElementString("Search", "")
            writer.WriteElementString("ID", companyGroupID)
            If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then
                writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
            End If
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.Close()

            Dim response As String = common.getsimPROResponse(memStream, False, "", "", Nothing, True, False, False)
            ' The reply is treated as line-based text. The groups marker is read from the third
            ' line and error types from the fourth, so a reply with fewer than four lines throws,
            ' and the catch returns "".
            Dim lines As String() = Split(response, vbCrLf)
            Dim errorText As String = ""

            Dim hasGroups As Boolean = InStr(lines(2), "</CompanyGroups>") <> 0

            If InStr(lines(3), "<ErrorType>InvalidRequest</ErrorType>") <> 0 Then
                errorText += "There was a problem with the request." & vbCrLf
                common.writeLogToTalreVo("", "Error", errorText, AppLogEnum.Error_Result, "")
                Exit Try
            End If

            If InStr(lines(3), "<ErrorType>InvalidAccount</ErrorType>") <> 0 Then
                errorText += "The talreVo username and/or password are incorrect" & vbCrLf
                common.writeLogToTalreVo("", "Error", errorText, AppLogEnum.Error_Result, "")
                Exit Try
            End If

            response = common.decodeXML(response, True)
            ' Bare ampersands surrounded by spaces would make LoadXml fail, so only that " & "
            ' pattern is escaped after decoding.
            response = Replace(response, " & ", " &amp; ")

            Dim xmlDoc As New XmlDocument
            xmlDoc.LoadXml(response)
            ' //CompanyGroup is an absolute XPath, so it matches CompanyGroup elements anywhere in
            ' the document. The CompanyGroups lookup only serves to throw, and so return "", when
            ' that element is absent.
            Dim groupNodes As XmlNodeList = xmlDoc.GetElementsByTagName("CompanyGroups").Item(0).SelectNodes("//CompanyGroup")

            ' When several groups come back, each one overwrites groupName, so the last node that
            ' has a CompanyGroupName wins.
            If InStr(response, "not found") = 0 Then
                For i As Integer = 0 To groupNodes.Count - 1
                    If groupNodes(i).SelectSingleNode("./CompanyGroupName") IsNot Nothing Then
                        groupName = groupNodes(i).SelectSingleNode("./CompanyGroupName").InnerText
                    End If
                Next
                Return groupName
            End If

            Return ""
        Catch ex As Exception
            Return ""
        End Try

        Return ""
    End Function

    Private Sub Search_Data_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Selects the first search option and appends the current date to today as dd-MM-yyyy,
        ' zero-padding day and month (day 7 becomes "07"). The value is appended, not assigned, so
        ' it grows if Load runs again.
        If cb_search.Items.Count > 0 Then cb_search.SelectedIndex = 0

        If Now.Day.ToString.ToString.Length = 1 Then
            today += "0" + Now.Day.ToString
        Else
            today += Now.Day.ToString
        End If

        If Now.Month.ToString.Length = 1 Then
            today += "-0" + Now.Month.ToString
        Else
            today += "-" + Now.Month.ToString
        End If

        today += "-" + Now.Year.ToString
    End Sub

    Private Function ValidateCertificate(ByVal sender As Object, ByVal certificate As X509Certificate, ByVal chain As X509Chain, ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        Return sslPolicyErrors = SslPolicyErrors.None
    End Function


    ''' <summary>
    ''' Asks talreVo whether a record is flagged and returns Flagged ("0" or "1") and Warning. With
    ''' an empty response or an unrecognised error, the defaults "0" and "" are returned.
    ''' </summary>
    Public Function v11Flag(type As String, record As String)
        'returns a name value collection of Flagged and Warning
        Dim returnValue As New Collections.Specialized.NameValueCollection
        returnValue.Add("Flagged", 0)
        returnValue.Add("Warning", "")
        Dim queryString As String = ""
        Dim extraLists As New List(Of ExtraList)
        Dim validate_json = ""

        ' The record type is mapped to an API command name, which later gets "FlagList" appended
        ' to form the command that is called.
        Dim v11Command = AccountingLinkMain.v11TranslateCommands(type)

        'Add companyID
        Dim extralist = New ExtraList
        extralist.key = "CompanyID"
        extralist.value = ""
        extralist.type = "Integer"
        extraLists.Add(extralist)

        'add search elements
        extralist = New ExtraList
        ' Job types are addressed by number ("Nos"), while every other type is addressed by ID
        ' ("IDs"). The record is passed as an Array-typed value.
        If type.Contains("Job") Then
            extralist.key = v11Command & "Nos"
        Else
            extralist.key = v11Command & "IDs"
        End If
        extralist.value = record
        extralist.type = "Array"

        extraLists.Add(extralist)

        v11Command = v11Command & "FlagList"

        Dim response As String = common.getsimPROResponse(Nothing, False, "", v11Command, extraLists, False, False, False)

        If response <> "" Then
            ' A reply starting {"result":true counts as flagged. The warning drops the type's last
            ' character, so type "Clients" with record 12 gives "Client: 12 Flagged in talreVo".
            If Strings.InStr(response, "{""result"":true") > 0 Then
                returnValue("Flagged") = "1"
                returnValue("Warning") = type.Substring(0, type.Length - 1) & ": " & record & " Flagged in talreVo"
            Else
                ' The NOT Flagged warning is set only when parseError returns True for the reply.
                ' Otherwise the defaults stand.
                If common.parseError(response, False) Then
                    returnValue("Flagged") = "0"
                    returnValue("Warning") = type.Substring(0, type.Length - 1) & ": " & record & " NOT Flagged in talreVo"
                End If
            End If
        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Builds one grid row per client, each holding a CustomerAdd qbXML request, the raw JSON and
    ''' the QBXMLClient object. Warnings from formatting are gathered in error_msg and shown in the
    ''' row's comment, so the user sees what was changed before import.
    ''' </summary>
    Public Sub process_client_v11(clientData As IList(Of AccRecResult))
        'this sub adds details to the grid view for importing to Classic QB
        If AccountingLinkMain.debug Then common.write_debug("Start Process Client")
        Dim cnt As Integer = 0

        If clientData.Count > 0 Then

            For Each user In clientData
                Dim error_msg As String
                Dim details As New Collections.Specialized.NameValueCollection
                ' Each client's ID is recorded in the shared clientIDs list before any formatting,
                ' so it is kept even if a later step throws.
                AccountingLinkMain.clientIDs.Add(user.AccRecContactID)

                error_msg = ""
                cnt += 1

                Dim mname As New Collections.Specialized.NameValueCollection
                mname = myobAddressFormat(user.MailAddress, "Mailing")
                Dim shipping_address_nvc As New Collections.Specialized.NameValueCollection
                shipping_address_nvc = myobAddressFormat(user.HomeAddress, "Site")

                Dim terms_nvc As New Collections.Specialized.NameValueCollection
                terms_nvc = getPaymentTerms(user.PaymentTerm, user.PaymentTermType)
                Dim paymentNetDay = terms_nvc("BalanceDueDays")
                Dim paymentIsDue = terms_nvc("PaymentIsDue")

                Dim ABN As New Collections.Specialized.NameValueCollection
                ' formatABN returns the reformatted tax number, which replaces the original, plus
                ' a warning that is added to the row comment when it is not empty.
                ABN = formatABN(user.TaxNumber)
                user.TaxNumber = ABN("newValue")
                If ABN("warning") <> "" Then
                    error_msg += ABN("warning") & Chr(13) & Chr(10)
                End If


                Dim temp As String
                Dim creditLimit As Decimal = 0
                temp = String.Format("{0:F}", user.CreditLimit)
                creditLimit = temp

                Dim client As New QBXMLClient

                ' QuickBooks limits customer names to 41 characters. A 50-character name keeps
                ' characters 0 to 40, and the note is appended to error_msg without a trailing
                ' line break.
                If user.AccRecContactName.length > 41 Then
                    user.AccRecContactName = user.AccRecContactName.substring(0, 41)
                    error_msg += "Company Name (QB Max length 41 Characters) truncated to " & user.AccRecContactName
                End If

                client.FirstName = common.correctXML(user.FirstName)
                client.LastName = common.correctXML(user.LastName)

                client.Name = common.correctXML(user.AccRecContactName)

                user.Contact = client.FirstName & " " & client.LastName

                If user.Contact <> "" Then
                    client.Contact = common.correctXML(user.Contact)
                End If

                ' Salutation is only set for talreVo generations below 11. The empty Catch
                ' swallows any failure here, for example when version information is unavailable.
                Try
                    If AccountingLinkMain.talreVoVersion.Gen < 11 Then
                        If user.Title <> "" Then
                            client.Salutation = common.correctXML(user.Title)
                        End If
                    End If
                Catch
                End Try

                client.BillAddress = New QBXMLAddress
                Dim addressStr As New ArrayList
                ' returnQBAddress yields the street lines, and only its first two entries are
                ' mapped to Addr1 and Addr2.
                addressStr = common.returnQBAddress(mname, common.correctXML(user.AccRecContactName), common.correctXML(user.Contact), error_msg)
                If addressStr.Count >= 1 Then
                    client.BillAddress.Addr1 = addressStr.Item(0)
                End If
                If addressStr.Count >= 2 Then
                    client.BillAddress.Addr2 = addressStr.Item(1)
                End If
                client.BillAddress.City = common.correctXML(user.MailSuburb)

                ' qbXML versions above 3 take the region as State. Older versions receive the same
                ' value as County.
                If AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion > 3 Then
                    client.BillAddress.State = common.correctXML(user.MailState)
                Else
                    client.BillAddress.County = common.correctXML(user.MailState)
                End If
                client.BillAddress.PostalCode = common.correctXML(user.MailPostcode)
                client.BillAddress.Country = common.correctXML(user.MailCountry)

                client.ShipAddress = New QBXMLAddress
                addressStr = New ArrayList
                addressStr = common.returnQBAddress(shipping_address_nvc, user.AccRecContactName, user.Contact, error_msg)
                If addressStr.Count >= 1 Then
                    client.ShipAddress.Addr1 = addressStr.Item(0)
                End If
                If addressStr.Count >= 2 Then
                    client.ShipAddress.Addr2 = addressStr.Item(1)
                End If
                client.ShipAddress.City = common.correctXML(user.HomeSuburb)
                If AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion > 3 Then
                    client.ShipAddress.State = common.correctXML(user.HomeState)
                Else
                    client.ShipAddress.County = common.correctXML(user.HomeState)
                End If
                client.ShipAddress.PostalCode = common.correctXML(user.HomePostcode)
                client.ShipAddress.Country = common.correctXML(user.HomeCountry)

                client.Phone = common.correctXML(user.Phone1)
                client.AltPhone = common.correctXML(user.Phone2)
                client.Fax = common.correctXML(user.Fax)
                client.Email = common.correctXML(user.Email)

                ' A group ID of -1 means no group. The group is only resolved when the
                ' company-groups option is ticked, and the type reference is attached only after
                ' get_customerTypeID confirms or creates the type, so QuickBooks does not reject
                ' an unknown type.
                If user.CompanyGroupID <> -1 And AccountingLinkMain.cb_companyGroups.Checked Then
                    Dim companyGroup = getCompanyGroup(user.CompanyGroupID)
                    user.CompanyGroupName = companyGroup
                    If user.CompanyGroupName <> "" Then
                        If get_customerTypeID(user.CompanyGroupName) Then
                            Dim qbTypeRef As New QBXMLListType
                            qbTypeRef.FullName = common.correctXML(user.CompanyGroupName)
                            client.CustomerTypeRef = qbTypeRef
                        End If
                    End If
                End If

                'get Terms
                Dim terms_combined As String = ""

                Dim terms As String = get_terms(user.PaymentTerm, user.PaymentTermType)

                If terms <> "" Then
                    terms_combined = terms
                End If

                If AccountingLinkMain.debug Then common.write_debug("Terms Name Used: " & terms_combined)

                ' TermsRef is always set, even when get_terms returns "", in which case the full
                ' name is empty.
                client.TermsRef = New QBXMLListType
                client.TermsRef.FullName = terms_combined
                ' The tax registration number is only sent in UK and CA country modes.
                If AccountingLinkMain.QBHostInfo.CountryMode = "UK" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then

                    client.TaxRegistrationNumber = common.correctXML(user.TaxNumber)
                End If

                ' Currency is only set when QuickBooks supports multiple currencies and the option
                ' is ticked. The talreVo currency is mapped to a QuickBooks ListID.
                If AccountingLinkMain.QBHostInfo.SupportsMultiCurrency AndAlso AccountingLinkMain.cb_multiple_currencies.Checked = True Then
                    client.CurrencyRef = New QBXMLListType
                    client.CurrencyRef.ListID = AccountingLinkMain.getQBCurrency(user.Currency)
                End If

                ' A negative credit limit leaves CreditLimit unset. Otherwise the value is rounded
                ' to two decimals through a formatted string and converted back to Decimal.
                If user.CreditLimit >= 0 Then
                    temp = Microsoft.VisualBasic.FormatNumber(user.CreditLimit, 2)
                    creditLimit = temp
                    client.CreditLimit = creditLimit
                End If

                Dim comment As String = common.decodeXML(user.AccRecContactName, False)

                If error_msg <> "" Then
                    comment += Chr(13) & Chr(10) & error_msg
                End If

                ' The details collection carries everything the import step needs per row: the
                ' generated CustomerAdd request, the original JSON, the display name and the
                ' record ID.
                details.Add("XML", common.generateQBXML(client, "CustomerAdd"))
                details.Add("JSON", user.json)

                details.Add("Name", common.decodeXML(user.AccRecContactName, False))
                details.Add("RecordNumber", user.AccRecContactID)

                AccountingLinkMain.dgv_view_data.Rows.Add("Client", comment, True, False, user.AccRecContactID, details, "A", client)

                common.writeLogToTalreVo(common.decodeXML(user.AccRecContactName, False) & " - " & user.AccRecContactID, "Client", "Downloaded", AppLogEnum.Success_Result, "")

                ' The progress label is updated with the running count, and DoEvents keeps the
                ' form responsive during long lists.
                update_label(True, cnt)
                Application.DoEvents()
            Next
        End If
    End Sub

End Class
