' Posts the ticked contractor or supplier invoice and credit rows of the data grid to the
' accounting back end as bills, then flags each handled record through Search_Data. The two short
' entry points only choose the kind and its labels. post_bills walks the grid and reads each row's
' prepared data from fixed cell positions. For each exported row it checks for an existing record
' before sending a BillAdd request and applying QBroundingfix. Progress and error counts live in
' the passed labels, while the shared fields debug, stopme, V11, txttoadd and the test-mode and
' flag-on-duplicate check boxes steer each step. Skips, failures and flag warnings go to
' writeLogToTalreVo, and one info entry closes the run.
Imports System.Collections.Specialized
Imports System.Data.Odbc
Imports QBenterprise.common

Partial Public Class AccountingLinkMain
    Inherits Form

#Region "Export Contractor Invoices/Credits"


    ''' <summary>
    ''' Contractor entry point: hands the contractor labels and contractorInv_count to post_bills,
    ''' so only grid rows whose type cell reads "Contractor Invoice" or "Contractor Credit" are
    ''' handled.
    ''' </summary>
    Sub post_contractorInv()
        post_bills("Contractor", lbl_coninv_loaded, lbl_coninv_error, contractorInv_count)
    End Sub

    ''' <summary>
    ''' Supplier counterpart of post_contractorInv. The kind string "Supplier" selects the "Supplier
    ''' Invoice" and "Supplier Credit" rows and is also built into the flag labels and the log text.
    ''' </summary>
    Sub post_supplierInv()
        post_bills("Supplier", lbl_supinv_loaded, lbl_supinv_error, supplierInv_count)
    End Sub

    ''' <summary>
    ''' Posts the ticked invoice and credit rows of kind, "Supplier" or "Contractor", into
    ''' QuickBooks as bills, counting on that kind's labels.
    ''' </summary>
    Sub post_bills(kind As String, lbl_loaded As Label, lbl_error As Label, billCount As Integer)
        ' The error label's text doubles as the run's error counter. It is reset to 0 here and
        ' later incremented as text through VB's implicit conversion, so "2" + 1 gives 3. Nothing
        ' else should write non-numeric text into this label during a run.
        lbl_error.Text = 0
        lbl_error.BackColor = Color.White
        If debug = True Then write_debug("------------------------------")
        If debug = True Then write_debug("Exporting " & kind & " Invoices")
        ' ProgressCount only feeds the "n of billCount" label text. billCount is passed by value
        ' and is only displayed, never updated.
        Dim ProgressCount As Integer = 0
        ' flagme decides whether a row's record is flagged once that row's work is done. It is
        ' reset again before each row is examined.
        Dim flagme As Boolean = False

        ' Rows are handled in grid order, and each row carries its data in fixed cells. Cell 0
        ' holds the row type, 2 and 3 the post and skip check boxes, and 5 a NameValueCollection
        ' of record fields. Cell 7 holds a list of strings joined into PO_Num, 8 the prepared bill
        ' request and 9 its result details.
        For Each row As DataGridViewRow In dgv_view_data.Rows

            ' stopme is read only at the top of each row. A stop request therefore lets the
            ' current row finish before the loop ends, and the closing info entry is still
            ' written.
            If stopme = True Then Exit For

            ' These casts sit outside the row's Try, so columns 2 and 3 must be check box cells.
            ' Any other cell type throws here and ends the whole method rather than just the row.
            Dim chk_post As dgvcbcell = CType(row.Cells(2), dgvcbcell)
            Dim chk_skip As dgvcbcell = CType(row.Cells(3), dgvcbcell)
            ' Every field starts as an empty string, so the log and flag calls below still get
            ' text when cell 5 is empty.
            Dim SQL_TEXT As String = ""
            Dim ContractorInv_Name As String = ""
            Dim ContractorInv_ID As String = ""
            Dim ContractorInv_Company As String = ""
            Dim ContractorInv_ReceiptID As String = ""
            Dim receiptno As String = ""
            Dim ContactID As String = ""
            Dim exTaxAmount As String = ""
            Dim orderNo As String = ""
            Dim gst As String = ""
            Dim po_Array As New ArrayList
            Dim PO_Num As String = ""
            Dim record_data As New NameValueCollection
            Dim ScriptCode As String = ""
            ' Also outside the Try: cell 5 must hold a NameValueCollection or nothing at all.
            record_data = row.Cells(5).Value

            ' The NameValueCollection indexer returns Nothing for a missing key rather than
            ' throwing. The empty Catch therefore covers an empty cell 5, where every field keeps
            ' its empty default and the row is still processed with blank IDs.
            Try
                SQL_TEXT = record_data("SQL")
                ContractorInv_Name = record_data("Name")
                ContractorInv_ID = record_data("RecordNumber")
                ContractorInv_ReceiptID = record_data("receiptID")
                receiptno = record_data("ReceiptNo")
                ContactID = record_data("ContactID")
                exTaxAmount = record_data("AmountExTax")
                orderNo = record_data("OrderNo")
                gst = record_data("GST")
                ScriptCode = record_data("Type")
            Catch ex As Exception

            End Try
            ' Builds a quoted, comma-separated list for error messages, so entries A and B give
            ' 'A', 'B'. An empty cell 7 makes For Each throw, which is swallowed and leaves PO_Num
            ' empty. A failure partway keeps whatever was already joined.
            Try
                po_Array = row.Cells(7).Value
                For Each Line As String In po_Array
                    If PO_Num = "" Then
                        PO_Num = "'" & Line & "'"
                    Else
                        PO_Num = PO_Num & ", '" & Line & "'"
                    End If
                Next
            Catch ex As Exception

            End Try
            flagme = False

            Try
                ' Rows of any other type fall through untouched: they are not counted, logged or
                ' flagged. The type text must match exactly, so kind "Supplier" accepts only
                ' "Supplier Invoice" or "Supplier Credit".
                If row.Cells(0).Value = kind & " Invoice" Or row.Cells(0).Value = kind & " Credit" Then


                    Dim txtresult As String = ""

                    ' The skip box is tested first, so a row with both boxes ticked is skipped,
                    ' not exported.
                    If chk_skip.Value Then
                        ' ProgressCount counts skipped and exported rows together against
                        ' billCount. Rows with neither box ticked are not counted.
                        ProgressCount = ProgressCount + 1
                        lbl_loaded.Text = "Skipping " & ProgressCount.ToString & " of " & billCount.ToString
                        ' Skips are logged as successes whatever the debug setting. The "Never
                        ' Export" entry below is added only in debug mode.
                        writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, "Skipping", AppLogEnum.Success_Result, "")
                        System.Windows.Forms.Application.DoEvents()
                        If debug = True Then
                            ' txttoadd is a shared field reused as scratch text for debug and log
                            ' messages. Its value after this method is whatever the last branch
                            ' wrote.
                            txttoadd = "Never Export"
                            write_debug(txttoadd)
                            writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, txttoadd, AppLogEnum.Default_result, "")
                        End If
                        ' A skipped record is flagged just like an exported one, unless test mode
                        ' is on, which leaves it unflagged.
                        If cb_testmode.Checked = True Then
                            flagme = False
                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                write_debug(txttoadd)
                                writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, txttoadd, AppLogEnum.Default_result, "")
                            End If
                        Else
                            flagme = True
                        End If


                    ElseIf chk_post.Value Then
                        ProgressCount = ProgressCount + 1
                        lbl_loaded.Text = "Exporting " & ProgressCount.ToString & " of " & billCount.ToString
                        If debug = True Then
                            txttoadd = "Exporting"
                            write_debug(txttoadd & " " & ScriptCode & " " & ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")")
                            writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, txttoadd, AppLogEnum.Default_result, "")
                        End If
                        ' DoEvents processes queued window messages, so the progress label
                        ' repaints before the blocking request below.
                        System.Windows.Forms.Application.DoEvents()


                        ' The bill request and its result details are prepared before this method
                        ' runs and are only read here. Cell 9 must hold a SupplierInvoiceResult,
                        ' because its payable contact name is needed for the lookup.
                        Dim contractorInv As QBXMLReceipt = row.Cells(8).Value
                        Dim contractorInvResult As SupplierInvoiceResult = row.Cells(9).Value

                        Dim qbRecord As New QBRecordInfo
                        ' Looks the record up by its record number and payable contact name first.
                        ' When a match is reported, the duplicate branch below runs instead of
                        ' sending a BillAdd.
                        qbRecord = getQBReceipt(ContractorInv_ID, contractorInvResult.AccPayContactName, True)
                        If qbRecord.Exists = False Then
                            ' generateQBXML serialises the prepared object as a BillAdd request,
                            ' and getQBReply sends it and returns the reply as text.
                            txtresult = getQBReply(generateQBXML(Of QBXMLReceipt)(contractorInv, "BillAdd"), False)
                            ' Success is a plain substring test for statusCode="0" anywhere in the
                            ' reply. Any other status code takes the error branch.
                            If txtresult.Contains("statusCode=""0""") Then
                                If debug = True Then writeLogToTalreVo("", "Debug", ScriptCode & " #" & ContractorInv_ID & " Inc Amount:" & CDbl(contractorInvResult.AmountIncTax), AppLogEnum.Default_result, "")
                                ' For a United Kingdom company with CIS on the bill, the total
                                ' handed to QBroundingfix is reduced by the CIS breakdown lines.
                                ' For example, AmountIncTax 1200 with breakdown lines of 200 and
                                ' 40 gives 1200 - 240 = 960. In every other case the full
                                ' AmountIncTax is used.
                                If talreVoVersion.Country = "United Kingdom" And contractorInvResult.hasCIS Then
                                    ' cisAmount accumulates in Decimal and is converted to Double
                                    ' only for the subtraction.
                                    Dim cisAmount As Decimal = 0
                                    For Each cisTax As CISTaxBreakdown In contractorInvResult.CISTaxBreakdown
                                        cisAmount += cisTax.AmountIncTax
                                    Next
                                    ' QBroundingfix runs only after a successful add. It is keyed
                                    ' by the invoice number, the "Bill" type and the contact name.
                                    QBroundingfix(contractorInvResult.AccPayInvoiceNo, CDbl(contractorInvResult.AmountIncTax) - CDbl(cisAmount), "Bill", contractorInvResult.AccPayContactName)
                                Else
                                    QBroundingfix(contractorInvResult.AccPayInvoiceNo, contractorInvResult.AmountIncTax, "Bill", contractorInvResult.AccPayContactName)
                                End If
                                ' Test mode does not stop the bill being posted above; it only
                                ' keeps the record from being flagged.
                                If cb_testmode.Checked = True Then
                                    If debug = True Then write_debug("TEST MODE - RECORD NOT FLAGGED")
                                    flagme = False
                                Else
                                    flagme = True
                                End If
                            Else
                                Dim qbError As New QBErrorInfo
                                ' getQBError pulls the status severity, code and message from the
                                ' BillAddRs part of the reply, for the debug line and the failure
                                ' log entry.
                                qbError = getQBError("BillAddRs", txtresult)
                                If debug = True Then write_debug("A non exception error Occured Adding " & ScriptCode & ": " & qbError.statusSeverity.ToUpper & " - (" & qbError.statusCode & ")" & qbError.statusMessage)
                                ' Adds one to the error count held in the label text, so the first
                                ' rejection turns the label red.
                                lbl_error.Text = lbl_error.Text + 1
                                If CDbl(lbl_error.Text) >= 1 Then
                                    lbl_error.BackColor = Color.Red
                                Else
                                    lbl_error.BackColor = Color.Silver
                                End If
                                ' A rejected bill is not flagged.
                                flagme = False
                                writeLogToTalreVo(ContractorInv_ID, ScriptCode, qbError.statusSeverity.ToUpper & " - (" & qbError.statusCode & ")" & qbError.statusMessage, AppLogEnum.Failed_Result, "")
                            End If
                        Else
                            ' Duplicate branch: the record found by the lookup is not posted again
                            ' and is logged as a warning.
                            txttoadd = "[Duplicate Record found in QuickBooks]"

                            writeLogToTalreVo(ContractorInv_ID, ScriptCode, txttoadd, AppLogEnum.Warning_Result, "")
                            ' txtresult is given the same status text that a successful reply
                            ' contains.
                            txtresult = "statusCode=" & Chr(34) & "0" & Chr(34)
                            ' Whether a duplicate gets flagged is left to the flag-on-duplicate
                            ' check box, and test mode is not consulted here.
                            If cb_flagondup.Checked = True Then
                                flagme = True
                            Else
                                flagme = False
                            End If


                        End If


                    End If
                    ' Reached with flagme true after a skip outside test mode, after a successful
                    ' add outside test mode, or after a duplicate when the flag-on-duplicate box
                    ' is ticked. The record is identified by the receipt ID from cell 5.
                    If flagme = True Then
                        Dim warning_msg As New NameValueCollection
                        ' The two flag calls take different type labels, kind & " Invoices" and
                        ' kind & "Invoice". Each must stay paired with its version branch.
                        If V11 = True Then
                            warning_msg = Search_Data.v11Flag(kind & " Invoices", ContractorInv_ReceiptID)
                        Else
                            ' The older flag call takes a third argument, which is passed Nothing
                            ' here.
                            warning_msg = Search_Data.v10Flag(kind & "Invoice", ContractorInv_ReceiptID, Nothing)
                        End If
                        ' The flag call's result is logged only when it returns a non-empty
                        ' Warning. Flagged "1" logs a flag success, and any other value logs a
                        ' flag failure.
                        If warning_msg("Warning") <> "" Then
                            If warning_msg("Flagged") = "1" Then
                                writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, warning_msg("Warning"), AppLogEnum.Flag_Success, "")
                            Else
                                writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, warning_msg("Warning"), AppLogEnum.Flag_Failed, "")
                            End If
                            If debug = True Then write_debug(ContractorInv_Name & " " & warning_msg("Warning"))
                        End If
                    End If



                End If
            Catch Oe As OdbcException
                ' Only these two messages still lead to flagging despite the exception, and only
                ' outside test mode. They are found anywhere in the message by InStr, and they do
                ' not raise the error count.
                If (InStr(Oe.Message, "Job not found in list of detail jobs; job ignored.") Or InStr(Oe.Message, "Tax code missing; default code used")) And cb_testmode.Checked = False Then
                    Dim warning_msg As New NameValueCollection
                    ' Mirrors the flag step above, with the same type label for each version
                    ' branch.
                    If V11 = True Then
                        warning_msg = Search_Data.v11Flag(kind & " Invoices", ContractorInv_ReceiptID)
                    Else
                        warning_msg = Search_Data.v10Flag(kind & "Invoice", ContractorInv_ReceiptID, Nothing)
                    End If
                    If warning_msg("Warning") <> "" Then
                        If warning_msg("Flagged") = "1" Then
                            writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, warning_msg("Warning"), AppLogEnum.Flag_Success, "")
                        Else
                            writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, warning_msg("Warning"), AppLogEnum.Flag_Failed, "")
                        End If
                        If debug = True Then write_debug(ContractorInv_Name & " " & warning_msg("Warning"))
                    End If
                Else
                    ' Keeps only the text after the last "ODBC]" marker and drops a leading "- ".
                    ' For example, "[Driver][ODBC] - Invalid date." becomes "Invalid date.". A
                    ' message without the marker comes back from Split as a single element, so it
                    ' is used whole, trimmed at its start.
                    Dim arrStr As String() = Split(Oe.Message, "ODBC]")
                    Dim detail_msg As String = ""
                    Dim OEString As String = arrStr(arrStr.Length() - 1).TrimStart(" ")

                    ' Messages of two characters or fewer are left as they are, which keeps
                    ' Substring within range.
                    If OEString.Length > 2 Then
                        If OEString.Substring(0, 2) = "- " Then
                            OEString = OEString.Substring(2)
                        End If
                    End If

                    ' The Select compares the cleaned message as an exact string. Only the
                    ' account-number messages set detail_msg, and every other listed case and Case
                    ' Else leave it empty. Text that differs even by a trailing period falls to
                    ' Case Else.
                    Select Case OEString

                        ' A card ID error adds no detail, so it is logged with the message alone.
                        Case "Card ID may not be blank or invalid. Sale invoice not imported."

                        ' These account-number errors attach the quoted list built from cell 7, so
                        ' the log shows which numbers were sent.
                        Case "Account Number may not be blank"
                            detail_msg = "Account Numbers Specified: " & PO_Num
                        Case "Account Number is too long."
                            detail_msg = "Account Numbers Specified: " & PO_Num
                        Case "Account Number must be numeric."
                            detail_msg = "Account Numbers Specified: " & PO_Num
                        Case "First digit of Account Number must be 1,2,3,4,5,6,8, or 9."
                            detail_msg = "Account Numbers Specified: " & PO_Num
                        ' A duplicate account number adds no list, unlike the account-number cases
                        ' just above it.
                        Case "Duplicate Account Number."


                        ' The item, date, amount, card and tax messages from here on only record
                        ' expected texts. They set nothing and are logged the same way as an
                        ' unlisted message.
                        Case "Item Number may not be blank."
                        Case "Item Number may not be more than 30 characters."
                        Case "Item Number contains invalid characters."
                        Case "Duplicate Item Number."

                        Case "Invalid date."
                        Case "Transactions dated before the beginning of your financial year may not be imported."
                        Case "Transactions dated before your conversion date may not be imported."
                        Case "Transactions dated before your ""Posting Complete"" date may not be imported."

                        ' Like the account-number cases near the top, these attach the list from
                        ' cell 7.
                        Case "Invalid account number."
                            detail_msg = "Account Numbers Specified: " & PO_Num
                        Case "Account number not found in list of postable accounts."
                            detail_msg = "Account Numbers Specified: " & PO_Num

                        Case "Invalid debit amount."
                        Case "Invalid credit amount."
                        Case "Each line must have debit or credit, but not both."
                        Case "Unbalanced transaction."

                        Case "Company Name contains invalid characters."
                        Case "First Name contains invalid characters."
                        Case "Last Name contains invalid characters."
                        Case "Co./Last Name may not be blank."

                        Case "Duplicate card."

                        Case "Invalid amount."
                        Case "Card not found."
                        Case "A non-zero amount requires an account."
                        Case "Item is not sold."
                        Case "Invalid tax amount."
                        Case "Invalid quantity."
                        Case "Insufficient quantity on hand."
                        Case "Item is not bought."
                        Case "Invalid detail date."

                        Case "Not a customer in card file."
                        Case "Not a supplier in card file."

                        Case "Freight amount invalid."
                        Case "Invalid freight GSTamount."
                        Case "Default account for freight charges not specified."
                        Case "Income account must be specified for each item."
                        Case "Inventory Asset account must be specified for each inventoried item."
                        Case "Expense account must be specified for each non-inventoried item."
                        Case "Cost of Sales account must be specified for each inventoried item."
                        Case "Tax may not be charged on a 0.00 dollar amount."
                        Case "No account specified for Tax collected."
                        Case "No account specified for Tax paid."
                        Case "Insufficient inventory value."
                        Case "Excessive inventory value."
                        Case "Account Name contains invalid characters."
                        Case "Invalid transaction amount."

                        Case "Activity ID not found."
                        Case "Employee Card not found."
                        Case "Customer not found."
                        Case "Invalid Rate."
                        Case "Invalid Units."
                        Case "Employee may not be blank."
                        Case "Activity ID may not be blank."
                        Case "Date may not be blank."
                        Case "Duplicate Slip ID#."
                        Case "Duplicate Activity ID."
                        Case "Activity ID contains invalid characters."
                        Case "Activity ID may not be more than 30 characters."
                        Case "Employee Co./Last Name may not be blank."
                        Case "Employee Co./Last Name is too long or contains invalid characters."
                        Case "Employee First Name is too long or contains invalid characters."
                        Case "Customer Co./Last Name is too long or contains invalid characters."
                        Case "Customer Card not found."
                        Case "Customer Co./Last Name cannot be blank; activity is chargeable."
                        Case "Customer First Name is too long or contains invalid characters."
                        Case "Invalid unit amount."


                        Case "Currency code is too long or contains invalid characters."
                        Case "Transactions in foreign currency attached to card."
                        Case "Currency Code not found in the currency list."
                        Case "Multiple currencies specified."
                        Case "The invoice's currency code is different than the customer's currency code."
                        Case "Transactions in foreign currency attached to account."
                        Case "No exchange account specified."
                        Case "Account type of the exchange account cannot be different than the account type of the foreign account."
                        Case "Exchange account must be a local currency account."
                        Case "Exchange account is not present in the accounts list."
                        Case "Currency code of transaction cannot be different from the currency code of the allocation account."
                        Case "Tax account linked account is missing."
                        Case "The PO's currency code is different than the supplier's currency code."
                        Case "Customer and Salesman have different foreign currencies."
                        Case "Foreign currency linked accounts missing."

                        Case "Activity is not chargeable."

                        Case "First digit of Account Number must be 1,2,3."

                        Case "Invalid Tax code for this transaction."
                        Case "Level 1 header account cannot be foreign."
                        Case "Exchange account is already a linked account to a foreign account."

                        Case "Ex-Tax Amount and Inc-Tax Amount are invalid or blank."

                        Case "Only One LCT amount can exist within the same invoice set."
                        Case "Invalid Tax Code when Bought for this Item."
                        Case "Invalid Tax Code when Sold for this Item."
                        Case "Invalid Amount Paid."

                        Case "Linked Cheque Account for undeposited funds is missing."
                        Case "Linked Cheque Account for customer receipts is missing."
                        Case "Linked Cheque Account for customer receipts in the foreign currency is missing."
                        Case "Linked Liability Account for customer deposits is missing."
                        Case "Linked Liability Account for customer deposits in the foreign currency is missing."

                        Case "Linked Cheque Account for making supplier payments is missing."
                        Case "Linked Cheque Account for making supplier payments in the foreign currency is missing."

                        Case "Linked Asset Account for paid deposits is missing."
                        Case "Linked Asset Account for deposits paid in the foreign currency is missing."

                        Case "Card ID contains invalid characters."

                        Case "Activity ID or Item Number not found."

                        Case "The Tax Code Field is required for this import."
                        Case "The Tax Code is invalid."

                        Case "The Tax Type Field is required for this import."
                        Case "Tax type not found."

                        Case "The rate for the tax code is required for this import."
                        Case "Invalid tax code rate."

                        Case "The Consolidated Tax Code Field is required for this import."
                        Case "The Consolidated Tax Code is invalid."
                        Case "The Sub-tax Code Field is required for this import."
                        Case "Sub-tax Code not found."
                        Case "A particular tax code may not be included twice in one consolidated code."
                        Case "A consolidated tax code may not be an element of another consolidated code."
                        Case "Only One LCT Deposit per Transaction."
                        Case "Duplicate Deposit ID Number."
                        Case "Duplicate Cheque ID Number."
                        Case "The Tax Code is invalid; Importing Cancelled."

                        Case "Mandatory Inc-Tax Amount is invalid or blank."
                        Case "Mandatory Inc-Tax Freight Amount is invalid or blank."

                        Case "Tax Code already exists; rejected."

                        Case "This Import requires Time Billing component."
                        Case "Tax Type not found."

                        Case "Transactions dated before your ""Lock Period"" date may not be imported."

                        Case "Activity ID/Item Number may not be blank."
                        Case "The currency of linked accounts cannot be changed."

                        ' Bill payment errors
                        Case "Disbursement is Electronic Payment. Supplier or Employee card required."
                        ' Payment-related messages likewise add no detail to the log entry.
                        Case "Invoice # not found."
                        Case "Purchase # not found."
                        Case "Payments are not allowed on quotes & credits."
                        Case "Payments are not allowed on quotes & debits."

                        ' Receive payment errors
                        Case "The card attached to the invoice is not the same as the card attached to the payment."
                        Case "The card attached to the purchase is not the same as the card attached to the payment."
                        Case "A value must exist within either the Invoice # or Customer PO # fields."
                        Case "A value must exist within either the Purchase # or Supplier's # fields."
                        Case "Multiple Co/Last Names found."
                        Case "Multiple First Names found."
                        Case "Deposit Account must have cheque privileges."
                        Case "Payment Account must have cheque privileges."
                        Case "The Currency of the Deposit Account # must be local or same as Customer's."
                        Case "The Currency of the Payment Account # must be local or same as Supplier's."
                        Case "Invalid Customer PO #."
                        Case "Invalid Purchase #."
                        Case "The same invoice cannot receive multiple applications within one payment."
                        Case "The same bill cannot receive multiple applications within one bill payment."
                        Case "Invoice date not found."
                        Case "Bill date not found."
                        Case "Customer PO # not found."
                        Case "Supplier # not found."
                        Case "Invalid Supplier #."
                        Case "Amount Applied is invalid or blank."
                        Case "The Receive Payments currency code is different than the Customer's currency code."
                        Case "The Pay Bills currency code is different than the Supplier's currency code."
                        Case "Linked Asset Account for customer receivables is missing."
                        Case "Linked Asset Account for customer receivables in the foreign currency is missing."
                        Case "Linked Liability Account for supplier payables is missing."
                        Case "Linked Liability Account for supplier payables in the foreign currency is missing."
                        Case "The customer's number doesn't match number on invoice."
                        Case "The supplier's number doesn't match number on purchase."
                        Case "Linked account for discounts given is missing."
                        Case "Linked account for discounts given in the foreign currency is missing."
                        Case "Linked account for discounts taken is missing."
                        Case "Linked account for discounts taken in the foreign currency is missing."

                        ' Detail Job Errors

                        Case "Job not found in list of detail jobs."
                        ' The job-not-found text just above ends in a plain period. It differs
                        ' from the "; job ignored." message tested before the Select, so it is
                        ' logged here as a failure.
                        Case "Multiple jobs may not be imported."
                        Case "A cost centre is required."
                        Case "A valid entry must exist within either the Co./Last Name or CardID fields."
                        Case "Duplicate Card ID found, Record not updated."
                        Case "Card ID does not match with a Customer card. Record not updated."
                        Case "Card ID does not match with a Supplier card. Record not updated."
                        Case "Card ID does not match with an Employee card. Record not updated."
                        Case "Card ID does not match with a Personal card. Record not updated."
                        Case "Job Number may not be blank."
                        Case "Job Number contains invalid characters."
                        Case "Duplicate Job Number."
                        Case "File is busy; Import did not start."
                        Case "Account number prefix does not match Account Type"
                        Case "Duplicate Invoice Number"
                        Case "Duplicate Customer PO number"
                        Case "Account Type is too long or contains invalid characters. Duplicate account number"
                        Case "Exchange account cannot be a header account."
                        Case "Exchange account must be a postable account"
                        Case "Duplicate Purchase Order Number"
                        Case "Sub-Job Number contains invalid characters"
                        Case "Customer not found. Sale invoice not imported."
                        Case "Card ID does not match with a Customer card. Sale invoice not imported"
                        Case "Duplicate Supplier Invoice Number"

                        Case "Tax code does not allow Non-GST amounts"
                        Case "Tax code does not allow GST amounts"
                        Case "Tax code does not allow LCT amounts"
                        Case "Tax code does not allow Freight Non-GST amounts"
                        Case "Tax code does not allow Freight GST amounts"
                        Case "Tax code does not allow Freight LCT amounts"
                        'spend money
                        Case "The Ex-Tax Amount must equal the Inc-tax Amount within the first line of a Spend Money transaction"
                        ' Spend and receive money messages behave like any other case without
                        ' detail.
                        Case "A Tax Code cannot be applied to the first line of a Spend Money Transaction"
                        Case "The Non GST/Import Duty Amount must be $0.00 within the first line of a Spend Money Transaction"
                        Case "The GST Amount must be $0.00 within the first line of a Spend Money Transaction"
                        Case "The Import Duty Amount must be $0.00 within the first line of a Spend Money Transaction"
                        'receive money
                        Case "The Ex-Tax Amount must equal the Inc-tax Amount within the first line of a Receive Money transaction"
                        Case "A Tax Code cannot be applied to the first line of a Receive Money Transaction"
                        Case "The Non GST/LCT Amount must be $0.00 within the first line of a Receive Money Transaction"
                        Case "The GST Amount must be $0.00 within the first line of a Receive Money Transaction"
                        Case "The Import Duty Amount must be $0.00 within the first line of a Receive Money Transaction"
                        'accounts
                        Case "Account number has no match."

                        Case "Budgets cannot be imported for Header Accounts."
                        Case "Account already has budget information."
                        'payroll
                        Case "Payroll Category may not be blank."
                        Case "Employee must be of local currency."
                        Case "Payroll category contains invalid characters."
                        Case "This Import requires Payroll component."
                        Case "Payroll category not found."
                        Case "Payroll category is not linked to employee."
                        Case "Payroll category is not an hourly wage category."
                        'locations
                        Case "Location ID may not be more than 10 characters."
                        Case "Location ID contains invalid characters."
                        Case "Location ID not found in the location list."
                        Case "Order quantity must be numeric."
                        Case "Billed quantity must be numeric."
                        Case "Billed quantity cannot exceed the Received quantity."
                        Case "Insufficient quantity at Location specified."
                        Case "Location ID may not be blank."
                        Case "Location may not be blank."
                        Case "Received quantity must be numeric."
                        Case "Location invalid on Quote."
                        Case "Location invalid on non-inventoried item."
                        Case "Location is not a sell or ship from location."
                        Case "No location specified; default location cannot be substituted due to insufficient quantity."
                        Case "Received quantity on order cannot be less than zero."
                        Case "Received quantity cannot exceed the Ordered quantity."

                        Case "Co/Last Name blank or invalid. Sale invoice not imported."
                        Case "Co/Last Name blank or invalid. Purchase order not imported."
                        Case "Card ID blank or invalid. Sale invoice not imported."
                        Case "Card ID blank or invalid. Purchase order not imported."
                        Case "Record ID blank or invalid. Sale invoice not imported."
                        Case "Record ID blank or invalid. Purchase order not imported."

                        Case "Supplier not found. Purchase order not imported."

                        Case "More than 1 customer found. Sale invoice not imported."
                        Case "More than 1 supplier found. Purchase order not imported."
                        Case "Co/Last Name blank or invalid. Receive payment not imported."
                        Case "Co/Last Name blank or invalid. Pay bill not imported."
                        Case "Card ID blank or invalid. Receive payment not imported."
                        Case "Card ID blank or invalid. Pay bill not imported."
                        Case "Record ID blank or invalid. Receive payment not imported."
                        Case "Record ID blank or invalid. Pay bill not imported."

                        Case "Customer not found. Receive payment not imported."
                        Case "Supplier not found. Pay bill not imported."

                        Case "More than 1 customer found. Receive payment not imported."
                        Case "More than 1 supplier found. Pay bill not imported."

                        Case "Co/Last Name blank or invalid. Spend money transaction not imported."
                        Case "Card ID blank or invalid. Spend money transaction not imported."
                        Case "Record ID blank or invalid. Spend money transaction not imported."

                        Case "Card not found. Spend money transaction not imported."
                        Case "More than 1 card found. Spend money not imported."

                        Case "Emp. Co/Last Name blank or invalid. Activity slip not imported."
                        Case "Emp. Card ID blank or invalid. Activity slip not imported."
                        Case "Emp. Record ID blank or invalid. Activity slip not imported."

                        Case "Employee/Supplier not found. Activity slip not imported."
                        Case "More than 1 employee/supplier found. Activity slip not imported."

                        Case "Co/Last Name blank or invalid. Card not imported/updated."
                        Case "Record ID does not match with a Customer card. Record not updated."
                        Case "Record ID does not match with a Supplier card. Record not updated."
                        Case "Record ID does not match with an Employee card. Record not updated."
                        Case "Record ID does not match with a Personal card. Record not updated."
                        Case "Card ID blank or invalid. Card not imported/updated."
                        Case "Record ID blank or invalid. Card not updated."

                        Case "Item not found."
                        Case "Item is not inventoried."
                        Case "Location not found."
                        Case "The combination of Quantity, Unit Cost and Amounts values is invalid."
                        Case "You may not transfer more items than you have on hand."
                        Case "If an item has a positive on-hand quantity, its value must be positive or zero."
                        Case "If you have no items on hand, the value of your stock must be zero."

                        Case "No Account specified."
                        Case "Account not found."
                        Case "Account invalid."
                        Case "Category not found."

                        Case "Custom List Name may not be blank."
                        Case "Custom List Name contains invalid characters."
                        Case "Type may not be blank."
                        Case "Invalid Type."
                        Case "Number may not be blank."
                        Case "Invalid Number."
                        Case "Duplicate Custom List record."
                        Case "Duplicate Custom List record. Update Custom List Name may not be blank."
                        Case "Duplicate Custom List record. Update Custom List Name contains invalid characters."

                        Case "At least one of the fields Co./Last Name, Card ID or Card Record ID must contain a value."
                        Case "act log not imported."
                        Case "Card not found. Contact log not imported."
                        Case "More than 1 card found. Contact log not imported."

                        Case "Contact Log Record ID may not be blank. Contact log not imported."

                        Case "Duplicate Contact Log."

                        Case "Employee not found. Timesheet not imported."
                        Case "More than 1 employee found. Timesheet not imported."
                        Case "Emp. Co./Last Name may not be blank. Timesheet not imported."
                        Case "Emp. Card ID may not be blank. Timesheet not imported."
                        Case "Emp. Record ID may not be blank. Timesheet not imported."

                        Case "Linked Liability account for Item Receipts is missing."
                        Case "Received quantity cannot exceed the Billed quantity"

                        ' A message missing from the list is still logged as a failure with its
                        ' full text; Case Else adds nothing.
                        Case Else
                    End Select


                    ' The log entry always carries the cleaned message, with detail_msg appended
                    ' after a space when it is set. An example is "Error Posting: Invalid account
                    ' number. Account Numbers Specified: 'A', 'B'".
                    If detail_msg = "" Then
                        txttoadd = "Error Posting: " & OEString
                        writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, txttoadd, AppLogEnum.Failed_Result, "")
                    Else
                        txttoadd = "Error Posting: " & OEString & " " & detail_msg
                        writeLogToTalreVo(ContractorInv_ID & " (" & kind & " Invoice ID: " & receiptno & ")", ScriptCode, txttoadd, AppLogEnum.Failed_Result, "")
                    End If

                    ' Every ODBC error other than the two flagged messages counts as one error,
                    ' and the label turns red from the first one.
                    lbl_error.Text = lbl_error.Text + 1
                    If CDbl(lbl_error.Text) >= 1 Then
                        lbl_error.BackColor = Color.Red
                    Else
                        lbl_error.BackColor = Color.White
                    End If
                    If debug = True Then write_debug("SQL Connection #2 Closed")

                End If
            Catch s_e As Exception
                ' Any other exception ends only this row. Its message is logged against the record
                ' number alone and counted, and the loop moves on to the next row.
                txttoadd = "Error Posting: " & s_e.Message
                writeLogToTalreVo(ContractorInv_ID, ScriptCode, txttoadd, AppLogEnum.Failed_Result, "")

                lbl_error.Text = lbl_error.Text + 1
                If CDbl(lbl_error.Text) >= 1 Then
                    lbl_error.BackColor = Color.Red
                Else
                    lbl_error.BackColor = Color.White
                End If
            End Try
        Next
        ' Written after the loop whether it ran to the end or was stopped early, stamped with the
        ' local time of completion.
        writeLogToTalreVo("", "Info", "Finished sending " & kind & " Invoices and Credits at " & Now.ToString, AppLogEnum.App_Info_result, "")
    End Sub


#End Region


End Class
