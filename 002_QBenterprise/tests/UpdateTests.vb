Imports System.IO
Imports Newtonsoft.Json.Linq

Partial Public Class ProgramTests
    <Fact>
    Public Sub Job16_StartUpOffersAndInstallsANewerVersionAndShowsTheAlert()
        TheProgram.Start()
        Dim root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", ".."))
        Dim dataFile As String = Path.Combine(root, ".run", "talreVoData.json")
        Dim original As String = File.ReadAllText(dataFile)
        Dim exe As String = Path.Combine(AppContext.BaseDirectory, "QBenterprise.exe")
        Dim data As JObject = JObject.Parse(original)
        data("Update")("SmallRevision") = "1"
        data("Update")("File") = "QBenterprise-4.1.exe"
        data("Update")("AlertMessage") = "Maintenance tonight"
        File.WriteAllText(dataFile, data.ToString())
        File.WriteAllText(Path.Combine(root, ".run", "QBenterprise-4.1.exe"), "version 4.1")
        Dim alert As String = ""
        Try
            ServerRestart(root)
            TheProgram.OnDialog = Function(f As Form)
                                      If f.GetType().Name <> "Form1" Then Return False
                                      alert = DirectCast(f, Global.QBenterprise.Form1).TextBox1.Text
                                      f.Close()
                                      Return True
                                  End Function
            Dim shown As String = TheProgram.MessagesDuring(Sub() Restart())
            Assert.Contains("An update to version 4.1 is available.", shown)
            Assert.Contains("The Accounting link has been updated.", shown)
            Assert.Equal("version 4.1", File.ReadAllText(exe))
            Assert.Equal("Maintenance tonight", alert)
        Finally
            TheProgram.OnDialog = Nothing
            If File.Exists(Path.Combine(AppContext.BaseDirectory, "QBenterprise.old")) Then
                File.Delete(exe)
                File.Move(Path.Combine(AppContext.BaseDirectory, "QBenterprise.old"), exe)
            End If
            File.WriteAllText(dataFile, original)
            ServerRestart(root)
            ' The updated program would start again with its buttons enabled.
            TheProgram.Run(Sub() Program.enable_buttons())
        End Try
    End Sub

    Private Shared Sub ServerRestart(root As String)
        For Each verb In {"stop", ""}
            Using server = Process.Start(New ProcessStartInfo("bash", "tools/server.sh " & verb) With {.WorkingDirectory = root, .UseShellExecute = False})
                server.WaitForExit()
            End Using
        Next
    End Sub

    <Fact>
    Public Sub Job99_ExitSavesTheSettingsAndClosesTheProgram()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           Window.txt_accounts_payable.Text = "Accounts Payable"
                           Window.cb_accounts_payable.Checked = True
                           Press(Window.btn_exit)
                       End Sub)
        Assert.True(Window.IsDisposed)
        Assert.Contains("txt_accounts_payable = Accounts Payable", Settings())
    End Sub
End Class
