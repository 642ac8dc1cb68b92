' Handles the view-grid filters, the host and company pickers and the settings buttons on the main
' form, and builds client records from qbXML customer data. The filter handlers walk every row of
' dgv_view_data and show only the rows whose first cell names the chosen record type. When that
' type's flag is set, they also tick column 2 on shown rows and untick it on hidden ones. Changing
' host or company saves or reads settings, resets company_ID, clears the grid and sets Data_Exists
' back to "No". getQBClients sends a CustomerQueryRq through getQBReply, checks the reply with
' getQBError and maps each top-level CustomerRet to an AccRecResult, looking up currencies and
' terms in the QBCurrencies and QBTerms lists.
Imports System.Runtime.InteropServices
Imports System.Xml
Imports System.IO
Imports IniParser
Imports IniParser.Model
Imports Newtonsoft.Json
Imports System.Security.Permissions
Imports QBXMLRP2Lib
Imports System.Xml.Serialization

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''QBFC cache data

    Private Sub RadioButton19_ContractorInv(sender As Object, e As EventArgs) Handles rb_vd_contractor_inv.CheckedChanged
        ' CheckedChanged also fires when the button is unticked, and the Checked test keeps the
        ' filter from running then.
        If rb_vd_contractor_inv.Checked = True Then
            ' "Multiples" is the company_ID value that means no single talreVo company has been
            ' picked, so no filtering is done.
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")
                Return
            End If

            Dim w As Integer = 0
            Dim first_time As Boolean = True
            ' Holds the index of the first Contractor Invoice row. It stays 0 when no row matches,
            ' and the scroll step below then does nothing.
            Dim scroll_selection As Integer
            ' A DataGridView will not hide the row that holds the current cell, so the current
            ' cell is cleared before any row is hidden.
            dgv_view_data.CurrentCell = Nothing

            If dgv_view_data.Rows.Count > 0 Then
                For w = 0 To dgv_view_data.Rows.Count - 1 Step 1

                    ' Each row is made visible first, so a row hidden by an earlier filter can
                    ' come back before the type test decides again.
                    dgv_view_data.Rows(w).Visible = True

                    ' Column 0 holds the record type text, and any other text, for instance
                    ' "Invoice", hides the row.
                    If dgv_view_data.Item(0, w).Value <> "Contractor Invoice" Then

                        dgv_view_data.Rows(w).Visible = False
                        ' With flag_coninv set, the ticks follow the filter: hidden rows lose
                        ' their tick in column 2 and shown rows gain it, so only visible rows stay
                        ' selected.
                        If flag_coninv = True Then
                            dgv_view_data.Rows(w).Cells(2).Value = False
                        End If
                    Else
                        If first_time = True Then
                            scroll_selection = w
                            first_time = False
                        End If

                        If flag_coninv = True Then
                            dgv_view_data.Rows(w).Cells(2).Value = True
                        End If
                    End If
                Next
            End If

            ' The toggle button and CheckBox11 are set to match the ticks just applied, so the
            ' next toggle undoes them.
            If flag_coninv = True Then
                btn_toggle_select.Text = "Un-Tick All"
                CheckBox11.Checked = True
            Else
                btn_toggle_select.Text = "Tick All"
                CheckBox11.Checked = False
            End If


            ' Example: rows typed Invoice, Contractor Invoice, Contractor Invoice give
            ' scroll_selection 1, so the grid scrolls to row 1 and selects it. A first match at
            ' row 0 fails the >= 1 test, and no scroll or selection takes place.
            If dgv_view_data.Rows.Count >= scroll_selection Then
                If scroll_selection >= 1 Then
                    If dgv_view_data.Rows(scroll_selection).Visible Then
                        dgv_view_data.FirstDisplayedScrollingRowIndex = scroll_selection
                        dgv_view_data.Rows(scroll_selection).Selected = True
                    End If
                End If
            End If
            ' Button15 is put back to its selecting text and colour before count_datagrid(True) is
            ' called.
            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            count_datagrid(True)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same filter as the contractor-invoice handler, keyed on the type text "Job" and
    ''' on flag_job.
    ''' </summary>
    Private Sub RadioButton8_Jobs(sender As Object, e As EventArgs)
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            Return
        End If

        Dim scroll_selection As Integer
        Dim i As Integer = 0
        Dim first_time As Boolean = True
        ' The current cell is cleared for the same reason as in the contractor-invoice handler: a
        ' row holding it cannot be hidden.
        dgv_view_data.CurrentCell = Nothing

        If dgv_view_data.Rows.Count > 0 Then

            For i = 0 To dgv_view_data.Rows.Count - 1 Step 1

                dgv_view_data.Rows(i).Visible = True

                If dgv_view_data.Item(0, i).Value <> "Job" Then

                    dgv_view_data.Rows(i).Visible = False
                    ' Ticks follow the Job filter only while flag_job is set. Otherwise the
                    ' existing ticks are left as they were.
                    If flag_job = True Then
                        dgv_view_data.Rows(i).Cells(2).Value = False
                    End If

                Else

                    If first_time = True Then
                        scroll_selection = i
                        first_time = False
                    End If

                    If flag_job = True Then
                        dgv_view_data.Rows(i).Cells(2).Value = True
                    End If
                End If
            Next
        End If

        If flag_job = True Then
            btn_toggle_select.Text = "Un-Tick All"
            CheckBox11.Checked = True
        Else
            btn_toggle_select.Text = "Tick All"
            CheckBox11.Checked = False
        End If


        ' With no Job row, scroll_selection keeps its default of 0 and the checks below skip
        ' scrolling.
        If dgv_view_data.Rows.Count >= scroll_selection Then
            If scroll_selection >= 1 Then
                If dgv_view_data.Rows(scroll_selection).Visible Then
                    dgv_view_data.FirstDisplayedScrollingRowIndex = scroll_selection
                    dgv_view_data.Rows(scroll_selection).Selected = True
                End If
            End If
        End If
        Button15.Text = "Choose Selected Lines"
        Button15.BackColor = Color.LightGoldenrodYellow
        count_datagrid(True)
    End Sub

    Private Sub All_Option_Selected(sender As Object, e As EventArgs) Handles rb_vd_all.CheckedChanged
        ' Only the newly checked button acts, and the uncheck event raised for the other button in
        ' the group passes through.
        If rb_vd_all.Checked = True Then
            '== say talrevo company hasnt been selcted if it isnt
            If company_ID = "Multiples" Then
                MsgBox("You must choose a talreVo company on the main page first.")
                Return
            End If

            Dim i As Integer = 0
            Dim first_time As Boolean = True
            Dim scroll_selection As Integer
            Dim y As Integer = 0
            dgv_view_data.CurrentCell = Nothing
            If dgv_view_data.Rows.Count > 0 Then

                ' Every row is shown and ticked in column 2, whatever its type and whatever the
                ' per-type flags hold.
                For y = 0 To dgv_view_data.Rows.Count - 1 Step 1

                    dgv_view_data.Rows(y).Visible = True
                    dgv_view_data.Rows(y).Cells(2).Value = True

                    If first_time = True Then
                        scroll_selection = y
                        first_time = False
                    End If
                Next
            End If


            ' Since every row is now ticked, the controls are set to their all-ticked state and
            ' toggle_selectall_selectindividual(True) is called. Button15 is also enabled here,
            ' which the per-type filters do not do.
            CheckBox11.Checked = True
            btn_toggle_select.Text = "Un-Tick All"
            toggle_selectall_selectindividual(True)

            If dgv_view_data.Rows.Count >= scroll_selection Then
                If scroll_selection >= 1 Then
                    If dgv_view_data.Rows(scroll_selection).Visible Then
                        dgv_view_data.FirstDisplayedScrollingRowIndex = scroll_selection
                        dgv_view_data.Rows(scroll_selection).Selected = True
                    End If
                End If
            End If
            Button15.Text = "Choose Selected Lines"
            Button15.BackColor = Color.LightGoldenrodYellow
            Button15.Enabled = True
            count_datagrid(True)
        End If
    End Sub

    ''' <summary>
    ''' Zeroes both sets of record totals, the plain counters and the U_ counters, and empties
    ''' count_indexes, so a new count starts from nothing.
    ''' </summary>
    Public Sub reset_counter_vars()
        client_count = 0
        supplier_count = 0
        employee_count = 0
        invoice_count = 0
        invoice_lines_count = 0
        payment_count = 0
        credit_count = 0
        supplierInv_count = 0
        contractorInv_count = 0
        receipt_count = 0
        job_count = 0
        inventory_count = 0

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
        count_indexes = ""
    End Sub

    'need to load config from file when changing company
    'saving of talrevo / qb settings is already done
    Private Sub ComboBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_talrevo_company.SelectedIndexChanged
        ' co counts loop passes alongside i, so company_ID_Array(co) is the ID at the same
        ' position as the matching name in company_Name. The two arrays must stay in step.
        Dim co As Integer

        ' An empty selection only shows a message, and nothing is saved or switched. Otherwise the
        ' current settings are saved while company_ID still holds the previous company, before the
        ' new one is looked up.
        If cb_talrevo_company.SelectedItem = "" Then
            MsgBox("You have to select a company.")
        Else
            'make sure settings are saved first?
            save_talrevoQBsettings(False)

            If cb_talrevo_company.SelectedItem <> "" Then
                lbl_talrevo_company_name.Text = cb_talrevo_company.SelectedItem
                ' Every name is compared. If a name appears more than once, each match repeats the
                ' save and the logging and the last match's ID is kept. If no name matches,
                ' company_ID is left as it was.
                For i = 0 To company_Name.Length - 1
                    If company_Name(i) = lbl_talrevo_company_name.Text Then
                        company_ID = company_ID_Array(co)
                        ' The chosen company is stored through common.iniSave, keyed by the
                        ' talreVo host.
                        common.iniSave(talreVoConnectionInfo.host, "SELECTED_COMPANY", company_ID)

                        talreVoConnectionInfo.selectedCompanyID = company_ID
                        talreVoConnectionInfo.selectedCompany = company_ID
                        common.writeLogToTalreVo("", "Info", "talreVo Company Changed", AppLogEnum.App_Info_result, "")
                        common.writeLogToTalreVo("", "Info", "talreVo Host: " + talreVoConnectionInfo.host, AppLogEnum.App_Info_result, "")
                        ' A failure while logging the company name by SelectedIndex is swallowed,
                        ' so the remaining log lines still run.
                        Try
                            common.writeLogToTalreVo("", "Info", "talreVo Company: " + company_Name(cb_talrevo_company.SelectedIndex), AppLogEnum.App_Info_result, "")
                        Catch ex As Exception

                        End Try
                        common.writeLogToTalreVo("", "Info", "talreVo Country: " + talreVoVersion.Country, AppLogEnum.App_Info_result, "")
                        common.writeLogToTalreVo("", "Info", "talreVo Version: " + talreVoVersion.Gen + "." + talreVoVersion.Minor, AppLogEnum.App_Info_result, "")

                    End If
                    co = co + 1
                Next

            End If
            ' After the switch the grid is cleared and the settings are read again. The item check
            ' below runs only when a supported qbXML version is known.
            clear_grid()

            read_talrevo_QB_settings(False, False, True)
            If Not String.IsNullOrEmpty(QBHostInfo.SupportedQBXMLVersion) Then
                ' Outside US mode the item setup is checked. If LoadQBItems(False) answers with
                ' the text "true", the QBitems form is hidden; any other answer disables the main
                ' buttons and shows that form. In US mode the form is just hidden.
                If QBHostInfo.CountryMode <> "US" Then
                    Dim Query_QB_items As String = "false"
                    ' Any exception from LoadQBItems, or from the show and hide step below, is
                    ' logged and shown, and the application is told to exit.
                    Try
                        Query_QB_items = QBitems.LoadQBItems(False)
                    Catch ex As Exception
                        common.writeLogToTalreVo("", "Error", "Unable to check for QB Items: " & ex.Message, AppLogEnum.Error_Result, "")
                        MessageBox.Show("Unable to check for QB Items: " & ex.Message & " :: Link will now close", "Error", MessageBoxButtons.OK)
                        Application.Exit()
                        Me.Close()
                    End Try

                    common.write_debug("talreVo / QB Connection Test for Items :" + Query_QB_items.ToString)

                    Try
                        If Query_QB_items = "true" Then
                            common.write_debug("All QB Items Found filled in")
                            QBitems.Hide()
                        Else
                            common.write_debug("QB Items Found not filled in ::" + " " + Query_QB_items)
                            common.disable_buttons()
                            QBitems.Show()
                        End If
                    Catch ex As Exception
                        common.writeLogToTalreVo("", "Error", "Unable to check for QB Items: " & ex.Message, AppLogEnum.Error_Result, "")
                        MessageBox.Show("Unable to check for QB Items: " & ex.Message & " :: Link will now close", "Error", MessageBoxButtons.OK)
                        Application.Exit()
                        Me.Close()

                    End Try
                Else

                    QBitems.Hide()
                End If

            End If

            ' Data_Exists is reset to "No" on every non-empty selection, whether or not a name
            ' matched.
            Data_Exists = "No"
        End If

    End Sub
    ''' <summary>
    ''' True while common.fillMultiHostDropdown fills cb_hosts, so that filling switches no host.
    ''' </summary>
    Public fillingHosts As Boolean = False

    ''' <summary>
    ''' Switches to the chosen talreVo host: it becomes the LOGIN host, then, as choosing a company
    ''' does, its settings are read, its version checked and its companies listed, and the grid is
    ''' cleared.
    ''' </summary>
    Private Sub cb_hosts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_hosts.SelectedIndexChanged
        ' A SelectedIndex of -1, as when the list has no selection, is ignored as well.
        If fillingHosts Or cb_hosts.SelectedIndex < 0 Then Exit Sub
        ' hostKeys is indexed in step with the cb_hosts items. The chosen key is written to the
        ' LOGIN section before the settings are read.
        common.iniSave("LOGIN", "HOSTID", hostKeys(cb_hosts.SelectedIndex))
        read_talrevo_QB_settings(True, True, False)
        talreVoVersion = common.checkVersion("")
        ' talrevo_changed marks the host switch, and company_ID is then taken afresh from
        ' common.get_company_id.
        talrevo_changed = True
        company_ID = common.get_company_id()
        clear_grid()
        Data_Exists = "No"
    End Sub

    Private Sub Save_ini_file(sender As Object, e As EventArgs) Handles btn_save_settings.Click
        save_talrevoQBsettings(True)
        MsgBox("Settings saved.", MsgBoxStyle.OkOnly, "Saved")
    End Sub

    Private Sub Setup_help_Click(sender As Object, e As EventArgs) Handles Button3.Click
        ' Process.Start hands url_wiki_setup to the shell, which opens it with the default handler
        ' for that address.
        Process.Start(url_wiki_setup)
    End Sub

    ''' <summary>
    ''' Returns a list of AccRecResult, one for each active top-level customer. On a qbXML error the
    ''' message, severity and code are logged and an empty list is returned. Because no return type
    ''' is declared, the result is typed Object.
    ''' </summary>
    Function getQBClients()
        Dim Results_List As IList(Of AccRecResult)
        Results_List = New List(Of AccRecResult)

        Dim strQuery As String = ""
        ' The qbXML version in the header comes from QBHostInfo.SupportedQBXMLVersion. stopOnError
        ' makes the processor halt at the first error, and ActiveOnly leaves inactive customers
        ' out.
        strQuery += "<?xml version=""1.0"" ?>"
        strQuery += "<?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion & """?>"
        strQuery += "<QBXML>"
        strQuery += "<QBXMLMsgsRq onError=""stopOnError"">"
        strQuery += "<CustomerQueryRq>"
        strQuery += "<ActiveStatus>ActiveOnly</ActiveStatus>"
        strQuery += "</CustomerQueryRq>"
        strQuery += "</QBXMLMsgsRq>"
        strQuery += "</QBXML>"

        Dim responseData As String = getQBReply(strQuery, False)
        Dim errorInfo As QBErrorInfo = getQBError("CustomerQueryRs", responseData)

        If errorInfo.isError Then

            common.writeLogToTalreVo("", "", errorInfo.statusMessage & " [" & errorInfo.statusSeverity & " (" & errorInfo.statusCode & ")]", AppLogEnum.Error_Result, "")
            Return Results_List
        End If
        Dim xmlDoc = New XmlDocument()

        xmlDoc.LoadXml(responseData)

        ' Only the first CustomerQueryRs element is taken, but the path //CustomerRet selects
        ' every CustomerRet in the whole document.
        Dim nodes = xmlDoc.GetElementsByTagName("CustomerQueryRs").Item(0)
        Dim attrColl = nodes.Attributes
        Dim Customers = nodes.SelectNodes("//CustomerRet")

        For Each ctr As XmlNode In Customers

            Dim q As New AccRecResult

            ' A Sublevel of "0" marks a top-level customer, and customers with a higher Sublevel
            ' are skipped. Every CustomerRet is expected to carry Sublevel, since reading
            ' InnerText from a missing node throws.
            If ctr.SelectSingleNode("./Sublevel").InnerText = "0" Then
                If Not ctr.SelectSingleNode("./CompanyName") Is Nothing Then
                    ' CompanyName fills AccRecContactName first. Name is used further down only if
                    ' CompanyName was absent or empty.
                    q.AccRecContactName = ctr.SelectSingleNode("./CompanyName").InnerText
                End If

                If Not ctr.SelectSingleNode("./FirstName") Is Nothing Then
                    q.FirstName = ctr.SelectSingleNode("./FirstName").InnerText
                End If


                Dim middleName As String = ""
                Dim contactName As String = ""

                If Not ctr.SelectSingleNode("./MiddleName") Is Nothing Then
                    middleName = ctr.SelectSingleNode("./MiddleName").InnerText
                End If

                If Not ctr.SelectSingleNode("./LastName") Is Nothing Then
                    q.LastName = ctr.SelectSingleNode("./LastName").InnerText
                End If

                ' The contact joins the first, middle and last names with single spaces and skips
                ' empty parts. For example, Ann with no middle name and Lee gives "Ann Lee"; no
                ' first name, J and Lee gives "J Lee".
                contactName = q.FirstName

                If Not String.IsNullOrEmpty(middleName) Then
                    If Not String.IsNullOrEmpty(contactName) Then
                        contactName = contactName & " "
                    End If
                    contactName = contactName & middleName
                End If

                If Not String.IsNullOrEmpty(q.LastName) Then
                    If Not String.IsNullOrEmpty(contactName) Then
                        contactName = contactName & " "
                    End If
                    contactName = contactName & q.LastName
                End If
                q.Contact = contactName

                If String.IsNullOrEmpty(q.AccRecContactName) And Not ctr.SelectSingleNode("./Name") Is Nothing Then
                    q.AccRecContactName = ctr.SelectSingleNode("./Name").InnerText
                End If


                If Not ctr.SelectSingleNode("./BillAddress") Is Nothing Then
                    Dim MailAddressLine1 As String = ""
                    Dim MailAddressLine2 As String = ""
                    Dim MailAddressLine3 As String = ""
                    Dim MailAddressLine4 As String = ""
                    Dim MailAddressLine5 As String = ""

                    If Not ctr.SelectSingleNode("./BillAddress/Addr1") Is Nothing Then
                        MailAddressLine1 = ctr.SelectSingleNode("./BillAddress/Addr1").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/Addr2") Is Nothing Then
                        MailAddressLine2 = ctr.SelectSingleNode("./BillAddress/Addr2").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/Addr3") Is Nothing Then
                        MailAddressLine3 = ctr.SelectSingleNode("./BillAddress/Addr3").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/Addr4") Is Nothing Then
                        MailAddressLine4 = ctr.SelectSingleNode("./BillAddress/Addr4").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/Addr5") Is Nothing Then
                        MailAddressLine5 = ctr.SelectSingleNode("./BillAddress/Addr5").InnerText
                    End If

                    ' The five address lines are passed, with the account and contact names, to
                    ' common.returnAddress. The non-empty strings it returns are joined, each
                    ' followed by CR LF, so "1 Main St" and "Suite 4" give "1 Main St" CR LF
                    ' "Suite 4" CR LF.
                    Dim add_array As ArrayList
                    add_array = New ArrayList From {MailAddressLine1, MailAddressLine2, MailAddressLine3, MailAddressLine4, MailAddressLine5}
                    add_array = common.returnAddress(add_array, q.AccRecContactName, q.Contact)

                    ' MailAddress is reset only when the returned list has entries, and an empty
                    ' list leaves it untouched.
                    If add_array.Count > 0 Then
                        q.MailAddress = ""
                        For Each address As String In add_array
                            If Not String.IsNullOrEmpty(address) Then
                                q.MailAddress = q.MailAddress & address + Chr(13) & Chr(10)
                            End If
                        Next
                    End If

                    ' The address City is stored in the suburb field.
                    If Not ctr.SelectSingleNode("./BillAddress/City") Is Nothing Then
                        q.MailSuburb = ctr.SelectSingleNode("./BillAddress/City").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/State") Is Nothing Then
                        q.MailState = ctr.SelectSingleNode("./BillAddress/State").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/PostalCode") Is Nothing Then
                        q.MailPostcode = ctr.SelectSingleNode("./BillAddress/PostalCode").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./BillAddress/Country") Is Nothing Then
                        q.MailCountry = ctr.SelectSingleNode("./BillAddress/Country").InnerText
                    End If

                End If

                ' The ship address is handled the same way as the bill address, but it fills the
                ' Home fields.
                If Not ctr.SelectSingleNode("./ShipAddress") Is Nothing Then
                    Dim HomeAddressLine1 As String = ""
                    Dim HomeAddressLine2 As String = ""
                    Dim HomeAddressLine3 As String = ""
                    Dim HomeAddressLine4 As String = ""
                    Dim HomeAddressLine5 As String = ""

                    If Not ctr.SelectSingleNode("./ShipAddress/Addr1") Is Nothing Then
                        HomeAddressLine1 = ctr.SelectSingleNode("./ShipAddress/Addr1").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/Addr2") Is Nothing Then
                        HomeAddressLine2 = ctr.SelectSingleNode("./ShipAddress/Addr2").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/Addr3") Is Nothing Then
                        HomeAddressLine3 = ctr.SelectSingleNode("./ShipAddress/Addr3").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/Addr4") Is Nothing Then
                        HomeAddressLine4 = ctr.SelectSingleNode("./ShipAddress/Addr4").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/Addr5") Is Nothing Then
                        HomeAddressLine5 = ctr.SelectSingleNode("./ShipAddress/Addr5").InnerText
                    End If

                    Dim add_array As ArrayList

                    add_array = New ArrayList From {HomeAddressLine1, HomeAddressLine2, HomeAddressLine3, HomeAddressLine4, HomeAddressLine5}
                    add_array = common.returnAddress(add_array, q.AccRecContactName, q.Contact)

                    If add_array.Count > 0 Then
                        q.HomeAddress = ""
                        For Each address As String In add_array
                            If Not String.IsNullOrEmpty(address) Then
                                q.HomeAddress = q.HomeAddress + address + Chr(13) + Chr(10)
                            End If
                        Next
                    End If


                    If Not ctr.SelectSingleNode("./ShipAddress/City") Is Nothing Then
                        q.HomeSuburb = ctr.SelectSingleNode("./ShipAddress/City").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/State") Is Nothing Then
                        q.HomeState = ctr.SelectSingleNode("./ShipAddress/State").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/PostalCode") Is Nothing Then
                        q.HomePostcode = ctr.SelectSingleNode("./ShipAddress/PostalCode").InnerText
                    End If

                    If Not ctr.SelectSingleNode("./ShipAddress/Country") Is Nothing Then
                        q.HomeCountry = ctr.SelectSingleNode("./ShipAddress/Country").InnerText
                    End If

                End If

                ' Phone, AltPhone, Fax, Email, Notes and CreditLimit are each copied as text only
                ' when present, and an absent element leaves its field unset.
                If Not ctr.SelectSingleNode("./Phone") Is Nothing Then
                    q.Phone1 = ctr.SelectSingleNode("./Phone").InnerText
                End If

                If Not ctr.SelectSingleNode("./AltPhone") Is Nothing Then
                    q.Phone2 = ctr.SelectSingleNode("./AltPhone").InnerText
                End If

                If Not ctr.SelectSingleNode("./Fax") Is Nothing Then
                    q.Fax = ctr.SelectSingleNode("./Fax").InnerText
                End If

                If Not ctr.SelectSingleNode("./Email") Is Nothing Then
                    q.Email = ctr.SelectSingleNode("./Email").InnerText
                End If

                If Not ctr.SelectSingleNode("./Notes") Is Nothing Then
                    q.Notes = ctr.SelectSingleNode("./Notes").InnerText
                End If
                If Not ctr.SelectSingleNode("./CreditLimit") Is Nothing Then
                    q.CreditLimit = ctr.SelectSingleNode("./CreditLimit").InnerText
                End If

                ' The tax registration number is read only in UK country mode.
                If QBHostInfo.CountryMode = "UK" Then
                    If Not ctr.SelectSingleNode("./TaxRegistrationNumber") Is Nothing Then
                        q.TaxNumber = ctr.SelectSingleNode("./TaxRegistrationNumber").InnerText
                    End If
                End If

                ' Currency is mapped only when the host supports multiple currencies and
                ' cb_multiple_currencies is ticked. The ListID is looked up in QBCurrencies, the
                ' last match's code is kept, and no match leaves Currency unset. A CurrencyRef
                ' without a ListID throws here.
                If QBHostInfo.SupportsMultiCurrency Then
                    If cb_multiple_currencies.Checked Then
                        If Not ctr.SelectSingleNode("./CurrencyRef") Is Nothing Then
                            Dim listID As String = ctr.SelectSingleNode("./CurrencyRef/ListID").InnerText
                            If Not String.IsNullOrEmpty(listID) Then
                                For Each curr As QBXMLCurrency In QBCurrencies
                                    If curr.ListID = listID Then
                                        q.Currency = curr.CurrencyCode
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' Terms are matched by ListID in QBTerms. Standard terms get type "invoice" and
                ' any other type gets "month", both taking DueDays; for example, a Standard term
                ' with DueDays 30 gives "invoice" and 30.
                If Not ctr.SelectSingleNode("./TermsRef") Is Nothing Then
                    Dim listID As String = ctr.SelectSingleNode("./TermsRef/ListID").InnerText
                    If Not String.IsNullOrEmpty(listID) Then
                        For Each term As QBXMLTerms In QBTerms
                            If term.ListID = listID Then
                                If term.Type = "Standard" Then
                                    q.PaymentTermType = "invoice"
                                    q.PaymentTerm = term.DueDays
                                Else
                                    q.PaymentTermType = "month"
                                    q.PaymentTerm = term.DueDays
                                End If
                            End If
                        Next
                    End If
                End If

                ' Only Sublevel-0 customers reach this Add, and the others are left out without
                ' any log entry.
                Results_List.Add(q)
            End If
        Next
        Return Results_List
    End Function
End Class
