' Saves the form's connection details and sync options to an INI settings file and loads them back
' into the form's controls. save_talrevoQBsettings copies control values into
' talreVoConnectionInfo, encrypts the password, writes each entry through common.iniSave and
' finally saves parsedData with parser.SaveFile; read_talrevo_QB_settings reads the same keys back
' through common.iniLoad. Per-company options sit in a section named from
' talreVoConnectionInfo.host and selectedCompany, so both fields must be set before either method
' runs. Credentials are keyed by common.getHostKey(). Both methods catch their exceptions and log
' them with common.writeLogToTalreVo instead of rethrowing.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Timers
Imports IniParser
Imports Newtonsoft.Json

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'helper module, Common - Properties & Methods that help

    'Make revision numbers Globally available

    'Shared QuickBooks Connection Information

    'Shared talreVo Connection Information

    'Settings INI File
    'talreVo hosted addresses

    'INI File parsing variables

    ''' <summary>
    ''' Copies the form into talreVoConnectionInfo and parsedData, then writes the settings file.
    ''' Errors are shown and logged, not rethrown.
    ''' </summary>
    Public Sub save_talrevoQBsettings(Optional saveMYOB As Boolean = True)
        ' Form values are copied into talreVoConnectionInfo first, so the encryption and every INI
        ' write below use the same snapshot.
        talreVoConnectionInfo.username = txt_talrevo_username.Text
        talreVoConnectionInfo.password = txt_talrevo_password.Text
        talreVoConnectionInfo.host = txt_talrevo_server.Text
        talreVoConnectionInfo.talreVoTypeIndex = cb_talrevo_type.SelectedIndex
        ' A combo box with nothing selected reports -1. Here it becomes 0 and is written back to
        ' the control, so the saved type matches what the form shows. For example, SelectedIndex
        ' -1 is saved as type 0.
        If talreVoConnectionInfo.talreVoTypeIndex = -1 Or talreVoConnectionInfo.talreVoTypeIndex = 0 Then
            talreVoConnectionInfo.talreVoTypeIndex = 0
            cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
        End If

        Try
            ' If encryption throws, only a message is shown and the save goes on. encPass then
            ' keeps the value it had before this call, and that value is what gets written under
            ' PASSWORDS and PASS.
            talreVoConnectionInfo.encPass = Crypto.Encrypt(talreVoConnectionInfo.password, "ENCRYPTION_KEY_PLACEHOLDER")

        Catch ex As Exception
            MsgBox("Problem Encrypting Password: " & ex.Message)
        End Try

        Try
            ' Comparing with Nothing tests against the type's default value, so the LINK version
            ' is written only when both parts differ from it. For example, 3 and 7 are saved as
            ' "3.7".
            If Not LargeRevision = Nothing And Not SmallRevision = Nothing Then
                common.iniSave("VERSION", "LINK", LargeRevision & "." & SmallRevision)
            End If
            If talreVoConnectionInfo.talreVoTypeIndex >= 0 Then
                common.iniSave("VERSION", "TYPE", talreVoConnectionInfo.talreVoTypeIndex)
                ' Keys under TYPES, USERNAMES, PASSWORDS and HOSTS use getHostKey(), the same key
                ' read_talrevo_QB_settings uses to restore them.
                common.iniSave("TYPES", common.getHostKey(), talreVoConnectionInfo.talreVoTypeIndex)
            End If

            ' Is Nothing only catches a null reference, so an empty username is still written
            ' under USERNAMES. The "= Nothing" checks further down also treat an empty string as
            ' Nothing.
            If Not talreVoConnectionInfo.username Is Nothing Then
                common.iniSave("USERNAMES", common.getHostKey(), talreVoConnectionInfo.username)
            End If

            If Not talreVoConnectionInfo.encPass Is Nothing Then
                common.iniSave("PASSWORDS", common.getHostKey(), talreVoConnectionInfo.encPass)
            End If

            ' In VB, comparing a string with "= Nothing" is also true for "", so an empty server
            ' box skips the HOSTS entry.
            If Not talreVoConnectionInfo.host = Nothing Then
                common.iniSave("HOSTS", common.getHostKey(), talreVoConnectionInfo.host)
            End If

            ' Every option is saved in the section named host, underscore, company. For example,
            ' host "srv1" and company "CoA" give section "srv1_CoA". Each key is the control's own
            ' name, which read_talrevo_QB_settings looks up again.
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_clients", cb_clients.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_suppliers", cb_suppliers.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_employees", cb_employees.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_contractors", cb_contractors.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_invoices", cb_invoices.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_payments", cb_payments.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_sup_inv", cb_sup_inv.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_con_inv", cb_con_inv.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_multiple_currencies", cb_multiple_currencies.Checked)
                common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory", cb_inventory.Checked)

            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_companyGroups", cb_companyGroups.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_categoryTracking", cb_categoryTracking.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_departmentTracking", cb_departmentTracking.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_businessGroupTracking", cb_businessGroupTracking.Checked)

            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_flagondup", cb_flagondup.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_load_dependents", cb_load_dependents.Checked)

            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_allow_2011", cb_allow_2011.Checked)

            ' Text fields go into the same per-company section. Of these, only
            ' tb_financeChargeCategory is also restored from the LINK fallback section when
            ' reading.
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "tb_financeChargeCategory", tb_financeChargeCategory.Text)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "txt_location_of_data_file", txt_location_of_data_file.Text)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_accounts_payable", cb_accounts_payable.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_accounts_receivable", cb_accounts_receivable.Checked)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "txt_accounts_receivable", txt_accounts_receivable.Text)
            common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "txt_accounts_payable", txt_accounts_payable.Text)

            ' This section is named by the host alone and holds TYPE, UN and PASS. Type 0 is not
            ' written here. read_talrevo_QB_settings restores credentials from the getHostKey()
            ' sections, not from this one.
            If talreVoConnectionInfo.talreVoTypeIndex <> 0 Then
                common.iniSave(talreVoConnectionInfo.host, "TYPE", talreVoConnectionInfo.talreVoTypeIndex)
            End If

            If Not talreVoConnectionInfo.username = Nothing Then
                common.iniSave(talreVoConnectionInfo.host, "UN", talreVoConnectionInfo.username)
            End If

            If Not talreVoConnectionInfo.encPass = Nothing Then
                    common.iniSave(talreVoConnectionInfo.host, "PASS", talreVoConnectionInfo.encPass)
                    End If

                    ' The default sales and purchase accounts are saved only after a QuickBooks
                    ' host has reported a supported qbXML version and runs in US mode. Each write
                    ' has its own empty Catch, so a failure drops just that entry and the save
                    ' continues.
                    If Not String.IsNullOrEmpty(QBHostInfo.SupportedQBXMLVersion) Then

                        If QBHostInfo.CountryMode = "US" Then
                            Try
                                common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_sales", txt_sales.Text)
                            Catch ex As Exception

                            End Try

                            Try
                                common.iniSave(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_purchase", txt_purchase.Text)
                            Catch ex As Exception

                            End Try
                        End If
                    End If

                    ' parsedData is written to settingsPath\settingsFileName only here. An
                    ' exception in any earlier write jumps to the Catch, and this call is then
                    ' skipped.
                    parser.SaveFile(settingsPath & "\" & settingsFileName, parsedData)


        Catch ex As Exception
            ' The user sees the raw message, and the log gets a prefixed copy marked as an error.
            MsgBox(ex.Message & "")
            Dim E As String = "Error Saving Settings: " & ex.Message
            common.writeLogToTalreVo("", "Error", E, AppLogEnum.Error_Result, "")
        End Try
    End Sub

    ''' <summary>
    ''' Loads saved settings into the form. When check is True, the type index is first read from
    ''' VERSION/TYPE. When initial is True, the per-company options are not restored. The function
    ''' returns True in every case, including after a logged error.
    ''' </summary>
    Function read_talrevo_QB_settings(Optional check As Boolean = True, Optional initial As Boolean = False, Optional withMYOB As Boolean = False)
        Try


            If check = True Then

                ' The value is converted with CInt and assigned straight to SelectedIndex. A value
                ' that won't convert, or an index outside the list, throws and skips everything
                ' else down to the Catch.
                talreVoConnectionInfo.talreVoTypeIndex = CInt(common.iniLoad("VERSION", "TYPE"))

                'read value into drop down box
                cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
            End If

            talreVoConnectionInfo.HostID = common.iniLoad("LOGIN", "HOSTID")
            talreVoConnectionInfo.host = common.iniLoad("HOSTS", talreVoConnectionInfo.HostID)
            txt_talrevo_server.Text = talreVoConnectionInfo.host

            Try
                If (cb_talrevo_type.SelectedIndex) = 0 Then
                    common.writeLogToTalreVo("", "Info", "talreVo Edition: Enterprise", AppLogEnum.App_Info_result, "")
                    talreVoConnectionInfo.talreVoType = "E"
                    talreVoConnectionInfo.fullHost = "https://" + talreVoConnectionInfo.host
                ElseIf (cb_talrevo_type.SelectedIndex) > 0 And (cb_talrevo_type.SelectedIndex) < 4 Then
                    common.writeLogToTalreVo("", "Info", "talreVo Edition: Streamline", AppLogEnum.App_Info_result, "")
                    talreVoConnectionInfo.talreVoType = "S"
                    talreVoConnectionInfo.fullHost = simPROstreamline_webaddress
                    simprolite_ID = txt_talrevo_server.Text
                End If
            Catch ex As Exception
            End Try

            ' If a section exists for this host and company, options come from it. Otherwise they
            ' come from the shared LINK section.
            If initial = False Then
                If parsedData.Sections.ContainsSection(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany) Then
                    ' iniLoad results are converted implicitly to Boolean. A stored value that
                    ' can't be converted throws, and every later step is skipped, including the
                    ' credential restore. Each option sets its checkbox and also enables the
                    ' matching rb_vd_ radio button.
                    cb_clients.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_clients")
                    rb_vd_clients.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_clients")
                    cb_suppliers.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_suppliers")
                    rb_vd_suppliers.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_suppliers")
                    cb_employees.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_employees")
                    rb_vd_employees.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_employees")
                    cb_contractors.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_contractors")
                    cb_invoices.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_invoices")
                    rb_vd_invoices.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_invoices")
                    cb_payments.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_payments")
                    rb_vd_invoice_payment.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_payments")
                    cb_sup_inv.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_sup_inv")
                    rb_vd_supplier_invoice.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_sup_inv")
                    cb_con_inv.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_con_inv")
                    rb_vd_contractor_inv.Enabled = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_con_inv")
                    cb_multiple_currencies.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_multiple_currencies")

                    cb_companyGroups.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_companyGroups")
                    cb_categoryTracking.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_categoryTracking")
                    cb_departmentTracking.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_departmentTracking")
                    cb_businessGroupTracking.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_businessGroupTracking")

                    cb_flagondup.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_flagondup")
                    cb_load_dependents.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_load_dependents")

                    ' The one cb_inventory value sets both the checkbox and the visibility of the
                    ' five inventory labels below it.
                    cb_inventory.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory")
                    lbljournals.Visible = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory")
                    lbl_inventory_error.Visible = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory")
                    lbl_inventory_loaded.Visible = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory")
                    lbl_inventory_count.Visible = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory")
                    lbl_inventory_count_text.Visible = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_inventory")

                    tb_financeChargeCategory.Text = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "tb_financeChargeCategory")
                    txt_location_of_data_file.Text = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "txt_location_of_data_file")
                    cb_accounts_payable.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_accounts_payable")
                    cb_accounts_receivable.Checked = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_accounts_receivable")
                    txt_accounts_payable.Text = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "txt_accounts_payable")
                    txt_accounts_receivable.Text = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "txt_accounts_receivable")

                    ' Added Default Sales and Purchase in the GUI
                    txt_sales.Text = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_sales")
                    txt_purchase.Text = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_purchase")
                    Dim eCulture = New CultureInfo("en-AU")
                Else
                    ' The LINK fallback restores fewer fields. It has no data file location, no
                    ' accounts payable or receivable, and no default sales or purchase, so those
                    ' controls keep their current values.
                    cb_clients.Checked = common.iniLoad("LINK", "cb_clients")
                    rb_vd_clients.Enabled = common.iniLoad("LINK", "cb_clients")
                    cb_suppliers.Checked = common.iniLoad("LINK", "cb_suppliers")
                    rb_vd_suppliers.Enabled = common.iniLoad("LINK", "cb_suppliers")
                    cb_employees.Checked = common.iniLoad("LINK", "cb_employees")
                    rb_vd_employees.Enabled = common.iniLoad("LINK", "cb_employees")
                    cb_contractors.Checked = common.iniLoad("LINK", "cb_contractors")
                    cb_invoices.Checked = common.iniLoad("LINK", "cb_invoices")
                    rb_vd_invoices.Enabled = common.iniLoad("LINK", "cb_invoices")
                    cb_payments.Checked = common.iniLoad("LINK", "cb_payments")
                    rb_vd_invoice_payment.Enabled = common.iniLoad("LINK", "cb_payments")
                    cb_sup_inv.Checked = common.iniLoad("LINK", "cb_sup_inv")
                    rb_vd_supplier_invoice.Enabled = common.iniLoad("LINK", "cb_sup_inv")
                    cb_con_inv.Checked = common.iniLoad("LINK", "cb_con_inv")
                    rb_vd_contractor_inv.Enabled = common.iniLoad("LINK", "cb_con_inv")
                    cb_multiple_currencies.Checked = common.iniLoad("LINK", "cb_multiple_currencies")

                    cb_companyGroups.Checked = common.iniLoad("LINK", "cb_companyGroups")
                    cb_categoryTracking.Checked = common.iniLoad("LINK", "cb_categoryTracking")
                    cb_departmentTracking.Checked = common.iniLoad("LINK", "cb_departmentTracking")
                    cb_businessGroupTracking.Checked = common.iniLoad("LINK", "cb_businessGroupTracking")

                    cb_flagondup.Checked = common.iniLoad("LINK", "cb_flagondup")
                    cb_load_dependents.Checked = common.iniLoad("LINK", "cb_load_dependents")

                    cb_inventory.Checked = common.iniLoad("LINK", "cb_inventory")
                    lbljournals.Visible = common.iniLoad("LINK", "cb_inventory")
                    lbl_inventory_error.Visible = common.iniLoad("LINK", "cb_inventory")
                    lbl_inventory_loaded.Visible = common.iniLoad("LINK", "cb_inventory")
                    lbl_inventory_count.Visible = common.iniLoad("LINK", "cb_inventory")
                    lbl_inventory_count_text.Visible = common.iniLoad("LINK", "cb_inventory")

                    tb_financeChargeCategory.Text = common.iniLoad("LINK", "tb_financeChargeCategory")
                End If
            End If

            ' The finance charge category box and its label are shown only when category or
            ' department tracking is checked. This also runs when initial is True, using whatever
            ' state the checkboxes already have.
            If cb_categoryTracking.Checked = True Or cb_departmentTracking.Checked = True Then
                tb_financeChargeCategory.Visible = True
                lbl_financeChargeCategory.Visible = True
            Else
                tb_financeChargeCategory.Visible = False
                lbl_financeChargeCategory.Visible = False
            End If

            'reading the encrypted password and decrypting it at runtime 
            talreVoConnectionInfo.username = common.iniLoad("USERNAMES", common.getHostKey())
            ' The password is decrypted with the same key that save_talrevoQBsettings uses to
            ' encrypt it. Username, password, host and type are all read under getHostKey(), the
            ' same keys the save writes.
            talreVoConnectionInfo.encPass = common.iniLoad("PASSWORDS", common.getHostKey())
            talreVoConnectionInfo.password = Crypto.Decrypt(talreVoConnectionInfo.encPass, "ENCRYPTION_KEY_PLACEHOLDER")
            ' Only talreVoConnectionInfo.host changes here. txt_talrevo_server still shows the
            ' host found through LOGIN/HOSTID at the start.
            talreVoConnectionInfo.host = common.iniLoad("HOSTS", common.getHostKey())
            ' This index is set on the combo box at the end, replacing the one read from
            ' VERSION/TYPE when check was True. The edition chosen earlier from the previous index
            ' is not recalculated.
            talreVoConnectionInfo.talreVoTypeIndex = common.iniLoad("TYPES", common.getHostKey())

            'write the saved items into the appropriate textboxes
            txt_talrevo_username.Text = talreVoConnectionInfo.username
            txt_talrevo_password.Text = talreVoConnectionInfo.password
            cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
        Catch ex As Exception
            ' Read failures are only logged; no message box is shown, unlike a failed save.
            Dim E As String = "Error reading saved settings: " & ex.Message
            common.writeLogToTalreVo("", "Error", E, AppLogEnum.Error_Result, "")
        End Try
        Return True
    End Function


End Class
