''' <summary>
''' Fills a grid with the keyboard shortcuts for each screen tab, and hides itself when closed. On
''' load it builds two parallel lists: one of key-to-description collections and one of tab labels
''' at the same index. It then walks both lists together, so each grid row gets a key, its tab label
''' and its description.
''' </summary>
Public Class keyBoardShortCuts
    Private Sub keyBoardShortCuts_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Each entry pairs with the label at the same position in screenShortCutsIcon, so add to
        ' both lists together or rows get the wrong tab label.
        Dim screenShortCuts As New List(Of Specialized.NameValueCollection)
        Dim screenShortCutsIcon As New List(Of String)

        'Populate List with Shortcuts and Metadata
        Dim tempColl As New Specialized.NameValueCollection
        ' Keys must stay unique within one collection, because adding an existing key to a
        ' NameValueCollection appends to its value instead of adding a row.
        tempColl.Add("Ctrl F", "Find Records in talreVo - Will open the search screen")
        tempColl.Add("Ctrl L", "Load Data - Will load data from talreVo marked as new")
        tempColl.Add("Ctrl S", "Send Selected Data to talreVo -  Will post selected data")
        tempColl.Add("Ctrl C", "Cancel / Stop Post - Will stop currenct posting operation")
        screenShortCuts.Add(tempColl)
        screenShortCutsIcon.Add("Main :: Main Tab")

        tempColl = New Specialized.NameValueCollection
        tempColl.Add("Ctrl P", "Print Logs")
        tempColl.Add("Ctrl Alt P", "Print Preview Logs")
        tempColl.Add("Ctrl T", "Open Todays Logs")
        tempColl.Add("Ctrl O", "Open Past Logs")
        screenShortCuts.Add(tempColl)
        screenShortCutsIcon.Add("Main :: History Tab")

        tempColl = New Specialized.NameValueCollection
        tempColl.Add("Ctrl C", "Choose Selected")
        tempColl.Add("Ctrl A", "Select All")
        tempColl.Add("Ctrl S", "Skip All")
        screenShortCuts.Add(tempColl)
        screenShortCutsIcon.Add("Main :: View Data Tab")

        tempColl = New Specialized.NameValueCollection
        tempColl.Add("Ctrl S", "Save Settings")
        tempColl.Add("Ctrl T", "Test Connection")
        tempColl.Add("Ctrl K", "View Keyboard Shortcuts")
        screenShortCuts.Add(tempColl)
        screenShortCutsIcon.Add("Main :: Setup Tab")


        dgv_shortcuts.Rows.Clear()

        Dim counter As Short = 0
        For Each shortcutColl As Specialized.NameValueCollection In screenShortCuts
            Dim shortcutIcon = screenShortCutsIcon(counter)

            For Each s As String In shortcutColl.AllKeys
                Dim shortCutDescriptionString = shortcutColl(s)

                dgv_shortcuts.Rows.Add(s, shortcutIcon, shortCutDescriptionString)
            Next

            counter += 1
        Next

    End Sub

    Private Sub btn_closeShortcut_Click(sender As Object, e As EventArgs) Handles btn_closeShortcut.Click
        Me.Hide()
    End Sub
End Class
