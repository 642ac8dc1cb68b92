' Turns server replies into screen data, checks JSON replies for an error object, builds qbXML
' requests by reflection, and asks the server whether clients, suppliers and employees exist. The
' file also defines plain data classes for companies, errors and versions. All of the methods read
' and write shared fields on AccountingLinkMain: txttoadd holds the latest message before it goes
' to writeLogToTalreVo, and V11 and talreVoConnectionInfo choose the request shape. Each of the
' three existence checks sends either a JSON count request (when V11 is set) or an XML
' login-plus-request document through getsimPROResponse, and returns "yes", "no" or "unknown".
Imports COMExt
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Security
Imports System.Web
Imports System.Net
Imports Newtonsoft.Json
Imports Newtonsoft.Json.JsonConvert
Imports Newtonsoft.Json.Formatting
Imports Newtonsoft.Json.Linq
Imports System.Data.SqlClient
Imports INIFileParser
Imports INIFileParser.ConfigData
Imports System.Net.Security


Partial Public Class Common

    ''' <summary>
    ''' type must equal one of the nine literals exactly, spaces included (for example "Supplier
    ''' Invoices"); any other value matches no Case, so only the label, grid and tab handling run.
    ''' Only failures inside the Try are caught and logged.
    ''' </summary>
    Public Sub process_xml(ByVal type As String, ByVal server_response As String, Optional search As Boolean = False, Optional datesearch As Boolean = False, Optional multisearch As Boolean = False)


        write_debug("XML Processing Started")

        ' Clearing before dispatch means that in search and date-search modes the grid starts
        ' empty for this response; multisearch does not clear it here.
        If (search = True Or datesearch = True) Then
            AccountingLinkMain.dgv_view_data.Rows.Clear()
        End If

        Try

            Dim xmlLines() As String = Split(server_response, vbNewLine)

            Dim typeordered As String = type.Replace(" ", "")

            AccountingLinkMain.lbl_action.Text = "Processing " & type & ""

            ' Lets the form handle pending messages so the new label text can paint before the
            ' processor call runs.
            Application.DoEvents()

            Select Case type
                Case "Clients"
                    Search_Data.process_clients2(server_response)
                Case "Suppliers"
                    Search_Data.process_suppliers2(server_response)
                Case "Employees"
                    Search_Data.process_employees2(server_response)
                Case "Contractors"
                    Search_Data.process_contractors2(server_response)
                Case "Invoices"
                    Search_Data.process_client_invoices2(server_response)
                Case "Payments"
                    Search_Data.process_payments2(server_response)
                Case "Supplier Invoices"
                    Search_Data.process_supplier_invoices2(server_response)
                Case "Contractor Invoices"
                    Search_Data.process_contractor_invoices2(server_response)
                Case "Inventory Journals"
                    Search_Data.process_inventory_journals2(server_response)
            End Select

            If (search = True Or datesearch = True) Then
                AccountingLinkMain.count_datagrid(True)
            End If


        Catch ex As Exception

            ' Overwrites any earlier txttoadd text, so only this failure is logged.
            AccountingLinkMain.txttoadd = "Error Processing XML: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try


        ' Sits outside the Try, so the search form is hidden and cleared and tab index 1 is shown
        ' even after a processing error; multisearch takes part only in this block.
        If (search = True Or datesearch = True Or multisearch = True) Then

            Search_Data.Hide()
            Search_Data.clear_all()

            AccountingLinkMain.DataTab.SelectedIndex = 1

            AccountingLinkMain.tabHistory.Show()
            AccountingLinkMain.tabHistory.Refresh()
            Application.DoEvents()

        End If


    End Sub

    'Function checks response from talreVo and checks if it contains a valid/known error. If it does, it will appropriately log the error. If it does not, it will return the original response back to the function calling it.
    Public Function parseError(ByVal response As String, Optional ByVal isTest As Boolean = False)

        'Parse response string as JSON
        Dim responseObj As JObject = JObject.Parse(response)

        'Create new instance of IList<> of ErrorResult objects
        Dim errorArray As IList(Of ErrorResult) = New List(Of ErrorResult)

        'Optional - Lets set some JSON Serializer Settings in case we need it
        Dim jsonsettings As JsonSerializerSettings = _
            New JsonSerializerSettings() With { _
                .NullValueHandling = NullValueHandling.Ignore _
            }

        ' A reply with no "error" key gives Nothing from ?., so an empty string is deserialized,
        ' which yields Nothing and leads to Return False. A reply that is not JSON makes
        ' JObject.Parse throw, and nothing here catches it.
        Dim errorObject As ErrorResult = JsonConvert.DeserializeObject(Of ErrorResult)(If(responseObj.Item("error")?.ToString, ""), jsonsettings)

        'Check if the "error" collection contains an error result object
        If Not errorObject Is Nothing Then

            'Then grab this error object and add it to the IList<> of errorResults
            errorArray.Add(errorObject)

            'Lets check if we have a valid error in our IList<> of errorResults
            If errorArray.Count > 0 Then

                'We have an error(s) to parse in this response from talreVo
                For Each series In errorArray

                    ' Return True below is reached for any non-null error object, whether or not
                    ' this branch logs it.
                    If Not series Is Nothing AndAlso series.faultString IsNot Nothing Then

                        ' txttoadd is reset here so that the "talreVo Test Failed: " prefix appears
                        ' only on test runs. Messages from earlier calls are not carried over.
                        AccountingLinkMain.txttoadd = ""

                        ' In test mode the failure is also appended to the txt_test box, and the
                        ' log message gets the test prefix.
                        If (isTest = True) Then
                            AccountingLinkMain.txt_test.Text &= "FAILED (talreVo Error Code: " & series.faultCode & ") : " & series.faultString & vbNewLine
                            AccountingLinkMain.txttoadd = "talreVo Test Failed: "
                        End If

                        ' For example, faultCode 401 and faultString "Invalid login" outside a
                        ' test give " (talreVo Error Code: 401) : Invalid login | Host: " followed
                        ' by the server text box. Outside a test the message starts with a space.
                        AccountingLinkMain.txttoadd &= " (talreVo Error Code: " & series.faultCode & ") : " & series.faultString & " | Host: " & AccountingLinkMain.txt_talrevo_server.Text

                        writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

                    End If

                Next series

                'Returns "true" if there is an error value in our response from talreVo
                Return True

            End If

        End If

        'Return false for no error
        Return False


    End Function

    ''' <summary>
    ''' Wraps obj in a whole qbXML request named requestName, e.g. "InvoiceAdd". Public properties
    ''' become elements in declaration order, nested objects child elements, and each item of a
    ''' list one element named after the property. Nothing and empty lists are left out. Values go
    ''' in as they are, so callers escape them first.
    ''' </summary>
    Public Shared Function generateQBXML(Of T)(obj As T, requestName As String) As String
        ' For example, requestName "InvoiceAdd" gives
        ' ...<InvoiceAddRq><InvoiceAdd>properties</InvoiceAdd></InvoiceAddRq>... The version comes
        ' from QBHostInfo, and onError="stopOnError" is always set on the message set.
        Return "<?xml version=""1.0"" ?><?qbxml version=""" & AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?><QBXML><QBXMLMsgsRq onError=""stopOnError""><" & requestName & "Rq>" & qbXMLElement(requestName, obj) & "</" & requestName & "Rq></QBXMLMsgsRq></QBXML>"
    End Function

    ''' <summary>
    ''' Recursive worker for generateQBXML. value must not be Nothing, because GetType on Nothing
    ''' throws. Elements carry no attributes, and text is not escaped.
    ''' </summary>
    Private Shared Function qbXMLElement(name As String, value As Object) As String
        Dim inner As String = ""
        ' Or evaluates both sides. Strings and value types end the recursion with ToString text,
        ' so a Boolean True becomes "True".
        If TypeOf value Is String Or value.GetType.IsValueType Then
            inner = value.ToString
        Else
            ' Ordering by MetadataToken gives the declaration order, because GetProperties itself
            ' does not promise any order.
            For Each prop In value.GetType.GetProperties().OrderBy(Function(p) p.MetadataToken)
                Dim propValue As Object = prop.GetValue(value, Nothing)
                ' The IList test comes first. Nothing is not an IList, so it falls to the ElseIf
                ' and is skipped. A list with two items gives two sibling elements with the
                ' property's name, and an empty list gives none.
                If TypeOf propValue Is IList Then
                    For Each item In DirectCast(propValue, IList)
                        inner &= qbXMLElement(prop.Name, item)
                    Next
                ElseIf propValue IsNot Nothing Then
                    inner &= qbXMLElement(prop.Name, propValue)
                End If
            Next
        End If
        Return "<" & name & ">" & inner & "</" & name & ">"
    End Function

    ''' <summary>
    ''' Builds
    ''' &lt;Details&gt;&lt;Login&gt;&lt;User/&gt;&lt;Pass/&gt;[CompanyID]&lt;/Login&gt;&lt;/Details&gt;
    ''' in memory and returns the MemoryStream. The return type is undeclared, so callers get it as
    ''' Object.
    ''' </summary>
    Public Function generateV10XML()

        Dim stringWriter As New MemoryStream
        ' XmlWriterSettings.CloseOutput defaults to False, so Close flushes the writer but leaves
        ' the MemoryStream open. After writing, its Position is at the end.
        Dim xmlWriter As XmlWriter = xmlWriter.Create(stringWriter)

        xmlWriter.WriteStartElement("Details")
        xmlWriter.WriteStartElement("Login")
        xmlWriter.WriteElementString("User", AccountingLinkMain.talreVoConnectionInfo.username)
        xmlWriter.WriteElementString("Pass", AccountingLinkMain.talreVoConnectionInfo.password)

        ' CompanyID is written only for types "L" and "S", from selectedCompanyID. Other types
        ' send user and password alone.
        If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
            xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.talreVoConnectionInfo.selectedCompanyID)
        End If

        ' The first call closes Login and the second closes Details; the order matters for
        ' well-formed output.
        xmlWriter.WriteEndElement()
        xmlWriter.WriteEndElement()
        xmlWriter.Close()

        ' Returns the stream itself, not a string. The caller reads the completed document
        ' from it.
        Return stringWriter

    End Function

    ''' <summary>
    ''' Returns "yes", "no" or "unknown" as an untyped result. "unknown" means an empty count reply
    ''' or any exception, which is logged through txttoadd.
    ''' </summary>
    Public Function client_exist()

        Dim xmlRequest As String

        Try
            If AccountingLinkMain.V11 Then
                Dim extralist As IList(Of ExtraList) = New List(Of ExtraList)
                ' The single extra parameter is key CompanyID with an empty value and type
                ' "Integer". It is passed with the method name CustomerTotalCount.
                extralist.Add(New ExtraList With {.key = "CompanyID", .value = "", .type = "Integer"})

                Dim totalcustomers As String = getsimPROResponse(Nothing, False, "", "CustomerTotalCount", extralist, False, False, False)

                If AccountingLinkMain.debug Then
                    write_debug("INITIAL IMPORT :: Customer Count Response: " & totalcustomers)
                End If

                ' An empty reply returns "unknown" without logging anything.
                If totalcustomers <> "" Then

                    Dim responseObj As JObject = JObject.Parse(totalcustomers)
                    Dim count_response As CountResult = New CountResult()
                    Dim jsonsettings As JsonSerializerSettings = New JsonSerializerSettings()
                    jsonsettings = New JsonSerializerSettings() With { _
                            .NullValueHandling = NullValueHandling.Ignore _
                        }

                    ' If the reply has no "result" key, Item returns Nothing and ToString throws.
                    ' The Catch then turns this into "unknown".
                    Dim totalnumberofcustomers = JsonConvert.DeserializeObject(Of CountResult)(responseObj.Item("result").ToString, jsonsettings).TotalCount


                    If AccountingLinkMain.debug Then
                        write_debug("INITIAL IMPORT :: Number of Clients Found: " & totalnumberofcustomers)
                    End If

                    If totalnumberofcustomers > 0 Then
                        ' A count of 0 logs the "Unable to determine" text at Info level, yet
                        ' still returns "no" below.
                        writeLogToTalreVo("", "Info", "Total Clients Found in talreVo: " & totalnumberofcustomers, AppLogEnum.Error_Result, "")
                    Else
                        writeLogToTalreVo("", "Info", "Unable to determine how many Clients in talreVo", AppLogEnum.Error_Result, "")
                    End If

                    If totalnumberofcustomers > 0 Then
                        Return "yes"
                    Else
                        Return "no"
                    End If

                Else

                    Return "unknown"

                End If

            Else

                ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

                Dim stringWriter As New MemoryStream
                Dim xmlWriter As XmlWriter = xmlWriter.Create(stringWriter)

                xmlWriter.WriteStartElement("Details")
                xmlWriter.WriteStartElement("Login")
                xmlWriter.WriteElementString("User", AccountingLinkMain.talreVoConnectionInfo.username)
                xmlWriter.WriteElementString("Pass", AccountingLinkMain.talreVoConnectionInfo.password)

                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                    ' This path takes the ID from simprolite_ID, while generateV10XML uses
                    ' talreVoConnectionInfo.selectedCompanyID.
                    xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If

                xmlWriter.WriteEndElement()
                ' RequestClients is a sibling of Login inside Details. For type "E" the CompanyID
                ' goes here, inside the request, rather than in Login.
                xmlWriter.WriteStartElement("RequestClients")
                xmlWriter.WriteElementString("Search", "")
                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then
                    xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If
                xmlWriter.WriteEndElement()
                xmlWriter.WriteEndElement()
                xmlWriter.Close()

                xmlRequest = getsimPROResponse(stringWriter, False, "", "", Nothing, True, False, False)

                ' The text is cut at the first "<". A reply with no "<" gives IndexOf -1,
                ' Substring throws, and the result is "unknown". InStr returns 0 when the sentence
                ' is absent. Any reply that lacks that exact sentence returns "yes".
                If InStr(xmlRequest.Substring(xmlRequest.IndexOf("<")), "No clients found matching search criteria") Then
                    Return "no"
                Else
                    Return "yes"
                End If

            End If

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error checking if Clients Exist in talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Return "unknown"
        End Try

    End Function

    ''' <summary>
    ''' Same flow as client_exist, using SupplierTotalCount and RequestSuppliers.
    ''' </summary>
    Public Function supplier_exist()

        Dim xmlRequest As String

        Try

            If AccountingLinkMain.V11 Then


                Dim extralist As IList(Of ExtraList) = New List(Of ExtraList)
                extralist.Add(New ExtraList With {.key = "CompanyID", .value = "", .type = "Integer"})

                Dim totalsuppliers As String = getsimPROResponse(Nothing, False, "", "SupplierTotalCount", extralist, False, False, False)

                If AccountingLinkMain.debug Then
                    write_debug("INITIAL IMPORT :: Supplier Count Response: " & totalsuppliers)
                End If

                If totalsuppliers <> "" Then

                    Dim responseObj As JObject = JObject.Parse(totalsuppliers)
                    Dim count_response As CountResult = New CountResult()
                    Dim jsonsettings As JsonSerializerSettings = New JsonSerializerSettings()
                    jsonsettings = New JsonSerializerSettings() With { _
                            .NullValueHandling = NullValueHandling.Ignore _
                        }

                    Dim totalnumberofsuppliers = JsonConvert.DeserializeObject(Of CountResult)(responseObj.Item("result").ToString, jsonsettings).TotalCount


                    If AccountingLinkMain.debug Then
                        write_debug("INITIAL IMPORT :: Number of Suppliers Found: " & totalnumberofsuppliers)
                    End If

                    If totalnumberofsuppliers > 0 Then
                        writeLogToTalreVo("", "Info", "Total Suppliers Found in talreVo: " & totalnumberofsuppliers, AppLogEnum.Error_Result, "")
                    Else
                        writeLogToTalreVo("", "Info", "Unable to determine how many Suppliers in talreVo", AppLogEnum.Error_Result, "")
                    End If

                    If totalnumberofsuppliers > 0 Then
                        Return "yes"
                    Else
                        Return "no"
                    End If

                Else

                    Return "unknown"

                End If

            Else

                ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

                Dim stringWriter As New MemoryStream
                Dim xmlWriter As XmlWriter = xmlWriter.Create(stringWriter)

                xmlWriter.WriteStartElement("Details")
                xmlWriter.WriteStartElement("Login")
                xmlWriter.WriteElementString("User", AccountingLinkMain.talreVoConnectionInfo.username)
                xmlWriter.WriteElementString("Pass", AccountingLinkMain.talreVoConnectionInfo.password)

                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                    xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If

                xmlWriter.WriteEndElement()
                ' Unlike RequestClients, this request carries no Search element.
                xmlWriter.WriteStartElement("RequestSuppliers")

                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then
                    xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If

                xmlWriter.WriteEndElement()
                xmlWriter.WriteEndElement()
                xmlWriter.Close()

                xmlRequest = getsimPROResponse(stringWriter, False, "", "", Nothing, True, False, False)

                ' The test is reversed from client_exist: finding a <CompanyName> tag means "yes",
                ' and anything else, including an error reply, means "no".
                If InStr(xmlRequest.Substring(xmlRequest.IndexOf("<")), "<CompanyName>") Then
                    Return "yes"
                Else
                    Return "no"
                End If

            End If

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error checking if Suppliers Exist in talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Return "unknown"
        End Try

    End Function

    ''' <summary>
    ''' Same flow as client_exist, but the XML path parses the reply as a document and counts
    ''' Employee elements.
    ''' </summary>
    Public Function employee_exist()

        Dim xmlRequest As String

        Try


            If AccountingLinkMain.V11 Then


                Dim extralist As IList(Of ExtraList) = New List(Of ExtraList)
                extralist.Add(New ExtraList With {.key = "CompanyID", .value = "", .type = "Integer"})

                Dim totalemployees As String = getsimPROResponse(Nothing, False, "", "EmployeeTotalCount", extralist, False, False, False)

                If AccountingLinkMain.debug Then
                    write_debug("INITIAL IMPORT :: Employee Count Response: " & totalemployees)
                End If

                If totalemployees <> "" Then

                    Dim responseObj As JObject = JObject.Parse(totalemployees)

                    Dim count_response As CountResult = New CountResult()
                    Dim jsonsettings As JsonSerializerSettings = New JsonSerializerSettings()
                    jsonsettings = New JsonSerializerSettings() With { _
                            .NullValueHandling = NullValueHandling.Ignore _
                        }

                    Dim totalnumberofemployees = JsonConvert.DeserializeObject(Of CountResult)(responseObj.Item("result").ToString, jsonsettings).TotalCount


                    If AccountingLinkMain.debug Then
                        write_debug("INITIAL IMPORT :: Number of Employees Found: " & totalnumberofemployees)
                    End If

                    If totalnumberofemployees > 0 Then
                        writeLogToTalreVo("", "Info", "Total Employees Found in talreVo: " & totalnumberofemployees, AppLogEnum.Error_Result, "")
                    Else
                        writeLogToTalreVo("", "Info", "Unable to determine how many Employees in talreVo", AppLogEnum.Error_Result, "")
                    End If

                    ' The threshold is higher than the logging check above. For example, a count
                    ' of 2 logs "Total Employees Found in talreVo: 2" but still returns "no".
                    If totalnumberofemployees > 2 Then
                        Return "yes"
                    Else
                        Return "no"
                    End If

                Else

                    Return "unknown"

                End If

            Else

                ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

                Dim stringWriter As New MemoryStream
                Dim xmlWriter As XmlWriter = xmlWriter.Create(stringWriter)

                xmlWriter.WriteStartElement("Details")
                xmlWriter.WriteStartElement("Login")
                xmlWriter.WriteElementString("User", AccountingLinkMain.talreVoConnectionInfo.username)
                xmlWriter.WriteElementString("Pass", AccountingLinkMain.talreVoConnectionInfo.password)

                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                    xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
                End If

                xmlWriter.WriteEndElement()
                xmlWriter.WriteStartElement("RequestEmployees")

                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then
                    xmlWriter.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                End If

                xmlWriter.WriteEndElement()
                xmlWriter.WriteEndElement()
                xmlWriter.Close()

                xmlRequest = getsimPROResponse(stringWriter, False, "", "", Nothing, True, False, False)

                ' Only an ampersand with a space on each side is escaped, so a name like "Smith &
                ' Sons" loads. "A&B" would still make LoadXml throw, which returns "unknown".
                xmlRequest = Replace(xmlRequest, " & ", " &amp; ")

                Dim xmlDoc As New XmlDocument()
                xmlDoc.LoadXml(xmlRequest)

                ' GetElementsByTagName counts matches at any depth. Since the test is > 1, a reply
                ' with exactly one Employee returns "no".
                If xmlDoc.GetElementsByTagName("Employee").Count > 1 Then
                    Return "yes"
                Else
                    Return "no"
                End If

            End If

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error checking if Employees Exist in talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Return "unknown"
        End Try

    End Function

End Class

' Companies result object, returned from calling
Public Class CompaniesResult

    ''' <summary>
    ''' Both fields start as "", so a property the source never sets reads as empty rather than
    ''' Nothing.
    ''' </summary>
    Private _CompanyID As String = ""
    Private _CompanyName As String = ""


    Public Property CompanyID As String
        Get
            Return _CompanyID
        End Get
        Set(ByVal value As String)
            _CompanyID = value
        End Set
    End Property

    Public Property CompanyName() As String
        Get
            Return _CompanyName
        End Get
        Set(ByVal value As String)
            _CompanyName = value
        End Set
    End Property

End Class


'Error result object, returned from calling the API
Public Class ErrorResult

    Private _faultCode As Integer = 0
    ''' <summary>
    ''' With NullValueHandling.Ignore, a missing or null faultString leaves this "" default in
    ''' place. parseError's IsNot Nothing test therefore passes, and the error is logged with empty
    ''' text.
    ''' </summary>
    Private _faultString As String = ""
    Private _ErrorType As String = ""
    Private _Message As String = ""
    Private _json As String = ""

    ''' <summary>
    ''' XmlIgnore affects only XmlSerializer. Json.NET does not use this attribute, so JsonConvert
    ''' in parseError still fills faultCode and faultString.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnore()>
    Public Property faultCode As Integer
        Get
            Return _faultCode
        End Get
        Set(ByVal value As Integer)
            _faultCode = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnore()>
    Public Property faultString() As String
        Get
            Return _faultString
        End Get
        Set(ByVal value As String)
            _faultString = value
        End Set
    End Property

    Public Property ErrorType() As String
        Get
            Return _ErrorType
        End Get
        Set(ByVal value As String)
            _ErrorType = value
        End Set
    End Property

    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Public Property json() As String
        Get
            Return _json
        End Get
        Set(ByVal value As String)
            _json = value
        End Set
    End Property

End Class


Public Class VersionResult

    ''' <summary>
    ''' These fields have no initializers, so unlike the other result classes, unset properties read
    ''' as Nothing.
    ''' </summary>
    Private _VersionNumber As String
    Private _Country As String

    Public Property VersionNumber As String
        Get
            Return _VersionNumber
        End Get
        Set(ByVal value As String)
            _VersionNumber = value
        End Set
    End Property

    Public Property Country As String
        Get
            Return _Country
        End Get
        Set(ByVal value As String)
            _Country = value
        End Set
    End Property

End Class
