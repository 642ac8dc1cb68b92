' Counts the rows of the data grid by record type and tick state, writes "selected of total"
' figures into the form's labels, and handles mouse clicks on that grid. Column 0 holds the record
' type and column 2 the tick box that drives the counts. Column 3 is a second tick box that is
' counted separately, and column 4 holds a value used to group payment rows. Clicking the header
' of column 2 flips the select-all state and then calls count_datagrid, so the labels follow the
' new ticks. uncheckallsearch and the two panel functions set control state on the same form and
' return True without counting.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports Newtonsoft.Json
Imports System.Management

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets every counter and index list, then makes one pass over all rows, so each total is
    ''' rebuilt from scratch rather than adjusted. With the default True, a type's selected count
    ''' takes ticked rows. Passing False makes the same counters take unticked rows instead, while
    ''' the U_ totals still count rows in both states. It always returns True.
    ''' </summary>
    Public Function count_datagrid(Optional ByVal trueorfalse As Boolean = True)

        Dim unselect As Boolean
        ' unselect is the opposite of trueorfalse, so each type's ElseIf branch catches the rows
        ' that the first branch skipped.
        If trueorfalse = True Then unselect = False Else unselect = True

        U_client_count = 0
        U_supplier_count = 0
        U_employee_count = 0
        U_invoice_count = 0
        U_payment_count = 0
        U_credit_count = 0
        U_supplierInv_count = 0
        U_contractorInv_count = 0
        U_receipt_count = 0
        U_job_count = 0
        U_inventory_count = 0

        client_count = 0
        supplier_count = 0
        employee_count = 0
        invoice_count = 0
        payment_count = 0
        credit_count = 0
        supplierInv_count = 0
        contractorInv_count = 0
        receipt_count = 0
        job_count = 0
        inventory_count = 0

        ' count_indexes is built as a comma-led list of row indexes; for example, matching rows 0
        ' and 3 give ",0,3". inv_indexes, supInv_indexes and supPO_indexes are only cleared in
        ' this function.
        count_indexes = ""
        inv_indexes = ""
        supInv_indexes = ""
        supPO_indexes = ""

        neexport_count = 0

        Dim allselected_count As Integer = 0
        Dim payment_term As String = ""
        Dim allrows_count As Integer = 0

        display_payment_count = 0

        For Each row As DataGridViewRow In dgv_view_data.Rows

            Dim cell_select As dgvcbcell = TryCast(row.Cells(2), dgvcbcell)
            Dim cell_ne As dgvcbcell = TryCast(row.Cells(3), dgvcbcell)

            Dim entity_cell As DataGridViewCell = row.Cells(0)
            Dim date_cell As DataGridViewCell = row.Cells(1)
            Dim amount_cell As DataGridViewCell = row.Cells(4)


            ' Inventory rows are left out of both grand totals and only feed the inventory
            ' counters further down.
            If entity_cell.Value <> "Inventory" Then allrows_count = allrows_count + 1

            If cell_select.Value = True And entity_cell.Value <> "Inventory" Then
                allselected_count = allselected_count + 1
            End If

            ' Column 3 is counted for every row whose box is ticked, whatever its type or its
            ' column 2 tick.
            If cell_ne.Value = True Then
                neexport_count += 1
            End If

            Dim display_p As String
            Dim p As String


            ' Each type block adds the row index to count_indexes only when the row matches
            ' trueorfalse. Plain "Invoice" rows and the supplier invoice group add no index.
            If entity_cell.Value = "Client" And cell_select.Value = trueorfalse Then
                count_indexes = count_indexes & "," & row.Index
                client_count = client_count + 1
                U_client_count += 1
            ElseIf entity_cell.Value = "Client" And cell_select.Value = unselect Then
                U_client_count += 1

            End If

            If (entity_cell.Value = "Supplier" Or entity_cell.Value = "Contractor") And cell_select.Value = trueorfalse Then
                count_indexes = count_indexes & "," & row.Index
                supplier_count = supplier_count + 1
                U_supplier_count += 1

            ElseIf (entity_cell.Value = "Supplier" Or entity_cell.Value = "Contractor") And cell_select.Value = unselect Then
                U_supplier_count += 1
            End If

            If entity_cell.Value = "Employee" And cell_select.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                employee_count = employee_count + 1
                U_employee_count += 1
            ElseIf entity_cell.Value = "Employee" And cell_select.Value = unselect Then
                U_employee_count += 1
            End If

            If entity_cell.Value = "Invoice" And cell_select.Value = trueorfalse Then

                invoice_count = invoice_count + 1
                U_invoice_count += 1
            ElseIf entity_cell.Value = "Invoice" And cell_select.Value = unselect Then
                U_invoice_count += 1
            End If


            ' Deposit and Progress Claim rows count under the invoice totals but, unlike plain
            ' invoices, also add their row index.
            If (entity_cell.Value = "Deposit" Or entity_cell.Value = "Progress Claim") And cell_select.Value = trueorfalse Then
                count_indexes = count_indexes & "," & row.Index
                invoice_count = invoice_count + 1
                U_invoice_count += 1
            ElseIf (entity_cell.Value = "Deposit" Or entity_cell.Value = "Progress Claim") And cell_select.Value = unselect Then
                U_invoice_count += 1
            End If

            If entity_cell.Value = "Payment" And cell_select.Value = trueorfalse Then

                count_indexes = count_indexes & "," & row.Index
                U_payment_count += 1

                display_p = amount_cell.Value

                ' A payment row whose column 4 text is already found in payment_term is treated as
                ' a repeat: it is dropped from the all-rows total and, if ticked, from the
                ' all-selected total. Example: two ticked rows holding "P7" give payment_count 1,
                ' display_payment_count 1 and allrows_count 2 - 1 = 1. The match is a whole-word
                ' one, not a substring search.
                If InStr(payment_term & " ", " " & display_p & " ") <> 0 Then
                    allrows_count = allrows_count - 1
                    If cell_select.Value = True Then
                        allselected_count = allselected_count - 1
                    End If
                Else
                    payment_term = payment_term & " " & display_p
                    payment_count = payment_count + 1
                    display_payment_count = display_payment_count + 1
                End If

            ElseIf entity_cell.Value = "Payment" And cell_select.Value = unselect Then
                U_payment_count += 1

                p = amount_cell.Value

                If InStr(payment_term & " ", " " & p & " ") <> 0 Then
                    allrows_count = allrows_count - 1
                    If cell_select.Value = True Then
                        allselected_count = allselected_count - 1
                    End If
                Else
                    payment_term = payment_term & " " & p
                    display_payment_count = display_payment_count + 1
                End If
            End If


            If entity_cell.Value = "Credit" And cell_select.Value = trueorfalse Then
                count_indexes = count_indexes & "," & row.Index
                credit_count = credit_count + 1
                U_credit_count += 1
            ElseIf entity_cell.Value = "Credit" And cell_select.Value = unselect Then
                U_credit_count += 1
            End If

            If (entity_cell.Value = "Supplier Invoice" Or entity_cell.Value = "Invalid Supplier Invoice" Or entity_cell.Value = "Invalid Supplier Credit" Or entity_cell.Value = "Supplier Credit") And cell_select.Value = trueorfalse Then

                supplierInv_count = supplierInv_count + 1
                U_supplierInv_count += 1
            ElseIf (entity_cell.Value = "Supplier Invoice" Or entity_cell.Value = "Invalid Supplier Invoice" Or entity_cell.Value = "Invalid Supplier Credit" Or entity_cell.Value = "Supplier Credit") And cell_select.Value = unselect Then
                U_supplierInv_count += 1
            End If

            If entity_cell.Value = "Contractor Invoice" And cell_select.Value = trueorfalse Then
                count_indexes = count_indexes & "," & row.Index
                contractorInv_count = contractorInv_count + 1
                U_contractorInv_count += 1
            ElseIf entity_cell.Value = "Contractor Invoice" And cell_select.Value = unselect Then
                U_contractorInv_count += 1
            End If

            If entity_cell.Value = "Job" And cell_select.Value = trueorfalse Then
                count_indexes = count_indexes & "," & row.Index
                job_count = job_count + 1
                U_job_count += 1
            ElseIf entity_cell.Value = "Job" And cell_select.Value = unselect Then
                U_job_count += 1
            End If

            ' Inventory rows are counted whatever their tick, so both inventory counters always
            ' end equal.
            If entity_cell.Value = "Inventory" Then

                inventory_count = inventory_count + 1
                U_inventory_count += 1
            End If

            ' Repaints the form on each row so the window keeps showing during a long count. It
            ' handles no clicks, which could start a second count over this one's counters.
            Me.Update()
        Next


        ' The payment label is measured against display_payment_count, which counts distinct keys,
        ' not U_payment_count, which counts every payment row.
        lbl_selected_all.Text = allselected_count & " of " & allrows_count
        lbl_selected_clients.Text = client_count & " of " & U_client_count
        lbl_selected_sup.Text = supplier_count & " of " & U_supplier_count
        lbl_selected_inv.Text = invoice_count & " of " & U_invoice_count
        lbl_selected_supinv.Text = supplierInv_count & " of " & U_supplierInv_count
        lbl_selected_coninv.Text = contractorInv_count & " of " & U_contractorInv_count
        lbl_selected_payments.Text = payment_count & " of " & display_payment_count
        lbl_selected_emp.Text = employee_count & " of " & U_employee_count
        ' The inventory label shows only a total, because inventory rows are not split by tick.
        lbl_inventory_count.Text = U_inventory_count

        Return True
    End Function
    ''' <summary>
    ''' Left clicks act only on the header cells of columns 2 and 3. Right clicks move the current
    ''' cell to the row under the pointer and highlight that row.
    ''' </summary>
    Private Sub dgv_view_data_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles dgv_view_data.CellMouseDown

        Select Case e.Button

            Case MouseButtons.Left

                ' A row index of -1 means the header was clicked. Only the untick path calls
                ' toggle_selectall_selectindividual. The tick path only sets CheckBox11 and the
                ' button text. Both paths then recount.
                If e.RowIndex = -1 And e.ColumnIndex = 2 Then

                    If CheckBox11.Checked = True Then

                        CheckBox11.Checked = False

                        btn_toggle_select.Text = "Tick All"

                        toggle_selectall_selectindividual(False)
                    Else
                        CheckBox11.Checked = True
                        btn_toggle_select.Text = "Un-Tick All"
                    End If
                    count_datagrid()
                End If

                ' Clicking the header of column 3 only flips CheckBox1. Unlike the column 2
                ' header, it does not recount, so neexport_count changes only on the next
                ' count_datagrid call.
                If e.RowIndex = -1 And e.ColumnIndex = 3 Then

                    If CheckBox1.Checked = True Then
                        CheckBox1.Checked = False
                    Else
                        CheckBox1.Checked = True
                    End If
                End If

            Case MouseButtons.Right

                ' The existing highlight is cleared first, so after a right click only the clicked
                ' row stays selected.
                For Each cellSelected As DataGridViewCell In dgv_view_data.SelectedCells
                    cellSelected.Selected = False
                Next

                If e.RowIndex >= 0 Then
                    ' The current cell moves to column 1 of the clicked row, whichever column was
                    ' clicked. A row index below 0 means a header was clicked, and the current
                    ' cell is then left where it was.
                    dgv_view_data.CurrentCell = dgv_view_data.Rows(e.RowIndex).Cells(1)

                End If


                ' A right click on columns 0, 1 or 4 highlights all five cells of the row. A click
                ' on the tick columns 2 or 3 does not get this full-row highlight.
                If (e.ColumnIndex = 0 Or e.ColumnIndex = 1 Or e.ColumnIndex = 4) And e.RowIndex >= 0 Then

                    dgv_view_data.Rows(e.RowIndex).Cells(0).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(1).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(2).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(3).Selected = True
                    dgv_view_data.Rows(e.RowIndex).Cells(4).Selected = True
                End If

        End Select


    End Sub

    ''' <summary>
    ''' Clears every radio button placed directly on tabViewData; buttons inside nested containers
    ''' are not searched. It then restores the ticked select-all state, matching the header click's
    ''' tick path, and calls toggle_selectall_selectindividual(True). It does not recount, so the
    ''' labels keep their old figures until count_datagrid runs again.
    ''' </summary>
    Public Function uncheckallsearch()

        For Each ctr As Control In tabViewData.Controls
            If TypeOf ctr Is RadioButton Then DirectCast(ctr, RadioButton).Checked = False
        Next

        CheckBox11.Checked = True
        btn_toggle_select.Text = "Un-Tick All"

        toggle_selectall_selectindividual(True)

        Return True
    End Function
    ''' <summary>
    ''' Shows the wait panel and its two labels and hides lbl_data_found. hide_loading_panel hides
    ''' all four, so lbl_data_found stays hidden after either call.
    ''' </summary>
    Public Function show_loading_panel()
        panel_please_wait.Visible = True
        Label12.Visible = True
        Label13.Visible = True
        lbl_data_found.Visible = False
        Return True
    End Function
    Public Function hide_loading_panel()
        panel_please_wait.Visible = False
        Label12.Visible = False
        Label13.Visible = False
        lbl_data_found.Visible = False
        Return True
    End Function

End Class
