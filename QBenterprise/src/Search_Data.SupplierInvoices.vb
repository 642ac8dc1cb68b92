' Turns supplier and contractor invoices from talreVo into qbXML BillAdd requests and into rows of
' the main form's data grid. The one method works through each invoice in turn. It normalises
' V10-shaped fields and validates the header and department data. It then builds a QBXMLReceipt
' with freight, restocking fee, department and CIS lines, and adds either a pink invalid row or a
' valid row that carries the generated XML. AccountingLinkMain holds the shared state: its version
' flags and option checkboxes choose the branches, its counts and labels change for zero-value
' invoices, and its supplier and contractor ID lists keep dependents from being loaded twice.
' Outcomes are logged back to talreVo through common.writeLogToTalreVo.
Imports System.Xml
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

#Region "Supplier Invoice Processing from talreVo to QuickBooks - Version 10 and Version 11+ of talreVo"

    ''' <summary>
    ''' Handles a batch one invoice at a time and changes the SupplierInvoiceResult items in place
    ''' (invoice number, amounts, order number, date, addresses, freight GST), so the caller's list
    ''' holds the changed values afterwards. Grid rows are appended in input order. An exception
    ''' that no Try here catches, such as CDec on a non-numeric V10 amount or JObject.Parse on bad
    ''' JSON, leaves the method and ends the rest of the batch.
    ''' </summary>
    Public Sub process_supplier_invoices_v11(supplierInvoiceData As IList(Of SupplierInvoiceResult))

        ' Writes a start marker to the debug log only when the main form's debug flag is on.
        If AccountingLinkMain.debug = True Then common.write_debug("Start Process Supplier and Contactor Invoice")
        ' One-based position of the current invoice in the batch. It goes up for every invoice,
        ' valid or not, but update_label receives it only for invoices that reach the downloaded
        ' log at the end.
        Dim counter As Integer = 0

        If supplierInvoiceData.Count > 0 Then
            For Each invResult As SupplierInvoiceResult In supplierInvoiceData
                ' V10 payloads keep the invoice number in a field that depends on the type and
                ' keep the receipt identifier under ReceiptNo. This block fills the common V11
                ' field names from them first, because everything after it reads only
                ' AccPayInvoiceNo and AccPayReceiptID.
                If AccountingLinkMain.V11 = False Then
                    'This is V10 of talreVo, so we need to change the AccPayInvoiceNo and AccPayReceiptID.
                    If invResult.Type.Contains("Supplier") Then
                        ' Any Type that contains "Supplier" takes the supplier number. Every other
                        ' Type, including an empty one, takes the contractor number.
                        invResult.AccPayInvoiceNo = invResult.V10SupplierInvoiceNo
                    Else
                        invResult.AccPayInvoiceNo = invResult.V10ContractorInvoiceNo
                    End If

                    invResult.AccPayReceiptID = invResult.AccPayReceiptNo
                    ' V10 totals may arrive signed, so both are made positive: "-110.00" becomes
                    ' "110.00". CDec has no Try around it here, so a non-numeric V10 amount throws
                    ' out of the method.
                    invResult.AmountExTax = CStr(Math.Abs(CDec(invResult.AmountExTax)))
                    invResult.AmountIncTax = CStr(Math.Abs(CDec(invResult.AmountIncTax)))
                End If

                ' Key fields of the invoice that travel with whichever grid row is added. The
                ' "XML" entry is appended later, only for a valid invoice with a non-zero total.
                Dim supplierInvoiceNameValues As New Specialized.NameValueCollection
                Dim talreVoWarningMessage As String = ""
                Dim invoiceType As String = invResult.Type 'Used for the type of Tax Invoice 'Contractor' or 'Supplier'

                'Departments resides at the table grid level.
                Dim lineItems As New ArrayList 'Used for Export button
                Dim qb_departments As New ArrayList
                ' Category names that get_customerCategory has confirmed for this invoice. A new
                ' list is made for each invoice, so nothing carries over between invoices.
                Dim MYOBCategories As New ArrayList

                Dim qbItems As New ArrayList

                counter += 1

                ' An empty CISAmount leaves hasCIS as the result object already had it. Otherwise
                ' the text is assigned to CISDecimal: "12.50" sets hasCIS, "0" clears it, and text
                ' that makes the assignment throw (such as "abc") clears both the amount and
                ' hasCIS instead of stopping the batch.
                If invResult.CISAmount <> "" Then
                    Try
                        invResult.CISDecimal = invResult.CISAmount
                        If invResult.CISDecimal > 0 Then
                            invResult.hasCIS = True
                        Else
                            invResult.hasCIS = False
                        End If
                    Catch ex As Exception
                        invResult.CISAmount = ""
                        invResult.hasCIS = False
                    End Try
                End If

                ' These values are captured before the truncation, date formatting and freight GST
                ' recalculation further down. RecordNumber therefore keeps the full invoice
                ' number, and FreightGST keeps the incoming freight GST, not the value worked out
                ' later.
                supplierInvoiceNameValues.Add("Name", invResult.AccPayContactName)
                supplierInvoiceNameValues.Add("RecordNumber", invResult.AccPayInvoiceNo)
                ' The contact key is SUP or CON followed by the talreVo contact ID, e.g.
                ' contractor 42 gives "CON42". The dependent lookup further down sends the same
                ' form as AccPayContactID.
                supplierInvoiceNameValues.Add("ContactID", If(invResult.Type.Contains("Supplier"), "SUP", "CON") & invResult.AccPayContactID)
                supplierInvoiceNameValues.Add("ReceiptID", invResult.AccPayReceiptID)
                supplierInvoiceNameValues.Add("ReceiptNo", invResult.AccPayReceiptNo)
                supplierInvoiceNameValues.Add("OrderNo", invResult.OrderNo)
                supplierInvoiceNameValues.Add("AmountExFreight", invResult.FreightAmountExTax)
                supplierInvoiceNameValues.Add("AmountExRestocking", invResult.RestockingFeeAmountExTax)
                supplierInvoiceNameValues.Add("AmountExTax", invResult.AmountExTax)
                ' GST is taken from the totals as they stand at this point, e.g. 110 inc and 100
                ' ex store 10. For V10 both totals have already been made positive above.
                supplierInvoiceNameValues.Add("GST", invResult.AmountIncTax - invResult.AmountExTax)
                supplierInvoiceNameValues.Add("FreightGST", invResult.FreightGSTAmount)
                supplierInvoiceNameValues.Add("RestockingGST", invResult.RestockingFeeGSTAmount)
                supplierInvoiceNameValues.Add("Type", invoiceType)
                supplierInvoiceNameValues.Add("JSON", invResult.json)

                ' With no department lines there is nothing to bill. The row is still added with
                ' both Boolean cells True and locked, and talreVo logs it as a successful
                ' download, but no bill XML is built. Departments must not be Nothing here, or
                ' Count throws.
                If invResult.Departments.Count = 0 Then
                    'There are no Supplier or Contractor Invoices that we will need to mark as exported.
                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoiceType, "Invalid " & invoiceType & " - No Items Found - will not be transfered to MYOB and will be marked as exported in talreVo.", True, True, invResult.AccPayInvoiceNo, supplierInvoiceNameValues)
                    ' Rows.Count - 1 is taken to be the row just added, so nothing may add rows
                    ' between the Add and these lines.
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = True
                    common.writeLogToTalreVo(invResult.AccPayInvoiceNo, "Invalid " & invoiceType, "Downloaded", AppLogEnum.Success_Result, "")
                Else
                    ' The header checks below all run, even after one has failed. An invoice
                    ' missing both a date and a payment term therefore gets two logged errors and
                    ' two lines in the row text, not just the first.
                    Dim warningexists As Boolean = False
                    Dim warningText As String = ""
                    'Changes to handle V11 version
                    If AccountingLinkMain.V11 = False Then
                        'Have to set the order number here since oldOrderNo has already been set from the Classes.
                        invResult.OrderNo = 0
                        ' A V10 order reference such as "1234-2" keeps only the part before the
                        ' first hyphen, giving 1234. Without a hyphen, whatever RegexObj matches
                        ' is removed. A result of 0 is reported by the Order Number check below.
                        If invResult.oldOrderNo.Contains("-") Then
                            Dim removeSplit() As String = Split(invResult.oldOrderNo, "-")
                            invResult.OrderNo = removeSplit(0)
                        Else
                            invResult.OrderNo = RegexObj.Replace(invResult.oldOrderNo, "")
                        End If
                    End If

                    'Check if this is the United Kingdom and has CIS
                    If AccountingLinkMain.talreVoVersion.Country = "United Kingdom" And invResult.hasCIS Then
                        If invResult.CISAccount = "" Then
                            ' txttoadd is a shared field on the main form used as scratch text for
                            ' each message. Every check overwrites it, so it holds only the latest
                            ' message.
                            AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") CIS Amount exists, but no CIS account number has been specified in talreVo"
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                            warningexists = True
                            warningText &= AccountingLinkMain.txttoadd & vbCrLf
                        End If
                        If invResult.CISDate = "" Then
                            AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") CIS Amount exists, but no CIS Date has been specified in talreVo"
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                            warningexists = True
                            warningText &= AccountingLinkMain.txttoadd & vbCrLf
                        End If
                    End If

                    If invResult.AccPayInvoiceNo = "" Then
                        AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") Accounts Payable Invoice Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If

                    ' The receipt number is checked as a number. In V10 it was also copied into
                    ' AccPayReceiptID above, so a zero here means both are unset.
                    If invResult.AccPayReceiptNo = 0 Then
                        AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") Accounts Payable Receipt Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If invResult.DateIssued = "" Then
                        AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") Date Issued is emtpy"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If invResult.Type = "" Then
                        AccountingLinkMain.txttoadd = "(" & invResult.AccPayInvoiceNo & ") Receipt Type is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    ' 0 covers both a missing order and a V10 order reference that reduced to zero
                    ' or to nothing numeric.
                    If invResult.OrderNo = 0 Then
                        AccountingLinkMain.txttoadd = "(" & invResult.AccPayInvoiceNo & ") Order Number is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If invResult.PaymentTerm = "" Then
                        AccountingLinkMain.txttoadd = "(" & invResult.AccPayInvoiceNo & ") Payment Term is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If
                    If invResult.PaymentTermType = "" Then
                        AccountingLinkMain.txttoadd = "(" & invResult.AccPayInvoiceNo & ") Payment Term Type is empty"
                        common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                        warningexists = True
                        warningText &= AccountingLinkMain.txttoadd & vbCrLf
                    End If

                    'Check if Category [Cost Centre] Has not being setup
                    If AccountingLinkMain.cb_departmentTracking.Checked Then
                        If Not String.IsNullOrEmpty(invResult.Category) Then 'Category will only be non-empty if Department tracking is selected inside talreVo.
                            If invResult.Category.Length > 15 Then
                                AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") Category [Cost Centre] '" & invResult.Category & "' name is greater than 15 characters.  Must be 15 characters or less."
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                warningexists = True
                                warningText &= AccountingLinkMain.txttoadd & vbCrLf
                            ElseIf Not MYOBCategories.Contains(invResult.Category) Then
                                If get_customerCategory(invResult.Category) Then
                                    MYOBCategories.Add(invResult.Category)
                                Else
                                    AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") Category [Cost Centre] '" & invResult.Category & "' not found in MYOB"
                                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                    warningexists = True
                                    warningText &= AccountingLinkMain.txttoadd & vbCrLf
                                End If
                            End If
                        End If
                    End If

                    ' This invalid row differs from the no-department row: both Boolean cells are
                    ' False, the fourth cell stays editable, the text cell is pink, and talreVo
                    ' logs a failed download.
                    If warningexists = True Then
                        'There are no valid Supplier or Contractor Invoices that we will need to mark as exported.
                        AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoiceType, "Invalid " & invoiceType & " - Validation Error" & vbCrLf & warningText.TrimEnd, False, False, invResult.AccPayInvoiceNo, supplierInvoiceNameValues)
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                        common.writeLogToTalreVo(invResult.AccPayInvoiceNo, "Invalid " & invoiceType, "Downloaded", AppLogEnum.Failed_Result, "")
                    Else
                        'talreVo allows changes to the Freight/RestockingFee since this is a COST and not a PRICE, we have to change the values here before creating the item.
                        invResult.MailAddress = invResult.MailAddress.Replace(vbCrLf, " ")
                        ' Only the exact CR-LF pair becomes a space, so a lone LF stays. Both
                        ' addresses must be non-null here, or Replace throws.
                        invResult.HomeAddress = invResult.HomeAddress.Replace(vbCrLf, " ")
                        'Calculate the FreightGST here since the FreightAmountInc needs to be set first.
                        Try
                            ' Freight GST is worked out again as inc minus ex, e.g. 55.00 - 50.00
                            ' = 5.00. If the conversion fails, for example on an empty freight
                            ' amount, it becomes 0 and processing goes on.
                            invResult.FreightGSTAmount = CStr(CDec(invResult.FreightAmountIncTax) - CDec(invResult.FreightAmountExTax))
                        Catch ex As Exception
                            invResult.FreightGSTAmount = 0
                        End Try

                        Dim paymentTermNameValues As New Specialized.NameValueCollection 'This is a return value, but we do not do anything with the values yet.
                        paymentTermNameValues = getPaymentTerms(invResult.PaymentTerm, invResult.PaymentTermType)
                        ' RefNumber is held to 20 characters. A 23-character number keeps its
                        ' first 20, and the truncation goes into the talreVo warning log. Later
                        ' logs and the grid row's number cell use the truncated value, while
                        ' supplierInvoiceNameValues keeps the full one.
                        If invResult.AccPayInvoiceNo.Length > 20 Then
                            invResult.AccPayInvoiceNo = invResult.AccPayInvoiceNo.Substring(0, 20)
                            talreVoWarningMessage &= "Supplier Invoice Greater than 20 character maximum.  Truncated to " & invResult.AccPayInvoiceNo & vbCrLf
                        End If

                        'Format the DateIssued for talreVo
                        Dim formatDateValues As New Specialized.NameValueCollection
                        ' formatDate returns the reformatted date under "newValue" and any problem
                        ' text under "warning". The date is replaced first and the warning is
                        ' added to the talreVo message after.
                        formatDateValues = formatDate(invResult.DateIssued, False)
                        invResult.DateIssued = formatDateValues("newValue")

                        If formatDateValues("warning") <> "" Then
                            talreVoWarningMessage &= formatDateValues("warning") & vbCrLf
                        End If


                        ' Bill request for this invoice. Its item lines are added in this order:
                        ' freight, restocking fee, departments, CIS. It is serialised as BillAdd
                        ' only when the invoice ends up valid with a non-zero total.
                        Dim qbXMLReceipt As New QBXMLReceipt

                        'APAccountRef
                        If AccountingLinkMain.cb_accounts_payable.Checked Then
                            qbXMLReceipt.APAccountRef = New QBXMLListType
                            qbXMLReceipt.APAccountRef.FullName = common.correctXML(AccountingLinkMain.txt_accounts_payable.Text)
                        End If

                        qbXMLReceipt.VendorRef = New QBXMLListType
                        ' The vendor is referenced by its escaped full name, so it must match a
                        ' vendor name on the QB side.
                        qbXMLReceipt.VendorRef.FullName = common.correctXML(invResult.AccPayContactName)

                        ' Exchange rate is sent only when the multiple currencies option is on and
                        ' the QB host reports multi-currency support.
                        If AccountingLinkMain.cb_multiple_currencies.Checked And AccountingLinkMain.QBHostInfo.SupportsMultiCurrency Then
                            qbXMLReceipt.ExchangeRate = invResult.ExchangeRate
                        End If
                        qbXMLReceipt.TxnDate = invResult.DateIssued
                        qbXMLReceipt.RefNumber = invResult.AccPayInvoiceNo
                        ' get_terms returns a terms name, or an empty string, in which case
                        ' TermsRef is left unset.
                        Dim termStatus As String = get_terms(invResult.PaymentTerm, invResult.PaymentTermType)
                        If Not termStatus = "" Then
                            qbXMLReceipt.TermsRef = New QBXMLListType
                            qbXMLReceipt.TermsRef.FullName = termStatus
                        End If
                        ' In the memo, CR-LF pairs and tabs are removed outright, not turned into
                        ' spaces as in department descriptions.
                        qbXMLReceipt.Memo = common.correctXML(invResult.Notes.Replace(vbCrLf, "").Replace(vbTab, ""))

                        'Check that there is a valid freight amount.
                        Try
                            ' The comparison runs first and its result is converted, so a freight
                            ' amount of 0 or less adds no line.
                            If Convert.ToBoolean(invResult.FreightAmountIncTax > 0) Then
                                Dim qbXMLItemLine As New QBXMLItemLine
                                Dim tempItemListID As String = ""
                                qbXMLItemLine.ItemRef = New QBXMLListType
                                ' With a freight tax code, the item comes from common.getQBItem,
                                ' given the freight tax amount (inc minus ex, e.g. 11 - 10 = 1).
                                ' For US and CA CountryMode the result is used as a FullName, for
                                ' other modes as a ListID, matching the last argument. Without a
                                ' tax code, the host's default freight item is referenced in the
                                ' same two ways.
                                If Not String.IsNullOrEmpty(invResult.FreightTaxCode) Then
                                    If AccountingLinkMain.QBHostInfo.CountryMode = "US" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then
                                        tempItemListID = common.getQBItem(common.correctXML(invResult.FreightTaxCode), "purchase", invResult.FreightAmountIncTax - invResult.FreightAmountExTax, True)
                                        qbXMLItemLine.ItemRef.FullName = tempItemListID
                                    Else
                                        tempItemListID = common.getQBItem(common.correctXML(invResult.FreightTaxCode), "purchase", invResult.FreightAmountIncTax - invResult.FreightAmountExTax, False)
                                        qbXMLItemLine.ItemRef.ListID = tempItemListID
                                    End If
                                Else
                                    If AccountingLinkMain.QBHostInfo.CountryMode = "US" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then
                                        qbXMLItemLine.ItemRef.FullName = common.correctXML(AccountingLinkMain.QBHostInfo.ItemFreight.Name)
                                    Else
                                        qbXMLItemLine.ItemRef.ListID = AccountingLinkMain.QBHostInfo.ItemFreight.ListID
                                    End If
                                End If
                                ' Both statements after Then belong to the one-line If. Only V11
                                ' sets an override account on the freight line, so V10 freight
                                ' lines keep the item's own account.
                                If AccountingLinkMain.V11 = True Then qbXMLItemLine.OverrideItemAccountRef = New QBXMLListType : qbXMLItemLine.OverrideItemAccountRef.FullName = common.correctXML(invResult.FreightAccount)
                                qbXMLItemLine.Desc = "Freight Charge"
                                qbXMLItemLine.Quantity = "1"
                                ' The tax-inclusive freight amount is the cost only when the host
                                ' Country is "US". Otherwise the ex-tax amount is used. This tests
                                ' Country, while the item choice above tests CountryMode.
                                If AccountingLinkMain.QBHostInfo.Country = "US" Then
                                    qbXMLItemLine.Cost = invResult.FreightAmountIncTax
                                Else
                                    qbXMLItemLine.Cost = invResult.FreightAmountExTax
                                End If
                                ' If any of the three tracking options is on, a "Freight" class is
                                ' attached, but only if get_customerCategory accepts that name.
                                If AccountingLinkMain.cb_departmentTracking.Checked Or AccountingLinkMain.cb_businessGroupTracking.Checked Or AccountingLinkMain.cb_categoryTracking.Checked Then
                                    If get_customerCategory("Freight") Then
                                        qbXMLItemLine.ClassRef = New QBXMLListType
                                        qbXMLItemLine.ClassRef.FullName = "Freight"
                                    End If
                                End If

                                qbXMLReceipt.ItemLineAdd.Add(qbXMLItemLine)
                            End If
                        Catch ex As Exception

                        End Try

                        'Add 'Restocking Fee' object for V11.  Restocking Fee is not available in V10.
                        If AccountingLinkMain.V11 Then
                            ' Works like the freight block: a fee of 0 or less adds no line, and
                            ' any exception drops the line without logging.
                            Try
                                If Convert.ToBoolean(invResult.RestockingFeeAmountIncTax > 0) Then
                                    Dim qbXMLItemLine As New QBXMLItemLine
                                    Dim tempItemListID As String = ""
                                    qbXMLItemLine.ItemRef = New QBXMLListType
                                    If Not String.IsNullOrEmpty(invResult.RestockingFeeTaxCode) Then
                                        If AccountingLinkMain.QBHostInfo.CountryMode = "US" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then
                                            tempItemListID = common.getQBItem(common.correctXML(invResult.RestockingFeeTaxCode), "purchase", invResult.RestockingFeeAmountIncTax - invResult.RestockingFeeAmountExTax, True)
                                            qbXMLItemLine.ItemRef.FullName = tempItemListID
                                        Else
                                            tempItemListID = common.getQBItem(common.correctXML(invResult.RestockingFeeTaxCode), "purchase", invResult.RestockingFeeAmountIncTax - invResult.RestockingFeeAmountExTax, False)
                                            qbXMLItemLine.ItemRef.ListID = tempItemListID
                                        End If
                                    Else
                                        If AccountingLinkMain.QBHostInfo.CountryMode = "US" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then
                                            qbXMLItemLine.ItemRef.FullName = AccountingLinkMain.QBHostInfo.ItemRestock.Name
                                        Else
                                            qbXMLItemLine.ItemRef.ListID = AccountingLinkMain.QBHostInfo.ItemRestock.ListID
                                        End If
                                    End If
                                    ' Already inside the V11 block, so the restocking fee line
                                    ' always carries its own override account.
                                    qbXMLItemLine.OverrideItemAccountRef = New QBXMLListType : qbXMLItemLine.OverrideItemAccountRef.FullName = common.correctXML(invResult.RestockingFeeAccount)

                                    qbXMLItemLine.Desc = "Restocking Fee"
                                    qbXMLItemLine.Quantity = "1"
                                    If AccountingLinkMain.QBHostInfo.Country = "US" Then
                                        ' The restocking fee goes in as a negative cost so that it
                                        ' lowers the bill, e.g. a 20.00 ex-tax fee becomes -20.00.
                                        qbXMLItemLine.Cost = invResult.RestockingFeeAmountIncTax * -1
                                    Else
                                        qbXMLItemLine.Cost = invResult.RestockingFeeAmountExTax * -1
                                    End If

                                    If AccountingLinkMain.cb_departmentTracking.Checked Or AccountingLinkMain.cb_businessGroupTracking.Checked Or AccountingLinkMain.cb_categoryTracking.Checked Then
                                        If get_customerCategory("Restocking Fee") Then
                                            qbXMLItemLine.ClassRef = New QBXMLListType
                                            qbXMLItemLine.ClassRef.FullName = "Restocking Fee"
                                        End If
                                    End If

                                    qbXMLReceipt.ItemLineAdd.Add(qbXMLItemLine)
                                End If
                            Catch ex As Exception

                            End Try
                        End If

                        ' The header checks have passed, so the flag and text are reset and reused
                        ' for the department checks. Once any department fails, warningexists
                        ' stays True for the rest of the loop, so every later department is
                        ' skipped as well, and the invoice ends up invalid.
                        warningexists = False
                        warningText = ""
                        'Add in each Department as a line
                        For Each resDepartment As SupplierInvoiceDepartmentResult In invResult.Departments
                            Dim qbXMLItemLine As New QBXMLItemLine
                            'Check that AccountNo, AmountExTax, and AmountIncTax fields are not empty
                            'Also check for TaxCode "-1" Not found.
                            If resDepartment.TaxCode = "-1" Then resDepartment.TaxCode = ""
                            If resDepartment.AccountNo = "" Then
                                AccountingLinkMain.txttoadd = resDepartment.Name & " (" & invResult.AccPayInvoiceNo & ") Department Account Number is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                warningexists = True
                                warningText &= AccountingLinkMain.txttoadd & vbCrLf
                            End If
                            If resDepartment.AmountIncTax = "" Then
                                AccountingLinkMain.txttoadd = resDepartment.Name & " (" & invResult.AccPayInvoiceNo & ") Department Amount Inc Tax is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                warningexists = True
                                warningText &= AccountingLinkMain.txttoadd & vbCrLf
                            End If
                            If resDepartment.AmountExTax = "" Then
                                AccountingLinkMain.txttoadd = resDepartment.Name & " (" & invResult.AccPayInvoiceNo & ") Department Amount Ex Tax is empty"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                warningexists = True
                                warningText &= AccountingLinkMain.txttoadd & vbCrLf
                            End If

                            If warningexists = False Then
                                If AccountingLinkMain.V11 = False Then
                                    ' As with the V10 header totals, department amounts are made
                                    ' positive, and a non-numeric amount throws here.
                                    resDepartment.AmountExTax = CStr(Math.Abs(CDec(resDepartment.AmountExTax)))
                                    resDepartment.AmountIncTax = CStr(Math.Abs(CDec(resDepartment.AmountIncTax)))
                                End If

                                resDepartment.Description = resDepartment.Description.Replace(vbCrLf, " ")
                                ' CR-LF pairs and tabs both become spaces, and then the text is
                                ' escaped. The 254-character limit below is applied after
                                ' escaping, so it counts escaped characters.
                                resDepartment.Description = common.correctXML(resDepartment.Description.Replace(vbTab, " "))
                                'Add to Export button
                                lineItems.Add(resDepartment.AccountNo)

                                If resDepartment.Description.Length > 254 Then
                                    resDepartment.Description = resDepartment.Description.Substring(0, 254)
                                End If
                                qbXMLItemLine.ItemRef = New QBXMLListType
                                If AccountingLinkMain.QBHostInfo.CountryMode = "US" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then
                                    ' getQBItem receives the department's tax amount, inc minus
                                    ' ex, e.g. 115 - 100 = 15. Its result is a FullName for US and
                                    ' CA modes and a ListID for other modes.
                                    qbXMLItemLine.ItemRef.FullName = common.getQBItem(common.correctXML(resDepartment.TaxCode), "purchase", resDepartment.AmountIncTax - resDepartment.AmountExTax, True)
                                Else
                                    qbXMLItemLine.ItemRef.ListID = common.getQBItem(common.correctXML(resDepartment.TaxCode), "purchase", resDepartment.AmountIncTax - resDepartment.AmountExTax, False)
                                End If
                                qbXMLItemLine.Desc = resDepartment.Description
                                qbXMLItemLine.Quantity = "1"
                                ' The tax-inclusive amount is the cost only when CountryMode is
                                ' "US". The freight and restocking lines test Country instead.
                                If AccountingLinkMain.QBHostInfo.CountryMode = "US" Then
                                    qbXMLItemLine.Cost = resDepartment.AmountIncTax
                                Else
                                    qbXMLItemLine.Cost = resDepartment.AmountExTax
                                End If

                                ' Only the first tracking option that is on supplies the class:
                                ' the department name, then the department's Tracking value, then
                                ' the invoice Category. A value of "false" in any letter case, or
                                ' an empty value, means no class. Department tracking with an
                                ' empty department name falls through to the business-group test.
                                If AccountingLinkMain.cb_departmentTracking.Checked And Not String.IsNullOrEmpty(resDepartment.Name) Then
                                    If get_customerCategory(resDepartment.Name) Then
                                        qbXMLItemLine.ClassRef = New QBXMLListType
                                        qbXMLItemLine.ClassRef.FullName = common.correctXML(resDepartment.Name)
                                    End If
                                ElseIf AccountingLinkMain.cb_businessGroupTracking.Checked Then
                                    If Not String.IsNullOrEmpty(resDepartment.Tracking) AndAlso resDepartment.Tracking.ToLower <> "false" Then
                                        If get_customerCategory(resDepartment.Tracking) Then
                                            qbXMLItemLine.ClassRef = New QBXMLListType
                                            qbXMLItemLine.ClassRef.FullName = common.correctXML(resDepartment.Tracking)
                                        End If
                                    End If
                                ElseIf AccountingLinkMain.cb_categoryTracking.Checked Then
                                    If Not String.IsNullOrEmpty(invResult.Category) AndAlso invResult.Category.ToLower <> "false" Then
                                        If get_customerCategory(invResult.Category) Then
                                            qbXMLItemLine.ClassRef = New QBXMLListType
                                            qbXMLItemLine.ClassRef.FullName = common.correctXML(invResult.Category)
                                        End If
                                    End If
                                End If
                                ' Every department line posts to its own account from talreVo,
                                ' overriding the item's account.
                                qbXMLItemLine.OverrideItemAccountRef = New QBXMLListType
                                qbXMLItemLine.OverrideItemAccountRef.FullName = common.correctXML(resDepartment.AccountNo)
                                qbXMLReceipt.ItemLineAdd.Add(qbXMLItemLine)
                            End If
                        Next
                        'Process CIS Payment flag
                        'Add in CISTaxBreakdown
                        'This is the QB equivalent of Junk IN
                        If AccountingLinkMain.talreVoVersion.Country = "United Kingdom" And invResult.hasCIS Then
                            If AccountingLinkMain.QBHostInfo.ItemCIS.Name = "" Then
                                AccountingLinkMain.txttoadd = invoiceType & " (" & invResult.AccPayInvoiceNo & ") CIS Item has not being setup"
                                common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                warningexists = True
                                warningText &= AccountingLinkMain.txttoadd & vbCrLf
                            End If
                        End If

                        ' This invalid row is the same as the header-validation row, except that
                        ' its text says "Validation error".
                        If warningexists = True Then
                            'There are no valid Supplier or Contractor Invoices that we will need to mark as exported.
                            AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoiceType, "Invalid " & invoiceType & " - Validation error" & vbCrLf & warningText.TrimEnd, False, False, invResult.AccPayInvoiceNo, supplierInvoiceNameValues)
                            AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                            AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                            AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink
                            common.writeLogToTalreVo(invResult.AccPayInvoiceNo, "Invalid " & invoiceType, "Downloaded", AppLogEnum.Failed_Result, "")
                        Else

                            If AccountingLinkMain.talreVoVersion.Country = "United Kingdom" And invResult.hasCIS Then
                                ' Each CIS breakdown entry becomes a negative line. Its cost is
                                ' rounded to 2 places away from zero, e.g. an ex-tax amount of
                                ' 123.455 becomes -123.46. The tax amount passed to getQBItem is
                                ' the entry's own TaxAmount.
                                If invResult.CISTaxBreakdown.Count > 0 Then
                                    For Each result As CISTaxBreakdown In invResult.CISTaxBreakdown
                                        Dim qbXMLItemLine As New QBXMLItemLine
                                        qbXMLItemLine.ItemRef = New QBXMLListType
                                        If AccountingLinkMain.QBHostInfo.CountryMode = "US" Or AccountingLinkMain.QBHostInfo.CountryMode = "CA" Then
                                            qbXMLItemLine.ItemRef.FullName = common.getQBItem(common.correctXML(result.TaxCode), "purchase", result.TaxAmount, True)
                                        Else
                                            qbXMLItemLine.ItemRef.ListID = common.getQBItem(common.correctXML(result.TaxCode), "purchase", result.TaxAmount, False)
                                        End If
                                        qbXMLItemLine.Desc = "CIS Payment"
                                        qbXMLItemLine.Quantity = "1"
                                        Dim countrycalc As Double = 0
                                        If AccountingLinkMain.QBHostInfo.Country = "US" Then
                                            countrycalc = result.AmountIncTax * -1
                                        Else
                                            countrycalc = result.AmountExTax * -1
                                        End If
                                        qbXMLItemLine.Cost = Math.Round(countrycalc, 2, MidpointRounding.AwayFromZero)

                                        ' Whichever tracking option is on, the class name is
                                        ' "CIS", and it is attached only if get_customerCategory
                                        ' accepts it. With no tracking option on, there is no
                                        ' class.
                                        If AccountingLinkMain.cb_departmentTracking.Checked Then
                                            If get_customerCategory("CIS") Then
                                                qbXMLItemLine.ClassRef = New QBXMLListType
                                                qbXMLItemLine.ClassRef.FullName = "CIS"
                                            End If
                                        ElseIf AccountingLinkMain.cb_businessGroupTracking.Checked Then
                                            If get_customerCategory("CIS") Then
                                                qbXMLItemLine.ClassRef = New QBXMLListType
                                                qbXMLItemLine.ClassRef.FullName = "CIS"
                                            End If
                                        ElseIf AccountingLinkMain.cb_categoryTracking.Checked Then
                                            If get_customerCategory("CIS") Then
                                                qbXMLItemLine.ClassRef = New QBXMLListType
                                                qbXMLItemLine.ClassRef.FullName = "CIS"
                                            End If
                                        End If
                                        qbXMLItemLine.OverrideItemAccountRef = New QBXMLListType
                                        ' Every CIS line posts to the invoice's CISAccount. The
                                        ' earlier header check ensures it is not empty.
                                        qbXMLItemLine.OverrideItemAccountRef.FullName = common.correctXML(invResult.CISAccount)
                                        qbXMLReceipt.ItemLineAdd.Add(qbXMLItemLine)
                                    Next
                                End If
                            End If

                            ' A zero-total invoice produces no bill and no grid row. Outside test
                            ' mode it is flagged in talreVo, and in test mode it is only noted.
                            ' Either way it is taken off the loaded count shown on the supplier or
                            ' contractor invoice label.
                            If invResult.AmountIncTax = 0 Then
                                'Customer Invoice is $0
                                'WILL FLAG AS DOWNLOADED AND TALREVO.
                                If AccountingLinkMain.cb_testmode.Checked = False Then
                                    ' Outside test mode, the zero-value invoice is flagged back to
                                    ' talreVo through the version-specific flag call. Any warning
                                    ' returned under "Warning" is added to the talreVo message.
                                    talreVoWarningMessage &= " $0 amount not allowed." & vbCrLf
                                    Dim flagStatus As New Specialized.NameValueCollection
                                    If AccountingLinkMain.V11 Then
                                        ' v11Flag is given the invoice type with "s" added (credits
                                        ' flag as invoices), and v10Flag the type with its spaces
                                        ' removed.
                                        flagStatus = v11Flag(invoiceType.Replace("Credit", "Invoice") & "s", invResult.AccPayReceiptID)
                                    Else
                                        flagStatus = v10Flag(invoiceType.Replace(" ", ""), invResult.AccPayReceiptID, Nothing)
                                    End If
                                    If flagStatus("Warning") <> "" Then talreVoWarningMessage &= flagStatus("Warning") & vbCrLf
                                Else
                                    talreVoWarningMessage &= invoiceType & " has a $0 amount.  Test Mode Enabled - NOT flagged in talreVo." & vbCrLf
                                End If

                                ' Any Type without "Supplier" lowers the contractor count, and the
                                ' label shows the new value.
                                If invResult.Type.Contains("Supplier") Then
                                    AccountingLinkMain.xml_supinv_count -= 1
                                    AccountingLinkMain.lbl_supinv_loaded.Text = AccountingLinkMain.xml_supinv_count
                                Else
                                    AccountingLinkMain.xml_coninv_count -= 1
                                    AccountingLinkMain.lbl_coninv_loaded.Text = AccountingLinkMain.xml_coninv_count
                                End If

                            Else
                                'Freight and RestockingFee buttons need to be moved into this routine, but since the design is always changing.
                                Dim warningFound As String = ""
                                ' An exception while building the summary is swallowed. The row
                                ' then shows whatever text had been gathered up to that point.
                                Try
                                    ' Fields appear in the order set on the options tab. For each
                                    ' position from 1 to 9, every NumericUpDown with that value is
                                    ' found, and its CheckBox (the same name with nud_ changed to
                                    ' cb_) decides whether the field is shown. For example, date
                                    ' set to 1 and clientName set to 2 give the issue date first,
                                    ' then the name. Two spinners with the same value both add
                                    ' text, in control order. Values outside 1 to 9 never appear.
                                    For i As Integer = 1 To 9
                                        For Each ctrl As Control In viewDataTabOptions.Controls
                                            If TypeOf ctrl Is NumericUpDown Then
                                                Dim num As NumericUpDown = DirectCast(ctrl, NumericUpDown)
                                                If num.Value = i Then
                                                    For Each check As Control In viewDataTabOptions.Controls
                                                        If TypeOf check Is CheckBox Then
                                                            Dim cb As CheckBox = DirectCast(check, CheckBox)
                                                            If cb.Name = num.Name.Replace("nud_", "cb_") Then
                                                                If cb.Checked = True Then
                                                                    ' The field key is the checkbox name with the
                                                                    ' cb_supinvoice_ prefix removed. A name that matches
                                                                    ' no Case adds nothing.
                                                                    Select Case cb.Name.Replace("cb_supinvoice_", "")
                                                                        Case "clientName"
                                                                            'Create AccPayContactName
                                                                            warningFound &= common.decodeXML(invResult.AccPayContactName, False) & " "
                                                                        Case "supplierNumber"
                                                                            warningFound &= invoiceType & " Number: " & invResult.AccPayInvoiceNo & " "
                                                                        Case "PONumber"
                                                                            'Create OrderNo
                                                                            warningFound &= "PO Number: " & common.decodeXML(invResult.OrderNo, False) & " "
                                                                        Case "totalInc"
                                                                            'Create AmountIncTax
                                                                            warningFound &= "Total (Inc Tax): $" & invResult.AmountIncTax & " "
                                                                            ' Freight is added only for Supplier types with a
                                                                            ' non-Nothing freight amount. VB's And evaluates
                                                                            ' both sides.
                                                                            If Not invResult.FreightAmountIncTax Is Nothing And invResult.Type.Contains("Supplier") Then
                                                                                warningFound &= "Freight (Inc Tax): $" & invResult.FreightAmountIncTax & " "
                                                                            End If
                                                                        Case "totalEx"
                                                                            'Create AmountExTax
                                                                            warningFound &= "Total (Ex Tax): $" & invResult.AmountExTax & " "
                                                                            If Not invResult.FreightAmountIncTax Is Nothing And invResult.Type.Contains("Supplier") Then
                                                                                warningFound &= "Freight (Ex Tax): $" & invResult.FreightAmountExTax & " "
                                                                            End If
                                                                        Case "date"
                                                                            'Create DueDate
                                                                            warningFound &= "Issue Date: " & invResult.DateIssued & " "
                                                                        Case "currency"
                                                                            ' The currency appears only when the multiple
                                                                            ' currencies option is on, even when its checkbox is
                                                                            ' ticked.
                                                                            If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                                                                warningFound &= "Currency: " & invResult.Currency & " "
                                                                            End If
                                                                        Case "category"
                                                                            If invResult.Category <> "" Then warningFound &= "Category: " & common.decodeXML(invResult.Category, False) & " "
                                                                    End Select
                                                                End If
                                                            End If
                                                        End If
                                                    Next
                                                End If
                                            End If
                                        Next
                                    Next
                                Catch ex As Exception

                                End Try
                                ' Only valid invoices with a non-zero total get the "XML" entry,
                                ' holding the BillAdd request made from qbXMLReceipt.
                                supplierInvoiceNameValues.Add("XML", common.generateQBXML(qbXMLReceipt, "BillAdd"))
                                ' Valid rows carry more cells than invalid ones: "G", the
                                ' department account list, the bill object and the invoice result
                                ' itself.
                                AccountingLinkMain.dgv_view_data.Rows.Add(invoiceType, warningFound, True, False, invResult.AccPayInvoiceNo, supplierInvoiceNameValues, "G", lineItems, qbXMLReceipt, invResult)

                                ' The supplier or contractor is fetched only in V11, only with the
                                ' load-dependents option on, and only if its ID is not already in
                                ' the matching ID list. An ID is added only after a lookup
                                ' succeeds, so a failed lookup is tried again on that contact's
                                ' next invoice.
                                If AccountingLinkMain.V11 And AccountingLinkMain.cb_load_dependents.Checked Then
                                    If (AccountingLinkMain.supplierIDs.Contains(invResult.AccPayContactID) = False And invResult.Type.Contains("Supplier")) Or (AccountingLinkMain.contractorIDs.Contains(invResult.AccPayContactID) = False And invResult.Type.Contains("Contractor")) Then

                                        'Load the Supplier/Contractor dependents if not loaded first.
                                        Dim supplierList As IList(Of ExtraList) = New List(Of ExtraList)
                                        Dim listItem As New ExtraList

                                        ' The request sends CompanyID with an empty value, and
                                        ' AccPayContactID in the same SUP/CON form used for
                                        ' ContactID above.
                                        listItem.key = "CompanyID"
                                        listItem.value = ""
                                        listItem.type = "Integer"
                                        supplierList.Add(listItem)

                                        listItem = New ExtraList
                                        listItem.key = "AccPayContactID"
                                        listItem.value = If(invResult.Type.Contains("Supplier"), "SUP", "CON") & invResult.AccPayContactID
                                        listItem.type = "String"
                                        supplierList.Add(listItem)

                                        ' Retrieves the contact record for this invoice's contact
                                        ' through the AccPayContactRetrieve request. An empty
                                        ' response skips the rest of this block without logging.
                                        Dim contactDependentData As String = common.getsimPROResponse(Nothing, False, "", "AccPayContactRetrieve", supplierList, False, False, False)

                                        'Try and load the result into the SupplierResult list.
                                        'We are only every interested in the first value.
                                        Dim supplierResults As IList(Of AccPayResult) = New List(Of AccPayResult)()
                                        If contactDependentData <> "" Then
                                            Dim supplierJsonObject As JObject = Nothing
                                            ' JObject.Parse has no Try around it here, so a
                                            ' non-JSON response throws out of the method.
                                            supplierJsonObject = JObject.Parse(contactDependentData)
                                            'Setup the NullValueHandling so that the deserialization does not fail.
                                            Try
                                                ' If the first grandchild of "result" has values,
                                                ' "result" is read as a list of contacts. Otherwise
                                                ' the whole of "result" is read as one contact. A
                                                ' failure while deserialising is swallowed, which
                                                ' keeps any contacts already added.
                                                If supplierJsonObject("result").First.First.HasValues Then
                                                    Dim results = supplierJsonObject("result").Children
                                                    For Each resultItem In results
                                                        Dim eventSettings As New JsonSerializerSettings()
                                                        eventSettings.NullValueHandling = NullValueHandling.Ignore
                                                        Dim supplier As AccPayResult = JsonConvert.DeserializeObject(Of AccPayResult)(resultItem.ToString, eventSettings)
                                                        supplier.json = resultItem.ToString
                                                        supplierResults.Add(supplier)
                                                    Next
                                                Else
                                                    Dim eventSettings As New JsonSerializerSettings()
                                                    eventSettings.NullValueHandling = NullValueHandling.Ignore
                                                    Dim supplier As AccPayResult = JsonConvert.DeserializeObject(Of AccPayResult)(supplierJsonObject("result").ToString, eventSettings)
                                                    supplier.json = supplierJsonObject("result").ToString
                                                    supplierResults.Add(supplier)
                                                End If
                                            Catch ex As Exception
                                            End Try
                                            ' When parseError finds an error in the response, a
                                            ' warning is logged and the contact is not added to
                                            ' the ID lists.
                                            If common.parseError(contactDependentData, False) Then
                                                'Something has gone wrong, we could not load the Supplier data from talreVo.
                                                AccountingLinkMain.txttoadd = "Dependent: " & invResult.Type & " with ID of " & invResult.AccPayContactID & " not found."
                                                common.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result, "")
                                            Else
                                                'Now remove Supplier if Contactors are loaded and vice versa.
                                                Dim counter2 As Integer = 0
                                                If invResult.Type.Contains("Supplier") Then
                                                    ' Removing from the end backwards keeps RemoveAt
                                                    ' from shifting items that have not yet been
                                                    ' checked. Only contacts whose Type exactly matches
                                                    ' the invoice side are kept.
                                                    For counter2 = supplierResults.Count - 1 To 0 Step -1
                                                        If Not supplierResults(counter2).Type = "Supplier" Then
                                                            supplierResults.RemoveAt(counter2)
                                                        End If
                                                    Next
                                                Else
                                                    For counter2 = supplierResults.Count - 1 To 0 Step -1
                                                        If Not supplierResults(counter2).Type = "Contractor" Then
                                                            supplierResults.RemoveAt(counter2)
                                                        End If
                                                    Next
                                                End If

                                                ' The overall total and the side-specific count both
                                                ' go up by the number of contacts kept, which may be
                                                ' zero.
                                                datatotalcount += supplierResults.Count
                                                If invResult.Type.Contains("Supplier") Then
                                                    AccountingLinkMain.xml_supplier_count += supplierResults.Count
                                                    AccountingLinkMain.supplierIDs.Add(invResult.AccPayContactID)
                                                Else
                                                    AccountingLinkMain.xml_contractor_count += supplierResults.Count
                                                    AccountingLinkMain.contractorIDs.Add(invResult.AccPayContactID)
                                                End If
                                                ' process_suppliers_v11 runs with both the supplier
                                                ' and contractor checkboxes forced on, and their
                                                ' earlier states are put back afterwards. If that
                                                ' call throws, the restoring lines do not run and
                                                ' both stay checked.
                                                Dim tempContractors As Boolean = AccountingLinkMain.cb_contractors.Checked
                                                Dim tempSuppliers As Boolean = AccountingLinkMain.cb_suppliers.Checked
                                                AccountingLinkMain.cb_contractors.Checked = True
                                                AccountingLinkMain.cb_suppliers.Checked = True

                                                process_suppliers_v11(supplierResults)

                                                AccountingLinkMain.cb_contractors.Checked = tempContractors
                                                AccountingLinkMain.cb_suppliers.Checked = tempSuppliers

                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            ' Reached by every invoice that passes all validation, including
                            ' zero-value ones that got no grid row. Each of them is logged as
                            ' downloaded and advances the progress label with its batch position.
                            common.writeLogToTalreVo(invResult.AccPayInvoiceNo, invoiceType, "Downloaded", AppLogEnum.Success_Result, "")
                            update_label(True, counter)
                            ' All warnings gathered for this invoice go to talreVo as one log
                            ' entry.
                            If talreVoWarningMessage <> "" Then common.writeLogToTalreVo("", invoiceType, talreVoWarningMessage.TrimEnd({CChar(vbCr)}), AppLogEnum.Failed_Result, "")
                        End If
                    End If
                End If
            Next
        End If
    End Sub

#End Region
End Class
