''' <summary>
''' Button1 sets AccountingLinkMain.stopme while captioned "Stop" and leaves the form shown;
''' otherwise it hides the form.
''' </summary>
Public Class MatchID

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If Button1.Text = "Stop" Then
            AccountingLinkMain.stopme = True
            Exit Sub
        End If

        Me.Hide()

    End Sub
End Class
