' Declares the state and controls of the main Windows Forms window: settings and per-record-type
' flags held as strings, a running count and a U_ count for each record type, an IniData field for
' parsed INI content, and Win32 declarations for finding a window, stepping to its child and
' sending it a message. The fields carry no initializers, so each string starts as Nothing and
' each number as zero until some code assigns it. Most are Public or Friend, so any code holding a
' reference to the form can read and change them. The controls are declared WithEvents, so handler
' methods can attach to their events through Handles clauses.
Imports IniParser
Imports System.Drawing.Printing
Imports System.Management
Imports System.ComponentModel
Imports System.Collections.Specialized
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Private and unset here, so it stays Nothing until this class opens a key into it.
    ''' </summary>
    Private regKey As Microsoft.Win32.RegistryKey
    Public QB_global_terms_list As String
    Public QB_payemnt_mthod As String
    Public QB_Version As String
    Public QB_XML_Version As String
    Public Data_Exists As String
    ''' <summary>
    ''' Declared Long (64-bit), unlike the Integer counts further down, so it can exceed
    ''' 2,147,483,647.
    ''' </summary>
    Public inv_track_array_counter As Long
    Public import_string As String
    Public path As String
    Public connection_error As String
    Public Log_file_Dir As String
    Public holdLog As String
    Public StringToPrint As String

    ''' <summary>
    ''' These options are typed String rather than Boolean, so each test against them is a string
    ''' comparison, and an unassigned one is Nothing.
    ''' </summary>
    Public Clients As String
    Public Suppliers As String
    Public Employees As String
    Public Invoices As String
    Public Payments As String
    Public Credits As String
    Public SupplierInv As String
    Public Receipts As String
    Public Jobs As String
    Public Contractors As String
    Public combine_payments As String
    Public logload As String
    Public multi_currency As String
    Public individual As String
    Public blank As String


    ''' <summary>
    ''' Short limits these values to -32,768 through 32,767.
    ''' </summary>
    Public company_count As Short
    Public company_ID As String
    Public CompanyIDErrorCheck As String
    Public count_indexes As String
    Public inv_indexes As String
    Public supInv_indexes As String
    Public supPO_indexes As String
    Public individual_trans As Short
    Public first_page As Short

    ''' <summary>
    ''' FindWindowA is the ANSI entry point, and VBByRefStr passes each VB string by reference as an
    ''' ANSI buffer. It returns 0 when no top-level window matches, otherwise the handle as an
    ''' Integer.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="FindWindowA", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function FindWindow(<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpClassName As String, _
   <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.VBByRefStr)> ByRef lpWindowName As String) As Integer
    End Function

    ''' <summary>
    ''' With wCmd set to GW_CHILD this returns the first child window of hwnd in Z order, or 0 when
    ''' hwnd has no children.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="GetWindow", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Private Shared Function GetWindow(ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    End Function

    ''' <summary>
    ''' SendMessageA does not return until the target window procedure has handled the message. It
    ''' is Public Shared, so other classes can call it without an instance of the form.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", EntryPoint:="SendMessageA", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)> _
    Public Shared Function SendMessage(ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
    End Function

    ''' <summary>
    ''' 42 is the ASCII code of '*'. For example, SendMessage(h, EM_SETPASSWORDCHAR, 42, 0) makes
    ''' edit control h show one '*' per typed character, while a wParam of 0 removes the masking.
    ''' </summary>
    Private Const asteriskKeyCode As Integer = 42
    Public Const EM_SETPASSWORDCHAR As Integer = &HCC
    ''' <summary>
    ''' WM_CREATE is the message value a window receives when it is being created.
    ''' </summary>
    Public Const WM_CREATE As Integer = &H1
    ''' <summary>
    ''' Dim at class level makes these Private. They are sized to match the Integer handles that
    ''' FindWindow and GetWindow return, where 0 means nothing was found.
    ''' </summary>
    Dim windowHandle As Integer
    Dim windowHandle2 As Integer
    Dim windowHandle3 As Integer
    Public Const GW_CHILD As Integer = 5

    ''' <summary>
    ''' Private, so only this class can read or set it.
    ''' </summary>
    Private returnedPW As String

    ''' <summary>
    ''' Counts are kept per record type. supplierInv_lines_count is the only one without a U_
    ''' counterpart below: twelve counts here against eleven U_ counts.
    ''' </summary>
    Public client_count As Integer
    Public supplier_count As Integer
    Public employee_count As Integer
    Public invoice_count As Integer
    Public payment_count As Integer
    Public credit_count As Integer
    Public supplierInv_count As Integer
    Public supplierInv_lines_count As Integer
    Public contractorInv_count As Integer
    Public receipt_count As Integer
    Public job_count As Integer
    Public inventory_count As Integer
    ''' <summary>
    ''' Each U_ field pairs with the same-named count above, so a change to one list of record types
    ''' needs the matching change in the other.
    ''' </summary>
    Public U_client_count As Integer
    Public U_supplier_count As Integer
    Public U_employee_count As Integer
    Public U_invoice_count As Integer
    Public U_payment_count As Integer
    Public U_credit_count As Integer
    Public U_supplierInv_count As Integer
    Public U_contractorInv_count As Integer
    Public U_receipt_count As Integer
    Public U_job_count As Integer
    Public U_inventory_count As Integer

    Public neexport_count As Integer

    ''' <summary>
    ''' A TabPage held in its own field stays reachable even while it is not in DataTab's TabPages
    ''' collection.
    ''' </summary>
    Private TempTab As TabPage
    ''' <summary>
    ''' Kept as two flags because a 32-bit process can run on a 64-bit operating system, so one
    ''' value cannot stand for the other.
    ''' </summary>
    Private is64BitProcess As Boolean
    Private is64BitOperatingSystem As Boolean
    ''' <summary>
    ''' IniParser's IniData exposes the parsed file as sections of key/value pairs and stays Nothing
    ''' until parsing results are assigned.
    ''' </summary>
    Public parsedData As IniData

#End Region

    ''' <summary>
    ''' The container the designer uses for non-visual components that need disposal along with the
    ''' form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents is what lets a method declared with Handles btn_post_data.Click receive this
    ''' button's clicks.
    ''' </summary>
    Friend WithEvents btn_post_data As System.Windows.Forms.Button
    Friend WithEvents DataTab As System.Windows.Forms.TabControl
    Friend WithEvents tabMain As System.Windows.Forms.TabPage
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lbl_supinv_loaded As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lbl_invpay_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_inv_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_emp_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_sup_loaded As System.Windows.Forms.Label
    Friend WithEvents lbl_clients_loaded As System.Windows.Forms.Label
    Friend WithEvents lblsupinv As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblpay As System.Windows.Forms.Label
    Friend WithEvents lblinv As System.Windows.Forms.Label
    Friend WithEvents lblemp As System.Windows.Forms.Label
    Friend WithEvents lblsup As System.Windows.Forms.Label
    Friend WithEvents lblclients As System.Windows.Forms.Label
    Friend WithEvents tabSetup As System.Windows.Forms.TabPage
    ''' <summary>
    ''' The three file dialogs are separate instances, so each keeps its own FileName and
    ''' InitialDirectory between uses.
    ''' </summary>
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents tabViewData As System.Windows.Forms.TabPage
    Friend WithEvents dgv_view_data As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' PrintDocument1 raises PrintPage once per page until HasMorePages is left False, and
    ''' PrintPreviewDialog1 renders a PrintDocument on screen instead of sending it to a printer.
    ''' </summary>
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog2 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents OpenFileDialog3 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents btn_test_connection As System.Windows.Forms.Button
    ''' <summary>
    ''' Each checkbox's Checked value is a Boolean, whereas the matching option fields above are
    ''' strings, so any copy between the two needs a conversion.
    ''' </summary>
    Friend WithEvents cb_con_inv As System.Windows.Forms.CheckBox
    Friend WithEvents cb_contractors As System.Windows.Forms.CheckBox
    Friend WithEvents cb_sup_inv As System.Windows.Forms.CheckBox
    Friend WithEvents cb_payments As System.Windows.Forms.CheckBox
    Friend WithEvents cb_invoices As System.Windows.Forms.CheckBox
    Friend WithEvents cb_employees As System.Windows.Forms.CheckBox
    Friend WithEvents cb_suppliers As System.Windows.Forms.CheckBox
    Friend WithEvents cb_clients As System.Windows.Forms.CheckBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents txt_location_of_data_file As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents lbl_myob_company_name As System.Windows.Forms.Label
    Friend WithEvents btn_save_settings As System.Windows.Forms.Button
    Friend WithEvents btn_initial_import As System.Windows.Forms.Button
    Friend WithEvents lbl_coninv_loaded As System.Windows.Forms.Label
    Friend WithEvents lblconinv As System.Windows.Forms.Label
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' The username, password and server boxes sit beside cb_talrevo_type and cb_talrevo_company,
    ''' which are ComboBoxes whose SelectedItem is Nothing until a choice is made.
    ''' </summary>
    Friend WithEvents txt_talrevo_username As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A TextBox masks its input only through PasswordChar or UseSystemPasswordChar, or through an
    ''' EM_SETPASSWORDCHAR message sent to its handle.
    ''' </summary>
    Friend WithEvents txt_talrevo_password As System.Windows.Forms.TextBox
    Friend WithEvents Label118 As System.Windows.Forms.Label
    Friend WithEvents Label119 As System.Windows.Forms.Label
    Friend WithEvents CheckBox11 As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_clients_error As System.Windows.Forms.Label
    Friend WithEvents lbl_coninv_error As System.Windows.Forms.Label
    Friend WithEvents lbl_inv_error As System.Windows.Forms.Label
    Friend WithEvents lbl_invpay_error As System.Windows.Forms.Label
    Friend WithEvents lbl_supinv_error As System.Windows.Forms.Label
    Friend WithEvents lbl_emp_error As System.Windows.Forms.Label
    Friend WithEvents lbl_sup_error As System.Windows.Forms.Label
    Friend WithEvents txt_talrevo_server As System.Windows.Forms.TextBox
    Friend WithEvents Label78 As System.Windows.Forms.Label
    Friend WithEvents cb_combine As System.Windows.Forms.CheckBox
    Friend WithEvents Label60 As System.Windows.Forms.Label
    Friend WithEvents cb_multiple_currencies As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_multi_currency_warning As System.Windows.Forms.Label
    Friend WithEvents Label62 As System.Windows.Forms.Label
    Friend WithEvents cb_inventory As System.Windows.Forms.CheckBox
    Friend WithEvents cb_enable_verbose As System.Windows.Forms.CheckBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents cb_talrevo_type As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' A Panel shows or hides all of its child controls through its own Visible property.
    ''' </summary>
    Friend WithEvents panel_please_wait As System.Windows.Forms.Panel
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cb_testmode As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_installation_path As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents btn_show_xml_data As System.Windows.Forms.Button
    Friend WithEvents btn_toggle_select As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents btn_load_data As System.Windows.Forms.Button
    Friend WithEvents btn_exit As System.Windows.Forms.Button
    Friend WithEvents btn_main_help As System.Windows.Forms.Button
    Friend WithEvents btn_search_data As System.Windows.Forms.Button
    Friend WithEvents cb_talrevo_company As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_talrevo_company_name As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents lbl_version_main As System.Windows.Forms.Label
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_all As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_coninv As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_supinv As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_clients As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_emp As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_sup As System.Windows.Forms.Label
    ''' <summary>
    ''' RadioButtons placed in the same container are mutually exclusive automatically, so checking
    ''' one of these clears whichever one was checked before.
    ''' </summary>
    Friend WithEvents rb_vd_contractor_inv As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_all As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_supplier_invoice As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_invoice_payment As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_invoices As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_employees As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_suppliers As System.Windows.Forms.RadioButton
    Friend WithEvents rb_vd_clients As System.Windows.Forms.RadioButton
    Friend WithEvents lbl_selected_payments As System.Windows.Forms.Label
    Friend WithEvents lbl_selected_inv As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    ''' <summary>
    ''' A Friend field, so any code in the same assembly can read or set its Text.
    ''' </summary>
    Friend WithEvents txt_test As System.Windows.Forms.TextBox

End Class
