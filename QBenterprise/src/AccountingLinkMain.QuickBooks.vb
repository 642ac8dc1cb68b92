' Sends rows from the dgv_view_data grid to QuickBooks as qbXML requests and then flags the
' handled rows back through Search_Data. Each routine walks every grid row but acts only on rows
' whose first cell names its kind, reading the export tick from cell 2, the skip tick from cell 3,
' the record fields from the NameValueCollection in cell 5, and a prepared request object from
' cell 7 or 8. A row to export is looked up in QuickBooks first, so that it is either added or,
' for suppliers and employees, modified. The request is built by common.generateQBXML and sent
' through getQBReply, and the reply is judged by getQBError or by a statusCode="0" search. The
' routines share stopme to end a run early, cb_testmode to suppress flagging, debug, txttoadd and
' a counter label and an error label for each kind.
Imports System.Collections.Specialized
Imports INIFileParser
Imports Newtonsoft
Imports Newtonsoft.Json
Imports System.Security.Cryptography
Imports System.Text.RegularExpressions

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'UNSAVED FORMSTATE

#Region "  Supplier Posting "
    ''' <summary>
    ''' Handles Supplier and Contractor rows. The vendor is looked up by its display name, which
    ''' decides between a VendorMod and a VendorAdd request. A row ticked to skip, or one that went
    ''' through the export branch, is flagged afterwards unless test mode is on.
    ''' </summary>
    Public Sub post_suppliers()
        ' The error label's text doubles as the error counter. It is reset to 0 here so that the
        ' Catch below can add 1 to it through the language's implicit string-to-number conversion.
        lbl_sup_error.Text = 0
        lbl_sup_error.BackColor = Color.White
        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Suppliers")
        Dim current_row As Integer = 0
        Dim Skip_Divider As Boolean = False
        ' Rows of every kind are visited, and the kind test comes further down, so the stopme
        ' check also runs on rows this routine ignores.
        For Each dgvr In dgv_view_data.Rows
            Dim row As DataGridViewRow = DirectCast(dgvr, DataGridViewRow)
            ' Reset for each row so that a flag decision from one row never carries over to the
            ' next.
            Skip_Divider = False
            ' Read before each row. When it is True the loop ends at once and only the closing log
            ' line at ExitHere is written.
            If stopme = True Then GoTo ExitHere

            Dim export_cell As dgvcbcell = DirectCast(row.Cells(2), dgvcbcell)
            Dim skip_cell As dgvcbcell = DirectCast(row.Cells(3), dgvcbcell)
            Dim XML As String = ""
            Dim DisplayName As String = ""
            Dim RecordNumber As String = ""
            Dim isIndividual As String = ""
            Dim RecordType As String = ""
            Dim RecordDataArray As New Specialized.NameValueCollection
            ' The empty collection created above is replaced by the collection held in cell 5,
            ' which carries this record's fields by key.
            RecordDataArray = DirectCast(row.Cells(5).Value, Specialized.NameValueCollection)
            ' NameValueCollection.Item returns Nothing for a missing key instead of throwing, so a
            ' missing field leaves its variable as Nothing. The Catch only matters when the whole
            ' collection is absent, and the fields then stay as empty strings.
            Try
                XML = RecordDataArray.Item("XML")
                DisplayName = RecordDataArray.Item("Name")
                RecordNumber = RecordDataArray.Item("RecordNumber")
                isIndividual = RecordDataArray.Item("isIndividual")
                RecordType = RecordDataArray.Item("Type")
            Catch ex As Exception
                'Old Style Array Missing Item
            End Try
            Try
                ' The skip tick is tested before the export tick, so a row with both ticked is
                ' skipped. Rows of other kinds fall through with Skip_Divider False and are never
                ' flagged.
                If row.Cells(0).Value = "Supplier" Or row.Cells(0).Value = "Contractor" Then
                    If skip_cell.Value Then
                        ' Skipped rows also advance current_row, so the label counts skipped and
                        ' exported rows together against supplier_count. For example, the third
                        ' handled row out of 10 shows "Skipping 3 of 10".
                        current_row = current_row + 1
                        lbl_sup_loaded.Text = "Skipping " & current_row.ToString & " of " & supplier_count.ToString
                        common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, "Skipping", AppLogEnum.Success_Result, "")
                        If debug = True Then
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, txttoadd, AppLogEnum.Default_result, "")
                        End If
                        Application.DoEvents()
                        ' In test mode a skipped row is left unflagged. Otherwise it is flagged
                        ' below in the same way as an exported row.
                        If cb_testmode.Checked = True Then
                            Skip_Divider = False
                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, txttoadd, AppLogEnum.Default_result, "")
                            End If
                        Else
                            Skip_Divider = True
                        End If
                    Else
                        If export_cell.Value Then
                            current_row = current_row + 1
                            lbl_sup_loaded.Text = "Exporting " & current_row.ToString & " of " & supplier_count.ToString
                            If debug = True Then
                                txttoadd = "Exporting"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, txttoadd, AppLogEnum.Default_result, "")
                            End If
                            Application.DoEvents()
                            ' Cell 7 holds the QBXMLSupplier prepared for this row. Its fields are
                            ' filled in below for either an add or a modify.
                            Dim vendor_details As QBXMLSupplier = DirectCast(row.Cells(7).Value, QBXMLSupplier)
                            ' The lookup uses DisplayName, not the record number, and its Exists
                            ' value picks the request type.
                            Dim vendor_data As QBRecordInfo = DirectCast(getQBSupplier(DisplayName), QBRecordInfo)
                            ' A modify needs the existing vendor's ListID and its current
                            ' EditSequence from the lookup. The terms and vendor type references
                            ' are set to Nothing before the VendorMod request is built.
                            If vendor_data.Exists = True Then
                                vendor_details.ListID = vendor_data.ListID
                                vendor_details.EditSequence = vendor_data.EditSequence
                                vendor_details.TermsRef = Nothing
                                vendor_details.VendorTypeRef = Nothing
                                XML = common.generateQBXML(Of QBXMLSupplier)(vendor_details, "VendorMod")
                            Else
                                ' For a new vendor, ListID and EditSequence are cleared. The
                                ' vendor type reference is replaced by RecordType only when
                                ' getQBVendorType finds that type. CompanyName is taken from
                                ' DisplayName after common.correctXML.
                                vendor_details.ListID = Nothing
                                vendor_details.EditSequence = Nothing
                                Dim typecheck As QBRecordInfo = DirectCast(getQBVendorType(RecordType), QBRecordInfo)
                                If typecheck.Exists = True Then
                                    vendor_details.VendorTypeRef = New QBXMLListType
                                    vendor_details.VendorTypeRef.FullName = RecordType
                                End If
                                vendor_details.CompanyName = common.correctXML(DisplayName)
                                XML = common.generateQBXML(Of QBXMLSupplier)(vendor_details, "VendorAdd")
                            End If
                            ' The reply is checked under the response element that matches the
                            ' request sent, VendorModRs or VendorAddRs.
                            Dim ret As String = getQBReply(XML, False)
                            Dim qberr As QBErrorInfo = getQBError(If(vendor_data.Exists, "VendorModRs", "VendorAddRs"), ret)
                            If qberr.isError Then
                                common.writeLogToTalreVo(RecordNumber, RecordType, "Not Exported into QuickBooks : " & qberr.statusMessage, AppLogEnum.Failed_Result, "")
                            Else
                                common.writeLogToTalreVo(RecordNumber, RecordType, "Exported", AppLogEnum.Success_Result, "")
                            End If
                            If debug = True Then common.write_debug("SQL Connection #8 Closed")
                            If cb_testmode.Checked = True Then
                                Skip_Divider = False
                                If debug = True Then
                                    txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                    common.write_debug(txttoadd)
                                    common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, txttoadd, AppLogEnum.Default_result, "")
                                End If
                            Else
                                Skip_Divider = True
                            End If
                        End If
                    End If
                End If
                ' The flag call differs by version. When V11 is True, the type gets an "s" and the
                ' number gets a prefix, so a Contractor numbered 42 gives v11Flag("Contractors",
                ' "CON42"). Otherwise the type has its spaces removed and the number is passed
                ' bare.
                If Skip_Divider = True Then
                    Dim divider_data As New Specialized.NameValueCollection
                    Dim divider_search As String = "SUP"
                    If RecordType = "Contractor" Then divider_search = "CON"
                    If V11 = True Then
                        divider_data = Search_Data.v11Flag(RecordType & "s", divider_search & RecordNumber)
                    Else
                        divider_data = Search_Data.v10Flag(RecordType.Replace(" ", ""), RecordNumber, Nothing)
                    End If
                    ' In VB a Nothing string compares equal to "", so a missing Warning key logs
                    ' nothing. A warning is logged with result 6 when Flagged is "1", and with 7
                    ' otherwise.
                    If divider_data.Item("Warning") <> "" Then
                        common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, divider_data.Item("Warning"), If(divider_data.Item("Flagged") = "1", 6, 7), "")
                        If debug = True Then common.write_debug(DisplayName & " " & divider_data.Item("Warning"))
                    End If
                End If
            Catch ex As Exception
                ' Any exception on a row is logged against that record and counted, and the loop
                ' then goes on to the next row.
                txttoadd = "Error Posting " & RecordType & ": " & ex.Message
                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, txttoadd, AppLogEnum.Failed_Result, "")
                ' The label text is converted to a number, increased and stored back, so "2"
                ' becomes "3". The >= test is numeric too, so the label turns red after the first
                ' error.
                lbl_sup_error.Text = lbl_sup_error.Text + 1
                If lbl_sup_error.Text >= 1 Then
                    lbl_sup_error.BackColor = Color.Red
                Else
                    lbl_sup_error.BackColor = Color.White
                End If
            End Try
        Next
ExitHere:
        ' Written both when the loop finishes and when stopme ends it early.
        common.writeLogToTalreVo("", "Info", "Finished sending Suppliers and Contractors at " & Now.ToString, AppLogEnum.App_Info_result, "")
    End Sub
#End Region


#Region "  Employee Posting "
    ''' <summary>
    ''' Handles Employee rows in the same way as suppliers, using getQBEmployee by display name to
    ''' choose between EmployeeMod and EmployeeAdd. Unlike suppliers, a rejected request ends the
    ''' row before the flag step.
    ''' </summary>
    Public Sub post_employees()
        lbl_emp_error.Text = 0
        lbl_emp_error.BackColor = Color.White
        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Exmployees")
        Dim current_row As Integer = 0
        Dim Skip_Divider As Boolean = False
        For Each dgvr In dgv_view_data.Rows
            Dim row As DataGridViewRow = DirectCast(dgvr, DataGridViewRow)
            ' Checked before the record fields are read, so a stop takes effect before any work on
            ' the next row.
            If stopme = True Then GoTo ExitHere
            Dim export_cell As dgvcbcell = DirectCast(row.Cells(2), dgvcbcell)
            Dim skip_cell As dgvcbcell = DirectCast(row.Cells(3), dgvcbcell)
            Dim XML As String = ""
            Dim DisplayName As String = ""
            Dim RecordNumber As String = ""
            Dim RecordType As String = ""
            Dim isIndividual As String = ""
            Dim RecordDataArray As New Specialized.NameValueCollection
            RecordDataArray = DirectCast(row.Cells(5).Value, Specialized.NameValueCollection)
            ' These fields are read before the Try, so here the record fields come straight from
            ' cell 5.
            DisplayName = RecordDataArray.Item("Name")
            RecordNumber = RecordDataArray.Item("RecordNumber")
            isIndividual = RecordDataArray.Item("isIndividual")
            ' Reset for each row so that only this row's outcome decides whether it is flagged.
            Skip_Divider = False
            Try
                If row.Cells(0).Value = "Employee" Then
                    ' The skip tick takes priority over the export tick. Skipped rows are counted
                    ' in current_row, exactly as exported rows are.
                    If skip_cell.Value Then
                        current_row = current_row + 1
                        lbl_emp_loaded.Text = "Skipping " & current_row.ToString & " of " & employee_count.ToString
                        common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", "Skipping", AppLogEnum.Success_Result, "")
                        If debug = True Then
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", txttoadd, AppLogEnum.Default_result, "")
                        End If
                        Application.DoEvents()
                        If cb_testmode.Checked = True Then
                            Skip_Divider = False
                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", txttoadd, AppLogEnum.Default_result, "")
                            End If
                        Else
                            Skip_Divider = True
                        End If
                    Else
                        If export_cell.Value Then
                            current_row = current_row + 1
                            lbl_emp_loaded.Text = "Exporting " & current_row.ToString & " of " & employee_count.ToString
                            If debug = True Then
                                txttoadd = "Exporting"
                                common.write_debug(txttoadd & " Employee " & RecordNumber)
                                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", txttoadd, AppLogEnum.Default_result, "")
                            End If
                            Application.DoEvents()
                            ' Cell 7 holds the prepared QBXMLEmployee. For a new employee it is
                            ' sent exactly as prepared.
                            Dim employee_details As QBXMLEmployee = DirectCast(row.Cells(7).Value, QBXMLEmployee)
                            Dim employee_data As QBRecordInfo = DirectCast(getQBEmployee(DisplayName), QBRecordInfo)
                            Dim rtime As String
                            ' An existing employee is modified using the ListID and EditSequence
                            ' from the lookup. HiredDate and BirthDate are set to Nothing before
                            ' the EmployeeMod request is built.
                            If employee_data.Exists = True Then
                                employee_details.ListID = employee_data.ListID
                                employee_details.EditSequence = employee_data.EditSequence
                                employee_details.HiredDate = Nothing
                                employee_details.BirthDate = Nothing
                                XML = common.generateQBXML(Of QBXMLEmployee)(employee_details, "EmployeeMod")
                            Else
                                XML = common.generateQBXML(Of QBXMLEmployee)(employee_details, "EmployeeAdd")
                            End If
                            rtime = getQBReply(XML, False)
                            ' The logged failure holds the message followed by the severity and
                            ' code, in the form "message [severity (code)]".
                            Dim errorCheck As QBErrorInfo = getQBError(If(employee_data.Exists, "EmployeeModRs", "EmployeeAddRs"), rtime)
                            If errorCheck.isError = True Then
                                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", errorCheck.statusMessage & " [" & errorCheck.statusSeverity & " (" & errorCheck.statusCode & ")]", AppLogEnum.Failed_Result, "")
                                ' Continue For skips the test-mode check and the flag step, so an
                                ' employee that QuickBooks rejects stays unflagged and is tried
                                ' again on a later run.
                                Continue For
                            Else
                                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", "Exported into QuickBooks", AppLogEnum.Success_Result, "")
                            End If
                            If cb_testmode.Checked = True Then
                                If debug = True Then
                                    txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                    common.write_debug(txttoadd)
                                    common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", txttoadd, AppLogEnum.Default_result, "")
                                End If
                                Skip_Divider = False
                            Else
                                Skip_Divider = True
                            End If
                        End If
                    End If
                End If
                ' When V11 is True, the number is passed with whatever RegexObj matches removed.
                ' Otherwise it gets the EMP prefix, so record 15 gives v10Flag("Employee",
                ' "EMP15", Nothing).
                If Skip_Divider = True Then
                    Dim divider_data As New Specialized.NameValueCollection
                    If V11 = True Then
                        divider_data = Search_Data.v11Flag("Employees", RegexObj.Replace(RecordNumber, ""))
                    Else
                        divider_data = Search_Data.v10Flag("Employee", "EMP" & RecordNumber, Nothing)
                    End If
                    ' A missing Warning key equals "" in VB, so only a real warning is logged: as
                    ' result 6 when Flagged is "1", and as 7 otherwise.
                    If divider_data.Item("Warning") <> "" Then
                        common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", divider_data.Item("Warning"), If(divider_data.Item("Flagged") = "1", 6, 7), "")
                        If debug = True Then common.write_debug(DisplayName & " " & divider_data.Item("Warning"))
                    End If
                End If
            Catch ex As Exception
                ' A failure on one employee is logged and counted, and the loop moves on to the
                ' next row.
                txttoadd = "Error Posting Employee: " & ex.Message
                common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Employee", txttoadd, AppLogEnum.Failed_Result, "")
                ' String-to-number conversion turns the label text into a count, so "0" becomes
                ' "1" and the label turns red.
                lbl_emp_error.Text = lbl_emp_error.Text + 1
                If lbl_emp_error.Text >= 1 Then
                    lbl_emp_error.BackColor = Color.Red
                Else
                    lbl_emp_error.BackColor = Color.White
                End If
            End Try
        Next
