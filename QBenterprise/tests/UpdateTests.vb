Imports System.IO
Imports Newtonsoft.Json.Linq

Partial Public Class ProgramTests
    <Fact>
    Public Sub Job16_StartUpOffersAndInstallsANewerVersionAndShowsTheAlert()
        ' Start only launches the program when it is not already running, so this test can follow
        ' the others in the collection.
        TheProgram.Start()
        ' Five folders above the test output is taken as the root, which holds the .run folder and
        ' tools/server.sh.
        Dim root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "..", "..", "..", "..", ".."))
        Dim dataFile As String = Path.Combine(root, ".run", "talreVoData.json")
        ' The data file's text is kept so the finally block can write it back unchanged, however
        ' the test fails.
        Dim original As String = File.ReadAllText(dataFile)
        Dim exe As String = Path.Combine(AppContext.BaseDirectory, "QBenterprise.exe")
        Dim settingsFile As String = Path.Combine(SettingsFolder, "qbSettings.ini")
        ' The settings are captured now so they can be written back if the update ends the program
        ' and it has to start again.
        Dim settingsBefore As String = Settings()
        Dim data As JObject = JObject.Parse(original)
        ' These three entries are what the later assertions look for: the offer of version 4.1 and
        ' the alert text "Maintenance tonight".
        data("Update")("SmallRevision") = "1"
        data("Update")("File") = "QBenterprise-4.1.exe"
        data("Update")("AlertMessage") = "Maintenance tonight"
        File.WriteAllText(dataFile, data.ToString())
        ' The new version: this program, grown past 2 MB and marked at its end.
        File.WriteAllBytes(Path.Combine(root, ".run", "QBenterprise-4.1.exe"), File.ReadAllBytes(exe).Concat(New Byte(2000000) {}).Concat(Text.Encoding.ASCII.GetBytes("version 4.1")).ToArray())
        Dim alert As String = ""
        Dim updated As Process = Nothing
        Try
            ' The server is restarted after the data file is written, and again in finally after
            ' it is restored, so each run serves the file as it is then.
            ServerRestart(root)
            ' Answer consults OnDialog for every modal form that is not a message box; returning
            ' True for Form1 takes it out of the default handling after its TextBox1 text is
            ' recorded, and False leaves other forms to the default handling.
            TheProgram.OnDialog = Function(f As Form)
                                      If f.GetType().Name <> "Form1" Then Return False
                                      alert = DirectCast(f, Global.QBenterprise.Form1).TextBox1.Text
                                      f.Close()
                                      Return True
                                  End Function
            ' Declined, the start goes on to the alert.
            TheProgram.Answers.Enqueue("No")
            ' MessagesDuring returns only the boxes shown during this Restart, and the queued "No"
            ' is dequeued by the first of them, the update offer.
            Assert.Contains("An update to version 4.1 is available.", TheProgram.MessagesDuring(Sub() Restart()))
            Assert.Equal("Maintenance tonight", alert)
            ' Accepted. Under Mono a form's Load that goes on after its window has closed ends with
            ' an error that the form swallows; here it reaches the test.
            Dim shown As String = TheProgram.MessagesDuring(Sub()
                                                                ' Only an exception raised once the window is
                                                                ' disposed is swallowed; a failure while the window
                                                                ' is still open still fails the test.
                                                                Try
                                                                    Restart()
                                                                Catch ex As Exception When Window.IsDisposed
                                                                End Try
                                                            End Sub)
            Assert.Contains("The Accounting link has been updated.", shown)
            ' The executable is read as text, but its ASCII marker at the end survives decoding,
            ' so EndsWith shows that the file was replaced by the new version.
            Assert.EndsWith("version 4.1", File.ReadAllText(exe))
            ' The old program ends, and the updated one runs in its place.
            For wait = 1 To 60
                updated = Process.GetProcesses().FirstOrDefault(Function(p) CommandLine(p.Id).Contains(exe))
                If updated IsNot Nothing And Window.IsDisposed Then Exit For
                Threading.Thread.Sleep(500)
            Next
            Assert.True(Window.IsDisposed, "The old program's window is still open.")
            Assert.NotNull(updated)
        Finally
            ' Cleanup runs even if an assertion failed; the hook is removed first, so dialogs in
            ' later tests get the default answers.
            TheProgram.OnDialog = Nothing
            ' The updated process is killed and awaited, so it is gone before its executable is
            ' moved back.
            If updated IsNot Nothing Then
                updated.Kill()
                updated.WaitForExit()
            End If
            ' If QBenterprise.old exists beside the executable, it is moved back over exe so that
            ' later tests run the unchanged program.
            If File.Exists(Path.Combine(AppContext.BaseDirectory, "QBenterprise.old")) Then
                File.Delete(exe)
                File.Move(Path.Combine(AppContext.BaseDirectory, "QBenterprise.old"), exe)
            End If
            File.WriteAllText(dataFile, original)
            ServerRestart(root)
            ' A disposed window means the update ended the test program, so it must be started
            ' again.
            If Window.IsDisposed Then
                ' The test program starts again without starting the updated program when it ends.
                GetType(Application).GetField("ApplicationExit", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic).SetValue(Nothing, Nothing)
                ' The settings are written back before Start, so the restarted program reads them
                ' and not whatever the ended run left.
                File.WriteAllText(settingsFile, settingsBefore)
                ' Start sees the disposed window, resets its state and starts a new UI thread
                ' without queuing the first-run answers.
                TheProgram.Start()
            Else
                ' The updated program would start again with its buttons enabled.
                TheProgram.Run(Sub() Program.enable_buttons())
            End If
        End Try
    End Sub

    ''' <summary>
    ''' /proc holds a process's arguments separated by NUL characters, which are turned into spaces
    ''' here; a process that has ended by the time it is read gives an IOException and so an empty
    ''' string, which never matches.
    ''' </summary>
    Private Shared Function CommandLine(id As Integer) As String
        Try
            Return File.ReadAllText("/proc/" & id & "/cmdline").Replace(vbNullChar, " ")
        Catch ex As IOException
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' The script is run with stop, then with no verb, from the root; each run is awaited, so the
    ''' stop finishes before the next start.
    ''' </summary>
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
        ' All three steps run in one action on the UI thread, so the exit follows directly after
        ' the fields are set.
        TheProgram.Run(Sub()
                           Window.txt_accounts_payable.Text = "Accounts Payable"
                           Window.cb_accounts_payable.Checked = True
                           Press(Window.btn_exit)
                       End Sub)
        Assert.True(Window.IsDisposed)
        ' Settings() is read after the exit, so this entry shows that the exit saved the text
        ' box's value.
        Assert.Contains("txt_accounts_payable = Accounts Payable", Settings())
    End Sub
End Class
