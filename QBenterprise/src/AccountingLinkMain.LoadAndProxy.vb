Imports System.Xml
Imports System.Xml.XPath
Imports System.IO
Imports INIFileParser
Imports System.Net
Imports System.Runtime.InteropServices
Imports QBXMLRP2Lib
Imports System.Data.OleDb
Imports System.Text
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Permissions
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs the whole download from talreVo in a fixed order: an Australian-mode QuickBooks item
    ''' check, restoring saved options, a login test on the XML path, clearing the previous load,
    ''' fetching each ticked record type, processing the returned XML, and finally counting the grid
    ''' rows and enabling Post. Each early exit returns before the fetch, so the grid and the ID
    ''' lists from the previous load are only replaced once every check has passed.
    ''' </summary>
    Private Sub btn_load_data_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_load_data.Click

        ' Holds the item check result as text, and only the exact string "true" lets the
        ' Australian load go on.
        Dim HOLD As String
        If debug = True Then
            common.write_debug("----------------------------")
        End If

        If debug = True Then
            common.write_debug("Load Data Initiated")
        End If

        show_loading_panel()

        ' Search boxes are unticked before loading so that the new grid contents are not filtered
        ' by an earlier search.
        Call uncheckallsearch()

        ' The QuickBooks terms are read in every country mode, so that get_terms finds the terms
        ' QuickBooks already has instead of adding them again.
        Call Search_Data.get_all_QB_terms()
        If QBHostInfo.CountryMode = "AU" Then
            'check if QB items have been injected
            HOLD = "false"

            Try
                ' False is passed through to LoadQBItems unchanged, and any answer other than
                ' "true", including "false" or "TRUE", stops the load at the check below.
                HOLD = QBitems.LoadQBItems(False)
            Catch ex As Exception
                common.writeLogToTalreVo("", "Error", "Unable to check for QB Items: " & ex.Message, AppLogEnum.Error_Result, "")
                MessageBox.Show("Unable to check for QB Items: " & ex.Message & " :: Link will now close", "Error", MessageBoxButtons.OK)
                Application.Exit()
                Me.Close()
            End Try


            ' HOLD is logged even when the check threw, in which case it still holds the "false"
            ' it was given before the Try.
            common.write_debug("talreVo / QB Connection Test for Items :" & HOLD.ToString)

            Try
                If HOLD <> "true" Then
                    MsgBox("Cannot Load Data from talreVo - Not all QB items have been selected." & vbCrLf & _
                    "On the Setup tab, click the 'QB Items' button to choose which Items to Use.")
                    hide_loading_panel()
                    Exit Sub
                End If
            Catch ex As Exception
                common.writeLogToTalreVo("", "Error", "Unable to check for QB Items: " & ex.Message, AppLogEnum.Error_Result, "")
                MessageBox.Show("Unable to check for QB Items: " & ex.Message & " :: Link will now close", "Error", MessageBoxButtons.OK)
                Application.Exit()
                Me.Close()
            End Try


        End If

        'import ini values
        Dim n As NumericUpDown
        Dim tag As Object
        'import ini values
        Dim c As Control
        ' Restores every NumericUpDown on the options form from the "NUD" ini section, keyed by
        ' control name; an empty value leaves the designer default in place, and a stored string
        ' such as "30" is converted implicitly to the control's Decimal value.
        For Each c In viewDataTabOptions.Controls
            'now use the newly defined c as the Control type to refer
            'to the current Control object in the control counter-part
            If TypeOf c Is NumericUpDown Then
                n = c
                tag = common.iniLoad("NUD", n.Name)
                If tag <> "" Then
                    n.Value = tag
                End If
            End If
        Next

        ' Checkboxes share the same "NUD" section, so a stored "True" or "False" string is
        ' converted implicitly to Checked; an empty value leaves the box as it is.
        For Each c In viewDataTabOptions.Controls
            'now use the newly defined c as the Control type to refer
            'to the current Control object in the control counter-part
            If TypeOf c Is CheckBox Then
                Dim cb As CheckBox
                cb = c
                tag = common.iniLoad("NUD", cb.Name)
                If tag <> "" Then
                    cb.Checked = tag
                End If
            End If
        Next

        ' The login test only runs when V11 is False, the XML path; when V11 is True the load goes
        ' straight on without a connection test.
        If V11 = False Then
            Try

                ' The certificate callback is set on ServicePointManager, so it applies
                ' process-wide to every later HTTPS request, not only this test.
                ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)

                'DO a connection test to make sure talreVo is up and running off the bat.  Don't just wait till later when it errors out!
                Dim MS As New System.IO.MemoryStream

                ''Create XML Writer
                Dim xWriter As XmlWriter = XmlWriter.Create(MS)


                ' Builds a Details document holding a Login block (User, Pass and, for the L and S
                ' talreVo types only, CompanyID) followed by a RequestCompanies block with an
                ' empty Search, which asks for the company list as a cheap round trip.
                xWriter.WriteStartElement("Details")
                xWriter.WriteStartElement("Login")
                xWriter.WriteElementString("User", talreVoConnectionInfo.username)
                xWriter.WriteElementString("Pass", talreVoConnectionInfo.password)
                If talreVoConnectionInfo.talreVoType = "L" Or talreVoConnectionInfo.talreVoType = "S" Then
                    xWriter.WriteElementString("CompanyID", simprolite_ID)
                End If
                xWriter.WriteEndElement()

                xWriter.WriteStartElement("RequestCompanies")
                xWriter.WriteElementString("Search", "")
                xWriter.WriteEndElement()


                'End TalreVo
                xWriter.WriteEndElement()



                'Close writer and cleanup
                xWriter.Close()
                Dim TEST_RESPONSE As String
                ' The request is read back from the MemoryStream that the writer filled, so the
                ' writer must be closed first to flush it.
                TEST_RESPONSE = common.getsimPROResponse(MS, False, "", "", Nothing, True, False, False)
                ' Drops anything before the first "<"; a reply with no "<" makes IndexOf return
                ' -1, Substring then throws, and the Catch below shows that message and stops the
                ' load.
                TEST_RESPONSE = TEST_RESPONSE.Substring(TEST_RESPONSE.IndexOf("<"))
                ' InStr returns the match position, so any position above zero counts as True; an
                ' empty company list and a bad login are the only two replies that stop the load
                ' here.
                If InStr(TEST_RESPONSE, "No companies returned.") Then

                    MsgBox("No companies returned. Please call Northwind support.")
                    txttoadd = "No companies returned."
                    common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
                    If debug = True Then
                        common.write_debug("No companies returned. Please call Northwind support.")
                    End If
                    Exit Sub
                ElseIf InStr(TEST_RESPONSE, "Account details specified are incorrect") Then
                    MsgBox("Incorrect username/password specified." & vbCrLf & "Please go to the Setup tab and re-type your talreVo username and password, then save your settings.")
                    txttoadd = "Account details specified are incorrect"
                    common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
                    If debug = True Then
                        common.write_debug("Communications check with talreVo Failed - Incorrect username/password specified.")
                    End If
                    Exit Sub

                End If
            Catch ex As Exception
                MsgBox(ex.Message)
                Exit Sub
            End Try
        End If

        If debug = True Then
            common.write_debug("Communications check with talreVo Successful")
        End If

        ' Buttons stay disabled from here until enable_buttons near the end, so the early exit for
        ' "Multiples" below has to re-enable them one by one.
        Call common.disable_buttons()

        ' Both the load and post ID lists are emptied so that records from an earlier load cannot
        ' be carried into this one or posted twice.
        invoiceIDs.Clear()
        clientIDs.Clear()
        employeeIDs.Clear()
        supplierIDs.Clear()
        contractorIDs.Clear()

        postinvoiceIDs.Clear()
        postclientIDs.Clear()
        postemployeeIDs.Clear()
        postsupplierIDs.Clear()
        postcontractorIDs.Clear()

        ' Error labels are reset to white so that a colour left by a previous run does not show
        ' against the new data.
        lbl_clients_error.BackColor = Color.White
        lbl_coninv_error.BackColor = Color.White
        lbl_emp_error.BackColor = Color.White
        lbl_inv_error.BackColor = Color.White
        lbl_supinv_error.BackColor = Color.White
        lbl_sup_error.BackColor = Color.White
        lbl_invpay_error.BackColor = Color.White
        lbl_inventory_error.BackColor = Color.White

        ' "Multiples" means no single talreVo company is chosen; the load stops and undoes the
        ' disabled buttons and the wait panel by hand.
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            txttoadd = "Warning: You must choose a talreVo company on the main page first."
            common.writeLogToTalreVo("", "Warning", txttoadd, AppLogEnum.Warning_Result, "")
            btn_post_data.Enabled = True
            btn_load_data.Enabled = True
            btn_search_data.Enabled = True
            btn_exit.Enabled = True
            btn_setup_exit.Enabled = True
            btn_save_settings.Enabled = True
            btn_test_connection.Enabled = True

            panel_please_wait.Visible = False
            Label12.Visible = False
            Label13.Visible = False
            Exit Sub
        End If

        ' DoEvents lets the form repaint between steps, because the whole load runs on the UI
        ' thread.
        Application.DoEvents()

        Call clear_grid()

        lbl_action.Text = "Downloading Information from talreVo"
        Application.DoEvents()

        If debug = True Then
            common.write_debug("Getting Information from talreVo")
        End If

        ' Every ticked category is fetched with the same "export" call, one after another, before
        ' any processing starts; the processing block below then reads the xml_* strings for each
        ' category.
        If cb_clients.Checked = True Then
            If debug = True Then
                common.write_debug("  Clients")
            End If
            Call common.get_xml_from_talreVo("Clients", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_suppliers.Checked = True Then
            If debug = True Then
                common.write_debug("  Suppliers")
            End If
            Call common.get_xml_from_talreVo("Suppliers", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_contractors.Checked = True Then
            If debug = True Then
                common.write_debug("  Contractors")
            End If
            Call common.get_xml_from_talreVo("Contractors", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_employees.Checked = True Then
            If debug = True Then
                common.write_debug("  Employees")
            End If
            Call common.get_xml_from_talreVo("Employees", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_invoices.Checked = True Then
            If debug = True Then
                common.write_debug("  Invoices")
            End If
            Call common.get_xml_from_talreVo("Invoices", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_payments.Checked = True Then
            If debug = True Then
                common.write_debug("  Payments")
            End If
            Call common.get_xml_from_talreVo("Payments", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_sup_inv.Checked = True Then
            If debug = True Then
                common.write_debug("  Supplier Invoices")
            End If
            Call common.get_xml_from_talreVo("Supplier Invoices", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_con_inv.Checked = True Then
            If debug = True Then
                common.write_debug("  Contractor Invoices")
            End If
            Call common.get_xml_from_talreVo("Contractor Invoices", "export", False, False, "", "", False, False, False, False, False, False)
        End If
        If cb_inventory.Checked = True Then
            If debug = True Then
                common.write_debug("  Inventory Journals")
            End If
            Call common.get_xml_from_talreVo("Inventory Journals", "export", False, False, "", "", False, False, False, False, False, False)
        End If

        ' datatotalcount is the running total across all fetched categories; it is logged and used
        ' as the progress bar maximum before being reset to zero further down.
        txttoadd = "Total of " & Search_Data.datatotalcount.ToString & " records found"
        common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.App_Info_result, "")

        ProgressBar1.Maximum = Search_Data.datatotalcount
        lbl_data_found.Visible = True

        'If JSON is enabled, no XML to process
        If V11 = False Then

            ' Each category is processed only when its box is still ticked and its XML string is
            ' non-empty, so a category that returned nothing is skipped. And does not
            ' short-circuit, but both operands are cheap and free of side effects.
            If cb_clients.Checked = True And xml_client <> "" Then
                'send it all off for processing
                lbl_action.Text = "Processing Clients"
                Application.DoEvents()
                Call common.process_xml("Clients", xml_client, False, False, False)
            End If

            If cb_suppliers.Checked = True And xml_supplier <> "" Then
                lbl_action.Text = "Processing Suppliers"
                Application.DoEvents()
                Call common.process_xml("Suppliers", xml_supplier, False, False, False)
            End If

            If cb_contractors.Checked = True And xml_contractor <> "" Then
                lbl_action.Text = "Processing Contractors"
                Application.DoEvents()
                Call common.process_xml("Contractors", xml_contractor, False, False, False)
            End If

            If cb_employees.Checked = True And xml_employee <> "" Then
                lbl_action.Text = "Processing Employees"
                Application.DoEvents()
                Call common.process_xml("Employees", xml_employee, False, False, False)
            End If

            If cb_invoices.Checked = True And xml_invoices <> "" Then
                lbl_action.Text = "Processing Invoices"
                Application.DoEvents()
                Call common.process_xml("Invoices", xml_invoices, False, False, False)
            End If

            If cb_payments.Checked = True And xml_payments <> "" Then
                lbl_action.Text = "Processing Payments"
                Application.DoEvents()
                Call common.process_xml("Payments", xml_payments, False, False, False)
            End If

            If cb_sup_inv.Checked = True And xml_supinv <> "" Then
                lbl_action.Text = "Processing Supplier Invoices"
                Application.DoEvents()
                Call common.process_xml("Supplier Invoices", xml_supinv, False, False, False)
            End If

            If cb_con_inv.Checked = True And xml_coninv <> "" Then
                lbl_action.Text = "Processing Contractor Invoices"
                Application.DoEvents()
                Call common.process_xml("Contractor Invoices", xml_coninv, False, False, False)
            End If

            If cb_inventory.Checked = True And xml_journal <> "" Then
                lbl_action.Text = "Processing Inventory Journals"
                Application.DoEvents()
                Call common.process_xml("Inventory Journals", xml_journal, False, False, False)
            End If


        End If

        ' The total is reset once it has been used, so the next load counts from zero rather than
        ' adding to this run's total.
        Search_Data.datatotalcount = 0

        Dim count_rows As Int16
        count_rows = dgv_view_data.Rows.Count

        ' Counts the grid rows before show_loaded_counts copies the loaded totals into the post
        ' counts and labels.
        count_datagrid(False)

        show_loaded_counts()

        ' stopme is set by the Stop button; if it was pressed at any point during the load, the
        ' grid is cleared rather than left half-filled.
        If stopme = True Then
            Call clear_grid()
        End If

        common.enable_buttons()
        hide_loading_panel()


    End Sub
    ''' <summary>
    ''' Takes the counts of what was just loaded or found as the counts to post, shows them and
    ''' leaves Post ready.
    ''' </summary>
    Public Sub show_loaded_counts()
        ' Suppliers and contractors share one post count and one label, so 3 suppliers and 2
        ' contractors give a supplier_count of 5.
        client_count = xml_client_count
        supplier_count = xml_supplier_count + xml_contractor_count
        employee_count = xml_employee_count
        invoice_count = xml_invoices_count
        payment_count = xml_payments_count
        supplierInv_count = xml_supinv_count
        contractorInv_count = xml_coninv_count
        ' The job count is carried over for posting but has no loaded label of its own.
        job_count = xml_jobs_count
        inventory_count = xml_journal_count

        lbl_clients_loaded.Text = xml_client_count
        lbl_sup_loaded.Text = xml_supplier_count + xml_contractor_count
        lbl_emp_loaded.Text = xml_employee_count
        lbl_inv_loaded.Text = xml_invoices_count
        lbl_invpay_loaded.Text = xml_payments_count
        lbl_supinv_loaded.Text = xml_supinv_count
        lbl_coninv_loaded.Text = xml_coninv_count
        lbl_inventory_loaded.Text = xml_journal_count

        ' Data_Exists and the enabled Post button together mark that a load has finished and there
        ' is data to post.
        Data_Exists = "Yes"

        btn_post_data.Enabled = True
    End Sub
    ''' <summary>
    ''' Shows the raw talreVo data for the selected grid row, read from the "JSON" key of the
    ''' NameValueCollection stored in column 5.
    ''' </summary>
    Private Sub ShowXMLFromTalreVoToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowXMLFromTalreVoToolStripMenuItem1.Click


        Dim row As Integer
        Dim xml As String
        row = dgv_view_data.CurrentCell.RowIndex
        Dim t As Object = dgv_view_data.Item(0, dgv_view_data.CurrentCell.RowIndex)

        Dim myCollection As New System.Collections.Specialized.NameValueCollection
        myCollection = dgv_view_data.Item(5, dgv_view_data.CurrentCell.RowIndex).Value

        xml = myCollection.Item("JSON")

        ' On the XML path an indented layout is tried first; if that throws, a plain text split is
        ' used instead.
        If V11 = False Then

            Try
                Dim sb As New StringBuilder(xml)
                Dim sw As New StringWriter(sb)
                Dim xtw As New XmlTextWriter(sw)

                xtw.Formatting = System.Xml.Formatting.Indented
                xtw.Flush()

                xml = sw.ToString

                sw.Close()

            Catch ex As Exception
                Try
                    ' Puts every tag on its own line, then joins closing tags back onto the line
                    ' before them; "<a><b>1</b></a>" becomes "<a>", "<b>1</b>" on a new line and
                    ' "</a>" on a new line, and the second replace turns that into "<a>" followed
                    ' by "<b>1</b></a>".
                    xml = xml.Replace("><", ">" & vbCrLf & "<")
                    xml = xml.Replace(">" & vbCrLf & "</", "><")
                Catch ex2 As Exception
                End Try

            End Try
        End If
        With ViewData
            .Label1.Text = "Data Imported From talreVo"
            .TextBox1.Text = xml
            .Show()
        End With

    End Sub
    ''' <summary>
    ''' Settings are saved before closing, and doClose is set before Close so that it is already
    ''' True when the form's closing handlers run.
    ''' </summary>
    Private Sub btn_exit_settings_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_setup_exit.Click
        Call save_talrevoQBsettings(True)
        doClose = True
        Me.Close()
    End Sub
    Private Sub txt_talrevo_server_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_talrevo_server.TextChanged
        ' The host is updated on every keystroke, so talreVoConnectionInfo always matches the text
        ' box even if settings are not saved.
        talreVoConnectionInfo.host = txt_talrevo_server.Text
    End Sub
    Private Sub lbl_inventory_loaded_TextChanged(ByVal sender As System.Object, ByVal e As EventArgs) Handles lbl_inventory_loaded.TextChanged
    End Sub
    ''' <summary>
    ''' Shows the QuickBooks request built for the selected row, read from the "XML" key of the same
    ''' column 5 collection.
    ''' </summary>
    Private Sub ShowSQLStatementToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ShowXMLStatementToolStripMenuItem.Click


        Dim row As Integer
        Dim xml As String
        row = dgv_view_data.CurrentCell.RowIndex
        Dim t As Object = dgv_view_data.Item(0, dgv_view_data.CurrentCell.RowIndex)


        Dim myCollection As New System.Collections.Specialized.NameValueCollection
        myCollection = dgv_view_data.Item(5, dgv_view_data.CurrentCell.RowIndex).Value

        xml = myCollection.Item("XML")

        With ViewData
            .Label1.Text = "XML to insert into QuickBooks"
            .TextBox1.Text = xml
            .Show()
        End With

    End Sub


    ''' <summary>
    ''' Shows or hides the four proxy text boxes and their four labels together, then writes the
    ''' on/off flag, server, user name and encrypted password to the "PROXY" ini section; the port
    ''' is saved only by its own TextChanged handler.
    ''' </summary>
    Private Sub cb_proxy_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cb_proxy.CheckedChanged
        Dim value As String

        If cb_proxy.Checked = True Then
            txt_proxy.Visible = True
            txt_proxyport.Visible = True
            txt_proxyPass.Visible = True
            txt_proxyUN.Visible = True
            Label2.Visible = True
            Label3.Visible = True
            Label4.Visible = True
            Label6.Visible = True
            value = "true"

            common.writeLogToTalreVo("", "Info", "Proxy Settings Turned On", AppLogEnum.App_Info_result, "")

        Else
            txt_proxy.Visible = False
            txt_proxyport.Visible = False
            txt_proxyPass.Visible = False
            txt_proxyUN.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label6.Visible = False
            value = "false"

            common.writeLogToTalreVo("", "Info", "Proxy Settings Turned Off", AppLogEnum.App_Info_result, "")

        End If

        common.iniSave("PROXY", "ON", value)
        common.iniSave("PROXY", "SERVER", txt_proxy.Text)
        common.iniSave("PROXY", "UN", txt_proxyUN.Text)
        ' The password is never written in plain text; it always goes through Crypto.Encrypt, both
        ' here and in the password TextChanged handler.
        common.iniSave("PROXY", "PASS", Crypto.Encrypt(txt_proxyPass.Text, "PLACEHOLDER_KEY_"))

    End Sub
    Private Sub txt_proxy_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_proxy.TextChanged

        ' Each proxy field is saved on every keystroke, so the ini file always matches the boxes
        ' without needing a Save button.
        common.iniSave("PROXY", "SERVER", txt_proxy.Text)

    End Sub
    Private Sub txt_proxyUN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_proxyUN.TextChanged

        common.iniSave("PROXY", "UN", txt_proxyUN.Text)

    End Sub
    Private Sub txt_proxyPass_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_proxyPass.TextChanged

        common.iniSave("PROXY", "PASS", Crypto.Encrypt(txt_proxyPass.Text, "PLACEHOLDER_KEY_"))

    End Sub
    Private Sub txt_proxyport_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_proxyport.TextChanged

        common.iniSave("PROXY", "PORT", txt_proxyport.Text)

    End Sub
    Private Sub fix_inventory_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub
    Private Sub txt_history_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_history.TextChanged
        ' Keeps the latest log text in view whenever the history box changes, including the full
        ' file append done by the past-logs viewer.
        txt_history.ScrollToCaret()

    End Sub
    Private Sub btn_stop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_stop.Click

        ' Only sets the flag that the load handler checks at its end, so the work under way is not
        ' interrupted; the button is disabled so it cannot be pressed again.
        stopme = True

        btn_stop.Enabled = False

    End Sub
    ''' <summary>
    ''' Ticks or unticks the select box in column 3 for every editable row whose type in column 0
    ''' matches the chosen radio button, paired with a second type where one applies, so Invoices
    ''' also covers Credit rows and Suppliers also covers Contractor rows.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged

        Dim type As String = ""
        Dim type2 As String = ""

        If rb_vd_clients.Checked = True Then
            type = "Client"
        End If

        If rb_vd_contractor_inv.Checked = True Then
            type = "Contractor Invoice"
        End If

        If rb_vd_employees.Checked = True Then
            type = "Employee"
        End If

        If rb_vd_invoice_payment.Checked = True Then
            type = "Payment"
        End If

        If rb_vd_invoices.Checked = True Then
            type = "Invoice"
            type2 = "Credit"
        End If

        If rb_vd_suppliers.Checked = True Then
            type = "Supplier"
            type2 = "Contractor"
        End If

        If rb_vd_supplier_invoice.Checked = True Then
            type = "Supplier Invoice"
            type2 = "Supplier Credit"
        End If

        ' Values are written as the strings "True" and "False", and read-only rows are never
        ' changed, so records locked in the grid keep their state.
        If CheckBox1.Checked = False Then

            For i As Int16 = 0 To dgv_view_data.RowCount - 1

                ' With no type radio selected, type stays empty and every editable row in the grid
                ' is changed.
                If type <> "" Then
                    If dgv_view_data.Item(0, i).Value = type And dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "False"
                    End If
                    If type2 <> "" Then
                        If dgv_view_data.Item(0, i).Value = type2 And dgv_view_data.Item(3, i).ReadOnly = False Then
                            dgv_view_data.Item(3, i).Value = "False"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "False"
                    End If
                End If
            Next

        End If

        If CheckBox1.Checked = True Then
            For i As Int16 = 0 To dgv_view_data.RowCount - 1

                If type <> "" Then
                    If dgv_view_data.Item(0, i).Value = type And dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "True"
                    End If
                    If type2 <> "" Then
                        If dgv_view_data.Item(0, i).Value = type2 And dgv_view_data.Item(3, i).ReadOnly = False Then
                            dgv_view_data.Item(3, i).Value = "True"
                        End If
                    End If
                Else
                    If dgv_view_data.Item(3, i).ReadOnly = False Then
                        dgv_view_data.Item(3, i).Value = "True"
                    End If
                End If
            Next
        End If
        dgv_view_data.Update()
        dgv_view_data.Refresh()
    End Sub
    ''' <summary>
    ''' Builds the warning text from the ticked boxes; with clients and employees ticked, the text
    ''' gets "CLIENT", SUPPLIER is then not found, so the ElseIf adds " and EMPLOYEE" to give
    ''' "CLIENT and EMPLOYEE".
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs)

        If cb_talrevo_company.Enabled = True Then
            If cb_talrevo_company.Text = "" Then
                MsgBox("Please select a talreVo company from the Main tab before doing a talreVo update")
                Exit Sub
            End If
        End If

        Dim create_contacts As DialogResult

        Dim questiontext As String
        questiontext = "WARNING!!" & vbCrLf & "This will update all of the "
        If cb_clients.Checked = True Then
            questiontext = questiontext & "CLIENT"
        End If
        If cb_suppliers.Checked = True Then
            If InStr(questiontext, "CLIENT") Then
                questiontext = questiontext & ", SUPPLIER"
            Else
                questiontext = questiontext & "SUPPLIER"
            End If
        End If
        If cb_employees.Checked = True Then
            If InStr(questiontext, "CLIENT") And InStr(questiontext, "SUPPLIER") Then
                questiontext = questiontext & ", and EMPLOYEE"
            ElseIf InStr(questiontext, "CLIENT") = 0 Or InStr(questiontext, "SUPPLIER") = 0 Then
                questiontext = questiontext & " and EMPLOYEE"
            Else
                questiontext = questiontext & " EMPLOYEE"
            End If
        End If
        questiontext = questiontext & " information from QuickBooks into talreVo.  This will overwrite any existing information in the existing cards." & vbCrLf
        questiontext = questiontext & "Do you want to continue?"

        create_contacts = MsgBox(questiontext, vbYesNo, "talreVo Update Warning")

        ' Answering No returns before any state is changed, so import_string and the progress list
        ' keep their old contents.
        If create_contacts = vbNo Then
            Exit Sub
        End If

        ' The import summary and progress list are cleared so the final message shows only this
        ' run.
        import_string = ""
        initial_import_progress.Clear()


        If create_contacts = DialogResult.Yes Then
            panel_import.Visible = True
            Application.DoEvents()

            Application.DoEvents()

            Application.DoEvents()

        End If

        panel_import.Visible = False

        ' When companies are listed, the log file name carries the selected company text with
        ' spaces turned into underscores; otherwise the plain file name is shown.
        If cb_talrevo_company.Items.Count > 0 Then
            MsgBox("Update finished." & vbCrLf & import_string & vbCrLf & "Update log 'talreVo_to_MYOB_updatelog" & cb_talrevo_company.SelectedText.Replace(" ", "_") & ".txt' can be found on your desktop.")
        Else
            MsgBox("Update finished." & vbCrLf & import_string & vbCrLf & "Update log 'talreVo_to_MYOB_updatelog.txt' can be found on your desktop.")
        End If

    End Sub
    Private Sub btn_viewDataOptions_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_viewDataOptions.Click
        ' Opens the options form whose NumericUpDown and CheckBox values the load handler restores
        ' from the ini file.
        viewDataTabOptions.Show()

    End Sub
    Private Sub Button4_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        With OpenFileDialog3
            .InitialDirectory = "C:\"
            .Title = "Please select your QuickBooks Export File"
            .Filter = "QuickBooks Export File (*.txt)|*.txt"
            .ShowDialog()
        End With

    End Sub
    ''' <summary>
    ''' One handler can serve several combo boxes because the ini key is taken from the sender's
    ''' name, under the "VERSION" section.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs)

        Dim CB As ComboBox
        CB = sender
        common.iniSave("VERSION", CB.Name, CB.SelectedIndex)

    End Sub
    Private Sub tb_financeChargeCategory_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tb_financeChargeCategory.TextChanged

        Dim CB As TextBox
        CB = sender

        ' The section name joins host and company, for example "srv_A" for host "srv" and company
        ' "A", so each server and company pair keeps its own value.
        common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, CB.Name, CB.Text)

    End Sub
    Private Sub Button7_Click(sender As Object, e As EventArgs)

        MsgBox("Are you sure?", vbYesNo, "Are you sure?")

    End Sub
    Private Sub CheckBox2_CheckedChanged_1(sender As Object, e As EventArgs) Handles cb_skipRecordsCheck.CheckedChanged


    End Sub
    ''' <summary>
    ''' Opens a past log in the history box, trying to read the file name, minus its four-character
    ''' extension such as ".log", as a date for the date label.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_pastLogs.Click


        With OpenFileDialog6
            .InitialDirectory = settingsPath & "\Logs"
            .Title = "Locate Log File to Open"
            .Filter = "Log Files (*.log)|*.Log|Text Files (*.txt)|*.txt"
        End With

        txt_history.Clear()

        Dim result As Windows.Forms.DialogResult
        result = OpenFileDialog6.ShowDialog()
        Dim FILE_NAME As String

        If result = Windows.Forms.DialogResult.OK Then
            FILE_NAME = OpenFileDialog6.FileName.ToString()

            Dim file As String
            Dim out As String
            file = System.IO.Path.GetFileName(FILE_NAME)

            Try
                ' If the name does not parse as a date, CDate throws and the label shows the full
                ' path instead.
                out = FormatDateTime(CDate(file.Substring(0, file.Length - 4)), vbShortDate)
                lbl_logDate.Text = out
            Catch ex As Exception
                lbl_logDate.Text = FILE_NAME
                Exit Try
            End Try

            ' The filter is reset to its first option before the file is loaded so the whole log
            ' is shown.
            cb_history_filter.SelectedIndex = 0 'default filter option

            If (System.IO.File.Exists(FILE_NAME)) Then
                Dim objReader As System.IO.StreamReader
                objReader = System.IO.File.OpenText(FILE_NAME)
                ' The whole file is appended in one read; since the box was cleared above, it
                ' holds only this log, and the append triggers the scroll-to-caret handler.
                txt_history.AppendText(objReader.ReadToEnd())
                objReader.Close()
            End If

        End If

    End Sub
    Private Sub addBuilds_Click(sender As Object, e As EventArgs) Handles addBuilds.Click
        chooseTalrevoHosts.Show()
    End Sub

End Class
