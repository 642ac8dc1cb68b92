' Converts downloaded records into rows of the AccountingLinkMain data grid, and reports flag
' updates back to the remote service. Each process_*2 method parses an XML response string,
' renames every record element to match its result class, deserializes it with XmlSerializer and
' passes the whole list to the matching *_v11 processor. process_inventory_journals_v11 validates
' journal records, builds a two-line journal entry and its request XML, and adds one grid row per
' record. v10Flag sends a flag request and reports whether the response confirms it. These methods
' share AccountingLinkMain.txttoadd, dgv_view_data and the connection settings, and they log
' failures through common.writeLogToTalreVo instead of throwing.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.ExceptionServices
Imports System.Security.Permissions
Imports System.Xml
Imports INIFileParser.Interface
Imports Newtonsoft.Json

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns each inventory journal into one grid row. Records that fail validation get a pink,
    ''' unticked row with their error text. Valid records get a ticked row that carries the
    ''' generated JournalEntryAdd XML, the raw record and the QBXMLInventoryJournal object.
    ''' </summary>
    Sub process_inventory_journals_v11(inventoryJournalData As IList(Of InventoryJournalResult))
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Inventory Journals")
        End If
        Try
            ' Counts every record, valid or not, so the number passed to update_label is the
            ' record's place in the input list and not the count of valid rows.
            Dim position As Integer = 0
            If inventoryJournalData.Count > 0 Then
                For Each item As InventoryJournalResult In inventoryJournalData
                    ' A fresh collection is made for each record, so a row added for an invalid
                    ' record holds an empty collection with no XML.
                    Dim thisNVC As New Collections.Specialized.NameValueCollection
                    Dim warningMsg As String = ""
                    If AccountingLinkMain.V11 = True Then
                        ' When V11 is set, the record number is rebuilt from the numeric
                        ' JournalNo, for example 42 becomes "IJ000042"; PadLeft only pads, so
                        ' numbers longer than six digits are kept whole.
                        item.JournalNoString = "IJ" & item.JournalNo.ToString.PadLeft(6, "0")
                    End If
                    position += 1
                    Dim hasValidationError As Boolean = False
                    Dim validationErrors As String = ""
                    ' Each required field is checked on its own, so a record missing three fields
                    ' writes three separate log entries and lists all three messages in its grid
                    ' row.
                    If item.JournalNoString = "" Then
                        ' txttoadd is a shared field used to hold the current message; each check
                        ' overwrites it, and it is then copied into validationErrors.
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & item.JournalNoString & ") Journal Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        hasValidationError = True
                        validationErrors &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If item.DateIssued = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & item.JournalNoString & ") Date Issued is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        hasValidationError = True
                        validationErrors &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If item.InventoryAccountNo = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & item.JournalNoString & ") Inventory Account Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        hasValidationError = True
                        validationErrors &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If item.AccountNo = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & item.JournalNoString & ") Cost of Goods Sold Account Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        hasValidationError = True
                        validationErrors &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If item.Amount = "" Then
                        AccountingLinkMain.txttoadd = "Inventory Journal (" & item.JournalNoString & ") Amount is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        hasValidationError = True
                        validationErrors &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If hasValidationError = True Then
                        ' Values after the description are the third column (False, so the row
                        ' starts unticked), the fourth column, the record number, the empty
                        ' collection and the "J" type code.
                        AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Inventory Journal", "Invalid Inventory Journal - Validation Error" & vbCrLf & validationErrors.TrimEnd, False, False, item.JournalNoString, thisNVC, "J")
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                        common.writeLogToTalreVo(item.JournalNoString, "Invalid Inventory Journal", "Downloaded", AppLogEnum.Failed_Result, "")
                    Else
                        ' Line breaks become spaces before XML decoding, so the memo stays on one
                        ' line; it is then cut to 255 characters.
                        item.Description = common.decodeXML(item.Description.Replace(vbCrLf, " "), False)

                        If item.Description.Length > 255 Then
                            item.Description = item.Description.Substring(0, 255)
                        End If


                        ' Amount is a string and is converted to Double here; text that is not a
                        ' number throws, and the Catch below then stops the remaining records.
                        Dim accountAmount As Double = item.Amount
                        Dim invAccountAmount = 0.0
                        ' invAccountAmount is the negated amount: "125.5" becomes -125.5 through
                        ' the "-" prefix, and "-40" becomes 40 once the sign is removed.
                        If InStr(item.Amount, "-") Then
                            invAccountAmount = item.Amount.Replace("-", "")
                        Else
                            invAccountAmount = "-" & CDbl(item.Amount)
                        End If
                        ' A negative amount swaps which account is debited and which is credited,
                        ' so that both line amounts can be written as positive values.
                        Dim reverseList As Boolean = False

                        If item.Amount.Contains("-") Then
                            reverseList = True
                        End If

                        Dim formattedDate As New Collections.Specialized.NameValueCollection
                        ' formatDate returns the normalized date under "newValue" and any warning
                        ' text under "warning"; the normalized value replaces DateIssued before it
                        ' goes into the request and the grid text.
                        formattedDate = formatDate(item.DateIssued, False)
                        item.DateIssued = formattedDate.Item("newValue")
                        If formattedDate.Item("warning") <> "" Then
                            warningMsg &= formattedDate.Item("warning") & vbCrLf
                        End If
                        Dim invJournal As New QBXMLInventoryJournal
                        invJournal.TxnDate = item.DateIssued
                        invJournal.RefNumber = item.JournalNoString
                        invJournal.JournalDebitLine = New QBXMLJournalLine
                        invJournal.JournalDebitLine.AccountRef = New QBXMLListType
                        ' For "125.5" the debit is AccountNo and the credit is InventoryAccountNo.
                        ' For "-40" the debit is InventoryAccountNo and the credit is AccountNo.
                        invJournal.JournalDebitLine.AccountRef.FullName = If(reverseList, item.InventoryAccountNo, item.AccountNo)
                        ' Both choices have their sign removed. "125.5" gives "125.50" from the
                        ' negated amount, and "-40" gives "40.00" from the original amount.
                        invJournal.JournalDebitLine.Amount = If(reverseList, accountAmount.ToString("F2").Replace("-", ""), invAccountAmount.ToString("F2").Replace("-", ""))
                        invJournal.JournalDebitLine.Memo = item.Description

                        invJournal.JournalCreditLine = New QBXMLJournalLine
                        invJournal.JournalCreditLine.AccountRef = New QBXMLListType
                        invJournal.JournalCreditLine.AccountRef.FullName = If(reverseList, item.AccountNo, item.InventoryAccountNo)
                        ' The credit uses the other of the two amounts: accountAmount "125.50"
                        ' when the amount is positive, or invAccountAmount "40.00" when it is
                        ' negative. Both are positive, so the two lines balance.
                        invJournal.JournalCreditLine.Amount = If(reverseList, invAccountAmount.ToString("F2"), accountAmount.ToString("F2"))
                        invJournal.JournalCreditLine.Memo = item.Description

                        ' The row's collection carries the request XML under "XML", the raw record
                        ' text under "JSON" and the record number under "RecordNumber".
                        thisNVC.Add("XML", common.generateQBXML(Of QBXMLInventoryJournal)(invJournal, "JournalEntryAdd"))
                        thisNVC.Add("JSON", item.json)
                        thisNVC.Add("RecordNumber", item.JournalNoString)

                        ' Valid rows pass True for the third column so they start ticked, and they
                        ' also carry the request object and the source record as the last two
                        ' values.
                        AccountingLinkMain.dgv_view_data.Rows.Add("Inventory", common.decodeXML(item.JournalNoString, False) & " " & item.DateIssued & " " & item.Description, True, False, item.JournalNoString, thisNVC, "J", invJournal, item)
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = True
                        common.writeLogToTalreVo(item.JournalNoString, "Inventory Journal", "Downloaded", AppLogEnum.Success_Result, "")
                        ' Progress is updated and pending UI messages are processed after each
                        ' valid record, so the form stays responsive during long batches.
                        update_label(True, position)
                        Application.DoEvents()
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception ends the whole loop; records already added stay in the grid and the
            ' rest are skipped, with one error log entry.
            AccountingLinkMain.txttoadd = "Error processing Inventory Journals: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
        End Try
    End Sub

    ''' <summary>
    ''' Asks the remote service to flag one record and returns a NameValueCollection with "Flagged"
    ''' set to "1" or "0" and a "Warning" text. For type "Invoice" and record "123", it sends a
    ''' FlagInvoice element, and on success the warning reads "Invoice: 123 Flagged in talreVo".
    ''' </summary>
    Function v10Flag(type As String, record As String, Optional invoiceType As String = Nothing)
        Dim returnNVC As New Collections.Specialized.NameValueCollection
        returnNVC.Add("Flagged", "0")
        returnNVC.Add("Warning", "")

        ' The request document is written into memory: Details holds a Login block with the stored
        ' user name and password, then a Flag element named from type that holds the record ID.
        Dim ms As MemoryStream = New MemoryStream()
        Dim writer As XmlWriter = XmlWriter.Create(ms)
        writer.WriteStartElement("Details")
        writer.WriteStartElement("Login")
        writer.WriteElementString("User", AccountingLinkMain.talreVoConnectionInfo.username)
        writer.WriteElementString("Pass", AccountingLinkMain.talreVoConnectionInfo.password)
        ' Connection types "L" and "S" carry simprolite_ID inside Login, while type "E" carries
        ' company_ID inside the Flag element. Other types send no CompanyID.
        If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
            writer.WriteElementString("CompanyID", AccountingLinkMain.simprolite_ID)
        End If
        writer.WriteEndElement()
        ' type is joined straight into the element name, so it must be text that is valid in an
        ' XML name.
        writer.WriteStartElement("Flag" & type)
        writer.WriteElementString("ID", record)
        ' InvoiceType is written only when the caller passes one; the Nothing default leaves it
        ' out.
        If Not invoiceType Is Nothing Then
            writer.WriteElementString("InvoiceType", invoiceType)
        End If
        If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then
            writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
        End If
        writer.WriteEndElement()
        writer.WriteEndElement()
        ' Closing the writer flushes its buffered output into the MemoryStream before the stream
        ' is handed to getsimPROResponse.
        writer.Close()
        ' Success is judged only by whether the response text contains the exact "<Type>Flag
        ' Updated</Type>" fragment; any other reply counts as not flagged.
        If InStr(common.getsimPROResponse(ms, False, "", "", Nothing, True, False, False), "<Type>Flag Updated</Type>") Then
            returnNVC("Flagged") = "1"
            returnNVC("Warning") = type & ": " & record & " Flagged in talreVo"
        Else
            returnNVC("Flagged") = "0"
            returnNVC("Warning") = type & ": " & record & " NOT Flagged in talreVo"
        End If
        Return returnNVC
    End Function

    ''' <summary>
    ''' Parses a Clients response into AccRecResult objects and passes them to process_client_v11.
    ''' If parsing fails, the error is logged and nothing is passed on.
    ''' </summary>
    Sub process_clients2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Clients")
        End If
        ' Ampersands surrounded by spaces are escaped after decoding so that LoadXml accepts text
        ' such as "A & B"; ampersands without spaces around them are left as they are.
        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim accRecItem As New AccRecResult
            Dim clientDoc As New XmlDocument
            Dim clientsNode As XmlNode
            Dim clientNodes As XmlNodeList
            Dim clientNodesList As IList(Of AccRecResult)

            clientDoc.LoadXml(server_response)
            ' If the response has no Clients element, this is Nothing and the SelectNodes call
            ' below throws, so the Catch logs the error.
            clientsNode = clientDoc.GetElementsByTagName("Clients").Item(0)

            Dim clientNode As XmlNode
            Dim accRecResultString As String
            clientNodesList = New List(Of AccRecResult)

            ' An XPath that starts with "//" searches the whole document from its root, so this
            ' matches Client elements anywhere, not just under clientsNode.
            clientNodes = clientsNode.SelectNodes("//Client")
            For Each clientNode In clientNodes
                Dim s As New Xml.Serialization.XmlSerializer(accRecItem.GetType())
                ' XmlSerializer expects the root element to carry the class name, so the Client
                ' tags are renamed to AccRecResult. The exact-text replace assumes the tags have
                ' no attributes.
                accRecResultString = clientNode.OuterXml.Replace("<Client>", "<AccRecResult>").Replace("</Client>", "</AccRecResult>")
                accRecItem = s.Deserialize(New StringReader(accRecResultString))
                ' The renamed XML text is kept on the item in its json field, which the processors
                ' later store in the grid row as the raw record.
                accRecItem.json = accRecResultString
                clientNodesList.Add(accRecItem)
            Next

            process_client_v11(clientNodesList)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Clients: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try

    End Sub

    ''' <summary>
    ''' Parses a Suppliers response into AccPayResult objects, marking each with Type "Supplier",
    ''' and passes the list to process_suppliers_v11.
    ''' </summary>
    Sub process_suppliers2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Suppliers")
        End If
        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim accPayItem As New AccPayResult
            Dim supplierDoc As New XmlDocument
            Dim suppliersNode As XmlNode
            Dim supplierNodes As XmlNodeList
            Dim supplierNodesList As IList(Of AccPayResult)

            supplierDoc.LoadXml(server_response)
            suppliersNode = supplierDoc.GetElementsByTagName("Suppliers").Item(0)

            Dim supplierNode As XmlNode
            Dim accPayResultString As String
            supplierNodesList = New List(Of AccPayResult)

            supplierNodes = suppliersNode.SelectNodes("//Supplier")
            For Each supplierNode In supplierNodes
                Dim s As New Xml.Serialization.XmlSerializer(accPayItem.GetType())
                accPayResultString = supplierNode.OuterXml.Replace("<Supplier>", "<AccPayResult>").Replace("</Supplier>", "</AccPayResult>")
                accPayItem = s.Deserialize(New StringReader(accPayResultString))
                accPayItem.json = accPayResultString
                ' Suppliers and contractors share AccPayResult and the same processor, so Type is
                ' the only field that tells them apart.
                accPayItem.Type = "Supplier"
                supplierNodesList.Add(accPayItem)
            Next

            process_suppliers_v11(supplierNodesList)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Suppliers: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try

    End Sub
    ''' <summary>
    ''' Parses a Contractors response the same way as suppliers, marks each item with Type
    ''' "Contractor" and reuses process_suppliers_v11.
    ''' </summary>
    Sub process_contractors2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Contractors")
        End If
        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim accPayItem As New AccPayResult
            Dim contractorDoc As New XmlDocument
            Dim contractorsNode As XmlNode
            Dim contractorNodes As XmlNodeList
            Dim contractorNodesList As IList(Of AccPayResult)

            contractorDoc.LoadXml(server_response)
            contractorsNode = contractorDoc.GetElementsByTagName("Contractors").Item(0)

            Dim contractorNode As XmlNode
            Dim accPayResultString As String
            contractorNodesList = New List(Of AccPayResult)

            contractorNodes = contractorsNode.SelectNodes("//Contractor")
            For Each contractorNode In contractorNodes
                Dim s As New Xml.Serialization.XmlSerializer(accPayItem.GetType())
                accPayResultString = contractorNode.OuterXml.Replace("<Contractor>", "<AccPayResult>").Replace("</Contractor>", "</AccPayResult>")
                accPayItem = s.Deserialize(New StringReader(accPayResultString))
                accPayItem.json = accPayResultString
                accPayItem.Type = "Contractor"
                contractorNodesList.Add(accPayItem)
            Next

            process_suppliers_v11(contractorNodesList)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Contractors: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try

    End Sub

    ''' <summary>
    ''' Parses an Employees response into EmployeeResult objects and passes them to
    ''' process_employees_v11.
    ''' </summary>
    Sub process_employees2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Employees")
        End If
        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim employeeItem As New EmployeeResult
            Dim employeeDoc As New XmlDocument
            Dim employeesNode As XmlNode
            Dim employeeNodes As XmlNodeList
            Dim employeeNodesList As IList(Of EmployeeResult)

            employeeDoc.LoadXml(server_response)
            employeesNode = employeeDoc.GetElementsByTagName("Employees").Item(0)

            Dim employeeNode As XmlNode
            Dim employeeResultString As String
            employeeNodesList = New List(Of EmployeeResult)

            employeeNodes = employeesNode.SelectNodes("//Employee")
            For Each employeeNode In employeeNodes
                Dim s As New Xml.Serialization.XmlSerializer(employeeItem.GetType())
                ' Removes a leading "EMP" from ID values, so "<ID>EMP42</ID>" becomes
                ' "<ID>42</ID>". The replace applies to every ID element inside the employee,
                ' nested ones included.
                employeeResultString = employeeNode.OuterXml.Replace("<Employee>", "<EmployeeResult>").Replace("</Employee>", "</EmployeeResult>").Replace("<ID>EMP", "<ID>")
                employeeItem = s.Deserialize(New StringReader(employeeResultString))
                employeeItem.json = employeeResultString
                employeeNodesList.Add(employeeItem)
            Next

            process_employees_v11(employeeNodesList)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Employees: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try

    End Sub

    ''' <summary>
    ''' Parses a ClientInvoices response into InvoiceResult objects, attaches each invoice's
    ''' departments and passes the list to process_client_invoices_v11.
    ''' </summary>
    Sub process_client_invoices2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Invoices")
        End If
        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim invoiceItem As New InvoiceResult
            Dim invoiceDoc As New XmlDocument
            Dim invoicesNode As XmlNode
            Dim invoiceNodes As XmlNodeList
            Dim invoiceNodesList As IList(Of InvoiceResult)

            invoiceDoc.LoadXml(server_response)
            invoicesNode = invoiceDoc.GetElementsByTagName("ClientInvoices").Item(0)

            Dim invoiceNode As XmlNode
            Dim invoiceResultString As String
            invoiceNodesList = New List(Of InvoiceResult)

            ' Invoice elements are searched across the whole document. Department elements are
            ' read per invoice below.
            invoiceNodes = invoicesNode.SelectNodes("//Invoice")
            For Each invoiceNode In invoiceNodes
                Dim s As New Xml.Serialization.XmlSerializer(invoiceItem.GetType())
                invoiceResultString = invoiceNode.OuterXml.Replace("<Invoice>", "<InvoiceResult>").Replace("</Invoice>", "</InvoiceResult>")
                invoiceItem = s.Deserialize(New StringReader(invoiceResultString))
                invoiceItem.json = invoiceResultString
                'Deal with Departments
                Dim InvoiceDepartmentNodes As XmlNodeList
                ' Only direct Department children of this invoice are read; each one is renamed
                ' and deserialized on its own as an InvoiceDepartmentResult.
                InvoiceDepartmentNodes = invoiceNode.SelectNodes("./Department")
                Dim invoiceDepartmentResultList = New List(Of InvoiceDepartmentResult)
                For Each deptNode As XmlNode In InvoiceDepartmentNodes
                    Dim departmentItem As New InvoiceDepartmentResult
                    Dim deptResult As New Xml.Serialization.XmlSerializer(departmentItem.GetType())
                    invoiceResultString = deptNode.OuterXml.Replace("<Department>", "<InvoiceDepartmentResult>").Replace("</Department>", "</InvoiceDepartmentResult>")
                    departmentItem = deptResult.Deserialize(New StringReader(invoiceResultString))
                    invoiceDepartmentResultList.Add(departmentItem)
                Next

                ' Departments is set from this separate pass, so an invoice with no Department
                ' children gets an empty list rather than Nothing.
                invoiceItem.Departments = invoiceDepartmentResultList
                invoiceNodesList.Add(invoiceItem)
            Next

            process_client_invoices_v11(invoiceNodesList)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Client Invoices: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try

    End Sub

    ''' <summary>
    ''' Parses a ClientPayments response into PaymentResult objects, attaches the invoices each
    ''' payment covers and its finance fee breakdown rows, and passes the list to
    ''' process_payments_v11.
    ''' </summary>
    Sub process_payments2(ByVal server_response As String)
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Payments")
        End If
        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim paymentItem As New PaymentResult
            Dim invoiceDoc As New XmlDocument
            Dim paymentsNode As XmlNode
            Dim paymentNodes As XmlNodeList
            Dim paymentNodesList As IList(Of PaymentResult)

            invoiceDoc.LoadXml(server_response)
            paymentsNode = invoiceDoc.GetElementsByTagName("ClientPayments").Item(0)

            Dim paymentNode As XmlNode
            Dim paymentResultString As String
            paymentNodesList = New List(Of PaymentResult)

            paymentNodes = paymentsNode.SelectNodes("//ClientPayment")
            For Each paymentNode In paymentNodes
                Dim s As New Xml.Serialization.XmlSerializer(paymentItem.GetType())
                paymentResultString = paymentNode.OuterXml.Replace("<ClientPayment>", "<PaymentResult>").Replace("</ClientPayment>", "</PaymentResult>")
                paymentItem = s.Deserialize(New StringReader(paymentResultString))
                paymentItem.json = paymentResultString
                Dim paymentInvoiceNodes As XmlNodeList
                ' The Invoice children of a payment are renamed to paymentInvoice so they
                ' deserialize into that class; only direct children are read.
                paymentInvoiceNodes = paymentNode.SelectNodes("./Invoice")
                Dim paymentInvoiceResultList = New List(Of paymentInvoice)
                For Each invoiceNode As XmlNode In paymentInvoiceNodes
                    Dim paymentInvoiceItem As New paymentInvoice
                    Dim pyResult As New Xml.Serialization.XmlSerializer(paymentInvoiceItem.GetType())
                    paymentResultString = invoiceNode.OuterXml.Replace("<Invoice>", "<paymentInvoice>").Replace("</Invoice>", "</paymentInvoice>")
                    paymentInvoiceItem = pyResult.Deserialize(New StringReader(paymentResultString))
                    paymentInvoiceResultList.Add(paymentInvoiceItem)
                Next

                paymentItem.Invoices = paymentInvoiceResultList

                Dim paymentFinanceFeeBreakdownNodes As XmlNodeList
                paymentFinanceFeeBreakdownNodes = paymentNode.SelectNodes("./FinanceFeeBreakdown")
                Dim paymentFinanceFeeBreakdownResultList = New List(Of FinanceFeeBreakdown)
                For Each breakdownNode As XmlNode In paymentFinanceFeeBreakdownNodes
                    Dim paymentFinanceFeeBreakdown As New FinanceFeeBreakdown
                    Dim breakdownResult As New Xml.Serialization.XmlSerializer(paymentFinanceFeeBreakdown.GetType())
                    ' FinanceFeeBreakdown elements already carry their class name, so their outer
                    ' XML is deserialized without renaming.
                    paymentResultString = breakdownNode.OuterXml
                    paymentFinanceFeeBreakdown = breakdownResult.Deserialize(New StringReader(paymentResultString))
                    paymentFinanceFeeBreakdownResultList.Add(paymentFinanceFeeBreakdown)
                Next
                ' Like Invoices above, this list is filled only from this pass and is empty when
                ' the payment has no breakdown elements.
                paymentItem.FinanceFeeBreakdown = paymentFinanceFeeBreakdownResultList

                paymentNodesList.Add(paymentItem)
            Next
            process_payments_v11(paymentNodesList)
        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Invoice Payments: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")

        End Try

    End Sub


End Class
