Partial Public Class ProgramTests
    <Fact>
    Public Sub Job03_HostsManagerAddsEditsTestsAndRemovesAHost()
        TheProgram.Start()
        ' The three queued inputs answer the add-host prompts in order: host name, then user name,
        ' then password. They must be queued before the Add button is clicked.
        TheProgram.Inputs.Enqueue("LOCALHOST")
        TheProgram.Inputs.Enqueue("single")
        TheProgram.Inputs.Enqueue("single123")
        ' Finds the row by its host name on every call rather than keeping an index, because the
        ' grid can be rebuilt between actions. First throws if no row holds that name.
        Dim hostRow As Func(Of Integer) = Function() Forms.chooseTalrevoHosts.dgv_talreVoHosts.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(1).Value) = "LOCALHOST").Index
        TheProgram.Run(Sub()
                           Press(Window.addBuilds)
                           Forms.chooseTalrevoHosts.btnAddsimPROHost.PerformClick()
                           ' A click in column 4 of the host's row opens the edit form that the
                           ' next lines fill in.
                           Raise(Forms.chooseTalrevoHosts.dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(4, hostRow()))
                           Forms.editHost.txt_username.Text = "demo"
                           Forms.editHost.txt_password.Text = "demo123"
                           Forms.editHost.btn_save.PerformClick()
                           ' A click in column 5 comes after the save; the check below then
                           ' expects column 2 of the same row to read True.
                           Raise(Forms.chooseTalrevoHosts.dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(5, hostRow()))
                       End Sub)
        ' Column 0 holds the id under which the saved user name appears in the settings, as "id =
        ' demo".
        Dim id As String = TheProgram.Run(Function() CStr(Forms.chooseTalrevoHosts.dgv_talreVoHosts.Rows(hostRow()).Cells(0).Value))
        Assert.Contains(id & " = demo", Settings())
        Assert.True(TheProgram.Run(Function() CBool(Forms.chooseTalrevoHosts.dgv_talreVoHosts.Rows(hostRow()).Cells(2).Value)))
        ' The queued "Yes" answers the confirmation raised by the column 6 click, so the host is
        ' removed from the settings and the main host box.
        TheProgram.Answers.Enqueue("Yes")
        TheProgram.Run(Sub()
                           Raise(Forms.chooseTalrevoHosts.dgv_talreVoHosts, "OnCellClick", New DataGridViewCellEventArgs(6, hostRow()))
                           Forms.chooseTalrevoHosts.btn_cancel.PerformClick()
                       End Sub)
        Assert.DoesNotContain("LOCALHOST", Settings())
        Assert.False(TheProgram.Run(Function() Window.cb_hosts.Items.Contains("LOCALHOST")))
    End Sub
End Class
