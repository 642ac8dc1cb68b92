Imports System.IO

<Collection("The program")>
Public Class StartUpTests
    <Fact>
    Public Sub Job01_FirstRunSetsUpAndOpensTheMainWindow()
        TheProgram.Start("localhost", "demo", "demo123")
        Dim settings As String = File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "talreVo", "qbSettings.ini"))
        Assert.Contains("localhost", settings)
        Assert.Contains("demo", settings)
        Assert.True(TheProgram.Run(Function() Window.Visible And Window.DataTab.TabPages.Count >= 4))
        Assert.Equal("Sample Building Co", TheProgram.Run(Function() Window.lbl_myob_company_name.Text))
    End Sub
End Class
