Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Odbc
Imports System.Net.Mail
Imports System.Net
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml
Imports System.ComponentModel
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Management
Partial Public Class Common

    ''' <summary>
    ''' Fetches one kind of record (Clients, Suppliers, Contractors, Employees, Jobs, Invoices,
    ''' Payments, Supplier Invoices, Contractor Invoices or Inventory Journals) and hands it on,
    ''' either through the JSON command path when V11 is set or through the XML request path
    ''' otherwise. The return value depends on the path taken. It is the typed result list when
    ''' returnObject is set, the raw response text when multisearch is set and records came back, or
    ''' a record count on a normal run. It is False when an exception is caught, and also when the
    ''' XML path hits an empty collection or an error reply.
    ''' </summary>
    Public Function get_xml_from_talreVo(ByVal type As String, Optional ByVal searcher As String = "export", Optional ByVal search As Boolean = False, Optional ByVal datesearch As Boolean = False, Optional ByVal fromdate As String = "", Optional ByVal todate As String = "", Optional multisearch As Boolean = False, Optional returnObject As Boolean = False, Optional ByVal forceRetrieve As Boolean = False, Optional dependants As Boolean = False, Optional ByVal isMultiple As Boolean = False, Optional ByVal isRange As Boolean = False)

        ' The per-line counter for supplier invoices starts again at zero for every load of that
        ' type, so it does not carry totals over from an earlier call.
        If type = "Supplier Invoices" Then
            AccountingLinkMain.supplierInv_lines_count = 0
        End If


        ' Every Invoices load resets this counter, including each per-invoice call made by the
        ' Payments dependant loop below.
        If type = "Invoices" Then
            AccountingLinkMain.invoice_lines_count = 0
        End If
        ' xmldataerrors gathers the status text for this call. The XML path adds to it and copies
        ' it into txttoadd when the server reports an error type.
        Dim xmldataerrors As String = "Loading " & type & " from talreVo @ " & Now.ToString
        write_debug("  " & xmldataerrors)
        Try



            ' The callback is set on ServicePointManager, which is process-wide. It therefore
            ' governs certificate checks for every later HTTPS request in the application, not
            ' only this download.
            ServicePointManager.ServerCertificateValidationCallback = New System.Net.Security.RemoteCertificateValidationCallback(AddressOf ValidateCertificate)
            AccountingLinkMain.lbl_action.Text = "Loading " & type & " from talreVo"
            ' Pumps the message loop so the label change above repaints before the blocking
            ' network call starts.
            System.Windows.Forms.Application.DoEvents()


            ' V11 selects the JSON command path, which builds a command name and a list of
            ' key/value/type parameters. When V11 is false, the Else branch builds an XML request
            ' document instead.
            If AccountingLinkMain.V11 Then


                Dim extraListOfIDs As IList(Of ExtraList) = New List(Of ExtraList)
                ' commandX starts as the translated base name for the type, and each search mode
                ' appends a suffix. With a base B, a range gives B & "RetrieveList", one ID gives
                ' B & "Retrieve", a text or date search gives B & "Search", and the default gives
                ' B & "RetrieveExport".
                Dim commandX = AccountingLinkMain.v11TranslateCommands(type)
                ' A CompanyID entry with an empty value is always added first, so every command
                ' sent from this path carries that key ahead of any mode-specific parameters.
                Dim extraItem As New ExtraList With {
                                            .key = "CompanyID",
                                            .value = "",
                                            .type = "Integer"
                        }
                extraListOfIDs.Add(extraItem)
                ' Only the first true flag in the order isRange, isMultiple, search, datesearch
                ' decides the mode. When none is set, the call becomes a full export with no extra
                ' parameters.
                If isRange Then
                    Dim ids() As String = Nothing
                    ' A range arrives in searcher as "first-last". Parts after the second are
                    ' ignored, and a value with no dash gives a single element, so the range
                    ' branch then adds nothing.
                    ids = searcher.Split("-")
                    If ids.Length >= 2 Then
                        ' Each bound is converted implicitly from String to Integer. Non-numeric
                        ' text raises a conversion exception that the general Catch at the bottom
                        ' logs, and the call then returns False.
                        Dim firstID As Integer = ids(0)
                        Dim secondID As Integer = ids(1)
                        Dim theString As String = ""
                        ' Both ends are inclusive: "5-8" builds "5|6|7|8|". If the first number is
                        ' larger than the second, the loop never runs and theString stays empty.
                        For currentID = firstID To secondID
                            theString &= currentID & "|"
                        Next
                        ' With an empty ID string, no parameter and no suffix are added. In that
                        ' case the grid is left alone and commandX is sent with only its base
                        ' name.
                        If theString <> "" Then
                            ' Drops the trailing pipe left by the loop, so "5|6|7|8|" becomes
                            ' "5|6|7|8".
                            theString = theString.Substring(0, theString.Length - 1)
                            ' Dependant loads (dependants = True) add to whatever the grid already
                            ' shows. A top-level load clears the grid and resets its count first.
                            If dependants = False Then
                                AccountingLinkMain.dgv_view_data.Rows.Clear()
                                AccountingLinkMain.count_datagrid(True)
                            End If


                            ' These four types, or any type when forceRetrieve is set, are fetched
                            ' by ID list through a RetrieveList command with an Array parameter.
                            ' Every other type sends the IDs as the text of a Search command.
                            If type = "Invoices" Or type = "Jobs" Or type = "Inventory Journals" Or type = "Payments" Or forceRetrieve Then
                                extraItem = New ExtraList() With {
                                .key = AccountingLinkMain.v11TranslateCommands(type) & "IDs",
                                .value = theString,
                                .type = "Array"
                            }

                                commandX += "RetrieveList"
                                extraListOfIDs.Add(extraItem)


                            Else

                                extraItem = New ExtraList() With {
                                .key = "Search",
                                .value = theString,
                                .type = "String"
                            }
                                extraListOfIDs.Add(extraItem)
                                commandX += "Search"
                            End If

                        End If
                    End If
                ElseIf isMultiple Then
                    ' isMultiple passes searcher through unchanged, so the caller must already
                    ' supply it in the form the command expects (for example pipe-separated IDs).
                    ' No splitting or checking is done here.
                    If dependants = False Then
                        AccountingLinkMain.dgv_view_data.Rows.Clear()
                        AccountingLinkMain.count_datagrid(True)
                    End If


                    ' Same split as the range branch. ID-retrievable types get an Array parameter
                    ' keyed by base name plus "IDs", and all others get a Search string.
                    If type = "Invoices" Or type = "Jobs" Or type = "Inventory Journals" Or type = "Payments" Or forceRetrieve Then
                        extraItem = New ExtraList() With {
                        .key = AccountingLinkMain.v11TranslateCommands(type) & "IDs",
                        .value = searcher,
                        .type = "Array"
                    }
                        commandX += "RetrieveList"
                        extraListOfIDs.Add(extraItem)


                    Else

                        extraItem = New ExtraList() With {
                        .key = "Search",
                        .value = searcher,
                        .type = "String"
                    }
                        extraListOfIDs.Add(extraItem)
                        commandX += "Search"
                    End If
                ElseIf search Then

                    If dependants = False Then
                        AccountingLinkMain.dgv_view_data.Rows.Clear()
                        AccountingLinkMain.count_datagrid(True)
                    End If


                    ' A single-record search uses the singular key (base name plus "ID") and the
                    ' Retrieve suffix. The Payments dependant loop relies on this when it calls
                    ' back in with forceRetrieve set.
                    If type = "Invoices" Or type = "Jobs" Or type = "Inventory Journals" Or type = "Payments" Or forceRetrieve Then
                        extraItem = New ExtraList() With {
                            .key = AccountingLinkMain.v11TranslateCommands(type) & "ID",
                            .value = searcher,
                            .type = "String"
                        }
                        commandX += "Retrieve"
                        extraListOfIDs.Add(extraItem)


                    Else
                        extraItem = New ExtraList() With {
                        .key = "Search"
                    }
                        ' The wildcard radio buttons on the search form count only while their
                        ' group box is visible. Searching for "abc" gives "%abc%" for contains,
                        ' "%abc" for ends-with and "abc%" for starts-with. When none is checked,
                        ' or the box is hidden, the text is sent as typed.
                        If Search_Data.gb_searchOptions.Visible Then
                            If Search_Data.rb_contains.Checked Then
                                extraItem.value = "%" & searcher & "%"
                            ElseIf Search_Data.rb_endWith.Checked Then
                                extraItem.value = "%" & searcher
                            ElseIf Search_Data.rb_startsWith.Checked Then
                                extraItem.value = searcher & "%"
                            Else
                                extraItem.value = searcher
                            End If
                        Else
                            extraItem.value = searcher
                        End If

                        extraItem.type = "String"
                        extraListOfIDs.Add(extraItem)
                        commandX += "Search"
                    End If
                ElseIf datesearch Then
                    ' A date search always clears the grid, without checking dependants as the
                    ' other modes do. fromdate and todate are sent as plain strings in whatever
                    ' format the caller passed.
                    AccountingLinkMain.dgv_view_data.Rows.Clear()
                    AccountingLinkMain.count_datagrid(True)
                    extraItem = New ExtraList() With {
                        .key = "StartDate",
                        .value = fromdate,
                        .type = "String"
                    }
                    extraListOfIDs.Add(extraItem)
                    extraItem = New ExtraList() With {
                        .key = "EndDate",
                        .value = todate,
                        .type = "String"
                    }
                    extraListOfIDs.Add(extraItem)
                    commandX += "Search"
                Else


                    ' With no search flag set, the command asks for the default export set and
                    ' sends only the CompanyID parameter.
                    commandX += "RetrieveExport"


                End If
                ' Counts the records handed to the Search_Data processors. It is the value
                ' returned on a normal JSON run and stays 0 when nothing matched or the type has
                ' no branch below.
                Dim exported_count = 0
                ' An empty reply skips all parsing below. The grid finishing steps still run, and
                ' the method returns 0.
                Dim response As String = getsimPROResponse(Nothing, False, "", commandX, extraListOfIDs, False, False, False)
                If response <> "" Then
                    ' Text that is not valid JSON throws here and is logged by the general Catch,
                    ' which returns False.
                    Dim json As JObject = JObject.Parse(response)
                    Dim jresults As JEnumerable(Of JToken) = json.Item("result").Children()

                    ' Each type branch below has the same shape: deserialize the "result" content
                    ' into a typed list, optionally return that list, then hand it to a
                    ' Search_Data processor and update the shared counters. Types with no branch
                    ' here, such as Jobs, parse nothing and return 0.
                    If type = "Clients" Then
                        Dim resultList2 As IList(Of AccRecResult) = New List(Of AccRecResult)
                        Dim result As AccRecResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            ' The probe tells a list of records from a single record. For an array
                            ' of objects, First.First is the first property of the first record,
                            ' which has a value. For a lone object it is the value of its first
                            ' property, which has children only if that value is an object or
                            ' array.
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings = New JsonSerializerSettings()
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    ' NullValueHandling.Ignore skips null JSON values, so the
                                    ' matching properties keep their defaults instead of being set
                                    ' to Nothing.
                                    result = JsonConvert.DeserializeObject(Of AccRecResult)(jresult.ToString(), settings)
                                    ' The raw JSON of each record is kept on the result so later
                                    ' processing can read fields that the typed class does not
                                    ' map.
                                    result.json = jresult.ToString()
                                    resultList2.Add(result)
                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As AccRecResult = JsonConvert.DeserializeObject(Of AccRecResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            End If
                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As AccRecResult = JsonConvert.DeserializeObject(Of AccRecResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If
                        ' returnObject takes priority over multisearch and over the processing
                        ' below. The caller gets the typed list, and no counters, labels or log
                        ' entries are touched.
                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                ' A multisearch caller gets the raw response text before the
                                ' counters and the processor run, so collecting results across
                                ' several searches does not process them twice.
                                If multisearch Then
                                    Return response
                                End If
                                ' datatotalcount adds up across calls in the same run and sets the
                                ' progress bar maximum. The per-type count, in contrast, is
                                ' overwritten with this batch's size.
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)
                                AccountingLinkMain.xml_client_count = resultList2.Count

                                ' The processor receives only this batch. Each type branch calls
                                ' its own Search_Data processor in the same position.
                                Search_Data.process_client_v11(resultList2)
                                exported_count += resultList2.Count
                            Else

                                ' The empty-result message names the search text for a search, the
                                ' date range for a date search, and says "No New" for every other
                                ' mode, including range and multiple-ID loads.
                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."

                                End If

                                ' Clears the cached client data and count so a later step does not
                                ' work on records from an earlier load.
                                AccountingLinkMain.xml_client = ""
                                AccountingLinkMain.xml_client_count = 0
                                ' An empty result is logged as a warning, not an error, so the run
                                ' goes on to its finishing steps.
                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If


                        End If

                    ElseIf type = "Suppliers" Or type = "Contractors" Then

                        Dim resultList2 As IList(Of AccPayResult) = New List(Of AccPayResult)
                        Dim result As AccPayResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    result = JsonConvert.DeserializeObject(Of AccPayResult)(jresult.ToString(), settings)
                                    result.json = jresult.ToString()
                                    ' The Suppliers and Contractors commands can return both kinds
                                    ' of record, and each record's Type text decides which list it
                                    ' joins. A "Suppliers" load keeps records whose Type contains
                                    ' "Supplier", and a "Contractors" load keeps those containing
                                    ' "Contractor".
                                    If type.Contains("Suppliers") Then
                                        If result.Type.Contains("Supplier") Then
                                            resultList2.Add(result)
                                        End If
                                    Else
                                        If result.Type.Contains("Contractor") Then
                                            resultList2.Add(result)
                                        End If
                                    End If

                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                ' This single-record path adds the record without the Type filter
                                ' used in the loop above.
                                Dim resultx As AccPayResult = JsonConvert.DeserializeObject(Of AccPayResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            End If


                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As AccPayResult = JsonConvert.DeserializeObject(Of AccPayResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If

                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                If multisearch Then
                                    Return response
                                End If
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)
                                ' Suppliers and Contractors keep separate counters, chosen by the
                                ' exact type text.
                                If type = "Suppliers" Then
                                    AccountingLinkMain.xml_supplier_count = resultList2.Count
                                Else
                                    AccountingLinkMain.xml_contractor_count = resultList2.Count
                                End If


                                Search_Data.process_suppliers_v11(resultList2)
                                exported_count += resultList2.Count
                            Else
                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If

                                ' Only the cache for the requested kind is cleared, so an empty
                                ' Contractors load leaves any loaded supplier data in place.
                                If type = "Suppliers" Then
                                    AccountingLinkMain.xml_supplier = ""
                                    AccountingLinkMain.xml_supplier_count = 0
                                Else
                                    AccountingLinkMain.xml_contractor = ""
                                    AccountingLinkMain.xml_contractor_count = 0
                                End If

                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If

                        End If
                    ElseIf type = "Employees" Then
                        Dim resultList2 As IList(Of EmployeeResult) = New List(Of EmployeeResult)
                        Dim result As EmployeeResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            ' Employees follow the same list-or-single-record probe and fallback
                            ' as the Clients branch.
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    result = JsonConvert.DeserializeObject(Of EmployeeResult)(jresult.ToString(), settings)
                                    result.json = jresult.ToString()
                                    resultList2.Add(result)
                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As EmployeeResult = JsonConvert.DeserializeObject(Of EmployeeResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            End If
                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As EmployeeResult = JsonConvert.DeserializeObject(Of EmployeeResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If
                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                If multisearch Then
                                    Return response
                                End If
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)
                                AccountingLinkMain.xml_employee_count = resultList2.Count
                                Search_Data.process_employees_v11(resultList2)
                                exported_count += resultList2.Count
                            Else


                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If

                                AccountingLinkMain.xml_employee = ""
                                AccountingLinkMain.xml_employee_count = 0

                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If


                        End If
                    ElseIf type = "Invoices" Then
                        Dim resultList2 As IList(Of InvoiceResult) = New List(Of InvoiceResult)
                        Dim result As InvoiceResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            ' Invoices use the same parse pattern. This branch is also entered for
                            ' each dependant invoice fetched by the Payments loop below.
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    result = JsonConvert.DeserializeObject(Of InvoiceResult)(jresult.ToString(), settings)
                                    result.json = jresult.ToString()
                                    resultList2.Add(result)
                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As InvoiceResult = JsonConvert.DeserializeObject(Of InvoiceResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            End If


                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As InvoiceResult = JsonConvert.DeserializeObject(Of InvoiceResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If
                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                If multisearch Then
                                    Return response
                                End If
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                ' Besides the debug line, a successful invoice load adds a success
                                ' note to xmldataerrors.
                                xmldataerrors += vbNewLine & AccountingLinkMain.tab & " - Successfully downloaded " & resultList2.Count & " " & type & vbNewLine
                                AccountingLinkMain.xml_invoices_count = resultList2.Count
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)
                                Search_Data.process_client_invoices_v11(resultList2)
                                exported_count += resultList2.Count
                            Else
                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If

                                AccountingLinkMain.xml_invoices = ""
                                AccountingLinkMain.xml_invoices_count = 0
                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If

                        End If
                    ElseIf type = "Payments" Then


                        Dim resultList2 As IList(Of PaymentResult) = New List(Of PaymentResult)
                        Dim result As PaymentResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            ' Payments use the same parse pattern as the other types.
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    result = JsonConvert.DeserializeObject(Of PaymentResult)(jresult.ToString(), settings)
                                    result.json = jresult.ToString()
                                    resultList2.Add(result)
                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As PaymentResult = JsonConvert.DeserializeObject(Of PaymentResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            End If
                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As PaymentResult = JsonConvert.DeserializeObject(Of PaymentResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If
                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                If multisearch Then
                                    Return response
                                End If
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                xmldataerrors &= vbNewLine & AccountingLinkMain.tab & " - Successfully downloaded " & resultList2.Count & " " & type & vbNewLine
                                AccountingLinkMain.xml_payments_count = resultList2.Count
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)

                                Search_Data.process_payments_v11(resultList2)
                                exported_count += resultList2.Count
                                ' When payments were processed, the dependants checkbox is ticked
                                ' and postinvoiceIDs holds entries, each listed invoice is fetched
                                ' in its own call. This happens after process_payments_v11
                                ' returns. The And here evaluates both sides.
                                If AccountingLinkMain.postinvoiceIDs.Count > 0 And AccountingLinkMain.cb_load_dependents.Checked = True Then 'load dependants
                                    For Each invID As String In AccountingLinkMain.postinvoiceIDs

                                        ' The recursive call is a one-ID search with forceRetrieve
                                        ' and dependants both True. It sends an Invoice Retrieve
                                        ' command and adds to the grid instead of clearing it, and
                                        ' it skips the sort and tab switch at the end. Its return
                                        ' value is not used.
                                        get_xml_from_talreVo("Invoices", invID, True, False, "", "", False, False, True, True, False, False)
                                        ' Each dependant invoice adds one to the invoice and total
                                        ' counters and refreshes the label, whether or not the
                                        ' recursive call found the invoice.
                                        AccountingLinkMain.invoice_count += 1
                                        Search_Data.datatotalcount += 1
                                        Search_Data.update_label(True, 0)
                                    Next
                                End If
                            Else
                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If


                                AccountingLinkMain.xml_payments = ""
                                AccountingLinkMain.xml_payments_count = 0

                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If
                        End If
                    ElseIf type = "Supplier Invoices" Or type = "Contractor Invoices" Then

                        Dim resultList2 As IList(Of SupplierInvoiceResult) = New List(Of SupplierInvoiceResult)
                        Dim result As SupplierInvoiceResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            ' Supplier and contractor invoices come from a shared command and are
                            ' split by each record's Type text, in the same way as Suppliers and
                            ' Contractors.
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    result = JsonConvert.DeserializeObject(Of SupplierInvoiceResult)(jresult.ToString(), settings)
                                    result.json = jresult.ToString()
                                    If type.Contains("Supplier") Then
                                        If result.Type.Contains("Supplier") Then
                                            resultList2.Add(result)
                                        End If
                                    Else
                                        If result.Type.Contains("Contractor") Then
                                            resultList2.Add(result)
                                        End If
                                    End If

                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As SupplierInvoiceResult = JsonConvert.DeserializeObject(Of SupplierInvoiceResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                ' Unlike the Suppliers branch, the single-record and fallback
                                ' paths here also apply the Type filter, so a lone record of the
                                ' wrong kind leaves the list empty.
                                If type.Contains("Supplier") Then
                                    If resultx.Type.Contains("Supplier") Then
                                        resultList2.Add(resultx)
                                    End If
                                Else
                                    If resultx.Type.Contains("Contractor") Then
                                        resultList2.Add(resultx)
                                    End If
                                End If
                            End If


                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As SupplierInvoiceResult = JsonConvert.DeserializeObject(Of SupplierInvoiceResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                If type.Contains("Supplier") Then
                                    If resultx.Type.Contains("Supplier") Then
                                        resultList2.Add(resultx)
                                    End If
                                Else
                                    If resultx.Type.Contains("Contractor") Then
                                        resultList2.Add(resultx)
                                    End If
                                End If

                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If
                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                If multisearch Then
                                    Return response
                                End If
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)
                                ' Chooses between the two invoice counters by exact type text,
                                ' since both kinds share this branch and processor.
                                If type = "Supplier Invoices" Then
                                    AccountingLinkMain.xml_supinv_count = resultList2.Count
                                Else
                                    AccountingLinkMain.xml_coninv_count = resultList2.Count
                                End If


                                Search_Data.process_supplier_invoices_v11(resultList2)
                                exported_count += resultList2.Count
                            Else
                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If


                                ' Only the cache for the requested invoice kind is cleared.
                                If type = "Supplier Invoices" Then
                                    AccountingLinkMain.xml_supinv = ""
                                    AccountingLinkMain.xml_supinv_count = 0
                                Else
                                    AccountingLinkMain.xml_coninv = ""
                                    AccountingLinkMain.xml_coninv_count = 0
                                End If


                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If


                        End If
                    ElseIf type = "Inventory Journals" Then
                        Dim resultList2 As IList(Of InventoryJournalResult) = New List(Of InventoryJournalResult)
                        Dim result As InventoryJournalResult
                        Dim settings = New JsonSerializerSettings()
                        Try
                            ' Inventory journals use the same parse pattern as the other types.
                            If json.Item("result").First.First.HasValues Then
                                For Each jresult In jresults
                                    settings.NullValueHandling = NullValueHandling.Ignore

                                    result = JsonConvert.DeserializeObject(Of InventoryJournalResult)(jresult.ToString(), settings)
                                    result.json = jresult.ToString()
                                    resultList2.Add(result)
                                Next
                            Else
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As InventoryJournalResult = JsonConvert.DeserializeObject(Of InventoryJournalResult)(json.Item("result").ToString(), settings)

                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            End If


                        Catch ex As Exception
                            Try
                                settings.NullValueHandling = NullValueHandling.Ignore

                                Dim resultx As InventoryJournalResult = JsonConvert.DeserializeObject(Of InventoryJournalResult)(json.Item("result").ToString(), settings)
                                resultx.json = json.Item("result").ToString()
                                resultList2.Add(resultx)
                            Catch ex2 As Exception

                            End Try

                        End Try

                        If parseError(response, False) Then

                        End If
                        If returnObject Then
                            Return resultList2
                        Else
                            If resultList2.Count > 0 Then


                                If multisearch Then
                                    Return response
                                End If
                                Search_Data.datatotalcount += resultList2.Count
                                AccountingLinkMain.ProgressBar1.Maximum = Search_Data.datatotalcount
                                write_debug("    Number of " & type & " downloaded from talreVo " & resultList2.Count)
                                AccountingLinkMain.xml_journal_count = resultList2.Count
                                Search_Data.process_inventory_journals_v11(resultList2)
                                exported_count += resultList2.Count
                            Else

                                If search Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found matching '" & searcher & "'."
                                ElseIf datesearch Then
                                    AccountingLinkMain.txttoadd = "No " & type & " found from " & fromdate & " to " & todate & "."
                                Else
                                    AccountingLinkMain.txttoadd = "No New " & type & " found."
                                End If


                                AccountingLinkMain.xml_journal = ""
                                AccountingLinkMain.xml_journal_count = 0
                                writeLogToTalreVo("", "Warning", AccountingLinkMain.txttoadd, AppLogEnum.Warning_Result, "")
                                exported_count += 0
                            End If
                        End If
                    End If
                End If
                ' UI finishing runs only for top-level calls. Dependant calls leave the grid, sort
                ' order and tabs as the outer call set them.
                If dependants = False Then


                    ' A multisearch that found records has already returned above, so this branch
                    ' runs for multisearch only when the result was empty.
                    If search Or datesearch Or multisearch Then
                        Search_Data.Hide()
                        Search_Data.clear_all()


                        ' After a search, the form is hidden and cleared, and the second tab of
                        ' DataTab is brought forward so the loaded rows are on view.
                        AccountingLinkMain.DataTab.SelectedIndex = 1
                        AccountingLinkMain.tabHistory.Show()
                        AccountingLinkMain.tabHistory.Refresh()
                        System.Windows.Forms.Application.DoEvents()
                    End If


                    ' The grid is re-sorted ascending on its sixteenth column (index 15) and the
                    ' header glyph is set to match. If the grid has fewer columns, an exception is
                    ' raised and caught below, and the call returns False.
                    AccountingLinkMain.dgv_view_data.Sort(AccountingLinkMain.dgv_view_data.Columns(15), System.ComponentModel.ListSortDirection.Ascending)
                    AccountingLinkMain.dgv_view_data.Columns(15).HeaderCell.SortGlyphDirection = System.Windows.Forms.SortOrder.Ascending
                    AccountingLinkMain.Update()
                    AccountingLinkMain.Refresh()
                End If
                Return exported_count
            Else


                ' The request is written into memory as a Details element holding a Login element
                ' (user, password and, for some connection types, the company) followed by one
                ' element named by xmlRequests for this type.
                Dim xmlstream As New MemoryStream()
                Dim writer As XmlWriter
                writer = XmlWriter.Create(xmlstream)
                writer.WriteStartElement("Details")

                writer.WriteStartElement("Login")
                writer.WriteElementString("User", AccountingLinkMain.txt_talrevo_username.Text)
                writer.WriteElementString("Pass", AccountingLinkMain.txt_talrevo_password.Text)
                ' Where the company ID goes depends on talreVoType. For "L" or "S" it goes inside
                ' Login, taken from the server text box. For "E" it goes inside the request
                ' element, taken from company_ID. Any other type sends none.
                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "L" Or AccountingLinkMain.talreVoConnectionInfo.talreVoType = "S" Then
                    writer.WriteElementString("CompanyID", AccountingLinkMain.txt_talrevo_server.Text)
                End If
                writer.WriteEndElement()

                ' xmlRequests(type) names the request element, so each type name passed in must
                ' have an entry in that table.
                writer.WriteStartElement(AccountingLinkMain.xmlRequests(type))
                ' In the XML path a date search sends the two dates. Every other mode, including
                ' the default, sends searcher as Search, whose default value is "export".
                If datesearch Then
                    writer.WriteElementString("StartDate", fromdate)
                    writer.WriteElementString("EndDate", todate)
                Else
                    writer.WriteElementString("Search", searcher)
                End If
                If AccountingLinkMain.talreVoConnectionInfo.talreVoType = "E" Then writer.WriteElementString("CompanyID", AccountingLinkMain.company_ID)
                writer.WriteEndElement()


                writer.WriteEndElement()
                ' Close flushes the writer, so the stream holds the complete document when it is
                ' passed to getsimPROResponse.
                writer.Close()
                Dim xmlResults As String = getsimPROResponse(xmlstream, False, "", "", Nothing, True, False, False)
                ' The reply is saved before it is trimmed, so the saved copy keeps any text that
                ' precedes the XML.
                save_xml_file(type, xmlResults)
                ' Everything before the first "<" is dropped. A reply with no "<" makes IndexOf
                ' return -1, Substring then throws, and the general Catch logs it and returns
                ' False.
                xmlResults = xmlResults.Substring(xmlResults.IndexOf("<"))

                ' The checks below read fixed lines of the reply (index 2, then index 3), split on
                ' CR LF. A reply with fewer lines than the check needs throws an index error,
                ' which is caught below.
                Dim lines() As String = Split(xmlResults, vbNewLine)


                ' The collection tag is the type with its spaces removed, except that Invoices and
                ' Payments become ClientInvoices and ClientPayments. "Supplier Invoices", for
                ' example, gives "SupplierInvoices".
                Dim stripper As String = type.Replace(" ", "")
                If type = "Invoices" Then stripper = "ClientInvoices"
                If type = "Payments" Then stripper = "ClientPayments"
                ' A closing collection tag already on the third line means the collection came
                ' back empty. The matching cache is cleared, and the call ends with False at the
                ' end of the method, after the Try.
                If InStr(lines(2), "</" & stripper & ">") Then
                    If search Then
                        xmldataerrors &= " - No " & type & " found matching '" & searcher & "'." & vbNewLine
                    ElseIf datesearch Then
                        xmldataerrors &= " - No " & type & " found matching from " & fromdate & " to " & todate & "." & vbNewLine
                    Else
                        xmldataerrors &= " - No new " & type & " found." & vbNewLine
                    End If
                    Select Case type
                        Case "Clients"
                            AccountingLinkMain.xml_client = ""
                        Case "Suppliers"
                            AccountingLinkMain.xml_supplier = ""
                        Case "Employees"
                            AccountingLinkMain.xml_employee = ""
                        Case "Contractors"
                            AccountingLinkMain.xml_contractor = ""
                        Case "Jobs"
                            AccountingLinkMain.xml_jobs = ""
                        Case "Invoices"
                            AccountingLinkMain.xml_invoices = ""
                        Case "Payments"
                            AccountingLinkMain.xml_payments = ""
                        Case "Supplier Invoices"
                            AccountingLinkMain.xml_supinv = ""
                        Case "Contractor Invoices"
                            AccountingLinkMain.xml_coninv = ""
                        Case "Inventory Journals"
                            AccountingLinkMain.xml_journal = ""

                    End Select
                ElseIf InStr(lines(3), "<ErrorType>InvalidRequest</ErrorType>") Then
                    xmldataerrors &= "There was a problem with the request." & vbNewLine
                    AccountingLinkMain.txttoadd = xmldataerrors
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
                ElseIf InStr(lines(3), "<ErrorType>InvalidAccount</ErrorType>") Then

                    xmldataerrors &= "The talreVo username and/or password are incorrect" & vbNewLine
                    AccountingLinkMain.txttoadd = xmldataerrors
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
                Else
                    ' A multisearch caller gets the trimmed XML before it is cached or decoded.
                    If multisearch Then Return xmlResults
                    'load xml into memory   
                    Select Case type
                        ' The raw trimmed XML is cached per type, before decodeXML and the
                        ' ampersand replacement below, so the cache keeps the text as received.
                        Case "Clients"
                            AccountingLinkMain.xml_client = xmlResults

                        Case "Suppliers"
                            AccountingLinkMain.xml_supplier = xmlResults

                        Case "Employees"
                            AccountingLinkMain.xml_employee = xmlResults

                        Case "Jobs"
                            AccountingLinkMain.xml_jobs = xmlResults

                        Case "Contractors"
                            AccountingLinkMain.xml_contractor = xmlResults

                        Case "Invoices"
                            AccountingLinkMain.xml_invoices = xmlResults

                        Case "Payments"
                            AccountingLinkMain.xml_payments = xmlResults

                        Case "Supplier Invoices"
                            AccountingLinkMain.xml_supinv = xmlResults

                        Case "Contractor Invoices"
                            AccountingLinkMain.xml_coninv = xmlResults

                        Case "Inventory Journals"
                            AccountingLinkMain.xml_journal = xmlResults
                    End Select


                    xmlResults = decodeXML(xmlResults, True)
                    ' Only an ampersand with a space on each side is escaped. "Smith & Co" becomes
                    ' "Smith &amp; Co", while "A&B" is left as it is and can make LoadXml fail.
                    ' That failure is the EntityName case handled below.
                    xmlResults = Replace(xmlResults, " & ", " &amp; ")
                    Dim ReadXML As New System.Xml.XmlDocument
                    ReadXML.LoadXml(xmlResults)
                    ' The record tag is the collection tag minus its last character: "Clients"
                    ' gives "Client" and "ClientPayments" gives "ClientPayment". Two results are
                    ' then swapped for the tag names this code searches for.
                    Dim xml = stripper.Substring(0, stripper.Length - 1)
                    If xml = "ClientInvoice" Then xml = "Invoice"
                    If xml = "InventoryJournal" Then xml = "InventoryJounal"
                    Dim nodes = ReadXML.GetElementsByTagName(xml)
                    ' The count path runs only when "not found" appears nowhere in the document.
                    ' The phrase inside any record's data also sends the call to the zero-count
                    ' path below.
                    If InStr(xmlResults, "not found") = 0 Then

                        ' As in the JSON path, the total adds up across calls, while the per-type
                        ' count below is overwritten with this reply's node count.
                        Search_Data.datatotalcount += nodes.Count

                        xmldataerrors &= vbNewLine & AccountingLinkMain.tab & " - Successfully downloaded " & nodes.Count & " " & type & vbNewLine


                        Select Case type
                            Case ("Clients")
                                AccountingLinkMain.xml_client_count = nodes.Count
                                write_debug("    Number of Clients downloaded from talreVo " & nodes.Count)
                            Case ("Suppliers")
                                AccountingLinkMain.xml_supplier_count = nodes.Count
                                write_debug("    Number of Suppliers downloaded from talreVo " & nodes.Count)
                            Case ("Employees")
                                AccountingLinkMain.xml_employee_count = nodes.Count
                                write_debug("    Number of Employees downloaded from talreVo " & nodes.Count)
                            Case ("Jobs")
                                AccountingLinkMain.xml_jobs_count = nodes.Count
                                write_debug("    Number of Jobs downloaded from talreVo " & nodes.Count)
                            Case ("Contractors")
                                AccountingLinkMain.xml_contractor_count = nodes.Count
                                write_debug("    Number of Contractors downloaded from talreVo " & nodes.Count)
                            Case ("Invoices")
                                AccountingLinkMain.xml_invoices_count = nodes.Count
                                write_debug("    Number of Invoices downloaded from talreVo " & nodes.Count)
                            Case ("Payments")
                                AccountingLinkMain.xml_payments_count = nodes.Count
                                write_debug("    Number of Paymentslients downloaded from talreVo " & nodes.Count)
                            Case ("Supplier Invoices")
                                AccountingLinkMain.xml_supinv_count = nodes.Count
                                write_debug("    Number of Supplier Invoices downloaded from talreVo " & nodes.Count)
                            Case ("Contractor Invoices")
                                AccountingLinkMain.xml_coninv_count = nodes.Count
                                write_debug("    Number of Contractor Invoices downloaded from talreVo " & nodes.Count)
                            Case ("Inventory Journals")
                                AccountingLinkMain.xml_journal_count = nodes.Count
                                write_debug("    Number of Inventory Journals downloaded from talreVo " & nodes.Count)
                        End Select
                        ' A normal XML load returns the number of record elements found, not the
                        ' number processed. No Search_Data processor is called on this path.
                        Return nodes.Count
                    End If
                    ' Zero-count path: each type's count is reset. A "not found" reply only writes
                    ' debug text when the debug flag is on.
                    Select Case type
                        Case "Clients"
                            If AccountingLinkMain.debug Then write_debug("    No Clients Found")
                            AccountingLinkMain.xml_client_count = 0
                        Case "Suppliers"
                            If AccountingLinkMain.debug Then write_debug("    No Suppliers Found")
                            AccountingLinkMain.xml_supplier_count = 0
                        Case "Employees"
                            If AccountingLinkMain.debug Then write_debug("    No Employees Found")
                            AccountingLinkMain.xml_employee_count = 0
                        Case "Jobs"
                            If AccountingLinkMain.debug Then write_debug("    No Jobs Found")
                            AccountingLinkMain.xml_jobs_count = 0
                        Case "Contractors"
                            If AccountingLinkMain.debug Then write_debug("    No Contractors Found")
                            AccountingLinkMain.xml_contractor_count = 0
                        Case "Invoices"
                            If AccountingLinkMain.debug Then write_debug("    No Invoices Found")
                            AccountingLinkMain.xml_invoices_count = 0
                        Case "Payments"
                            If AccountingLinkMain.debug Then write_debug("    No Payments Found")
                            AccountingLinkMain.xml_payments_count = 0
                        Case "Supplier Invoices"
                            If AccountingLinkMain.debug Then write_debug("    No Supplier Invoices Found")
                            AccountingLinkMain.xml_supinv_count = 0
                        Case "Contractor Invoices"
                            If AccountingLinkMain.debug Then write_debug("    No Contractor Invoices Found")
                            AccountingLinkMain.xml_coninv_count = 0
                        Case "Inventory Journals"
                            If AccountingLinkMain.debug Then write_debug("    No Inventory Journals Found")
                            AccountingLinkMain.xml_journal_count = 0
                    End Select
                    ' Returns 0 rather than False, so callers can tell a "not found" reply apart
                    ' from the empty-collection and error branches, which return False.
                    Return 0
                End If
            End If
        Catch ex As WebException


            ' WebException, UriFormatException and any other exception are logged alike with the
            ' exception message in txttoadd. All three return False.
            Dim st As New StackTrace(ex, True)
            AccountingLinkMain.txttoadd = "Error Getting XML from talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Return False
        Catch ex As UriFormatException
            Dim st As New StackTrace(ex, True)
            AccountingLinkMain.txttoadd = "Error Getting XML from talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            Return False
        Catch ex As Exception
            Dim st As New StackTrace(ex, True)
            AccountingLinkMain.txttoadd = "Error Getting XML from talreVo: " & ex.Message
            writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
            ' For the XML "EntityName" parse error, the row and column are read from fixed
            ' positions in the exception message. The row runs from character 49 up to the next
            ' comma, and the column is read after that comma. A message in another layout makes
            ' these conversions throw inside the Catch, where nothing catches them.
            If InStr(ex.Message, "An error occurred while parsing EntityName") Then
                Dim pos1 As Integer = ex.Message.IndexOf(",", 49)
                Dim errrow As Integer = ex.Message.Substring(49, pos1 - 49)
                Dim errcol As Integer = ex.Message.Substring(pos1 + 10, ex.Message.Length - 1 - 10 - pos1)
                Dim position As Integer = 0

                Dim position2 As Integer = 0
                ' The excerpt window is about ten lines each side of the error row, with its start
                ' clamped at zero. For row 25 the window bounds are 15 and 35. For row 3 they are
                ' 0 and 13, so the first line (counter 0) is never included.
                position = errrow - 10
                If position < 0 Then position = 0
                position2 = errrow + 10
                ' The excerpt is read from the xmllog file for this type in the settings folder.
                ' If that file does not exist, only the general error is logged.
                Dim logFile As String = AccountingLinkMain.settingsPath & "\xmllog" & type & ".txt"
                Dim strReader As StreamReader

                If File.Exists(logFile) = True Then
                    strReader = File.OpenText(logFile)

                    ' The type-level "invalid character" message is logged first, then the
                    ' excerpt, as two separate log entries.
                    AccountingLinkMain.txttoadd = type & " not loaded.  An invalid character was found in the data from talreVo"
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
                    Dim errorText As String = ""
                    Dim counter As Integer = 0


                    ' Every line of the file is read through to the end so that counter stays
                    ' aligned with the zero-based line index. Lines outside the window are read
                    ' and thrown away.
                    Do While strReader.Peek <> -1


                        If counter > position And counter < position2 Then
                            ' counter + 1 equals errrow on the line the parser reported, since the
                            ' parser counts lines from one. That line is added to the excerpt like
                            ' its neighbours.
                            If counter + 1 = errrow Then

                                Dim lineToModify As String = strReader.ReadLine
                                Dim characters() As Char = New Char(lineToModify.Length) {}
                                characters = lineToModify.ToCharArray()


                                errorText = errorText + lineToModify + vbNewLine
                            Else
                                errorText = errorText + strReader.ReadLine + vbNewLine
                            End If

                        Else
                            strReader.ReadLine()

                        End If
                        counter = counter + 1
                    Loop
                    ' The collected lines replace txttoadd and are logged as an error. An empty
                    ' window logs an empty message.
                    AccountingLinkMain.txttoadd = errorText
                    writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
                    strReader.Close()


                End If
            End If
            ' Every caught exception ends the call with False, whether or not an excerpt was
            ' logged.
            Return False
        End Try
        ' Reached when the XML path does not return inside the Try: an empty collection, an
        ' InvalidRequest reply or an InvalidAccount reply.
        Return False
    End Function
End Class
