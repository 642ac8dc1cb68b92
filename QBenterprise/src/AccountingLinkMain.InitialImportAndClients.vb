' Imports QuickBooks customers, suppliers and employees into the remote service in one run, and
' exports ticked client rows from the grid back into QuickBooks. Initial_Import asks the user to
' confirm and starts an elapsed-time ticker. The ticker is a BackgroundWorker that only waits to
' be cancelled, plus thisTimer, which reads thisStopwatch. For each ticked record kind, it checks
' remotely whether records already exist, fetches the QuickBooks list and posts each record.
' post_clients walks dgv_view_data and sends each client row as CustomerAdd or CustomerMod qbXML,
' then flags the record remotely unless test mode is on. Shared fields such as txttoadd,
' import_string, debug, lockdown, doClose and stopme connect these routines to other members of
' the partial class.
Imports System.Management
Imports System.IO
Imports System.IO.Compression
Imports INIFileParser
Imports Newtonsoft.Json
Imports System.ComponentModel

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

#Region "MainForm"

    ''' <summary>
    ''' Handler for the initial import button. When the company combo is enabled, a company must be
    ''' chosen; otherwise the handler returns before the ticker or any import starts.
    ''' </summary>
    Private Sub Initial_Import(sender As Object, e As EventArgs) Handles btn_initial_import.Click
        'Make sure the user has selected their talreVo compnay
        If cb_talrevo_company.Enabled Then
            If cb_talrevo_company.Text = "" Then
                MsgBox("Please select a talreVo company from the Main tab before doing an initial import")
                Exit Sub
            End If
        End If

        ' Collects the ticked record kinds for the warning text only. For example, Clients and
        ' Employees ticked gives "Clients or Employees".
        Dim o_selected As New ArrayList
        Dim output_selected As String = ""

        If cb_clients.Checked Then o_selected.Add("Clients")
        If cb_suppliers.Checked Then o_selected.Add("Suppliers")
        If cb_employees.Checked Then o_selected.Add("Employees")
        output_selected = String.Join(" or ", o_selected.ToArray())

        'Warn the user that what they are doing will have an effect on talreVo
        Dim warning_messages As String = ""
        ' The warning is built piece by piece. The "only run if you have no" line appears only
        ' when neither matching nor skipping the check is ticked, because skipping forces each
        ' existence check below to "no".
        warning_messages = "Please read the following carefully before proceeding." & vbNewLine & vbNewLine & "If used incorrectly, this process could cause duplication of records in talreVo." & vbNewLine & vbNewLine & "This Process Will:"
        warning_messages &= vbNewLine & " - Copy all Active Cards from QuickBooks into talreVo."
        If cb_dosimPROMatch.Checked Then
            warning_messages &= vbNewLine & "   - Query talreVo for each QuickBooks record to see if there is a record that matches by name.  Warning: This will severaly impact the time that it will take for this process to run"
        End If
        If Not cb_dosimPROMatch.Checked And Not cb_skipRecordsCheck.Checked Then
            warning_messages &= vbNewLine & vbNewLine & "Warning: This process will only run if you have no " & output_selected & " in talreVo."
        End If
        If cb_skipRecordsCheck.Checked Then
            warning_messages &= vbNewLine & vbNewLine & "Warning: This process will run even if you have existing " & output_selected & " in talreVo."
        End If
        warning_messages &= vbNewLine & vbNewLine & "Do you wish to continue?"

        'Start a 'time elapsed' ticker
        totalTimeUpdateBGWorker = New BackgroundWorker
        ' A new worker is created on every click. Its Completed handler stops and resets thisTimer
        ' and thisStopwatch, so the elapsed display ends when CancelAsync is called near the end
        ' of this handler.
        AddHandler totalTimeUpdateBGWorker.DoWork, AddressOf Me.totalTimeUpdateBGWorker_DoWork

        AddHandler totalTimeUpdateBGWorker.RunWorkerCompleted, AddressOf Me.totalTimeUpdateBGWorker_Completed
        AddHandler thisTimer.Tick, AddressOf thisTimer_Tick

        ' Cancellation support must be enabled before RunWorkerAsync; without it, the later
        ' CancelAsync call would throw InvalidOperationException.
        totalTimeUpdateBGWorker.WorkerSupportsCancellation = True

        ' The ticker is already running while the confirmation dialog below is open.
        thisTimer.Start()
        thisStopwatch.Start()
        totalTimeUpdateBGWorker.RunWorkerAsync()


        Dim response As DialogResult = MessageBox.Show(warning_messages, "Initial Import Warning", MessageBoxButtons.YesNo, MessageBoxIcon.Error)

        ' With YesNo buttons, the only result other than No is Yes, so this block runs when the
        ' user confirms.
        If response <> Windows.Forms.DialogResult.No Then

            ' Clears the summary text and the on-screen progress log so that each run reports only
            ' its own records.
            import_string = ""

            initial_import_progress.Clear()
            lbl_estimatedTime.Text = ""

            ' The log file name uses the selected company with spaces turned into underscores, so
            ' "North Branch" ends in "_North_Branch.txt". Without companies, a single unsuffixed
            ' file is used. Deleting it first gives each run a fresh log, with the same name shown
            ' in the closing message.
            If cb_talrevo_company.Items.Count > 0 Then
                Dim number As Integer = cb_talrevo_company.SelectedIndex
                Dim company As String = cb_talrevo_company.Items(number).ToString
                If System.IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\talreVo_to_MYOB_importlog_" & company.Replace(" ", "_") & ".txt") = True Then
                    System.IO.File.Delete(My.Computer.FileSystem.SpecialDirectories.Desktop & "\talreVo_to_MYOB_importlog_" & company.Replace(" ", "_") & ".txt")
                End If
            Else
                If System.IO.File.Exists(My.Computer.FileSystem.SpecialDirectories.Desktop & "\talreVo_to_MYOB_importlog.txt") = True Then
                    System.IO.File.Delete(My.Computer.FileSystem.SpecialDirectories.Desktop & "\talreVo_to_MYOB_importlog.txt")
                End If
            End If



            If response = Windows.Forms.DialogResult.Yes Then
                panel_import.Visible = True
                ' DoEvents lets the import panel paint before the long work below, which runs on
                ' the UI thread.
                Application.DoEvents()

                'Check of bigger arraylists
                Dim InsertClientstoQB As Boolean = False
                Dim insertSupplierstoQB As Boolean = False
                Dim insertEmployeestoQB As Boolean = False

                'Arraylists to store payload
                Dim payloadClients As New List(Of NewCardInfo)
                Dim payloadSuppliers As New List(Of NewCardInfo)
                Dim payloadEmployees As New List(Of NewCardInfo)

                'Counters
                Dim payload_clients_counter As Integer = 0
                Dim payload_suppliers_counter As Integer = 0
                Dim payload_employees_counter As Integer = 0

                'Import files 
                Dim ImportClientsList As IList(Of AccRecResult) = New List(Of AccRecResult)
                Dim ImportSuppliersList As IList(Of AccPayResult) = New List(Of AccPayResult)
                Dim ImportEmployeesList As IList(Of EmployeeResult) = New List(Of EmployeeResult)

                'Timer
                Dim sw As New Stopwatch
                Dim outputFlag As Boolean = True

                ' V11 with test mode appends /testing/api/, V11 without it appends /api/, and
                ' otherwise /staff/interface/ is used. Every form then ends with ?input=json.
                Dim url As String = "https://" & talreVoConnectionInfo.host
                If V11 Then
                    If cb_testmode.Checked Then
                        url = url.ToString & "/testing/api/"
                    Else
                        url = url.ToString & "/api/"
                    End If
                Else
                    url = url.ToString & "/staff/interface/"
                End If
                url &= "?input=json"

                'Populate QB Terms / currency
                getQBTerms()
                If cb_multiple_currencies.Checked = True And QBHostInfo.SupportsMultiCurrency Then
                    getQBCurrencies()
                End If

                ' cb_skipRecordsCheck forces "no". Otherwise common.client_exist decides. Only
                ' "no" fetches the QuickBooks customers; "yes" or "unknown" shows a message and
                ' leaves the list empty, and any other string skips the kind without a message.
                If cb_clients.Checked Then
                    Dim cCheck As String = ""
                    If cb_skipRecordsCheck.Checked Then
                        cCheck = "no"
                    Else
                        cCheck = common.client_exist()
                    End If
                    If cCheck = "no" Then
                        ' txttoadd is a shared field that holds a heading here and is later
                        ' overwritten with error text.
                        txttoadd = "Initial Import of Customers" & vbCrLf
                        ImportClientsList = getQBClients()
                        If outputFlag = True Then
                            InsertClientstoQB = True
                        End If
                    ElseIf cCheck = "yes" Then
                        MsgBox("Clients already exist in talreVo. Client import will terminate.", , "Client import")
                    ElseIf cCheck = "unknown" Then
                        MsgBox("Can't determine if clients already exist in talreVo. Client import will terminate.", , "Client import")
                    End If
                End If

                ' Suppliers follow the same three-way check as clients, with common.supplier_exist
                ' deciding unless the check is skipped.
                If cb_suppliers.Checked Then
                    Dim sCheck As String = ""
                    If cb_skipRecordsCheck.Checked Then
                        sCheck = "no"
                    Else
                        sCheck = common.supplier_exist()
                    End If
                    If sCheck = "no" Then
                        outputFlag = True
                        txttoadd = "Initial Import of Suppliers" & vbCrLf
                        ImportSuppliersList = getQBSuppliers()
                        If outputFlag = True Then
                            insertSupplierstoQB = True
                        End If
                    ElseIf sCheck = "yes" Then
                        MsgBox("Suppliers already exist in talreVo. Supplier import will terminate.", , "Supplier import")
                    ElseIf sCheck = "unknown" Then
                        MsgBox("Can't determine if suppliers already exist in talreVo. Supplier import will terminate.", , "Supplier import")
                    End If
                End If

                ' Employees follow the same three-way check, with common.employee_exist deciding
                ' unless the check is skipped.
                If cb_employees.Checked Then
                    Dim eCheck As String = ""
                    If cb_skipRecordsCheck.Checked Then
                        eCheck = "no"
                    Else
                        eCheck = common.employee_exist()
                    End If
                    If eCheck = "no" Then
                        outputFlag = True
                        txttoadd = "Initial Import of Employees" & vbCrLf
                        ImportEmployeesList = getQBEmployees()
                        If outputFlag = True Then
                            insertEmployeestoQB = True
                        End If
                    ElseIf eCheck = "yes" Then
                        MsgBox("Employees already exist in talreVo. Employee import will terminate.", , "Employee import")
                    ElseIf eCheck = "unknown" Then
                        MsgBox("Can't determine if Employees already exist in talreVo. Employee import will terminate.", , "Employee import")
                    End If
                End If


                Dim output As String = ""

                ' The total counts only the lists that were fetched. When it is zero, every loop
                ' is empty, so the percentage division below never runs with a zero divisor.
                Dim totalImport As Integer = ImportClientsList.Count + ImportSuppliersList.Count + ImportEmployeesList.Count
                ProgressBar2.Maximum = totalImport
                ProgressBar2.Style = ProgressBarStyle.Blocks
                ProgressBar2.Value = 0
                ProgressBar2.Refresh()
                ' Calling Start on a Stopwatch that is already running has no effect, so the
                ' elapsed time still counts from the click.
                thisStopwatch.Start()

                sw.Start()
                If InsertClientstoQB = True Then
                    For Each item As AccRecResult In ImportClientsList
                        ' Resets the switch for every record, because a match on the previous
                        ' record sets it to False. Without this reset, one match would skip every
                        ' later client.
                        InsertClientstoQB = True
                        Try

                            ' The inner Try ignores a progress bar value past Maximum, so the
                            ' record is still processed.
                            Try
                                ProgressBar2.Value += 1
                            Catch ex As Exception

                            End Try

                            ' For example, record 3 of 8 gives 37.5, which Math.Round turns into
                            ' 38. The label reports this as step 1 of 2.
                            Dim percent As Integer = Math.Round((ProgressBar2.Value / totalImport) * 100)
                            lbl_estimatedTime.Text = "Percentage Complete: (Step 1 of 2): " & percent.ToString("d0") & "%"
                            lbl_import_status.Text = "Inserting Customer " & item.AccRecContactName & " into talreVo" & vbNewLine & vbNewLine &
                        "Record " & ProgressBar2.Value & " of " & totalImport
                            ' Refresh and DoEvents keep the labels current and the window
                            ' responsive, because the loop runs on the UI thread.
                            Me.Refresh()

                            Application.DoEvents()

                            ' When matching is ticked, a non-empty ID from searchClient means a
                            ' client with that name already exists remotely. The record is then
                            ' skipped and logged as a warning: with a CLI prefix in the remote
                            ' log, and without it on screen.
                            If cb_dosimPROMatch.Checked Then
                                output = searchClient(item)
                                If Not String.IsNullOrEmpty(output) Then
                                    InsertClientstoQB = False
                                    common.writeLogToTalreVo(item.AccRecContactName, "Initial Import", "Skipping: Client found in talreVo (ID: CLI" & output & ")", AppLogEnum.Warning_Result, "")
                                    initial_import_progress.AppendText("Skipping: Client '" & item.AccRecContactName & "' found in talreVo (ID: " & output & ")" & vbNewLine)
                                End If
                            End If


                            If InsertClientstoQB = True Then
                                ' The record is posted to url together with the running clients
                                ' counter.
                                output = doClientImportIntosimPRO(item, url, payload_clients_counter)
                            End If
                        Catch ex As Exception
                            txttoadd = ex.Message
                            common.writeLogToTalreVo(item.AccRecContactName, "QB Customer", txttoadd, AppLogEnum.Failed_Result, "")
                            initial_import_progress.AppendText(">> Customer: " & item.AccRecContactName & " - Failed <<" & vbNewLine)
                        End Try
                    Next

                End If

                If insertSupplierstoQB = True Then
                    For Each item As AccPayResult In ImportSuppliersList
                        ' Same per-record reset as for clients, so that one matched supplier does
                        ' not block the rest.
                        insertSupplierstoQB = True
                        Try
                            Try
                                ProgressBar2.Value += 1
                            Catch ex As Exception

                            End Try

                            Dim timeElapsed As TimeSpan = sw.Elapsed

                            Dim percent As Integer = Math.Round((ProgressBar2.Value / totalImport) * 100)
                            lbl_estimatedTime.Text = "Percentage Complete: (Step 1 of 2): " & percent.ToString("d0") & "%"
                            lbl_import_status.Text = "Inserting Supplier " & item.AccPayContactName & " into talreVo" & vbNewLine & vbNewLine &
                            "Record " & ProgressBar2.Value & " of " & totalImport
                            Me.Refresh()

                            Application.DoEvents()

                            ' Supplier matching uses searchSupplier, and the remote log gets a SUP
                            ' prefix on the matched ID.
                            If cb_dosimPROMatch.Checked Then
                                output = searchSupplier(item)
                                If Not String.IsNullOrEmpty(output) Then
                                    insertSupplierstoQB = False
                                    common.writeLogToTalreVo(item.AccPayContactName, "Initial Import", "Skipping: Supplier found in talreVo (ID: SUP" & output & ")", AppLogEnum.Warning_Result, "")
                                    initial_import_progress.AppendText("Skipping: Supplier '" & item.AccPayContactName & "' found in talreVo (ID: " & output & ")" & vbNewLine)
                                End If
                            End If

                            ' Unmatched suppliers are posted with their own counter, while the
                            ' progress bar shares the combined total.
                            If insertSupplierstoQB = True Then
                                output = doSupplierImportIntosimPRO(item, url, payload_suppliers_counter)
                            End If
                        Catch ex As Exception
                            txttoadd = ex.Message
                            common.writeLogToTalreVo(item.AccPayContactName, "QB Supplier", txttoadd, AppLogEnum.Failed_Result, "")
                            initial_import_progress.AppendText(">> Supplier: " & item.AccPayContactName & " - Failed <<" & vbNewLine)
                        End Try
                    Next
                End If


                If insertEmployeestoQB = True Then
                    For Each item As EmployeeResult In ImportEmployeesList
                        ' Same per-record reset as for clients, so that one matched employee does
                        ' not block the rest.
                        insertEmployeestoQB = True
                        Try
                            Try
                                ProgressBar2.Value += 1
                            Catch ex As Exception

                            End Try

                            Dim percent As Integer = Math.Round((ProgressBar2.Value / totalImport) * 100)
                            lbl_estimatedTime.Text = "Percentage Complete: (Step 1 of 2): " & percent.ToString("d0") & "%"

                            lbl_import_status.Text = "Inserting Employee '" & item.EmployeeName & "' into talreVo" & vbNewLine & vbNewLine &
                                       "Record " & ProgressBar2.Value & " of " & totalImport
                            Me.Refresh()
                            Application.DoEvents()

                            ' Employee matching uses searchEmployee, and the remote log gets an
                            ' EMP prefix on the matched ID.
                            If cb_dosimPROMatch.Checked Then
                                output = searchEmployee(item)
                                If Not String.IsNullOrEmpty(output) Then
                                    insertEmployeestoQB = False
                                    common.writeLogToTalreVo(item.EmployeeName, "Initial Import", "Skipping: Employee found in talreVo (ID: EMP" & output & ")", AppLogEnum.Warning_Result, "")
                                    initial_import_progress.AppendText("Skipping: Employee '" & item.EmployeeName & "' found in talreVo (ID: " & output & ")" & vbNewLine)
                                End If
                            End If

                            If insertEmployeestoQB = True Then
                                output = doEmployeeImportIntosimPRO(item, url, payload_employees_counter)
                            End If
                        Catch ex As Exception
                            ' Employee failures are logged under a different source name than
                            ' customers and suppliers, and processing carries on.
                            txttoadd = ex.Message
                            common.writeLogToTalreVo(item.EmployeeName, "QuickBooks Employee", txttoadd, AppLogEnum.Failed_Result, "")
                            initial_import_progress.AppendText(">> Employee: " & item.EmployeeName & " - Failed <<" & vbNewLine)
                        End Try
                    Next
                End If

                ' Stops and resets the local stopwatch so a later run starts from zero.
                sw.Stop()
                sw.Reset()

            End If
            ' Cleanup runs for any confirmed run, including one where every kind was rejected by
            ' its existence check.
            panel_import.Visible = False

            ' Cancelling makes the waiting worker finish, and its Completed handler stops the
            ' elapsed-time display.
            totalTimeUpdateBGWorker.CancelAsync()
            lbl_estimatedTime.Text = ""

            ' Both risky options are cleared after every run, so the next run must tick them again
            ' on purpose.
            cb_skipRecordsCheck.Checked = False
            cb_dosimPROMatch.Checked = False

            If cb_talrevo_company.Items.Count > 0 Then
                ' The closing message uses the same company-based file name as the deletion above,
                ' with import_string appended as the summary.
                MsgBox("Initial import finished." & vbNewLine & import_string & vbNewLine & "Import log 'talreVo_to_MYOB_importlog_" & cb_talrevo_company.Text.Replace(" ", "_") & ".txt' can be found on your desktop.")
            Else
                MsgBox("Initial import finished." & vbNewLine & import_string & vbNewLine & "Import log 'talreVo_to_MYOB_importlog.txt' can be found on your desktop.")
            End If

        End If
    End Sub

    ''' <summary>
    ''' The initial import's elapsed-time ticker: the worker waits until the import cancels it, while
    ''' thisTimer shows thisStopwatch in lbl_totalTime; both stop and reset when the worker completes.
    ''' </summary>
    Private Sub totalTimeUpdateBGWorker_DoWork(sender As Object, e As DoWorkEventArgs)
        ' Polls for cancellation every 100 ms. The worker has no other work, so it only marks how
        ' long the import is running.
        Do Until DirectCast(sender, BackgroundWorker).CancellationPending
            Threading.Thread.Sleep(100)
        Loop
        ' Marks the run as cancelled; the Completed handler ignores the result and only stops the
        ' timer and stopwatch.
        e.Cancel = True
    End Sub

    Private Sub totalTimeUpdateBGWorker_Completed(sender As Object, e As RunWorkerCompletedEventArgs)
        thisTimer.Stop()
        thisStopwatch.Stop()
        thisStopwatch.Reset()
    End Sub

    Private Sub thisTimer_Tick(sender As Object, e As EventArgs)
        ' The colons are escaped because TimeSpan custom formats need literal separators escaped.
        ' For example, 75 seconds shows as 00:01:15.
        lbl_totalTime.Text = "Time Elapsed: " & thisStopwatch.Elapsed.ToString("hh\:mm\:ss")
    End Sub

    ' Preventing control change
    Private Sub dataTab_Deselecting(sender As Object, e As TabControlCancelEventArgs) Handles DataTab.Deselecting
        ' While lockdown is set, the current tab cannot be left.
        If lockdown Then
            e.Cancel = True
        End If
    End Sub

    Private Sub ThisFormClosing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The form closes only when doClose is True; otherwise every close attempt is cancelled.
        If doClose = False Then
            e.Cancel = True
        End If
    End Sub

