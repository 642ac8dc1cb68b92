' Keeps a list of remote hosts in the shared parsed INI data, spread over four parallel sections
' (HOSTS, USERNAMES, PASSWORDS and TYPES) that all use the same numeric host ID as the key. The
' form fills a grid from HOSTS. It adds a host by asking for each value in input boxes and saving
' it to all four sections under the next free ID. It handles the grid's button cells to edit, test
' or remove a host. A test puts the chosen host's details into the main form's connection fields
' and shared connection info, sends a company request and puts the previous values back. WndProc
' masks typing in the password input boxes with asterisks.
Imports IniParser
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Public Class chooseTalrevoHosts

    ''' <summary>
    ''' Character code of '*', sent as the wParam of EM_SETPASSWORDCHAR so the edit box shows that
    ''' character instead of the typed text.
    ''' </summary>
    Private Const asteriskKeyCode As Integer = 42
    ''' <summary>
    ''' Win32 edit-control message (0xCC) that sets the character used to mask the control's text.
    ''' </summary>
    Public Const EM_SETPASSWORDCHAR = 204
    Public Const WM_CREATE = 1
    ''' <summary>
    ''' Handles of the two password prompt windows found by WndProc. Each is reset to 0 after
    ''' masking, so a handle is only acted on in the same pass that found it.
    ''' </summary>
    Private windowHandle, windowHandle2 As Integer
    Private Declare Function FindWindow Lib "user32" Alias "FindWindowA" _
        (lpClassName As String, lpWindowName As String) As Integer
    Private Declare Function GetWindow Lib "user32" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Declare Function SendMessage Lib "user32" Alias "SendMessageA" _
     (ByVal hwnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) _
     As Integer
    ''' <summary>
    ''' With this flag, GetWindow returns the first child of the prompt window. The masking relies
    ''' on that child being the prompt's text box.
    ''' </summary>
    Public Const GW_CHILD = 5
    Private returnedPW As String
    Public common As New Common

    ''' <summary>
    ''' Runs for every message this form handles. When the base handler's result is 1, it looks for
    ''' the prompt windows by their exact captions. The caption searched here must match the title
    ''' passed to InputBox for the password in btnAddsimPROHost_Click, or the password is shown
    ''' unmasked.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        MyBase.WndProc(m)
        If m.Result.ToInt32 = 1 Then
            windowHandle = FindWindow(vbNullString, _
                "Please enter your talreVo password")
            windowHandle2 = FindWindow(vbNullString, _
                "Please enter your MYOB password")
        End If
        If windowHandle > 0 Then
            setPassword()
            windowHandle = 0
        End If
        If windowHandle2 > 0 Then
            setPassword2()
            windowHandle2 = 0
        End If
        Return
    End Sub

    ''' <summary>
    ''' Masks the first child of the first prompt window with '*'. lParam is not used by this
    ''' message, so 0 is passed.
    ''' </summary>
    Sub setPassword()

        SendMessage(GetWindow(windowHandle, GW_CHILD), _
            EM_SETPASSWORDCHAR, asteriskKeyCode, 0)

    End Sub
    ''' <summary>
    ''' Same masking as setPassword, applied to the second prompt window handle.
    ''' </summary>
    Sub setPassword2()

        SendMessage(GetWindow(windowHandle2, GW_CHILD), _
            EM_SETPASSWORDCHAR, asteriskKeyCode, 0)

    End Sub

    ''' <summary>
    ''' Returns the HOSTS key names (the host IDs, as strings) in file order, skipping duplicates.
    ''' Returns an empty list when the section is absent. Callers treat the IDs as integers.
    ''' </summary>
    Public Function getHostIDs()
        Dim myAL As New ArrayList
        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each hostData As KeyData In AccountingLinkMain.parsedData.Item("HOSTS")
                If Not myAL.Contains(hostData.KeyName) Then
                    myAL.Add(hostData.KeyName)
                End If
            Next
        End If
        Return myAL
    End Function


    ''' <summary>
    ''' Prompts for a new host, its username and its password, then saves all four values under a
    ''' new ID. Any empty answer or Cancel stops the process without saving anything.
    ''' </summary>
    Private Sub btnAddsimPROHost_Click(sender As Object, e As EventArgs) Handles btnAddsimPROHost.Click
        Dim ids As New ArrayList
        ids = getHostIDs()
        ' Finds the largest numeric ID. For example, IDs "1","2","5" give highestID 5 and a new ID
        ' of "6", and no IDs gives "1". Each key must convert with CInt.
        Dim highestID As Integer = 0
        For i As Integer = 0 To ids.Count - 1
            If CInt(ids(i)) > highestID Then
                highestID = ids(i)
            End If
        Next
        Dim newHostID As String = highestID + 1
        Dim host As String = ""
        Dim hostAL As New ArrayList
        Dim streamlineIDAL As New ArrayList
        Dim streamlitelinkIDAL As New ArrayList
        ' Sorts the existing host values by their stored type: 0 goes to hostnames, 1 to 3 go to
        ' lite IDs, and 4 and above go to admin IDs. The duplicate check below then only compares
        ' a new entry against entries of the same kind.
        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each hostData As KeyData In AccountingLinkMain.parsedData.Item("HOSTS")
                If AccountingLinkMain.parsedData("TYPES")(hostData.KeyName) = 0 Then
                    hostAL.Add(hostData.Value)
                ElseIf AccountingLinkMain.parsedData("TYPES")(hostData.KeyName) < 4 Then
                    streamlitelinkIDAL.Add(hostData.Value)
                Else
                    streamlineIDAL.Add(hostData.Value)
                End If

            Next
        End If
        ' If the dialog is not confirmed with OK, selectedVersion stays 0 and the hostname branch
        ' runs.
        Dim selectedVersion As Integer = 0
        If Dialogboxform.ShowDialog() = DialogResult.OK Then
            selectedVersion = Dialogboxform.cb_initial_talrevo_version.SelectedIndex
        End If
        Dim count As Integer = 0

        Dim completed As Boolean = True
        If selectedVersion = 0 Then

            ' Asks again, with the "already entered" wording, for as long as the normalised value
            ' is already in hostAL. An empty reply, which is also what Cancel returns, ends the
            ' loop with completed set to False.
            Do
                If count = 0 Then
                    host = InputBox("Enter the hostname or IP address for your talreVo Installation:", "Enter the hostname or IP address")
                Else
                    host = InputBox("Host '" & host & "' has already being Entered.  Please enter the hostname or IP address for your talreVo Installation:", "Enter the hostname or IP address")
                End If
                If host <> "" Then
                    host = host.Replace("http://", "")
                    host = host.Replace("https://", "")
                    Dim index As Integer = host.IndexOf("/")

                    If index >= 0 Then
                        Dim str_segment As String = host.Substring(index)
                        host = host.Replace(str_segment, "")
                    End If
                    count += 1
                Else
                    completed = False
                    Exit Do
                End If
            Loop While hostAL.Contains(host)
        ElseIf selectedVersion < 4 Then
            ' Lite IDs are compared exactly as typed, with no normalisation, against IDs of types
            ' 1 to 3.
            Do
                If count = 0 Then
                    host = InputBox("Enter your talreVo lite ID:", "Enter your talreVo lite ID")
                Else
                    host = InputBox("The talreVo Lite ID '" & host & "' has already being used.  Please enter your talreVo Lite ID:", "Enter your talreVo lite ID")
                End If
                If host <> "" Then
                    count += 1
                Else
                    completed = False
                    Exit Do
                End If
            Loop While streamlitelinkIDAL.Contains(host)
        Else
            ' Admin IDs are compared exactly as typed against IDs of type 4 and above.
            Do
                If count = 0 Then
                    host = InputBox("Enter your talreVo Streamline Admin ID:", "Enter your talreVo Streamline Admin ID")
                Else
                    host = InputBox("The Streamline Admin ID '" & host & "' has already being used.  Please enter your talreVo Streamline Admin ID:", "Enter your talreVo Streamline Admin ID")
                End If
                If host <> "" Then
                    count += 1
                Else
                    completed = False
                    Exit Do
                End If
            Loop While streamlineIDAL.Contains(host)
        End If


        ' Activate and BringToFront run before each prompt so the input box opens above this form
        ' rather than behind it.
        If completed = True Then
            Me.Activate()
            Me.BringToFront()
            Dim username As String = InputBox("Please enter your talreVo username (The username you use to log into talreVo):", "Please enter your talreVo username")
            If username <> "" Then
                Me.Activate()
                Me.BringToFront()

                Dim password As String = InputBox("Please enter your talreVo password (The Password you use to log into talreVo):", "Please enter your talreVo password")
                If password <> "" Then
                    ' The new host is saved only when the username and password are both
                    ' non-empty. Otherwise none of the four sections gets the new ID. The password
                    ' is stored encrypted, and the type is stored as the dialog index.
                    common.iniSave("HOSTS", newHostID, host)
                    common.iniSave("USERNAMES", newHostID, username)
                    common.iniSave("PASSWORDS", newHostID, Crypto.Encrypt(password, "ENCRYPTION_KEY_PLACEHOLDER"))
                    common.iniSave("TYPES", newHostID, selectedVersion)

                End If
            End If
        End If
        ' Runs on every path, including cancel, so the grid always reflects the INI data.
        loadHosts()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid rows from HOSTS. The extra columns are added only while the grid still has
    ''' its three original columns, which stops repeated calls from adding them again. The resulting
    ''' column order is ID 0, host 1, tested flag 2, type 3, Edit 4, Test 5, Remove 6, and CellClick
    ''' depends on these indexes.
    ''' </summary>
    Public Sub loadHosts()
        Dim ids As New ArrayList
        ids = getHostIDs()
        dgv_talreVoHosts.Rows.Clear()
        If ids.Count > 0 AndAlso dgv_talreVoHosts.Columns.Count = 3 Then
            ' Set the column headers
            Dim typeCol As New DataGridViewTextBoxColumn
            dgv_talreVoHosts.Columns.Add(typeCol)
            typeCol.HeaderText = "Type"
            typeCol.Name = "type"

            Dim editCol As New DataGridViewButtonColumn
            dgv_talreVoHosts.Columns.Add(editCol)
            editCol.HeaderText = "Edit talreVo Host"
            editCol.Text = "Edit"
            editCol.Name = "btn_editHost"
            editCol.UseColumnTextForButtonValue = True

            Dim btn_testHost As New DataGridViewButtonColumn
            dgv_talreVoHosts.Columns.Add(btn_testHost)
            btn_testHost.HeaderText = "Test talreVo Host"
            btn_testHost.Text = "Test"
            btn_testHost.Name = "btn_testHost"
            btn_testHost.UseColumnTextForButtonValue = True
            If ids.Count > 0 Then
                Dim btn_removeHost As New DataGridViewButtonColumn
                dgv_talreVoHosts.Columns.Add(btn_removeHost)
                btn_removeHost.HeaderText = "Remove talreVo Host"
                btn_removeHost.Text = "Remove"
                btn_removeHost.Name = "btn_removeHost"
                btn_removeHost.UseColumnTextForButtonValue = True
            End If

        End If
        ' Maps type 0 to 3 to a display name. Any other type leaves the Type cell empty. If
        ' building a row throws, only that row is skipped, and the other hosts still load.
        If AccountingLinkMain.parsedData.Sections.ContainsSection("HOSTS") Then
            For Each hostData As KeyData In AccountingLinkMain.parsedData.Item("HOSTS")
                Try
                    Dim versionName As String = ""
                    Select Case AccountingLinkMain.parsedData("TYPES")(hostData.KeyName)
                        Case 0
                            versionName = "talreVo Enterprise"
                        Case 1
                            versionName = "talreVo Streamline Australia"
                        Case 2
                            versionName = "talreVo Streamline UK"
                        Case 3
                            versionName = "talreVo Streamlink New Zealand"
                    End Select
                    ' The third value, False, marks the host as untested until its Test button
                    ' succeeds.
                    dgv_talreVoHosts.Rows.Add(hostData.KeyName, hostData.Value, False, versionName)
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the host answers with at least one company. It loads the stored host,
    ''' username and decrypted password into the main form's text boxes and the shared connection
    ''' info, because the common request methods read from there. The Finally block restores the
    ''' previous values.
    ''' </summary>
    Function testHost(ByVal hostID As String)
        Dim oldHost As String = AccountingLinkMain.txt_talrevo_server.Text
        Dim oldUsername As String = AccountingLinkMain.txt_talrevo_username.Text
        Dim oldPassword As String = AccountingLinkMain.txt_talrevo_password.Text
        Dim newHost As String = common.iniLoad("HOSTS", hostID)
        Dim username As String = common.iniLoad("USERNAMES", hostID)
        Dim password As String = Crypto.Decrypt(common.iniLoad("PASSWORDS", hostID), "ENCRYPTION_KEY_PLACEHOLDER")
        Dim simPROversion As String = common.iniLoad("TYPES", hostID)
        Dim companyID As String = ""

        AccountingLinkMain.txt_talrevo_server.Text = newHost
        AccountingLinkMain.talreVoConnectionInfo.host = newHost
        AccountingLinkMain.txt_talrevo_username.Text = username
        AccountingLinkMain.talreVoConnectionInfo.username = username
        AccountingLinkMain.txt_talrevo_password.Text = password
        AccountingLinkMain.talreVoConnectionInfo.password = password
        AccountingLinkMain.talreVoConnectionInfo.encPass = Crypto.Encrypt(password, "ENCRYPTION_KEY_PLACEHOLDER")
        ' V11 is saved here because the request path can change it, and it is put back both after
        ' the XML request and in Finally.
        Dim old_V11_Check As Boolean = AccountingLinkMain.V11

        Try
            Dim talreVoSource As String = ""
            ' For type 0 the stored value is the server itself. For types 1 to 3 the stored value
            ' is a company ID: the request goes to one fixed shared host and the ID is sent in the
            ' login. For other types the stored value is used as the host with no source set.
            If simPROversion = "0" Then

                newHost = newHost
                talreVoSource = "E"
            ElseIf simPROversion = "1" Then
                companyID = newHost
                newHost = "streamline.talrevo.co"
                talreVoSource = "S"

            ElseIf simPROversion = "2" Then
                companyID = newHost
                newHost = "streamline.talrevo.co"
                talreVoSource = "S"

            ElseIf simPROversion = "3" Then
                companyID = newHost
                newHost = "streamline.talrevo.co"
                talreVoSource = "S"

            End If
            Dim newVersionInfo As New talreVoVersionInfo
            newVersionInfo = common.checkVersion(newHost)

            ' JSON path: each child of "result" is deserialised into a CompaniesResult, with null
            ' fields ignored. An error reported by parseError gives False. Otherwise the result is
            ' True when at least one company was read, since goodCount simply counts the list.
            If AccountingLinkMain.V11 Then
                Dim jsonString As String = common.getsimPROResponse(Nothing, False, newHost, "CompanySearch", Nothing, False, True, False)
                If jsonString <> "" Then
                    Dim myJToken As JEnumerable(Of JToken)
                    myJToken = JObject.Parse(jsonString).Item("result").Children()
                    Dim companiesList As New List(Of CompaniesResult)
                    For Each result As JToken In myJToken
                        Dim jsonSerialiserSettings As New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore}
                        Dim tempCompany As CompaniesResult = JsonConvert.DeserializeObject(Of CompaniesResult)(result.ToString, jsonSerialiserSettings)
                        companiesList.Add(tempCompany)
                    Next
                    If common.parseError(jsonString, True) Then
                        Return False
                    End If
                    If companiesList.Count > 0 Then
                        Dim goodCount As Integer = 0
                        For Each company As CompaniesResult In companiesList
                            goodCount += 1
                        Next
                        If goodCount > 0 Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        Return False
                    End If
                Else
                    Return False
                End If
            Else
                ' V11 is false so send an XML request for companies
                System.Net.ServicePointManager.ServerCertificateValidationCallback = New Security.RemoteCertificateValidationCallback(AddressOf AccountingLinkMain.ValidateCertificate)
                Dim memStream As New System.IO.MemoryStream
                Dim xmlWrite As Xml.XmlWriter
                xmlWrite = Xml.XmlWriter.Create(memStream)
                xmlWrite.WriteStartElement("Details")
                xmlWrite.WriteStartElement("Login")
                xmlWrite.WriteElementString("User", username)
                xmlWrite.WriteElementString("Pass", password)
                If talreVoSource = "S" Then
                    xmlWrite.WriteElementString("CompanyID", companyID)
                End If
                xmlWrite.WriteEndElement() ' End the logins element
                xmlWrite.WriteStartElement("RequestCompanies")
                xmlWrite.WriteElementString("Search", "")
                xmlWrite.WriteEndElement()
                xmlWrite.WriteEndElement() ' Ends the Details element
                xmlWrite.Close()
                Dim responseString As String = common.getsimPROResponse(memStream, False, newHost, "", Nothing, True, False, False)
                AccountingLinkMain.V11 = old_V11_Check

                ' An HTML page instead of XML is treated as a failed connection. The exception is
                ' handled by the Catch below.
                If responseString.Contains("<!DOCTYPE html>") Then
                    Throw New Exception("talreVo Connection Test Failed")
                End If
                ' Removes any text before the first '<' so that LoadXml accepts the response. For
                ' example, "ab<Details>" gives index 2 and becomes "<Details>". A response with no
                ' '<' is left as it is and makes LoadXml throw.
                If responseString.IndexOf("<") > 0 Then
                    responseString = responseString.Substring(responseString.IndexOf("<"))
                End If
                Dim responseDoc As New Xml.XmlDocument
                responseDoc.LoadXml(responseString)
                Dim theNodeList As Xml.XmlNodeList
                theNodeList = responseDoc.GetElementsByTagName("Errors")
                ' When an Errors element is present, the loop overwrites errMessage for each
                ' Error, so only the last Message is shown and logged. The function then reaches
                ' the final Return False after Finally has run.
                If theNodeList.Count > 0 Then
                    Dim errors As Xml.XmlNodeList = theNodeList.Item(0).SelectNodes("//Error")
                    Dim errorCounter As Integer = 0
                    Dim errMessage As String = ""
                    Do While errorCounter < errors.Count
                        If errors(errorCounter).SelectSingleNode("./Message") IsNot Nothing Then
                            errMessage = errors(errorCounter).SelectSingleNode("./Message").InnerText
                        End If
                        errorCounter += 1
                    Loop
                    AccountingLinkMain.txttoadd = "Host Connection Test Failed: " & errMessage
                    common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
                    MsgBox(AccountingLinkMain.txttoadd, , "Error Testing Connection")
                Else
                    ' "//Company" searches the whole document. A company counts only if it has
                    ' both a non-empty CompanyName and a non-empty ID, and one such company is
                    ' enough for True.
                    theNodeList = responseDoc.GetElementsByTagName("Companies")
                    Dim companies As Xml.XmlNodeList = theNodeList.Item(0).SelectNodes("//Company")
                    Dim companiesCounter As Integer = 0
                    Dim goodCount As Integer = 0
                    Do While companiesCounter < companies.Count
                        Dim theCompany As String = ""
                        Dim theID As String = ""
                        If companies(companiesCounter).SelectSingleNode("./CompanyName") IsNot Nothing Then
                            theCompany = companies(companiesCounter).SelectSingleNode("./CompanyName").InnerText
                        End If
                        If companies(companiesCounter).SelectSingleNode("./ID") IsNot Nothing Then
                            theID = companies(companiesCounter).SelectSingleNode("./ID").InnerText
                        End If
                        If theCompany <> "" And theID <> "" Then
                            goodCount += 1
                        End If
                        companiesCounter += 1
                    Loop
                    If goodCount > 0 Then
                        Return True
                    Else

                        Return False
                    End If
                End If
            End If


        Catch ex As Exception
            ' XmlDocument raises this message when the response has no XML content, so the text
            ' shown to the user adds a hint that the host value is probably wrong.
            If ex.Message.IndexOf("Root element is missing") >= 0 Then
                AccountingLinkMain.txttoadd = "Error Testing talreVo Host '" & newHost & "': " & ex.Message & " - The most likely reason for this error is that the Host entered [" & newHost & "] is not valid."
                MsgBox("Error Testing talreVo Host '" & newHost & "': " & ex.Message & " - The most likely reason for this error is that the Host entered [" & newHost & "] is not valid.", , "Error Testing Connection")
                common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Else
                AccountingLinkMain.txttoadd = "Error Testing talreVo Host '" & newHost & "': " & ex.Message
                MsgBox("Error Testing talreVo Host '" & newHost & "': " & ex.Message, , "Error Testing Connection")
                common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            End If

            Return False
        Finally
            ' Finally also runs after each Return in the Try block, so the main form always gets
            ' back its previous host, username, password and V11 value. encPass is encrypted again
            ' from the restored password.
            AccountingLinkMain.txt_talrevo_server.Text = oldHost
            AccountingLinkMain.talreVoConnectionInfo.host = oldHost
            AccountingLinkMain.txt_talrevo_username.Text = oldUsername
            AccountingLinkMain.talreVoConnectionInfo.username = oldUsername
            AccountingLinkMain.txt_talrevo_password.Text = oldPassword
            AccountingLinkMain.talreVoConnectionInfo.password = oldPassword
            AccountingLinkMain.talreVoConnectionInfo.encPass = Crypto.Encrypt(oldPassword, "ENCRYPTION_KEY_PLACEHOLDER")
            AccountingLinkMain.V11 = old_V11_Check
        End Try
        Return False
    End Function



    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        loadHosts()
    End Sub


    ''' <summary>
    ''' Row index -1 is the header row and is ignored. The column indexes match the Edit, Test and
    ''' Remove columns added by loadHosts.
    ''' </summary>
    Private Sub dgv_talreVoHosts_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_talreVoHosts.CellClick
        If e.RowIndex >= 0 Then
            Dim hostID As String = dgv_talreVoHosts.Rows(e.RowIndex).Cells(0).Value
            If e.ColumnIndex = 4 Then
                ' The edit form is filled with the decrypted password and shown without a modal
                ' wait, so this grid is not refreshed when editing finishes.
                editHost.txt_hostID.Text = hostID
                editHost.txt_host.Text = common.iniLoad("HOSTS", hostID)
                editHost.txt_username.Text = common.iniLoad("USERNAMES", hostID)
                editHost.txt_password.Text = Crypto.Decrypt(common.iniLoad("PASSWORDS", hostID), "ENCRYPTION_KEY_PLACEHOLDER")
                editHost.Show()
            End If

            If e.ColumnIndex = 5 Then
                ' Stores the test result in the tested-flag column of the clicked row.
                If testHost(hostID) Then
                    dgv_talreVoHosts.Rows(e.RowIndex).Cells(2).Value = True
                Else
                    dgv_talreVoHosts.Rows(e.RowIndex).Cells(2).Value = False
                End If
            End If
            ' The string hostID is compared numerically, so host "0" cannot be removed and gets
            ' the message below. Removal deletes the key from all four sections and then writes
            ' the whole parsed file back to the settings path.
            If e.ColumnIndex = 6 And hostID > 0 Then
                If MessageBox.Show("Are you sure you wish to delete this Host?", "Delete talreVo Host", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    AccountingLinkMain.parsedData.Item("HOSTS").RemoveKey(hostID)
                    AccountingLinkMain.parsedData.Item("TYPES").RemoveKey(hostID)
                    AccountingLinkMain.parsedData.Item("USERNAMES").RemoveKey(hostID)
                    AccountingLinkMain.parsedData.Item("PASSWORDS").RemoveKey(hostID)
                    AccountingLinkMain.parser.SaveFile(AccountingLinkMain.settingsPath & "\" & AccountingLinkMain.settingsFileName, AccountingLinkMain.parsedData)
                End If
                loadHosts()
            ElseIf e.ColumnIndex = 6 Then
                MsgBox("Unable to Remove this Host.")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the main form's host dropdown and hides this form, so the same instance and grid
    ''' can be shown again. isMultiHost is set to True when there is more than one host, and this
    ''' handler never sets it back to False.
    ''' </summary>
    Private Sub btn_cancel_Click(sender As Object, e As EventArgs) Handles btn_cancel.Click
        AccountingLinkMain.Activate()
        AccountingLinkMain.BringToFront()

        common.fillMultiHostDropdown()
        Dim multiHostList As New ArrayList
        multiHostList = getHostIDs()
        If multiHostList.Count > 1 Then
            AccountingLinkMain.isMultiHost = True
        End If
        Me.Hide()
    End Sub
End Class
