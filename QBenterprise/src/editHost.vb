Public Class editHost
    Public common As New Common

    ''' <summary>
    ''' Saves the edited host under its ID the way chooseTalrevoHosts adds one, then reloads the
    ''' host grid.
    ''' </summary>
    Private Sub btn_save_Click(sender As Object, e As EventArgs) Handles btn_save.Click
        common.iniSave("HOSTS", txt_hostID.Text, txt_host.Text)
        common.iniSave("USERNAMES", txt_hostID.Text, txt_username.Text)
        common.iniSave("PASSWORDS", txt_hostID.Text, Crypto.Encrypt(txt_password.Text, "ENCRYPTION_KEY_PLACEHOLDER"))
        chooseTalrevoHosts.loadHosts()
        Me.Close()
    End Sub
End Class
