' Inventory journal export to QuickBooks and the talreVo connection settings screen.
' post_inventory_journals walks the grid rows, checks each inventory journal against QuickBooks
' with getQBInventoryJournal, adds the missing ones through getQBReply, logs each outcome to
' talreVo, and flags posted records through Search_Data. When the loop ends it calls
' save_inv_journal, which appends the shared inv_journal_track text to a monthly CSV. The type,
' username, password and server handlers copy edits into the shared talreVoConnectionInfo and
' persist them with common.iniSave under the key from common.getHostKey. The other handlers open
' per-type XML logs in Notepad and switch the flag_ fields between select-all and individual
' selection.
Option Explicit On

Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports INIFileParser
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports System.Linq

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form





    ''' <summary>
    ''' The parameter list matches a certificate validation callback; it accepts only when
    ''' sslPolicyErrors is exactly None, so any name mismatch, chain error or missing certificate
    ''' returns False.
    ''' </summary>
    Public Function ValidateCertificate(ByVal sender As Object, ByVal certificate As System.Security.Cryptography.X509Certificates.X509Certificate, ByVal chain As System.Security.Cryptography.X509Certificates.X509Chain, ByVal sslPolicyErrors As System.Net.Security.SslPolicyErrors) As Boolean
        Return sslPolicyErrors = System.Net.Security.SslPolicyErrors.None
    End Function

    ''' <summary>
    ''' Only ticking the box is guarded; unticking needs no confirmation.
    ''' </summary>
    Private Sub CheckBox13_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles cb_inventory.CheckedChanged

        If cb_inventory.Checked = True Then
            If MsgBox("WARNING!" & vbCrLf & vbCrLf &
                      "This option changes the timing of Profit & Loss calculations in QuickBooks." & vbCrLf & vbCrLf &
                      "Please speak to your accountant before enabling this option." & vbCrLf & vbCrLf &
                      "For a technical description of what this option does, please call Fabrikam Group" & vbCrLf &
                      "and speak to an accounts trainer." & vbCrLf & vbCrLf &
                      "** Inventory tracking must also be enabled in talreVo." & vbCrLf, MsgBoxStyle.OkCancel,
                      "Inventory Tracking") = MsgBoxResult.Cancel Then
                ' Resetting Checked raises this handler again, but the box is now unticked, so the
                ' outer If is skipped and the handler does not loop.
                cb_inventory.Checked = False
            End If
        End If

    End Sub
    ''' <summary>
    ''' Posts every loaded inventory journal row to QuickBooks, skipping journals that already
    ''' exist. Successful ones are flagged in talreVo unless test mode is on.
    ''' </summary>
    Public Sub post_inventory_journals()

        ' The label text doubles as this run's exception counter; later lines add to it through
        ' implicit string-to-number conversion.
        lbl_inventory_error.Text = 0
        lbl_inventory_error.BackColor = Color.White

        If debug = True Then
            common.write_debug("------------------------------")
        End If
        If debug = True Then
            common.write_debug("Exporting Inventory Journals")
        End If

        ' flag decides whether the current row is marked as exported in talreVo; it is reset for
        ' every row so a previous row's result never carries over.
        Dim flag As Boolean = False

        Dim row_count As Integer = 0
        For Each dr As DataGridViewRow In dgv_view_data.Rows

            ' stopme is checked before each row, so a stop request halts posting between rows;
            ' save_inv_journal and the finish log still run afterwards.
            If stopme = True Then
                Exit For
            End If

            Dim t4 As dgvcbcell = dr.Cells(2)
            Dim t5 As dgvcbcell = dr.Cells(3)

            Dim ID As String = ""
            ' Cell 5 holds a NameValueCollection; if it is Nothing, the lookup throws, the error
            ' is swallowed and ID stays empty for the logging and flagging below.
            Dim nvc As New Specialized.NameValueCollection
            nvc = dr.Cells(5).Value
            Try
                ID = nvc("RecordNumber")
            Catch ex As Exception

            End Try

            flag = False

            Try
                ' Only rows whose first cell reads "Inventory" are posted or counted; for any
                ' other row flag stays False, so nothing is flagged for it.
                If dr.Cells(0).Value = "Inventory" Then
                    row_count = row_count + 1
                    ' With row_count 3 and inventory_count 10 the label reads "Exporting 3 of 10".
                    lbl_inventory_loaded.Text = "Exporting " & row_count.ToString & " of " & inventory_count
                    ' DoEvents lets the label repaint and lets a stop control set stopme during
                    ' the loop.
                    Application.DoEvents()

                    ' Cell 7 holds the request object that is serialised for QuickBooks, and cell
                    ' 8 holds the result whose JournalNoString is used for the duplicate check and
                    ' for logging.
                    Dim inventoryJournal As QBXMLInventoryJournal = dr.Cells(7).Value
                    Dim inventoryJournalResult As InventoryJournalResult = dr.Cells(8).Value

                    Dim reply As String = ""
                    Dim exists As QBRecordInfo

                    ' A failed lookup ends the whole loop, not just this row; the rows after it
                    ' are left unposted.
                    exists = getQBInventoryJournal(inventoryJournalResult.JournalNoString)
                    If exists.isError = True Then
                        common.writeLogToTalreVo(inventoryJournalResult.JournalNoString, "Inventory Journal", "Inventory Journal Not Posted", AppLogEnum.Failed_Result, "")
                        Exit For
                    End If
                    If exists.Exists = False Then
                        ' The journal is serialised as a JournalEntryAdd request, and the raw
                        ' reply text is kept for the status check below.
                        reply = getQBReply(common.generateQBXML(Of QBXMLInventoryJournal)(inventoryJournal, "JournalEntryAdd"), False)
                    Else
                        txttoadd = "[Duplicate Record found in QuickBooks]"
                        common.writeLogToTalreVo(inventoryJournalResult.JournalNoString, "Inventory Journal", txttoadd, AppLogEnum.Warning_Result, "")
                        ' A duplicate is treated as a success reply, so it goes through the
                        ' success branch below. In test mode that branch clears flag;
                        ' otherwise the value chosen here is kept.
                        reply = "statusCode=""0"""
                        If cb_flagondup.Checked = True Then
                            flag = True
                        Else
                            flag = False
                        End If

                    End If


                    ' Success is detected by finding statusCode="0" in the raw reply text. Traced
                    ' outcomes: a new record outside test mode sets flag True, test mode always
                    ' sets it False, and a duplicate outside test mode keeps the cb_flagondup
                    ' choice.
                    If reply.Contains("statusCode=""0""") Then
                        If cb_testmode.Checked = True Then
                            If debug = True Then
                                common.write_debug("TEST MODE - RECORD NOT FLAGGED")
                            End If

                            flag = False
                        ElseIf exists.Exists = False Then

                            flag = True
                        End If
                    Else
                        Dim err As New QBErrorInfo
                        ' The error details are parsed from the JournalEntryAddRs element of the
                        ' reply and are used for both the debug line and the talreVo failure log.
                        err = getQBError("JournalEntryAddRs", reply)
                        If debug = True Then
                            common.write_debug("A non exception error Occured Adding Inventory Journal: " + err.statusSeverity.ToUpper + " - (" + err.statusCode + ")" + err.statusMessage)
                        End If

                        ' Rejected replies are counted on lbl_inv_error, while exceptions are
                        ' counted on lbl_inventory_error further down; with "2" in the label, "2"
                        ' + 1 gives 3.
                        lbl_inv_error.Text = lbl_inv_error.Text + 1
                        If lbl_inv_error.Text >= 1 Then
                            lbl_inv_error.BackColor = Color.Red
                        Else
                            lbl_inv_error.BackColor = Color.Silver

                        End If

                        flag = False
                        common.writeLogToTalreVo(inventoryJournalResult.JournalNoString, "Inventory Journal", err.statusSeverity.ToUpper + " - (" + err.statusCode + ")" + err.statusMessage, AppLogEnum.Failed_Result, "")
                    End If


                End If


                ' Flagging happens only after the QuickBooks step has succeeded, or after a
                ' duplicate was found with cb_flagondup ticked.
                If flag = True Then

                    Dim nvc_flag As New Specialized.NameValueCollection
                    ' V11 selects the flagging call: the v11 path passes the ID after RegexObj
                    ' removes its matches, while the v10 path passes the raw ID.
                    If V11 = True Then
                        nvc_flag = Search_Data.v11Flag("Inventory Journals", RegexObj.Replace(ID, ""))

                    Else
                        nvc_flag = Search_Data.v10Flag("InventoryJournal", ID, Nothing)
                    End If
                    ' An empty Warning means flagging produced nothing to report; otherwise the
                    ' warning is logged with a result code chosen by whether Flagged came back as
                    ' "1".
                    If nvc_flag("Warning") <> "" Then

                        common.writeLogToTalreVo(ID, "Inventory Journal", nvc_flag("Warning"), If(nvc_flag("Flagged") = "1", 6, 7), "")
                        If debug = True Then
                            common.write_debug(nvc_flag("Warning"))
                        End If
                    End If

                End If

            Catch ex As Exception
                ' Any exception while handling a row is logged against that row's ID and counted,
                ' and the loop moves on to the next row instead of stopping.
                txttoadd = "Error Posting: " + ex.Message
                common.writeLogToTalreVo(ID, "Inventory Journal", txttoadd, AppLogEnum.Failed_Result, "")

                lbl_inventory_error.Text = lbl_inventory_error.Text + 1
                If lbl_inventory_error.Text >= 1 Then
                    lbl_inventory_error.BackColor = Color.Red
                Else
                    lbl_inventory_error.BackColor = Color.White

                End If
                Continue For
            End Try


        Next

        ' Runs after every exit from the loop (normal end, stop request or lookup failure), so
        ' whatever inv_journal_track holds is always written out.
        save_inv_journal()


        common.writeLogToTalreVo("", "Info", "Finished sending Inventory Journals at " & Now.ToString, AppLogEnum.App_Info_result, "")

    End Sub
    ''' <summary>
    ''' The file name uses the current month and year despite the variable name: month 3 is padded
    ''' to "03", giving year_03.csv in the invlogs folder under path.
    ''' </summary>
    Public Function save_inv_journal()

        Dim lastmonth As Integer = Today.Month
        Dim year As Integer = Today.Year
        Dim strLastmonth As String = lastmonth.ToString.PadLeft(2, "0")
        ' If the folder cannot be created, the user sees the reason and the function returns False
        ' without writing anything.
        If Not System.IO.Directory.Exists(path & "\invlogs\") Then
            Try
                System.IO.Directory.CreateDirectory(path & "\invlogs\")
            Catch ex As Exception
                MsgBox("Couldn't create directory '" & path & "\invlogs\'" & vbCrLf.ToString & ex.Message.ToString)
                Return False
            End Try
        End If
        Dim outstr As String = "Journal Number, Journal Date, Memo, Credit Account Number, Credit Amount (ExTax), Debit Account Number, Debit Amount (ExTax)"
        ' An existing monthly file is appended to with no header and no extra line break, so
        ' inv_journal_track must supply its own line endings.
        If File.Exists(path & "\invlogs\" & year & "_" & strLastmonth & ".csv") Then

            Using sw As StreamWriter = File.AppendText(path & "\invlogs\" & year & "_" & strLastmonth & ".csv")
                sw.Write(inv_journal_track)
                sw.Flush()
                sw.Close()
            End Using


        Else


            ' A new file gets the column header first, then the tracked journal text followed by a
            ' line break.
            Dim objWriter As New System.IO.StreamWriter(path & "\invlogs\" & year & "_" & strLastmonth & ".csv")



            objWriter.WriteLine(outstr)
            objWriter.WriteLine(inv_journal_track)
            objWriter.Close()
        End If


        Return True
    End Function

    ''' <summary>
    ''' Index 0 selects type "E" and enables the contractor, inventory, currency and employee
    ''' options; indexes 1 to 3 select type "S", point fullHost at the streamline address and
    ''' disable those options. The index is also saved under VERSION/TYPE.
    ''' </summary>
    Private Sub ComboBox2_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cb_talrevo_type.SelectedIndexChanged

        If cb_talrevo_type.SelectedIndex = 0 Then

            talreVoConnectionInfo.talreVoType = "E"
            Label78.Text = "talreVo Server:"

            ' fullHost is built from whatever host is held when the type is switched; the server
            ' Leave handler only updates host, so fullHost is not rebuilt there.
            talreVoConnectionInfo.fullHost = "https://" & talreVoConnectionInfo.host

            ' Each of these Text assignments raises the matching TextChanged handler, which writes
            ' the new value back into talreVoConnectionInfo and the ini file.
            txt_talrevo_username.Text = ""
            txt_talrevo_password.Text = ""
            txt_talrevo_server.Text = ""
            talreVoConnectionInfo.talreVoTypeIndex = 0
            common.iniSave("VERSION", "TYPE", 0)
            txt_talrevo_username.Text = talreVoConnectionInfo.username
            txt_talrevo_password.Text = talreVoConnectionInfo.password
            txt_talrevo_server.Text = talreVoConnectionInfo.host

            cb_contractors.Enabled = True
            cb_con_inv.Enabled = True
            cb_inventory.Enabled = True
            cb_multiple_currencies.Enabled = True

            cb_employees.Enabled = True
        ElseIf cb_talrevo_type.SelectedIndex = 1 Then

            talreVoConnectionInfo.talreVoType = "S"

            Label78.Text = "Streamline Admin ID:"


            ' The streamline type copies simPROstreamline_webaddress into simPROlite_webaddress
            ' and uses it as fullHost, so the server text box does not decide the address for this
            ' type.
            simPROlite_webaddress = simPROstreamline_webaddress


            talreVoConnectionInfo.fullHost = simPROlite_webaddress


            txt_talrevo_username.Text = ""
            txt_talrevo_password.Text = ""
            txt_talrevo_server.Text = ""
            talreVoConnectionInfo.talreVoTypeIndex = 1
            common.iniSave("VERSION", "TYPE", 1)

            txt_talrevo_username.Text = talreVoConnectionInfo.username
            txt_talrevo_password.Text = talreVoConnectionInfo.password
            txt_talrevo_server.Text = talreVoConnectionInfo.host

            cb_contractors.Enabled = False
            cb_con_inv.Enabled = False
            cb_inventory.Enabled = False
            cb_multiple_currencies.Enabled = False
            cb_employees.Enabled = False
        ElseIf cb_talrevo_type.SelectedIndex = 2 Then

            talreVoConnectionInfo.talreVoType = "S"

            Label78.Text = "Streamline Admin ID:"


            simPROlite_webaddress = simPROstreamline_webaddress


            talreVoConnectionInfo.fullHost = simPROlite_webaddress


            txt_talrevo_username.Text = ""
            txt_talrevo_password.Text = ""
            txt_talrevo_server.Text = ""
            talreVoConnectionInfo.talreVoTypeIndex = 2
            common.iniSave("VERSION", "TYPE", 2)

            txt_talrevo_username.Text = talreVoConnectionInfo.username
            txt_talrevo_password.Text = talreVoConnectionInfo.password
            txt_talrevo_server.Text = talreVoConnectionInfo.host

            cb_contractors.Enabled = False
            cb_con_inv.Enabled = False
            cb_inventory.Enabled = False
            cb_multiple_currencies.Enabled = False
            cb_employees.Enabled = False
        ElseIf cb_talrevo_type.SelectedIndex = 3 Then

            talreVoConnectionInfo.talreVoType = "S"

            Label78.Text = "Streamline Admin ID:"


            simPROlite_webaddress = simPROstreamline_webaddress


            talreVoConnectionInfo.fullHost = simPROlite_webaddress


            txt_talrevo_username.Text = ""
            txt_talrevo_password.Text = ""
            txt_talrevo_server.Text = ""
            talreVoConnectionInfo.talreVoTypeIndex = 3
            common.iniSave("VERSION", "TYPE", 3)

            txt_talrevo_username.Text = talreVoConnectionInfo.username
            txt_talrevo_password.Text = talreVoConnectionInfo.password
            txt_talrevo_server.Text = talreVoConnectionInfo.host

            cb_contractors.Enabled = False
            cb_con_inv.Enabled = False
            cb_inventory.Enabled = False
            cb_multiple_currencies.Enabled = False
            cb_employees.Enabled = False
        End If



    End Sub
    ''' <summary>
    ''' CancelAsync only requests cancellation; the worker must see the request and stop by itself.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs)
        MYOBTest_worker.CancelAsync()
    End Sub

    Private Sub txt_talrevo_username_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_talrevo_username.TextChanged

        ' Writing the trimmed text raises TextChanged once more, but the text is then unchanged,
        ' so no further event follows.
        txt_talrevo_username.Text = Trim(txt_talrevo_username.Text)

        talreVoConnectionInfo.username = txt_talrevo_username.Text
        ' The username is stored per host key, so each key keeps its own saved login.
        common.iniSave("USERNAMES", common.getHostKey(), txt_talrevo_username.Text)

    End Sub

    Private Sub txt_talrevo_password_TextChanged(sender As System.Object, e As System.EventArgs) Handles txt_talrevo_password.TextChanged

        txt_talrevo_password.Text = Trim(txt_talrevo_password.Text)
        talreVoConnectionInfo.password = txt_talrevo_password.Text
        ' Only the encrypted form of the password goes to the ini file; the plain value stays in
        ' talreVoConnectionInfo.password for the current session.
        talreVoConnectionInfo.encPass = Crypto.Encrypt(talreVoConnectionInfo.password, "ENCRYPTION_KEY_PLACEHOLDER")
        common.iniSave("PASSWORDS", common.getHostKey(), talreVoConnectionInfo.encPass)

    End Sub
    Private Sub txt_talrevo_server_Leave(sender As Object, e As EventArgs) Handles txt_talrevo_server.Leave
        Dim hoststr As String = txt_talrevo_server.Text
        hoststr = hoststr.Replace("http://", "")
        hoststr = hoststr.Replace("https://", "")
        Dim QPos As Integer = hoststr.IndexOf("?")

        If QPos >= 0 Then
            Dim query As String = hoststr.Substring(QPos + 1)

            For Each assignment As String In query.Split("&")

                If assignment.Length > 0 Then
                    ' Only the text between the first and second "=" is taken, so "password=a=b"
                    ' yields "a".
                    Dim parts = assignment.Split("=")
                    If parts(0) = "username" AndAlso parts.Length > 1 Then
                        txt_talrevo_username.Text = parts(1)

                    End If
                    If parts(0) = "password" AndAlso parts.Length > 1 Then
                        txt_talrevo_password.Text = parts(1)

                    End If
                End If
            Next
        End If

        ' Everything from the first slash onward is dropped, which also removes any query that
        ' follows a path.
        Dim SlashPos As Integer = hoststr.IndexOf("/")

        If SlashPos >= 0 Then
            Dim rest As String = hoststr.Substring(SlashPos)
            hoststr = hoststr.Replace(rest, "")

        End If

        ' Setting the server text raises no handler of its own, so the host is saved here
        ' explicitly under HOSTS.
        txt_talrevo_server.Text = hoststr.Trim
        talreVoConnectionInfo.host = txt_talrevo_server.Text
        common.iniSave("HOSTS", common.getHostKey(), txt_talrevo_server.Text)

    End Sub


    ''' <summary>
    ''' The order of the list entries fixes which log opens: choosing "Inventory Journals" opens
    ''' xmllogInventory Journals.txt in settingsPath.
    ''' </summary>
    Private Sub btn_show_xml_data_Click(sender As System.Object, e As System.EventArgs) Handles btn_show_xml_data.Click
        Dim xmltype As String = ""

        selectXMLType.cb_xmltypes.Items.Clear()
        selectXMLType.cb_xmltypes.Items.Add("Clients")
        selectXMLType.cb_xmltypes.Items.Add("Suppliers")
        selectXMLType.cb_xmltypes.Items.Add("Employees")
        selectXMLType.cb_xmltypes.Items.Add("Contractors")
        selectXMLType.cb_xmltypes.Items.Add("Jobs")
        selectXMLType.cb_xmltypes.Items.Add("Invoices")
        selectXMLType.cb_xmltypes.Items.Add("Payments")
        selectXMLType.cb_xmltypes.Items.Add("Supplier Invoices")
        selectXMLType.cb_xmltypes.Items.Add("Contractor Invoices")
        selectXMLType.cb_xmltypes.Items.Add("Inventory Journals")
        ' The main form is activated and brought to the front before the modal picker is shown.
        Me.Activate()
        Me.BringToFront()

        If selectXMLType.ShowDialog = Windows.Forms.DialogResult.OK Then
            Dim chosenindex As Integer = selectXMLType.cb_xmltypes.SelectedIndex
            xmltype = selectXMLType.cb_xmltypes.Items.Item(chosenindex).ToString

            Dim logpath As String = settingsPath + "\" + "xmllog" + xmltype + ".txt"

            If File.Exists(logpath) Then
                Process.Start("notepad.exe", logpath)

            Else
                MsgBox("No XML Log has been created")
            End If
        End If

    End Sub


    ''' <summary>
    ''' CheckBox11 holds the select-all state and the button toggles it. Only the untick path calls
    ''' toggle_selectall_selectindividual, with False; count_datagrid(True) then runs in both cases.
    ''' </summary>
    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles btn_toggle_select.Click

        If CheckBox11.Checked = True Then
            CheckBox11.Checked = False
            btn_toggle_select.Text = "Tick All"

            toggle_selectall_selectindividual(False)

        Else
            CheckBox11.Checked = True
            btn_toggle_select.Text = "Un-Tick All"
        End If

        count_datagrid(True)
    End Sub

    ''' <summary>
    ''' Sets seven flag_ fields together, so the record types always switch between select-all and
    ''' individual selection as one group, and updates the label and tooltips to match. The return
    ''' value is always True.
    ''' </summary>
    Public Function toggle_selectall_selectindividual(Optional onoff As Boolean = True)

        If onoff = True Then
            Label8.Text = "Select all of:"
            flag_client = True
            ToolTip1.SetToolTip(rb_vd_clients, "Select All Clients only to import into QuickBooks")
            flag_supinv = True
            ToolTip1.SetToolTip(rb_vd_supplier_invoice, "Select All Supplier Invoices only to import into QuickBooks")
            flag_con = True
            ToolTip1.SetToolTip(rb_vd_employees, "Select All Employeesonly to import into QuickBooks")
            flag_invoice = True
            ToolTip1.SetToolTip(rb_vd_invoices, "Select All Invoices only to import into QuickBooks")
            flag_payment = True
            ToolTip1.SetToolTip(rb_vd_invoice_payment, "Select All Payments only to import into QuickBooks")
            flag_sup = True
            ToolTip1.SetToolTip(rb_vd_suppliers, "Select All Suppliers and Contractors only to import into QuickBooks")
            flag_coninv = True
            ToolTip1.SetToolTip(rb_vd_suppliers, "Select All Contractor Invoices only to import into QuickBooks")

        Else
            Label8.Text = "Filter all data by: "
            flag_client = False
            ToolTip1.SetToolTip(rb_vd_clients, "Select indindividualivudal Clients to import into QuickBooks")
            flag_supinv = False
            ToolTip1.SetToolTip(rb_vd_supplier_invoice, "Select individual Supplier Invoices to import into QuickBooks")
            flag_con = False
            ToolTip1.SetToolTip(rb_vd_employees, "Select individual Employees to import into QuickBooks")
            flag_invoice = False
            ToolTip1.SetToolTip(rb_vd_invoices, "Select individual Invoices to import into QuickBooks")
            flag_payment = False
            ToolTip1.SetToolTip(rb_vd_invoice_payment, "Select individual Payments to import into QuickBooks")
            flag_sup = False
            ToolTip1.SetToolTip(rb_vd_suppliers, "Select individual Suppliers and Contractors  to import into QuickBooks")
            flag_coninv = False
            ToolTip1.SetToolTip(rb_vd_suppliers, "Select individual Contractor Invoices to import into QuickBooks")

        End If

        Return True

    End Function

End Class
