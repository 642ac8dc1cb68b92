Partial Public Class ProgramTests
    <Fact>
    Public Sub Job10_InitialImportCopiesQuickBooksClientsAndSuppliersIntoTalreVo()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           ' Index 1 picks the company that receives the import; the last line
                           ' sets index 0 again so other tests start from the first company.
                           Window.cb_talrevo_company.SelectedIndex = 1
                           For Each box In AllTypes()
                               ' Only the clients and suppliers boxes end up ticked; every other
                               ' type box is cleared.
                               box.Checked = box Is Window.cb_clients Or box Is Window.cb_suppliers
                           Next
                           Press(Window.btn_initial_import)
                       End Sub)
        ' Keeping only the text from "Northside Plumbing" onward means each name below counts only
        ' if it appears after that company's entry.
        Dim northside As String = TalreVoData().Substring(TalreVoData().IndexOf("Northside Plumbing"))
        For Each name In {"Acme Constructions Pty Ltd", "Bayside Cafe", "Sparky Wholesale Pty Ltd", "Smith, John"}
            Assert.Contains(name, northside)
        Next
        Assert.Contains("Initial import finished.", String.Join(vbLf, TheProgram.Messages))
        Assert.Contains("Client: Acme Constructions Pty Ltd - Successful.", TheProgram.Run(Function() Window.initial_import_progress.Text))
        TheProgram.Run(Sub() Window.cb_talrevo_company.SelectedIndex = 0)
    End Sub
End Class
