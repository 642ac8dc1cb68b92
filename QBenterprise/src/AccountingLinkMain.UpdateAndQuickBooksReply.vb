Imports System.IO
Imports System.Management
Imports System.Net
Imports System.Net.Security
Imports System.Text
Imports System.Xml
Imports Microsoft.Win32
Imports System.Security.Cryptography.X509Certificates
Imports Interop.QBXMLRP2
Imports System.Threading
Imports Newtonsoft.Json
Imports System.Data
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Dynamic
Imports System.Linq
Imports Newtonsoft.Json.Linq

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the saved link settings from the current user's registry key into
    ''' talreVoConnectionInfo, the module fields and the form controls. It then deletes that key and
    ''' calls save_talrevoQBsettings(False) to store the values again. If the key is missing, regKey
    ''' is Nothing, so the first GetValue throws and the error is only logged. The function returns
    ''' True whether or not it failed.
    ''' </summary>
    Public Function loadRegistrySettings()
        Try
            regKey = Registry.CurrentUser.OpenSubKey("Software\TalreVo_QB_AL", False)
            ' CInt(Nothing) is 0, so a missing talreVo_Version value selects index 0 and the E_
            ' branch below.
            talreVoConnectionInfo.talreVoTypeIndex = CInt(regKey.GetValue("talreVo_Version"))
            cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
            ' Index 0 reads the E_-prefixed user, password and host values. Every other index
            ' reads the L_-prefixed set, so each setup type keeps its own credentials.
            If cb_talrevo_type.SelectedIndex = 0 Then
                talreVoConnectionInfo.username = CStr(regKey.GetValue("E_User_Id"))
                txt_talrevo_username.Text = talreVoConnectionInfo.username
                talreVoConnectionInfo.encPass = CStr(regKey.GetValue("E_Pass"))
                ' The password is stored encrypted. It is decrypted here so the textbox shows the
                ' plain text, while encPass keeps the stored form.
                talreVoConnectionInfo.password = Crypto.Decrypt(talreVoConnectionInfo.encPass, "ENCRYPTION_KEY_PLACEHOLDER")
                txt_talrevo_password.Text = talreVoConnectionInfo.password
                talreVoConnectionInfo.host = CStr(regKey.GetValue("E_Host_IP"))
                txt_talrevo_server.Text = talreVoConnectionInfo.host
            Else
                talreVoConnectionInfo.username = CStr(regKey.GetValue("L_User_Id"))
                txt_talrevo_username.Text = talreVoConnectionInfo.username
                talreVoConnectionInfo.encPass = CStr(regKey.GetValue("L_Pass"))
                talreVoConnectionInfo.password = Crypto.Decrypt(talreVoConnectionInfo.encPass, "ENCRYPTION_KEY_PLACEHOLDER")
                txt_talrevo_password.Text = talreVoConnectionInfo.password
                talreVoConnectionInfo.host = CStr(regKey.GetValue("L_Host_IP"))
                txt_talrevo_server.Text = talreVoConnectionInfo.host
            End If
            ' Each module flag is stored as the text "on". Any other value, including a missing
            ' one (CStr(Nothing) gives ""), leaves the box unchecked. For clients, suppliers,
            ' employees and invoices, the matching rb_vd_ option can only be picked while its
            ' checkbox is on.
            Clients = CStr(regKey.GetValue("Clients"))
            If Clients = "on" Then
                cb_clients.Checked = True
                rb_vd_clients.Enabled = True
            Else
                cb_clients.Checked = False
                rb_vd_clients.Enabled = False
            End If
            Suppliers = CStr(regKey.GetValue("Suppliers"))
            If Suppliers = "on" Then
                cb_suppliers.Checked = True
                rb_vd_suppliers.Enabled = True
            Else
                cb_suppliers.Checked = False
                rb_vd_suppliers.Enabled = False
            End If
            Employees = CStr(regKey.GetValue("Employees"))
            If Employees = "on" Then
                cb_employees.Checked = True
                rb_vd_employees.Enabled = True
            Else
                cb_employees.Checked = False
                rb_vd_employees.Enabled = False
            End If
            Invoices = CStr(regKey.GetValue("Invoices"))
            If Invoices = "on" Then
                cb_invoices.Checked = True
                rb_vd_invoices.Enabled = True
            Else
                cb_invoices.Checked = False
                rb_vd_invoices.Enabled = False
            End If
            ' Payments, supplier invoices, receipts and contractors only set a checkbox and have
            ' no rb_vd_ option. Receipts drives cb_con_inv.
            Payments = CStr(regKey.GetValue("Payments"))
            If Payments = "on" Then
                cb_payments.Checked = True
            Else
                cb_payments.Checked = False
            End If
            SupplierInv = CStr(regKey.GetValue("SupplierInv"))
            If SupplierInv = "on" Then
                cb_sup_inv.Checked = True
            Else
                cb_sup_inv.Checked = False
            End If
            Receipts = CStr(regKey.GetValue("Receipts"))
            If Receipts = "on" Then
                cb_con_inv.Checked = True
            Else
                cb_con_inv.Checked = False
            End If
            Contractors = CStr(regKey.GetValue("Contractors"))
            If Contractors = "on" Then
                cb_contractors.Checked = True
            Else
                cb_contractors.Checked = False
            End If
            ' combine_payments is kept as the raw stored text and no control is set from it here.
            combine_payments = CStr(regKey.GetValue("Combine_Pays"))
            Dim inviEntory As String
            inviEntory = CStr(regKey.GetValue("Inventory"))
            ' Unlike the module flags above, inventory is stored as "yes", not "on".
            If inviEntory = "yes" Then
                cb_inventory.Checked = True
            Else
                cb_inventory.Checked = False
            End If
            ' Registry key names are case-insensitive, so this removes the key just read. The
            ' settings then exist only in memory and on the form until save_talrevoQBsettings
            ' writes them. If the delete throws, the save and Close are skipped.
            Registry.CurrentUser.DeleteSubKeyTree("Software\talreVo_QB_AL")
            save_talrevoQBsettings(False)
            regKey.Close()
        Catch ex As Exception
            common.writeLogToTalreVo("", "Error", "Error reading saved settings from the Registry: " + ex.Message, AppLogEnum.Error_Result, "")
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Asks the update server whether a newer build exists by posting the current type and
    ''' revisions. It returns True only when the reply holds "&lt;Status&gt;Update" and the user
    ''' answers Yes. As a side effect it fills LargeRevision_toupgrade and SmallRevision_toupgrade,
    ''' which Auto_Update reads. Network or parse errors are logged and give False.
    ''' </summary>
    Public Function autoupdate_required()
        Try
            ' ServicePointManager is process-wide, so ValidateCertificate decides certificate
            ' checks for every later HTTPS request in this program, including the download in
            ' Auto_Update.
            ServicePointManager.ServerCertificateValidationCallback = New RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
            Dim memStream = New MemoryStream()
            Dim writer As XmlWriter = XmlWriter.Create(memStream)
            writer.WriteStartElement("Tasks")
            writer.WriteStartElement("CheckVersion")
            writer.WriteElementString("Type", accountingLinkType)
            writer.WriteElementString("LargeRevision", LargeRevision)
            writer.WriteElementString("SmallRevision", SmallRevision)
            writer.WriteEndElement()
            writer.WriteEndElement()
            writer.Close()
            ' XmlWriter over a stream writes UTF-8 with a three-byte byte-order mark. Decoding as
            ' ASCII turns each of those bytes into "?", and the Replace below strips the resulting
            ' "???" before posting.
            Dim _Result As String = Encoding.ASCII.GetString(memStream.ToArray())
            Dim URL As String = "https://updates.example/update/accountsUpdatev11.php"
            Dim xmlToWrite As String = _Result.Replace("???", "")
            Dim Request As HttpWebRequest = WebRequest.Create(URL)
            Dim data = xmlToWrite
            ' Every character is ASCII after the strip, so data.Length matches bytes.Length and
            ' can serve as ContentLength.
            Dim bytes() As Byte = Encoding.ASCII.GetBytes(data)
            ' The timeout is in milliseconds: 110000 is 110 seconds for the request to complete.
            Request.Timeout = 110000
            ' The proxy comes from the form fields. With no port, the host text is used as a proxy
            ' address and local addresses bypass it. Credentials are attached only when both the
            ' username and password boxes are non-empty.
            If cb_proxy.Checked Then
                Dim proxy As WebProxy
                If txt_proxyport.Text <> "" Then
                    proxy = New WebProxy(txt_proxy.Text, CInt(txt_proxyport.Text))
                Else
                    proxy = New WebProxy(txt_proxy.Text, True)
                End If
                If txt_proxyUN.Text <> "" And txt_proxyPass.Text <> "" Then
                    proxy.Credentials = New NetworkCredential(txt_proxyUN.Text, txt_proxyPass.Text)
                End If
                Request.Proxy = proxy
            End If
            Request.Method = "POST"
            Request.ContentType = "text/xml"
            Request.ContentLength = data.Length
            Dim requestStream As Stream = Request.GetRequestStream()
            requestStream.Write(bytes, 0, bytes.Length)
            requestStream.Close()
            Dim response As WebResponse = Request.GetResponse()
            Dim reader As New StreamReader(response.GetResponseStream(), Encoding.ASCII)
            Dim result As String = reader.ReadToEnd()
            reader.Close()
            response.Close()
            ' Drops anything before the first "<". A reply with no "<" makes IndexOf return -1,
            ' Substring throws, and the catch makes the function return False.
            result = result.Substring(result.IndexOf("<"))
            ' InStr returns the 1-based position or 0, so any match counts as True. "Ok" means the
            ' current build is current. A status that is neither "Ok" nor "Update" falls through
            ' to the final Return False.
            If InStr(result, "<Status>Ok") Then
                Return False
            Else
                If InStr(result, "<Status>Update") Then
                    Dim xml As New XmlDocument()
                    xml.LoadXml(result)
                    Dim nodes As XmlNodeList = xml.GetElementsByTagName("CheckVersion")
                    ' If several CheckVersion nodes are present, the last one with a revision
                    ' element wins. A missing element leaves that field as it was before.
                    For i As Integer = 0 To nodes.Count - 1
                        If Not nodes(i).SelectSingleNode("./LargeRevision") Is Nothing Then LargeRevision_toupgrade = nodes(i).SelectSingleNode("./LargeRevision").InnerText
                        If Not nodes(i).SelectSingleNode("./SmallRevision") Is Nothing Then SmallRevision_toupgrade = nodes(i).SelectSingleNode("./SmallRevision").InnerText
                    Next
                    ' Brings the form to the front so the Yes/No prompt is not hidden behind other
                    ' windows.
                    Me.Activate()
                    Me.BringToFront()
                    If MessageBox.Show("An update to version " & LargeRevision_toupgrade & "." & SmallRevision_toupgrade & " is available." & vbCrLf & "Do you wish to upgrade?", "A new update is Available", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) = DialogResult.Yes Then
                        Return True
                    Else
                        Return False
                    End If
                End If
            End If
        Catch ex As Exception
            txttoadd = "Error communicating with talreVo Servers : " + vbCrLf + ex.Message + vbCrLf + "Make sure you are connected to the Internet."
            common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Acts only on the revisions left by autoupdate_required, and only when the offered version is
    ''' newer. For example, running 5.3 with 5.4 offered proceeds, while 5.3 offered again does
    ''' nothing. Buttons stay disabled on success because the program exits; only a failed download
    ''' re-enables them.
    ''' </summary>
    Private Sub Auto_Update()
        If Not Trim(LargeRevision_toupgrade) = "" And Not Trim(SmallRevision_toupgrade) = "" Then
            If (LargeRevision_toupgrade > LargeRevision Or (LargeRevision_toupgrade = LargeRevision And SmallRevision_toupgrade > SmallRevision)) Then
                common.disable_buttons()
                Try
                    ' Renaming the running executable frees the QBenterprise.exe name for the
                    ' download, and any older .old copy is removed first so the move has a free
                    ' target. A failure here is only a warning, and the download still runs.
                    If File.Exists(path + "\QBenterprise.old") Then
                        File.Delete(path + "\QBenterprise.old")
                    End If
                    If File.Exists(path + "\QBenterprise.exe") Then
                        File.Move(path + "\QBenterprise.exe", path + "\QBenterprise.old")
                    End If
                Catch ex As Exception
                    txttoadd = "Warning: Problem trying to remove old enterprise files: " + ex.Message + vbCrLf
                    common.writeLogToTalreVo("", "Warning", txttoadd, AppLogEnum.App_Warning_result, "")
                End Try

                Try
                    Dim whereAreWe = common.path
                    ' The download path is built from the type and target revisions, e.g.
                    ' type/5/4/QBenterprise.exe. The request uses the same process-wide
                    ' certificate callback set in autoupdate_required.
                    Using Response As System.Net.HttpWebResponse = CType(System.Net.HttpWebRequest.Create("https://updates.example/update/" + accountingLinkType + "/" + LargeRevision_toupgrade + "/" + SmallRevision_toupgrade + "/QBenterprise.exe").GetResponse, Net.HttpWebResponse)
                        Using Stream As Stream = Response.GetResponseStream
                            ' A VB array bound is its upper index, so this buffer holds 2,000,001
                            ' bytes. When it fills, ReDim Preserve to Length*2 grows it to
                            ' 4,000,003, and ToBeRead becomes the free space left. Reading stops
                            ' when Read returns 0.
                            Dim ByteBuffer(2000000) As Byte
                            Dim BytesRead As Integer
                            Dim ToBeRead As Integer = ByteBuffer.Length
                            While ToBeRead > 0
                                Dim Read As Integer = Stream.Read(ByteBuffer, BytesRead, ToBeRead)
                                If Read = 0 Then Exit While
                                BytesRead += Read
                                ToBeRead -= Read
                                If ToBeRead = 0 Then
                                    ReDim Preserve ByteBuffer(ByteBuffer.Length * 2)
                                    ToBeRead = ByteBuffer.Length - BytesRead
                                End If
                            End While
                            ' Save new exe to disk
                            Using FileStream As New FileStream(whereAreWe & "\QBenterprise.exe", FileMode.OpenOrCreate, FileAccess.Write)
                                ' Only the BytesRead bytes received are written; the unused tail
                                ' of the grown buffer is not.
                                FileStream.Write(ByteBuffer, 0, BytesRead)
                                Stream.Close()
                                FileStream.Close()
                            End Using
                        End Using
                    End Using
                    Me.Activate()
                    Me.BringToFront()
                    MsgBox("The Accounting link has been updated." + vbCrLf + vbCrLf + "Press OK to restart the Accounting Link.", MsgBoxStyle.OkOnly, "Update Successful")
                    ' Run new apps once this one has ended: a copy started while this single-instance
                    ' program runs hands over to it and ends.
                    AddHandler Application.ApplicationExit, Sub() Process.Start(IO.Path.Combine(whereAreWe, "QBenterprise.exe"))
                    ' quit
                    doClose = True
                    ' Exiting raises ApplicationExit, and the handler added above then launches
                    ' the downloaded QBenterprise.exe from whereAreWe.
                    Application.Exit()
                Catch ex As Exception
                    ' On a failed download or save, the error is logged and the buttons are
                    ' re-enabled so the user can continue with the current build.
                    txttoadd = "Error updating to latest version: " + ex.Message + vbCrLf
                    common.writeLogToTalreVo("", "Error", txttoadd, AppLogEnum.Error_Result, "")
                    common.enable_buttons()
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Deletes three leftover files from program_files if present. The first failure shows and logs
    ''' its message and skips the remaining deletions. Returns True in every case.
    ''' </summary>
    Public Function clean_program_files()
        Try
            If File.Exists(program_files & "\burgercranker.ini") Then
                File.Delete(program_files & "\burgercranker.ini")
            End If
            If File.Exists(program_files & "\multicompany.ini") Then
                File.Delete(program_files & "\multicompany.ini")
            End If
            If File.Exists(program_files & "\talrevo.ico") Then
                File.Delete(program_files & "\talrevo.ico")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            common.writeLogToTalreVo("", "Error", "Error Removing Old Program Files: " + ex.Message, AppLogEnum.Error_Result, "")
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Removes the QBenterprise.old and links.ini files from program_files. Errors are shown and
    ''' logged, and the function still returns True.
    ''' </summary>
    Public Function clean_old_files()
        Try
            If File.Exists(program_files & "\QBenterprise.old") Then
                File.Delete(program_files & "\QBenterprise.old")
            End If
            If File.Exists(program_files & "\links.ini") Then
                File.Delete(program_files & "\links.ini")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            common.writeLogToTalreVo("", "Error", "Error Removing Old Enterpise Files: " + ex.Message, AppLogEnum.Error_Result, "")
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Keeps a single backup: the previous .old is deleted first, because File.Move throws when the
    ''' target exists, then the .ini is renamed. Afterwards no burgercranker.ini remains under path.
    ''' </summary>
    Public Function rename_ini_old()
        Try
            If File.Exists(path + "\burgercranker.old") Then
                File.Delete(path + "\burgercranker.old")
            End If
            If File.Exists(path + "\burgercranker.ini") Then
                File.Move(path + "\burgercranker.ini", path + "\burgercranker.old")
            End If
        Catch ex As Exception
            MsgBox("Error renaming old Settings File: " + ex.Message + " - Please contact Support")
            common.writeLogToTalreVo("", "Error", "Error renaming old Settings File: " + ex.Message + " - Please contact Support", AppLogEnum.Error_Result, "")
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Same rotation for multicompany.ini. Here a failure is only shown in a message box, not
    ''' logged.
    ''' </summary>
    Public Function rename_multicompany_old()
        Try
            If File.Exists(path + "\multicompany.old") Then
                File.Delete(path + "\multicompany.old")
            End If
            If File.Exists(path + "\multicompany.ini") Then
                File.Move(path + "\multicompany.ini", path + "\multicompany.old")
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Finds the first element named tag in a QuickBooks response and copies its statusCode,
    ''' statusSeverity and statusMessage attributes. isError is False only when the message contains
    ''' "Status OK". Invalid XML, a missing tag or a missing attribute ends the copy early, so the
    ''' result keeps only the fields read before that point.
    ''' </summary>
    Public Function getQBError(tag As String, response As String) As QBErrorInfo
        Dim qbError As New QBErrorInfo
        Try
            Dim xDoc As New XmlDocument()
            xDoc.LoadXml(response)
            Dim attributes As XmlAttributeCollection = xDoc.GetElementsByTagName(tag).Item(0).Attributes
            qbError.statusCode = attributes.GetNamedItem("statusCode").Value
            qbError.statusSeverity = attributes.GetNamedItem("statusSeverity").Value
            qbError.statusMessage = attributes.GetNamedItem("statusMessage").Value
            If qbError.statusMessage.Contains("Status OK") Then
                qbError.isError = False
            Else
                qbError.isError = True
            End If
        Catch ex As Exception
            'ignore - maybe nothing found on QB
        End Try
        Return qbError
    End Function
    ''' <summary>
    ''' Makes one full QBXML round trip per call: open the connection, begin the session, process,
    ''' end the session, close. Unattended and personal-data preferences are set before opening.
    ''' isInitial uses OpenConnection2 with a local desktop connection type. On failure it returns
    ''' "".
    ''' </summary>
    Public Function getQBReply(thisXML As String, Optional isInitial As Boolean = False)
        Dim aReply As String = ""
        Dim ticket As String = ""
        Dim requestProcessor As New RequestProcessor2()
        Try
            requestProcessor.AuthPreferences.PutUnattendedModePref(QBXMLRPUnattendedModePrefType.umpRequired)
            requestProcessor.AuthPreferences.PutPersonalDataPref(QBXMLRPPersonalDataPrefType.pdpRequired)
            If isInitial Then
                requestProcessor.OpenConnection2("", "talreVo Accounting Link", QBXMLRPConnectionType.ctLocalQBD)
            Else
                requestProcessor.OpenConnection("", "talreVo Accounting Link")
            End If
            ' The data-file textbox path is used when filled; otherwise the text in hold_qb_ticket
            ' is passed as the company file. qbFileOpenDoNotCare accepts whichever open mode the
            ' file is already in.
            If Not txt_location_of_data_file.Text = "" Then
                ticket = requestProcessor.BeginSession(txt_location_of_data_file.Text, QBFileMode.qbFileOpenDoNotCare)
            Else
                ticket = requestProcessor.BeginSession(hold_qb_ticket.Text, QBFileMode.qbFileOpenDoNotCare)
            End If

            aReply = requestProcessor.ProcessRequest(ticket, thisXML)
            requestProcessor.EndSession(ticket)
            requestProcessor.CloseConnection()
        Catch ex As Exception
            common.writeLogToTalreVo("", "Error", "Error getting Response from QuickBooks. " + ex.Message, AppLogEnum.Error_Result, "")
            Me.Activate()
            Me.BringToFront()
            ' Cleanup runs in its own Try because the session or connection may never have opened.
            ' For example, ticket is still "" if BeginSession failed, and those errors are
            ' dropped.
            Try
                requestProcessor.EndSession(ticket)
                requestProcessor.CloseConnection()
            Catch
            End Try
            ' An unsupported QBXML version error is still logged above but shows no message box.
            If Not ex.Message.Contains("The version of QBXML that was requested is not supported or is unknown") Then
                MessageBox.Show(ex.Message, "Error Communicating with QuickBooks", MessageBoxButtons.OK)
            End If
        End Try
        Return aReply
    End Function

    Public Sub runQBFileFindWizard()
    End Sub
    ''' <summary>
    ''' Runs first-time setup. The version dialog's index is copied only when the dialog returns OK.
    ''' The user is then prompted for the host or ID, username and password. Cancelled input boxes
    ''' return "" and are saved as-is, together with RUNONCE=false, through
    ''' save_talrevoQBsettings(True).
    ''' </summary>
    Public Function run_setup_wizard()
        Me.Activate()
        Me.BringToFront()
        If My.Forms.Dialogboxform.ShowDialog = DialogResult.OK Then
            talreVoConnectionInfo.talreVoTypeIndex = My.Forms.Dialogboxform.cb_initial_talrevo_version.SelectedIndex
            cb_talrevo_type.SelectedIndex = talreVoConnectionInfo.talreVoTypeIndex
        End If
        If talreVoConnectionInfo.talreVoTypeIndex = 0 Then
            'User selected talreVo 10
            Dim newhost As String = InputBox("Enter the hostname or IP address for your talreVo Installation:", "Enter the hostname or IP address")
            newhost = newhost.Replace("http://", "")
            newhost = newhost.Replace("https://", "")
            Dim m As Integer = newhost.IndexOf("/")
            If m >= 0 Then
                'found a / in the address - talreVo10 does not append paths so this was probably added in error
                Dim tail As String = newhost.Substring(m)
                newhost = newhost.Replace(tail, "")
            End If
            txt_talrevo_server.Text = newhost
            talreVoConnectionInfo.host = newhost
        Else
            ' Indexes below 4 ask for a lite ID; 4 and above ask for a Streamline admin ID. Either
            ' value is stored as the host.
            If cb_talrevo_type.SelectedIndex < 4 Then
                Dim newdomain As String = InputBox("Enter your talreVo lite ID:", "Enter your talreVo lite ID")
                talreVoConnectionInfo.host = newdomain
                txt_talrevo_server.Text = talreVoConnectionInfo.host
            Else
                Dim newdomain As String = InputBox("Enter your talreVo Streamline Admin ID:", "Enter your siomPRO Streamline Admin ID")
                talreVoConnectionInfo.host = newdomain
                txt_talrevo_server.Text = talreVoConnectionInfo.host
            End If
        End If
        Me.Activate()
        Me.BringToFront()
        Dim usern As String = InputBox("Please enter your talreVo username (The username you use to log into talreVo):", "Please enter your talreVo username")
        txt_talrevo_username.Text = usern
        Me.Activate()
        Me.BringToFront()
        ' This title must match the FindWindow lookup in WndProc, which masks the input box's text
        ' with asterisks.
        Dim pass As String = InputBox("Please enter your talreVo password (The Password you use to log into talreVo):", "Please enter your talreVo password")
        txt_talrevo_password.Text = pass
        'set this to false to avoid running setup wizard every time someone opens the window
        common.iniSave("VERSION", "RUNONCE", "false")
        save_talrevoQBsettings(True)
        Return True
    End Function
    Public Function check_dependant_files()
        Return True
    End Function
    Public Function errors(ByVal message As String, ByVal xml As String)
        Return ""
    End Function


    ''' <summary>
    ''' Sends EM_SETPASSWORDCHAR to the first child window of the stored handle so typed characters
    ''' display as asteriskKeyCode. The three variants differ only in which handle field they use.
    ''' </summary>
    Public Sub setPassword()
        SendMessage(GetWindow(windowHandle, GW_CHILD), EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub
    Public Sub setPassword2()
        SendMessage(GetWindow(windowHandle2, GW_CHILD), EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub
    Public Sub setPassword3()
        SendMessage(GetWindow(windowHandle3, GW_CHILD), EM_SETPASSWORDCHAR, asteriskKeyCode, 0)
    End Sub


    ''' <summary>
    ''' After normal processing, a Result of 1 triggers a lookup of the talreVo and proxy password
    ''' input boxes by window title. Each handle found is masked once and reset to 0, so later
    ''' messages do not resend the mask. Exceptions are swallowed so message handling keeps running.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As Message)
        Try
            MyBase.WndProc(m)
            If m.Result.ToInt32() = 1 Then
                windowHandle = FindWindow(Nothing, "Please enter your talreVo password")
                windowHandle3 = FindWindow(Nothing, "Please enter your proxy password")
            End If
            If windowHandle > 0 Then
                setPassword()
                windowHandle = 0
            End If
            If windowHandle2 > 0 Then
                setPassword2()
                windowHandle2 = 0
            End If
            If windowHandle3 > 0 Then
                setPassword3()
                windowHandle3 = 0
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
