' Builds qbXML vendor and employee queries limited to active records, sends each through
' getQBReply and checks the reply status with getQBError before parsing. Each returned record is
' mapped into an AccPayResult or EmployeeResult, and the list is returned. When the status reports
' an error, the message is logged and the list comes back empty. Supplier mapping also reads
' shared state: the qbXML version and multicurrency support in QBHostInfo, the
' cb_multiple_currencies checkbox, and the QBTerms and QBCurrencies lists. Terms and currency are
' filled only when those lists already hold a matching ListID.
Imports System.Xml


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns a list of AccPayResult, one per active vendor in the reply. The list is empty when
    ''' QuickBooks reports an error or returns no vendors.
    ''' </summary>
    Public Function getQBSuppliers()

        ' Created before the request, so the error branch returns this list with nothing added.
        Dim AccPayResults As IList(Of AccPayResult) = New List(Of AccPayResult)
        Dim retQBSuppliers As String = ""

        ': QB Build Query String 
        retQBSuppliers = retQBSuppliers & "<?xml version=""1.0"" ?>"
        ' The same SupportedQBXMLVersion value is read again later to decide whether ShipAddress
        ' is used, so the request version and the parsing rules stay in step.
        retQBSuppliers = retQBSuppliers & "<?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion & """?>"
        retQBSuppliers = retQBSuppliers & "<QBXML>"
        retQBSuppliers = retQBSuppliers & "<QBXMLMsgsRq onError=""stopOnError"">"
        retQBSuppliers = retQBSuppliers & "<VendorQueryRq>"

        ' ActiveOnly filters inactive vendors out on the QuickBooks side, so they never reach the
        ' loop below.
        retQBSuppliers = retQBSuppliers & "<ActiveStatus>ActiveOnly</ActiveStatus>"

        retQBSuppliers = retQBSuppliers & "</VendorQueryRq>"
        retQBSuppliers = retQBSuppliers & "</QBXMLMsgsRq>"
        retQBSuppliers = retQBSuppliers & "</QBXML>"

        ': Send request and receive reply ':
        Dim myQBReply As String = getQBReply(retQBSuppliers, False)
        ' The status is taken from the VendorQueryRs element, so the element name must match the
        ' request element VendorQueryRq.
        Dim myQBError As QBErrorInfo = getQBError("VendorQueryRs", myQBReply)
        If myQBError.isError = True Then
            ' The log text has the form "message [severity (code)]", for example "Some message
            ' [Error (3100)]".
            common.writeLogToTalreVo("", "", myQBError.statusMessage & " [" & myQBError.statusSeverity & " (" & myQBError.statusCode & ")]", AppLogEnum.Error_Result, "")
        Else
            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.LoadXml(myQBReply)
            ' Takes the first VendorQueryRs element, which the request above produces as its only
            ' response.
            Dim QBReply As XmlNode = xmlDoc.GetElementsByTagName("VendorQueryRs").Item(0)
            Dim QBReplyAttributes As XmlAttributeCollection = QBReply.Attributes

            ': Output the document with selected nodes  
            Dim xnList As XmlNodeList = QBReply.SelectNodes("//VendorRet")
            Dim xn As XmlNode


            ' The path "//VendorRet" starts at the document root, so every VendorRet in the reply
            ' is matched, not only those under QBReply.
            For Each xn In xnList

                Dim AccPayResult As AccPayResult = New AccPayResult()

                ' The vendor name goes into AccPayContactName, which is also passed to
                ' returnAddress for both address blocks.
                If Not xn.SelectSingleNode("./Name") Is Nothing Then
                    AccPayResult.AccPayContactName = xn.SelectSingleNode("./Name").InnerText
                End If


                Dim strMiddleName As String = ""
                Dim strAltContact As String = ""

                ' Each optional element is read only if present. Otherwise the property keeps its
                ' default value, which the IsNullOrEmpty checks below treat as empty.
                If Not xn.SelectSingleNode("./FirstName") Is Nothing Then
                    AccPayResult.FirstName = xn.SelectSingleNode("./FirstName").InnerText
                End If
                If Not xn.SelectSingleNode("./MiddleName") Is Nothing Then
                    strMiddleName = xn.SelectSingleNode("./MiddleName").InnerText
                End If
                If Not xn.SelectSingleNode("./LastName") Is Nothing Then
                    AccPayResult.LastName = xn.SelectSingleNode("./LastName").InnerText


                End If
                ' Contact joins first, middle and last name with single spaces and skips empty
                ' parts. For example, "Ann" with no middle name and "Lee" gives "Ann Lee", and
                ' only a middle name "J" gives "J". This must run before the address blocks,
                ' because they pass Contact to returnAddress.
                strAltContact = AccPayResult.FirstName
                If Not String.IsNullOrEmpty(strMiddleName) Then
                    If Not String.IsNullOrEmpty(strAltContact) Then
                        strAltContact = strAltContact & " "
                    End If
                    strAltContact = strAltContact & strMiddleName
                End If
                If Not String.IsNullOrEmpty(AccPayResult.LastName) Then
                    If Not String.IsNullOrEmpty(strAltContact) Then
                        strAltContact = strAltContact & " "
                    End If
                    strAltContact = strAltContact & AccPayResult.LastName
                End If

                AccPayResult.Contact = strAltContact

                ' The Mail fields are set only when VendorAddress exists. Otherwise they keep
                ' their defaults, and the pre-11 branch below copies those defaults into the Home
                ' fields.
                If Not xn.SelectSingleNode("./VendorAddress") Is Nothing Then

                    Dim Addr1 As String = ""
                    Dim Addr2 As String = ""
                    Dim Addr3 As String = ""
                    Dim Addr4 As String = ""
                    Dim Addr5 As String = ""

                    If Not xn.SelectSingleNode("./VendorAddress/Addr1") Is Nothing Then
                        Addr1 = xn.SelectSingleNode("./VendorAddress/Addr1").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/Addr2") Is Nothing Then
                        Addr2 = xn.SelectSingleNode("./VendorAddress/Addr2").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/Addr3") Is Nothing Then
                        Addr3 = xn.SelectSingleNode("./VendorAddress/Addr3").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/Addr4") Is Nothing Then
                        Addr4 = xn.SelectSingleNode("./VendorAddress/Addr4").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/Addr5") Is Nothing Then
                        Addr5 = xn.SelectSingleNode("./VendorAddress/Addr5").InnerText
                    End If

                    ' The list always starts with five entries in order, and a missing line is an
                    ' empty string. It is then replaced by whatever common.returnAddress returns
                    ' for this vendor name and contact.
                    Dim arr_address As New ArrayList From {
                        Addr1,
                        Addr2,
                        Addr3,
                        Addr4,
                        Addr5
                    }
                    'Quickly parse address data

                    arr_address = common.returnAddress(arr_address, AccPayResult.AccPayContactName, AccPayResult.Contact)

                    ' MailAddress is overwritten only when the returned list has entries. Each
                    ' line is followed by CRLF, so {"1 Main St", "Unit 2"} gives "1 Main St" CRLF
                    ' "Unit 2" CRLF, ending with a line break.
                    If arr_address.Count > 0 Then
                        AccPayResult.MailAddress = ""

                        For Each s_address As String In arr_address
                            AccPayResult.MailAddress = AccPayResult.MailAddress & s_address & vbCrLf
                        Next
                    End If

                    ' City is stored as MailSuburb. State, postcode and country follow the same
                    ' optional read.
                    If Not xn.SelectSingleNode("./VendorAddress/City") Is Nothing Then
                        AccPayResult.MailSuburb = xn.SelectSingleNode("./VendorAddress/City").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/State") Is Nothing Then
                        AccPayResult.MailState = xn.SelectSingleNode("./VendorAddress/State").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/PostalCode") Is Nothing Then
                        AccPayResult.MailPostcode = xn.SelectSingleNode("./VendorAddress/PostalCode").InnerText
                    End If
                    If Not xn.SelectSingleNode("./VendorAddress/Country") Is Nothing Then
                        AccPayResult.MailCountry = xn.SelectSingleNode("./VendorAddress/Country").InnerText
                    End If

                End If
                ' The version string is converted to a number, so "13.0" gives 13 and takes the
                ' ShipAddress path, while "10.0" takes the copy path below. At version 11 or later
                ' with no ShipAddress element, the Home fields stay unset; they are not filled
                ' from the mailing address.
                If Convert.ToDouble(CDec(QBHostInfo.SupportedQBXMLVersion)) >= 11 Then
                    'Only use the ship address for qbXML 11 and later.
                    If Not xn.SelectSingleNode("./ShipAddress") Is Nothing Then

                        ' Parses the same way as the mailing address, but writes to the Home
                        ' fields.
                        Dim Addr1 As String = ""
                        Dim Addr2 As String = ""
                        Dim Addr3 As String = ""
                        Dim Addr4 As String = ""
                        Dim Addr5 As String = ""

                        If Not xn.SelectSingleNode("./ShipAddress/Addr1") Is Nothing Then
                            Addr1 = xn.SelectSingleNode("./ShipAddress/Addr1").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/Addr2") Is Nothing Then
                            Addr2 = xn.SelectSingleNode("./ShipAddress/Addr2").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/Addr3") Is Nothing Then
                            Addr3 = xn.SelectSingleNode("./ShipAddress/Addr3").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/Addr4") Is Nothing Then
                            Addr4 = xn.SelectSingleNode("./ShipAddress/Addr4").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/Addr5") Is Nothing Then
                            Addr5 = xn.SelectSingleNode("./ShipAddress/Addr5").InnerText
                        End If

                        Dim arr_address As New ArrayList From {
                            Addr1,
                            Addr2,
                            Addr3,
                            Addr4,
                            Addr5
                        }
                        'Quickly parse address data

                        arr_address = common.returnAddress(arr_address, AccPayResult.AccPayContactName, AccPayResult.Contact)

                        ' As with MailAddress, HomeAddress is replaced only for a non-empty list,
                        ' and each line ends with CRLF.
                        If arr_address.Count > 0 Then
                            AccPayResult.HomeAddress = ""

                            For Each s_address As String In arr_address
                                AccPayResult.HomeAddress = AccPayResult.HomeAddress & s_address & vbCrLf
                            Next
                        End If

                        If Not xn.SelectSingleNode("./ShipAddress/City") Is Nothing Then
                            AccPayResult.HomeSuburb = xn.SelectSingleNode("./ShipAddress/City").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/State") Is Nothing Then
                            AccPayResult.HomeState = xn.SelectSingleNode("./ShipAddress/State").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/PostalCode") Is Nothing Then
                            AccPayResult.HomePostcode = xn.SelectSingleNode("./ShipAddress/PostalCode").InnerText
                        End If
                        If Not xn.SelectSingleNode("./ShipAddress/Country") Is Nothing Then
                            AccPayResult.HomeCountry = xn.SelectSingleNode("./ShipAddress/Country").InnerText
                        End If

                    End If
                Else
                    'Fudge the mailing address into the home address
                    AccPayResult.HomeAddress = AccPayResult.MailAddress
                    ' The copy depends on the mailing block above having already run; moving it
                    ' earlier would copy empty values.
                    AccPayResult.HomeCountry = AccPayResult.MailCountry
                    AccPayResult.HomePostcode = AccPayResult.MailPostcode
                    AccPayResult.HomeState = AccPayResult.MailState
                    AccPayResult.HomeSuburb = AccPayResult.MailSuburb
                End If

                'Phone 1 and Phone 2
                If Not xn.SelectSingleNode("./Phone") Is Nothing Then
                    ' Phone goes to Phone1 and AltPhone to Phone2.
                    AccPayResult.Phone1 = xn.SelectSingleNode("./Phone").InnerText
                End If
                If Not xn.SelectSingleNode("./AltPhone") Is Nothing Then
                    AccPayResult.Phone2 = xn.SelectSingleNode("./AltPhone").InnerText
                End If

                'Fax
                If Not xn.SelectSingleNode("./Fax") Is Nothing Then
                    AccPayResult.Fax = xn.SelectSingleNode("./Fax").InnerText
                End If

                'Email 
                If Not xn.SelectSingleNode("./Email") Is Nothing Then
                    AccPayResult.Email = xn.SelectSingleNode("./Email").InnerText
                End If

                'Account Number
                If Not xn.SelectSingleNode("./AccountNumber") Is Nothing Then
                    ' The vendor's AccountNumber is stored in Account.
                    AccPayResult.Account = xn.SelectSingleNode("./AccountNumber").InnerText
                End If

                If Not xn.SelectSingleNode("./Notes") Is Nothing Then
                    AccPayResult.Notes = xn.SelectSingleNode("./Notes").InnerText
                End If

                If Not xn.SelectSingleNode("./TermsRef") Is Nothing Then
                    ' The ListID links the vendor to an entry in QBTerms. A missing or empty
                    ' ListID leaves the payment term fields unset.
                    Dim QBTermListID As String = xn.SelectSingleNode("./TermsRef/ListID").InnerText
                    If Not String.IsNullOrEmpty(QBTermListID) Then
                        ' Linear search that does not stop at a match, so if QBTerms held the same
                        ' ListID twice, the last one would win. A "Standard" term becomes type
                        ' "invoice" and any other type becomes "month". In both cases DueDays
                        ' becomes PaymentTerm; for example, Standard with DueDays 30 gives
                        ' "invoice" and 30.
                        For Each QBTermsref As QBXMLTerms In QBTerms
                            If QBTermsref.ListID = QBTermListID Then
                                If QBTermsref.Type = "Standard" Then
                                    AccPayResult.PaymentTermType = "invoice"
                                    AccPayResult.PaymentTerm = QBTermsref.DueDays
                                Else
                                    AccPayResult.PaymentTermType = "month"
                                    AccPayResult.PaymentTerm = QBTermsref.DueDays
                                End If
                            End If
                        Next
                    End If
                End If

                ': handle currency if multicurrency set
                If CBool(cb_multiple_currencies.Checked) And QBHostInfo.SupportsMultiCurrency Then
                    ' Reached only when the multiple-currencies checkbox is ticked and the host
                    ' reports multicurrency support. Otherwise Currency is never set.
                    If Not xn.SelectSingleNode("./CurrencyRef") Is Nothing Then
                        Dim CurrencyListID As String = xn.SelectSingleNode("./CurrencyRef/ListID").InnerText
                        If Not String.IsNullOrEmpty(CurrencyListID) Then
                            ' Maps the vendor's currency ListID to a currency code from
                            ' QBCurrencies. With no match, Currency stays unset; with duplicates,
                            ' the last match wins.
                            For Each QBCurrencyRef As QBXMLCurrency In QBCurrencies
                                If QBCurrencyRef.ListID = CurrencyListID Then
                                    AccPayResult.Currency = QBCurrencyRef.CurrencyCode
                                End If
                            Next
                        End If

                    End If
                End If

                ' Every VendorRet is added, even one lacking a Name or address.
                AccPayResults.Add(AccPayResult)

            Next

        End If ': myQBError.isError is false
        ' Returns the filled list after the loop, or the empty list after an error.
        Return AccPayResults


    End Function
    ''' <summary>
    ''' Returns a list of EmployeeResult, one per active employee. It follows the same request,
    ''' status check and parse steps as getQBSuppliers, with a simpler field mapping.
    ''' </summary>
    Public Function getQBEmployees()

        Dim EmployeeResults As IList(Of EmployeeResult) = New List(Of EmployeeResult)
        Dim retQBEmployees As String = ""

        ': QB Build Query String 
        retQBEmployees = retQBEmployees & "<?xml version=""1.0"" ?>"
        retQBEmployees = retQBEmployees & "<?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion & """?>"
        retQBEmployees = retQBEmployees & "<QBXML>"
        retQBEmployees = retQBEmployees & "<QBXMLMsgsRq onError=""stopOnError"">"
        retQBEmployees = retQBEmployees & "<EmployeeQueryRq>"

        ' As with vendors, only active employees are requested.
        retQBEmployees = retQBEmployees & "<ActiveStatus>ActiveOnly</ActiveStatus>"

        retQBEmployees = retQBEmployees & "</EmployeeQueryRq>"
        retQBEmployees = retQBEmployees & "</QBXMLMsgsRq>"
        retQBEmployees = retQBEmployees & "</QBXML>"
        ': Send request and receive reply ':
        Dim myQBReply As String = getQBReply(retQBEmployees, False)
        ' The status is checked on the EmployeeQueryRs element, which answers the EmployeeQueryRq
        ' above.
        Dim myQBError As QBErrorInfo = getQBError("EmployeeQueryRs", myQBReply)
        If myQBError.isError = True Then
            common.writeLogToTalreVo("", "", myQBError.statusMessage & " [" & myQBError.statusSeverity & " (" & myQBError.statusCode & ")]", AppLogEnum.Error_Result, "")
        Else
            Dim xmlDoc As XmlDocument = New XmlDocument()
            xmlDoc.LoadXml(myQBReply)
            ' Takes the first EmployeeQueryRs element, the only response to this single request.
            Dim QBReply As XmlNode = xmlDoc.GetElementsByTagName("EmployeeQueryRs").Item(0)
            Dim QBReplyAttributes As XmlAttributeCollection = QBReply.Attributes

            ': Output the document with selected nodes  
            Dim xnList As XmlNodeList = QBReply.SelectNodes("//EmployeeRet")
            Dim xn As XmlNode


            ' "//EmployeeRet" is also matched from the document root.
            For Each xn In xnList

                Dim EmployeeResult As EmployeeResult = New EmployeeResult()
                'Employee Name
                If Not xn.SelectSingleNode("./Name") Is Nothing Then
                    EmployeeResult.EmployeeName = xn.SelectSingleNode("./Name").InnerText
                End If

                'Employee ADDRESSES
                If Not xn.SelectSingleNode("./EmployeeAddress") Is Nothing Then

                    ' Only Addr1 and Addr2 are read, and no returnAddress step is applied, unlike
                    ' vendors. The employee address fills only the Home fields.
                    Dim ua1 As String = ""
                    Dim ua2 As String = ""

                    If Not xn.SelectSingleNode("./EmployeeAddress/Addr1") Is Nothing Then
                        ua1 = xn.SelectSingleNode("./EmployeeAddress/Addr1").InnerText
                    End If
                    If Not xn.SelectSingleNode("./EmployeeAddress/Addr2") Is Nothing Then
                        ua2 = xn.SelectSingleNode("./EmployeeAddress/Addr2").InnerText
                    End If
                    ' Always joins the two lines with one CRLF between them. "5 High St" and ""
                    ' gives "5 High St" CRLF, and two missing lines give just CRLF.
                    EmployeeResult.HomeAddress = ua1 & vbCrLf & ua2

                    ' City is stored as HomeSuburb, matching the vendor mapping.
                    If Not xn.SelectSingleNode("./EmployeeAddress/City") Is Nothing Then
                        EmployeeResult.HomeSuburb = xn.SelectSingleNode("./EmployeeAddress/City").InnerText
                    End If
                    If Not xn.SelectSingleNode("./EmployeeAddress/State") Is Nothing Then
                        EmployeeResult.HomeState = xn.SelectSingleNode("./EmployeeAddress/State").InnerText
                    End If
                    If Not xn.SelectSingleNode("./EmployeeAddress/PostalCode") Is Nothing Then
                        EmployeeResult.HomePostcode = xn.SelectSingleNode("./EmployeeAddress/PostalCode").InnerText
                    End If
                    If Not xn.SelectSingleNode("./EmployeeAddress/Country") Is Nothing Then
                        EmployeeResult.HomeCountry = xn.SelectSingleNode("./EmployeeAddress/Country").InnerText
                    End If

                End If

                'Phone Numbers
                If Not xn.SelectSingleNode("./Phone") Is Nothing Then
                    ' Employees have a single Phone1; there is no AltPhone mapping here.
                    EmployeeResult.Phone1 = xn.SelectSingleNode("./Phone").InnerText
                End If

                'Email Addresses
                If Not xn.SelectSingleNode("./Email") Is Nothing Then
                    EmployeeResult.Email = xn.SelectSingleNode("./Email").InnerText
                End If

                'Mobile Number
                If Not xn.SelectSingleNode("./Mobile") Is Nothing Then
                    ' Mobile is stored separately from Phone1.
                    EmployeeResult.Mobile = xn.SelectSingleNode("./Mobile").InnerText
                End If

                'Fax Number
                If Not xn.SelectSingleNode("./Fax") Is Nothing Then
                    EmployeeResult.Fax = xn.SelectSingleNode("./Fax").InnerText
                End If

                'Start Date
                If Not xn.SelectSingleNode("./HiredDate") Is Nothing Then
                    ' HiredDate is copied as the raw reply text into DOC, without date parsing.
                    EmployeeResult.DOC = xn.SelectSingleNode("./HiredDate").InnerText
                End If
                If Not xn.SelectSingleNode("./BirthDate") Is Nothing Then
                    ' BirthDate is copied the same way into DOB.
                    EmployeeResult.DOB = xn.SelectSingleNode("./BirthDate").InnerText
                End If

                ' Each EmployeeRet is added whatever fields it lacks.
                EmployeeResults.Add(EmployeeResult)

            Next

        End If ': myQBError.isError is false

        ' Returns the filled list, or an empty list when the status check failed.
        Return EmployeeResults

    End Function
End Class
