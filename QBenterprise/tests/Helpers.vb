Imports System.IO
Imports System.Reflection
Imports System.Xml.Linq

''' <summary>What the tests read from outside the program: its files and the stand-ins' files.</summary>
Public Module Helpers
    Public ReadOnly SettingsFolder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "talreVo")

    Public Function Settings() As String
        Return File.ReadAllText(Path.Combine(SettingsFolder, "qbSettings.ini"))
    End Function

    ''' <summary>The QuickBooks stand-in's default company file.</summary>
    Public Function Company() As XElement
        Return XElement.Load(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "QuickBooks", "company.xml"))
    End Function

    Public Function CompanyRefs(kind As String) As List(Of String)
        Return Company().Descendants(kind & "Ret").Select(Function(r) If(CStr(r.Element("RefNumber")), CStr(r.Element("Name")))).ToList()
    End Function

    ''' <summary>The talreVo stand-in's working data.</summary>
    Public Function TalreVoData() As String
        Return File.ReadAllText(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", "..", ".run", "talreVoData.json"))
    End Function

    Public Function Rows() As List(Of DataGridViewRow)
        Return Window.dgv_view_data.Rows.Cast(Of DataGridViewRow)().ToList()
    End Function

    Public Function AllTypes() As CheckBox()
        Return {Window.cb_clients, Window.cb_suppliers, Window.cb_contractors, Window.cb_employees, Window.cb_invoices, Window.cb_payments, Window.cb_sup_inv, Window.cb_con_inv, Window.cb_inventory}
    End Function

    Public Function Xml(row As DataGridViewRow) As String
        Return DirectCast(row.Cells(5).Value, Specialized.NameValueCollection)("XML")
    End Function

    Public Function RowsOf(type As String) As List(Of DataGridViewRow)
        Return Rows().Where(Function(r) CStr(r.Cells(0).Value) = type).ToList()
    End Function

    ''' <summary>Ticks the record types to load (and only those) and loads them, as the Load button does.</summary>
    Public Sub LoadData(ParamArray boxes() As CheckBox)
        For Each box In {Window.cb_clients, Window.cb_suppliers, Window.cb_contractors, Window.cb_employees, Window.cb_invoices, Window.cb_payments, Window.cb_sup_inv, Window.cb_con_inv, Window.cb_inventory}
            box.Checked = boxes.Contains(box)
        Next
        Press(Window.btn_load_data)
    End Sub

    ''' <summary>Raises a protected event method of a control, as a click on it would.</summary>
    Public Sub Raise(target As Object, method As String, ParamArray args() As Object)
        target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    ''' <summary>What the program asked the desktop to open, once at least count things were opened.</summary>
    Public Function Opened(Optional count As Integer = 0) As String
        Dim list As String = Environment.GetEnvironmentVariable("TEST_OPENED")
        For wait = 1 To 50
            If File.Exists(list) AndAlso File.ReadAllLines(list).Length >= count Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return If(File.Exists(list), File.ReadAllText(list), "")
    End Function

    Public Function OpenedCount() As Integer
        Return Opened().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
    End Function
End Module

Public Module ProgramParts
    ''' <summary>The program's helper class; its members act on the running program's window.</summary>
    Public ReadOnly Program As New Global.QBenterprise.Common
End Module

Public Module Choosing
    ''' <summary>An answer for TheProgram.OnDialog: picks the file at path in a file dialog.</summary>
    Public Function ChoosingFile(path As String) As Func(Of Form, Boolean)
        Return Function(f As Form)
                   Dim name = AllControls(f).OfType(Of ComboBox)().FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown)
                   If name Is Nothing Then Return False
                   name.Text = path
                   AllControls(f).OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                   Return True
               End Function
    End Function
End Module

Public Module Clicking
    ''' <summary>Brings the control's tab forward, as a user would, and clicks it.</summary>
    Public Sub Press(button As Button)
        Dim parent As Control = button.Parent
        While parent IsNot Nothing
            If TypeOf parent Is TabPage Then DirectCast(parent.Parent, TabControl).SelectedTab = DirectCast(parent, TabPage)
            parent = parent.Parent
        End While
        Assert.True(button.Enabled, button.Name & " is disabled")
        button.PerformClick()
    End Sub
End Module

Friend Module Searching
    ''' <summary>Searches through the Search window, as a user would (on the UI thread).</summary>
    Public Sub SearchFor(item As String, text As String, Optional options As String = "rb_exact", Optional fromDate As Date = Nothing, Optional toDate As Date = Nothing)
        Press(Window.btn_search_data)
        Dim search = Forms.Search_Data
        search.cb_search.SelectedItem = item
        search.txt_search.Text = text
        DirectCast(search.gb_searchOptions.Controls(options), RadioButton).Checked = True
        If fromDate <> Nothing Then search.dtp_date1.Value = fromDate
        If toDate <> Nothing Then search.dtp_date2.Value = toDate
        search.Button3.PerformClick()
    End Sub
End Module

Friend Module DefaultForms
    ''' <summary>The program's default form instances (use on its UI thread).</summary>
    Public ReadOnly Property Forms As Global.QBenterprise.My.MyProject.MyForms
        Get
            Return Global.QBenterprise.My.MyProject.Forms
        End Get
    End Property
End Module
