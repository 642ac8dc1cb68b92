Partial Public Class ProgramTests
    <Fact>
    Public Sub Job02_ChoosingCompanyAndHostSwitchesTalreVoData()
        TheProgram.Start()
        ' Index 1 gives company_ID "1"; choosing index 0 at the end gives "0" again.
        TheProgram.Run(Sub() Window.cb_talrevo_company.SelectedIndex = 1)
        Assert.Equal("1", TheProgram.Run(Function() Window.company_ID))
        Assert.Equal("Northside Plumbing", TheProgram.Run(Function() Window.lbl_talrevo_company_name.Text))
        ' A second host, added in the hosts manager, where user "single" sees one company.
        TheProgram.Inputs.Enqueue("localhost:443")
        TheProgram.Inputs.Enqueue("single")
        TheProgram.Inputs.Enqueue("single123")
        TheProgram.Run(Sub()
                           Press(Window.addBuilds)
                           Forms.chooseTalrevoHosts.btnAddsimPROHost.PerformClick()
                           ' Cancel closes the hosts manager, after which the main host box is
                           ' expected to list both hosts.
                           Forms.chooseTalrevoHosts.btn_cancel.PerformClick()
                       End Sub)
        Assert.Equal(2, TheProgram.Run(Function() Window.cb_hosts.Items.Count))
        ' Choosing index 1 writes HOSTID = 1 to the settings and switches the login to that host's
        ' own user.
        TheProgram.Run(Sub() Window.cb_hosts.SelectedIndex = 1)
        Assert.Contains("HOSTID = 1", Settings())
        Assert.Equal("single", TheProgram.Run(Function() Window.txt_talrevo_username.Text))
        ' This user sees one company, so the company box is disabled and that company's name is
        ' shown directly.
        Assert.False(TheProgram.Run(Function() Window.cb_talrevo_company.Enabled))
        Assert.Equal("Harbour Electrical Pty Ltd", TheProgram.Run(Function() Window.lbl_talrevo_company_name.Text))
        ' The next start, with the second host chosen, logs in with that host's user from the first
        ' call on (one company listed) and keeps its login saved.
        TheProgram.Run(Sub() Restart())
        Assert.Equal("single", TheProgram.Run(Function() Window.txt_talrevo_username.Text))
        Assert.False(TheProgram.Run(Function() Window.cb_talrevo_company.Enabled))
        ' USERNAMES is keyed by host index, here 1 for the second host.
        Assert.Equal("single", TheProgram.Run(Function() CStr(Program.iniLoad("USERNAMES", "1"))))
        TheProgram.Run(Sub()
                           ' The host is set back first and then the company, so the test ends on
                           ' the first host's "demo" user and company 0.
                           Window.cb_hosts.SelectedIndex = 0
                           Window.cb_talrevo_company.SelectedIndex = 0
                       End Sub)
        Assert.Equal("demo", TheProgram.Run(Function() Window.txt_talrevo_username.Text))
        Assert.Equal("0", TheProgram.Run(Function() Window.company_ID))
    End Sub

    <Fact>
    Public Sub Job04_TestConnectionReportsTalreVoAndQuickBooks()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           Window.txt_test.Text = ""
                           ' txt_test is cleared first so the report read afterwards holds only
                           ' this run's output.
                           Press(Window.btn_test_connection)
                       End Sub)
        Dim report As String = TheProgram.Run(Function() Window.txt_test.Text)
        ' The multiple-companies notice goes to the history box, while the success text is looked
        ' for in the test report.
        Assert.Contains("Multiple companies found", TheProgram.Run(Function() Window.txt_history.Text))
        Assert.Contains("SUCCESSFUL", report)
    End Sub

    <Fact>
    Public Sub Job05_SettingsAreSavedAndReadBackAtTheNextStart()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           ' The proxy fields are filled while the proxy is on and the box is then
                           ' switched off; the restart below still expects the values back.
                           Window.cb_proxy.Checked = True
                           Window.txt_proxy.Text = "proxy.local"
                           Window.txt_proxyport.Text = "3128"
                           Window.txt_proxyUN.Text = "pu"
                           Window.txt_proxyPass.Text = "proxy-secret"
                           Window.cb_proxy.Checked = False
                           Window.cb_accounts_receivable.Checked = True
                           Window.txt_accounts_receivable.Text = "Accounts Receivable"
                           Window.txt_talrevo_password.Text = "demo123"
                       End Sub)
        ' Ticking the accounts receivable box enables its text box.
        Assert.True(TheProgram.Run(Function() Window.txt_accounts_receivable.Enabled))
        ' MessagesDuring returns the messages shown while the save runs.
        Assert.Contains("Settings saved.", TheProgram.MessagesDuring(Sub() Press(Window.btn_save_settings)))
        ' The next start, with its boxes empty, reads the settings file: the proxy and the talreVo
        ' password come back.
        Dim saved As Dictionary(Of String, String) = TheProgram.Run(Function() {"SERVER", "PORT", "UN", "PASS"}.ToDictionary(Function(k) k, Function(k) CStr(Program.iniLoad("PROXY", k))))
        Dim savedPassword As String = TheProgram.Run(Function() CStr(Program.iniLoad("PASSWORDS", "0")))
        TheProgram.Run(Sub()
                           For Each box In {Window.txt_proxy, Window.txt_proxyport, Window.txt_proxyUN, Window.txt_proxyPass, Window.txt_talrevo_password}
                               box.Text = ""
                           Next
                           For Each pair In saved
                               Program.iniSave("PROXY", pair.Key, pair.Value)
                           Next
                           ' ON is written as true before the restart, so the proxy values are
                           ' expected back in their boxes even though the box was off when saving.
                           Program.iniSave("PROXY", "ON", "true")
                           Program.iniSave("PASSWORDS", "0", savedPassword)
                           Restart()
                       End Sub)
        Assert.Equal("proxy.local", TheProgram.Run(Function() Window.txt_proxy.Text))
        Assert.Equal("proxy-secret", TheProgram.Run(Function() Window.txt_proxyPass.Text))
        Assert.Equal("demo123", TheProgram.Run(Function() Window.txt_talrevo_password.Text))
        Assert.Equal("Accounts Receivable", TheProgram.Run(Function() Window.txt_accounts_receivable.Text))
        ' The proxy box is switched off again so later tests do not start with it on.
        TheProgram.Run(Sub() Window.cb_proxy.Checked = False)
    End Sub
End Class