ExitHere:
        common.writeLogToTalreVo("", "Info", "Finished sending Employees at " & Now.ToString, AppLogEnum.App_Info_result, "")
    End Sub
#End Region


#Region "  Client Invoices "
    ''' <summary>
    ''' Handles Invoice rows, sending each as an invoice or, when its Type contains "Credit", as a
    ''' credit memo. A record already in QuickBooks under its number is not added again. A
    ''' successful add is followed by QBroundingfix with the tax-inclusive total.
    ''' </summary>
    Public Sub post_invoices()
        lbl_inv_error.Text = 0
        lbl_inv_error.BackColor = Color.White
        ' ReDim without Preserve replaces the shared array with a new one-element array at the
        ' start of each run.
        ReDim all_missing_clients(0)
        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Client Invoices")

        ' Declared outside the loop but cleared for each Invoice row below, so no reply carries
        ' over between rows.
        Dim XML_Reply As String = ""
        Dim current_row As Integer = 0
        Dim Skip_Divider As Boolean = False
        For Each dgvr In dgv_view_data.Rows
            Dim row As DataGridViewRow = DirectCast(dgvr, DataGridViewRow)
            If stopme = True Then GoTo ExitHere
            Dim export_cell As dgvcbcell = DirectCast(row.Cells(2), dgvcbcell)
            Dim skip_cell As dgvcbcell = DirectCast(row.Cells(3), dgvcbcell)
            Dim XML As String = ""
            Dim RecordNumber As String = ""
            Dim CustomerArray As New ArrayList
            Dim AmountExTax As String = ""
            Dim GST As String = ""
            Dim AmountExFreight As String = ""
            Dim AmountExRestocking As String = ""
            Dim FreightGST As String = ""
            Dim RestockingGST As String = ""
            Dim DisplayName As String = ""
            Dim CustomerList As String = ""
            Dim ContactID As String = ""
            Dim DateIssued As String = ""
            Dim RecordDataArray As New Specialized.NameValueCollection
            Dim RecordType As String = ""
            RecordDataArray = DirectCast(row.Cells(5).Value, Specialized.NameValueCollection)
            ' The amounts stay as strings here. They are converted with CDbl only after a
            ' successful add.
            Try
                DisplayName = RecordDataArray.Item("Name")
                RecordNumber = RecordDataArray.Item("RecordNumber")
                AmountExTax = RecordDataArray.Item("AmountExTax")
                GST = RecordDataArray.Item("GST")
                AmountExFreight = RecordDataArray.Item("AmountExFreight")
                AmountExRestocking = RecordDataArray.Item("AmountExRestocking")
                FreightGST = RecordDataArray.Item("FreightGST")
                RestockingGST = RecordDataArray.Item("RestockingGST")
                ContactID = RecordDataArray.Item("ContactID")
                DateIssued = RecordDataArray.Item("DateIssued")
                RecordType = RecordDataArray.Item("Type")
            Catch ex As Exception

            End Try
            Try
                ' Cell 7 holds an ArrayList of customer names, joined into a quoted,
                ' comma-separated list, so {"A", "B"} becomes "'A', 'B'". If the cell is empty,
                ' the For Each throws, the Catch absorbs it and the list stays "".
                CustomerArray = row.Cells(7).Value
                For Each cst As String In CustomerArray
                    If CustomerList = "" Then
                        CustomerList = "'" & cst & "'"
                    Else
                        CustomerList = CustomerList & ", '" & cst & "'"
                    End If
                Next
            Catch ex As Exception

            End Try
            Skip_Divider = False
            ' Reset for each row. The Contains test below is case-sensitive, so only a Type
            ' containing "Credit" with that capital letter takes the credit memo path.
            Dim IsCredit As Boolean = False
            Try
                If row.Cells(0).Value = "Invoice" Then
                    If RecordType.Contains("Credit") Then IsCredit = True
                    XML_Reply = ""
                    ' The skip tick is tested before the export tick. A skipped invoice is flagged
                    ' unless test mode is on.
                    If skip_cell.Value Then
                        current_row = current_row + 1
                        lbl_inv_loaded.Text = "Skipping " & current_row.ToString & " of " & invoice_count.ToString
                        common.writeLogToTalreVo(RecordNumber, "Invoice", "Skipping", AppLogEnum.Success_Result, "")
                        Application.DoEvents()
                        If debug = True Then
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, AppLogEnum.Default_result, "")
                        End If
                        If cb_testmode.Checked = True Then
                            If debug = True Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(RecordNumber, "Invoice", txttoadd, AppLogEnum.Default_result, "")
                            End If
                            Skip_Divider = False
                        Else
                            Skip_Divider = True
                        End If
                    Else
                        If export_cell.Value Then
                            current_row = current_row + 1
                            lbl_inv_loaded.Text = "Exporting " & current_row.ToString & " of " & invoice_count.ToString
                            If debug = True Then common.write_debug("Exporting Invoice#  " & RecordNumber)
                            Application.DoEvents()
                            ' Invoices take their prepared request from cell 8, not cell 7 as
                            ' suppliers and employees do.
                            Dim InvoiceDetails As QBXMLInvoice = DirectCast(row.Cells(8).Value, QBXMLInvoice)
                            Dim invoice_data As New QBRecordInfo
                            ' Existence is checked by record number against credit memos or
                            ' invoices, depending on IsCredit.
                            If IsCredit = True Then
                                invoice_data = DirectCast(getQBCredit(RecordNumber, True), QBRecordInfo)
                            Else
                                invoice_data = DirectCast(getQBInvoice(RecordNumber, True), QBRecordInfo)
                            End If
                            If invoice_data.Exists = False Then
                                If IsCredit = True Then
                                    XML_Reply = getQBReply(common.generateQBXML(Of QBXMLInvoice)(InvoiceDetails, "CreditMemoAdd"), False)
                                Else
                                    XML_Reply = getQBReply(common.generateQBXML(Of QBXMLInvoice)(InvoiceDetails, "InvoiceAdd"), False)
                                End If
                                ' Success is judged by a plain text search for statusCode="0" in
                                ' the reply. getQBError is called only on failure, to pull out the
                                ' severity, code and message.
                                If XML_Reply.Contains("statusCode=""0""") = True Then
                                    common.writeLogToTalreVo(RecordNumber, RecordType, "Successfully Posted into QuickBooks", AppLogEnum.Success_Result, "")
                                    ' CDbl turns the amount strings into a total, so "100.00" and
                                    ' "10.00" give 110. An empty amount makes CDbl throw, which
                                    ' sends the row to the Catch after the add has already
                                    ' succeeded, and the row is then left unflagged.
                                    If debug = True Then common.writeLogToTalreVo("", "Debug", RecordType & " #" & RecordNumber & " Inc Amount:" & (CDbl(AmountExTax) + CDbl(GST)), AppLogEnum.Default_result, "")
                                    If IsCredit = True Then
                                        QBroundingfix(RecordNumber, CDbl(AmountExTax) + CDbl(GST), "CreditMemo", Nothing)
                                    Else
                                        QBroundingfix(RecordNumber, CDbl(AmountExTax) + CDbl(GST), "Invoice", Nothing)
                                    End If

                                    If cb_testmode.Checked = True Then
                                        If debug = True Then common.write_debug("TEST MODE - RECORD NOT FLAGGED")
                                        Skip_Divider = False
                                    Else
                                        Skip_Divider = True
                                    End If
                                Else
                                    Dim ret As New QBErrorInfo
                                    If IsCredit = True Then
                                        ret = getQBError("CreditMemoAddRs", XML_Reply)
                                    Else
                                        ret = getQBError("InvoiceAddRs", XML_Reply)
                                    End If
                                    If debug = True Then common.write_debug("A non exception error Occured Adding " & RecordType & ": " & ret.statusSeverity.ToUpper & " - (" & ret.statusCode & ")" & ret.statusMessage)
                                    ' The error label's text is converted to a number and
                                    ' increased by one, as in the Catch below.
                                    lbl_inv_error.Text = lbl_inv_error.Text + 1
                                    If lbl_inv_error.Text >= 1 Then
                                        lbl_inv_error.BackColor = Color.Red
                                    Else
                                        lbl_inv_error.BackColor = Color.Silver
                                    End If
                                    Skip_Divider = False
                                    common.writeLogToTalreVo(RecordNumber, RecordType, ret.statusSeverity.ToUpper & " - (" & ret.statusCode & ")" & ret.statusMessage, AppLogEnum.Failed_Result, "")
                                End If
                            Else
                                ' A record found in QuickBooks is not sent again, and the
                                ' duplicate is logged as a warning.
                                txttoadd = "[Duplicate Record found in QuickBooks]"
                                common.writeLogToTalreVo(RecordNumber, RecordType, txttoadd, AppLogEnum.Warning_Result, "")
                                XML_Reply = "statusCode=""0"""
                                ' A duplicate is flagged only when cb_flagondup is ticked and test
                                ' mode is off.
                                If cb_flagondup.Checked = True And cb_testmode.Checked = False Then
                                    Skip_Divider = True
                                Else
                                    Skip_Divider = False
                                End If
                            End If
                        End If
                    End If
                    ' Invoices and credit memos share one flag call. With V11 the number goes
                    ' through RegexObj. Otherwise the bare number is passed with the type
                    ' "ClientInvoice".
                    If Skip_Divider = True Then
                        Dim divider_data As New Specialized.NameValueCollection
                        If V11 = True Then
                            divider_data = Search_Data.v11Flag("Invoices", RegexObj.Replace(RecordNumber, ""))
                        Else
                            divider_data = Search_Data.v10Flag("ClientInvoice", RecordNumber, Nothing)
                        End If
                        If divider_data.Item("Warning") <> "" Then
                            common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, RecordType, divider_data.Item("Warning"), If(divider_data.Item("Flagged") = "1", 6, 7), "")
                            If debug = True Then common.write_debug(DisplayName & " " & divider_data.Item("Warning"))
                        End If
                    End If
                End If
            Catch ex As Exception
                ' An exception is logged against the record and counted, and the remaining rows
                ' are still processed.
                txttoadd = "Error Posting: " & ex.Message
                common.writeLogToTalreVo(RecordNumber, RecordType, txttoadd, AppLogEnum.Failed_Result, "")
                lbl_inv_error.Text = lbl_inv_error.Text + 1
                If lbl_inv_error.Text >= 1 Then
                    lbl_inv_error.BackColor = Color.Red
                Else
                    lbl_inv_error.BackColor = Color.White
                End If
            End Try
        Next
ExitHere:
        common.writeLogToTalreVo("", "Info", "Finished sending Invoices and Credits at " & Now.ToString, AppLogEnum.App_Info_result, "")
    End Sub
#End Region


#Region "  Client Payments "
    ''' <summary>
    ''' Adds ticked payment rows to QuickBooks, each applied to its invoices there, the way
    ''' post_invoices adds invoices. A payment found already in QuickBooks is not sent again. Each
    ''' new payment is tagged with its talreVo number so that getQBPayment finds it next time.
    ''' </summary>
    Public Sub multi_post_payments()
        ' The payment error count lives in the label text, reset here so that it can be increased
        ' later.
        lbl_invpay_error.Text = 0
        lbl_invpay_error.BackColor = Color.White
        If debug = True Then common.write_debug("------------------------------")
        If debug = True Then common.write_debug("Exporting Payments")

        Dim current_row As Integer = 0
        ' Unlike the other routines, this one leaves non-Payment rows at once and uses Exit For on
        ' stop, which still reaches the closing log line.
        For Each row As DataGridViewRow In dgv_view_data.Rows
            If stopme = True Then Exit For
            If row.Cells(0).Value <> "Payment" Then Continue For
            Dim export_cell As dgvcbcell = DirectCast(row.Cells(2), dgvcbcell)
            Dim skip_cell As dgvcbcell = DirectCast(row.Cells(3), dgvcbcell)
            Dim RecordDataArray As Specialized.NameValueCollection = DirectCast(row.Cells(5).Value, Specialized.NameValueCollection)
            Dim RecordNumber As String = RecordDataArray.Item("RecordNumber")
            Dim DisplayName As String = RecordDataArray.Item("Name")
            ' Stays False for a row that is neither skipped nor exported, so such a row is never
            ' flagged.
            Dim flagme As Boolean = False
            Try
                If skip_cell.Value Then
                    current_row = current_row + 1
                    lbl_invpay_loaded.Text = "Skipping " & current_row.ToString & " of " & payment_count.ToString
                    common.writeLogToTalreVo(RecordNumber, "Payment", "Skipping", AppLogEnum.Success_Result, "")
                    Application.DoEvents()
                    ' A skipped payment is flagged only outside test mode.
                    flagme = Not cb_testmode.Checked
                ElseIf export_cell.Value Then
                    current_row = current_row + 1
                    lbl_invpay_loaded.Text = "Exporting " & current_row.ToString & " of " & payment_count.ToString
                    If debug = True Then common.write_debug("Exporting Payment#  " & RecordNumber)
                    Application.DoEvents()
                    Dim payment As QBXMLPayment = DirectCast(row.Cells(7).Value, QBXMLPayment)
                    Dim paymentData As PaymentResult = DirectCast(row.Cells(8).Value, PaymentResult)
                    ' The total sent replaces whatever the prepared request held with the
                    ' PaymentTotal field.
                    payment.TotalAmount = RecordDataArray.Item("PaymentTotal")
                    ' Each applied invoice holds "nai" and its number until its TxnID in QuickBooks
                    ' is looked up here.
                    For i As Integer = 0 To payment.AppliedToTxnAdd.Count - 1
                        ' AppliedToTxnAdd and paymentData.Invoices are matched by index, so they
                        ' must list the invoices in the same order. Invoices needs at least as
                        ' many entries, or the row ends in the Catch. The ListID field of the
                        ' lookup result is used as the TxnID.
                        payment.AppliedToTxnAdd(i).TxnID = DirectCast(getQBInvoice(paymentData.Invoices(i).InvoiceNo, True), QBRecordInfo).ListID
                    Next
                    ' Existence is checked by record number, contact name and transaction date
                    ' together, which lets the tag written below be matched on the next run.
                    Dim payment_data As QBRecordInfo = DirectCast(getQBPayment(RecordNumber, paymentData.AccRecContactName, payment.TxnDate), QBRecordInfo)
                    If payment_data.Exists = False Then
                        Dim XML_Reply As String = getQBReply(common.generateQBXML(Of QBXMLPayment)(payment, "ReceivePaymentAdd"), False)
                        If XML_Reply.Contains("statusCode=""0""") = True Then
                            common.writeLogToTalreVo(RecordNumber, "Payment", "Successfully Posted into QuickBooks", AppLogEnum.Success_Result, "")
                            ' The TxnID of the new payment is read from the reply's
                            ' ReceivePaymentRet element and stored in a data extension, together
                            ' with the owner id and the record number. If that node is absent, the
                            ' row goes to the Catch even though the payment was added.
                            Dim replyDoc As New Xml.XmlDocument
                            replyDoc.LoadXml(XML_Reply)
                            Dim dataExtension As New QBDataExtension
                            dataExtension.OwnerID = QBPaymentDataExtensionGUID
                            dataExtension.TxnID = replyDoc.SelectSingleNode("//ReceivePaymentRet/TxnID").InnerText
                            dataExtension.DataExtValue = RecordNumber
                            addQBPaymentDataExtension(dataExtension)
                            ' Flagging happens only outside test mode. The tag above is written in
                            ' either mode.
                            If cb_testmode.Checked = True Then
                                If debug = True Then common.write_debug("TEST MODE - RECORD NOT FLAGGED")
                            Else
                                flagme = True
                            End If
                        Else
                            ' On failure getQBError pulls the severity, code and message from the
                            ' ReceivePaymentAddRs element.
                            Dim ret As QBErrorInfo = getQBError("ReceivePaymentAddRs", XML_Reply)
                            If debug = True Then common.write_debug("A non exception error Occured Adding Payment: " & ret.statusSeverity.ToUpper & " - (" & ret.statusCode & ")" & ret.statusMessage)
                            lbl_invpay_error.Text = lbl_invpay_error.Text + 1
                            ' Set straight to red, since the count is at least one once it has
                            ' been increased.
                            lbl_invpay_error.BackColor = Color.Red
                            common.writeLogToTalreVo(RecordNumber, "Payment", ret.statusSeverity.ToUpper & " - (" & ret.statusCode & ")" & ret.statusMessage, AppLogEnum.Failed_Result, "")
                        End If
                    Else
                        txttoadd = "[Duplicate Record found in QuickBooks]"
                        common.writeLogToTalreVo(RecordNumber, "Payment", txttoadd, AppLogEnum.Warning_Result, "")
                        ' A duplicate is flagged only when cb_flagondup is ticked and test mode is
                        ' off.
                        flagme = cb_flagondup.Checked And Not cb_testmode.Checked
                    End If
                End If
                If flagme = True Then
                    Dim divider_data As Specialized.NameValueCollection
                    If V11 = True Then
                        ' With V11 the number goes through RegexObj. Otherwise the bare number is
                        ' passed with the type "Payment".
                        divider_data = Search_Data.v11Flag("Payments", RegexObj.Replace(RecordNumber, ""))
                    Else
                        divider_data = Search_Data.v10Flag("Payment", RecordNumber, Nothing)
                    End If
                    ' Only a real warning is logged, as result 6 when Flagged is "1" and as 7
                    ' otherwise. There is no debug write here.
                    If divider_data.Item("Warning") <> "" Then
                        common.writeLogToTalreVo(DisplayName & " - " & RecordNumber, "Payment", divider_data.Item("Warning"), If(divider_data.Item("Flagged") = "1", 6, 7), "")
                    End If
                End If
            Catch ex As Exception
                ' An exception is logged and counted, and the loop carries on with the next
                ' payment row.
                txttoadd = "Error Posting: " & ex.Message
                common.writeLogToTalreVo(RecordNumber, "Payment", txttoadd, AppLogEnum.Failed_Result, "")
                lbl_invpay_error.Text = lbl_invpay_error.Text + 1
                lbl_invpay_error.BackColor = Color.Red
            End Try
        Next
        ' Written after the loop whether it finished or was stopped.
        common.writeLogToTalreVo("", "Info", "Finished sending Payments at " & Now.ToString, AppLogEnum.App_Info_result, "")
    End Sub
#End Region

End Class
