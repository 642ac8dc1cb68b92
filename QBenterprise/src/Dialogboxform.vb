''' <summary>
''' On load, selects the first version option when none is selected yet.
''' </summary>
Public Class Dialogboxform
    Private Sub Dialogboxform_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If cb_initial_talrevo_version.SelectedIndex < 0 Then cb_initial_talrevo_version.SelectedIndex = 0
    End Sub
End Class
