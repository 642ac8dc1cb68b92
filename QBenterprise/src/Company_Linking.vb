' A click in column index 2 records the cell's row and opens the file dialog. Its OK handler puts
' the chosen path in column 1 of that row. Saving writes each non-empty path to the current user's
' registry, under a name built from column 0.
Imports Microsoft.Win32

Public Class Company_Linking
    Public row As Integer
    Public column As Integer

    Dim regKey As RegistryKey

    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        row = DataGridView1.CurrentCell.RowIndex
        column = DataGridView1.CurrentCell.ColumnIndex
        If column = 2 Then
            OpenFileDialog1.ShowDialog()
        End If
    End Sub
    Public Sub file_chosen(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        ' Relies on the row saved by the last cell click, and the filter set below only affects
        ' later openings of the dialog.
        DataGridView1.Item(1, row).Value = OpenFileDialog1.FileName
        OpenFileDialog1.Filter = "MYOB Company Files (*.myo)|*.myo"
    End Sub

    Private Sub Save_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim rows As Integer = DataGridView1.Rows.Count
        Dim counter As Integer = 0
        regKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\talreVo_MYOB_AL", True)
        While counter < rows
            If DataGridView1.Rows(counter).Cells(1).Value <> "" Then
                regKey.SetValue("MultiCompany_" & DataGridView1.Rows(counter).Cells(0).Value, DataGridView1.Rows(counter).Cells(1).Value)
            End If
            counter = counter + 1
        End While
        regKey.Close()
        Me.Hide()
    End Sub
End Class
