' Reads reference lists and single records from the accounting company file over qbXML, and adds
' payment methods and data-extension fields to it. Every method builds a qbXML request string by
' concatenation, stamps it with QBHostInfo.SupportedQBXMLVersion and stopOnError, and hands it to
' getQBReply. The reply goes to getQBError, keyed by the matching "...Rs" element name, and is
' then parsed with XmlDocument. getQBTerms and getQBCurrencies refill the shared QBTerms and
' QBCurrencies collections, and the lookups return a QBRecordInfo whose Exists, ListID and
' EditSequence tell the caller whether to add or modify. With Option Strict Off, the functions
' declared without a return type return Object, so callers use their results late-bound.
Option Strict Off
Option Explicit On

Imports System.Collections.Specialized
Imports System.Xml


Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Rebuilds QBTerms from the active terms list, producing one QBXMLTerms per StandardTermsRet
    ''' and per DateDrivenTermsRet, standard ones first.
    ''' </summary>
    Public Sub getQBTerms()

        ' Cleared before the query so that a failed request leaves QBTerms empty rather than
        ' holding stale entries from an earlier call.
        QBTerms.Clear()

        Dim outputXML As String
        outputXML = ""
        ' The processing instruction carries the qbXML version from QBHostInfo, so the request
        ' matches whatever version QBHostInfo currently reports.
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<TermsQueryRq>"
        ' ActiveOnly keeps inactive terms out of the list, so a term referenced only by old
        ' records will not be found here.
        outputXML = outputXML & "<ActiveStatus>ActiveOnly</ActiveStatus>"
        outputXML = outputXML & "</TermsQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Dim resp As String = getQBReply(outputXML, False)
        Dim errorCheck As QBErrorInfo = getQBError("TermsQueryRs", resp)
        ' On error the problem is logged with message, severity and code, and the sub returns with
        ' QBTerms still empty.
        If errorCheck.isError Then
            common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
            Exit Sub
        End If

        Dim XMLDoc As XmlDocument = New XmlDocument()
        XMLDoc.LoadXml(resp)

        Dim responseList As XmlNodeList
        responseList = XMLDoc.GetElementsByTagName("TermsQueryRs")
        ' The inner lists are taken from XMLDoc rather than from responseNode, so each pass
        ' collects every matching element in the whole reply.
        For Each responseNode As XmlNode In responseList
            Dim StandardList As XmlNodeList
            StandardList = XMLDoc.GetElementsByTagName("StandardTermsRet")
            For Each standardNode As XmlNode In StandardList
                ' Each field is copied only when its child element exists; an absent one keeps the
                ' QBXMLTerms default instead of throwing.
                Dim QBTerm As QBXMLTerms = New QBXMLTerms
                ' Type records which element the term came from, and consumers need it to read
                ' DueDays and DiscountDays correctly.
                QBTerm.Type = "Standard"
                If (Not standardNode.SelectSingleNode("./ListID") Is Nothing) Then
                    QBTerm.ListID = standardNode.SelectSingleNode("./ListID").InnerText
                End If
                If (Not standardNode.SelectSingleNode("./EditSequence") Is Nothing) Then
                    QBTerm.EditSequence = standardNode.SelectSingleNode("./EditSequence").InnerText
                End If
                If (Not standardNode.SelectSingleNode("./Name") Is Nothing) Then
                    QBTerm.Name = standardNode.SelectSingleNode("./Name").InnerText
                End If
                If (Not standardNode.SelectSingleNode("./StdDueDays") Is Nothing) Then
                    ' For standard terms, DueDays holds StdDueDays and DiscountDays holds
                    ' StdDiscountDays, both as counts of days.
                    QBTerm.DueDays = standardNode.SelectSingleNode("./StdDueDays").InnerText
                End If
                If (Not standardNode.SelectSingleNode("./StdDiscountDays") Is Nothing) Then
                    QBTerm.DiscountDays = standardNode.SelectSingleNode("./StdDiscountDays").InnerText
                End If
                QBTerms.Add(QBTerm)

            Next

            Dim DateDrivenList As XmlNodeList
            DateDrivenList = XMLDoc.GetElementsByTagName("DateDrivenTermsRet")
            For Each dateDrivenNode As XmlNode In DateDrivenList
                Dim QBTerm As QBXMLTerms = New QBXMLTerms
                ' Date-driven terms fill the same QBXMLTerms fields, but several of them carry
                ' different meanings from the standard branch.
                QBTerm.Type = "DateDriven"
                If (Not dateDrivenNode.SelectSingleNode("./ListID") Is Nothing) Then
                    QBTerm.ListID = dateDrivenNode.SelectSingleNode("./ListID").InnerText
                End If
                If (Not dateDrivenNode.SelectSingleNode("./EditSequence") Is Nothing) Then
                    QBTerm.EditSequence = dateDrivenNode.SelectSingleNode("./EditSequence").InnerText
                End If
                If (Not dateDrivenNode.SelectSingleNode("./Name") Is Nothing) Then
                    QBTerm.Name = dateDrivenNode.SelectSingleNode("./Name").InnerText
                End If
                If (Not dateDrivenNode.SelectSingleNode("./DayOfMonthDue") Is Nothing) Then
                    ' DayDue is set only in this branch, so standard terms never carry a value
                    ' here.
                    QBTerm.DayDue = dateDrivenNode.SelectSingleNode("./DayOfMonthDue").InnerText
                End If
                If (Not dateDrivenNode.SelectSingleNode("./DueNextMonthDays") Is Nothing) Then
                    ' DueNextMonthDays is stored in DueDays, and DiscountDayOfMonth goes into
                    ' DiscountDays below. For a "DateDriven" entry these are not day counts, so
                    ' Type must be checked before using them.
                    QBTerm.DueDays = dateDrivenNode.SelectSingleNode("./DueNextMonthDays").InnerText
                End If
                If (Not dateDrivenNode.SelectSingleNode("./DiscountDayOfMonth") Is Nothing) Then
                    QBTerm.DiscountDays = dateDrivenNode.SelectSingleNode("./DiscountDayOfMonth").InnerText
                End If
                QBTerms.Add(QBTerm)
            Next

        Next

    End Sub

    ''' <summary>
    ''' Rebuilds QBCurrencies from the active currency list, with one QBXMLCurrency per CurrencyRet
    ''' in the reply.
    ''' </summary>
    Public Sub getQBCurrencies()

        ' Cleared first so that an error exit leaves an empty collection, not the previous
        ' contents.
        QBCurrencies.Clear()

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<CurrencyQueryRq>"
        outputXML = outputXML & "<ActiveStatus>ActiveOnly</ActiveStatus>"
        outputXML = outputXML & "</CurrencyQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"


        Dim resp As String = getQBReply(outputXML, False)
        Dim errorCheck As QBErrorInfo = getQBError("CurrencyQueryRs", resp)
        ' Any error reported by getQBError is logged and ends the sub, leaving no currencies
        ' loaded.
        If errorCheck.isError Then
            common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
            Exit Sub
        End If

        Dim XMLDoc As XmlDocument = New XmlDocument()
        XMLDoc.LoadXml(resp)

        Dim Existsnode As XmlNode
        ' Takes the first CurrencyQueryRs; the request sends exactly one CurrencyQueryRq.
        Existsnode = XMLDoc.GetElementsByTagName("CurrencyQueryRs").Item(0)
        Dim attListR As XmlAttributeCollection = Existsnode.Attributes
        ' An XPath starting with "//" searches from the document root, so this finds every
        ' CurrencyRet in the reply, not just descendants of Existsnode.
        Dim exsistsNodeList As XmlNodeList = Existsnode.SelectNodes("//CurrencyRet")
        For Each exsistNodeR As XmlNode In exsistsNodeList
            Dim QBCurrency As QBXMLCurrency = New QBXMLCurrency
            ' Each optional child is copied only when present, so missing elements leave the
            ' defaults of QBXMLCurrency.
            If (Not exsistNodeR.SelectSingleNode("./ListID") Is Nothing) Then
                QBCurrency.ListID = exsistNodeR.SelectSingleNode("./ListID").InnerText
            End If
            If (Not exsistNodeR.SelectSingleNode("./EditSequence") Is Nothing) Then
                QBCurrency.EditSequence = exsistNodeR.SelectSingleNode("./EditSequence").InnerText
            End If
            If (Not exsistNodeR.SelectSingleNode("./Name") Is Nothing) Then
                QBCurrency.Name = exsistNodeR.SelectSingleNode("./Name").InnerText
            End If
            If (Not exsistNodeR.SelectSingleNode("./CurrencyCode") Is Nothing) Then
                QBCurrency.CurrencyCode = exsistNodeR.SelectSingleNode("./CurrencyCode").InnerText
            End If
            If (Not exsistNodeR.SelectSingleNode("./ExchangeRate") Is Nothing) Then
                QBCurrency.ExchangeRate = exsistNodeR.SelectSingleNode("./ExchangeRate").InnerText
            End If
            QBCurrencies.Add(QBCurrency)
        Next

    End Sub

    ''' <summary>
    ''' Looks up a vendor by full name and returns a QBRecordInfo with Exists, ListID and
    ''' EditSequence. The declaration has no return type, so it returns Object.
    ''' </summary>
    Public Function getQBSupplier(ByVal thisClient As String)
        Dim recordInfo As QBRecordInfo = New QBRecordInfo()
        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0""?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<VendorQueryRq>"
        outputXML = outputXML & "<FullName>"
        ' The name goes through common.correctXML before it is embedded in the FullName element.
        outputXML = outputXML & common.correctXML(thisClient)
        outputXML = outputXML & "</FullName>"
        outputXML = outputXML & "</VendorQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Dim resp As String = getQBReply(outputXML, False)
        Dim errorCheck As QBErrorInfo = getQBError("VendorQueryRs", resp)
        ' Error replies are split by severity. A non-"Warn" error, such as an "Error" severity, is
        ' logged before returning Exists = False; a "Warn" one returns the same result without
        ' logging.
        If errorCheck.isError And errorCheck.statusSeverity <> "Warn" Then
            common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
            recordInfo.Exists = False
            Return recordInfo
        ElseIf errorCheck.isError Then
            recordInfo.Exists = False
            Return recordInfo
        End If

        Dim XMLDoc As XmlDocument = New XmlDocument()
        XMLDoc.LoadXml(resp)

        Dim Existsnode As XmlNode
        Existsnode = XMLDoc.GetElementsByTagName("VendorQueryRs").Item(0)        ' find node
        Dim exsistsNodeList As XmlNodeList = Existsnode.SelectNodes("//VendorRet")

        Dim exsistNodeR As XmlNode
        ' Only the first VendorRet is read, and its ListID and EditSequence are required here,
        ' unlike the optional fields in the list loaders.
        exsistNodeR = exsistsNodeList.Item(0)
        recordInfo.ListID = exsistNodeR.SelectSingleNode("./ListID").InnerText
        recordInfo.EditSequence = exsistNodeR.SelectSingleNode("./EditSequence").InnerText
        ' In test mode the ids found are echoed to txt_history so they can be seen during a run.
        If cb_testmode.Checked = True Then
            txt_history.AppendText(vbNewLine & thisClient & " : Supplier LISTID " & recordInfo.ListID & vbNewLine)
            txt_history.AppendText(thisClient & " : Supplier EditSequence " & recordInfo.EditSequence & vbNewLine)
        End If
        recordInfo.Exists = True
        Return recordInfo
    End Function

    ''' <summary>
    ''' Looks up an employee by full name and returns a QBRecordInfo, as Object, with Exists set by
    ''' whether the reply reports success.
    ''' </summary>
    Public Function getQBEmployee(ByVal thisEmployee As String)
        Dim recordInfo As QBRecordInfo = New QBRecordInfo()
        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0""?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<EmployeeQueryRq>"
        outputXML = outputXML & "<FullName>"
        outputXML = outputXML & common.correctXML(thisEmployee)
        outputXML = outputXML & "</FullName>"
        outputXML = outputXML & "</EmployeeQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"
        Dim resp As String
        Dim errorCheck As QBErrorInfo
        resp = getQBReply(outputXML, False)
        errorCheck = getQBError("EmployeeQueryRs", resp)

        ' Success is detected by a plain substring search for statusCode="0" in the raw reply.
        ' Because the quotes are included, a code such as "500" does not match. Any reply without
        ' that exact text gives Exists = False, and nothing is logged.
        If (InStr(resp, "statusCode=" & Chr(34) & "0" & Chr(34)) <> 0) Then
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim Existsnode As XmlNode
            Existsnode = XMLDoc.GetElementsByTagName("EmployeeQueryRs").Item(0)
            Dim exsistsNodeList As XmlNodeList = Existsnode.SelectNodes("//EmployeeRet")

            Dim exsistNodeR As XmlNode
            ' The first EmployeeRet supplies ListID and EditSequence; both elements must be
            ' present on it.
            exsistNodeR = exsistsNodeList.Item(0)
            recordInfo.ListID = exsistNodeR.SelectSingleNode("./ListID").InnerText
            recordInfo.EditSequence = exsistNodeR.SelectSingleNode("./EditSequence").InnerText
            If cb_testmode.Checked = True Then
                ' The test-mode history lines label these ids "Client" even though the record is
                ' an employee.
                txt_history.AppendText(vbNewLine & thisEmployee & " : Client LISTID " & recordInfo.ListID & vbNewLine)
                txt_history.AppendText(thisEmployee & " : Client EditSequence " & recordInfo.EditSequence & vbNewLine)
            End If
            recordInfo.Exists = True
            Return recordInfo
        Else
            recordInfo.Exists = False
            Return recordInfo
        End If
    End Function

    ''' <summary>
    ''' Looks up a journal entry by RefNumber and returns its TxnID as ListID along with
    ''' EditSequence. Errors come back in errorMessage or isError rather than being raised.
    ''' </summary>
    Public Function getQBInventoryJournal(ByVal inventoryJournalNumber As String)
        Dim recordInfo As QBRecordInfo = New QBRecordInfo()

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<JournalEntryQueryRq>"
        ' The reference number is inserted into the RefNumber element exactly as given, without
        ' the correctXML call used by the other lookups.
        outputXML = outputXML & "<RefNumber>" & inventoryJournalNumber & "</RefNumber>"
        outputXML = outputXML & "</JournalEntryQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        ' Parsing, attribute reads and node access all sit inside this Try, so any exception ends
        ' in the Catch below with isError = True.
        Try
            Dim resp As String
            resp = getQBReply(outputXML, False)
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim Invoicenode As XmlNode
            Invoicenode = XMLDoc.GetElementsByTagName("JournalEntryQueryRs").Item(0)
            Dim attList As XmlAttributeCollection = Invoicenode.Attributes
            Dim invoiceNodeList As XmlNodeList = Invoicenode.SelectNodes("//JournalEntryRet")
            ' The status attributes are read straight off JournalEntryQueryRs. If the element or
            ' an attribute is missing, the Catch handles the exception.
            Dim statusCode As String = attList.GetNamedItem("statusCode").Value
            Dim statusSeverity As String = attList.GetNamedItem("statusSeverity").Value
            Dim statusMessage As String = attList.GetNamedItem("statusMessage").Value

            ' A non-zero status is returned in errorMessage with Exists = False. isError stays
            ' unset and nothing is logged, so the caller must inspect errorMessage.
            If statusCode <> "0" Then
                recordInfo.errorMessage = New QBErrorInfo()
                recordInfo.errorMessage.statusCode = statusCode
                recordInfo.errorMessage.statusMessage = statusMessage
                recordInfo.errorMessage.statusSeverity = statusSeverity
                recordInfo.Exists = False
                Return recordInfo
            End If

            Dim i As Integer
            ' With several matching entries each pass overwrites the ids, so the last
            ' JournalEntryRet wins. With none, Exists is never set here and keeps its QBRecordInfo
            ' default.
            For i = 0 To invoiceNodeList.Count - 1
                Dim invoiceNodeR As XmlNode
                invoiceNodeR = invoiceNodeList.Item(i)
                recordInfo.ListID = invoiceNodeR.SelectSingleNode("./TxnID").InnerText
                recordInfo.EditSequence = invoiceNodeR.SelectSingleNode("./EditSequence").InnerText
                recordInfo.Exists = True
            Next

        Catch e As Exception
            ' The exception message is logged under "Error" and returned as isError = True, with
            ' Exists not set in this path.
            common.writeLogToTalreVo("", "Error", e.Message, AppLogEnum.Error_Result, "")
            recordInfo.isError = True
            Return recordInfo
        End Try

        Return recordInfo
    End Function

    ''' <summary>
    ''' Looks up a credit memo by RefNumber. Pass isDupCheck = True to probe for an existing memo
    ''' without writing a log entry when the query reports an error.
    ''' </summary>
    Public Function getQBCredit(ByVal invoiceNumber As String, Optional ByVal isDupCheck As Boolean = False)
        Dim recordInfo As QBRecordInfo = New QBRecordInfo()

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<CreditMemoQueryRq>"
        outputXML = outputXML & "<RefNumber>" & common.correctXML(invoiceNumber) & "</RefNumber>"
        outputXML = outputXML & "</CreditMemoQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Try
            Dim resp As String = getQBReply(outputXML, False)
            Dim errorCheck As QBErrorInfo = getQBError("CreditMemoQueryRs", resp)
            ' A getQBError failure marks the result both isError = True and Exists = False, so a
            ' caller that checks only Exists reads it as "not found".
            If errorCheck.isError Then
                recordInfo.isError = True
                recordInfo.Exists = False
                ' Logging is skipped during duplicate checks, where an error reply is an expected
                ' outcome.
                If isDupCheck = False Then
                    common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
                End If
                Return recordInfo
            End If

            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim Existsnode As XmlNode
            Existsnode = XMLDoc.GetElementsByTagName("CreditMemoQueryRs").Item(0)
            Dim attList As XmlAttributeCollection = Existsnode.Attributes
            Dim exsistsNodeList As XmlNodeList = Existsnode.SelectNodes("//CreditMemoRet")
            Dim statusCode As String = attList.GetNamedItem("statusCode").Value
            Dim statusSeverity As String = attList.GetNamedItem("statusSeverity").Value
            Dim statusMessage As String = attList.GetNamedItem("statusMessage").Value

            ' This second check catches any non-zero statusCode that passed getQBError's test.
            ' Unlike the branch above, it fills errorMessage, leaves isError untouched and logs
            ' nothing.
            If statusCode <> "0" Then
                recordInfo.errorMessage = New QBErrorInfo()
                recordInfo.errorMessage.statusCode = statusCode
                recordInfo.errorMessage.statusMessage = statusMessage
                recordInfo.errorMessage.statusSeverity = statusSeverity
                recordInfo.Exists = False
                Return recordInfo
            End If

            Dim i As Integer
            ' Several memos with the same RefNumber leave the last one's TxnID and EditSequence in
            ' the result.
            For i = 0 To exsistsNodeList.Count - 1
                Dim exsistNodeR As XmlNode
                exsistNodeR = exsistsNodeList.Item(i)
                recordInfo.ListID = exsistNodeR.SelectSingleNode("./TxnID").InnerText
                recordInfo.EditSequence = exsistNodeR.SelectSingleNode("./EditSequence").InnerText
                recordInfo.Exists = True
            Next
        Catch e As Exception
            ' Exceptions are always logged here, even when isDupCheck is True.
            common.writeLogToTalreVo("", "Error", e.Message, AppLogEnum.Error_Result, "")
            recordInfo.isError = True
            Return recordInfo
        End Try

        Return recordInfo
    End Function

    ''' <summary>
    ''' Looks up an invoice by RefNumber. It follows the same flow and result rules as getQBCredit,
    ''' with isDupCheck likewise suppressing the log entry for error replies.
    ''' </summary>
    Public Function getQBInvoice(ByVal invoiceNumber As String, Optional ByVal isDupCheck As Boolean = False)
        Dim recordInfo As QBRecordInfo = New QBRecordInfo()

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<InvoiceQueryRq>"
        outputXML = outputXML & "<RefNumber>" & common.correctXML(invoiceNumber) & "</RefNumber>"
        outputXML = outputXML & "</InvoiceQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Try
            Dim resp As String = getQBReply(outputXML, False)
            Dim errorCheck As QBErrorInfo = getQBError("InvoiceQueryRs", resp)
            ' Reported errors give isError = True and Exists = False, and are logged only when
            ' this is not a duplicate check.
            If errorCheck.isError Then
                recordInfo.isError = True
                recordInfo.Exists = False
                If isDupCheck = False Then
                    common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
                End If
                Return recordInfo
            End If

            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim Existsnode As XmlNode
            Existsnode = XMLDoc.GetElementsByTagName("InvoiceQueryRs").Item(0)
            Dim attList As XmlAttributeCollection = Existsnode.Attributes
            Dim exsistsNodeList As XmlNodeList = Existsnode.SelectNodes("//InvoiceRet")
            Dim statusCode As String = attList.GetNamedItem("statusCode").Value
            Dim statusSeverity As String = attList.GetNamedItem("statusSeverity").Value
            Dim statusMessage As String = attList.GetNamedItem("statusMessage").Value

            ' A non-zero code not flagged by getQBError lands in errorMessage with Exists = False
            ' and isError unchanged.
            If statusCode <> "0" Then
                recordInfo.errorMessage = New QBErrorInfo()
                recordInfo.errorMessage.statusCode = statusCode
                recordInfo.errorMessage.statusMessage = statusMessage
                recordInfo.errorMessage.statusSeverity = statusSeverity
                recordInfo.Exists = False
                Return recordInfo
            End If

            Dim i As Integer
            ' The last matching InvoiceRet supplies the ids. With zero matches, Exists keeps its
            ' initial value.
            For i = 0 To exsistsNodeList.Count - 1
                Dim exsistNodeR As XmlNode
                exsistNodeR = exsistsNodeList.Item(i)
                recordInfo.ListID = exsistNodeR.SelectSingleNode("./TxnID").InnerText
                recordInfo.EditSequence = exsistNodeR.SelectSingleNode("./EditSequence").InnerText
                recordInfo.Exists = True
            Next
        Catch e As Exception
            common.writeLogToTalreVo("", "Error", e.Message, AppLogEnum.Error_Result, "")
            recordInfo.isError = True
            Return recordInfo
        End Try

        Return recordInfo
    End Function

    ''' <summary>
    ''' Checks whether any data-extension definitions exist for an owner id. Exists becomes True if
    ''' at least one DataExtDefRet comes back.
    ''' </summary>
    Public Function getQBPaymentDataExtensionDefinition(ByVal OwnerID As String)
        Dim recordInfo As QBRecordInfo = New QBRecordInfo()
        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<DataExtDefQueryRq>"
        ' OwnerID is inserted as given, without correctXML.
        outputXML = outputXML & "<OwnerID>" & OwnerID & "</OwnerID>"
        outputXML = outputXML & "</DataExtDefQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Try
            Dim resp As String = getQBReply(outputXML, False)
            Dim errorCheck As QBErrorInfo = getQBError("DataExtDefQueryRs", resp)
            ' Unlike the transaction lookups, an error here is not logged. The caller only sees
            ' isError = True and Exists = False.
            If errorCheck.isError Then
                recordInfo.isError = True
                recordInfo.Exists = False
                Return recordInfo
            End If

            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim Existsnode As XmlNode
            Existsnode = XMLDoc.GetElementsByTagName("DataExtDefQueryRs").Item(0)
            Dim attList As XmlAttributeCollection = Existsnode.Attributes
            Dim exsistsNodeList As XmlNodeList = Existsnode.SelectNodes("//DataExtDefRet")
            Dim statusCode As String = attList.GetNamedItem("statusCode").Value
            Dim statusSeverity As String = attList.GetNamedItem("statusSeverity").Value
            Dim statusMessage As String = attList.GetNamedItem("statusMessage").Value

            If statusCode <> "0" Then
                recordInfo.errorMessage = New QBErrorInfo()
                recordInfo.errorMessage.statusCode = statusCode
                recordInfo.errorMessage.statusMessage = statusMessage
                recordInfo.errorMessage.statusSeverity = statusSeverity
                recordInfo.Exists = False
                Return recordInfo
            End If

            Dim i As Integer
            For i = 0 To exsistsNodeList.Count - 1
                Dim exsistNodeR As XmlNode
                exsistNodeR = exsistsNodeList.Item(i)
                ' ListID receives the OwnerID echoed by the last definition returned, not a record
                ' id; this query has no EditSequence to copy.
                recordInfo.ListID = exsistNodeR.SelectSingleNode("./OwnerID").InnerText
                recordInfo.Exists = True
            Next
        Catch e As Exception
            common.writeLogToTalreVo("", "Error", e.Message, AppLogEnum.Error_Result, "")
            recordInfo.isError = True
            Return recordInfo
        End Try

        Return recordInfo

    End Function

    ''' <summary>
    ''' Attaches a data-extension value to a transaction, or to one of its lines, and returns the
    ''' same QBDataExtension instance. On success its EditSequence is set from the reply.
    ''' </summary>
    Public Function addQBPaymentDataExtension(ByVal dataDefinition As QBDataExtension)

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<DataExtAddRq>"
        outputXML = outputXML & "<DataExtAdd>"
        ' Only DataExtValue goes through correctXML below. OwnerID, DataExtName, TxnDataExtType,
        ' TxnID and TxnLineID are inserted verbatim.
        outputXML = outputXML & "<OwnerID>" & dataDefinition.OwnerID & "</OwnerID>"
        outputXML = outputXML & "<DataExtName>" & dataDefinition.DataExtName & "</DataExtName>"
        outputXML = outputXML & "<TxnDataExtType>" & dataDefinition.TxnDataExtType & "</TxnDataExtType>"
        outputXML = outputXML & "<TxnID>" & dataDefinition.TxnID & "</TxnID>"
        ' TxnLineID is sent only when it is not Nothing, which targets the value at a single line
        ' instead of the whole transaction. An empty string is still sent.
        If (Not dataDefinition.TxnLineID Is Nothing) Then
            outputXML = outputXML & "<TxnLineID>" & dataDefinition.TxnLineID & "</TxnLineID>"
        End If
        outputXML = outputXML & "<DataExtValue>" & common.correctXML(dataDefinition.DataExtValue) & "</DataExtValue>"
        outputXML = outputXML & "</DataExtAdd>"
        outputXML = outputXML & "</DataExtAddRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Dim resp As String = getQBReply(outputXML, False)
        Dim errorCheck As QBErrorInfo = getQBError("DataExtAddRs", resp)
        ' On error the reply is logged and dataDefinition comes back unchanged, so an empty
        ' EditSequence is the caller's sign of failure.
        If errorCheck.isError Then
            common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
        Else
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim ItemNode As XmlNode
            ItemNode = XMLDoc.GetElementsByTagName("DataExtAddRs").Item(0)
            Dim attList As XmlAttributeCollection = ItemNode.Attributes
            Dim nodeList As XmlNodeList = ItemNode.SelectNodes("//DataExtAddRet")

            Dim z As Short
            For z = 0 To nodeList.Count - 1
                Dim ItemNodeR As XmlNode = nodeList.Item(z)
                ' EditSequence is written onto the object passed in, so the caller's reference
                ' sees the change even without using the return value.
                dataDefinition.EditSequence = ItemNodeR.SelectSingleNode("./EditSequence").InnerText

            Next

        End If

        ' Returned as Object because the function declares no return type.
        Return dataDefinition
    End Function

    ''' <summary>
    ''' Creates a data-extension definition from the given owner, name, type and target object,
    ''' returning the same instance with EditSequence filled on success.
    ''' </summary>
    Public Function addQBPaymentDataExtensionDefinition(ByVal dataDefinition As QBDataExtensionDefinition)

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<DataExtDefAddRq>"
        outputXML = outputXML & "<DataExtDefAdd>"
        outputXML = outputXML & "<OwnerID>" & dataDefinition.OwnerID & "</OwnerID>"
        outputXML = outputXML & "<DataExtName>" & dataDefinition.DataExtName & "</DataExtName>"
        outputXML = outputXML & "<DataExtType>" & dataDefinition.DataExtType & "</DataExtType>"
        ' AssignToObject names the kind of record the new field attaches to. Like the other values
        ' here, it is inserted without correctXML.
        outputXML = outputXML & "<AssignToObject>" & dataDefinition.AssignToObject & "</AssignToObject>"
        outputXML = outputXML & "</DataExtDefAdd>"
        outputXML = outputXML & "</DataExtDefAddRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Dim resp As String = getQBReply(outputXML, False)
        Dim errorCheck As QBErrorInfo = getQBError("DataExtDefAddRs", resp)
        ' Failure is logged and the object is returned untouched.
        If errorCheck.isError Then
            common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
        Else
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim ItemNode As XmlNode
            ItemNode = XMLDoc.GetElementsByTagName("DataExtDefAddRs").Item(0)
            Dim attList As XmlAttributeCollection = ItemNode.Attributes
            Dim nodeList As XmlNodeList = ItemNode.SelectNodes("//DataExtDefAddRet")

            Dim z As Short
            For z = 0 To nodeList.Count - 1
                Dim ItemNodeR As XmlNode = nodeList.Item(z)
                ' The reply's EditSequence is stored on the caller's instance. With several
                ' DataExtDefAddRet nodes the last one wins.
                dataDefinition.EditSequence = ItemNodeR.SelectSingleNode("./EditSequence").InnerText

            Next

        End If

        Return dataDefinition
    End Function

    ''' <summary>
    ''' Returns the active payment methods as an IList of QBPaymentMethods, adding an alternate name
    ''' for a few known spellings. Failures yield an empty or partial list instead of an exception.
    ''' </summary>
    Public Function getQBPaymentMethods()

        ' These pairs map a name as stored in the company file to an alternate spelling. For
        ' example, "B Pay" gets AltName "BPAY", while a name not listed, such as "Cash", keeps
        ' AltName unset.
        Dim mapping As NameValueCollection = New NameValueCollection From {
            {"DirDeb", "Direct Debit"},
            {"EFT", "EFTPOS"},
            {"VISA", "Visa"},
            {"B Pay", "BPAY"},
            {"Master Card", "MasterCard"}
        }

        ' Created before the request, so every exit path returns a list, empty if the query fails.
        Dim paymentMethodList As IList(Of QBPaymentMethods) = New List(Of QBPaymentMethods)


        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<PaymentMethodQueryRq>"
        outputXML = outputXML & "<ActiveStatus>ActiveOnly</ActiveStatus>"
        outputXML = outputXML & "</PaymentMethodQueryRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Try
            Dim resp = getQBReply(outputXML, False)
            Dim errorCheck As QBErrorInfo = getQBError("PaymentMethodQueryRs", resp)

            ' The same substring test as getQBEmployee decides success. A non-zero status returns
            ' the empty list without logging, even though errorCheck was computed.
            If (InStr(resp, "statusCode=" & Chr(34) & "0" & Chr(34)) <> 0) Then
                Dim XMLDoc As XmlDocument = New XmlDocument()
                XMLDoc.LoadXml(resp)
                Dim responseList As XmlNodeList
                ' SelectNodes with "//" searches the whole reply. ListID, EditSequence and Name
                ' are each required on every PaymentMethodRet.
                responseList = XMLDoc.GetElementsByTagName("PaymentMethodQueryRs").Item(0).SelectNodes("//PaymentMethodRet")
                For Each responseNode As XmlNode In responseList
                    Dim PaymentMethod As QBPaymentMethods = New QBPaymentMethods()

                    PaymentMethod.ListID = responseNode.SelectSingleNode("./ListID").InnerText
                    PaymentMethod.EditSequence = responseNode.SelectSingleNode("./EditSequence").InnerText
                    PaymentMethod.Name = responseNode.SelectSingleNode("./Name").InnerText
                    ' Array.IndexOf on AllKeys compares strings exactly, so "eft" does not match
                    ' "EFT" even though NameValueCollection lookups themselves ignore case.
                    If Array.IndexOf(mapping.AllKeys, PaymentMethod.Name) >= 0 Then
                        PaymentMethod.AltName = mapping(PaymentMethod.Name)
                    End If
                    paymentMethodList.Add(PaymentMethod)
                Next
            End If

        Catch e As Exception
            ' Any exception is logged, and the methods collected before it are still returned.
            common.writeLogToTalreVo("", "Error", "Error Processing QuickBooks TXN Search: " & e.Message, AppLogEnum.Error_Result, "")
        End Try

        Return paymentMethodList

    End Function

    ''' <summary>
    ''' Adds an active payment method with the given name and returns a new QBPaymentMethods filled
    ''' from the reply. On error, the returned object has no ids set.
    ''' </summary>
    Public Function addQBPaymentMethod(ByVal paymentMethod As String)

        Dim QBPaymentMethod As QBPaymentMethods = New QBPaymentMethods()

        Dim outputXML As String
        outputXML = ""
        outputXML = outputXML & "<?xml version=""1.0"" ?>"
        outputXML = outputXML & "<?qbxml version="""
        outputXML = outputXML & QBHostInfo.SupportedQBXMLVersion
        outputXML = outputXML & """?>"
        outputXML = outputXML & "<QBXML>"
        outputXML = outputXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        outputXML = outputXML & "<PaymentMethodAddRq>"
        outputXML = outputXML & "<PaymentMethodAdd>"
        outputXML = outputXML & "<Name>" & common.correctXML(paymentMethod) & "</Name>"
        ' The method is created active, so it shows up in the next ActiveOnly query from
        ' getQBPaymentMethods.
        outputXML = outputXML & "<IsActive>1</IsActive>"
        outputXML = outputXML & "</PaymentMethodAdd>"
        outputXML = outputXML & "</PaymentMethodAddRq>"
        outputXML = outputXML & "</QBXMLMsgsRq>"
        outputXML = outputXML & "</QBXML>"

        Dim resp As String = getQBReply(outputXML, False)
        Dim errorCheck As QBErrorInfo = getQBError("PaymentMethodAddRs", resp)
        ' A reported error is logged and the blank QBPaymentMethods is returned, so callers can
        ' test for an empty ListID.
        If errorCheck.isError Then
            common.writeLogToTalreVo("", "", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Error_Result, "")
        Else
            Dim XMLDoc As XmlDocument = New XmlDocument()
            XMLDoc.LoadXml(resp)

            Dim PaymentMethodNode As XmlNode
            PaymentMethodNode = XMLDoc.GetElementsByTagName("PaymentMethodAddRs").Item(0)
            Dim attList As XmlAttributeCollection = PaymentMethodNode.Attributes
            Dim nodeList As XmlNodeList = PaymentMethodNode.SelectNodes("//PaymentMethodRet")

            Dim z As Short
            For z = 0 To nodeList.Count - 1
                Dim TermNode As XmlNode = nodeList.Item(z)
                ' ListID, EditSequence and Name come from the reply rather than the argument, so
                ' the stored name reflects what the company file actually saved.
                QBPaymentMethod.ListID = TermNode.SelectSingleNode("./ListID").InnerText
                QBPaymentMethod.EditSequence = TermNode.SelectSingleNode("./EditSequence").InnerText
                QBPaymentMethod.Name = TermNode.SelectSingleNode("./Name").InnerText
            Next
        End If

        Return QBPaymentMethod

    End Function


End Class
