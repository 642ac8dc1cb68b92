''' <summary>
''' On load, preselects the first XML type whenever the list holds any.
''' </summary>
Public Class selectXMLType
    Private Sub selectXMLType_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If cb_xmltypes.Items.Count > 0 Then cb_xmltypes.SelectedIndex = 0
    End Sub
End Class
