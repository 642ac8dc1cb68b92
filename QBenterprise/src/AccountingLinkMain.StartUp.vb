Imports System.Net
Imports IniParser
Imports System.IO
Imports System.Xml
Imports Microsoft.Win32
Imports System.Management

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Startup runs in a fixed order. Paths and the log folder come first, then parsedData is
    ''' loaded, and only after that do any iniLoad, iniSave or read_talrevo_QB_settings calls run.
    ''' Debug and proxy settings are applied before showAlertBox, which reads the proxy boxes.
    ''' CountryMode is worked out from the host's qbXML version near the end, and the sales and
    ''' purchase controls are shown or hidden from it.
    ''' </summary>
    Private Sub QBMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' This is registered first, so exceptions thrown by any later startup step reach common's
        ' handler.
        AddHandler System.AppDomain.CurrentDomain.UnhandledException, AddressOf common.UnhandledExceptionEventRaised

        path = common.get_path()
        ' appDataPath takes the install path from get_path, not the AppData folder. The settings
        ' and logs go under roaming ApplicationData instead.
        appDataPath = path
        settingsPath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\talreVo"

        Dim local_Log_File_Dir = settingsPath & "\Logs"

        Try
            ' CreateDirectory also builds any missing parent folders. If it throws, the user is
            ' told and Application.Exit is requested.
            If Not Directory.Exists(local_Log_File_Dir) Then
                Directory.CreateDirectory(local_Log_File_Dir)
            End If
        Catch ex As Exception
            MessageBox.Show("Unable to create log settings path at " & local_Log_File_Dir & "." & vbCrLf & ex.Message, "Error Reading Settings File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Application.Exit()
            Me.Close()
        End Try
        ' The trailing backslash lets log file names be appended straight onto Log_file_Dir.
        Log_file_Dir = local_Log_File_Dir & "\"

        ' parsedData holds an empty IniData until LoadFile below replaces it with the file's
        ' contents.
        parsedData = New IniData
        If Not File.Exists(settingsPath & "\" & settingsFileName) Then
            ' This runs only when the settings file is missing, so LoadFile always has a file to
            ' read.
            buildBlankIniFile()
        End If
        Try
            parsedData = parser.LoadFile(settingsPath & "\" & settingsFileName)
        Catch ex As Exception
            MessageBox.Show("Your Settings File has become corrupted.  Settings will be removed and you will be prompted to re setup the link.  Please contact Support if you need help." & vbCrLf & ex.Message, "Error Reading Settings File", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' An older .bak is deleted first because File.Move throws when the target already
            ' exists. For example, a name "x.ini" is moved to "x.bak". On the next launch no .ini
            ' is found, so a blank one is built.
            Try
                File.Delete(settingsPath & "\" & settingsFileName.Replace(".ini", ".bak"))
            Catch ex2 As Exception
            End Try
            Try
                File.Move(settingsPath & "\" & settingsFileName, settingsPath & "\" & settingsFileName.Replace(".ini", ".bak"))
            Catch ex2 As Exception
            End Try
            ' doClose is set and Exit Sub stops every later startup step once the unreadable file
            ' has been moved aside.
            doClose = True
            Application.Exit()
            Me.Close()
            Exit Sub
        End Try

        'Check for Debug Setting in Ini File
        If parsedData("DEBUG")("ON").ToString = "1" Then
            debug = True
            Me.Activate()
            Me.BringToFront()
            Dim myResult = MessageBox.Show("Debug Mode is currently enabled. Turn Off?", "DEBUG MODE IS ON", MessageBoxButtons.YesNo)
            ' Answering Yes turns debug off for this run and stores "0", so the prompt does not
            ' return on the next launch.
            If myResult = DialogResult.Yes Then
                debug = False
                common.iniSave("DEBUG", "ON", "0")
            Else
                ' Keeping debug on shows the test and XML controls, tints every tab and stores "1"
                ' again.
                debug = True
                cb_testmode.Visible = True
                cb_testmode.Checked = True
                cb_debug.Visible = True
                cb_debug.Checked = True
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

            End If
            ' This only offers to delete a debug.txt on the desktop. Nothing changes unless the
            ' user answers Yes.
            If File.Exists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\debug.txt") Then
                Dim myResult2 = MessageBox.Show("Debug File Exists - Delete?", "Delete Debug File?", MessageBoxButtons.YesNo)
                If myResult2 = DialogResult.Yes Then
                    File.Delete(My.Computer.FileSystem.SpecialDirectories.Desktop & "\debug.txt")
                End If
            End If
        End If
        lbl_installation_path.Text = path
        If debug Then
            common.write_debug("Instalation Path is set to " & path)
            common.writeLogToTalreVo("", "Info", "Instalation Path is set to " & path, AppLogEnum.Default_result, "")
        End If
        ' The PROXY/ON string is converted to Boolean here. A stored "True" or a nonzero number
        ' fills the proxy boxes, and showAlertBox later reads those boxes to build its WebProxy.
        If parsedData("PROXY")("ON").ToString Then
            If debug Then common.write_debug("Proxy is turned on")
            txt_proxy.Text = parsedData("PROXY")("SERVER").ToString
            txt_proxyport.Text = parsedData("PROXY")("PORT").ToString
            txt_proxyUN.Text = parsedData("PROXY")("UN").ToString
            ' The proxy password is stored encrypted under its own key string, separate from the
            ' login password, and is decrypted here into the box.
            txt_proxyPass.Text = Crypto.Decrypt(parsedData("PROXY")("PASS").ToString, "PLACEHOLDER_KEY_")
            cb_proxy.Checked = True
            If debug Then
                txttoadd = "Proxy server is " & txt_proxy.Text
                common.write_debug(txttoadd)
                common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
            End If
            If debug Then
                txttoadd = "Proxy port is " & txt_proxyport.Text
                common.write_debug(txttoadd)
                common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
            End If
            If debug Then
                txttoadd = "Proxy Username is " & txt_proxyUN.Text
                common.write_debug(txttoadd)
                common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
            End If
            If debug Then
                ' Only "(empty)" or a masked value is logged, never the decrypted password.
                txttoadd = "Proxy Password is " & If(txt_proxyPass.Text = "", "(empty)", "********")
                common.write_debug(txttoadd)
                common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
            End If
            ' This Events entry is written whether or not debug is on.
            common.writeLogToTalreVo("", "Events", "Connected via Proxy " & txt_proxy.Text & " Port: " & txt_proxyport.Text, AppLogEnum.App_Info_result, "")

        End If
        'Check if autoupdater is required
        'run the autoupdate program if it is.
        If autoupdate_required() Then
            If debug Then
                txttoadd = "Auto Update is required"
                common.write_debug(txttoadd)
                common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
            End If
            ' This runs only when autoupdate_required returns True. The rest of Load continues
            ' after the call.
            Auto_Update()
        End If

        If debug Then common.write_debug("--------------------------------------")
        'Remove the TempTab tabPage from the Data Tab Control
        TempTab = DataTab.TabPages.Item(4)
        ' The page at index 4 is kept in TempTab before it is removed, so it can be added back
        ' later. In debug mode it stays visible.
        If Not debug Then DataTab.TabPages.RemoveAt(4)
        ' Migration runs only when checkRunOnce returns False. Each path that migrates stores
        ' RUNONCE "false", so it is not repeated.
        If Not common.checkRunOnce() Then
            Dim fromRegistry As Boolean = False
            Try
                ' The key is opened writable. When it exists, the registry settings are loaded and
                ' the older files below are ignored.
                regKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\talreVo_QB_AL", True)
                If Not regKey Is Nothing Then
                    loadRegistrySettings()
                    fromRegistry = True
                    common.iniSave("VERSION", "RUNONCE", "false")
                End If
            Catch ex As Exception

            End Try

            If Not fromRegistry Then

                ' Without registry settings, an older burgercranker.ini in the install folder is
                ' imported and then renamed. Only when neither is found does the setup wizard run.
                If File.Exists(path & "\burgercranker.ini") Then
                    If debug Then common.write_debug("Loading settings from BurgerCranker.ini")
                    process_ini_file(True)
                    rename_ini_old()
                    common.iniSave("VERSION", "RUNONCE", "false")
                Else
                    'update version - runonce if Version is running for the first time
                    'if current version settings is missing then link hasn't been run before -
                    'run the wizard
                    If debug Then
                        txttoadd = "Running the setup Wizard"
                        common.write_debug(txttoadd)
                        common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
                    End If
                    'set the payment fix to true for future updates
                    common.iniSave("VERSION", "PAYMENT_FIX", "true")
                    ' PAYMENT_FIX is stored before the wizard runs, so the flag is present even if
                    ' the wizard is cancelled.
                    run_setup_wizard()
                End If
            End If
        End If
        '------------------------------------------------------------------------
        'Create the XML Requests Dictionary so we can look up xml requests by name.
        '------------------------------------------------------------------------
        If debug Then common.write_debug("Creating XML Request Dictionary")
        ' These keys are the display names used to look up request names. v11TranslateCommands
        ' below must use exactly the same keys.
        xmlRequests.Add("Clients", "RequestClients")
        xmlRequests.Add("Suppliers", "RequestSuppliers")
        xmlRequests.Add("Employees", "RequestEmployees")
        xmlRequests.Add("Contractors", "RequestContractors")
        xmlRequests.Add("Invoices", "RequestClientInvoices")
        xmlRequests.Add("Payments", "RequestClientPayments")
        xmlRequests.Add("Supplier Invoices", "RequestSupplierInvoices")
        xmlRequests.Add("Contractor Invoices", "RequestContractorInvoices")
        xmlRequests.Add("Jobs", "RequestJobs")
        xmlRequests.Add("Inventory Journals", "RequestInventoryJournals")

        'v11 command changes
        v11TranslateCommands.Add("Clients", "AccRecContact")
        ' Suppliers and Contractors share one target, and so do both invoice types, so a reverse
        ' lookup from these values is not unique.
        v11TranslateCommands.Add("Suppliers", "AccPayContact")
        v11TranslateCommands.Add("Employees", "Employee")
        v11TranslateCommands.Add("Contractors", "AccPayContact")
        v11TranslateCommands.Add("Invoices", "AccRecInvoice")
        v11TranslateCommands.Add("Payments", "AccRecPayment")
        v11TranslateCommands.Add("Supplier Invoices", "AccPayInvoice")
        v11TranslateCommands.Add("Contractor Invoices", "AccPayInvoice")
        v11TranslateCommands.Add("Jobs", "Job")
        v11TranslateCommands.Add("Inventory Journals", "InventoryJournal")


        'Set the Form Title and Version information
        If debug Then common.write_debug("Setting Program Title")
        ' In debug mode the title was already set above with a DEBUG MODE suffix, so it is not
        ' overwritten here.
        If Not debug Then Me.Text = "QuickBooks Accounting Link - Version " & LargeRevision & "." & SmallRevision
        lbl_version_main.Text = "Version: " & LargeRevision & "." & SmallRevision

        common.writeLogToTalreVo("", "Info", "QuickBooks Accounting Link Started", AppLogEnum.App_Info_result, "")
        common.writeLogToTalreVo("", "Events", "Link Started - Program path : " & path, AppLogEnum.App_Info_result, "")
        common.writeLogToTalreVo("", "Events", "Version: " & LargeRevision & "." & SmallRevision, AppLogEnum.App_Info_result, "")

        ' More than one HOSTS entry switches the form to a host dropdown. Otherwise the label
        ' shows the entry stored under key "0".
        If parsedData("HOSTS").Count > 1 Then
            isMultiHost = True
            common.fillMultiHostDropdown()
            cb_hosts.Visible = True
            lbl_talrevo_host_address.Visible = False
        End If
        If Not isMultiHost Then
            cb_hosts.Visible = False
            lbl_talrevo_host_address.Visible = True
            lbl_talrevo_host_address.Text = parsedData("HOSTS")("0")
        End If
        'Call the function to Read the Setting File and Fill the Control Values with those Settings
        read_talrevo_QB_settings(True, True, False)

        ' checkVersion runs after the first read_talrevo_QB_settings call, which has restored the
        ' login fields.
        talreVoVersion = common.checkVersion("")

        If debug Then common.write_debug("Populating the Search box with Valid Options")

        'Fill the Search Box Combo Combo with our valid options
        fill_searchbox()

        ' Per-session state is reset here before company selection starts.
        Data_Exists = "No"
        company_count = 0
        first_page = 0
        cb_history_filter.SelectedIndex = 0
        talrevo_changed = True

        company_ID = common.get_company_id()

        'Set the Company Number
        'If tempSelectedCompany Is Void it means we are NOT running setup wizard so we need to look at the ini File
        If tempSelectedCompany <> "" Then
            ' A non-empty tempSelectedCompany means the wizard picked a company. For example, "2"
            ' selects combo index 2 and stores company_ID_Array(2) as the host's SELECTED_COMPANY.
            cb_talrevo_company.SelectedIndex = tempSelectedCompany
            talreVoConnectionInfo.selectedCompany = tempSelectedCompany
            common.iniSave(talreVoConnectionInfo.host, "SELECTED_COMPANY", company_ID_Array(tempSelectedCompany))
        Else
            ' The earlier read used initial True and restored only login fields. This second read
            ' runs after selectedCompany is known, so the host_company section name resolves and
            ' the sync checkboxes load.
            selectedCompany = common.iniLoad(talreVoConnectionInfo.host, "SELECTED_COMPANY")
            talreVoConnectionInfo.selectedCompany = selectedCompany
            read_talrevo_QB_settings(True, False, False)
            Try
                If cb_talrevo_company.Enabled = True Then
                    Dim index As Integer
                    ' Array.IndexOf returns -1 when the stored ID is not in the array. Assigning
                    ' -1 leaves the combo with no selection.
                    index = Array.IndexOf(company_ID_Array, selectedCompany)
                    cb_talrevo_company.SelectedIndex = index
                End If
            Catch ex As Exception

            End Try
        End If
        '*************************************
        Try
            ' Only a non-empty, non-negative ID is logged. A value that cannot be compared as a
            ' number is dropped by the empty Catch.
            If company_ID <> "" And company_ID >= 0 Then
                common.writeLogToTalreVo("", "Info", "Company ID set to " & CStr(company_ID), AppLogEnum.App_Info_result, "")
            End If
        Catch ex As Exception

        End Try
        '********************************************

        save_talrevoQBsettings(True)

        If debug Then
            txttoadd = "Accounting Link Startup Complete" & vbCrLf & "--------------------------------------"
            common.write_debug(txttoadd)
            common.writeLogToTalreVo("", "Info", txttoadd, AppLogEnum.Default_result, "")
        End If

        '-----------------------------------------------------
        'Changes for version 4.0 of QB Link -
        'This sets the numericupdown values using those from our setting ini file.
        '-----------------------------------------------------
        Try
            ' The NUD section is keyed by control name, and only direct children of
            ' viewDataTabOptions are visited. An empty value keeps the control's designer default.
            ' A value that fails to convert ends both loops through the shared Catch.
            For Each c As Control In viewDataTabOptions.Controls
                If TypeOf c Is NumericUpDown Then
                    Dim nud As NumericUpDown = c
                    Dim nudValue = parsedData("NUD")(nud.Name)
                    If nudValue <> "" Then
                        nud.Value = nudValue
                    End If
                End If
            Next
            For Each c As Control In viewDataTabOptions.Controls
                If TypeOf c Is CheckBox Then
                    Dim chk As CheckBox = c
                    Dim chkValue = parsedData("NUD")(chk.Name)
                    If chkValue <> "" Then
                        chk.Checked = chkValue
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        ' A LOCKDOWN value that converts to True opens the Setup tab and sets lockdown.
        If parsedData("VERSION")("LOCKDOWN") Then
            Me.DataTab.SelectedTab = Me.tabSetup
            lockdown = True
        End If

        'Log Date Hack
        Dim logFileName As String
        logFileName = common.getLogFileName()
        Try
            ' Substring(0, Length) is the whole name. If CDate cannot parse it as a date, the raw
            ' name is shown instead.
            Me.lbl_logDate.Text = FormatDateTime(CDate(logFileName.Substring(0, logFileName.Length)), DateFormat.ShortDate)
        Catch ex As Exception
            Me.lbl_logDate.Text = logFileName
        End Try


        'Load the QBVersion and Company Data here.
        getQBVersion(Nothing)
        ' The second call passes whatever SupportedQBXMLVersion holds after the first call.
        ' getQBCompanyInfo must come after both, because its request embeds that version.
        getQBVersion(QBHostInfo.SupportedQBXMLVersion)
        getQBCompanyInfo()

        If String.IsNullOrEmpty(QBHostInfo.SupportedQBXMLVersion) Then
            ' When no version was reported, "6.0" is assumed. That value falls in the AU branch
            ' below.
            QBHostInfo.SupportedQBXMLVersion = "6.0"
        End If
        ' Versions 8.0 and above pick US, CA or, for any other country, UK. Anything lower is AU
        ' whatever the country. For example, "13.0" with "US" gives US, and "7.0" with "US" gives
        ' AU.
        If CDec(QBHostInfo.SupportedQBXMLVersion) >= 8.0 And QBHostInfo.Country = "US" Then
            QBHostInfo.CountryMode = "US"
        ElseIf CDec(QBHostInfo.SupportedQBXMLVersion) >= 8.0 And QBHostInfo.Country = "CA" Then
            QBHostInfo.CountryMode = "CA"
        ElseIf CDec(QBHostInfo.SupportedQBXMLVersion) >= 8.0 Then
            QBHostInfo.CountryMode = "UK"
        Else
            QBHostInfo.CountryMode = "AU"
        End If

        ' These defaults hide the default-item boxes and multi-currency. Only the US and CA
        ' branches below reveal them.
        lbl_multi_currency_warning.Visible = True
        cb_multiple_currencies.Visible = False
        lbl_sales_item.Visible = False
        lbl_purchase_item.Visible = False
        txt_sales.Visible = False
        txt_purchase.Visible = False
        btn_qb_items.Visible = True
        QBHostInfo.SupportsMultiCurrency = False

        If QBHostInfo.CountryMode = "US" Then
            lbl_multi_currency_warning.Visible = False
            cb_multiple_currencies.Visible = True
            lbl_sales_item.Visible = True
            lbl_purchase_item.Visible = True
            txt_sales.Visible = True
            txt_purchase.Visible = True
            btn_qb_items.Visible = False
            ' Every sales-side slot shares one QBXMLItem and every purchase-side slot, including
            ' freight, restock and CIS, shares the other. Changing Name on one of them changes it
            ' for every slot that shares it.
            Dim salesItem As New QBXMLItem
            Dim purchaseItem As New QBXMLItem
            ' The per-company section is used when it exists, with LINK as the fallback, matching
            ' read_talrevo_QB_settings.
            If parsedData.Sections.ContainsSection(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany) Then
                salesItem.Name = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_sales")
                purchaseItem.Name = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_purchase")
            Else
                salesItem.Name = common.iniLoad("LINK", "cb_default_sales")
                purchaseItem.Name = common.iniLoad("LINK", "cb_default_purchase")
            End If
            QBHostInfo.ItemDefaultSales = salesItem
            QBHostInfo.ItemDefaultNoTaxSales = salesItem
            QBHostInfo.ItemDefaultPurchase = purchaseItem
            QBHostInfo.ItemDefaultNoTaxPurchase = purchaseItem
            QBHostInfo.ItemRoundingSales = salesItem
            QBHostInfo.ItemRoundingPurchase = purchaseItem
            QBHostInfo.ItemFreight = purchaseItem
            QBHostInfo.ItemRestock = purchaseItem
            QBHostInfo.ItemCIS = purchaseItem
            QBHostInfo.SupportsMultiCurrency = True
            txt_sales.Text = salesItem.Name
            txt_purchase.Text = purchaseItem.Name
        ElseIf QBHostInfo.CountryMode = "CA" Then
            ' CA matches US apart from the items button, which stays visible here.
            lbl_multi_currency_warning.Visible = False
            cb_multiple_currencies.Visible = True
            QBHostInfo.SupportsMultiCurrency = True
            lbl_sales_item.Visible = True
            lbl_purchase_item.Visible = True
            txt_sales.Visible = True
            txt_purchase.Visible = True
            btn_qb_items.Visible = True
            Dim salesItem As New QBXMLItem
            Dim purchaseItem As New QBXMLItem
            If parsedData.Sections.ContainsSection(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany) Then
                salesItem.Name = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_sales")
                purchaseItem.Name = common.iniLoad(talreVoConnectionInfo.host & "_" & talreVoConnectionInfo.selectedCompany, "cb_default_purchase")
            Else
                salesItem.Name = common.iniLoad("LINK", "cb_default_sales")
                purchaseItem.Name = common.iniLoad("LINK", "cb_default_purchase")
            End If
            QBHostInfo.ItemDefaultSales = salesItem
            QBHostInfo.ItemDefaultNoTaxSales = salesItem
            QBHostInfo.ItemDefaultPurchase = purchaseItem
            QBHostInfo.ItemDefaultNoTaxPurchase = purchaseItem
            QBHostInfo.ItemRoundingSales = salesItem
            QBHostInfo.ItemRoundingPurchase = purchaseItem
            QBHostInfo.ItemFreight = purchaseItem
            QBHostInfo.ItemRestock = purchaseItem
            QBHostInfo.ItemCIS = purchaseItem
            txt_sales.Text = salesItem.Name
            txt_purchase.Text = purchaseItem.Name
        End If

        'Check that the QB Items are filled in - if not the link will display the QBItems form.
        If QBHostInfo.CountryMode <> "US" Then
            Dim itemsResult As String = "false"
            Try
                ' LoadQBItems returns the string "true" only when all items are filled in.
                ' itemsResult starts as "false", so a result that is never assigned counts as
                ' missing.
                itemsResult = QBitems.LoadQBItems(False)
            Catch ex As Exception
                common.writeLogToTalreVo("", "Error", "Unable to check for QB Items: " & ex.Message, AppLogEnum.Error_Result, "")
                MessageBox.Show("Unable to check for QB Items: " & ex.Message & " :: Link will now close", "Error", MessageBoxButtons.OK)
                Application.Exit()
                Me.Close()
            End Try
            common.write_debug("talreVo / QB Connection Test for Items :" & itemsResult.ToString())
            Try
                If itemsResult = "true" Then
                    common.write_debug("All QB Items Found filled in")
                    QBitems.Hide()
                Else
                    common.write_debug("QB Items Found not filled in :: " & itemsResult)
                    ' When items are missing, the main buttons are disabled and the QBitems form
                    ' is shown to collect them.
                    common.disable_buttons()
                    QBitems.Show()
                End If
            Catch ex As Exception
                common.writeLogToTalreVo("", "Error", "Unable to check for QB Items: " & ex.Message, AppLogEnum.Error_Result, "")
                MessageBox.Show("Unable to check for QB Items: " & ex.Message & " :: Link will now close", "Error", MessageBoxButtons.OK)
                Application.Exit()
                Me.Close()
            End Try
        End If

        ' The codes are appended each time Load runs, with nothing removed first.
        states.Add("wa")
        states.Add("vic")
        states.Add("tas")
        states.Add("qld")
        states.Add("act")
        states.Add("nsw")
        states.Add("nt")
        states.Add("sa")

        ' This is called after the proxy boxes are filled, so the alert request can go through the
        ' proxy.
        showAlertBox()

        If V11 Then
            cb_load_dependents.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' An XML task naming the link type and revision is posted, and any AlertMessage text in the
    ''' reply is shown in a modal Form1. It returns True only when an alert was shown. On a network
    ''' or parse error the failure is logged and False is returned, with no message box.
    ''' </summary>
    Public Function showAlertBox()
        Dim alertText As String = ""
        Try
            ' ServicePointManager is process-wide, so this callback also applies to every later
            ' HTTPS request in the program.
            System.Net.ServicePointManager.ServerCertificateValidationCallback =
            AddressOf ValidateCertificate
            Dim templateMS = New MemoryStream()
            ' XmlWriter.Create with default settings writes UTF-8 with a byte-order mark and an
            ' XML declaration into the stream.
            Dim templateWriter As XmlWriter = XmlWriter.Create(templateMS)
            templateWriter.WriteStartElement("Tasks")
            templateWriter.WriteStartElement("GetAlertMessage")

            templateWriter.WriteElementString("Type", accountingLinkType)
            templateWriter.WriteElementString("LargeRevision", LargeRevision)
            templateWriter.WriteElementString("SmallRevision", SmallRevision)

            templateWriter.WriteEndElement()
            templateWriter.WriteEndElement()

            templateWriter.Close()

            ' Decoding as ASCII turns each of the mark's three non-ASCII bytes into "?", which is
            ' why "???" is stripped below.
            Dim suppliersStr As String = System.Text.Encoding.ASCII.GetString(templateMS.ToArray)
            Dim url As String = "https://lookup.vendor.example/update/accountsUpdatev11.php"

            Dim xmlString As String = suppliersStr.Replace("???", "")


            Dim req As HttpWebRequest = System.Net.WebRequest.Create(url)
            Dim upload As String = xmlString
            Dim formDataBytes As Array = System.Text.Encoding.ASCII.GetBytes(upload)
            ' The timeout is in milliseconds, so 110000 is 110 seconds.
            req.Timeout = 110000

            If cb_proxy.Checked Then
                Dim myProxy As WebProxy
                ' With a port the host and port constructor is used. Without one, the
                ' WebProxy(String, Boolean) overload is used. Credentials are attached only when
                ' both username and password are filled.
                If txt_proxyport.Text <> "" Then
                    myProxy = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    myProxy = New WebProxy(txt_proxy.Text, True)
                End If
                If txt_proxyUN.Text <> "" And txt_proxyPass.Text <> "" Then
                    myProxy.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If
                req.Proxy = myProxy

            End If
            req.Method = "POST"
            req.ContentType = "text/xml"
            ' ASCII gives one byte per character, so the string length equals the byte count
            ' written below.
            req.ContentLength = upload.Length
            Dim stream As Stream = req.GetRequestStream()
            stream.Write(formDataBytes, 0, formDataBytes.Length)
            stream.Close()

            Dim loginString As String
            Using response As WebResponse = req.GetResponse()
                Using reader As New StreamReader(response.GetResponseStream(), System.Text.Encoding.ASCII)
                    loginString = reader.ReadToEnd()
                End Using
            End Using

            ' Anything before the first "<" is dropped. A reply with no "<" makes IndexOf return
            ' -1, Substring throws, and the function returns False.
            loginString = loginString.Substring(loginString.IndexOf("<"))

            Dim doc As XmlDocument = New XmlDocument()
            doc.LoadXml(loginString)

            ' GetElementsByTagName finds AlertMessage elements at any depth. Text is read only
            ' from those that hold a child AlertMessage, and the last one found wins.
            Dim posts As XmlNodeList = doc.GetElementsByTagName("AlertMessage")


            For i As Integer = 0 To posts.Count - 1
                If posts(i).SelectSingleNode("./AlertMessage") IsNot Nothing Then
                    alertText = posts(i).SelectSingleNode("./AlertMessage").InnerText
                End If
            Next

            If Not alertText = "" Then
                Me.Activate()
                Me.BringToFront()
                Dim Form1 As New Form1
                Form1.FormBorderStyle = FormBorderStyle.FixedDialog
                ' The dialog opens at the screen's top-left corner and blocks until it is closed.
                Form1.Location = New Point(0, 0)
                Form1.TextBox1.Text = alertText
                Form1.ShowDialog()
                Return True
            End If

        Catch ex As Exception
            txttoadd = "Error communicating with talreVo Servers : " & vbCrLf & ex.Message & vbCrLf & "Make sure you are connected to the " _
                                            & "Internet."
            common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
            Return False
        End Try

        Return False
    End Function
    ''' <summary>
    ''' A qbXML CompanyQueryRq is built with the supported version in its processing instruction,
    ''' sent through getQBReply, and the reply goes to setCompanyInfoFromQBResponse. Failures are
    ''' logged, and "" is returned either way.
    ''' </summary>
    Public Function getQBCompanyInfo()
        Dim myStringQuery = ""
        myStringQuery += "<?xml version=""1.0"" ?>"
        myStringQuery += "<?qbxml version="""
        ' For example, version "13.0" produces <?qbxml version="13.0"?>. An empty version leaves
        ' the attribute empty, so this runs before the "6.0" default is applied in Load.
        myStringQuery += QBHostInfo.SupportedQBXMLVersion
        myStringQuery += """?>"
        myStringQuery += "<QBXML>"
        ' stopOnError tells the host to stop at the first failing request. There is only one
        ' request here.
        myStringQuery += "<QBXMLMsgsRq onError=""stopOnError"">"
        myStringQuery += "<CompanyQueryRq>"
        myStringQuery += "</CompanyQueryRq>"
        myStringQuery += "</QBXMLMsgsRq>"
        myStringQuery += "</QBXML>"

        If debug Then
            common.write_debug("[getQBCompanyInfo] :: INPUT: ")
            common.write_debug(myStringQuery)
        End If
        Dim myStringResponse As String
        Try
            myStringResponse = getQBReply(myStringQuery, True)
            If debug Then
                common.write_debug("[getQBCompanyInfo] :: RESPONSE: ")
                common.write_debug(myStringResponse)
            End If
            setCompanyInfoFromQBResponse(myStringResponse)
        Catch ex As Exception
            common.writeLogToTalreVo("", "Error", "Unable to read company information from QuickBooks: " & ex.Message, AppLogEnum.Error_Result, "")
        End Try

        Return ""
    End Function


End Class
