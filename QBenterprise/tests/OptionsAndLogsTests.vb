Imports System.IO

Partial Public Class ProgramTests
    <Fact>
    Public Sub Job12_ViewDataOptionsChangeTheInvoiceDescription()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           Press(Window.btn_viewDataOptions)
                           Forms.viewDataTabOptions.cb_invoice_orderNumber.Checked = True
                           ' The order number is placed at position 10; the check below expects it
                           ' at the end of the description.
                           Forms.viewDataTabOptions.nud_invoice_orderNumber.Value = 10
                           Forms.viewDataTabOptions.Button1.PerformClick()
                       End Sub)
        Assert.Contains("cb_invoice_orderNumber = True", Settings())
        ' The invoices are loaded again so the saved option shapes the grid rows.
        TheProgram.Run(Sub() LoadData(Window.cb_invoices))
        ' The order number, placed tenth, ends the description.
        Assert.EndsWith("PO-7795", TheProgram.Run(Function() CStr(Rows().First(Function(r) CStr(r.Cells(4).Value) = "1007").Cells(1).Value)).Trim())
    End Sub

    <Fact>
    Public Sub Job13_LogsOpenFilterClearAndPreview()
        TheProgram.Start()
        ' Today's log path is built from the settings folder, a Logs subfolder and getLogFileName
        ' plus ".log"; the history box must match that file, trimmed.
        Dim today As String = Path.Combine(SettingsFolder, "Logs", Program.getLogFileName() & ".log")
        TheProgram.Run(Sub() Press(Window.btn_todaysLogs))
        Assert.Equal(File.ReadAllText(today).Trim(), TheProgram.Run(Function() Window.txt_history.Text.Trim()))
        ' Application warnings and errors only.
        Dim filtered = TheProgram.Run(Function()
                                          ' Filter index 4 is expected to leave only lines tagged
                                          ' error or app_warning.
                                          Window.cb_history_filter.SelectedIndex = 4
                                          Return Window.txt_filtered.Text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
                                      End Function)
        ' NotEmpty matters because Assert.All passes on an empty list.
        Assert.NotEmpty(filtered)
        Assert.All(filtered, Sub(l) Assert.Matches("\[(error|app_warning)\]", l))
        Dim texts = TheProgram.Run(Function()
                                       Window.TextBox1.Text = "QuickBooks Company"
                                       ' btn_filter applies the text in TextBox1 to the log.
                                       Window.btn_filter.PerformClick()
                                       Return Window.txt_filtered.Text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
                                   End Function)
        Assert.NotEmpty(texts)
        Assert.All(texts, Sub(l) Assert.Contains("QuickBooks Company", l))
        ' Button5 is expected to show the full history again and empty the text filter box.
        TheProgram.Run(Sub() Window.Button5.PerformClick())
        Assert.True(TheProgram.Run(Function() Window.txt_history.Visible And Window.TextBox1.Text = ""))
        ' A past log chosen in the file dialog, then previewed for printing.
        TheProgram.OnDialog = ChoosingFile(today)
        TheProgram.Run(Sub() Window.btn_pastLogs.PerformClick())
        TheProgram.OnDialog = Nothing
        Assert.Contains("QuickBooks Accounting Link Started", TheProgram.Run(Function() Window.txt_history.Text))
        Dim pages As Integer = 0
        ' The preview stays open until it has drawn its pages.
        TheProgram.OnDialog = Function(f As Form) TypeOf f Is PrintPreviewDialog AndAlso pages = 0
        TheProgram.Run(Sub()
                           AddHandler Window.PrintDocument1.PrintPage, Sub() pages += 1
                           ' One hundred and fifty appended lines make the log long enough to need
                           ' more than one page, which the pages > 1 check relies on.
                           Window.txt_history.AppendText(String.Join(vbCrLf, Enumerable.Range(1, 150).Select(Function(n) "line " & n)))
                           Window.btn_printPreview.PerformClick()
                       End Sub)
        TheProgram.OnDialog = Nothing
        Assert.True(pages > 1, String.Join(" | ", TheProgram.Messages))
        ' StringToPrint is expected to be empty once the preview has drawn its pages.
        Assert.Equal("", TheProgram.Run(Function() Window.StringToPrint))
        ' Print Logs after the preview still sends a job to the printer.
        Dim printed As Integer = PrintedJobs()
        TheProgram.OnDialog = Function(f As Form)
                                  ' Only a dialog holding a control labelled "Print range" is
                                  ' taken as the print dialog; its accept button is clicked to
                                  ' start the job.
                                  If Not AllControls(f).Any(Function(c) c.Text = "Print range") Then Return False
                                  f.AcceptButton.PerformClick()
                                  Return True
                              End Function
        TheProgram.Run(Sub() Press(Window.btn_printLogs))
        TheProgram.OnDialog = Nothing
        ' Polls up to 60 times at 500 ms, about 30 seconds, because the job may finish after the
        ' button click returns.
        For wait = 1 To 60
            If PrintedJobs() > printed Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.True(PrintedJobs() > printed, String.Join(" | ", TheProgram.Messages))
    End Sub

    ''' <summary>
    ''' Runs lpstat with "-W completed -o" and counts its non-empty output lines; each test compares
    ''' the count taken before and after a print.
    ''' </summary>
    Private Shared Function PrintedJobs() As Integer
        Using lpstat = Process.Start(New ProcessStartInfo("lpstat", "-W completed -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Return lpstat.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function

    <Fact>
    Public Sub Job14_ShowXmlLogOpensTheSavedLogInDebugMode()
        TheProgram.Start()
        ' The count taken before the actions lets Opened index only the entries this test causes.
        Dim before As Integer = OpenedCount()
        ' The queued "No" answers one confirmation raised during the steps below.
        TheProgram.Answers.Enqueue("No")
        TheProgram.Run(Sub()
                           ' DEBUG ON is set to 1 before the restart so the new start runs in
                           ' debug mode; the same block sets it back to 0.
                           Program.iniSave("DEBUG", "ON", "1")
                           Restart()
                           ' Saves a "Clients" XML log so there is a file for the show button to
                           ' open.
                           Program.save_xml_file("Clients", "<Clients/>")
                           Press(Window.btn_show_xml_data)
                           Program.iniSave("DEBUG", "ON", "0")
                       End Sub)
        ' Mono drops the backslashes of a Windows path passed as an argument.
        Assert.Matches("notepad.exe " & Text.RegularExpressions.Regex.Escape(Path.GetDirectoryName(SettingsFolder)) & "\W?talreVo\W?xmllogClients\.txt", Opened(before + 1))
    End Sub

    <Fact>
    Public Sub Job15_ShortcutsAndHelp()
        TheProgram.Start()
        Dim before As Integer = OpenedCount()
        TheProgram.Run(Sub()
                           Window.DataTab.SelectedTab = Window.tabSetup
                           ' Ctrl+K on the setup tab is expected to open the keyboard shortcuts
                           ' form.
                           Raise(Window, "OnKeyDown", New KeyEventArgs(Keys.K Or Keys.Control))
                       End Sub)
        Assert.True(TheProgram.Run(Function() Forms.keyBoardShortCuts.Visible))
        TheProgram.Run(Sub()
                           Forms.keyBoardShortCuts.btn_closeShortcut.PerformClick()
                           Press(Window.btn_main_help)
                           Press(Window.Button3)
                           Press(Window.btn_search_data)
                           ' Button18 is clicked by raising OnClick directly rather than by
                           ' PerformClick.
                           Raise(Forms.Search_Data.Button18, "OnClick", EventArgs.Empty)
                           Forms.Search_Data.Button19.PerformClick()
                       End Sub)
        ' The entry at before + 3 is split on line feeds; it is expected to hold the manual link
        ' twice and the setup help link once.
        Dim pages = Opened(before + 3).Split(vbLf)
        Assert.Equal(2, pages.Count(Function(l) l = "xdg-open " & Window.url_wiki_manual))
        Assert.Equal(1, pages.Count(Function(l) l = "xdg-open http://help.talrevo.co/?p=56#setup"))
    End Sub
End Class
