' Turns downloaded payment records into rows of the AccountingLinkMain data grid. Each row either
' marks the payment invalid or carries a QuickBooks ReceivePaymentAdd request. For each payment
' the code checks required fields, normalises the notes and date, and resolves or creates the
' payment method. It then builds a QBXMLPayment with its applied invoices, checks finance fees in
' a way that depends on V11, and adds the row together with a parameters collection. When V11 and
' dependent loading are both on, each invoice a valid payment refers to that is not yet in the
' shared invoiceIDs list is retrieved and handed to process_client_invoices_v11, which also grows
' the shared counts and progress bar.
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.IO
Imports INIFileParser
Imports Newtonsoft.Json
Imports QBXMLRP2Lib
Imports System.Management
Imports Newtonsoft.Json.Linq

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every payment in the list is handled in order, and an empty list adds nothing. A payment
    ''' that fails a check still gets a grid row, marked invalid, and processing moves on to the
    ''' next payment.
    ''' </summary>
    Public Sub process_payments_v11(ByVal paymentData As IList(Of PaymentResult))
        If AccountingLinkMain.debug = True Then
            common.write_debug("Start Process Payments")
        End If

        ' Holds the running total of the current payment's invoice amounts; it is reset at the
        ' start of each payment and again after a valid row is added.
        Dim amount As Double
        ' Counts only the payments that reach the end of the valid branch, because rows skipped by
        ' Continue For never increment it; it is passed to update_label.
        Dim ctr As Integer = 0
        Dim paymentMethods As IList(Of QBPaymentMethods) = New List(Of QBPaymentMethods)
        ' Fetched once for the whole batch; methods created later are appended so that later
        ' payments using the same method name find it instead of creating it again.
        paymentMethods = AccountingLinkMain.getQBPaymentMethods

        If paymentData.Count > 0 Then
            'Add data to table
            For Each data As PaymentResult In paymentData
                ' Stored in the grid row for both valid and invalid payments; the JSON,
                ' RecordNumber and ContactID keys are always present, while the remaining keys are
                ' added only for valid payments.
                Dim parameters As Specialized.NameValueCollection = New Specialized.NameValueCollection
                Dim warning As String = ""
                Dim invoices As New ArrayList
                amount = 0

                parameters.Add("JSON", data.json)
                parameters.Add("RecordNumber", data.AccRecPaymentNo)
                parameters.Add("ContactID", data.AccRecContactID)

                ' All three field checks run, so every missing field is reported together rather
                ' than only the first; msg gathers one line per failure.
                Dim validationerror As Boolean = False
                Dim msg As String = ""
                If data.AccountNo = "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & data.AccRecPaymentNo & ") Account Number is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, logTypeConstants.Warning, "")
                    validationerror = True
                    msg = msg & AccountingLinkMain.txttoadd & vbNewLine
                End If
                If data.DateIssued = "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & data.AccRecPaymentNo & ") Date Issued is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, logTypeConstants.Warning, "")
                    validationerror = True
                    msg = msg & AccountingLinkMain.txttoadd & vbNewLine
                End If
                If data.PaymentMethod = "" Then
                    AccountingLinkMain.txttoadd = "Payment (" & data.AccRecPaymentNo & ") Payment Method is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, logTypeConstants.Warning, "")
                    validationerror = True
                    msg = msg & AccountingLinkMain.txttoadd & vbNewLine
                End If

                If validationerror = True Then
                    ' TrimEnd drops the final newline from msg. The third cell is set False and
                    ' locked while the fourth stays editable, and the description cell is tinted
                    ' pink.
                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Payment", "Invalid Payment - Validation Error" & vbNewLine & msg.TrimEnd, False, False, data.AccRecPaymentNo, parameters, "F")
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                    'Write to TalreVo log file
                    common.writeLogToTalreVo(data.AccRecPaymentNo, "Invalid Payment", "Downloaded", logTypeConstants.Warning, "")
                Else
                    ' Flattens notes to a single line and keeps at most 254 characters, so a
                    ' 300-character note keeps its first 254.
                    data.Notes = data.Notes.Replace(vbNewLine, " ")
                    If data.Notes.Length > 254 Then data.Notes = data.Notes.Substring(0, 254)
                    'Date format: yyyy-MM-dd

                    'Validate if valid date. If not it will assign current date.
                    Dim dateData As Specialized.NameValueCollection = New Specialized.NameValueCollection
                    ' formatDate returns a collection whose newValue replaces the issued date; the
                    ' comment above says an invalid date becomes the current date.
                    dateData = formatDate(data.DateIssued, False)
                    data.DateIssued = dateData.Get("newValue")
                    If dateData.Get("warning") <> "" Then
                        warning = warning & dateData.Get("warning") & vbNewLine
                    End If

                    Dim qbxmlPayment As New QBXMLPayment
                    ' The receivable account reference is set only when its checkbox is ticked;
                    ' otherwise the field is left unset.
                    If AccountingLinkMain.cb_accounts_receivable.Checked Then
                        qbxmlPayment.ARAccountRef = New QBXMLListType
                        qbxmlPayment.ARAccountRef.FullName = common.encodeXML(AccountingLinkMain.txt_accounts_receivable.Text)
                    End If
                    qbxmlPayment.CustomerRef = New QBXMLListType
                    ' The customer name goes through decodeXML with False, whereas the other text
                    ' fields here go through encodeXML.
                    qbxmlPayment.CustomerRef.FullName = common.decodeXML(data.AccRecContactName, False)
                    ' Currency and exchange rate are sent only when the option is ticked and the
                    ' connected host reports multi-currency support.
                    If AccountingLinkMain.cb_multiple_currencies.Checked And AccountingLinkMain.QBHostInfo.SupportsMultiCurrency = True Then
                        qbxmlPayment.CurrencyRef = New QBXMLListType
                        qbxmlPayment.CurrencyRef.ListID = AccountingLinkMain.getQBCurrency(data.Currency)
                        qbxmlPayment.ExchangeRate = data.ExchangeRate
                    End If
                    qbxmlPayment.TxnDate = data.DateIssued
                    ' Only the exact INI value "true" makes the cheque number the reference; any
                    ' other value, including an absent one, uses the payment record number.
                    If common.iniLoad("VERSION", "PAYMENT_FIX") = "true" Then
                        qbxmlPayment.RefNumber = common.encodeXML(data.ChequeNo)
                    Else
                        qbxmlPayment.RefNumber = common.encodeXML(data.AccRecPaymentNo)
                    End If
                    qbxmlPayment.PaymentMethodRef = New QBXMLListType
                    Dim paymentMethodExists As Boolean = False
                    ' The first method whose Name or AltName equals the payment's method wins, and
                    ' the flag stops later matches from overwriting its ListID.
                    For Each paymentMethod As QBPaymentMethods In paymentMethods
                        If paymentMethodExists = False AndAlso (paymentMethod.Name = data.PaymentMethod Or paymentMethod.AltName = data.PaymentMethod) Then
                            qbxmlPayment.PaymentMethodRef.ListID = paymentMethod.ListID
                            paymentMethodExists = True
                        End If
                    Next
                    ' When no method matches, one is created through addQBPaymentMethod, and its
                    ' result is both cached in the local list and used for this payment.
                    If paymentMethodExists = False Then
                        Dim pm As New QBPaymentMethods
                        pm = AccountingLinkMain.addQBPaymentMethod(data.PaymentMethod)
                        paymentMethods.Add(pm)
                        qbxmlPayment.PaymentMethodRef.ListID = pm.ListID
                    End If
                    qbxmlPayment.Memo = "Bank Deposit"
                    qbxmlPayment.DepositToAccountRef = New QBXMLListType
                    qbxmlPayment.DepositToAccountRef.FullName = common.encodeXML(data.AccountNo)
                    For Each invoice As paymentInvoice In data.Invoices
                        Dim AppliedToTxnAdd As New QBXMLAppliedToTxn
                        ' The transaction ID is "nai" followed by the invoice number with its
                        ' leading zeros stripped, so "00123" becomes "nai123" and "000" becomes
                        ' just "nai"; the unstripped number is kept in invoices for display and
                        ' dependent loading.
                        AppliedToTxnAdd.TxnID = "nai" & invoice.InvoiceNo.TrimStart("0"c)
                        AppliedToTxnAdd.PaymentAmount = invoice.Amount
                        qbxmlPayment.AppliedToTxnAdd.Add(AppliedToTxnAdd)
                        invoices.Add(invoice.InvoiceNo)
                        ' Summed as Double, so invoices of 100.50 and 49.50 give an amount of 150.
                        amount = amount + Convert.ToDouble(invoice.Amount)
                    Next
                    ' Under V11 the fee total is rebuilt from the FinanceFee entries and each
                    ' entry's account is checked. Otherwise the existing FinanceFeeAmount is
                    ' trusted and a single FinanceAccountNo is checked.
                    If AccountingLinkMain.V11 = True Then
                        'Finance Fee Payments
                        data.FinanceFeeAmount = CStr(0)
                        If (data.FinanceFee IsNot Nothing) AndAlso (data.FinanceFee.Count > 0) Then
                            validationerror = False
                            msg = ""
                            For Each ff As FinanceFeeBreakdown In data.FinanceFee
                                ' Summed in Decimal and stored back as text, so entries of 10 and
                                ' 2.5 give "12.5".
                                data.FinanceFeeAmount = CStr(CDec(data.FinanceFeeAmount) + CDec(ff.AmountIncTax))
                                If ff.AccountNo = "" Then
                                    AccountingLinkMain.txttoadd = "Finance Charge Account Number is empty"
                                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, logTypeConstants.Warning, "")
                                    validationerror = True
                                    msg = msg & AccountingLinkMain.txttoadd & vbNewLine
                                End If
                            Next
                            If validationerror = True Then
                                AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Payment", "Invalid Payment - Validation Error" & vbNewLine & msg.TrimEnd, False, False, data.AccRecPaymentNo, parameters, "F")
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                                'Write to TalreVo log file
                                common.writeLogToTalreVo(data.AccRecPaymentNo, "Invalid Payment", "Downloaded", logTypeConstants.Warning, "")
                                ' Skips adding the valid row, the log entry and the ctr increment;
                                ' any payment method created above for this payment remains
                                ' created.
                                Continue For
                            End If
                        End If
                    Else
                        ' Because And does not short-circuit, CDec(FinanceFeeAmount) is evaluated
                        ' whenever a breakdown exists, even an empty one; the check runs only when
                        ' the breakdown has entries and the fee is above zero.
                        If (data.FinanceFeeBreakdown IsNot Nothing) AndAlso ((data.FinanceFeeBreakdown.Count > 0) And CDec(data.FinanceFeeAmount) > 0) Then
                            validationerror = False
                            msg = ""
                            If data.FinanceAccountNo = "" Then
                                AccountingLinkMain.txttoadd = "Finance Charge Account Number is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, logTypeConstants.Warning, "")
                                validationerror = True
                                msg = msg & AccountingLinkMain.txttoadd & vbNewLine
                            End If
                            If validationerror = True Then
                                AccountingLinkMain.dgv_view_data.Rows.Add("Invalid Payment", "Invalid Payment - Validation Error" & vbNewLine & msg.TrimEnd, False, False, data.AccRecPaymentNo, parameters, "F")
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                                AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                                'Write to TalreVo log file
                                common.writeLogToTalreVo(data.AccRecPaymentNo, "Invalid Payment", "Downloaded", logTypeConstants.Warning, "")
                                Continue For
                            End If
                        End If
                    End If
                    Dim applytoinvoices As String = ""
                    ' Declared as Object and built with +, which concatenates here because both
                    ' operands are strings.
                    Dim applytoinvoicesCSV As Object = ""
                    Dim ctr2 As Integer = 0

                    ' For invoices "101" and "102" this builds the list "101, 102", and the
                    ' description becomes "For Invoice(s): 101, 102 ".
                    If invoices.Count > 0 Then
                        applytoinvoices = applytoinvoices & "For Invoice(s): "
                        For Each invoice As String In invoices
                            ctr2 = ctr2 + 1
                            applytoinvoicesCSV = applytoinvoicesCSV + invoice
                            ' Parsed as (ctr2 = invoices.Count) = False, so a separator follows
                            ' every invoice except the last.
                            If ctr2 = invoices.Count = False Then
                                applytoinvoicesCSV = applytoinvoicesCSV + ", "
                            End If
                        Next
                        applytoinvoices = applytoinvoices + (applytoinvoicesCSV & " ")
                    End If

                    ' Continuing the example with 150 gives "For Invoice(s): 101, 102 Payment
                    ' Amount: $150"; a payment with no invoices reads "Payment Amount: $0".
                    applytoinvoices = applytoinvoices & "Payment Amount: $" & amount
                    ' The fee text is appended only for a positive fee total, which is always "0"
                    ' under V11 when there are no FinanceFee entries.
                    If Convert.ToDouble(CDec(data.FinanceFeeAmount)) > 0 Then
                        applytoinvoices = applytoinvoices & "  " & "Finance Fee: $" & data.FinanceFeeAmount
                    End If
                    ' The request XML is serialised now, so later changes to qbxmlPayment do not
                    ' alter this stored string.
                    parameters.Add("XML", common.generateQBXML(Of QBXMLPayment)(qbxmlPayment, "ReceivePaymentAdd"))
                    parameters.Add("InvoiceNumbers", applytoinvoicesCSV)
                    parameters.Add("DateIssued", data.DateIssued)
                    parameters.Add("AccountNo", data.AccountNo)
                    parameters.Add("PaymentTotal", amount)
                    parameters.Add("Name", data.AccRecContactName)
                    ' Takes FinanceAccountNo in both branches, including under V11 where the
                    ' per-entry accounts were the ones checked.
                    parameters.Add("financeFeeAccountNo", data.FinanceAccountNo)

                    ' Unlike invalid rows, the third cell is True, and the row also carries the
                    ' payment object and the source record.
                    AccountingLinkMain.dgv_view_data.Rows.Add("Payment", applytoinvoices, True, False, data.AccRecPaymentNo, parameters, "F", qbxmlPayment, data)

                    'Write to TalreVo log file
                    common.writeLogToTalreVo(data.AccRecPaymentNo, "Payments", "Downloaded", logTypeConstants.Information, "")

                    'Check for dependant records.
                    If AccountingLinkMain.V11 = True And AccountingLinkMain.cb_load_dependents.Checked = True Then
                        For Each inv As String In invoices
                            ' invoiceIDs is shared across the whole run, so each invoice is
                            ' requested at most once. The ID is recorded before the request, so a
                            ' failed retrieval is not tried again.
                            If AccountingLinkMain.invoiceIDs.Contains(inv) = False Then
                                'Record to be loaded
                                AccountingLinkMain.invoiceIDs.Add(inv)
                                ' The request sends an empty CompanyID typed as Integer and the
                                ' invoice number as AccRecInvoiceID.
                                Dim parametersA As IList(Of ExtraList) = New List(Of ExtraList)
                                Dim extra2 As New ExtraList
                                extra2.key = "CompanyID"
                                extra2.value = ""
                                extra2.type = "Integer"
                                parametersA.Add(extra2)
                                extra2 = New ExtraList
                                extra2.key = "AccRecInvoiceID"
                                extra2.value = inv
                                extra2.type = "String"
                                parametersA.Add(extra2)

                                Dim response As String
                                ' An empty response skips the invoice entirely, leaving the counts
                                ' and progress bar unchanged.
                                response = common.getsimPROResponse(Nothing, False, "", "AccRecInvoiceRetrieve", parametersA, False, False, False)

                                'Process response
                                Dim xmlresults1 As IList(Of InvoiceResult) = New List(Of InvoiceResult)

                                If response <> "" Then
                                    'Convert data into a JSON object
                                    Dim resp1 As JObject = JObject.Parse(response)
                                    Try
                                        ' A result whose first child's first child has values is
                                        ' read as a collection of invoices, one per child;
                                        ' otherwise the whole result is read as a single invoice.
                                        If resp1("result").First.First.HasValues = True Then
                                            Dim temps1 As JEnumerable(Of JToken) = resp1("result").Children()

                                            For Each itemstemp1 In temps1
                                                Dim settings1 As New JsonSerializerSettings
                                                ' Null JSON values are skipped during
                                                ' deserialisation, and the raw JSON text of each
                                                ' invoice is kept on the result.
                                                settings1.NullValueHandling = NullValueHandling.Ignore
                                                Dim c1 As InvoiceResult = JsonConvert.DeserializeObject(Of InvoiceResult)(itemstemp1.ToString, settings1)
                                                c1.json = itemstemp1.ToString
                                                xmlresults1.Add(c1)
                                            Next
                                        Else
                                            Dim settings1 As New JsonSerializerSettings
                                            settings1.NullValueHandling = NullValueHandling.Ignore
                                            Dim c1 As InvoiceResult = JsonConvert.DeserializeObject(Of InvoiceResult)(resp1.Item("result").ToString, settings1)
                                            c1.json = resp1.Item("result").ToString
                                            xmlresults1.Add(c1)
                                        End If
                                    Catch ex As Exception
                                    End Try

                                    ' A response that parseError flags is logged as not found, and
                                    ' the loop moves to the next invoice without counting or
                                    ' processing anything.
                                    If common.parseError(response, False) = True Then
                                        AccountingLinkMain.txttoadd = "Dependent: Invoice with ID of " & inv & " not found."
                                        common.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, logTypeConstants.Warning, "")
                                        Continue For
                                    End If

                                    'Set total data count
                                    datatotalcount = datatotalcount + xmlresults1.Count
                                    ' The totals and the progress bar maximum grow by the number
                                    ' of invoices retrieved before they are processed, so progress
                                    ' stays within range.
                                    AccountingLinkMain.xml_invoices_count = AccountingLinkMain.xml_invoices_count + xmlresults1.Count
                                    AccountingLinkMain.ProgressBar1.Maximum = AccountingLinkMain.ProgressBar1.Maximum + xmlresults1.Count

                                    process_client_invoices_v11(xmlresults1)
                                End If
                            End If
                        Next
                        ' ctr has not yet been incremented for the current payment here, and
                        ' DoEvents lets the form repaint between payments.
                        update_label(True, ctr)
                        Application.DoEvents()
                    End If
                    ' Counts this valid payment and clears the running total for the next record.
                    ctr = ctr + 1
                    amount = 0
                End If

            Next
        End If
    End Sub

End Class
