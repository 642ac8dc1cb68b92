' Loads legacy connection and module settings from an INI file into the shared
' talreVoConnectionInfo and the form's controls, routes keyboard shortcuts by the selected tab,
' and reads the processor address width through WMI. process_ini_file scans the file line by line
' and stages the E_ and L_ credential sets in locals. Once a version line is read, it copies one
' of those sets into talreVoConnectionInfo and the text boxes. The key handler either forwards to
' existing click handlers or toggles the hidden test and debug views, and the debug toggle is
' saved through common.iniSave.
Imports QBenterprise.talreVo_REST_api
Imports System.Management

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns 1 after reading the whole file and 0 if an exception occurs inside the Try. Each
    ''' line is matched by substring with InStr rather than by exact key, so a key may appear
    ''' anywhere on the line, and everything after the first "=" is taken as the value. A later
    ''' duplicate key overwrites the earlier one. When check is False, the set_for and
    ''' talreVo_Version lines are ignored, so the connection type is not changed.
    ''' </summary>
    Public Function process_ini_file(Optional ByVal check As Boolean = True)
        Dim objReader As New System.IO.StreamReader(path & "\burgercranker.ini")
        Dim sLine As String = ""
        ' The L_ and E_ locals hold the two alternative credential sets until the talreVo_Version
        ' line picks one of them. The version line can only use values from lines that come before
        ' it in the file, because these locals are still empty until their lines are read.
        Dim L_User_Id As String = ""
        Dim L_Pass As String = ""
        Dim L_Host_Ip As String = ""
        Dim E_User_Id As String = ""
        Dim E_Pass As String = ""
        Dim E_Host_Ip As String = ""

        ' txttoadd is shared state, not a local; the warning is logged on every call before any
        ' line is read.
        txttoadd = "Warning: Retrieving settings from Old Settings file" & ControlChars.NewLine

        common.writeLogToTalreVo("", "Warning", txttoadd, LOGGING_PRIORITY.VERY_HIGH, "")

        Try
            Do While objReader.Peek() <> -1
                sLine = objReader.ReadLine()
                ' InStr returns 0 when the text is not found, so Or-ing the two positions gives 0
                ' only when the line contains neither "E_" nor "L_". Only such lines can set the
                ' plain UserId, Password and Host values, and the plain password is used as
                ' stored, without decryption.
                If (InStr(sLine, "E_") Or InStr(sLine, "L_")) = 0 Then
                    If (InStr(sLine, "UserId=")) <> 0 Then
                        Dim pos As Int16 = sLine.IndexOf("=")
                        talreVoConnectionInfo.username = sLine.Substring(pos + 1)
                        txt_talrevo_username.Text = talreVoConnectionInfo.username
                    End If
                    If (InStr(sLine, "Password=")) <> 0 Then
                        Dim pos As Int16 = sLine.IndexOf("=")
                        talreVoConnectionInfo.password = sLine.Substring(pos + 1)
                        txt_talrevo_password.Text = talreVoConnectionInfo.password
                    End If
                    If (InStr(sLine, "Host=")) <> 0 Then
                        Dim pos As Int16 = sLine.IndexOf("=")
                        talreVoConnectionInfo.host = sLine.Substring(pos + 1)
                        txt_talrevo_server.Text = talreVoConnectionInfo.host
                    End If
                End If
                If (InStr(sLine, "L_User_Id=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    L_User_Id = sLine.Substring(pos + 1)
                End If
                If (InStr(sLine, "L_Pass=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    L_Pass = sLine.Substring(pos + 1)
                End If
                If (InStr(sLine, "L_Host_IP=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    L_Host_Ip = sLine.Substring(pos + 1)
                End If

                If (InStr(sLine, "E_User_Id=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    E_User_Id = sLine.Substring(pos + 1)
                End If
                If (InStr(sLine, "E_Pass=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    E_Pass = sLine.Substring(pos + 1)
                End If
                If (InStr(sLine, "E_Host_IP=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    E_Host_Ip = sLine.Substring(pos + 1)
                End If
                ' check converts to -1 (all bits set) when True and 0 when False. And-ing it with
                ' the InStr position therefore keeps the position when check is True and gives 0
                ' when check is False, which skips the line.
                If ((InStr(sLine, "set_for=")) And check) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    talreVoConnectionInfo.talreVoType = sLine.Substring(pos + 1)
                End If
                If ((InStr(sLine, "talreVo_Version=")) And check) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    ' talreVoTypeIndex is compared as a string. "0" selects the E_ credentials;
                    ' any value sorting after "0", such as "1" or "2", is normalised to "1" and
                    ' selects the L_ credentials. An empty value matches neither branch and leaves
                    ' the credentials unchanged.
                    talreVoConnectionInfo.talreVoTypeIndex = sLine.Substring(pos + 1)
                    If talreVoConnectionInfo.talreVoTypeIndex = "0" Then
                        talreVoConnectionInfo.talreVoTypeIndex = "0"
                        cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
                        talreVoConnectionInfo.username = E_User_Id
                        txt_talrevo_username.Text = talreVoConnectionInfo.username
                        ' The encrypted E_ password is kept in encPass, and the decrypted form
                        ' goes into password and the text box.
                        talreVoConnectionInfo.encPass = E_Pass
                        talreVoConnectionInfo.password = Crypto.Decrypt(E_Pass, "")
                        txt_talrevo_password.Text = talreVoConnectionInfo.password
                        talreVoConnectionInfo.host = E_Host_Ip
                        txt_talrevo_server.Text = talreVoConnectionInfo.host
                    ElseIf talreVoConnectionInfo.talreVoTypeIndex > "0" Then
                        talreVoConnectionInfo.talreVoTypeIndex = "1"
                        cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
                        talreVoConnectionInfo.username = L_User_Id
                        txt_talrevo_username.Text = talreVoConnectionInfo.username
                        ' Unlike the E_ branch, this branch stores only the decrypted password and
                        ' leaves encPass as it was.
                        talreVoConnectionInfo.password = Crypto.Decrypt(L_Pass, "")
                        txt_talrevo_password.Text = talreVoConnectionInfo.password
                        talreVoConnectionInfo.host = L_Host_Ip
                        txt_talrevo_server.Text = talreVoConnectionInfo.host
                    End If

                End If
                If (InStr(sLine, "QB_sales_item=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                End If
                ' Each module flag below is "on" or anything else. The checkbox follows the value,
                ' and the matching view-data radio button is enabled only when the value is "on".
                ' For example, "Clients=off" unchecks cb_clients and disables rb_vd_clients.
                If (InStr(sLine, "Clients=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Clients = sLine.Substring(pos + 1)
                    If Clients = "on" Then
                        cb_clients.Checked = True
                        rb_vd_clients.Enabled = True
                    Else
                        cb_clients.Checked = False
                        rb_vd_clients.Enabled = False
                    End If
                End If

                If (InStr(sLine, "Suppliers=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Suppliers = sLine.Substring(pos + 1)
                    If Suppliers = "on" Then
                        cb_suppliers.Checked = True
                        rb_vd_suppliers.Enabled = True
                    Else
                        cb_suppliers.Checked = False
                        rb_vd_suppliers.Enabled = False
                    End If
                End If

                If (InStr(sLine, "Employees=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Employees = sLine.Substring(pos + 1)
                    If Employees = "on" Then
                        cb_employees.Checked = True
                        rb_vd_employees.Enabled = True
                    Else
                        cb_employees.Checked = False
                        rb_vd_employees.Enabled = False
                    End If
                End If

                If (InStr(sLine, "Invoices=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Invoices = sLine.Substring(pos + 1)
                    If Invoices = "on" Then
                        cb_invoices.Checked = True
                        rb_vd_invoices.Enabled = True
                    Else
                        cb_invoices.Checked = False
                        rb_vd_invoices.Enabled = False
                    End If
                End If

                If (InStr(sLine, "Payments=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Payments = sLine.Substring(pos + 1)
                    If Payments = "on" Then
                        cb_payments.Checked = True
                        rb_vd_invoice_payment.Enabled = True
                    Else
                        cb_payments.Checked = False
                        rb_vd_invoice_payment.Enabled = False
                    End If
                End If

                ' Credits is only stored; no control is updated for it here.
                If (InStr(sLine, "Credits=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Credits = sLine.Substring(pos + 1)
                End If

                If (InStr(sLine, "SupplierInv=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    SupplierInv = sLine.Substring(pos + 1)
                    If SupplierInv = "on" Then
                        cb_sup_inv.Checked = True
                        rb_vd_supplier_invoice.Enabled = True
                    Else
                        cb_sup_inv.Checked = False
                        rb_vd_supplier_invoice.Enabled = False
                    End If
                End If

                If (InStr(sLine, "Receipts=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Receipts = sLine.Substring(pos + 1)
                    If Receipts = "on" Then
                        cb_con_inv.Checked = True
                        rb_vd_contractor_inv.Enabled = True
                    Else
                        cb_con_inv.Checked = False
                        rb_vd_contractor_inv.Enabled = False
                    End If
                End If

                If (InStr(sLine, "Contractors=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Contractors = sLine.Substring(pos + 1)
                    If Contractors = "on" Then
                        cb_contractors.Checked = True
                    Else
                        cb_contractors.Checked = False
                    End If
                End If

                ' Inventory is the one flag that uses "yes" instead of "on"; any other value
                ' unchecks the box.
                If (InStr(sLine, "Inventory=")) <> 0 Then
                    Dim pos As Int16 = sLine.IndexOf("=")
                    Dim value As String = sLine.Substring(pos + 1)
                    If value = "yes" Then
                        cb_inventory.Checked = True
                    Else
                        cb_inventory.Checked = False
                    End If
                End If


            Loop

            ' This runs after the loop, so for any type index other than "0" it overrides what the
            ' file set. Contractor invoices, contractors, inventory and the employee view are all
            ' unchecked, disabled or hidden.
            If talreVoConnectionInfo.talreVoTypeIndex <> "0" Then
                cb_con_inv.Checked = False
                cb_con_inv.Enabled = False
                rb_vd_contractor_inv.Enabled = False
                rb_vd_contractor_inv.Checked = False
                lbl_coninv_loaded.Visible = False
                lblconinv.Visible = False
                lbl_coninv_error.Visible = False
                Label7.Visible = False
                cb_contractors.Checked = False
                cb_contractors.Enabled = False
                cb_inventory.Checked = False
                cb_inventory.Enabled = False
                rb_vd_employees.Enabled = False
                rb_vd_employees.Checked = False
                lbl_emp_loaded.Visible = False
                lblemp.Visible = False
                lbl_emp_error.Visible = False
            End If

            ' An empty type index is stored as "0" only after the check above has already run.
            If CStr(talreVoConnectionInfo.talreVoTypeIndex) = "" Then
                talreVoConnectionInfo.talreVoTypeIndex = "0"
            End If
        Catch ex As Exception
            ' The error is shown to the user and then logged at NORMAL priority.
            MsgBox(ex.Message.ToString)
            Dim alerttext = "Error Reading Old Settings File: " & ex.Message.ToString

            common.writeLogToTalreVo("", "Error", alerttext, LOGGING_PRIORITY.NORMAL, "")
            Return 0
        End Try
        objReader.Close()
        Return 1
    End Function


    'simple event to provide keyboard shortcuts
    Private Sub KeyDownIntercept(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        'Alt+F4 to close
        If ((e.KeyCode = Keys.F4) And (e.Modifiers = Keys.Alt)) Then
            ' Marking the key as handled stops the default Alt+F4 close. doClose is set before the
            ' click so the flag is already in place when btn_exit's handler runs.
            e.Handled = True
            doClose = True
            btn_exit.PerformClick()
        End If

        'use case for selected tabs
        If ((e.KeyCode = Keys.F) And (e.Control) And (Me.DataTab.SelectedTab Is tabMain)) Then
            ' The same Ctrl key does different things depending on the tab. For example, Ctrl+S
            ' posts on tabMain, runs CheckBox1_CheckedChanged on tabViewData and saves settings on
            ' tabSetup, and Ctrl+C stops on tabMain but runs Choose_Selected on tabViewData.
            Search_Data_Click(sender, e)
        End If
        If ((e.KeyCode = Keys.L) And (e.Control) And (Me.DataTab.SelectedTab Is tabMain)) Then
            btn_load_data_Click(sender, e)
        End If
        If ((e.KeyCode = Keys.S) And (e.Control) And (Me.DataTab.SelectedTab Is tabMain)) Then
            Post(sender, e)
        End If
        If ((e.KeyCode = Keys.C) And (e.Control) And (Me.DataTab.SelectedTab Is tabMain)) Then
            btn_stop_Click(sender, e)
        End If

        ' Ctrl+P prints and Ctrl+Alt+P previews; the Not e.Alt test keeps the two from both
        ' firing.
        If ((e.KeyCode = Keys.P) And (e.Control) And Not (e.Alt) And (Me.DataTab.SelectedTab Is tabHistory)) Then
            Print(sender, e)
        End If
        If ((e.KeyCode = Keys.P) And (e.Control) And (e.Alt) And (Me.DataTab.SelectedTab Is tabHistory)) Then
            Print_Preview(sender, e)
        End If
        ' This test does not exclude Alt, so Ctrl+Alt+T on the history tab opens today's logs and
        ' also toggles test mode below.
        If ((e.KeyCode = Keys.T) And (e.Control) And (Me.DataTab.SelectedTab Is tabHistory)) Then
            btn_todaysLogs.PerformClick()
        End If
        If ((e.KeyCode = Keys.O) And (e.Control) And (Me.DataTab.SelectedTab Is tabHistory)) Then
            btn_pastLogs.PerformClick()
        End If

        If ((e.KeyCode = Keys.C) And (e.Control) And (Me.DataTab.SelectedTab Is tabViewData)) Then
            Choose_Selected(sender, e)
        End If
        If ((e.KeyCode = Keys.A) And (e.Control) And (Me.DataTab.SelectedTab Is tabViewData)) Then
            Select_All_Button(sender, e)
        End If
        If ((e.KeyCode = Keys.S) And (e.Control) And (Me.DataTab.SelectedTab Is tabViewData)) Then
            CheckBox1_CheckedChanged(sender, e)
        End If

        If ((e.KeyCode = Keys.S) And (e.Control) And (Me.DataTab.SelectedTab Is tabSetup)) Then
            btn_save_settings.PerformClick()
        End If
        ' Alt is excluded here so that Ctrl+Alt+T on the setup tab only toggles test mode, without
        ' also testing the connection.
        If ((e.KeyCode = Keys.T) And (e.Control) And Not (e.Alt) And (Me.DataTab.SelectedTab Is tabSetup)) Then
            btn_test_connection.PerformClick()
        End If
        If ((e.KeyCode = Keys.K) And (e.Control) And (Me.DataTab.SelectedTab Is tabSetup)) Then
            btn_keyboardShortcuts.PerformClick()
        End If

        'enable the testmode
        If ((e.KeyCode = Keys.T) And (e.Alt) And (e.Control)) Then
            ' Ctrl+Alt+T toggles test mode in either direction, based on cb_testmode.Checked, and
            ' works on any tab. Turning it on shows the diagnostic controls, and cb_dosimPROMatch
            ' appears only when V11 is set.
            If cb_testmode.Checked = False Then
                cb_testmode.Visible = True
                cb_testmode.Checked = True
                Me.Text = "QuickBooks Accounting Link - Version " & LargeRevision & "." & SmallRevision & " - TEST MODE"
                lbl_test_history.Visible = True
                lbl_test_main.Visible = True
                lbl_test_setup.Visible = True
                lbl_test_viewdata.Visible = True
                Label14.Visible = True
                cb_enable_verbose.Visible = True
                lbl_installation_path.Visible = True
                btn_show_xml_data.Visible = True
                cb_skipRecordsCheck.Visible = True
                If V11 Then
                    cb_dosimPROMatch.Visible = True
                End If

            Else
                cb_testmode.Checked = False
                cb_testmode.Visible = False
                lbl_test_history.Visible = False
                lbl_test_main.Visible = False
                lbl_test_setup.Visible = False
                lbl_test_viewdata.Visible = False
                ' Turning test mode off also resets the tab background colours, so it clears the
                ' PapayaWhip colour that debug mode sets. It does not change the debug flag or
                ' remove the extra tab.
                tabMain.BackColor = Color.White
                tabHistory.BackColor = Color.White
                tabSetup.BackColor = Color.White
                tabViewData.BackColor = Color.White
                Me.Text = "QuickBooks Accounting Link - Version " & LargeRevision & "." & SmallRevision
                Label14.Visible = False
                lbl_installation_path.Visible = False
                cb_enable_verbose.Visible = False
                btn_show_xml_data.Visible = False
                cb_skipRecordsCheck.Visible = False
                cb_dosimPROMatch.Visible = False
            End If
        End If

        ' This early return applies only when debug is set and no event arguments were passed,
        ' which skips the debug toggle below.
        If (debug = True) And (e Is Nothing) Then
            Return
        End If
        If ((e.KeyCode = Keys.D) And (e.Alt) And (e.Control) And (e.Shift)) Then
            ' Ctrl+Alt+Shift+D toggles debug mode, based on cb_debug.Checked. Turning it on also
            ' turns test mode on, inserts TempTab at index 4 and saves DEBUG ON=1 through
            ' common.iniSave, so the choice is written to the INI file.
            If cb_debug.Checked = False Then
                cb_testmode.Visible = True
                cb_testmode.Checked = True
                cb_debug.Visible = True
                cb_debug.Checked = True
                Me.DataTab.TabPages.Insert(4, TempTab)
                tabMain.BackColor = Color.PapayaWhip
                tabHistory.BackColor = Color.PapayaWhip
                tabSetup.BackColor = Color.PapayaWhip
                tabViewData.BackColor = Color.PapayaWhip
                tabAdvanced.BackColor = Color.PapayaWhip
                Me.Text = "QuickBooks Accounting Link - Version " & LargeRevision & "." & SmallRevision & " - DEBUG MODE"
                Label14.Visible = True
                lbl_installation_path.Visible = True
                btn_show_xml_data.Visible = True
                debug = True
                common.iniSave("DEBUG", "ON", "1")
                ShowXMLStatementToolStripMenuItem.Visible = True
            Else
                cb_testmode.Checked = False
                cb_testmode.Visible = False
                cb_debug.Visible = False
                cb_debug.Checked = False
                tabMain.BackColor = Color.White
                tabHistory.BackColor = Color.White
                tabSetup.BackColor = Color.White
                tabViewData.BackColor = Color.White
                tabAdvanced.BackColor = Color.White
                Me.Text = "QuickBooks Accounting Link - Version " & LargeRevision & "." & SmallRevision
                Label14.Visible = False
                lbl_installation_path.Visible = False
                btn_show_xml_data.Visible = False
                debug = False
                common.iniSave("DEBUG", "ON", "0")
                ShowXMLStatementToolStripMenuItem.Visible = False
                ' Any exception from RemoveAt is caught and ignored, for example when there are
                ' fewer than five tab pages, so turning debug off still completes.
                Try
                    Me.DataTab.TabPages.RemoveAt(4)
                Catch ex As Exception
                End Try
            End If
        End If

    End Sub




    'used to retrieve the address width (32bit or 64bit) we're working with
    Public Function getWMIInfo()
        ' Returns the AddressWidth of the first Win32_Processor instance that WMI reports, which
        ' is typically 32 or 64. The return type is Object.
        Try
            Dim searcher As New ManagementObjectSearcher("select * from Win32_Processor")
            For Each item As ManagementObject In searcher.Get()
                Return item.GetPropertyValue("AddressWidth")
            Next
        Catch ex As Exception
            Dim alertText As String = "Error reading the Address width of the Win32 Processor (via Management Object Searcher in winAPI): " & ex.Message
            common.writeLogToTalreVo("", "Error", alertText, LOGGING_PRIORITY.NORMAL, "")
            ' An empty string is returned both when the query throws and when it returns no
            ' processors. Callers must therefore handle "" as well as a number.
            Return ""
        End Try
        Return ""
    End Function

End Class
