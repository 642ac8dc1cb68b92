<Collection("The program")>
Partial Public Class ProgramTests
    <Fact>
    Public Sub Job01_FirstRunSetsUpAndOpensTheMainWindow()
        TheProgram.Start()
        Dim saved As String = Settings()
        ' vbCr is removed so the check holds whether the settings file ends its lines with CRLF or
        ' LF.
        Assert.Contains("[HOSTS]" & vbLf & "0 = localhost", saved.Replace(vbCr, ""))
        Assert.Contains("[USERNAMES]" & vbLf & "0 = demo", saved.Replace(vbCr, ""))
        ' Each value is read through Run, on the program's UI thread, since the controls belong to
        ' that thread.
        Assert.True(TheProgram.Run(Function() Window.Visible))
        Assert.Equal("Sample Building Co", TheProgram.Run(Function() Window.lbl_myob_company_name.Text))
        Assert.Equal({"Harbour Electrical Pty Ltd", "Northside Plumbing"}, TheProgram.Run(Function() Window.cb_talrevo_company.Items.Cast(Of String)().ToArray()))
        Assert.Equal("US", TheProgram.Run(Function() Window.QBHostInfo.CountryMode))
    End Sub
End Class
