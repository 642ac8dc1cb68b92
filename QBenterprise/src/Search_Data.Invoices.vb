' Turns downloaded invoice and credit records into QuickBooks qbXML InvoiceAdd or CreditMemoAdd
' requests and lists each one as a row in the AccountingLinkMain view-data grid. Each record
' passes through two validation passes. The first checks the header fields, and the second checks
' the department lines while the request is being built. A failure in either pass produces a pink
' "Invalid" row instead of a request. Zero-total documents are flagged back to the source instead
' of being listed. When the option is on, the billing client of each valid invoice is fetched once
' and passed to process_client_v11. The code reads and updates shared state on AccountingLinkMain:
' option checkboxes, counters, the progress bar, invoiceIDs, clientIDs and txttoadd.
Imports Interop.QBXMLRP2
Imports Microsoft.Win32
Imports INIFileParser
Imports System.Xml
Imports System.Security.Cryptography
Imports System.Globalization
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class Search_Data
    Inherits Form

    ''' <summary>
    ''' Handles each record in order, one at a time. Per-record lists and the warning text are
    ''' rebuilt on every pass, while the counters and ID lists on AccountingLinkMain build up across
    ''' the whole run. Every record ends in exactly one outcome: an invalid row, a zero-amount flag,
    ''' or a valid row.
    ''' </summary>
    Public Sub process_client_invoices_v11(invoiceData As IList(Of InvoiceResult))
        If AccountingLinkMain.debug = True Then common.write_debug("Start Process Invoices")
        Dim index As Integer = 0
        Dim warning As String = ""

        ' An empty list does nothing, so no rows are added and no labels are updated.
        If invoiceData.Count > 0 Then
            For Each result As InvoiceResult In invoiceData

                ' The index is 1-based and counts every record, including invalid ones. It is
                ' passed to update_label for records that pass validation.
                index += 1
                Dim view_data_NVC As New Specialized.NameValueCollection
                ' Warnings build up per record from the date, address, truncation and zero-amount
                ' steps below.
                warning = ""
                Dim invoicetype As String = result.Type
                ' accountNumbers collects the distinct department account numbers for this record
                ' and is stored on the grid row. customerCategories only caches category lookups
                ' within this one record.
                Dim accountNumbers As New ArrayList()
                Dim taxCodes As New ArrayList()
                Dim customerCategories As New ArrayList
                Dim Departments As New ArrayList()
                ' In non-V11 mode every record starts as "Invoice". It can be turned into a credit
                ' later, line by line, when a department description contains "Credit of Invoice".
                If AccountingLinkMain.V11 = False Then invoicetype = "Invoice" : result.Type = "Invoice"
                ' Strips every match of the shared RegexObj pattern from the contact ID. The
                ' cleaned ID is used in the CLI-prefixed ContactID below and as the key for
                ' loading dependents.
                result.AccRecContactID = RegexObj.Replace(result.AccRecContactID, "")

                ' view_data_NVC travels with the grid row. Invalid rows get only these four
                ' entries, while valid rows also get the XML, date, amounts and type.
                view_data_NVC.Add("JSON", result.json)
                view_data_NVC.Add("Name", result.AccRecContactName)
                view_data_NVC.Add("RecordNumber", result.AccRecInvoiceNo)
                view_data_NVC.Add("ContactID", "CLI" & result.AccRecContactID)

                Dim ContainsError As Boolean = False
                Dim errDesc As String = ""
                ' The four required-field checks run independently, so every missing field is
                ' reported. For example, an empty DateIssued and an empty PaymentTerm add two
                ' lines to errDesc. AccountingLinkMain.txttoadd is overwritten by each message.
                If result.AccRecInvoiceNo = "" Then
                    AccountingLinkMain.txttoadd = invoicetype & " (" & result.AccRecInvoiceNo & ") Invoice Number is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                    ContainsError = True
                    errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                End If
                If result.DateIssued = "" Then
                    AccountingLinkMain.txttoadd = invoicetype & " (" & result.AccRecInvoiceNo & ") Date Issued is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                    ContainsError = True
                    errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                End If
                If result.PaymentTerm = "" Then
                    AccountingLinkMain.txttoadd = invoicetype & " (" & result.AccRecInvoiceNo & ") Payment Days is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                    ContainsError = True
                    errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                End If
                If result.PaymentTermType = "" Then
                    AccountingLinkMain.txttoadd = invoicetype & " (" & result.AccRecInvoiceNo & ") Payment Terms Type is empty"
                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                    ContainsError = True
                    errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                End If

                ' Header category validation only runs when department tracking is on. An empty
                ' category is accepted without any lookup.
                If AccountingLinkMain.cb_departmentTracking.Checked = True Then
                    If Not String.IsNullOrEmpty(result.Category) Then
                        ' The category name must be 15 characters or less. A 16-character name is
                        ' rejected here and never looked up.
                        If result.Category.Length > 15 Then
                            AccountingLinkMain.txttoadd = invoicetype & " (" & result.AccRecInvoiceNo & ") Category [Cost Centre] '" & result.Category & "' name is greater than 15 characters.  Must be 15 characters or less."
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                            ContainsError = True
                            errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                        Else
                            ' Skips the lookup if this category was already confirmed for this
                            ' record. A category that fails the lookup is not cached, so every
                            ' failure is reported.
                            If customerCategories.Contains(result.Category) = False Then
                                If get_customerCategory(result.Category) Then
                                    customerCategories.Add(result.Category)
                                Else
                                    AccountingLinkMain.txttoadd = invoicetype & " (" & result.AccRecInvoiceNo & ") Category [Cost Centre] '" & result.Category & "' not found in MYOB"
                                    common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                                    ContainsError = True
                                    errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                                End If
                            End If
                        End If
                    End If
                End If

                ' An invalid record still gets a grid row with the "E" marker and False in its
                ' third column. That third cell is locked and the fourth stays editable, and the
                ' description cell turns pink.
                If ContainsError = True Then
                    AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoicetype, "Invalid " & invoicetype & " - Validation Error" & vbNewLine & errDesc.TrimEnd, False, False, result.AccRecInvoiceNo, view_data_NVC, "E")
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                    AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink  'Error
                    ' Logs the rejection against the invoice number so the failed download is
                    ' recorded as well as the validation messages.
                    common.writeLogToTalreVo(result.AccRecInvoiceNo, "Invalid " & invoicetype, "Downloaded", AppLogEnum.Failed_Result)
                Else
                    ' In non-V11 mode the header totals are rebuilt from the department lines
                    ' further down, so they are zeroed first. V11 records keep the totals they
                    ' arrived with.
                    If AccountingLinkMain.V11 = False Then

                        result.AmountExTax = 0
                        result.AmountIncTax = 0
                    End If
                    ' The invoice number is recorded once the header checks pass. This happens
                    ' even if the department checks or the zero-amount rule later stop the record
                    ' from getting a request.
                    AccountingLinkMain.invoiceIDs.Add(result.AccRecInvoiceNo)
                    Dim date_newvalue As New Specialized.NameValueCollection
                    'Issued
                    date_newvalue = formatDate(result.DateIssued)
                    result.DateIssued = date_newvalue("newValue")
                    If date_newvalue("warning") <> "" Then warning = warning & date_newvalue("warning") & vbNewLine
                    'Due
                    Dim date_newvalueDue As New Specialized.NameValueCollection
                    date_newvalueDue = formatDate(result.DateDue)
                    result.DateDue = date_newvalueDue("newValue")
                    If date_newvalueDue("warning") <> "" Then warning = warning & date_newvalueDue("warning") & vbNewLine
                    'client address
                    Dim clientaddress_NVC As New Specialized.NameValueCollection
                    ' myobAddressFormat splits a raw address into Address1 to Address3 plus a
                    ' warning. The mailing address feeds BillAddress and the home address feeds
                    ' ShipAddress.
                    clientaddress_NVC = myobAddressFormat(result.MailAddress, "Mailing")
                    If clientaddress_NVC("warning") <> "" Then warning = warning & clientaddress_NVC("warning")
                    'site address
                    Dim siteaddress_NVC As New Specialized.NameValueCollection
                    siteaddress_NVC = myobAddressFormat(result.HomeAddress, "Site")
                    If siteaddress_NVC("warning") <> "" Then warning = warning & siteaddress_NVC("warning")


                    Dim TermsData As New Specialized.NameValueCollection
                    TermsData = getPaymentTerms(result.PaymentTerm, result.PaymentTermType)
                    Dim myobinvoice As New QBXMLInvoice

                    ' The accounts-receivable account is sent only when that option is ticked.
                    ' Otherwise no ARAccountRef is set.
                    If AccountingLinkMain.cb_accounts_receivable.Checked = True Then

                        myobinvoice.ARAccountRef = New QBXMLListType
                        myobinvoice.ARAccountRef.FullName = common.correctXML(AccountingLinkMain.txt_accounts_receivable.Text)
                    End If
                    myobinvoice.CustomerRef = New QBXMLListType
                    myobinvoice.CustomerRef.FullName = common.correctXML(result.AccRecContactName)
                    ' The header class is set from the category when category tracking is on. If
                    ' the lookup fails, ClassRef is simply left out, because the header error
                    ' check above only runs under department tracking.
                    If AccountingLinkMain.cb_categoryTracking.Checked = True And result.Category <> "" Then
                        If get_customerCategory(result.Category) Then
                            myobinvoice.ClassRef = New QBXMLListType
                            myobinvoice.ClassRef.FullName = common.correctXML(result.Category)
                        End If
                    End If

                    myobinvoice.TxnDate = result.DateIssued
                    myobinvoice.RefNumber = result.AccRecInvoiceNo
                    myobinvoice.BillAddress = New QBXMLAddress
                    Dim ignoreLine1 As Boolean = True
                    ' qbXML address lines are cut to 41 characters. For example, a 50-character
                    ' line keeps its first 41 characters, and the cut text is added to the
                    ' warning.
                    If clientaddress_NVC("Address1").Length > 41 Then
                        clientaddress_NVC("Address1") = clientaddress_NVC("Address1").Substring(0, 41)
                        warning = warning & "Client Mail Address Line 1 truncated to " & clientaddress_NVC("Address1")
                    End If
                    If clientaddress_NVC("Address2").Length > 41 Then
                        clientaddress_NVC("Address2") = clientaddress_NVC("Address2").Substring(0, 41)
                        warning = warning & "Client Mail Address Line 2 truncated to " & clientaddress_NVC("Address2")
                    End If
                    If ignoreLine1 = False Then
                        If clientaddress_NVC("Address3").Length > 41 Then
                            clientaddress_NVC("Address3") = clientaddress_NVC("Address3").Substring(0, 41)
                            warning = warning & "Client Mail Address Line 3 truncated to " & clientaddress_NVC("Address3")
                        End If
                    End If
                    myobinvoice.BillAddress.Addr1 = If(ignoreLine1, common.correctXML(result.AccRecContactName), clientaddress_NVC("Address1"))
                    myobinvoice.BillAddress.Addr2 = If(ignoreLine1, clientaddress_NVC("Address1"), clientaddress_NVC("Address2"))
                    myobinvoice.BillAddress.Addr3 = If(ignoreLine1, clientaddress_NVC("Address2"), clientaddress_NVC("Address3"))
                    myobinvoice.BillAddress.City = common.correctXML(result.MailSuburb)
                    ' Hosts reporting a qbXML version above 3 receive the state in State. Older
                    ' hosts get the same text in County instead.
                    If AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion > 3 Then
                        myobinvoice.BillAddress.State = common.correctXML(result.MailState)
                    Else
                        myobinvoice.BillAddress.County = common.correctXML(result.MailState)
                    End If
                    myobinvoice.BillAddress.PostalCode = common.correctXML(result.MailPostcode)
                    myobinvoice.BillAddress.Country = common.correctXML(result.MailCountry)

                    ' Builds the ship-to address from the site (home) address, using the same
                    ' shift and 41-character limit as the bill-to address.
                    myobinvoice.ShipAddress = New QBXMLAddress
                    ignoreLine1 = True
                    If siteaddress_NVC("Address1").Length > 41 Then
                        siteaddress_NVC("Address1") = siteaddress_NVC("Address1").Substring(0, 41)
                        warning = warning & "Client Mail Address Line 1 truncated to " & siteaddress_NVC("Address1")
                    End If
                    If siteaddress_NVC("Address2").Length > 41 Then
                        siteaddress_NVC("Address2") = siteaddress_NVC("Address2").Substring(0, 41)
                        warning = warning & "Client Mail Address Line 2 truncated to " & siteaddress_NVC("Address2")
                    End If
                    If ignoreLine1 = False Then
                        If siteaddress_NVC("Address3").Length > 41 Then
                            siteaddress_NVC("Address3") = siteaddress_NVC("Address3").Substring(0, 41)
                            warning = warning & "Client Mail Address Line 3 truncated to " & siteaddress_NVC("Address3")
                        End If
                    End If
                    myobinvoice.ShipAddress.Addr1 = If(ignoreLine1, common.correctXML(result.AccRecContactName), siteaddress_NVC("Address1"))
                    myobinvoice.ShipAddress.Addr2 = If(ignoreLine1, siteaddress_NVC("Address1"), siteaddress_NVC("Address2"))
                    myobinvoice.ShipAddress.Addr3 = If(ignoreLine1, siteaddress_NVC("Address2"), siteaddress_NVC("Address3"))
                    myobinvoice.ShipAddress.City = common.correctXML(result.HomeSuburb)
                    If AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion > 3 Then
                        myobinvoice.ShipAddress.State = common.correctXML(result.HomeState)
                    Else
                        myobinvoice.ShipAddress.County = common.correctXML(result.HomeState)
                    End If
                    myobinvoice.ShipAddress.PostalCode = common.correctXML(result.HomePostcode)
                    myobinvoice.ShipAddress.Country = common.correctXML(result.HomeCountry)

                    If AccountingLinkMain.V11 = True Then
                        ' A comma in the V11 job number marks more than one job, for example
                        ' "101,102". The PO number then becomes "Consolidated Invoice" instead of
                        ' the order number.
                        If result.JobNo.Contains(",") Then

                            result.OrderNo = "Consolidated Invoice"

                        End If

                    End If

                    myobinvoice.PONumber = common.correctXML(result.OrderNo)

                    Dim TermRef_Name As String = ""
                    ' get_terms maps the payment days and type to a terms name. When it returns
                    ' empty, TermsRef is still created but with an empty FullName.
                    Dim terms = get_terms(result.PaymentTerm, result.PaymentTermType)
                    If terms <> "" Then TermRef_Name = terms

                    myobinvoice.TermsRef = New QBXMLListType
                    myobinvoice.TermsRef.FullName = TermRef_Name

                    ' The exchange rate is sent only when the multi-currency option is ticked and
                    ' the connected company file reports multi-currency support.
                    If AccountingLinkMain.cb_multiple_currencies.Checked = True And AccountingLinkMain.QBHostInfo.SupportsMultiCurrency = True Then
                        myobinvoice.ExchangeRate = result.ExchangeRate
                    End If

                    ' Starts the second validation pass over the department lines. Its result
                    ' alone decides whether this record becomes an invalid row at the end of the
                    ' loop.
                    ContainsError = False
                    errDesc = ""

                    ' Each department line is validated and, if it has a non-zero inc-tax amount,
                    ' turned into one invoice or credit memo line.
                    For Each value As InvoiceDepartmentResult In result.Departments
                        If value.AccountNo = "" Then
                            AccountingLinkMain.txttoadd = value.CostCentreName & " (" & result.AccRecInvoiceNo & ") Department Account Number is empty"
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                            ContainsError = True
                            errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                        End If
                        ' Outside US mode, tax codes must be at most 3 characters. For example,
                        ' "GST" passes and "GSTX" is rejected.
                        If AccountingLinkMain.QBHostInfo.CountryMode <> "US" And value.TaxCode.Length >= 4 Then
                            AccountingLinkMain.txttoadd = value.CostCentreName & " (" & result.AccRecInvoiceNo & ") Tax Code (" & value.TaxCode & ") is too long.  QuickBooks only accepts 3 character Tax Codes"
                            common.writeLogToTalreVo("", "Validation Error", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                            ContainsError = True
                            errDesc = errDesc & AccountingLinkMain.txttoadd & vbNewLine
                        End If

                        ' Collects each distinct account number once, even when it is empty or its
                        ' line has a zero amount.
                        If accountNumbers.Contains(value.AccountNo) = False Then
                            accountNumbers.Add(value.AccountNo)
                        End If

                        Dim linesubamount As Double
                        ' The tax portion is inc-tax minus ex-tax. For example, "110" and "100"
                        ' give 10. Any conversion error is swallowed and this statement then
                        ' assigns nothing.
                        Try
                            linesubamount = (Convert.ToDouble(value.AmountIncTax) - Convert.ToDouble(value.AmountExTax)).ToString
                        Catch ex As Exception

                        End Try

                        ' Builds the line text as Description [CostCentre - Name], with the
                        ' section put in front when present. For example, "Labour [S1 - Electrical
                        ' - Job 5]".
                        If value.Section = "" Then
                            value.InvoiceDescription = value.Description & " [" & value.CostCentreName & " - " & value.Name & "]"
                        Else
                            value.InvoiceDescription = value.Description & " [" & value.Section & " - " & value.CostCentreName & " - " & value.Name & "]"
                        End If

                        ' Lines whose inc-tax amount is empty or exactly "0" are skipped. They add
                        ' no qbXML line and, in non-V11 mode, add nothing to the totals.
                        If value.AmountIncTax <> "" And value.AmountIncTax <> "0" Then
                            Dim numberinfo As NumberFormatInfo = New NumberFormatInfo
                            numberinfo.NumberDecimalDigits = 2
                            numberinfo.NumberDecimalSeparator = "."
                            value.GSTAmount = Convert.ToDouble(value.AmountIncTax) - Convert.ToDouble(value.AmountExTax)

                            Dim myobinvoiceline As New QBXMLInvoiceLine
                            ' How items and tax are chosen depends on the country mode. US mode
                            ' uses a fixed sales item by name and marks each line TAX or NON. UK
                            ' mode uses a fixed item by ListID plus the line's own tax code. Every
                            ' other mode picks the item from the tax code and tax amount.
                            If AccountingLinkMain.QBHostInfo.CountryMode = "US" Then
                                myobinvoiceline.ItemRef = New QBXMLListType
                                myobinvoiceline.ItemRef.FullName = common.getQBItem(0, "sales", 1, True)
                                ' In US mode any non-zero tax, such as 10, sets the document's
                                ' sales-tax item to this line's tax code and marks the line TAX. A
                                ' zero tax marks the line NON.
                                If linesubamount <> 0 Then
                                    myobinvoice.ItemSalesTaxRef = New QBXMLListType
                                    myobinvoice.ItemSalesTaxRef.FullName = value.TaxCode
                                    myobinvoiceline.SalesTaxCodeRef = New QBXMLListType
                                    myobinvoiceline.SalesTaxCodeRef.FullName = "TAX"
                                Else
                                    myobinvoiceline.SalesTaxCodeRef = New QBXMLListType
                                    myobinvoiceline.SalesTaxCodeRef.FullName = "NON"
                                End If
                            ElseIf AccountingLinkMain.QBHostInfo.CountryMode = "UK" Then
                                myobinvoiceline.ItemRef = New QBXMLListType
                                myobinvoiceline.ItemRef.ListID = common.getQBItem(0, "sales", 1, False)
                                myobinvoiceline.SalesTaxCodeRef = New QBXMLListType
                                myobinvoiceline.SalesTaxCodeRef.FullName = value.TaxCode
                            Else
                                myobinvoiceline.ItemRef = New QBXMLListType
                                myobinvoiceline.ItemRef.ListID = common.getQBItem(value.TaxCode, "sales", linesubamount, False)
                            End If
                            myobinvoiceline.Desc = value.InvoiceDescription

                            ' The line rate is the ex-tax amount. For credits this is made
                            ' positive below.
                            myobinvoiceline.Rate = Convert.ToDouble(value.AmountExTax)

                            ' Department tracking takes priority over business-group tracking for
                            ' the line class. In both cases ClassRef is set only when
                            ' get_customerCategory confirms the name.
                            If AccountingLinkMain.cb_departmentTracking.Checked = True And value.CostCentreName <> "" Then
                                If get_customerCategory(value.CostCentreName) Then
                                    myobinvoiceline.ClassRef = New QBXMLListType
                                    myobinvoiceline.ClassRef.FullName = value.CostCentreName
                                End If
                            ElseIf AccountingLinkMain.cb_businessGroupTracking.Checked = True And value.Tracking <> "" Then

                                If get_customerCategory(value.Tracking) Then
                                    myobinvoiceline.ClassRef = New QBXMLListType
                                    myobinvoiceline.ClassRef.FullName = value.Tracking
                                End If
                            End If

                            ' The line always overrides the item's account with the department
                            ' account number, so income posts to that account whatever item was
                            ' chosen.
                            myobinvoiceline.OverrideItemAccountRef = New QBXMLListType
                            myobinvoiceline.OverrideItemAccountRef.FullName = common.correctXML(value.AccountNo)
                            ' V11 decides credit for the whole record by its type. Non-V11 decides
                            ' for each line by its description. A rate of -100 becomes 100 on a
                            ' CreditMemoLineAdd, and the record's type switches to "Credit".
                            If (AccountingLinkMain.V11 And result.Type.Contains("Credit")) Or (AccountingLinkMain.V11 = False And value.Description.Contains("Credit of Invoice")) Then
                                myobinvoiceline.Rate = Math.Abs(Convert.ToDouble(myobinvoiceline.Rate))
                                myobinvoice.CreditMemoLineAdd.Add(myobinvoiceline)
                                invoicetype = "Credit"
                                result.Type = "Credit"
                            Else
                                myobinvoice.InvoiceLineAdd.Add(myobinvoiceline)
                            End If
                            ' In non-V11 mode the header totals are the sum of the added lines.
                            ' For example, lines of 100 and 50 ex tax give 150.
                            If AccountingLinkMain.V11 = False Then
                                result.AmountExTax = result.AmountExTax + Convert.ToDouble(value.AmountExTax)
                                result.AmountIncTax = result.AmountIncTax + Convert.ToDouble(value.AmountIncTax)
                            End If
                        End If

                    Next
                    ' The totals are made positive, so a credit summing to -165 inc tax is shown
                    ' and checked as 165.
                    result.AmountExTax = Math.Abs(Convert.ToDouble(result.AmountExTax))
                    result.AmountIncTax = Math.Abs(Convert.ToDouble(result.AmountIncTax))


                    ' Department-level errors produce the same kind of invalid row as the header
                    ' pass. The invoice object built so far is discarded.
                    If ContainsError = True Then
                        AccountingLinkMain.dgv_view_data.Rows.Add("Invalid " & invoicetype, "Invalid " & invoicetype & " - Validation error" & vbNewLine & errDesc.TrimEnd, False, False, result.AccRecInvoiceNo, view_data_NVC, "E")
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(2).ReadOnly = True
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(3).ReadOnly = False
                        AccountingLinkMain.dgv_view_data.Rows(AccountingLinkMain.dgv_view_data.Rows.Count - 1).Cells(1).Style.BackColor = Color.LightPink  'Error
                        common.writeLogToTalreVo(result.AccRecInvoiceNo, "Invalid " & invoicetype, "Downloaded", AppLogEnum.Failed_Result)
                    Else
                        ' Zero-total documents never get a grid row or a qbXML request. In live
                        ' mode the document is flagged back in talreVo through v11Flag or v10Flag.
                        ' In test mode only a warning is added. Either way the loaded-invoice
                        ' count drops by one.
                        If result.AmountIncTax = 0 Then

                            If AccountingLinkMain.cb_testmode.Checked = False Then

                                warning = warning & " $0 amount not allowed." & vbNewLine

                                Dim talreVoDoc As New Specialized.NameValueCollection
                                If AccountingLinkMain.V11 Then

                                    talreVoDoc = v11Flag("Invoices", result.AccRecInvoiceNo)
                                Else

                                    'update talreVo document
                                    talreVoDoc = v10Flag("ClientInvoice", result.AccRecInvoiceNo)
                                End If

                                If talreVoDoc("Warning") <> "" Then warning = warning & talreVoDoc("Warning") & vbNewLine
                            Else

                                warning = warning & " Invoice has a $0 amount.  Test Mode Enabled - NOT flagged in talreVo." & vbNewLine

                            End If
                            ' Both zero-amount branches lower the loaded-invoice count and refresh
                            ' its label straight away.
                            AccountingLinkMain.xml_invoices_count -= 1
                            AccountingLinkMain.lbl_inv_loaded.Text = AccountingLinkMain.xml_invoices_count
                        Else
                            ' Any error while building the description is swallowed, so the row
                            ' keeps whatever text was built before it.
                            Dim desc As String = ""
                            Try
                                ' The description is built from the option controls. Each nud_
                                ' control gives the position (1 to 10) of its matching cb_
                                ' checkbox, and ticked fields appear in that order. Two controls
                                ' with the same number both appear, in control order. Numbers
                                ' outside 1 to 10 never appear.
                                For i = 1 To 10
                                    ' Looks through every control on the options tab for each of
                                    ' the ten positions. Each matching NumericUpDown is paired by
                                    ' name with its checkbox.
                                    For Each cont As Control In viewDataTabOptions.Controls
                                        If TypeOf cont Is NumericUpDown Then
                                            Dim current As NumericUpDown = cont
                                            If current.Value = i Then
                                                For Each check As Control In viewDataTabOptions.Controls
                                                    If TypeOf check Is CheckBox Then
                                                        Dim checkbox As CheckBox = check

                                                        If checkbox.Name = current.Name.Replace("nud_", "cb_") Then
                                                            If checkbox.Checked Then
                                                                ' The checkbox name without the cb_invoice_ prefix
                                                                ' selects which field to add. A checkbox whose name
                                                                ' is not listed here adds nothing.
                                                                Select Case checkbox.Name.Replace("cb_invoice_", "")
                                                                    Case "clientName"
                                                                        desc = desc & common.decodeXML(result.AccRecContactName, False) & " "
                                                                    Case "totalInc"
                                                                        desc = desc & "Total (Inc Tax): $" & result.AmountIncTax & " "
                                                                    Case "totalEx"
                                                                        desc = desc & "Total (Ex Tax): $" & result.AmountExTax & " "
                                                                    Case "gst"
                                                                        ' The tax is shown as inc minus ex. For example, 165
                                                                        ' and 150 show "Tax: $15".
                                                                        desc = desc & "Tax: $" & result.AmountIncTax - result.AmountExTax & " "
                                                                    Case "date"
                                                                        desc = desc & "Issue Date: " & result.DateIssued & " "
                                                                    Case "currency"
                                                                        If AccountingLinkMain.cb_multiple_currencies.Checked Then
                                                                            desc = desc & "Currency: " & result.Currency & " "
                                                                        End If
                                                                    Case "category"
                                                                        If result.Category <> "" Then
                                                                            desc = desc & "Category: " & result.Category & " "
                                                                        End If
                                                                    Case "orderNumber"
                                                                        If result.OrderNo <> "" Then
                                                                            desc = desc & "Order Number: " & common.decodeXML(result.OrderNo, False) & " "
                                                                        End If
                                                                    Case "jobNo"
                                                                        If result.JobNo <> "" Then
                                                                            desc = desc & "Job Number(s): " & result.JobNo & " "
                                                                        End If
                                                                    Case "dueDate"
                                                                        desc = desc & "Due Date: " & result.DateDue & " "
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

                            ' The same QBXMLInvoice object is serialised as a CreditMemoAdd or an
                            ' InvoiceAdd, depending on whether the type now contains "Credit".
                            If result.Type.Contains("Credit") Then
                                view_data_NVC.Add("XML", common.generateQBXML(Of QBXMLInvoice)(myobinvoice, "CreditMemoAdd"))
                            Else
                                view_data_NVC.Add("XML", common.generateQBXML(Of QBXMLInvoice)(myobinvoice, "InvoiceAdd"))
                            End If
                            ' These values ride on the row alongside the request XML. GST is
                            ' stored as the difference between the positive totals.
                            view_data_NVC.Add("DateIssued", result.DateIssued)
                            view_data_NVC.Add("AmountExTax", result.AmountExTax)
                            view_data_NVC.Add("GST", result.AmountIncTax - result.AmountExTax)
                            view_data_NVC.Add("Type", result.Type)
                            ' A valid row is added with True in its third column and also carries
                            ' the distinct account numbers and the invoice object.
                            AccountingLinkMain.dgv_view_data.Rows.Add("Invoice", desc, True, False, result.AccRecInvoiceNo, view_data_NVC, "E", accountNumbers, myobinvoice)

                            'load client dependents
                            If AccountingLinkMain.V11 And AccountingLinkMain.cb_load_dependents.Checked Then
                                ' clientIDs lasts across the run, so each client is fetched at
                                ' most once even when it has several invoices.
                                If AccountingLinkMain.clientIDs.Contains(result.AccRecContactID) = False Then
                                    AccountingLinkMain.clientIDs.Add(result.AccRecContactID)
                                    Dim parameters As IList(Of ExtraList) = New List(Of ExtraList)
                                    parameters.Add(New ExtraList With {.key = "CompanyID", .value = "", .type = "Integer"})
                                    parameters.Add(New ExtraList With {.key = "AccRecContactID", .value = result.AccRecContactID, .type = "String"})
                                    ' Asks the remote AccRecContactRetrieve service for this one
                                    ' client. The CompanyID parameter is sent with an empty value.
                                    Dim output As String = common.getsimPROResponse(Nothing, , , "AccRecContactRetrieve", parameters)
                                    Dim AccountReceivableList As New List(Of AccRecResult)

                                    If output <> "" Then
                                        Dim resultClientsJSON As JObject = JObject.Parse(output)

                                        Try
                                            ' When the first entry under "result" has nested
                                            ' values, each child of "result" is read as a separate
                                            ' client. Otherwise "result" itself is read as one
                                            ' client. Null JSON values are ignored, and the raw
                                            ' JSON is kept on each record.
                                            If resultClientsJSON("result").First.First.HasValues = True Then
                                                Dim arr As JEnumerable(Of JToken) = resultClientsJSON("result").Children()

                                                For Each child As JToken In arr
                                                    Dim setting As New JsonSerializerSettings With {
                                                           .NullValueHandling = NullValueHandling.Ignore
                                                       }

                                                    Dim clientResult As AccRecResult = JsonConvert.DeserializeObject(Of AccRecResult)(child.ToString, setting)

                                                    clientResult.json = child.ToString
                                                    AccountReceivableList.Add(clientResult)

                                                Next
                                            Else
                                                Dim setting As New JsonSerializerSettings With {
                                                    .NullValueHandling = NullValueHandling.Ignore
                                                }

                                                Dim clientResult As AccRecResult = JsonConvert.DeserializeObject(Of AccRecResult)(resultClientsJSON("result").ToString, setting)

                                                clientResult.json = resultClientsJSON("result").ToString
                                                AccountReceivableList.Add(clientResult)
                                            End If
                                        Catch ex As Exception

                                        End Try

                                        ' An error reply logs a warning and loads no dependents.
                                        ' Otherwise the totals and the progress-bar maximum grow
                                        ' by the number of clients found before they are
                                        ' processed.
                                        If common.parseError(output) Then
                                            AccountingLinkMain.txttoadd = "Dependent: Client with ID of " & result.AccRecContactID & " not found."
                                            common.writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Failed_Result)
                                        Else
                                            datatotalcount += AccountReceivableList.Count
                                            AccountingLinkMain.xml_client_count += AccountReceivableList.Count
                                            AccountingLinkMain.ProgressBar1.Maximum = AccountingLinkMain.ProgressBar1.Maximum + AccountReceivableList.Count
                                            process_client_v11(AccountReceivableList)
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Every record that passed both validation passes is logged as downloaded,
                        ' including zero-amount documents that got no grid row.
                        common.writeLogToTalreVo(result.AccRecInvoiceNo, "Invoice", "Downloaded", AppLogEnum.Success_Result)
                        update_label(True, index) 'invoices_added
                        ' Lets the form repaint and handle input between records during a long
                        ' download.
                        Application.DoEvents()
                    End If
                End If

            Next
        End If

    End Sub
End Class
