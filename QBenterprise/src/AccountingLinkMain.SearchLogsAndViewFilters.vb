' Drives the main form's data view, search launcher, option checkboxes and log tools. Each option
' checkbox change is saved to an INI section named after the talreVo host and company. It also
' enables or disables the matching view radio and rebuilds the search-type list through
' fill_searchbox. The search button opens Search_Data with the first type from that list
' preselected. The view radios filter dgv_view_data on the record type in column 0, may tick or
' untick the check cell in column 2 according to a per-type flag field, and set CheckBox11.
' Changing CheckBox11 runs Select_All_Button, which ticks or unticks the editable rows of the type
' shown.
Imports QBenterprise.common
Imports Newtonsoft.Json
Imports INIFileParser
Imports QBXMLRP2Lib
Imports Newtonsoft.Json.Linq
Imports System.Drawing.Printing
Imports System.Linq

Partial Public Class AccountingLinkMain
    Inherits Form

    ''' <summary>
    ''' Opens the search form for the chosen talreVo company. The search-type list is not rebuilt
    ''' here; it holds whatever fill_searchbox last produced.
    ''' </summary>
    Private Sub btn_search_data_Click(sender As Object, e As EventArgs) Handles btn_search_data.Click
        If debug Then common.write_debug("-----------------------------")
        If debug Then common.write_debug("Search Button Clicked")

        ' "Multiples" in company_ID means no single talreVo company has been picked on the main
        ' page.
        If company_ID = "Multiples" Then
            ' When no single company is chosen, the main page buttons end up enabled and the grid
            ' and search form are left as they were.
            MsgBox("You must choose a talreVo company on the main page first.") : btn_post_data.Enabled = True : btn_load_data.Enabled = True : btn_search_data.Enabled = True : btn_exit.Enabled = True : Exit Sub
        End If

        uncheckallsearch()
        ' Setting SelectedIndex to 0 on an empty list throws, so it is set only when fill_searchbox
        ' added at least one option. The first option is then whichever enabled record type comes
        ' first in fill_searchbox.
        If Search_Data.cb_search.Items.Count > 0 Then Search_Data.cb_search.SelectedIndex = 0

        ' The view grid is emptied before the search form opens, so rows from an earlier load or
        ' search are gone.
        dgv_view_data.Rows.Clear()
        ' Both ends of the date range start at the current moment each time the form opens,
        ' whatever was chosen before.
        Search_Data.dtp_date1.Value = Now
        Search_Data.dtp_date2.Value = Now
        Search_Data.Show()
        If debug Then common.write_debug("Search Data screen displayed")
        If debug Then common.write_debug("-----------------------------")
    End Sub

    ''' <summary>
    ''' Ticks or unticks the check cell in column 2 to follow CheckBox11, for rows whose type in
    ''' column 0 matches the checked view radio. f1 and f2 hold up to two type names for that radio.
    ''' When no radio is checked, both stay empty and every editable row is changed. Read-only check
    ''' cells are never touched.
    ''' </summary>
    Private Sub Select_All_Button(sender As Object, e As EventArgs) Handles CheckBox11.CheckedChanged
        Dim f1, f2 As String
        f1 = ""
        f2 = ""
        If rb_vd_clients.Checked Then
            f1 = "Client"
        End If
        If rb_vd_contractor_inv.Checked Then
            f1 = "Contractor Invoice"
        End If
        If rb_vd_employees.Checked Then
            f1 = "Employee"
        End If
        If rb_vd_invoice_payment.Checked Then
            f1 = "Payment"
        End If
        If rb_vd_invoices.Checked Then
            ' The invoices view covers two types, so both Invoice and Credit rows are changed.
            f1 = "Invoice" : f2 = "Credit"
        End If
        If rb_vd_suppliers.Checked Then
            f1 = "Supplier" : f2 = "Contractor"
        End If
        If rb_vd_supplier_invoice.Checked Then
            f1 = "Supplier Invoice" : f2 = "Supplier Credit"
        End If

        ' Example: with rb_vd_invoices checked and rows Invoice (editable), Credit (read-only) and
        ' Client, only the Invoice row's tick becomes "False". The Credit and Client rows keep
        ' theirs.
        If CheckBox11.Checked = False Then
            For i1 As Short = 0 To dgv_view_data.RowCount - 1 Step 1
                ' f2 is tested only inside f1's branch; every radio that sets f2 also sets f1.
                If f1 <> "" Then
                    If dgv_view_data.Item(0, i1).Value = f1 And dgv_view_data.Item(2, i1).ReadOnly = False Then
                        dgv_view_data.Item(2, i1).Value = "False"
                    End If
                    If f2 <> "" Then
                        If dgv_view_data.Item(0, i1).Value = f2 And dgv_view_data.Item(2, i1).ReadOnly = False Then
                            dgv_view_data.Item(2, i1).Value = "False"
                        End If
                    End If
                Else
                    ' Row visibility is not checked, so hidden rows are changed too.
                    If dgv_view_data.Item(2, i1).ReadOnly = False Then
                        dgv_view_data.Item(2, i1).Value = "False"

                    End If
                End If
            Next
        End If
        ' Same pass as above with "True". Values are written to the check cells as the strings
        ' "True" and "False".
        If CheckBox11.Checked Then
            For i1 As Short = 0 To dgv_view_data.RowCount - 1 Step 1
                If f1 <> "" Then
                    If dgv_view_data.Item(0, i1).Value = f1 And dgv_view_data.Item(2, i1).ReadOnly = False Then
                        dgv_view_data.Item(2, i1).Value = "True"
                    End If
                    If f2 <> "" Then
                        If dgv_view_data.Item(0, i1).Value = f2 And dgv_view_data.Item(2, i1).ReadOnly = False Then
                            dgv_view_data.Item(2, i1).Value = "True"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(2, i1).ReadOnly = False Then
                        dgv_view_data.Item(2, i1).Value = "True"
                    End If
                End If
            Next
        End If
        ' Update and Refresh repaint the grid so the changed ticks show at once.
        dgv_view_data.Update()
        dgv_view_data.Refresh()
    End Sub

    ''' <summary>
    ''' Settings are saved first. doClose is set to True before Close() is called, so it already
    ''' holds True while the form closes.
    ''' </summary>
    Private Sub QBMain_Close(sender As Object, e As EventArgs) Handles btn_exit.Click
        save_talrevoQBsettings(True)
        doClose = True
        Close()
    End Sub

    ''' <summary>
    ''' Rebuilds the search-type list on Search_Data from the record-type checkboxes. A type adds
    ''' options only when its checkbox is both checked and enabled, so a checked cb_inventory that a
    ''' tracking option disabled adds nothing. The order of the adds fixes the list order, and the
    ''' search button preselects the first item. The function always returns True.
    ''' </summary>
    Function fill_searchbox()
        ' Cleared first so repeated calls do not add the same entries twice.
        Search_Data.cb_search.Items.Clear()
        If cb_clients.Checked And cb_clients.Enabled Then
            Search_Data.cb_search.Items.Add("Client by Name")
        End If
        If cb_employees.Checked And cb_employees.Enabled Then
            Search_Data.cb_search.Items.Add("Employee by Name")
        End If
        If cb_suppliers.Checked And cb_suppliers.Enabled Then
            Search_Data.cb_search.Items.Add("Supplier by Name")
        End If
        If cb_contractors.Checked And cb_contractors.Enabled Then
            Search_Data.cb_search.Items.Add("Contractor by Name")
        End If
        ' Document types get a by-number and a by-date-range option, name-based records get one.
        ' Supplier invoices add four because credits are searched separately.
        If cb_invoices.Checked And cb_invoices.Enabled Then
            Search_Data.cb_search.Items.Add("Invoice by Number")
            Search_Data.cb_search.Items.Add("Invoice by Date Range")
        End If
        If cb_payments.Checked And cb_payments.Enabled Then
            Search_Data.cb_search.Items.Add("Payment by Number")
            Search_Data.cb_search.Items.Add("Payment by Date Range")
        End If
        If cb_sup_inv.Checked And cb_sup_inv.Enabled Then
            Search_Data.cb_search.Items.Add("Supplier Invoice by Number")
            Search_Data.cb_search.Items.Add("Supplier Invoice by Date Range")
            Search_Data.cb_search.Items.Add("Supplier Credit by Number")
            Search_Data.cb_search.Items.Add("Supplier Credit by Date Range")
        End If
        If cb_con_inv.Checked And cb_con_inv.Enabled Then
            Search_Data.cb_search.Items.Add("Contractor Invoice (Receipt) by Number")
            Search_Data.cb_search.Items.Add("Contractor Invoice (Receipt) by Date Range")
        End If
        If cb_inventory.Checked And cb_inventory.Enabled Then
            Search_Data.cb_search.Items.Add("Inventory Journal by Number")
            Search_Data.cb_search.Items.Add("Inventory Journal by Date Range")
        End If
        Return True
    End Function


    ''' <summary>
    ''' Stores each option checkbox per company and updates the controls that depend on it. Only the
    ''' checkboxes in the Handles clause raise this handler.
    ''' </summary>
    Private Sub SettingsCheckedChanged(sender As Object, e As EventArgs) Handles cb_categoryTracking.CheckedChanged, cb_load_dependents.CheckedChanged, cb_flagondup.CheckedChanged, cb_departmentTracking.CheckedChanged, cb_businessGroupTracking.CheckedChanged, cb_allow_2011.CheckedChanged, cb_employees.CheckedChanged, cb_invoices.CheckedChanged, cb_payments.CheckedChanged, cb_sup_inv.CheckedChanged, cb_con_inv.CheckedChanged, cb_contractors.CheckedChanged, cb_inventory.CheckedChanged

        ' The control's Name is both the INI key and the Select Case value, so renaming a checkbox
        ' changes its stored key and skips its Case.
        Dim cb As CheckBox
        cb = sender
        ' The section is host and company joined by "_", e.g. host "h1" and company "c2" give
        ' "h1_c2". The state is saved before any control changes below.
        common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, cb.Name, cb.Checked)
        If cb.Checked Then

            Select Case cb.Name
                Case "cb_employees"
                    rb_vd_employees.Enabled = True
                Case "cb_invoices"
                    rb_vd_invoices.Enabled = True
                Case "cb_payments"
                    rb_vd_invoice_payment.Enabled = True
                Case "cb_sup_inv"
                    rb_vd_supplier_invoice.Enabled = True
                Case "cb_con_inv"
                    rb_vd_contractor_inv.Enabled = True
                Case "cb_contractors"
                    rb_vd_suppliers.Enabled = True
                ' Category, department and business-group tracking and inventory exclude each
                ' other: checking one disables the other three. Example: checking
                ' cb_departmentTracking disables cb_inventory, cb_businessGroupTracking and
                ' cb_categoryTracking and shows the finance charge category label and box. The
                ' disabled cb_inventory then drops its Inventory Journal options in
                ' fill_searchbox, even if it stays checked.
                Case "cb_categoryTracking"
                    cb_inventory.Enabled = False
                    cb_departmentTracking.Enabled = False
                    cb_businessGroupTracking.Enabled = False
                    lbl_financeChargeCategory.Visible = True
                    tb_financeChargeCategory.Visible = True
                Case "cb_departmentTracking"
                    cb_inventory.Enabled = False
                    cb_businessGroupTracking.Enabled = False
                    cb_categoryTracking.Enabled = False
                    lbl_financeChargeCategory.Visible = True
                    tb_financeChargeCategory.Visible = True
                Case "cb_businessGroupTracking"
                    cb_departmentTracking.Enabled = False
                    cb_categoryTracking.Enabled = False
                    cb_inventory.Enabled = False
                    lbl_financeChargeCategory.Visible = True
                    tb_financeChargeCategory.Visible = True
                ' Inventory shows its journal status labels and counters instead of the finance
                ' charge field.
                Case "cb_inventory"
                    lbljournals.Visible = True
                    lbl_inventory_error.Visible = True
                    lbl_inventory_loaded.Visible = True
                    lbl_inventory_count.Visible = True
                    lbl_inventory_count_text.Visible = True
                    cb_categoryTracking.Enabled = False
                    cb_departmentTracking.Enabled = False
                    cb_businessGroupTracking.Enabled = False
                ' cb_allow_2011 only gets its state saved and the list rebuilt; cb_load_dependents
                ' and cb_flagondup have no Case and get the same.
                Case "cb_allow_2011"
            End Select
        Else
            ' Unchecking reverses the checked branch. cb_employees and cb_contractors have no Case
            ' here; the checks after fill_searchbox handle their radios.
            Select Case cb.Name
                Case "cb_invoices"
                    rb_vd_invoices.Enabled = False
                Case "cb_payments"
                    rb_vd_invoice_payment.Enabled = False
                Case "cb_sup_inv"
                    rb_vd_supplier_invoice.Enabled = False
                Case "cb_con_inv"
                    rb_vd_contractor_inv.Enabled = False
                ' Unchecking a tracking option re-enables the other three and hides the finance
                ' charge field again.
                Case "cb_categoryTracking"
                    cb_inventory.Enabled = True
                    cb_departmentTracking.Enabled = True
                    cb_businessGroupTracking.Enabled = True
                    lbl_financeChargeCategory.Visible = False
                    tb_financeChargeCategory.Visible = False
                Case "cb_departmentTracking"
                    cb_inventory.Enabled = True
                    cb_businessGroupTracking.Enabled = True
                    cb_categoryTracking.Enabled = True
                    lbl_financeChargeCategory.Visible = False
                    tb_financeChargeCategory.Visible = False
                Case "cb_businessGroupTracking"
                    cb_departmentTracking.Enabled = True
                    cb_inventory.Enabled = True
                    cb_categoryTracking.Enabled = True
                    lbl_financeChargeCategory.Visible = False
                    tb_financeChargeCategory.Visible = False
                Case "cb_inventory"
                    lbljournals.Visible = False
                    lbl_inventory_error.Visible = False
                    lbl_inventory_loaded.Visible = False
                    lbl_inventory_count.Visible = False
                    lbl_inventory_count_text.Visible = False
                    cb_categoryTracking.Enabled = True
                    cb_departmentTracking.Enabled = True
                    cb_businessGroupTracking.Enabled = True
                Case "cb_allow_2011"
            End Select
        End If

        ' The list is rebuilt after every change, since the cases above may have changed which
        ' checkboxes are enabled.
        fill_searchbox()

        ' Checked = 0 is True for an unchecked box, because False converts to 0. The employees
        ' view is turned off only when both boxes are unchecked; unchecking cb_employees while
        ' cb_contractors stays checked leaves rb_vd_employees enabled.
        If cb_employees.Checked = 0 And cb_contractors.Checked = 0 Then
            rb_vd_employees.Enabled = False
        End If

        ' Likewise, the suppliers view stays enabled while either cb_suppliers or cb_contractors
        ' is checked. cb_suppliers is not in this handler's Handles clause, so its own changes do
        ' not reach this check.
        If cb_suppliers.Checked = 0 And cb_contractors.Checked = 0 Then
            rb_vd_suppliers.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Printing, preview and the log view are done by the common module; these handlers only
    ''' forward the clicks.
    ''' </summary>
    Private Sub Print(sender As Object, e As EventArgs) Handles btn_printLogs.Click

        common.doPrint()
    End Sub

    Private Sub Print_Preview(sender As Object, e As EventArgs) Handles btn_printPreview.Click
        common.doPrintPreview()

    End Sub

    ''' <summary>
    ''' PrintDocument1 raises PrintPage for each page. The event args are passed on so
    ''' common.doPrintLog draws on the page being printed.
    ''' </summary>
    Private Sub Print_Log(sender As Object, e As PrintPageEventArgs) Handles PrintDocument1.PrintPage
        common.doPrintLog(e)
    End Sub

    Private Sub btn_todaysLogs_Click(sender As Object, e As EventArgs) Handles btn_todaysLogs.Click
        common.openLogFile()
    End Sub

    Private Sub btn_filter_Click(sender As Object, e As EventArgs) Handles btn_filter.Click
        common.filterLogsText()
    End Sub

    ''' <summary>
    ''' Clear Filter: empties the filter text and shows the whole history again.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' The text is cleared before filtering so filterLogsText runs with an empty filter.
        TextBox1.Text = ""
        common.filterLogsText()
    End Sub

    Private Sub cb_history_filter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_history_filter.SelectedIndexChanged
        ' Picking a history filter entry refilters at once. It uses filterLogs, not the text-based
        ' filterLogsText.
        common.filterLogs()
    End Sub

    Private Sub btn_keyboardShortcuts_Click(sender As Object, e As EventArgs) Handles btn_keyboardShortcuts.Click
        keyBoardShortCuts.Show()
    End Sub

    Private Sub btn_qb_items_Click(sender As Object, e As EventArgs) Handles btn_qb_items.Click
        ' Items are loaded before Show, so the form opens with its list already filled.
        QBitems.LoadQBItems(False)
        QBitems.Show()
    End Sub

    Private Sub cb_accounts_receivable_CheckedChanged(sender As Object, e As EventArgs) Handles cb_accounts_receivable.CheckedChanged
        ' The receivable account text box can be edited only while its checkbox is ticked.
        txt_accounts_receivable.Enabled = cb_accounts_receivable.Checked
    End Sub

    Private Sub cb_accounts_payable_CheckedChanged(sender As Object, e As EventArgs) Handles cb_accounts_payable.CheckedChanged
        ' Same rule for the payable account text box.
        txt_accounts_payable.Enabled = cb_accounts_payable.Checked
    End Sub

    ''' <summary>
    ''' Filters the view grid to Client rows. CheckedChanged also fires when a radio is unchecked,
    ''' and the If makes only the newly checked radio do the work. When flag_client is True, every
    ''' Client row is ticked and every other row, hidden or not, is unticked. When it is False,
    ''' ticks are left as they are.
    ''' </summary>
    Private Sub RadioButton1_Clients(sender As Object, e As EventArgs) Handles rb_vd_clients.CheckedChanged
        If rb_vd_clients.Checked Then
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")

                Exit Sub
            End If

            ' select all the clients for this company
            Dim i1 As Integer = 0
            Dim flag_first As Boolean = True
            Dim lowestIndex As Integer

            ' The current cell is cleared first, because DataGridView throws
            ' InvalidOperationException when asked to hide the row that holds the current cell.
            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then
                For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
                    ' Each row is shown first, then hidden if it is not a Client row. The result
                    ' matches the other handlers, which hide first and then show.
                    dgv_view_data.Rows(i1).Visible = True
                    If dgv_view_data.Item(0, i1).Value <> "Client" Then
                        dgv_view_data.Rows(i1).Visible = False
                        If flag_client = True Then
                            dgv_view_data.Rows(i1).Cells(2).Value = False
                        End If
                    Else
                        If flag_first Then
                            lowestIndex = i1
                            flag_first = False
                        End If
                        If flag_client = True Then
                            dgv_view_data.Rows(i1).Cells(2).Value = True
                        End If
                    End If
                Next ' For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
            End If ' If dgv_view_data.Rows.Count > 0 Then

            ' Setting CheckBox11 runs Select_All_Button when its state changes, and that re-ticks
            ' or unticks the editable Client rows. Example: if CheckBox11 was checked and
            ' flag_client is False, it becomes unchecked and every editable Client row is
            ' unticked, even though the loop above left ticks alone.
            If flag_client = True Then
                CheckBox11.Checked = True
            Else
                CheckBox11.Checked = False
            End If

            ' lowestIndex stays 0 when no row matches or the first match is row 0, so the grid
            ' scrolls only when the first match is row 1 or later. Example: types Invoice, Client,
            ' Client give lowestIndex 1, so row 1 is scrolled to the top and selected.
            If dgv_view_data.Rows.Count >= lowestIndex AndAlso lowestIndex >= 1 Then
                If dgv_view_data.Rows(lowestIndex).Visible = True Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = lowestIndex
                    dgv_view_data.Rows(lowestIndex).Selected = True
                End If
            End If

            ' This handler leaves btn_toggle_select's text unchanged, unlike the other type
            ' handlers. count_datagrid(True) runs after row visibility is final.
            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            count_datagrid(True)
        End If
    End Sub
    ''' <summary>
    ''' The suppliers view shows both Supplier and Contractor rows, and its ticks follow flag_sup.
    ''' </summary>
    Private Sub RadioButton2_Suppliers(sender As Object, e As EventArgs) Handles rb_vd_suppliers.CheckedChanged
        If rb_vd_suppliers.Checked Then
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")

                Exit Sub
            End If
            Dim i1 As Integer = 0
            Dim flag_first As Boolean = True
            Dim lowestIndex As Integer

            ' The current cell is cleared for the same reason as in the clients handler.
            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then
                For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
                    ' Every row is hidden first and shown again only if its type matches.
                    dgv_view_data.Rows(i1).Visible = False

                    If dgv_view_data.Item(0, i1).Value = "Contractor" Or dgv_view_data.Item(0, i1).Value = "Supplier" Then
                        dgv_view_data.Rows(i1).Visible = True
                        If flag_first Then
                            lowestIndex = i1
                            flag_first = False
                        End If
                        If flag_sup Then
                            dgv_view_data.Rows(i1).Cells(2).Value = True
                        End If
                    Else
                        If flag_sup Then dgv_view_data.Rows(i1).Cells(2).Value = False
                    End If
                Next ' For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
            End If

            ' The button text tracks flag_sup: "Un-Tick All" when the matching rows were just
            ' ticked, "Tick All" otherwise.
            If flag_sup Then
                btn_toggle_select.Text = "Un-Tick All"
                CheckBox11.Checked = True
            Else
                btn_toggle_select.Text = "Tick All"
                CheckBox11.Checked = False
            End If

            ' Same scrolling rule as the clients view: no scroll when the first match is row 0.
            If dgv_view_data.Rows.Count >= lowestIndex AndAlso lowestIndex >= 1 Then
                If dgv_view_data.Rows(lowestIndex).Visible = True Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = lowestIndex
                    dgv_view_data.Rows(lowestIndex).Selected = True
                End If
            End If

            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            count_datagrid(True)
        End If
    End Sub

    ''' <summary>
    ''' The employees view shows only Employee rows, and its ticks follow flag_con.
    ''' </summary>
    Private Sub RadioButton3_Employees(sender As Object, e As EventArgs) Handles rb_vd_employees.CheckedChanged
        If rb_vd_employees.Checked Then
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")

                Exit Sub
            End If

            Dim i1 As Integer = 0
            Dim flag_first As Boolean = True
            Dim lowestIndex As Integer

            ' The current cell is cleared before any row is hidden.
            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then
                For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
                    dgv_view_data.Rows(i1).Visible = False

                    If dgv_view_data.Item(0, i1).Value = "Employee" Then
                        dgv_view_data.Rows(i1).Visible = True
                        If flag_first Then
                            lowestIndex = i1
                            flag_first = False
                        End If

                        If flag_con Then
                            dgv_view_data.Rows(i1).Cells(2).Value = True
                        End If
                    Else
                        If flag_con Then
                            dgv_view_data.Rows(i1).Cells(2).Value = False
                        End If
                    End If
                Next ' For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
            End If
            ' CheckBox11 is set from flag_con, so a state change runs Select_All_Button for
            ' Employee rows.
            If flag_con = True Then
                btn_toggle_select.Text = "Un-Tick All"
                CheckBox11.Checked = True
            Else
                btn_toggle_select.Text = "Tick All"
                CheckBox11.Checked = False
            End If

            If dgv_view_data.Rows.Count >= lowestIndex AndAlso lowestIndex >= 1 Then
                If dgv_view_data.Rows(lowestIndex).Visible = True Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = lowestIndex
                    dgv_view_data.Rows(lowestIndex).Selected = True
                End If
            End If

            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            count_datagrid(True)
        End If
    End Sub

    ''' <summary>
    ''' The invoices view shows Invoice and Credit rows together, and its ticks follow flag_invoice.
    ''' </summary>
    Private Sub RadioButton4_Invoices(sender As Object, e As EventArgs) Handles rb_vd_invoices.CheckedChanged
        If rb_vd_invoices.Checked Then
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")

                Exit Sub
            End If

            Dim i1 As Integer = 0
            Dim flag_first As Boolean = True
            Dim lowestIndex As Integer

            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then
                For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
                    dgv_view_data.Rows(i1).Visible = False

                    ' Credit rows sit in this view because invoices and credits are chosen
                    ' together, matching Select_All_Button's Invoice/Credit pair.
                    If dgv_view_data.Item(0, i1).Value = "Invoice" Or dgv_view_data.Item(0, i1).Value = "Credit" Then
                        dgv_view_data.Rows(i1).Visible = True
                        If flag_first Then
                            lowestIndex = i1
                            flag_first = False
                        End If

                        If flag_invoice Then
                            dgv_view_data.Rows(i1).Cells(2).Value = True
                        End If
                    Else
                        If flag_invoice Then
                            dgv_view_data.Rows(i1).Cells(2).Value = False
                        End If
                    End If
                Next ' For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
            End If
            ' CheckBox11 is set from flag_invoice, so a state change re-applies the ticks to
            ' editable Invoice and Credit rows.
            If flag_invoice Then
                btn_toggle_select.Text = "Un-Tick All"
                CheckBox11.Checked = True
            Else
                btn_toggle_select.Text = "Tick All"
                CheckBox11.Checked = False
            End If

            If dgv_view_data.Rows.Count >= lowestIndex AndAlso lowestIndex >= 1 Then
                If dgv_view_data.Rows(lowestIndex).Visible = True Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = lowestIndex
                    dgv_view_data.Rows(lowestIndex).Selected = True
                End If
            End If

            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            count_datagrid(True)
        End If

    End Sub

    ''' <summary>
    ''' The payments view shows only Payment rows and uses the same show-then-hide pattern as
    ''' clients. Its ticks follow flag_payment.
    ''' </summary>
    Private Sub RadioButton5_Payments(sender As Object, e As EventArgs) Handles rb_vd_invoice_payment.CheckedChanged
        If rb_vd_invoice_payment.Checked Then
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")

                Exit Sub
            End If

            Dim i1 As Integer = 0
            Dim flag_first As Boolean = True
            Dim lowestIndex As Integer

            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then
                For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
                    dgv_view_data.Rows(i1).Visible = True
                    If dgv_view_data.Item(0, i1).Value <> "Payment" Then
                        dgv_view_data.Rows(i1).Visible = False
                        If flag_payment = True Then
                            dgv_view_data.Rows(i1).Cells(2).Value = False
                        End If
                    Else
                        If flag_first Then
                            lowestIndex = i1
                            flag_first = False
                        End If
                        If flag_payment = True Then
                            dgv_view_data.Rows(i1).Cells(2).Value = True
                        End If
                    End If
                Next ' For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
            End If
            ' The button text and CheckBox11 follow flag_payment, as in the other type handlers.
            If flag_payment Then
                btn_toggle_select.Text = "Un-Tick All"
                CheckBox11.Checked = True
            Else
                btn_toggle_select.Text = "Tick All"
                CheckBox11.Checked = False
            End If

            ' Same scrolling rule: the first Payment row is brought to the top only when it is row
            ' 1 or later.
            If dgv_view_data.Rows.Count >= lowestIndex AndAlso lowestIndex >= 1 Then
                If dgv_view_data.Rows(lowestIndex).Visible Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = lowestIndex
                    dgv_view_data.Rows(lowestIndex).Selected = True
                End If
            End If

            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            count_datagrid(True)
        End If
    End Sub
    ''' <summary>
    ''' The supplier invoices view shows Supplier Invoice and Supplier Credit rows, and its ticks
    ''' follow flag_supinv.
    ''' </summary>
    Private Sub RadioButton7_SupplierInv(sender As Object, e As EventArgs) Handles rb_vd_supplier_invoice.CheckedChanged
        If rb_vd_supplier_invoice.Checked Then
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")

                Exit Sub
            End If

            Dim i1 As Integer
            Dim flag_first As Boolean = True
            Dim lowestIndex As Integer

            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then
                For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
                    dgv_view_data.Rows(i1).Visible = False

                    ' These exact type strings must match Select_All_Button's pair for this radio,
                    ' or the tick-all pass would skip the rows.
                    If dgv_view_data.Item(0, i1).Value = "Supplier Invoice" Or dgv_view_data.Item(0, i1).Value = "Supplier Credit" Then
                        dgv_view_data.Rows(i1).Visible = True
                        If flag_first Then
                            lowestIndex = i1
                            flag_first = False
                        End If

                        If flag_supinv Then
                            dgv_view_data.Rows(i1).Cells(2).Value = True
                        End If
                    Else
                        If flag_supinv Then
                            dgv_view_data.Rows(i1).Cells(2).Value = False
                        End If
                    End If
                Next ' For i1 = 0 To dgv_view_data.Rows.Count - 1 Step 1
            End If

            ' CheckBox11 is set from flag_supinv, so a state change re-applies the ticks to the
            ' editable rows of both types.
            If flag_supinv Then
                btn_toggle_select.Text = "Un-Tick All"
                CheckBox11.Checked = True
            Else
                btn_toggle_select.Text = "Tick All"
                CheckBox11.Checked = False
            End If

            If dgv_view_data.Rows.Count >= lowestIndex AndAlso lowestIndex >= 1 Then
                If dgv_view_data.Rows(lowestIndex).Visible = True Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = lowestIndex
                    dgv_view_data.Rows(lowestIndex).Selected = True
                End If
            End If

            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            ' Counting runs last, after rows are filtered and ticks are set.
            count_datagrid(True)
        End If

    End Sub


End Class
