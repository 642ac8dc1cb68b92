Partial Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AccountingLinkMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DataTab = New System.Windows.Forms.TabControl()
        Me.tabMain = New System.Windows.Forms.TabPage()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.panel_please_wait = New System.Windows.Forms.Panel()
        Me.lbl_action = New System.Windows.Forms.Label()
        Me.lbl_data_found = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.cb_hosts = New System.Windows.Forms.ComboBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.lbl_talrevo_host_address = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.lbl_myob_company_name = New System.Windows.Forms.Label()
        Me.lbl_talrevo_company_name = New System.Windows.Forms.Label()
        Me.cb_talrevo_company = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.btn_stop = New System.Windows.Forms.Button()
        Me.lbl_inventory_error = New System.Windows.Forms.Label()
        Me.lbl_test_main = New System.Windows.Forms.Label()
        Me.lbl_inventory_loaded = New System.Windows.Forms.Label()
        Me.lbljournals = New System.Windows.Forms.Label()
        Me.btn_load_data = New System.Windows.Forms.Button()
        Me.btn_search_data = New System.Windows.Forms.Button()
        Me.lbl_version_main = New System.Windows.Forms.Label()
        Me.btn_exit = New System.Windows.Forms.Button()
        Me.btn_main_help = New System.Windows.Forms.Button()
        Me.lbl_coninv_error = New System.Windows.Forms.Label()
        Me.lbl_inv_error = New System.Windows.Forms.Label()
        Me.lbl_invpay_error = New System.Windows.Forms.Label()
        Me.lbl_supinv_error = New System.Windows.Forms.Label()
        Me.lbl_emp_error = New System.Windows.Forms.Label()
        Me.lbl_sup_error = New System.Windows.Forms.Label()
        Me.lbl_clients_error = New System.Windows.Forms.Label()
        Me.lbl_coninv_loaded = New System.Windows.Forms.Label()
        Me.lblconinv = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.btn_post_data = New System.Windows.Forms.Button()
        Me.lbl_supinv_loaded = New System.Windows.Forms.Label()
        Me.lbl_invpay_loaded = New System.Windows.Forms.Label()
        Me.lbl_inv_loaded = New System.Windows.Forms.Label()
        Me.lbl_emp_loaded = New System.Windows.Forms.Label()
        Me.lbl_sup_loaded = New System.Windows.Forms.Label()
        Me.lbl_clients_loaded = New System.Windows.Forms.Label()
        Me.lblsupinv = New System.Windows.Forms.Label()
        Me.lblpay = New System.Windows.Forms.Label()
        Me.lblinv = New System.Windows.Forms.Label()
        Me.lblemp = New System.Windows.Forms.Label()
        Me.lblsup = New System.Windows.Forms.Label()
        Me.lblclients = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.lbl_talrevo_version = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.tabViewData = New System.Windows.Forms.TabPage()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.lbl_inventory_count_text = New System.Windows.Forms.Label()
        Me.lbl_inventory_count = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lbl_selected_all = New System.Windows.Forms.Label()
        Me.lbl_selected_coninv = New System.Windows.Forms.Label()
        Me.lbl_selected_supinv = New System.Windows.Forms.Label()
        Me.lbl_selected_payments = New System.Windows.Forms.Label()
        Me.lbl_selected_inv = New System.Windows.Forms.Label()
        Me.lbl_selected_clients = New System.Windows.Forms.Label()
        Me.lbl_selected_emp = New System.Windows.Forms.Label()
        Me.lbl_selected_sup = New System.Windows.Forms.Label()
        Me.rb_vd_contractor_inv = New System.Windows.Forms.RadioButton()
        Me.rb_vd_all = New System.Windows.Forms.RadioButton()
        Me.rb_vd_supplier_invoice = New System.Windows.Forms.RadioButton()
        Me.rb_vd_invoice_payment = New System.Windows.Forms.RadioButton()
        Me.rb_vd_invoices = New System.Windows.Forms.RadioButton()
        Me.rb_vd_employees = New System.Windows.Forms.RadioButton()
        Me.rb_vd_suppliers = New System.Windows.Forms.RadioButton()
        Me.rb_vd_clients = New System.Windows.Forms.RadioButton()
        Me.btn_toggle_select = New System.Windows.Forms.Button()
        Me.btn_show_xml_data = New System.Windows.Forms.Button()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.dgv_view_data = New System.Windows.Forms.DataGridView()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowXMLFromTalreVoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowXMLStatementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.lbl_test_viewdata = New System.Windows.Forms.Label()
        Me.tabHistory = New System.Windows.Forms.TabPage()
        Me.btn_printPreview = New System.Windows.Forms.Button()
        Me.btn_printLogs = New System.Windows.Forms.Button()
        Me.btn_todaysLogs = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.btn_filter = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lbl_logDate = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.btn_pastLogs = New System.Windows.Forms.Button()
        Me.txt_filtered = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.cb_history_filter = New System.Windows.Forms.ComboBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.txt_history = New System.Windows.Forms.TextBox()
        Me.lbl_test_history = New System.Windows.Forms.Label()
        Me.tabSetup = New System.Windows.Forms.TabPage()
        Me.panel_import = New System.Windows.Forms.Panel()
        Me.lbl_totalTime = New System.Windows.Forms.Label()
        Me.lbl_estimatedTime = New System.Windows.Forms.Label()
        Me.lbl_import_status = New System.Windows.Forms.Label()
        Me.initial_import_progress = New System.Windows.Forms.TextBox()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.lbl_initial_import_wait = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txt_accounts_payable = New System.Windows.Forms.TextBox()
        Me.txt_accounts_receivable = New System.Windows.Forms.TextBox()
        Me.cb_accounts_payable = New System.Windows.Forms.CheckBox()
        Me.cb_accounts_receivable = New System.Windows.Forms.CheckBox()
        Me.txt_location_of_data_file = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rb_qb_multiMode = New System.Windows.Forms.RadioButton()
        Me.rb_qb_singleMode = New System.Windows.Forms.RadioButton()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.cb_companyGroups = New System.Windows.Forms.CheckBox()
        Me.hold_qb_ticket = New System.Windows.Forms.TextBox()
        Me.cb_businessGroupTracking = New System.Windows.Forms.CheckBox()
        Me.lbl_selectedCompany = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.lbl_installation_path = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.cb_testmode = New System.Windows.Forms.CheckBox()
        Me.cb_talrevo_type = New System.Windows.Forms.ComboBox()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.cb_inventory = New System.Windows.Forms.CheckBox()
        Me.lbl_multi_currency_warning = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.cb_multiple_currencies = New System.Windows.Forms.CheckBox()
        Me.cb_combine = New System.Windows.Forms.CheckBox()
        Me.txt_talrevo_server = New System.Windows.Forms.TextBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.txt_talrevo_username = New System.Windows.Forms.TextBox()
        Me.txt_talrevo_password = New System.Windows.Forms.TextBox()
        Me.Label118 = New System.Windows.Forms.Label()
        Me.Label119 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.cb_con_inv = New System.Windows.Forms.CheckBox()
        Me.cb_contractors = New System.Windows.Forms.CheckBox()
        Me.cb_sup_inv = New System.Windows.Forms.CheckBox()
        Me.cb_payments = New System.Windows.Forms.CheckBox()
        Me.cb_invoices = New System.Windows.Forms.CheckBox()
        Me.cb_employees = New System.Windows.Forms.CheckBox()
        Me.cb_suppliers = New System.Windows.Forms.CheckBox()
        Me.cb_clients = New System.Windows.Forms.CheckBox()
        Me.log_load = New System.Windows.Forms.CheckBox()
        Me.cb_debug = New System.Windows.Forms.CheckBox()
        Me.cb_flagondup = New System.Windows.Forms.CheckBox()
        Me.cb_enable_verbose = New System.Windows.Forms.CheckBox()
        Me.tb_financeChargeCategory = New System.Windows.Forms.TextBox()
        Me.lbl_financeChargeCategory = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.cb_categoryTracking = New System.Windows.Forms.CheckBox()
        Me.cb_skipRecordsCheck = New System.Windows.Forms.CheckBox()
        Me.txt_test = New System.Windows.Forms.TextBox()
        Me.addBuilds = New System.Windows.Forms.Button()
        Me.cb_load_dependents = New System.Windows.Forms.CheckBox()
        Me.cb_dosimPROMatch = New System.Windows.Forms.CheckBox()
        Me.btn_keyboardShortcuts = New System.Windows.Forms.Button()
        Me.lbl_test_setup = New System.Windows.Forms.Label()
        Me.cb_departmentTracking = New System.Windows.Forms.CheckBox()
        Me.btn_qb_items = New System.Windows.Forms.Button()
        Me.btn_viewDataOptions = New System.Windows.Forms.Button()
        Me.btn_initial_import = New System.Windows.Forms.Button()
        Me.btn_save_settings = New System.Windows.Forms.Button()
        Me.btn_test_connection = New System.Windows.Forms.Button()
        Me.btn_setup_exit = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.txt_purchase = New System.Windows.Forms.TextBox()
        Me.txt_sales = New System.Windows.Forms.TextBox()
        Me.lbl_purchase_item = New System.Windows.Forms.Label()
        Me.lbl_sales_item = New System.Windows.Forms.Label()
        Me.tabAdvanced = New System.Windows.Forms.TabPage()
        Me.cb_allow_2011 = New System.Windows.Forms.CheckBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txt_proxyport = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txt_proxyPass = New System.Windows.Forms.TextBox()
        Me.txt_proxyUN = New System.Windows.Forms.TextBox()
        Me.txt_proxy = New System.Windows.Forms.TextBox()
        Me.cb_proxy = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog()
        Me.OpenFileDialog2 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog3 = New System.Windows.Forms.OpenFileDialog()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.OpenFileDialog4 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog5 = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog6 = New System.Windows.Forms.OpenFileDialog()
        Me.PageSetupDialog1 = New System.Windows.Forms.PageSetupDialog()
        Me.DataGridViewCheckBoxColumn1 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewCheckBoxColumn2 = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataTab.SuspendLayout()
        Me.tabMain.SuspendLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panel_please_wait.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabViewData.SuspendLayout()
        CType(Me.dgv_view_data, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.tabHistory.SuspendLayout()
        Me.tabSetup.SuspendLayout()
        Me.panel_import.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.tabAdvanced.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataTab
        '
        Me.DataTab.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataTab.Controls.Add(Me.tabMain)
        Me.DataTab.Controls.Add(Me.tabViewData)
        Me.DataTab.Controls.Add(Me.tabHistory)
        Me.DataTab.Controls.Add(Me.tabSetup)
        Me.DataTab.Controls.Add(Me.tabAdvanced)
        Me.DataTab.Location = New System.Drawing.Point(0, 0)
        Me.DataTab.Name = "DataTab"
        Me.DataTab.Padding = New System.Drawing.Point(10, 3)
        Me.DataTab.SelectedIndex = 0
        Me.DataTab.Size = New System.Drawing.Size(827, 685)
        Me.DataTab.TabIndex = 23
        '
        'tabMain
        '
        Me.tabMain.BackColor = System.Drawing.Color.White
        Me.tabMain.Controls.Add(Me.PictureBox5)
        Me.tabMain.Controls.Add(Me.panel_please_wait)
        Me.tabMain.Controls.Add(Me.Label46)
        Me.tabMain.Controls.Add(Me.Label24)
        Me.tabMain.Controls.Add(Me.Panel1)
        Me.tabMain.Controls.Add(Me.Label23)
        Me.tabMain.Controls.Add(Me.btn_stop)
        Me.tabMain.Controls.Add(Me.lbl_inventory_error)
        Me.tabMain.Controls.Add(Me.lbl_test_main)
        Me.tabMain.Controls.Add(Me.lbl_inventory_loaded)
        Me.tabMain.Controls.Add(Me.lbljournals)
        Me.tabMain.Controls.Add(Me.btn_load_data)
        Me.tabMain.Controls.Add(Me.btn_search_data)
        Me.tabMain.Controls.Add(Me.lbl_version_main)
        Me.tabMain.Controls.Add(Me.btn_exit)
        Me.tabMain.Controls.Add(Me.btn_main_help)
        Me.tabMain.Controls.Add(Me.lbl_coninv_error)
        Me.tabMain.Controls.Add(Me.lbl_inv_error)
        Me.tabMain.Controls.Add(Me.lbl_invpay_error)
        Me.tabMain.Controls.Add(Me.lbl_supinv_error)
        Me.tabMain.Controls.Add(Me.lbl_emp_error)
        Me.tabMain.Controls.Add(Me.lbl_sup_error)
        Me.tabMain.Controls.Add(Me.lbl_clients_error)
        Me.tabMain.Controls.Add(Me.lbl_coninv_loaded)
        Me.tabMain.Controls.Add(Me.lblconinv)
        Me.tabMain.Controls.Add(Me.Label30)
        Me.tabMain.Controls.Add(Me.btn_post_data)
        Me.tabMain.Controls.Add(Me.lbl_supinv_loaded)
        Me.tabMain.Controls.Add(Me.lbl_invpay_loaded)
        Me.tabMain.Controls.Add(Me.lbl_inv_loaded)
        Me.tabMain.Controls.Add(Me.lbl_emp_loaded)
        Me.tabMain.Controls.Add(Me.lbl_sup_loaded)
        Me.tabMain.Controls.Add(Me.lbl_clients_loaded)
        Me.tabMain.Controls.Add(Me.lblsupinv)
        Me.tabMain.Controls.Add(Me.lblpay)
        Me.tabMain.Controls.Add(Me.lblinv)
        Me.tabMain.Controls.Add(Me.lblemp)
        Me.tabMain.Controls.Add(Me.lblsup)
        Me.tabMain.Controls.Add(Me.lblclients)
        Me.tabMain.Controls.Add(Me.PictureBox1)
        Me.tabMain.Controls.Add(Me.Label5)
        Me.tabMain.Controls.Add(Me.Label17)
        Me.tabMain.Controls.Add(Me.Label20)
        Me.tabMain.Controls.Add(Me.PictureBox7)
        Me.tabMain.Controls.Add(Me.PictureBox6)
        Me.tabMain.Controls.Add(Me.lbl_talrevo_version)
        Me.tabMain.Controls.Add(Me.PictureBox4)
        Me.tabMain.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.tabMain.Location = New System.Drawing.Point(4, 22)
        Me.tabMain.Name = "tabMain"
        Me.tabMain.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMain.Size = New System.Drawing.Size(819, 659)
        Me.tabMain.TabIndex = 0
        Me.tabMain.Text = "Main"
        '
        'PictureBox5
        '
        Me.PictureBox5.ErrorImage = Nothing
        Me.PictureBox5.Image = CType(resources.GetObject("PictureBox5.Image"), System.Drawing.Image)
        Me.PictureBox5.InitialImage = CType(resources.GetObject("PictureBox5.InitialImage"), System.Drawing.Image)
        Me.PictureBox5.Location = New System.Drawing.Point(493, 20)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(64, 64)
        Me.PictureBox5.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox5.TabIndex = 108
        Me.PictureBox5.TabStop = False
        '
        'panel_please_wait
        '
        Me.panel_please_wait.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panel_please_wait.Controls.Add(Me.lbl_action)
        Me.panel_please_wait.Controls.Add(Me.lbl_data_found)
        Me.panel_please_wait.Controls.Add(Me.Label11)
        Me.panel_please_wait.Controls.Add(Me.ProgressBar1)
        Me.panel_please_wait.Controls.Add(Me.Label13)
        Me.panel_please_wait.Controls.Add(Me.Label12)
        Me.panel_please_wait.Location = New System.Drawing.Point(32, 297)
        Me.panel_please_wait.Name = "panel_please_wait"
        Me.panel_please_wait.Size = New System.Drawing.Size(432, 324)
        Me.panel_please_wait.TabIndex = 73
        Me.panel_please_wait.Visible = False
        '
        'lbl_action
        '
        Me.lbl_action.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_action.Location = New System.Drawing.Point(93, 229)
        Me.lbl_action.Name = "lbl_action"
        Me.lbl_action.Size = New System.Drawing.Size(208, 13)
        Me.lbl_action.TabIndex = 5
        '
        'lbl_data_found
        '
        Me.lbl_data_found.Location = New System.Drawing.Point(219, 210)
        Me.lbl_data_found.Name = "lbl_data_found"
        Me.lbl_data_found.Size = New System.Drawing.Size(105, 13)
        Me.lbl_data_found.TabIndex = 4
        Me.lbl_data_found.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl_data_found.Visible = False
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(93, 210)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(130, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "Number of records found: "
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(95, 184)
        Me.ProgressBar1.MarqueeAnimationSpeed = 1
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(231, 23)
        Me.ProgressBar1.TabIndex = 2
        '
        'Label13
        '
        Me.Label13.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 21.75!)
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(141, 135)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(204, 33)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "... Please Wait"
        Me.Label13.Visible = False
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 21.75!)
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(75, 61)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(271, 66)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Loading information" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from talreVo..."
        Me.Label12.Visible = False
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label46.Location = New System.Drawing.Point(23, 113)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(2, 153)
        Me.Label46.TabIndex = 104
        '
        'Label24
        '
        Me.Label24.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(23, 264)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(772, 2)
        Me.Label24.TabIndex = 102
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.Panel1.Controls.Add(Me.Label45)
        Me.Panel1.Controls.Add(Me.cb_hosts)
        Me.Panel1.Controls.Add(Me.Label25)
        Me.Panel1.Controls.Add(Me.lbl_talrevo_host_address)
        Me.Panel1.Controls.Add(Me.Label43)
        Me.Panel1.Controls.Add(Me.Label44)
        Me.Panel1.Controls.Add(Me.lbl_myob_company_name)
        Me.Panel1.Controls.Add(Me.lbl_talrevo_company_name)
        Me.Panel1.Controls.Add(Me.cb_talrevo_company)
        Me.Panel1.Location = New System.Drawing.Point(24, 115)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(771, 152)
        Me.Panel1.TabIndex = 101
        '
        'Label45
        '
        Me.Label45.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label45.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(769, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(2, 151)
        Me.Label45.TabIndex = 103
        '
        'cb_hosts
        '
        Me.cb_hosts.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_hosts.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_hosts.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_hosts.FormattingEnabled = True
        Me.cb_hosts.IntegralHeight = False
        Me.cb_hosts.Location = New System.Drawing.Point(134, 14)
        Me.cb_hosts.Name = "cb_hosts"
        Me.cb_hosts.Size = New System.Drawing.Size(621, 28)
        Me.cb_hosts.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.cb_hosts, "Select the talreVo host that you wish to use.")
        Me.cb_hosts.Visible = False
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(17, 19)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(117, 19)
        Me.Label25.TabIndex = 98
        Me.Label25.Text = "talreVo Host:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_talrevo_host_address
        '
        Me.lbl_talrevo_host_address.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_talrevo_host_address.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_talrevo_host_address.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_talrevo_host_address.Location = New System.Drawing.Point(139, 16)
        Me.lbl_talrevo_host_address.Name = "lbl_talrevo_host_address"
        Me.lbl_talrevo_host_address.Size = New System.Drawing.Size(610, 23)
        Me.lbl_talrevo_host_address.TabIndex = 99
        Me.lbl_talrevo_host_address.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_talrevo_host_address.UseMnemonic = False
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(15, 50)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(155, 19)
        Me.Label43.TabIndex = 50
        Me.Label43.Text = "talreVo Company:"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(17, 114)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(185, 19)
        Me.Label44.TabIndex = 51
        Me.Label44.Text = "Quickbooks Company:"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_myob_company_name
        '
        Me.lbl_myob_company_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_myob_company_name.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_myob_company_name.Location = New System.Drawing.Point(208, 112)
        Me.lbl_myob_company_name.Name = "lbl_myob_company_name"
        Me.lbl_myob_company_name.Size = New System.Drawing.Size(541, 23)
        Me.lbl_myob_company_name.TabIndex = 52
        Me.lbl_myob_company_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbl_talrevo_company_name
        '
        Me.lbl_talrevo_company_name.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_talrevo_company_name.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_talrevo_company_name.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_talrevo_company_name.Location = New System.Drawing.Point(169, 48)
        Me.lbl_talrevo_company_name.Name = "lbl_talrevo_company_name"
        Me.lbl_talrevo_company_name.Size = New System.Drawing.Size(580, 23)
        Me.lbl_talrevo_company_name.TabIndex = 53
        Me.lbl_talrevo_company_name.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl_talrevo_company_name.UseMnemonic = False
        '
        'cb_talrevo_company
        '
        Me.cb_talrevo_company.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_talrevo_company.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_talrevo_company.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_talrevo_company.FormattingEnabled = True
        Me.cb_talrevo_company.IntegralHeight = False
        Me.cb_talrevo_company.Location = New System.Drawing.Point(18, 75)
        Me.cb_talrevo_company.Name = "cb_talrevo_company"
        Me.cb_talrevo_company.Size = New System.Drawing.Size(737, 28)
        Me.cb_talrevo_company.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.cb_talrevo_company, "Select the talreVo company to load" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "data from if you have a Mu" & _
                "lti-company" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "version of talreVo.")
        '
        'Label23
        '
        Me.Label23.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(23, 113)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(772, 2)
        Me.Label23.TabIndex = 100
        '
        'btn_stop
        '
        Me.btn_stop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_stop.BackColor = System.Drawing.Color.White
        Me.btn_stop.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_stop.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_stop.ForeColor = System.Drawing.Color.White
        Me.btn_stop.Image = My.Resources.Resources.stop_transfer
        Me.btn_stop.Location = New System.Drawing.Point(533, 496)
        Me.btn_stop.Name = "btn_stop"
        Me.btn_stop.Size = New System.Drawing.Size(262, 73)
        Me.btn_stop.TabIndex = 92
        Me.ToolTip1.SetToolTip(Me.btn_stop, "Stop the Link!  Will finish processing the current record.")
        Me.btn_stop.UseVisualStyleBackColor = False
        Me.btn_stop.Visible = False
        '
        'lbl_inventory_error
        '
        Me.lbl_inventory_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inventory_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inventory_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inventory_error.Location = New System.Drawing.Point(415, 544)
        Me.lbl_inventory_error.Name = "lbl_inventory_error"
        Me.lbl_inventory_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_inventory_error.TabIndex = 86
        Me.lbl_inventory_error.Text = "0"
        Me.lbl_inventory_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_inventory_error.Visible = False
        '
        'lbl_test_main
        '
        Me.lbl_test_main.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_main.BackColor = System.Drawing.Color.Red
        Me.lbl_test_main.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_main.Name = "lbl_test_main"
        Me.lbl_test_main.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_main.TabIndex = 107
        Me.lbl_test_main.Visible = False
        '
        'lbl_inventory_loaded
        '
        Me.lbl_inventory_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inventory_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inventory_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inventory_loaded.Location = New System.Drawing.Point(254, 544)
        Me.lbl_inventory_loaded.Name = "lbl_inventory_loaded"
        Me.lbl_inventory_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_inventory_loaded.TabIndex = 85
        Me.lbl_inventory_loaded.Text = "{ no data loaded }"
        Me.lbl_inventory_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lbl_inventory_loaded.Visible = False
        '
        'lbljournals
        '
        Me.lbljournals.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbljournals.AutoSize = True
        Me.lbljournals.BackColor = System.Drawing.Color.White
        Me.lbljournals.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbljournals.Location = New System.Drawing.Point(114, 547)
        Me.lbljournals.Name = "lbljournals"
        Me.lbljournals.Size = New System.Drawing.Size(134, 18)
        Me.lbljournals.TabIndex = 84
        Me.lbljournals.Text = "Inventory Journals:"
        Me.lbljournals.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.lbljournals, "Each Inventory journal includes both a Inventory amount and a Cost of Goods amoun" & _
                "t")
        Me.lbljournals.Visible = False
        '
        'btn_load_data
        '
        Me.btn_load_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_load_data.BackColor = System.Drawing.Color.White
        Me.btn_load_data.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_load_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_load_data.Image = My.Resources.Resources.load_data1
        Me.btn_load_data.Location = New System.Drawing.Point(533, 340)
        Me.btn_load_data.Name = "btn_load_data"
        Me.btn_load_data.Size = New System.Drawing.Size(120, 120)
        Me.btn_load_data.TabIndex = 75
        Me.ToolTip1.SetToolTip(Me.btn_load_data, "Loads new data from talreVo so you can import into Quickbooks")
        Me.btn_load_data.UseVisualStyleBackColor = False
        '
        'btn_search_data
        '
        Me.btn_search_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_search_data.BackColor = System.Drawing.Color.White
        Me.btn_search_data.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_search_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_search_data.Image = My.Resources.Resources.search_data1
        Me.btn_search_data.Location = New System.Drawing.Point(675, 340)
        Me.btn_search_data.Name = "btn_search_data"
        Me.btn_search_data.Size = New System.Drawing.Size(120, 120)
        Me.btn_search_data.TabIndex = 76
        Me.ToolTip1.SetToolTip(Me.btn_search_data, "Search for data in talreVo to import into Quickbooks")
        Me.btn_search_data.UseVisualStyleBackColor = False
        '
        'lbl_version_main
        '
        Me.lbl_version_main.AutoSize = True
        Me.lbl_version_main.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_version_main.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_version_main.Location = New System.Drawing.Point(195, 62)
        Me.lbl_version_main.Name = "lbl_version_main"
        Me.lbl_version_main.Size = New System.Drawing.Size(89, 18)
        Me.lbl_version_main.TabIndex = 79
        Me.lbl_version_main.Text = "Version: 0.0"
        Me.lbl_version_main.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btn_exit
        '
        Me.btn_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_exit.BackColor = System.Drawing.Color.White
        Me.btn_exit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_exit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_exit.Image = My.Resources.Resources._exit
        Me.btn_exit.Location = New System.Drawing.Point(725, 14)
        Me.btn_exit.Name = "btn_exit"
        Me.btn_exit.Size = New System.Drawing.Size(70, 70)
        Me.btn_exit.TabIndex = 5
        Me.ToolTip1.SetToolTip(Me.btn_exit, "Exit the talreVo Accounting Link for Quickbooks")
        Me.btn_exit.UseVisualStyleBackColor = False
        '
        'btn_main_help
        '
        Me.btn_main_help.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_main_help.BackColor = System.Drawing.Color.White
        Me.btn_main_help.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_main_help.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_main_help.Image = My.Resources.Resources.help
        Me.btn_main_help.Location = New System.Drawing.Point(649, 14)
        Me.btn_main_help.Name = "btn_main_help"
        Me.btn_main_help.Size = New System.Drawing.Size(70, 70)
        Me.btn_main_help.TabIndex = 6
        Me.ToolTip1.SetToolTip(Me.btn_main_help, "Get help on this page from the online talreVo Wiki.")
        Me.btn_main_help.UseVisualStyleBackColor = False
        '
        'lbl_coninv_error
        '
        Me.lbl_coninv_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_coninv_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_coninv_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_coninv_error.Location = New System.Drawing.Point(415, 513)
        Me.lbl_coninv_error.Name = "lbl_coninv_error"
        Me.lbl_coninv_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_coninv_error.TabIndex = 70
        Me.lbl_coninv_error.Text = "0"
        Me.lbl_coninv_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_inv_error
        '
        Me.lbl_inv_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inv_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inv_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inv_error.Location = New System.Drawing.Point(415, 420)
        Me.lbl_inv_error.Name = "lbl_inv_error"
        Me.lbl_inv_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_inv_error.TabIndex = 68
        Me.lbl_inv_error.Text = "0"
        Me.lbl_inv_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_invpay_error
        '
        Me.lbl_invpay_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_invpay_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_invpay_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_invpay_error.Location = New System.Drawing.Point(415, 451)
        Me.lbl_invpay_error.Name = "lbl_invpay_error"
        Me.lbl_invpay_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_invpay_error.TabIndex = 67
        Me.lbl_invpay_error.Text = "0"
        Me.lbl_invpay_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_supinv_error
        '
        Me.lbl_supinv_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_supinv_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_supinv_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_supinv_error.Location = New System.Drawing.Point(415, 482)
        Me.lbl_supinv_error.Name = "lbl_supinv_error"
        Me.lbl_supinv_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_supinv_error.TabIndex = 66
        Me.lbl_supinv_error.Text = "0"
        Me.lbl_supinv_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_emp_error
        '
        Me.lbl_emp_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_emp_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_emp_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_emp_error.Location = New System.Drawing.Point(415, 388)
        Me.lbl_emp_error.Name = "lbl_emp_error"
        Me.lbl_emp_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_emp_error.TabIndex = 65
        Me.lbl_emp_error.Text = "0"
        Me.lbl_emp_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_sup_error
        '
        Me.lbl_sup_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_sup_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_sup_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_sup_error.Location = New System.Drawing.Point(415, 357)
        Me.lbl_sup_error.Name = "lbl_sup_error"
        Me.lbl_sup_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_sup_error.TabIndex = 64
        Me.lbl_sup_error.Text = "0"
        Me.lbl_sup_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_clients_error
        '
        Me.lbl_clients_error.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_clients_error.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_clients_error.ForeColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_clients_error.Location = New System.Drawing.Point(415, 326)
        Me.lbl_clients_error.Name = "lbl_clients_error"
        Me.lbl_clients_error.Size = New System.Drawing.Size(44, 23)
        Me.lbl_clients_error.TabIndex = 63
        Me.lbl_clients_error.Text = "0"
        Me.lbl_clients_error.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_coninv_loaded
        '
        Me.lbl_coninv_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_coninv_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_coninv_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_coninv_loaded.Location = New System.Drawing.Point(254, 513)
        Me.lbl_coninv_loaded.Name = "lbl_coninv_loaded"
        Me.lbl_coninv_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_coninv_loaded.TabIndex = 61
        Me.lbl_coninv_loaded.Text = "{ no data loaded }"
        Me.lbl_coninv_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblconinv
        '
        Me.lblconinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblconinv.AutoSize = True
        Me.lblconinv.BackColor = System.Drawing.Color.White
        Me.lblconinv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblconinv.Location = New System.Drawing.Point(103, 516)
        Me.lblconinv.Name = "lblconinv"
        Me.lblconinv.Size = New System.Drawing.Size(145, 18)
        Me.lblconinv.TabIndex = 60
        Me.lblconinv.Text = "Contractor Invoices:"
        Me.lblconinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label30.BackColor = System.Drawing.Color.Transparent
        Me.Label30.Font = New System.Drawing.Font("Arial", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(21, 607)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(492, 58)
        Me.Label30.TabIndex = 48
        Me.Label30.Text = "Please backup your Quickbooks data before transferring data."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btn_post_data
        '
        Me.btn_post_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_post_data.BackColor = System.Drawing.Color.White
        Me.btn_post_data.Enabled = False
        Me.btn_post_data.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_post_data.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_post_data.Image = My.Resources.Resources.send_data
        Me.btn_post_data.Location = New System.Drawing.Point(533, 495)
        Me.btn_post_data.Name = "btn_post_data"
        Me.btn_post_data.Size = New System.Drawing.Size(262, 73)
        Me.btn_post_data.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btn_post_data, "Sends the selected data from talreVo into Quickbooks")
        Me.btn_post_data.UseVisualStyleBackColor = False
        '
        'lbl_supinv_loaded
        '
        Me.lbl_supinv_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_supinv_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_supinv_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_supinv_loaded.Location = New System.Drawing.Point(254, 482)
        Me.lbl_supinv_loaded.Name = "lbl_supinv_loaded"
        Me.lbl_supinv_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_supinv_loaded.TabIndex = 41
        Me.lbl_supinv_loaded.Text = "{ no data loaded }"
        Me.lbl_supinv_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_invpay_loaded
        '
        Me.lbl_invpay_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_invpay_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_invpay_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_invpay_loaded.Location = New System.Drawing.Point(254, 451)
        Me.lbl_invpay_loaded.Name = "lbl_invpay_loaded"
        Me.lbl_invpay_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_invpay_loaded.TabIndex = 39
        Me.lbl_invpay_loaded.Text = "{ no data loaded }"
        Me.lbl_invpay_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_inv_loaded
        '
        Me.lbl_inv_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_inv_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_inv_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_inv_loaded.Location = New System.Drawing.Point(254, 420)
        Me.lbl_inv_loaded.Name = "lbl_inv_loaded"
        Me.lbl_inv_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_inv_loaded.TabIndex = 38
        Me.lbl_inv_loaded.Text = "{ no data loaded }"
        Me.lbl_inv_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_emp_loaded
        '
        Me.lbl_emp_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_emp_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_emp_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_emp_loaded.Location = New System.Drawing.Point(254, 388)
        Me.lbl_emp_loaded.Name = "lbl_emp_loaded"
        Me.lbl_emp_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_emp_loaded.TabIndex = 37
        Me.lbl_emp_loaded.Text = "{ no data loaded }"
        Me.lbl_emp_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_sup_loaded
        '
        Me.lbl_sup_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_sup_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_sup_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_sup_loaded.Location = New System.Drawing.Point(254, 357)
        Me.lbl_sup_loaded.Name = "lbl_sup_loaded"
        Me.lbl_sup_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_sup_loaded.TabIndex = 36
        Me.lbl_sup_loaded.Text = "{ no data loaded }"
        Me.lbl_sup_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_clients_loaded
        '
        Me.lbl_clients_loaded.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_clients_loaded.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lbl_clients_loaded.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_clients_loaded.Location = New System.Drawing.Point(254, 326)
        Me.lbl_clients_loaded.Name = "lbl_clients_loaded"
        Me.lbl_clients_loaded.Size = New System.Drawing.Size(169, 23)
        Me.lbl_clients_loaded.TabIndex = 35
        Me.lbl_clients_loaded.Text = "{ no data loaded }"
        Me.lbl_clients_loaded.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblsupinv
        '
        Me.lblsupinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblsupinv.AutoSize = True
        Me.lblsupinv.BackColor = System.Drawing.Color.White
        Me.lblsupinv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsupinv.Location = New System.Drawing.Point(118, 485)
        Me.lblsupinv.Name = "lblsupinv"
        Me.lblsupinv.Size = New System.Drawing.Size(130, 18)
        Me.lblsupinv.TabIndex = 29
        Me.lblsupinv.Text = "Supplier Invoices:"
        Me.lblsupinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblpay
        '
        Me.lblpay.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblpay.AutoSize = True
        Me.lblpay.BackColor = System.Drawing.Color.White
        Me.lblpay.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpay.Location = New System.Drawing.Point(115, 454)
        Me.lblpay.Name = "lblpay"
        Me.lblpay.Size = New System.Drawing.Size(133, 18)
        Me.lblpay.TabIndex = 27
        Me.lblpay.Text = "Invoice Payments:"
        Me.lblpay.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblinv
        '
        Me.lblinv.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblinv.AutoSize = True
        Me.lblinv.BackColor = System.Drawing.Color.White
        Me.lblinv.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblinv.Location = New System.Drawing.Point(180, 423)
        Me.lblinv.Name = "lblinv"
        Me.lblinv.Size = New System.Drawing.Size(68, 18)
        Me.lblinv.TabIndex = 26
        Me.lblinv.Text = "Invoices:"
        Me.lblinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblemp
        '
        Me.lblemp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblemp.AutoSize = True
        Me.lblemp.BackColor = System.Drawing.Color.White
        Me.lblemp.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblemp.Location = New System.Drawing.Point(158, 391)
        Me.lblemp.Name = "lblemp"
        Me.lblemp.Size = New System.Drawing.Size(90, 18)
        Me.lblemp.TabIndex = 25
        Me.lblemp.Text = "Employees:"
        Me.lblemp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblsup
        '
        Me.lblsup.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblsup.AutoSize = True
        Me.lblsup.BackColor = System.Drawing.Color.White
        Me.lblsup.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsup.Location = New System.Drawing.Point(77, 360)
        Me.lblsup.Name = "lblsup"
        Me.lblsup.Size = New System.Drawing.Size(171, 18)
        Me.lblsup.TabIndex = 24
        Me.lblsup.Text = "Suppliers / Contractors:"
        Me.lblsup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblclients
        '
        Me.lblclients.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblclients.AutoSize = True
        Me.lblclients.BackColor = System.Drawing.Color.White
        Me.lblclients.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblclients.Location = New System.Drawing.Point(188, 329)
        Me.lblclients.Name = "lblclients"
        Me.lblclients.Size = New System.Drawing.Size(60, 18)
        Me.lblclients.TabIndex = 23
        Me.lblclients.Text = "Clients:"
        Me.lblclients.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.quickbooks_logo
        Me.PictureBox1.Location = New System.Drawing.Point(19, 17)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(460, 70)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 74
        Me.PictureBox1.TabStop = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Silver
        Me.Label5.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(10, 10)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(150, 23)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "DELETE ME (jdx)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Visible = False
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Silver
        Me.Label17.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(10, 33)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(172, 23)
        Me.Label17.TabIndex = 40
        Me.Label17.Text = "{ no data loaded }"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label17.Visible = False
        '
        'Label20
        '
        Me.Label20.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(39, 308)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(124, 19)
        Me.Label20.TabIndex = 43
        Me.Label20.Text = "Data to Export:"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox7
        '
        Me.PictureBox7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox7.Image = CType(resources.GetObject("PictureBox7.Image"), System.Drawing.Image)
        Me.PictureBox7.Location = New System.Drawing.Point(462, 297)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(22, 326)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox7.TabIndex = 83
        Me.PictureBox7.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PictureBox6.Image = CType(resources.GetObject("PictureBox6.Image"), System.Drawing.Image)
        Me.PictureBox6.Location = New System.Drawing.Point(13, 297)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(22, 326)
        Me.PictureBox6.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox6.TabIndex = 82
        Me.PictureBox6.TabStop = False
        '
        'lbl_talrevo_version
        '
        Me.lbl_talrevo_version.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_talrevo_version.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_talrevo_version.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_talrevo_version.Location = New System.Drawing.Point(490, 84)
        Me.lbl_talrevo_version.Name = "lbl_talrevo_version"
        Me.lbl_talrevo_version.Size = New System.Drawing.Size(308, 31)
        Me.lbl_talrevo_version.TabIndex = 105
        Me.lbl_talrevo_version.Text = "Current talreVo Version: 0.0"
        Me.lbl_talrevo_version.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PictureBox4
        '
        Me.PictureBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox4.Image = My.Resources.Resources.velvivikWatermarkReverse
        Me.PictureBox4.Location = New System.Drawing.Point(322, 299)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(611, 363)
        Me.PictureBox4.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox4.TabIndex = 106
        Me.PictureBox4.TabStop = False
        '
        'tabViewData
        '
        Me.tabViewData.BackColor = System.Drawing.Color.White
        Me.tabViewData.Controls.Add(Me.CheckBox1)
        Me.tabViewData.Controls.Add(Me.lbl_inventory_count_text)
        Me.tabViewData.Controls.Add(Me.lbl_inventory_count)
        Me.tabViewData.Controls.Add(Me.Label8)
        Me.tabViewData.Controls.Add(Me.lbl_selected_all)
        Me.tabViewData.Controls.Add(Me.lbl_selected_coninv)
        Me.tabViewData.Controls.Add(Me.lbl_selected_supinv)
        Me.tabViewData.Controls.Add(Me.lbl_selected_payments)
        Me.tabViewData.Controls.Add(Me.lbl_selected_inv)
        Me.tabViewData.Controls.Add(Me.lbl_selected_clients)
        Me.tabViewData.Controls.Add(Me.lbl_selected_emp)
        Me.tabViewData.Controls.Add(Me.lbl_selected_sup)
        Me.tabViewData.Controls.Add(Me.rb_vd_contractor_inv)
        Me.tabViewData.Controls.Add(Me.rb_vd_all)
        Me.tabViewData.Controls.Add(Me.rb_vd_supplier_invoice)
        Me.tabViewData.Controls.Add(Me.rb_vd_invoice_payment)
        Me.tabViewData.Controls.Add(Me.rb_vd_invoices)
        Me.tabViewData.Controls.Add(Me.rb_vd_employees)
        Me.tabViewData.Controls.Add(Me.rb_vd_suppliers)
        Me.tabViewData.Controls.Add(Me.rb_vd_clients)
        Me.tabViewData.Controls.Add(Me.btn_toggle_select)
        Me.tabViewData.Controls.Add(Me.btn_show_xml_data)
        Me.tabViewData.Controls.Add(Me.CheckBox11)
        Me.tabViewData.Controls.Add(Me.Button15)
        Me.tabViewData.Controls.Add(Me.dgv_view_data)
        Me.tabViewData.Controls.Add(Me.lbl_test_viewdata)
        Me.tabViewData.Location = New System.Drawing.Point(4, 22)
        Me.tabViewData.Name = "tabViewData"
        Me.tabViewData.Padding = New System.Windows.Forms.Padding(3)
        Me.tabViewData.Size = New System.Drawing.Size(819, 659)
        Me.tabViewData.TabIndex = 3
        Me.tabViewData.Text = "View Data"
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(559, 10)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(37, 17)
        Me.CheckBox1.TabIndex = 106
        Me.CheckBox1.Text = "All"
        Me.CheckBox1.UseVisualStyleBackColor = True
        Me.CheckBox1.Visible = False
        '
        'lbl_inventory_count_text
        '
        Me.lbl_inventory_count_text.AutoSize = True
        Me.lbl_inventory_count_text.Location = New System.Drawing.Point(28, 81)
        Me.lbl_inventory_count_text.Name = "lbl_inventory_count_text"
        Me.lbl_inventory_count_text.Size = New System.Drawing.Size(93, 13)
        Me.lbl_inventory_count_text.TabIndex = 105
        Me.lbl_inventory_count_text.Text = "Inventory Journals"
        '
        'lbl_inventory_count
        '
        Me.lbl_inventory_count.Location = New System.Drawing.Point(139, 81)
        Me.lbl_inventory_count.Name = "lbl_inventory_count"
        Me.lbl_inventory_count.Size = New System.Drawing.Size(45, 13)
        Me.lbl_inventory_count.TabIndex = 104
        Me.lbl_inventory_count.Text = "000"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(28, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(102, 19)
        Me.Label8.TabIndex = 102
        Me.Label8.Text = "Select all of:"
        '
        'lbl_selected_all
        '
        Me.lbl_selected_all.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_selected_all.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_all.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_all.Location = New System.Drawing.Point(688, 11)
        Me.lbl_selected_all.Name = "lbl_selected_all"
        Me.lbl_selected_all.Size = New System.Drawing.Size(85, 13)
        Me.lbl_selected_all.TabIndex = 101
        Me.lbl_selected_all.Text = "0000 of 0000"
        Me.lbl_selected_all.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_coninv
        '
        Me.lbl_selected_coninv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_coninv.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_coninv.Location = New System.Drawing.Point(715, 34)
        Me.lbl_selected_coninv.Name = "lbl_selected_coninv"
        Me.lbl_selected_coninv.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_coninv.TabIndex = 99
        Me.lbl_selected_coninv.Text = "0000 of 0000"
        Me.lbl_selected_coninv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_supinv
        '
        Me.lbl_selected_supinv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_supinv.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_supinv.Location = New System.Drawing.Point(534, 56)
        Me.lbl_selected_supinv.Name = "lbl_selected_supinv"
        Me.lbl_selected_supinv.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_supinv.TabIndex = 98
        Me.lbl_selected_supinv.Text = "0000 of 0000"
        Me.lbl_selected_supinv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_payments
        '
        Me.lbl_selected_payments.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_payments.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_payments.Location = New System.Drawing.Point(316, 56)
        Me.lbl_selected_payments.Name = "lbl_selected_payments"
        Me.lbl_selected_payments.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_payments.TabIndex = 97
        Me.lbl_selected_payments.Text = "0000 of 0000"
        Me.lbl_selected_payments.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_inv
        '
        Me.lbl_selected_inv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_inv.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_inv.Location = New System.Drawing.Point(316, 35)
        Me.lbl_selected_inv.Name = "lbl_selected_inv"
        Me.lbl_selected_inv.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_inv.TabIndex = 96
        Me.lbl_selected_inv.Text = "0000 of 0000"
        Me.lbl_selected_inv.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_clients
        '
        Me.lbl_selected_clients.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_clients.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_clients.Location = New System.Drawing.Point(110, 37)
        Me.lbl_selected_clients.Name = "lbl_selected_clients"
        Me.lbl_selected_clients.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_clients.TabIndex = 93
        Me.lbl_selected_clients.Text = "0000 of 0000"
        Me.lbl_selected_clients.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_emp
        '
        Me.lbl_selected_emp.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_emp.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_emp.Location = New System.Drawing.Point(110, 58)
        Me.lbl_selected_emp.Name = "lbl_selected_emp"
        Me.lbl_selected_emp.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_emp.TabIndex = 95
        Me.lbl_selected_emp.Text = "0000 of 0000"
        Me.lbl_selected_emp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl_selected_sup
        '
        Me.lbl_selected_sup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selected_sup.ForeColor = System.Drawing.Color.Black
        Me.lbl_selected_sup.Location = New System.Drawing.Point(534, 35)
        Me.lbl_selected_sup.Name = "lbl_selected_sup"
        Me.lbl_selected_sup.Size = New System.Drawing.Size(75, 13)
        Me.lbl_selected_sup.TabIndex = 94
        Me.lbl_selected_sup.Text = "0000 of 0000"
        Me.lbl_selected_sup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rb_vd_contractor_inv
        '
        Me.rb_vd_contractor_inv.AutoSize = True
        Me.rb_vd_contractor_inv.Enabled = False
        Me.rb_vd_contractor_inv.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_contractor_inv.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_contractor_inv.Location = New System.Drawing.Point(624, 33)
        Me.rb_vd_contractor_inv.Name = "rb_vd_contractor_inv"
        Me.rb_vd_contractor_inv.Size = New System.Drawing.Size(92, 17)
        Me.rb_vd_contractor_inv.TabIndex = 90
        Me.rb_vd_contractor_inv.Text = "Contractor Inv"
        Me.rb_vd_contractor_inv.UseVisualStyleBackColor = True
        '
        'rb_vd_all
        '
        Me.rb_vd_all.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rb_vd_all.AutoSize = True
        Me.rb_vd_all.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_all.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_all.Location = New System.Drawing.Point(640, 7)
        Me.rb_vd_all.Name = "rb_vd_all"
        Me.rb_vd_all.Size = New System.Drawing.Size(44, 20)
        Me.rb_vd_all.TabIndex = 92
        Me.rb_vd_all.Text = "All"
        Me.ToolTip1.SetToolTip(Me.rb_vd_all, "Select all data and toggle" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Select Individual and Select All on" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "radio buttons." & _
                "")
        Me.rb_vd_all.UseVisualStyleBackColor = True
        '
        'rb_vd_supplier_invoice
        '
        Me.rb_vd_supplier_invoice.AutoSize = True
        Me.rb_vd_supplier_invoice.Enabled = False
        Me.rb_vd_supplier_invoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_supplier_invoice.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_supplier_invoice.Location = New System.Drawing.Point(404, 53)
        Me.rb_vd_supplier_invoice.Name = "rb_vd_supplier_invoice"
        Me.rb_vd_supplier_invoice.Size = New System.Drawing.Size(106, 17)
        Me.rb_vd_supplier_invoice.TabIndex = 89
        Me.rb_vd_supplier_invoice.Text = "Supplier Invoices"
        Me.rb_vd_supplier_invoice.UseVisualStyleBackColor = True
        '
        'rb_vd_invoice_payment
        '
        Me.rb_vd_invoice_payment.AutoSize = True
        Me.rb_vd_invoice_payment.Enabled = False
        Me.rb_vd_invoice_payment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_invoice_payment.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_invoice_payment.Location = New System.Drawing.Point(202, 53)
        Me.rb_vd_invoice_payment.Name = "rb_vd_invoice_payment"
        Me.rb_vd_invoice_payment.Size = New System.Drawing.Size(109, 17)
        Me.rb_vd_invoice_payment.TabIndex = 88
        Me.rb_vd_invoice_payment.Text = "Invoice Payments"
        Me.rb_vd_invoice_payment.UseVisualStyleBackColor = True
        '
        'rb_vd_invoices
        '
        Me.rb_vd_invoices.AutoSize = True
        Me.rb_vd_invoices.Enabled = False
        Me.rb_vd_invoices.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_invoices.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_invoices.Location = New System.Drawing.Point(202, 34)
        Me.rb_vd_invoices.Name = "rb_vd_invoices"
        Me.rb_vd_invoices.Size = New System.Drawing.Size(108, 17)
        Me.rb_vd_invoices.TabIndex = 87
        Me.rb_vd_invoices.Text = "Invoices / Credits"
        Me.rb_vd_invoices.UseVisualStyleBackColor = True
        '
        'rb_vd_employees
        '
        Me.rb_vd_employees.AutoSize = True
        Me.rb_vd_employees.Enabled = False
        Me.rb_vd_employees.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_employees.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_employees.Location = New System.Drawing.Point(31, 54)
        Me.rb_vd_employees.Name = "rb_vd_employees"
        Me.rb_vd_employees.Size = New System.Drawing.Size(76, 17)
        Me.rb_vd_employees.TabIndex = 86
        Me.rb_vd_employees.Text = "Employees"
        Me.rb_vd_employees.UseVisualStyleBackColor = True
        '
        'rb_vd_suppliers
        '
        Me.rb_vd_suppliers.AutoSize = True
        Me.rb_vd_suppliers.Enabled = False
        Me.rb_vd_suppliers.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_suppliers.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_suppliers.Location = New System.Drawing.Point(404, 34)
        Me.rb_vd_suppliers.Name = "rb_vd_suppliers"
        Me.rb_vd_suppliers.Size = New System.Drawing.Size(133, 17)
        Me.rb_vd_suppliers.TabIndex = 85
        Me.rb_vd_suppliers.Text = "Suppliers \ Contractors"
        Me.rb_vd_suppliers.UseVisualStyleBackColor = True
        '
        'rb_vd_clients
        '
        Me.rb_vd_clients.AutoSize = True
        Me.rb_vd_clients.Enabled = False
        Me.rb_vd_clients.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rb_vd_clients.ForeColor = System.Drawing.Color.Black
        Me.rb_vd_clients.Location = New System.Drawing.Point(31, 35)
        Me.rb_vd_clients.Name = "rb_vd_clients"
        Me.rb_vd_clients.Size = New System.Drawing.Size(56, 17)
        Me.rb_vd_clients.TabIndex = 84
        Me.rb_vd_clients.Text = "Clients"
        Me.rb_vd_clients.UseVisualStyleBackColor = True
        '
        'btn_toggle_select
        '
        Me.btn_toggle_select.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_toggle_select.BackColor = System.Drawing.Color.WhiteSmoke
        Me.btn_toggle_select.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btn_toggle_select.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_toggle_select.FlatAppearance.BorderSize = 0
        Me.btn_toggle_select.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Navy
        Me.btn_toggle_select.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_toggle_select.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_toggle_select.Location = New System.Drawing.Point(613, 80)
        Me.btn_toggle_select.Name = "btn_toggle_select"
        Me.btn_toggle_select.Size = New System.Drawing.Size(177, 23)
        Me.btn_toggle_select.TabIndex = 15
        Me.btn_toggle_select.Text = "Unselect All"
        Me.ToolTip1.SetToolTip(Me.btn_toggle_select, "Ticks / Unticks all of the Select boxes visible in the panel below.  You may need" & _
                " to click twice to archive the desired result.")
        Me.btn_toggle_select.UseVisualStyleBackColor = False
        '
        'btn_show_xml_data
        '
        Me.btn_show_xml_data.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_show_xml_data.BackColor = System.Drawing.Color.Gainsboro
        Me.btn_show_xml_data.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(149, Byte), Integer))
        Me.btn_show_xml_data.Location = New System.Drawing.Point(582, 603)
        Me.btn_show_xml_data.Name = "btn_show_xml_data"
        Me.btn_show_xml_data.Size = New System.Drawing.Size(208, 31)
        Me.btn_show_xml_data.TabIndex = 14
        Me.btn_show_xml_data.Text = "Show XML Data"
        Me.btn_show_xml_data.UseVisualStyleBackColor = False
        Me.btn_show_xml_data.Visible = False
        '
        'CheckBox11
        '
        Me.CheckBox11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Checked = True
        Me.CheckBox11.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox11.Location = New System.Drawing.Point(516, 10)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(37, 17)
        Me.CheckBox11.TabIndex = 13
        Me.CheckBox11.Text = "All"
        Me.CheckBox11.UseVisualStyleBackColor = True
        Me.CheckBox11.Visible = False
        '
        'Button15
        '
        Me.Button15.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.Button15.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Button15.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button15.Location = New System.Drawing.Point(266, 603)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(287, 31)
        Me.Button15.TabIndex = 2
        Me.Button15.Text = "Choose Selected Lines"
        Me.Button15.UseVisualStyleBackColor = False
        '
        'dgv_view_data
        '
        Me.dgv_view_data.AllowUserToAddRows = False
        Me.dgv_view_data.AllowUserToDeleteRows = False
        Me.dgv_view_data.AllowUserToResizeColumns = False
        Me.dgv_view_data.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.dgv_view_data.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_view_data.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgv_view_data.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.dgv_view_data.BackgroundColor = System.Drawing.Color.White
        Me.dgv_view_data.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_view_data.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_view_data.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_view_data.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewCheckBoxColumn1, Me.DataGridViewCheckBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.DataGridViewTextBoxColumn11, Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14})
        Me.dgv_view_data.ContextMenuStrip = Me.ContextMenuStrip1
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_view_data.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgv_view_data.Location = New System.Drawing.Point(23, 110)
        Me.dgv_view_data.Name = "dgv_view_data"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgv_view_data.RowHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.dgv_view_data.RowHeadersVisible = False
        Me.dgv_view_data.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToDisplayedHeaders
        Me.dgv_view_data.Size = New System.Drawing.Size(767, 487)
        Me.dgv_view_data.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.dgv_view_data, "Selet the data to import into Quickbooks.")
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowXMLFromTalreVoToolStripMenuItem1, Me.ShowXMLStatementToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(205, 48)
        '
        'ShowXMLFromTalreVoToolStripMenuItem1
        '
        Me.ShowXMLFromTalreVoToolStripMenuItem1.Name = "ShowXMLFromTalreVoToolStripMenuItem1"
        Me.ShowXMLFromTalreVoToolStripMenuItem1.Size = New System.Drawing.Size(204, 22)
        Me.ShowXMLFromTalreVoToolStripMenuItem1.Text = "Show Data from talreVo"
        '
        'ShowXMLStatementToolStripMenuItem
        '
        Me.ShowXMLStatementToolStripMenuItem.Name = "ShowXMLStatementToolStripMenuItem"
        Me.ShowXMLStatementToolStripMenuItem.Size = New System.Drawing.Size(204, 22)
        Me.ShowXMLStatementToolStripMenuItem.Text = "Show XML Statement"
        '
        'lbl_test_viewdata
        '
        Me.lbl_test_viewdata.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_viewdata.BackColor = System.Drawing.Color.Red
        Me.lbl_test_viewdata.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_viewdata.Name = "lbl_test_viewdata"
        Me.lbl_test_viewdata.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_viewdata.TabIndex = 108
        Me.lbl_test_viewdata.Visible = False
        '
        'tabHistory
        '
        Me.tabHistory.BackColor = System.Drawing.Color.White
        Me.tabHistory.Controls.Add(Me.btn_printPreview)
        Me.tabHistory.Controls.Add(Me.btn_printLogs)
        Me.tabHistory.Controls.Add(Me.btn_todaysLogs)
        Me.tabHistory.Controls.Add(Me.Button5)
        Me.tabHistory.Controls.Add(Me.btn_filter)
        Me.tabHistory.Controls.Add(Me.TextBox1)
        Me.tabHistory.Controls.Add(Me.Label26)
        Me.tabHistory.Controls.Add(Me.lbl_logDate)
        Me.tabHistory.Controls.Add(Me.Label22)
        Me.tabHistory.Controls.Add(Me.btn_pastLogs)
        Me.tabHistory.Controls.Add(Me.txt_filtered)
        Me.tabHistory.Controls.Add(Me.Label18)
        Me.tabHistory.Controls.Add(Me.cb_history_filter)
        Me.tabHistory.Controls.Add(Me.Label48)
        Me.tabHistory.Controls.Add(Me.txt_history)
        Me.tabHistory.Controls.Add(Me.lbl_test_history)
        Me.tabHistory.Location = New System.Drawing.Point(4, 22)
        Me.tabHistory.Name = "tabHistory"
        Me.tabHistory.Padding = New System.Windows.Forms.Padding(3)
        Me.tabHistory.Size = New System.Drawing.Size(819, 659)
        Me.tabHistory.TabIndex = 1
        Me.tabHistory.Text = "History"
        '
        'btn_printPreview
        '
        Me.btn_printPreview.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_printPreview.Location = New System.Drawing.Point(127, 582)
        Me.btn_printPreview.Name = "btn_printPreview"
        Me.btn_printPreview.Size = New System.Drawing.Size(111, 23)
        Me.btn_printPreview.TabIndex = 159
        Me.btn_printPreview.Text = "Print Preview"
        Me.btn_printPreview.UseVisualStyleBackColor = True
        '
        'btn_printLogs
        '
        Me.btn_printLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_printLogs.Location = New System.Drawing.Point(12, 582)
        Me.btn_printLogs.Name = "btn_printLogs"
        Me.btn_printLogs.Size = New System.Drawing.Size(109, 23)
        Me.btn_printLogs.TabIndex = 158
        Me.btn_printLogs.Text = "Print Logs"
        Me.btn_printLogs.UseVisualStyleBackColor = True
        '
        'btn_todaysLogs
        '
        Me.btn_todaysLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_todaysLogs.Location = New System.Drawing.Point(636, 585)
        Me.btn_todaysLogs.Name = "btn_todaysLogs"
        Me.btn_todaysLogs.Size = New System.Drawing.Size(159, 23)
        Me.btn_todaysLogs.TabIndex = 157
        Me.btn_todaysLogs.Text = "Open Todays Log"
        Me.btn_todaysLogs.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button5.Location = New System.Drawing.Point(411, 615)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(78, 23)
        Me.Button5.TabIndex = 156
        Me.Button5.Text = "Clear Filter"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'btn_filter
        '
        Me.btn_filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_filter.Location = New System.Drawing.Point(334, 615)
        Me.btn_filter.Name = "btn_filter"
        Me.btn_filter.Size = New System.Drawing.Size(75, 23)
        Me.btn_filter.TabIndex = 155
        Me.btn_filter.Text = "Filter"
        Me.btn_filter.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(84, 616)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(244, 20)
        Me.TextBox1.TabIndex = 154
        '
        'Label26
        '
        Me.Label26.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(12, 619)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(66, 13)
        Me.Label26.TabIndex = 153
        Me.Label26.Text = "Filter Logs"
        '
        'lbl_logDate
        '
        Me.lbl_logDate.AutoSize = True
        Me.lbl_logDate.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_logDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_logDate.Location = New System.Drawing.Point(254, 14)
        Me.lbl_logDate.Name = "lbl_logDate"
        Me.lbl_logDate.Size = New System.Drawing.Size(0, 13)
        Me.lbl_logDate.TabIndex = 152
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(177, 14)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(73, 13)
        Me.Label22.TabIndex = 151
        Me.Label22.Text = "Current Log"
        '
        'btn_pastLogs
        '
        Me.btn_pastLogs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_pastLogs.Location = New System.Drawing.Point(636, 614)
        Me.btn_pastLogs.Name = "btn_pastLogs"
        Me.btn_pastLogs.Size = New System.Drawing.Size(160, 23)
        Me.btn_pastLogs.TabIndex = 150
        Me.btn_pastLogs.Text = "Open Past Logs"
        Me.btn_pastLogs.UseVisualStyleBackColor = True
        '
        'txt_filtered
        '
        Me.txt_filtered.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_filtered.BackColor = System.Drawing.Color.White
        Me.txt_filtered.Location = New System.Drawing.Point(8, 39)
        Me.txt_filtered.Multiline = True
        Me.txt_filtered.Name = "txt_filtered"
        Me.txt_filtered.ReadOnly = True
        Me.txt_filtered.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_filtered.Size = New System.Drawing.Size(803, 527)
        Me.txt_filtered.TabIndex = 87
        Me.txt_filtered.Visible = False
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(599, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(42, 13)
        Me.Label18.TabIndex = 90
        Me.Label18.Text = "Show:"
        '
        'cb_history_filter
        '
        Me.cb_history_filter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_history_filter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_history_filter.FormattingEnabled = True
        Me.cb_history_filter.Items.AddRange(New Object() {"All Logs", "Successful Transactions", "Failed Transactions", "Transaction Warnings", "Application Warnings and Errors", "Application Information"})
        Me.cb_history_filter.Location = New System.Drawing.Point(643, 12)
        Me.cb_history_filter.Name = "cb_history_filter"
        Me.cb_history_filter.Size = New System.Drawing.Size(151, 21)
        Me.cb_history_filter.TabIndex = 89
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label48.Location = New System.Drawing.Point(5, 14)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(130, 13)
        Me.Label48.TabIndex = 88
        Me.Label48.Text = "Accounting Link Logs"
        '
        'txt_history
        '
        Me.txt_history.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_history.BackColor = System.Drawing.Color.White
        Me.txt_history.Location = New System.Drawing.Point(8, 39)
        Me.txt_history.Multiline = True
        Me.txt_history.Name = "txt_history"
        Me.txt_history.ReadOnly = True
        Me.txt_history.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_history.Size = New System.Drawing.Size(803, 460)
        Me.txt_history.TabIndex = 86
        '
        'lbl_test_history
        '
        Me.lbl_test_history.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_history.BackColor = System.Drawing.Color.Red
        Me.lbl_test_history.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_history.Name = "lbl_test_history"
        Me.lbl_test_history.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_history.TabIndex = 160
        Me.lbl_test_history.Visible = False
        '
        'tabSetup
        '
        Me.tabSetup.AccessibleDescription = "v"
        Me.tabSetup.BackColor = System.Drawing.Color.White
        Me.tabSetup.Controls.Add(Me.panel_import)
        Me.tabSetup.Controls.Add(Me.Label32)
        Me.tabSetup.Controls.Add(Me.Label31)
        Me.tabSetup.Controls.Add(Me.txt_accounts_payable)
        Me.tabSetup.Controls.Add(Me.txt_accounts_receivable)
        Me.tabSetup.Controls.Add(Me.cb_accounts_payable)
        Me.tabSetup.Controls.Add(Me.cb_accounts_receivable)
        Me.tabSetup.Controls.Add(Me.txt_location_of_data_file)
        Me.tabSetup.Controls.Add(Me.Label27)
        Me.tabSetup.Controls.Add(Me.GroupBox2)
        Me.tabSetup.Controls.Add(Me.Button11)
        Me.tabSetup.Controls.Add(Me.cb_companyGroups)
        Me.tabSetup.Controls.Add(Me.hold_qb_ticket)
        Me.tabSetup.Controls.Add(Me.cb_businessGroupTracking)
        Me.tabSetup.Controls.Add(Me.lbl_selectedCompany)
        Me.tabSetup.Controls.Add(Me.Label9)
        Me.tabSetup.Controls.Add(Me.lbl_installation_path)
        Me.tabSetup.Controls.Add(Me.Label14)
        Me.tabSetup.Controls.Add(Me.cb_testmode)
        Me.tabSetup.Controls.Add(Me.cb_talrevo_type)
        Me.tabSetup.Controls.Add(Me.Label62)
        Me.tabSetup.Controls.Add(Me.cb_inventory)
        Me.tabSetup.Controls.Add(Me.lbl_multi_currency_warning)
        Me.tabSetup.Controls.Add(Me.Label60)
        Me.tabSetup.Controls.Add(Me.cb_multiple_currencies)
        Me.tabSetup.Controls.Add(Me.cb_combine)
        Me.tabSetup.Controls.Add(Me.txt_talrevo_server)
        Me.tabSetup.Controls.Add(Me.Label78)
        Me.tabSetup.Controls.Add(Me.txt_talrevo_username)
        Me.tabSetup.Controls.Add(Me.txt_talrevo_password)
        Me.tabSetup.Controls.Add(Me.Label118)
        Me.tabSetup.Controls.Add(Me.Label119)
        Me.tabSetup.Controls.Add(Me.Label42)
        Me.tabSetup.Controls.Add(Me.Label37)
        Me.tabSetup.Controls.Add(Me.cb_con_inv)
        Me.tabSetup.Controls.Add(Me.cb_contractors)
        Me.tabSetup.Controls.Add(Me.cb_sup_inv)
        Me.tabSetup.Controls.Add(Me.cb_payments)
        Me.tabSetup.Controls.Add(Me.cb_invoices)
        Me.tabSetup.Controls.Add(Me.cb_employees)
        Me.tabSetup.Controls.Add(Me.cb_suppliers)
        Me.tabSetup.Controls.Add(Me.cb_clients)
        Me.tabSetup.Controls.Add(Me.log_load)
        Me.tabSetup.Controls.Add(Me.cb_debug)
        Me.tabSetup.Controls.Add(Me.cb_flagondup)
        Me.tabSetup.Controls.Add(Me.cb_enable_verbose)
        Me.tabSetup.Controls.Add(Me.tb_financeChargeCategory)
        Me.tabSetup.Controls.Add(Me.lbl_financeChargeCategory)
        Me.tabSetup.Controls.Add(Me.Label63)
        Me.tabSetup.Controls.Add(Me.cb_categoryTracking)
        Me.tabSetup.Controls.Add(Me.cb_skipRecordsCheck)
        Me.tabSetup.Controls.Add(Me.txt_test)
        Me.tabSetup.Controls.Add(Me.addBuilds)
        Me.tabSetup.Controls.Add(Me.cb_load_dependents)
        Me.tabSetup.Controls.Add(Me.cb_dosimPROMatch)
        Me.tabSetup.Controls.Add(Me.btn_keyboardShortcuts)
        Me.tabSetup.Controls.Add(Me.lbl_test_setup)
        Me.tabSetup.Controls.Add(Me.cb_departmentTracking)
        Me.tabSetup.Controls.Add(Me.btn_qb_items)
        Me.tabSetup.Controls.Add(Me.btn_viewDataOptions)
        Me.tabSetup.Controls.Add(Me.btn_initial_import)
        Me.tabSetup.Controls.Add(Me.btn_save_settings)
        Me.tabSetup.Controls.Add(Me.btn_test_connection)
        Me.tabSetup.Controls.Add(Me.btn_setup_exit)
        Me.tabSetup.Controls.Add(Me.Button3)
        Me.tabSetup.Controls.Add(Me.txt_purchase)
        Me.tabSetup.Controls.Add(Me.txt_sales)
        Me.tabSetup.Controls.Add(Me.lbl_purchase_item)
        Me.tabSetup.Controls.Add(Me.lbl_sales_item)
        Me.tabSetup.Location = New System.Drawing.Point(4, 22)
        Me.tabSetup.Name = "tabSetup"
        Me.tabSetup.Padding = New System.Windows.Forms.Padding(3)
        Me.tabSetup.Size = New System.Drawing.Size(819, 659)
        Me.tabSetup.TabIndex = 2
        Me.tabSetup.Text = "Setup"
        '
        'panel_import
        '
        Me.panel_import.Controls.Add(Me.lbl_totalTime)
        Me.panel_import.Controls.Add(Me.lbl_estimatedTime)
        Me.panel_import.Controls.Add(Me.lbl_import_status)
        Me.panel_import.Controls.Add(Me.initial_import_progress)
        Me.panel_import.Controls.Add(Me.ProgressBar2)
        Me.panel_import.Controls.Add(Me.lbl_initial_import_wait)
        Me.panel_import.Location = New System.Drawing.Point(-2, 3)
        Me.panel_import.Name = "panel_import"
        Me.panel_import.Size = New System.Drawing.Size(827, 656)
        Me.panel_import.TabIndex = 150
        Me.panel_import.Visible = False
        '
        'lbl_totalTime
        '
        Me.lbl_totalTime.AutoSize = True
        Me.lbl_totalTime.Location = New System.Drawing.Point(23, 391)
        Me.lbl_totalTime.Name = "lbl_totalTime"
        Me.lbl_totalTime.Size = New System.Drawing.Size(0, 13)
        Me.lbl_totalTime.TabIndex = 7
        '
        'lbl_estimatedTime
        '
        Me.lbl_estimatedTime.AutoSize = True
        Me.lbl_estimatedTime.Location = New System.Drawing.Point(23, 367)
        Me.lbl_estimatedTime.Name = "lbl_estimatedTime"
        Me.lbl_estimatedTime.Size = New System.Drawing.Size(0, 13)
        Me.lbl_estimatedTime.TabIndex = 6
        '
        'lbl_import_status
        '
        Me.lbl_import_status.Location = New System.Drawing.Point(23, 410)
        Me.lbl_import_status.Name = "lbl_import_status"
        Me.lbl_import_status.Size = New System.Drawing.Size(324, 96)
        Me.lbl_import_status.TabIndex = 3
        Me.lbl_import_status.Text = "          "
        Me.lbl_import_status.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'initial_import_progress
        '
        Me.initial_import_progress.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.initial_import_progress.Location = New System.Drawing.Point(398, 9)
        Me.initial_import_progress.Multiline = True
        Me.initial_import_progress.Name = "initial_import_progress"
        Me.initial_import_progress.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.initial_import_progress.Size = New System.Drawing.Size(407, 619)
        Me.initial_import_progress.TabIndex = 2
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(26, 332)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(321, 23)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.ProgressBar2.TabIndex = 1
        '
        'lbl_initial_import_wait
        '
        Me.lbl_initial_import_wait.AutoSize = True
        Me.lbl_initial_import_wait.Font = New System.Drawing.Font("Microsoft Sans Serif", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_initial_import_wait.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_initial_import_wait.Location = New System.Drawing.Point(28, 249)
        Me.lbl_initial_import_wait.Name = "lbl_initial_import_wait"
        Me.lbl_initial_import_wait.Size = New System.Drawing.Size(328, 66)
        Me.lbl_initial_import_wait.TabIndex = 0
        Me.lbl_initial_import_wait.Text = "Initial Import in progress" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Please wait"
        Me.lbl_initial_import_wait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(221, 320)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(167, 13)
        Me.Label32.TabIndex = 226
        Me.Label32.Text = "Accounts Payable Account Name"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(205, 295)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(183, 13)
        Me.Label31.TabIndex = 225
        Me.Label31.Text = "Accounts Receivable Account Name"
        '
        'txt_accounts_payable
        '
        Me.txt_accounts_payable.Enabled = False
        Me.txt_accounts_payable.Location = New System.Drawing.Point(394, 317)
        Me.txt_accounts_payable.Name = "txt_accounts_payable"
        Me.txt_accounts_payable.Size = New System.Drawing.Size(201, 20)
        Me.txt_accounts_payable.TabIndex = 224
        '
        'txt_accounts_receivable
        '
        Me.txt_accounts_receivable.Enabled = False
        Me.txt_accounts_receivable.Location = New System.Drawing.Point(394, 292)
        Me.txt_accounts_receivable.Name = "txt_accounts_receivable"
        Me.txt_accounts_receivable.Size = New System.Drawing.Size(201, 20)
        Me.txt_accounts_receivable.TabIndex = 223
        '
        'cb_accounts_payable
        '
        Me.cb_accounts_payable.AutoSize = True
        Me.cb_accounts_payable.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_accounts_payable.Location = New System.Drawing.Point(266, 272)
        Me.cb_accounts_payable.Name = "cb_accounts_payable"
        Me.cb_accounts_payable.Size = New System.Drawing.Size(330, 17)
        Me.cb_accounts_payable.TabIndex = 222
        Me.cb_accounts_payable.Text = "I have more than one Accounts Payable Account in Quickbooks"
        Me.cb_accounts_payable.UseVisualStyleBackColor = True
        '
        'cb_accounts_receivable
        '
        Me.cb_accounts_receivable.AutoSize = True
        Me.cb_accounts_receivable.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_accounts_receivable.Location = New System.Drawing.Point(250, 250)
        Me.cb_accounts_receivable.Name = "cb_accounts_receivable"
        Me.cb_accounts_receivable.Size = New System.Drawing.Size(346, 17)
        Me.cb_accounts_receivable.TabIndex = 221
        Me.cb_accounts_receivable.Text = "I have more than one Accounts Receivable Account in Quickbooks"
        Me.cb_accounts_receivable.UseVisualStyleBackColor = True
        '
        'txt_location_of_data_file
        '
        Me.txt_location_of_data_file.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_location_of_data_file.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_location_of_data_file.Location = New System.Drawing.Point(231, 57)
        Me.txt_location_of_data_file.Name = "txt_location_of_data_file"
        Me.txt_location_of_data_file.Size = New System.Drawing.Size(273, 22)
        Me.txt_location_of_data_file.TabIndex = 1
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label27.Location = New System.Drawing.Point(9, 55)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(217, 27)
        Me.Label27.TabIndex = 9
        Me.Label27.Text = "Your Quickbooks Company File (Optional):"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rb_qb_multiMode)
        Me.GroupBox2.Controls.Add(Me.rb_qb_singleMode)
        Me.GroupBox2.Location = New System.Drawing.Point(239, 9)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(202, 38)
        Me.GroupBox2.TabIndex = 220
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Quickbooks Connection Mode"
        '
        'rb_qb_multiMode
        '
        Me.rb_qb_multiMode.AutoSize = True
        Me.rb_qb_multiMode.Enabled = False
        Me.rb_qb_multiMode.Location = New System.Drawing.Point(110, 15)
        Me.rb_qb_multiMode.Name = "rb_qb_multiMode"
        Me.rb_qb_multiMode.Size = New System.Drawing.Size(72, 17)
        Me.rb_qb_multiMode.TabIndex = 1
        Me.rb_qb_multiMode.Text = "Multi User"
        Me.rb_qb_multiMode.UseVisualStyleBackColor = True
        '
        'rb_qb_singleMode
        '
        Me.rb_qb_singleMode.AutoSize = True
        Me.rb_qb_singleMode.Checked = True
        Me.rb_qb_singleMode.Enabled = False
        Me.rb_qb_singleMode.Location = New System.Drawing.Point(21, 15)
        Me.rb_qb_singleMode.Name = "rb_qb_singleMode"
        Me.rb_qb_singleMode.Size = New System.Drawing.Size(79, 17)
        Me.rb_qb_singleMode.TabIndex = 0
        Me.rb_qb_singleMode.TabStop = True
        Me.rb_qb_singleMode.Text = "Single User"
        Me.rb_qb_singleMode.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button11.Location = New System.Drawing.Point(511, 56)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(30, 23)
        Me.Button11.TabIndex = 2
        Me.Button11.Text = "..."
        Me.Button11.UseVisualStyleBackColor = True
        '
        'cb_companyGroups
        '
        Me.cb_companyGroups.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_companyGroups.AutoSize = True
        Me.cb_companyGroups.Location = New System.Drawing.Point(621, 348)
        Me.cb_companyGroups.Name = "cb_companyGroups"
        Me.cb_companyGroups.Size = New System.Drawing.Size(106, 17)
        Me.cb_companyGroups.TabIndex = 219
        Me.cb_companyGroups.Text = "Use Client Types"
        Me.ToolTip1.SetToolTip(Me.cb_companyGroups, "If turned on - the Company Group in talreVo will be transfered into Quickbook as th" & _
                "e Type on the Client Card.")
        Me.cb_companyGroups.UseVisualStyleBackColor = True
        '
        'hold_qb_ticket
        '
        Me.hold_qb_ticket.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hold_qb_ticket.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.hold_qb_ticket.Location = New System.Drawing.Point(649, 118)
        Me.hold_qb_ticket.Name = "hold_qb_ticket"
        Me.hold_qb_ticket.Size = New System.Drawing.Size(148, 22)
        Me.hold_qb_ticket.TabIndex = 196
        Me.hold_qb_ticket.Visible = False
        '
        'cb_businessGroupTracking
        '
        Me.cb_businessGroupTracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_businessGroupTracking.BackColor = System.Drawing.Color.Transparent
        Me.cb_businessGroupTracking.Location = New System.Drawing.Point(621, 422)
        Me.cb_businessGroupTracking.Name = "cb_businessGroupTracking"
        Me.cb_businessGroupTracking.Size = New System.Drawing.Size(198, 32)
        Me.cb_businessGroupTracking.TabIndex = 194
        Me.cb_businessGroupTracking.Text = "Use Business Group to Line Item Class Tracking"
        Me.ToolTip1.SetToolTip(Me.cb_businessGroupTracking, resources.GetString("cb_businessGroupTracking.ToolTip"))
        Me.cb_businessGroupTracking.UseVisualStyleBackColor = False
        '
        'lbl_selectedCompany
        '
        Me.lbl_selectedCompany.AutoSize = True
        Me.lbl_selectedCompany.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_selectedCompany.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl_selectedCompany.Location = New System.Drawing.Point(18, -34)
        Me.lbl_selectedCompany.Name = "lbl_selectedCompany"
        Me.lbl_selectedCompany.Size = New System.Drawing.Size(0, 14)
        Me.lbl_selectedCompany.TabIndex = 172
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(18, 94)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(166, 20)
        Me.Label9.TabIndex = 139
        Me.Label9.Text = "talreVo Settings"
        '
        'lbl_installation_path
        '
        Me.lbl_installation_path.ForeColor = System.Drawing.Color.Red
        Me.lbl_installation_path.Location = New System.Drawing.Point(12, 526)
        Me.lbl_installation_path.Name = "lbl_installation_path"
        Me.lbl_installation_path.Size = New System.Drawing.Size(551, 20)
        Me.lbl_installation_path.TabIndex = 135
        Me.lbl_installation_path.Text = "Label15"
        Me.lbl_installation_path.UseMnemonic = False
        Me.lbl_installation_path.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.Red
        Me.Label14.Location = New System.Drawing.Point(12, 510)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(107, 13)
        Me.Label14.TabIndex = 134
        Me.Label14.Text = "Installation Path: "
        Me.Label14.Visible = False
        '
        'cb_testmode
        '
        Me.cb_testmode.AutoSize = True
        Me.cb_testmode.BackColor = System.Drawing.Color.Transparent
        Me.cb_testmode.Enabled = False
        Me.cb_testmode.Location = New System.Drawing.Point(461, 468)
        Me.cb_testmode.Name = "cb_testmode"
        Me.cb_testmode.Size = New System.Drawing.Size(91, 17)
        Me.cb_testmode.TabIndex = 133
        Me.cb_testmode.Text = "Testing Mode"
        Me.cb_testmode.UseVisualStyleBackColor = False
        Me.cb_testmode.Visible = False
        '
        'cb_talrevo_type
        '
        Me.cb_talrevo_type.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_talrevo_type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_talrevo_type.Enabled = False
        Me.cb_talrevo_type.FormattingEnabled = True
        Me.cb_talrevo_type.Items.AddRange(New Object() {"talreVo Enterprise", "talreVo Streamline Australia", "talreVo Streamline UK", "talreVo Streamlink New Zealand"})
        Me.cb_talrevo_type.Location = New System.Drawing.Point(213, 171)
        Me.cb_talrevo_type.Name = "cb_talrevo_type"
        Me.cb_talrevo_type.Size = New System.Drawing.Size(387, 21)
        Me.cb_talrevo_type.TabIndex = 14
        '
        'Label62
        '
        Me.Label62.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label62.BackColor = System.Drawing.Color.DimGray
        Me.Label62.Location = New System.Drawing.Point(625, 479)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(100, 1)
        Me.Label62.TabIndex = 126
        '
        'cb_inventory
        '
        Me.cb_inventory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_inventory.AutoSize = True
        Me.cb_inventory.BackColor = System.Drawing.Color.Transparent
        Me.cb_inventory.Location = New System.Drawing.Point(621, 456)
        Me.cb_inventory.Name = "cb_inventory"
        Me.cb_inventory.Size = New System.Drawing.Size(115, 17)
        Me.cb_inventory.TabIndex = 27
        Me.cb_inventory.Text = "Inventory Tracking"
        Me.cb_inventory.UseVisualStyleBackColor = False
        '
        'lbl_multi_currency_warning
        '
        Me.lbl_multi_currency_warning.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_multi_currency_warning.BackColor = System.Drawing.Color.Transparent
        Me.lbl_multi_currency_warning.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_multi_currency_warning.Location = New System.Drawing.Point(617, 486)
        Me.lbl_multi_currency_warning.Name = "lbl_multi_currency_warning"
        Me.lbl_multi_currency_warning.Size = New System.Drawing.Size(172, 49)
        Me.lbl_multi_currency_warning.TabIndex = 124
        Me.lbl_multi_currency_warning.Text = "Multi Currency is not available for 3rd party integration with Reckon products."
        '
        'Label60
        '
        Me.Label60.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label60.BackColor = System.Drawing.Color.DimGray
        Me.Label60.Location = New System.Drawing.Point(622, 341)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(100, 1)
        Me.Label60.TabIndex = 123
        '
        'cb_multiple_currencies
        '
        Me.cb_multiple_currencies.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_multiple_currencies.AutoSize = True
        Me.cb_multiple_currencies.BackColor = System.Drawing.Color.Transparent
        Me.cb_multiple_currencies.Location = New System.Drawing.Point(624, 491)
        Me.cb_multiple_currencies.Name = "cb_multiple_currencies"
        Me.cb_multiple_currencies.Size = New System.Drawing.Size(115, 17)
        Me.cb_multiple_currencies.TabIndex = 28
        Me.cb_multiple_currencies.Text = "Multiple Currencies"
        Me.cb_multiple_currencies.UseVisualStyleBackColor = False
        Me.cb_multiple_currencies.Visible = False
        '
        'cb_combine
        '
        Me.cb_combine.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_combine.AutoSize = True
        Me.cb_combine.BackColor = System.Drawing.Color.Transparent
        Me.cb_combine.Checked = True
        Me.cb_combine.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_combine.Location = New System.Drawing.Point(461, 448)
        Me.cb_combine.Name = "cb_combine"
        Me.cb_combine.Size = New System.Drawing.Size(116, 17)
        Me.cb_combine.TabIndex = 26
        Me.cb_combine.Text = "Combine Payments"
        Me.cb_combine.UseVisualStyleBackColor = False
        Me.cb_combine.Visible = False
        '
        'txt_talrevo_server
        '
        Me.txt_talrevo_server.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_talrevo_server.Enabled = False
        Me.txt_talrevo_server.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_talrevo_server.Location = New System.Drawing.Point(213, 115)
        Me.txt_talrevo_server.Name = "txt_talrevo_server"
        Me.txt_talrevo_server.Size = New System.Drawing.Size(387, 22)
        Me.txt_talrevo_server.TabIndex = 11
        '
        'Label78
        '
        Me.Label78.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label78.Location = New System.Drawing.Point(10, 114)
        Me.Label78.Name = "Label78"
        Me.Label78.Size = New System.Drawing.Size(197, 23)
        Me.Label78.TabIndex = 118
        Me.Label78.Text = "talreVo Server:"
        Me.Label78.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_talrevo_username
        '
        Me.txt_talrevo_username.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_talrevo_username.Enabled = False
        Me.txt_talrevo_username.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_talrevo_username.Location = New System.Drawing.Point(213, 143)
        Me.txt_talrevo_username.Name = "txt_talrevo_username"
        Me.txt_talrevo_username.Size = New System.Drawing.Size(160, 22)
        Me.txt_talrevo_username.TabIndex = 12
        '
        'txt_talrevo_password
        '
        Me.txt_talrevo_password.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_talrevo_password.Enabled = False
        Me.txt_talrevo_password.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_talrevo_password.Location = New System.Drawing.Point(462, 142)
        Me.txt_talrevo_password.MaxLength = 31
        Me.txt_talrevo_password.Name = "txt_talrevo_password"
        Me.txt_talrevo_password.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_talrevo_password.Size = New System.Drawing.Size(138, 22)
        Me.txt_talrevo_password.TabIndex = 13
        '
        'Label118
        '
        Me.Label118.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label118.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label118.Location = New System.Drawing.Point(379, 142)
        Me.Label118.Name = "Label118"
        Me.Label118.Size = New System.Drawing.Size(77, 23)
        Me.Label118.TabIndex = 113
        Me.Label118.Text = "Password:"
        Me.Label118.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label119
        '
        Me.Label119.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label119.Location = New System.Drawing.Point(41, 142)
        Me.Label119.Name = "Label119"
        Me.Label119.Size = New System.Drawing.Size(165, 23)
        Me.Label119.TabIndex = 111
        Me.Label119.Text = "Username:"
        Me.Label119.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label42
        '
        Me.Label42.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(18, 14)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(205, 19)
        Me.Label42.TabIndex = 71
        Me.Label42.Text = "Optional Quickbooks Settings"
        Me.ToolTip1.SetToolTip(Me.Label42, "(If left empty then link will attempt to connect to the Quickbooks Company File t" & _
                "hat is currenctly Open)")
        '
        'Label37
        '
        Me.Label37.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label37.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(617, 148)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(94, 16)
        Me.Label37.TabIndex = 66
        Me.Label37.Text = "To Export"
        '
        'cb_con_inv
        '
        Me.cb_con_inv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_con_inv.AutoSize = True
        Me.cb_con_inv.BackColor = System.Drawing.Color.Transparent
        Me.cb_con_inv.Location = New System.Drawing.Point(621, 319)
        Me.cb_con_inv.Name = "cb_con_inv"
        Me.cb_con_inv.Size = New System.Drawing.Size(118, 17)
        Me.cb_con_inv.TabIndex = 23
        Me.cb_con_inv.Text = "Contractor Invoices"
        Me.cb_con_inv.UseVisualStyleBackColor = False
        '
        'cb_contractors
        '
        Me.cb_contractors.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_contractors.AutoSize = True
        Me.cb_contractors.BackColor = System.Drawing.Color.Transparent
        Me.cb_contractors.Location = New System.Drawing.Point(621, 236)
        Me.cb_contractors.Name = "cb_contractors"
        Me.cb_contractors.Size = New System.Drawing.Size(80, 17)
        Me.cb_contractors.TabIndex = 25
        Me.cb_contractors.Text = "Contractors"
        Me.cb_contractors.UseVisualStyleBackColor = False
        '
        'cb_sup_inv
        '
        Me.cb_sup_inv.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_sup_inv.AutoSize = True
        Me.cb_sup_inv.BackColor = System.Drawing.Color.Transparent
        Me.cb_sup_inv.Checked = True
        Me.cb_sup_inv.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_sup_inv.Location = New System.Drawing.Point(621, 298)
        Me.cb_sup_inv.Name = "cb_sup_inv"
        Me.cb_sup_inv.Size = New System.Drawing.Size(107, 17)
        Me.cb_sup_inv.TabIndex = 22
        Me.cb_sup_inv.Text = "Supplier Invoices"
        Me.cb_sup_inv.UseVisualStyleBackColor = False
        '
        'cb_payments
        '
        Me.cb_payments.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_payments.AutoSize = True
        Me.cb_payments.BackColor = System.Drawing.Color.Transparent
        Me.cb_payments.Checked = True
        Me.cb_payments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_payments.Location = New System.Drawing.Point(621, 277)
        Me.cb_payments.Name = "cb_payments"
        Me.cb_payments.Size = New System.Drawing.Size(72, 17)
        Me.cb_payments.TabIndex = 21
        Me.cb_payments.Text = "Payments"
        Me.cb_payments.UseVisualStyleBackColor = False
        '
        'cb_invoices
        '
        Me.cb_invoices.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_invoices.AutoSize = True
        Me.cb_invoices.BackColor = System.Drawing.Color.Transparent
        Me.cb_invoices.Checked = True
        Me.cb_invoices.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_invoices.Location = New System.Drawing.Point(621, 256)
        Me.cb_invoices.Name = "cb_invoices"
        Me.cb_invoices.Size = New System.Drawing.Size(66, 17)
        Me.cb_invoices.TabIndex = 20
        Me.cb_invoices.Text = "Invoices"
        Me.cb_invoices.UseVisualStyleBackColor = False
        '
        'cb_employees
        '
        Me.cb_employees.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_employees.AutoSize = True
        Me.cb_employees.BackColor = System.Drawing.Color.Transparent
        Me.cb_employees.Location = New System.Drawing.Point(621, 215)
        Me.cb_employees.Name = "cb_employees"
        Me.cb_employees.Size = New System.Drawing.Size(77, 17)
        Me.cb_employees.TabIndex = 19
        Me.cb_employees.Text = "Employees"
        Me.cb_employees.UseVisualStyleBackColor = False
        '
        'cb_suppliers
        '
        Me.cb_suppliers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_suppliers.AutoSize = True
        Me.cb_suppliers.BackColor = System.Drawing.Color.Transparent
        Me.cb_suppliers.Checked = True
        Me.cb_suppliers.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_suppliers.Location = New System.Drawing.Point(621, 194)
        Me.cb_suppliers.Name = "cb_suppliers"
        Me.cb_suppliers.Size = New System.Drawing.Size(69, 17)
        Me.cb_suppliers.TabIndex = 18
        Me.cb_suppliers.Text = "Suppliers"
        Me.cb_suppliers.UseVisualStyleBackColor = False
        '
        'cb_clients
        '
        Me.cb_clients.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_clients.AutoSize = True
        Me.cb_clients.BackColor = System.Drawing.Color.Transparent
        Me.cb_clients.Checked = True
        Me.cb_clients.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_clients.Location = New System.Drawing.Point(621, 173)
        Me.cb_clients.Name = "cb_clients"
        Me.cb_clients.Size = New System.Drawing.Size(57, 17)
        Me.cb_clients.TabIndex = 17
        Me.cb_clients.Text = "Clients"
        Me.cb_clients.UseVisualStyleBackColor = False
        '
        'log_load
        '
        Me.log_load.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.log_load.Location = New System.Drawing.Point(427, 572)
        Me.log_load.Name = "log_load"
        Me.log_load.Size = New System.Drawing.Size(100, 61)
        Me.log_load.TabIndex = 153
        Me.log_load.Text = "Do not show downloaded data in history tab"
        Me.ToolTip1.SetToolTip(Me.log_load, resources.GetString("log_load.ToolTip"))
        Me.log_load.UseVisualStyleBackColor = True
        Me.log_load.Visible = False
        '
        'cb_debug
        '
        Me.cb_debug.AutoSize = True
        Me.cb_debug.BackColor = System.Drawing.Color.Transparent
        Me.cb_debug.Enabled = False
        Me.cb_debug.Location = New System.Drawing.Point(461, 487)
        Me.cb_debug.Name = "cb_debug"
        Me.cb_debug.Size = New System.Drawing.Size(88, 17)
        Me.cb_debug.TabIndex = 155
        Me.cb_debug.Text = "Debug Mode"
        Me.cb_debug.UseVisualStyleBackColor = False
        Me.cb_debug.Visible = False
        '
        'cb_flagondup
        '
        Me.cb_flagondup.AutoSize = True
        Me.cb_flagondup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_flagondup.Checked = True
        Me.cb_flagondup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cb_flagondup.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.cb_flagondup.Location = New System.Drawing.Point(487, 203)
        Me.cb_flagondup.Name = "cb_flagondup"
        Me.cb_flagondup.Size = New System.Drawing.Size(109, 17)
        Me.cb_flagondup.TabIndex = 160
        Me.cb_flagondup.Text = "Flag on Duplicate"
        Me.ToolTip1.SetToolTip(Me.cb_flagondup, "If ticked, for Invoices, Payment, Supplier Invoices and Contractor Invoices,")
        Me.cb_flagondup.UseVisualStyleBackColor = True
        '
        'cb_enable_verbose
        '
        Me.cb_enable_verbose.BackColor = System.Drawing.Color.Transparent
        Me.cb_enable_verbose.Location = New System.Drawing.Point(159, 433)
        Me.cb_enable_verbose.Name = "cb_enable_verbose"
        Me.cb_enable_verbose.Size = New System.Drawing.Size(81, 71)
        Me.cb_enable_verbose.TabIndex = 16
        Me.cb_enable_verbose.Text = "Enable verbose warnings in the program log"
        Me.cb_enable_verbose.UseVisualStyleBackColor = False
        Me.cb_enable_verbose.Visible = False
        '
        'tb_financeChargeCategory
        '
        Me.tb_financeChargeCategory.Location = New System.Drawing.Point(159, 205)
        Me.tb_financeChargeCategory.Name = "tb_financeChargeCategory"
        Me.tb_financeChargeCategory.Size = New System.Drawing.Size(295, 20)
        Me.tb_financeChargeCategory.TabIndex = 168
        Me.ToolTip1.SetToolTip(Me.tb_financeChargeCategory, resources.GetString("tb_financeChargeCategory.ToolTip"))
        Me.tb_financeChargeCategory.Visible = False
        '
        'lbl_financeChargeCategory
        '
        Me.lbl_financeChargeCategory.AutoSize = True
        Me.lbl_financeChargeCategory.Location = New System.Drawing.Point(18, 209)
        Me.lbl_financeChargeCategory.Name = "lbl_financeChargeCategory"
        Me.lbl_financeChargeCategory.Size = New System.Drawing.Size(131, 13)
        Me.lbl_financeChargeCategory.TabIndex = 167
        Me.lbl_financeChargeCategory.Text = "Finance Charge Category*"
        Me.ToolTip1.SetToolTip(Me.lbl_financeChargeCategory, "Should only be filled in if you are using Category Tracking in both talreVo and MY" & _
                "OB")
        Me.lbl_financeChargeCategory.Visible = False
        '
        'Label63
        '
        Me.Label63.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label63.Location = New System.Drawing.Point(41, 169)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(165, 23)
        Me.Label63.TabIndex = 132
        Me.Label63.Text = "talreVo Edition:"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cb_categoryTracking
        '
        Me.cb_categoryTracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_categoryTracking.BackColor = System.Drawing.Color.Transparent
        Me.cb_categoryTracking.Location = New System.Drawing.Point(621, 370)
        Me.cb_categoryTracking.Name = "cb_categoryTracking"
        Me.cb_categoryTracking.Size = New System.Drawing.Size(195, 19)
        Me.cb_categoryTracking.TabIndex = 171
        Me.cb_categoryTracking.Text = "Use Category to Class Tracking" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ToolTip1.SetToolTip(Me.cb_categoryTracking, "If Category Tracking is enabled in talreVo, will transfer the Category as the Class" & _
                " in Quickbooks.  This is per line item on Supplier and Contractor Invoices only.")
        Me.cb_categoryTracking.UseVisualStyleBackColor = False
        '
        'cb_skipRecordsCheck
        '
        Me.cb_skipRecordsCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_skipRecordsCheck.AutoSize = True
        Me.cb_skipRecordsCheck.Location = New System.Drawing.Point(253, 568)
        Me.cb_skipRecordsCheck.Name = "cb_skipRecordsCheck"
        Me.cb_skipRecordsCheck.Size = New System.Drawing.Size(149, 17)
        Me.cb_skipRecordsCheck.TabIndex = 170
        Me.cb_skipRecordsCheck.Text = "Skip Record Exists Check"
        Me.ToolTip1.SetToolTip(Me.cb_skipRecordsCheck, "Initial Import Only: Skip the check to see if records exist in talreVo before doing" & _
                " initial import.  This will cause duplicates if there are any in the data being i" & _
                "mported from Quickbooks.")
        Me.cb_skipRecordsCheck.UseVisualStyleBackColor = True
        Me.cb_skipRecordsCheck.Visible = False
        '
        'txt_test
        '
        Me.txt_test.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txt_test.Location = New System.Drawing.Point(147, 409)
        Me.txt_test.Multiline = True
        Me.txt_test.Name = "txt_test"
        Me.txt_test.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txt_test.Size = New System.Drawing.Size(449, 114)
        Me.txt_test.TabIndex = 147
        '
        'addBuilds
        '
        Me.addBuilds.BackColor = System.Drawing.Color.WhiteSmoke
        Me.addBuilds.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.addBuilds.Image = My.Resources.Resources.Manage_talreVo_Builds
        Me.addBuilds.Location = New System.Drawing.Point(12, 236)
        Me.addBuilds.Name = "addBuilds"
        Me.addBuilds.Size = New System.Drawing.Size(187, 100)
        Me.addBuilds.TabIndex = 179
        Me.addBuilds.UseVisualStyleBackColor = False
        '
        'cb_load_dependents
        '
        Me.cb_load_dependents.AutoSize = True
        Me.cb_load_dependents.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cb_load_dependents.Location = New System.Drawing.Point(485, 223)
        Me.cb_load_dependents.Name = "cb_load_dependents"
        Me.cb_load_dependents.Size = New System.Drawing.Size(111, 17)
        Me.cb_load_dependents.TabIndex = 186
        Me.cb_load_dependents.Text = "Load Dependents"
        Me.ToolTip1.SetToolTip(Me.cb_load_dependents, resources.GetString("cb_load_dependents.ToolTip"))
        Me.cb_load_dependents.UseVisualStyleBackColor = True
        Me.cb_load_dependents.Visible = False
        '
        'cb_dosimPROMatch
        '
        Me.cb_dosimPROMatch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_dosimPROMatch.AutoSize = True
        Me.cb_dosimPROMatch.Location = New System.Drawing.Point(253, 591)
        Me.cb_dosimPROMatch.Name = "cb_dosimPROMatch"
        Me.cb_dosimPROMatch.Size = New System.Drawing.Size(115, 17)
        Me.cb_dosimPROMatch.TabIndex = 190
        Me.cb_dosimPROMatch.Text = "Do talreVo Check"
        Me.ToolTip1.SetToolTip(Me.cb_dosimPROMatch, resources.GetString("cb_dosimPROMatch.ToolTip"))
        Me.cb_dosimPROMatch.UseVisualStyleBackColor = True
        Me.cb_dosimPROMatch.Visible = False
        '
        'btn_keyboardShortcuts
        '
        Me.btn_keyboardShortcuts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_keyboardShortcuts.Location = New System.Drawing.Point(649, 90)
        Me.btn_keyboardShortcuts.Name = "btn_keyboardShortcuts"
        Me.btn_keyboardShortcuts.Size = New System.Drawing.Size(146, 22)
        Me.btn_keyboardShortcuts.TabIndex = 191
        Me.btn_keyboardShortcuts.Text = "Key Board Shortcuts"
        Me.ToolTip1.SetToolTip(Me.btn_keyboardShortcuts, "Download the latest User Guide for the Accounting Link" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from the Internet.  This User Guide is" & _
                " in PDF format so you will" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "need to have a PDF reader installed to open it.")
        Me.btn_keyboardShortcuts.UseVisualStyleBackColor = True
        '
        'lbl_test_setup
        '
        Me.lbl_test_setup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbl_test_setup.BackColor = System.Drawing.Color.Red
        Me.lbl_test_setup.Location = New System.Drawing.Point(-22, 146)
        Me.lbl_test_setup.Name = "lbl_test_setup"
        Me.lbl_test_setup.Size = New System.Drawing.Size(955, 81)
        Me.lbl_test_setup.TabIndex = 192
        Me.lbl_test_setup.Visible = False
        '
        'cb_departmentTracking
        '
        Me.cb_departmentTracking.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_departmentTracking.BackColor = System.Drawing.Color.Transparent
        Me.cb_departmentTracking.Location = New System.Drawing.Point(621, 392)
        Me.cb_departmentTracking.Name = "cb_departmentTracking"
        Me.cb_departmentTracking.Size = New System.Drawing.Size(182, 32)
        Me.cb_departmentTracking.TabIndex = 193
        Me.cb_departmentTracking.Text = "Use Cost Centre to Line Item Class Tracking"
        Me.ToolTip1.SetToolTip(Me.cb_departmentTracking, "Will transfer the department of the line items as the Class per line item on the " & _
                "invoices in Quickbooks.")
        Me.cb_departmentTracking.UseVisualStyleBackColor = False
        '
        'btn_qb_items
        '
        Me.btn_qb_items.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_qb_items.BackColor = System.Drawing.Color.White
        Me.btn_qb_items.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_qb_items.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_qb_items.Image = My.Resources.Resources.items
        Me.btn_qb_items.Location = New System.Drawing.Point(573, 14)
        Me.btn_qb_items.Name = "btn_qb_items"
        Me.btn_qb_items.Size = New System.Drawing.Size(70, 70)
        Me.btn_qb_items.TabIndex = 195
        Me.ToolTip1.SetToolTip(Me.btn_qb_items, "Setup Quickbooks Line Items")
        Me.btn_qb_items.UseVisualStyleBackColor = False
        '
        'btn_viewDataOptions
        '
        Me.btn_viewDataOptions.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_viewDataOptions.BackColor = System.Drawing.Color.White
        Me.btn_viewDataOptions.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_viewDataOptions.Image = My.Resources.Resources.view_options
        Me.btn_viewDataOptions.Location = New System.Drawing.Point(97, 565)
        Me.btn_viewDataOptions.Name = "btn_viewDataOptions"
        Me.btn_viewDataOptions.Size = New System.Drawing.Size(70, 70)
        Me.btn_viewDataOptions.TabIndex = 164
        Me.btn_viewDataOptions.UseVisualStyleBackColor = False
        '
        'btn_initial_import
        '
        Me.btn_initial_import.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_initial_import.BackColor = System.Drawing.Color.White
        Me.btn_initial_import.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_initial_import.Image = My.Resources.Resources.iniitial_import
        Me.btn_initial_import.Location = New System.Drawing.Point(21, 565)
        Me.btn_initial_import.Name = "btn_initial_import"
        Me.btn_initial_import.Size = New System.Drawing.Size(70, 70)
        Me.btn_initial_import.TabIndex = 30
        Me.btn_initial_import.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btn_initial_import, "FOR NEW INSTALLATIONS OF talreVo ONLY. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Transers all Clients, Suppliers and Employees from Quickbo" & _
                "oks into talreVo. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "WARNING: This will cause duplicate data if done more than once.")
        Me.btn_initial_import.UseVisualStyleBackColor = False
        '
        'btn_save_settings
        '
        Me.btn_save_settings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_save_settings.BackColor = System.Drawing.Color.White
        Me.btn_save_settings.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_save_settings.Image = My.Resources.Resources.save_settings1
        Me.btn_save_settings.Location = New System.Drawing.Point(533, 563)
        Me.btn_save_settings.Name = "btn_save_settings"
        Me.btn_save_settings.Size = New System.Drawing.Size(262, 73)
        Me.btn_save_settings.TabIndex = 31
        Me.btn_save_settings.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.btn_save_settings, "Saves your settings")
        Me.btn_save_settings.UseVisualStyleBackColor = False
        '
        'btn_test_connection
        '
        Me.btn_test_connection.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btn_test_connection.BackColor = System.Drawing.Color.White
        Me.btn_test_connection.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_test_connection.Image = My.Resources.Resources.test_connection
        Me.btn_test_connection.Location = New System.Drawing.Point(21, 403)
        Me.btn_test_connection.Name = "btn_test_connection"
        Me.btn_test_connection.Size = New System.Drawing.Size(120, 120)
        Me.btn_test_connection.TabIndex = 15
        Me.ToolTip1.SetToolTip(Me.btn_test_connection, "Tests the Accounting Links connection with talreVo and Quickbooks")
        Me.btn_test_connection.UseVisualStyleBackColor = False
        '
        'btn_setup_exit
        '
        Me.btn_setup_exit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_setup_exit.BackColor = System.Drawing.Color.White
        Me.btn_setup_exit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.btn_setup_exit.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_setup_exit.Image = My.Resources.Resources._exit
        Me.btn_setup_exit.Location = New System.Drawing.Point(725, 14)
        Me.btn_setup_exit.Name = "btn_setup_exit"
        Me.btn_setup_exit.Size = New System.Drawing.Size(70, 70)
        Me.btn_setup_exit.TabIndex = 183
        Me.ToolTip1.SetToolTip(Me.btn_setup_exit, "Exit the talreVo Accounting Link for Quickbooks")
        Me.btn_setup_exit.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.BackColor = System.Drawing.Color.White
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button3.Image = My.Resources.Resources.help
        Me.Button3.Location = New System.Drawing.Point(649, 14)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(70, 70)
        Me.Button3.TabIndex = 184
        Me.ToolTip1.SetToolTip(Me.Button3, "Get help on this page from the online talreVo Wiki.")
        Me.Button3.UseVisualStyleBackColor = False
        '
        'txt_purchase
        '
        Me.txt_purchase.Location = New System.Drawing.Point(159, 371)
        Me.txt_purchase.Name = "txt_purchase"
        Me.txt_purchase.Size = New System.Drawing.Size(201, 20)
        Me.txt_purchase.TabIndex = 230
        Me.ToolTip1.SetToolTip(Me.txt_purchase, "Name of the 'Non-Inventory' Item to be used on Supplier Invoices")
        Me.txt_purchase.Visible = False
        '
        'txt_sales
        '
        Me.txt_sales.Location = New System.Drawing.Point(159, 349)
        Me.txt_sales.Name = "txt_sales"
        Me.txt_sales.Size = New System.Drawing.Size(201, 20)
        Me.txt_sales.TabIndex = 229
        Me.ToolTip1.SetToolTip(Me.txt_sales, "Name of the 'Service' Item to be used on Sales Invoices")
        Me.txt_sales.Visible = False
        '
        'lbl_purchase_item
        '
        Me.lbl_purchase_item.AutoSize = True
        Me.lbl_purchase_item.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_purchase_item.Location = New System.Drawing.Point(18, 373)
        Me.lbl_purchase_item.Name = "lbl_purchase_item"
        Me.lbl_purchase_item.Size = New System.Drawing.Size(106, 16)
        Me.lbl_purchase_item.TabIndex = 228
        Me.lbl_purchase_item.Text = "Purchase Item"
        Me.lbl_purchase_item.Visible = False
        '
        'lbl_sales_item
        '
        Me.lbl_sales_item.AutoSize = True
        Me.lbl_sales_item.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_sales_item.Location = New System.Drawing.Point(20, 351)
        Me.lbl_sales_item.Name = "lbl_sales_item"
        Me.lbl_sales_item.Size = New System.Drawing.Size(81, 16)
        Me.lbl_sales_item.TabIndex = 227
        Me.lbl_sales_item.Text = "Sales Item"
        Me.lbl_sales_item.Visible = False
        '
        'tabAdvanced
        '
        Me.tabAdvanced.BackColor = System.Drawing.Color.White
        Me.tabAdvanced.Controls.Add(Me.cb_allow_2011)
        Me.tabAdvanced.Controls.Add(Me.Label6)
        Me.tabAdvanced.Controls.Add(Me.txt_proxyport)
        Me.tabAdvanced.Controls.Add(Me.Label7)
        Me.tabAdvanced.Controls.Add(Me.Label4)
        Me.tabAdvanced.Controls.Add(Me.Label3)
        Me.tabAdvanced.Controls.Add(Me.Label2)
        Me.tabAdvanced.Controls.Add(Me.txt_proxyPass)
        Me.tabAdvanced.Controls.Add(Me.txt_proxyUN)
        Me.tabAdvanced.Controls.Add(Me.txt_proxy)
        Me.tabAdvanced.Controls.Add(Me.cb_proxy)
        Me.tabAdvanced.Controls.Add(Me.Label1)
        Me.tabAdvanced.Location = New System.Drawing.Point(4, 22)
        Me.tabAdvanced.Name = "tabAdvanced"
        Me.tabAdvanced.Padding = New System.Windows.Forms.Padding(3)
        Me.tabAdvanced.Size = New System.Drawing.Size(819, 659)
        Me.tabAdvanced.TabIndex = 4
        Me.tabAdvanced.Text = "Advanced Settings"
        Me.ToolTip1.SetToolTip(Me.tabAdvanced, "Advanced Settings")
        '
        'cb_allow_2011
        '
        Me.cb_allow_2011.AutoSize = True
        Me.cb_allow_2011.Location = New System.Drawing.Point(49, 256)
        Me.cb_allow_2011.Name = "cb_allow_2011"
        Me.cb_allow_2011.Size = New System.Drawing.Size(112, 17)
        Me.cb_allow_2011.TabIndex = 178
        Me.cb_allow_2011.Text = "Allow MYOB 2011"
        Me.cb_allow_2011.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(46, 104)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(55, 13)
        Me.Label6.TabIndex = 161
        Me.Label6.Text = "Proxy Port"
        Me.Label6.Visible = False
        '
        'txt_proxyport
        '
        Me.txt_proxyport.Location = New System.Drawing.Point(125, 101)
        Me.txt_proxyport.Name = "txt_proxyport"
        Me.txt_proxyport.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxyport.TabIndex = 2
        Me.txt_proxyport.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(9, 615)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(330, 16)
        Me.Label7.TabIndex = 159
        Me.Label7.Text = "These settings are saved as you change them."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(46, 154)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 13)
        Me.Label4.TabIndex = 147
        Me.Label4.Text = "Password"
        Me.Label4.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(46, 129)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(55, 13)
        Me.Label3.TabIndex = 146
        Me.Label3.Text = "Username"
        Me.Label3.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(46, 80)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 145
        Me.Label2.Text = "Proxy Server"
        Me.Label2.Visible = False
        '
        'txt_proxyPass
        '
        Me.txt_proxyPass.Location = New System.Drawing.Point(125, 151)
        Me.txt_proxyPass.Name = "txt_proxyPass"
        Me.txt_proxyPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txt_proxyPass.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxyPass.TabIndex = 4
        Me.txt_proxyPass.Visible = False
        '
        'txt_proxyUN
        '
        Me.txt_proxyUN.Location = New System.Drawing.Point(125, 126)
        Me.txt_proxyUN.Name = "txt_proxyUN"
        Me.txt_proxyUN.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxyUN.TabIndex = 3
        Me.txt_proxyUN.Visible = False
        '
        'txt_proxy
        '
        Me.txt_proxy.Location = New System.Drawing.Point(125, 77)
        Me.txt_proxy.Name = "txt_proxy"
        Me.txt_proxy.Size = New System.Drawing.Size(219, 20)
        Me.txt_proxy.TabIndex = 1
        Me.txt_proxy.Visible = False
        '
        'cb_proxy
        '
        Me.cb_proxy.AutoSize = True
        Me.cb_proxy.Location = New System.Drawing.Point(67, 54)
        Me.cb_proxy.Name = "cb_proxy"
        Me.cb_proxy.Size = New System.Drawing.Size(277, 17)
        Me.cb_proxy.TabIndex = 141
        Me.cb_proxy.Text = "I connect to the Internet via a through a Proxy Server"
        Me.cb_proxy.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(18, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(182, 25)
        Me.Label1.TabIndex = 140
        Me.Label1.Text = "Connection Settings"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "log"
        Me.OpenFileDialog1.Filter = "Log files|*.txt"
        Me.OpenFileDialog1.InitialDirectory = "c:\"
        Me.OpenFileDialog1.Title = "Choose Log File"
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'PrintDocument1
        '
        Me.PrintDocument1.DocumentName = "simpPROLogs.txt"
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Document = Me.PrintDocument1
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'OpenFileDialog2
        '
        Me.OpenFileDialog2.DefaultExt = "exe"
        Me.OpenFileDialog2.Filter = "MYOB Company Files (*.myo)|*.myo"
        Me.OpenFileDialog2.InitialDirectory = "c:\"
        '
        'OpenFileDialog3
        '
        Me.OpenFileDialog3.Filter = "MYOB Excutable (*.exe)|*.exe"
        Me.OpenFileDialog3.InitialDirectory = "c:\program files\"
        '
        'ToolTip1
        '
        Me.ToolTip1.AutoPopDelay = 15000
        Me.ToolTip1.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ToolTip1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ToolTip1.InitialDelay = 500
        Me.ToolTip1.IsBalloon = True
        Me.ToolTip1.ReshowDelay = 100
        '
        'OpenFileDialog4
        '
        Me.OpenFileDialog4.FileName = "OpenFileDialog4"
        '
        'OpenFileDialog6
        '
        Me.OpenFileDialog6.DefaultExt = "log"
        Me.OpenFileDialog6.Filter = "Log Files (*.log)|*.Log|Text Files (*.txt)|*.txt"
        Me.OpenFileDialog6.InitialDirectory = "C:\"
        '
        'DataGridViewCheckBoxColumn1
        '
        Me.DataGridViewCheckBoxColumn1.CellTemplate = New QBenterprise.dgvcbcell()
        Me.DataGridViewCheckBoxColumn1.FalseValue = "0"
        Me.DataGridViewCheckBoxColumn1.HeaderText = "Select"
        Me.DataGridViewCheckBoxColumn1.Name = "DataGridViewCheckBoxColumn1"
        Me.DataGridViewCheckBoxColumn1.TrueValue = "1"
        Me.DataGridViewCheckBoxColumn1.Width = 50
        '
        'DataGridViewCheckBoxColumn2
        '
        Me.DataGridViewCheckBoxColumn2.CellTemplate = New QBenterprise.dgvcbcell()
        Me.DataGridViewCheckBoxColumn2.FalseValue = "0"
        Me.DataGridViewCheckBoxColumn2.HeaderText = "Skip Export"
        Me.DataGridViewCheckBoxColumn2.Name = "DataGridViewCheckBoxColumn2"
        Me.DataGridViewCheckBoxColumn2.ToolTipText = "Will flag the data in talreVo so that it will not show next time you load new data" & _
            " form talreVo."
        Me.DataGridViewCheckBoxColumn2.TrueValue = "1"
        Me.DataGridViewCheckBoxColumn2.Width = 90
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Description"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "Record ID"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.Visible = False
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.Visible = False
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.Visible = False
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Visible = False
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Visible = False
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Visible = False
        '
        'AccountingLinkMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(824, 684)
        Me.ControlBox = False
        Me.Controls.Add(Me.DataTab)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimumSize = New System.Drawing.Size(840, 700)
        Me.Name = "AccountingLinkMain"
        Me.Text = "talreVo Accounting Link v4.0"
        Me.DataTab.ResumeLayout(False)
        Me.tabMain.ResumeLayout(False)
        Me.tabMain.PerformLayout()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panel_please_wait.ResumeLayout(False)
        Me.panel_please_wait.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabViewData.ResumeLayout(False)
        Me.tabViewData.PerformLayout()
        CType(Me.dgv_view_data, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.tabHistory.ResumeLayout(False)
        Me.tabHistory.PerformLayout()
        Me.tabSetup.ResumeLayout(False)
        Me.tabSetup.PerformLayout()
        Me.panel_import.ResumeLayout(False)
        Me.panel_import.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.tabAdvanced.ResumeLayout(False)
        Me.tabAdvanced.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