#End Region

#Region "Clients"

    ''' <summary>
    ''' Grid columns used here: 0 is the record type, 2 is the export tick, 3 is the never-export
    ''' flag, 5 is a name collection with Name, RecordNumber and isIndividual, and 7 is the
    ''' QBXMLClient to send.
    ''' </summary>
    Public Sub post_clients()

        ' Resets the error counter label that the Catch block increments and colours red.
        lbl_clients_error.Text = 0
        lbl_clients_error.BackColor = Color.White

        If debug Then common.write_debug("------------------------------")
        If debug Then common.write_debug("Exporting Clients")

        Dim counter As Integer = 0
        Dim export As Boolean = False

        For Each row As DataGridViewRow In dgv_view_data.Rows
            ' stopme is checked at the start of every row, so a stop request takes effect between
            ' records.
            If stopme Then
                Exit For
            End If

            Dim cb As dgvcbcell = row.Cells(2)
            Dim cb_never_export As dgvcbcell = row.Cells(3)
            Dim XMLString As String = ""
            Dim QBResponse As String = ""
            Dim clientName As String = ""
            Dim ContactName As String = ""
            Dim recordNumber As String = ""
            Dim isIndividual As String = ""

            Dim custom_names As New Specialized.NameValueCollection
            custom_names = CType(row.Cells(5).Value, Specialized.NameValueCollection)

            ' If column 5 holds no collection, the exception is swallowed and the names stay
            ' empty, so logging still works with blank identifiers.
            Try
                clientName = custom_names.Item("Name")
                recordNumber = custom_names.Item("RecordNumber")
                isIndividual = custom_names.Item("isIndividual")
            Catch ex As Exception

            End Try

            ' export is reset for every row, because only the branches below may set it, and a
            ' stale True would flag the wrong record.
            export = False

            Try
                ' See if this row is a client record
                If row.Cells(0).Value = "Client" Then

                    ' See if this client has the "Never Export" Flag set in QuickBooks
                    If CBool(cb_never_export.Value) = True Then
                        ' Never-export rows are counted and logged as skipped and are not sent to
                        ' QuickBooks. They are still flagged remotely below unless test mode is
                        ' on.
                        counter += 1
                        lbl_clients_loaded.Text = "Skipping " & counter.ToString & " of " & client_count.ToString

                        common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", "Skipping", AppLogEnum.Success_Result, "")
                        Application.DoEvents()
                        If debug Then
                            txttoadd = "Never Export"
                            common.write_debug(txttoadd)
                            common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", txttoadd, AppLogEnum.Default_result, "")
                        End If
                        If cb_testmode.Checked Then
                            If debug Then
                                txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", txttoadd, AppLogEnum.Default_result, "")
                            End If
                            export = False
                        Else
                            export = True

                        End If
                    Else
                        ' Only ticked client rows are sent to QuickBooks.
                        If CBool(cb.Value) = True Then
                            counter += 1
                            lbl_clients_loaded.Text = "Exporting " & counter.ToString & " of " & client_count.ToString
                            If debug Then
                                txttoadd = "Exporting Client " & clientName & " " & recordNumber
                                common.write_debug(txttoadd)
                                common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", txttoadd, AppLogEnum.Default_result, "")
                            End If
                            Application.DoEvents()

                            Dim client As QBXMLClient = CType(row.Cells(7).Value, QBXMLClient)

                            ' Send clients to QuickBooks
                            Dim client_exists As QBRecordInfo = getQBClient(clientName)
                            ' When QuickBooks already has this name, a CustomerMod is built with
                            ' its ListID and EditSequence, which qbXML needs to modify an existing
                            ' record. TermsRef is cleared so the terms are not sent with the
                            ' modification.
                            If client_exists.Exists Then
                                client.ListID = client_exists.ListID
                                client.EditSequence = client_exists.EditSequence
                                client.TermsRef = Nothing
                                XMLString = common.generateQBXML(Of QBXMLClient)(client, "CustomerMod")
                            Else
                                ' New customers get a CustomerAdd, with the company name passed
                                ' through common.correctXML.
                                client.CompanyName = common.correctXML(clientName)
                                XMLString = common.generateQBXML(Of QBXMLClient)(client, "CustomerAdd")
                            End If

                            QBResponse = getQBReply(XMLString, False)
                            ' The response element name must match the request type, so it is
                            ' chosen the same way as the request.
                            Dim qberr As QBErrorInfo = getQBError(If(client_exists.Exists, "CustomerModRs", "CustomerAddRs"), QBResponse)
                            ' A QuickBooks error is only logged. export is still set below, so the
                            ' record can be flagged remotely even when the QuickBooks write
                            ' failed.
                            If qberr.isError Then
                                common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", "Not Exported into QuickBooks : " & qberr.statusMessage, AppLogEnum.Failed_Result, "")
                            Else
                                common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", "Exported into QuickBooks", AppLogEnum.Success_Result, "")
                            End If

                            ' In test mode, export stays False, so records are sent to QuickBooks
                            ' but never flagged remotely.
                            If cb_testmode.Checked Then
                                If debug Then
                                    txttoadd = "TEST MODE - RECORD NOT FLAGGED"
                                    common.write_debug(txttoadd)
                                    common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", txttoadd, AppLogEnum.Default_result, "")
                                End If
                                export = False
                            Else
                                export = True
                            End If

                        End If

                    End If
                End If

                If export Then

                    Dim response As New Specialized.NameValueCollection
                    If V11 Then
                        ' For V11, the record number is passed through RegexObj.Replace with an
                        ' empty replacement before flagging. Older versions pass it unchanged to
                        ' v10Flag.
                        response = CType(Search_Data.v11Flag("Clients", RegexObj.Replace(recordNumber, "")), Specialized.NameValueCollection)
                    Else
                        response = CType(Search_Data.v10Flag("Client", recordNumber, Nothing), Specialized.NameValueCollection)
                    End If

                    ' Only a non-empty Warning is logged. The numeric result code passed to the
                    ' log depends on whether Flagged equals "1".
                    If response.Item("Warning") <> "" Then
                        common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", response.Item("Warning"), If(response.Item("Flagged") = "1", 6, 7), "")
                        If debug Then common.write_debug(clientName & " " & response.Item("Warning"))
                    End If

                End If

            Catch ex As Exception
                txttoadd = "Error Posting Client " & clientName & ": " & ex.Message
                common.writeLogToTalreVo(clientName & " - " & recordNumber, "Client", txttoadd, AppLogEnum.Failed_Result, "")
                ' Each failed row raises the error count, and the label turns red once the count
                ' reaches one.
                lbl_clients_error.Text += 1
                If debug Then common.write_debug("An Error occured: " & ex.Message)
                If lbl_clients_error.Text >= 1 Then
                    lbl_clients_error.BackColor = Color.Red
                Else
                    lbl_clients_error.BackColor = Color.White
                End If
            End Try
        Next

        ' Logged once after the loop, including when stopme ended it early.
        common.writeLogToTalreVo("", "Info", "Finished sending Clients at " & Now.ToString, AppLogEnum.App_Info_result, "")


        If debug Then common.write_debug("------------------------------")
    End Sub
#End Region

End Class
