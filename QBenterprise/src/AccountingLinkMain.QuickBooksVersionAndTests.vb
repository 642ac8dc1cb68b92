' Handles the QuickBooks side of the main form: it discovers the host product and qbXML version,
' looks up currencies, reads company details, and drives the form's test, load and post buttons.
' getQBVersion must run before the other qbXML requests, because it fills
' QBHostInfo.SupportedQBXMLVersion, and getQBCurrency stamps that value into its request header.
' Response parsers write into the shared QBHostInfo and QBCompanyInfo objects and into form
' controls, so later code reads the results from those fields rather than from return values. The
' grid, the counters and the Data_Exists and stopme flags are shared between the clear, select and
' post handlers.
Imports System.IO
Imports System.Text
Imports System.Xml
Imports INIFileParser
Imports System.Security.Cryptography
Imports System.Configuration
Imports System.Security

Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sends a HostQueryRq and fills QBHostInfo from the reply, then makes sure the payment data
    ''' extension definition exists. On any failure it runs an interactive recovery that can choose
    ''' or clear a company file and call itself again, fall back to fixed host values, or exit the
    ''' application.
    ''' </summary>
    Public Sub getQBVersion(Optional qbxmlVersion As String = Nothing)
        'Sample Input/Output - http://wiki.consolibyte.com/wiki/doku.php/quickbooks_hostquery#example_xml_input_output_and_wire_dump_from_quickbooks
        Dim requestXML As String = ""
        requestXML = requestXML & "<?xml version=""1.0"" ?>"
        ' With no version given, the request carries a DOCTYPE header instead of a qbxml version
        ' instruction, because no supported version is known yet.
        If qbxmlVersion IsNot Nothing Then
            requestXML = requestXML & "<?qbxml version=""" & qbxmlVersion & """?>"
        Else
            requestXML = requestXML & "<!DOCTYPE QBXML PUBLIC '-//INTUIT//DTD QBXML QBD 1.0//EN' 'http://developer.intuit.com'>"
        End If
        requestXML = requestXML & "<QBXML>"
        requestXML = requestXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        requestXML = requestXML & "<HostQueryRq>"
        requestXML = requestXML & "</HostQueryRq>"
        requestXML = requestXML & "</QBXMLMsgsRq>"
        requestXML = requestXML & "</QBXML>"

        If debug Then
            common.write_debug("[getQBVersion] :: INPUT: ")
            common.write_debug(requestXML)
            If qbxmlVersion IsNot Nothing Then common.write_debug("[getQBVersion]  :: QBXML Version: " & qbxmlVersion)

        End If
        Try
            'Call ProcessRequest
            Dim response As String = getQBReply(requestXML, True)

            If debug Then
                common.write_debug("[getQBVersion] :: RESPONSE: ")
                common.write_debug(response)
            End If

            ' An empty reply is treated as a failure. The exception thrown below is caught by this
            ' method's own Catch, so the user sees the message box first and then the recovery
            ' prompts.
            If Not String.IsNullOrEmpty(response) Then
                setProductFromQBResponse(response)

                'check to see if we have the current hosted app DataExtensionDefinition and that it exists
                Dim hash() As Byte = MD5.Create().ComputeHash(Encoding.Default.GetBytes(QBPaymentDataExtensionString))
                Dim guid As Guid = New Guid(hash)
                QBPaymentDataExtensionGUID = "{" & guid.ToString & "}"
                Dim QBPaymentDataExtensionDefinitionCheck As QBRecordInfo = getQBPaymentDataExtensionDefinition(QBPaymentDataExtensionGUID)
                ' A definition is created only when the lookup reports it missing, so repeated
                ' calls do not add duplicates.
                If Not QBPaymentDataExtensionDefinitionCheck.Exists Then
                    Dim QBPAymentDataExtension As New QBDataExtensionDefinition
                    QBPAymentDataExtension.OwnerID = QBPaymentDataExtensionGUID
                    addQBPaymentDataExtensionDefinition(QBPAymentDataExtension)
                End If
            Else
                MessageBox.Show("No Response from QuickBooks.  QuickBooks not found.")
                Throw New System.Exception("No Response from QuickBooks.  QuickBooks not found")
            End If
        Catch ex As Exception
            ' Once stopExecution has been set by an earlier exit path, later failures are
            ' swallowed silently and no further prompts appear.
            If Not stopExecution Then
                ' The first branch applies when the call was made without a version and no company
                ' file path is set, so choosing a file is offered. Otherwise the stored path may
                ' be the cause, so clearing it is offered.
                If String.IsNullOrEmpty(qbxmlVersion) And (txt_location_of_data_file.Text = "") Then

                    'prompt user and give them the option to specify a QuickBooks Company File
                    Activate()
                    BringToFront()
                    If MessageBox.Show("Unable to connect to QuickBooks.  Do you wish to specifiy a QuickBooks Company File to use?" _
                                        , "Unable to connect to QuickBooks." _
                                        , MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        Activate()
                        BringToFront()
                        With OpenFileDialog2
                            .InitialDirectory = "C:\"
                            .Title = "Please locate your .qbw company fie"
                            .Filter = "QuickBooks Company Files (*.qbw)|*.qbw|All Files (*.*)|*.*"
                            If .ShowDialog = Windows.Forms.DialogResult.OK Then
                                If Not .FileName = "" Then
                                    txt_location_of_data_file.Text = .FileName
                                    ' The new path is saved before retrying, so the recursive call
                                    ' below and later runs both use it.
                                    save_talrevoQBsettings(True)  'this will update the .ini file with the new COMPANY FILE PATH location
                                    ' The recursive retry has its own Catch, so a second failure
                                    ' prompts the user again rather than escaping to the caller.
                                    getQBVersion(Nothing)
                                Else
                                    'file name is missing.  Write an error message to the log file and close connection to QuickBooks
                                    common.writeLogToTalreVo("", "Error getting supported QBXML versions from QuickBooks: " & ex.Message, 0, AppLogEnum.Error_Result, "")
                                    ' Application.Exit, Close and stopExecution together end the
                                    ' session and stop any further recovery prompts from this or
                                    ' outer recursive calls.
                                    Application.Exit()
                                    Me.Close()
                                    stopExecution = True
                                End If
                            Else
                                'Dialog cancelled.  Write an error message to the log file and close connection to QuickBooks
                                common.writeLogToTalreVo("", "Error getting supported QBXML versions from QuickBooks: " & ex.Message, 0, AppLogEnum.Error_Result, "")
                                Application.Exit()
                                Me.Close()
                                stopExecution = True
                            End If
                        End With


                    ElseIf MessageBox.Show("Try using the Australian Standard QBXML Version of 6.0?" _
                                           , "Unable to connect to QuickBooks." _
                                           , MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        'attempt default setup!
                        QBHostInfo.ProductName = "Unknown"
                        QBHostInfo.MajorVersion = "Unknown"
                        QBHostInfo.MinorVersion = "Unknown"
                        QBHostInfo.Country = "AU"
                        QBHostInfo.SupportedQBXMLVersion = "6.0"
                    Else
                        'Write an error message to the log file and close connection to QuickBooks
                        common.writeLogToTalreVo("", "Error getting supported QBXML versions from QuickBooks: " & ex.Message, 0, AppLogEnum.Error_Result, "")
                        Application.Exit()
                        Me.Close()
                        stopExecution = True
                    End If

                Else
                    'prompt user and give them the option to remove the specified QuickBooks Company File (or just specifiy a diffent QuickBooks Company File)
                    Activate()
                    BringToFront()
                    If MessageBox.Show("Unable to connect to QuickBooks." & vbNewLine & vbNewLine & _
                                       "You have specified the QuickBooks Company File as " & txt_location_of_data_file.Text & "." & vbNewLine & vbNewLine & _
                                       "Do you wish to remove this and try without the company file specified (or specifiy a diffent QuickBooks Company File)?" _
                                        , "Unable to connect to QuickBooks." _
                                        , MessageBoxButtons.YesNo) = DialogResult.Yes Then
                        ' The path is cleared and saved before the retry, so the next attempt's
                        ' Catch sees an empty path and takes the choose-a-file branch.
                        txt_location_of_data_file.Text = ""
                        save_talrevoQBsettings(True)  'this will update the .ini file by removing the COMPANY FILE PATH location
                        getQBVersion(Nothing)
                    Else
                        'Write an error message to the log file and close connection to QuickBooks
                        common.writeLogToTalreVo("", "Error getting supported QBXML versions from QuickBooks: " & ex.Message, 0, AppLogEnum.Error_Result, "")
                        Application.Exit()
                        Me.Close()
                        stopExecution = True
                    End If
                End If

            End If
        End Try
    End Sub

    ''' <summary>
    ''' Returns the ListID of the first active currency whose code matches currencyCode, ignoring
    ''' case, or "" when QuickBooks reports an error or nothing matches. For example, "aud" matches
    ''' a CurrencyRet with CurrencyCode "AUD".
    ''' </summary>
    Public Function getQBCurrency(currencyCode As String) As Object
        Dim QBCurrencyList As IList(Of QBXMLCurrency) = New List(Of QBXMLCurrency)

        Dim requestXML As String = ""
        requestXML = requestXML & "<?xml version=""1.0"" ?>"
        ' The header uses the version found by getQBVersion, so that method must have run first.
        requestXML = requestXML & "<?qbxml version=""" & QBHostInfo.SupportedQBXMLVersion & """?>"
        requestXML = requestXML & "<QBXML>"
        requestXML = requestXML & "<QBXMLMsgsRq onError=""stopOnError"">"
        requestXML = requestXML & "<CurrencyQueryRq>"
        requestXML = requestXML & "<ActiveStatus>ActiveOnly</ActiveStatus>"
        requestXML = requestXML & "</CurrencyQueryRq>"
        requestXML = requestXML & "</QBXMLMsgsRq>"
        requestXML = requestXML & "</QBXML>"

        Dim response As String = getQBReply(requestXML, False)

        ' On an error status the problem is only logged, and the method falls through to return
        ' "".
        Dim myQBErrInfo As QBErrorInfo = getQBError("CurrencyQueryRs", response)
        If myQBErrInfo.isError Then
            'found an error
            common.writeLogToTalreVo("", "", myQBErrInfo.statusMessage & " [" & myQBErrInfo.statusSeverity & " (" & myQBErrInfo.statusCode & ")]", AppLogEnum.Error_Result, "")
        Else
            'parse good message in response
            Dim qbXmlDoc As New XmlDocument
            qbXmlDoc.LoadXml(response)

            'Get the response node 
            Dim qbXMLMsgsRs As XmlNode = qbXmlDoc.GetElementsByTagName("CurrencyQueryRs").Item(0)

            Dim rsAttributes As XmlAttributeCollection = qbXMLMsgsRs.Attributes

            'drill into the response messages
            Dim QBCurrencyList2 As XmlNodeList = qbXMLMsgsRs.SelectNodes("//CurrencyRet")

            'loop through each rec return
            For Each rec As XmlNode In QBCurrencyList2
                Dim tmpQBXMLCurrency As New QBXMLCurrency
                ' Each child element is copied only when present, so a missing element leaves that
                ' field at its default.
                If Not rec.SelectSingleNode("./ListID") Is Nothing Then tmpQBXMLCurrency.ListID = rec.SelectSingleNode("./ListID").InnerText
                If Not rec.SelectSingleNode("./EditSequence") Is Nothing Then tmpQBXMLCurrency.EditSequence = rec.SelectSingleNode("./EditSequence").InnerText
                If Not rec.SelectSingleNode("./Name") Is Nothing Then tmpQBXMLCurrency.Name = rec.SelectSingleNode("./Name").InnerText
                If Not rec.SelectSingleNode("./CurrencyCode") Is Nothing Then tmpQBXMLCurrency.CurrencyCode = rec.SelectSingleNode("./CurrencyCode").InnerText
                If Not rec.SelectSingleNode("./ExchangeRate") Is Nothing Then tmpQBXMLCurrency.ExchangeRate = rec.SelectSingleNode("./ExchangeRate").InnerText

                'add to list
                QBCurrencyList.Add(tmpQBXMLCurrency)
            Next

            'loop through the list of currency and match on the input currencyCode
            If QBCurrencyList.Count > 0 Then
                ' The loop returns on the first match, so when codes repeat the earliest
                ' CurrencyRet in the reply wins.
                For Each tmpCurrency As QBXMLCurrency In QBCurrencyList
                    If tmpCurrency.CurrencyCode.ToLower = currencyCode.ToLower Then
                        Return tmpCurrency.ListID
                    End If
                Next
            End If

        End If

        'default return 
        Return ""
    End Function

    ''' <summary>
    ''' Parses a HostQueryRs reply into QBHostInfo and sets the single-user or multi-user radio
    ''' buttons from the reported file mode. Nothing changes unless exactly one HostQueryRs element
    ''' is present.
    ''' </summary>
    Public Sub setProductFromQBResponse(ByVal response As String)
        Dim qbXmlDoc As New XmlDocument
        qbXmlDoc.LoadXml(response)

        Dim qbxmlMsgsRs As XmlNodeList = qbXmlDoc.GetElementsByTagName("HostQueryRs")
        If qbxmlMsgsRs.Count = 1 Then
            'all successful responses should have a status code of zero
            Dim HostQueryRs As XmlNode = qbxmlMsgsRs.Item(0)
            Dim rsAttributes As XmlAttributeCollection = HostQueryRs.Attributes
            Dim statusCode As String = rsAttributes.GetNamedItem("statusCode").Value
            Dim statusSeverity As String = rsAttributes.GetNamedItem("statusSeverity").Value
            Dim statusMessage As String = rsAttributes.GetNamedItem("statusMessage").Value

            ' Any non-negative status code continues, so warnings with positive codes are parsed
            ' as well as code zero.
            If Convert.ToInt32(statusCode) >= 0 Then
                'drill into each HostRet response element and pull values of interest
                Dim hostReturnList As XmlNodeList = HostQueryRs.SelectNodes("//HostRet")

                Dim iCount As Integer
                For iCount = 0 To hostReturnList.Count - 1
                    Dim hostReturnNode As XmlNode = hostReturnList.Item(iCount)

                    txttoadd = "Supported QBXML Versions: "
                    ' Each SupportedQBXMLVersion overwrites the previous one, so QBHostInfo keeps
                    ' the last version listed. txttoadd collects the full list.
                    For Each QBXMLNode As XmlElement In hostReturnNode.SelectNodes("./SupportedQBXMLVersion")
                        QBHostInfo.SupportedQBXMLVersion = QBXMLNode.InnerText.ToString()
                        txttoadd = txttoadd & " " & QBXMLNode.InnerText.ToString()
                    Next

                    QBHostInfo.ProductName = hostReturnNode.SelectSingleNode("./ProductName").InnerText
                    QBHostInfo.MajorVersion = hostReturnNode.SelectSingleNode("./MajorVersion").InnerText
                    QBHostInfo.MinorVersion = hostReturnNode.SelectSingleNode("./MinorVersion").InnerText
                    ' When QBFileMode or Country is absent, SelectSingleNode returns Nothing and
                    ' InnerText throws. The Catch then logs product, version and qbXML details
                    ' instead of country and file mode, so only one of the two log groups is
                    ' written per host record.
                    Try
                        QBHostInfo.QBFileMode = hostReturnNode.SelectSingleNode("./QBFileMode").InnerText
                        ' An empty file mode is treated the same as SingleUser.
                        If Not QBHostInfo.QBFileMode = "" Then
                            If QBHostInfo.QBFileMode = "SingleUser" Then
                                rb_qb_singleMode.Checked = True
                            Else
                                rb_qb_multiMode.Checked = True
                            End If
                        Else
                            rb_qb_singleMode.Checked = True
                        End If

                        QBHostInfo.Country = hostReturnNode.SelectSingleNode("./Country").InnerText
                        common.writeLogToTalreVo("", "Info", "QuickBooks Version Country Code: " & QBHostInfo.Country, AppLogEnum.App_Info_result, "")
                        common.writeLogToTalreVo("", "Info", "QuickBooks Version File Mode: " & QBHostInfo.QBFileMode, AppLogEnum.App_Info_result, "")
                    Catch ex As Exception
                        ' this catches the exception if you are not running QB enterprise as this value is not present
                        common.writeLogToTalreVo("", "Info", "QuickBooks Product: " & QBHostInfo.ProductName, AppLogEnum.App_Info_result, "")
                        common.writeLogToTalreVo("", "Info", "QuickBooks Major Version: " & QBHostInfo.MajorVersion, AppLogEnum.App_Info_result, "")
                        common.writeLogToTalreVo("", "Info", "QuickBooks Minor Version: " & QBHostInfo.MinorVersion, AppLogEnum.App_Info_result, "")
                        common.writeLogToTalreVo("", "Info", "QuickBooks Highest Support QBXML Version: " & QBHostInfo.SupportedQBXMLVersion, AppLogEnum.App_Info_result, "")
                    End Try
                Next
            End If

        End If

    End Sub

    ''' <summary>
    ''' Parses a CompanyQueryRs reply into QBCompanyInfo and shows the company name on the form,
    ''' continuing on any non-negative status code.
    ''' </summary>
    Public Sub setCompanyInfoFromQBResponse(ByVal response As String)
        Dim qbXmlDoc As New XmlDocument
        qbXmlDoc.LoadXml(response)

        Dim qbxmlMsgsRs As XmlNodeList = qbXmlDoc.GetElementsByTagName("CompanyQueryRs")
        If qbxmlMsgsRs.Count = 1 Then
            'all successful responses should have a status code of zero
            Dim CompanyQueryRs As XmlNode = qbxmlMsgsRs.Item(0)
            Dim rsAttributes As XmlAttributeCollection = CompanyQueryRs.Attributes
            Dim statusCode As String = rsAttributes.GetNamedItem("statusCode").Value
            Dim statusSeverity As String = rsAttributes.GetNamedItem("statusSeverity").Value
            Dim statusMessage As String = rsAttributes.GetNamedItem("statusMessage").Value
            If Convert.ToInt32(statusCode) >= 0 Then
                'drill into each CompanyRet response element and pull values of interest
                Dim companyReturnList As XmlNodeList = CompanyQueryRs.SelectNodes("//CompanyRet")
                Dim iCount As Integer
                For iCount = 0 To companyReturnList.Count - 1
                    Dim companyReturnNode As XmlNode = companyReturnList.Item(iCount)
                    ' The name is stored and displayed before CompanyType is read, so a missing
                    ' CompanyType element still leaves the name set. The empty Catch also ignores
                    ' a missing CompanyName.
                    Try
                        QBCompanyInfo.CompanyName = companyReturnNode.SelectSingleNode("./CompanyName").InnerText
                        lbl_myob_company_name.Text = QBCompanyInfo.CompanyName

                        QBCompanyInfo.CompanyType = companyReturnNode.SelectSingleNode("./CompanyType").InnerText
                    Catch ex As Exception

                    End Try
                    ' These log lines run whether or not the Try above succeeded, so they may log
                    ' values left over from an earlier call.
                    common.writeLogToTalreVo("", "Info", "QuickBooks Company Name: " & QBCompanyInfo.CompanyName, AppLogEnum.App_Info_result, "")
                    common.writeLogToTalreVo("", "Info", "QuickBooks Company Type: " & QBCompanyInfo.CompanyType, AppLogEnum.App_Info_result, "")
                Next
            End If

        End If
    End Sub


    ''' <summary>
    ''' Adds default sections and keys to the shared parsedData and writes them to
    ''' settingsPath\settingsFileName through parser.SaveFile. The saved file reflects everything
    ''' parsedData already held plus these entries.
    ''' </summary>
    Sub buildBlankIniFile()

        parsedData.Sections.AddSection("PROXY")
        parsedData("PROXY").AddKey("ON", "false")
        parsedData("PROXY").AddKey("SERVER", "")
        parsedData("PROXY").AddKey("PORT", "")
        parsedData("PROXY").AddKey("UN", "")
        parsedData("PROXY").AddKey("PASS", "")

        parsedData.Sections.AddSection("VERSION")
        ' The link version is stored as LargeRevision and SmallRevision joined by a dot, so 3 and
        ' 12 give "3.12".
        parsedData("VERSION").AddKey("LINK", LargeRevision & "." & SmallRevision)
        parsedData("VERSION").AddKey("TYPE", "0")
        parsedData("VERSION").AddKey("RUNONCE", "true")
        parsedData("VERSION").AddKey("LOCKDOWN", "false")
        parsedData("VERSION").AddKey("cb_64bit_country", "false")


        parsedData.Sections.AddSection("QuickBooks")
        ' These two keys are added through the overload without a value, unlike the empty-string
        ' keys that follow.
        parsedData("QuickBooks").AddKey("QB_sales_item")
        parsedData("QuickBooks").AddKey("QB_sales_item_nogst")
        parsedData("QuickBooks").AddKey("QB_purchase_item", "")
        parsedData("QuickBooks").AddKey("QB_noGST_purchase_item", "")
        parsedData("QuickBooks").AddKey("QB_freight_item", "")
        parsedData("QuickBooks").AddKey("QB_CIS_item", "")

        parsedData.Sections.AddSection("LOGIN")
        parsedData("LOGIN").AddKey("HOSTID", "0")

        parsedData.Sections.AddSection("LINK")
        parsedData("LINK").AddKey("SELECTED_COMPANY", "0")
        parsedData("LINK").AddKey("cb_clients", "true")
        parsedData("LINK").AddKey("cb_suppliers", "true")
        parsedData("LINK").AddKey("cb_employees", "false")
        parsedData("LINK").AddKey("cb_contractors", "false")
        parsedData("LINK").AddKey("cb_invoices", "true")
        parsedData("LINK").AddKey("cb_payments", "true")
        parsedData("LINK").AddKey("cb_sup_inv", "false")
        parsedData("LINK").AddKey("cb_con_inv", "false")
        parsedData("LINK").AddKey("cb_jobs", "false")
        parsedData("LINK").AddKey("cb_multiple_currencies", "false")
        parsedData("LINK").AddKey("cb_inventory", "false")
        parsedData("LINK").AddKey("cb_tracking", "false")
        parsedData("LINK").AddKey("cb_companyGroups", "false")
        parsedData("LINK").AddKey("cb_individual", "false")
        parsedData("LINK").AddKey("cb_flagondup", "false")
        parsedData("LINK").AddKey("cb_load_dependents", "false")
        parsedData("LINK").AddKey("cb_allow_2011", "false")
        parsedData("LINK").AddKey("cb_skipblanks", "true")
        parsedData("LINK").AddKey("tb_financeChargeCategory", "")
        parsedData("LINK").AddKey("cb_invoice_salesperson", "false")
        parsedData("LINK").AddKey("cb_firstname_clients", "false")
        parsedData("LINK").AddKey("cb_firstname_suppliers", "false")

        parsedData.Sections.AddSection("NUD")
        ' Each cb_ flag in this section is stored next to an nud_ number with the matching suffix.
        parsedData("NUD").AddKey("cb_invoice_clientName", "True")
        parsedData("NUD").AddKey("cb_invoice_totalInc", "True")
        parsedData("NUD").AddKey("nud_invoice_clientName", "1")
        parsedData("NUD").AddKey("nud_invoice_totalInc", "2")

        parsedData("NUD").AddKey("cb_supinvoice_clientName", "True")
        parsedData("NUD").AddKey("cb_supinvoice_supplierNumber", "True")
        parsedData("NUD").AddKey("cb_supinvoice_PONumber", "True")
        parsedData("NUD").AddKey("cb_supinvoice_totalInc", "True")
        parsedData("NUD").AddKey("nud_supinvoice_clientName", "1")
        parsedData("NUD").AddKey("nud_supinvoice_supplierNumber", "2")
        parsedData("NUD").AddKey("nud_supinvoice_PONumber", "3")
        parsedData("NUD").AddKey("nud_supinvoice_totalInc", "4")
        parsedData("NUD").AddKey("nud_supinvoice_totalEx", "5")

        parsedData.Sections.AddSection("DEBUG")
        parsedData("DEBUG").AddKey("ON", "0")


        parser.SaveFile(settingsPath & "\" & settingsFileName, parsedData)
    End Sub

    ''' <summary>
    ''' Resets the data grid, every load and error counter label, the error highlight colours and
    ''' the xml_ counters, then recounts and disables posting until new data is chosen. It always
    ''' returns "done".
    ''' </summary>
    Function clear_grid()
        dgv_view_data.Rows.Clear()
        Search_Data.data_count = 0
        Search_Data.update_label(True, 0)
        ' DoEvents lets the search form's label repaint before the remaining resets run.
        Application.DoEvents()
        Search_Data.datatotalcount = 0
        lbl_clients_loaded.Text = 0
        lbl_sup_loaded.Text = 0
        lbl_emp_loaded.Text = 0
        lbl_inv_loaded.Text = 0
        lbl_invpay_loaded.Text = 0
        lbl_supinv_loaded.Text = 0
        lbl_coninv_loaded.Text = 0
        lbl_inventory_loaded.Text = 0
        lbl_clients_error.Text = 0
        lbl_sup_error.Text = 0
        lbl_emp_error.Text = 0
        lbl_inv_error.Text = 0
        lbl_invpay_error.Text = 0
        lbl_supinv_error.Text = 0
        lbl_coninv_error.Text = 0
        lbl_inventory_error.Text = 0
        lbl_clients_error.BackColor = Color.White
        lbl_sup_error.BackColor = Color.White
        lbl_emp_error.BackColor = Color.White
        lbl_inv_error.BackColor = Color.White
        lbl_invpay_error.BackColor = Color.White
        lbl_supinv_error.BackColor = Color.White
        lbl_coninv_error.BackColor = Color.White
        lbl_inventory_error.BackColor = Color.White
        xml_client_count = 0
        xml_supplier_count = 0
        xml_employee_count = 0
        xml_jobs_count = 0
        xml_contractor_count = 0
        xml_invoices_count = 0
        xml_payments_count = 0
        xml_supinv_count = 0
        xml_coninv_count = 0
        xml_journal_count = 0
        ' The recount runs after the grid has been emptied, so the counts it refreshes start from
        ' zero.
        count_datagrid(True)
        btn_post_data.Enabled = False

        Return "done"
    End Function
    ''' <summary>
    ''' Copies the value "True" from column 3 into column 2 for every row that has it, then recounts
    ''' and shows each category as selected-of-available.
    ''' </summary>
    Private Sub Choose_Selected(sender As Object, e As EventArgs) Handles Button15.Click
        For RowID As Integer = 0 To dgv_view_data.Rows.Count - 1
            ' A row whose cell value cannot be compared is skipped by the empty Catch instead of
            ' ending the loop.
            Try
                If dgv_view_data.Item(3, RowID).Value = "True" Then
                    dgv_view_data.Item(2, RowID).Value = "True"

                End If
            Catch ex As Exception

            End Try

        Next
        count_datagrid(True)
        lbl_clients_loaded.Text = client_count & " of " & U_client_count
        lbl_sup_loaded.Text = supplier_count & " of " & U_supplier_count
        lbl_emp_loaded.Text = employee_count & " of " & U_employee_count
        lbl_inv_loaded.Text = invoice_count & " of " & U_invoice_count
        lbl_invpay_loaded.Text = payment_count & " of " & display_payment_count
        Me.Label17.Text = credit_count & " of " & U_credit_count
        lbl_supinv_loaded.Text = supplierInv_count & " of " & U_supplierInv_count
        lbl_coninv_loaded.Text = contractorInv_count & " of " & U_contractorInv_count
        lbl_inventory_loaded.Text = U_inventory_count & " of " & U_inventory_count
        ' Setting Data_Exists to "Yes" is what lets the Post handler proceed past its no-data
        ' message.
        Data_Exists = "Yes"
        DataTab.SelectedIndex = 0
        tabMain.Show()
        tabMain.Select()
        tabMain.Focus()
    End Sub

    ''' <summary>
    ''' Posts each selected category in a fixed order: clients, suppliers, employees, invoices,
    ''' payments, supplier invoices, contractor invoices, then inventory journals.
    ''' </summary>
    Private Sub Post(sender As Object, e As EventArgs) Handles btn_post_data.Click

        ' stopme is reset at the start. Because it is checked only before each stage, a stop
        ' request takes effect between stages and not inside one.
        stopme = False
        btn_stop.Enabled = True
        btn_stop.Visible = True
        If Data_Exists = "No" Then
            MessageBox.Show("To load data either:" & vbCrLf & " - Use the 'load' button" & vbCrLf & " - or use the 'Search' button to search for data to post", "There is no Data to Post", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Else
            common.disable_buttons()
            ' When V11 is set, the grid is sorted by column 15 before any stage runs, so every
            ' post routine sees rows in that order.
            If V11 Then dgv_view_data.Sort(dgv_view_data.Columns(15), System.ComponentModel.ListSortDirection.Ascending)
            If client_count > 0 And stopme = False Then
                post_clients()
                lbl_clients_loaded.Text = "Done"
            End If

            If supplier_count > 0 And stopme = False Then
                post_suppliers()
                lbl_sup_loaded.Text = "Done"
            End If

            If employee_count > 0 And stopme = False Then
                post_employees()
                lbl_emp_loaded.Text = "Done"
            End If


            If invoice_count > 0 And stopme = False Then
                post_invoices()
                lbl_inv_loaded.Text = "Done"
            End If

            If payment_count > 0 And stopme = False Then
                multi_post_payments()
                lbl_invpay_loaded.Text = "Done"
            End If

            If supplierInv_count > 0 And stopme = False Then
                post_supplierInv()
                lbl_supinv_loaded.Text = "Done"
            End If

            If contractorInv_count > 0 And stopme = False Then
                post_contractorInv()
                lbl_coninv_loaded.Text = "Done"
            End If
            ' Inventory journals post only when the inventory checkbox is ticked, and they are
            ' gated on U_inventory_count rather than on a selected count.
            If cb_inventory.Checked = True Then
                If U_inventory_count > 0 And stopme = False Then
                    post_inventory_journals()
                    lbl_inventory_loaded.Text = "Done"
                End If
            End If
            ' After posting, buttons are re-enabled and the history box is scrolled to its end so
            ' the newest log lines are visible.
            common.enable_buttons()
            btn_stop.Visible = False
            tabSetup.Focus()
            DataTab.SelectedIndex = 2
            txt_history.SelectionStart = txt_history.TextLength
            txt_history.ScrollToCaret()
        End If

    End Sub


    Private Sub Search_Data_Click(sender As Object, e As EventArgs)
        ' The sentinel "Multiples" in company_ID blocks searching until one company has been
        ' chosen.
        If company_ID = "Multiples" Then
            MsgBox("You must choose a talreVo company on the main page first.")
            common.enable_buttons()
        Else
            dgv_view_data.Rows.Clear()
            Search_Data.Show()
        End If

    End Sub


    ''' <summary>
    ''' Tests the remote service connection first and refreshes company_ID only when that test
    ''' passes, then runs the QuickBooks test whatever the outcome.
    ''' </summary>
    Private Sub test_connection(sender As Object, e As EventArgs) Handles btn_test_connection.Click

        common.disable_buttons()
        If common.test_talrevo() Then
            talrevo_changed = False
            company_ID = common.get_company_id()
        End If
        Application.DoEvents()
        common.enable_buttons()
        test_QB()
        getQBCompanyInfo()

    End Sub

    ''' <summary>
    ''' Writes a connection report to txt_test: it detects the QuickBooks version and then reads
    ''' company info. Because v is fixed at 1, it always returns True whatever the test result.
    ''' </summary>
    Public Function test_QB()
        Dim v As Integer = 1
        txt_test.Text &= "-----------------------------------------------" & vbNewLine.ToString
        txt_test.Text &= "TESTING CONNECTION TO QuickBooks" & vbNewLine.ToString
        txt_test.Text &= "Opening communications to QuickBooks..." & vbNewLine.ToString
        Application.DoEvents()

        'call here to get latest QBXML Version into global var QBHostInfo.SupportedQBXMLVersion
        getQBVersion(Nothing)
        ' getQBVersion may itself exit or fall back to AU 6.0, so an empty version here means
        ' detection returned without setting one. The "4.0" default then applies.
        QB_Version = QBHostInfo.SupportedQBXMLVersion
        If QB_Version = "" Then
            txt_test.Text &= "Unable to determine QuickBooks version." & vbCrLf
            common.writeLogToTalreVo("", "Error", "Quckbooks Connection Test: Unable to determine QuickBooks version.", AppLogEnum.Error_Result, "")
            QB_Version = "4.0"
        Else
            txt_test.Text &= "Setting connections for " & QBProductName & vbCrLf
            common.writeLogToTalreVo("", "Info", "Quckbooks Connection Test: Setting connections for " & QBProductName, AppLogEnum.App_Info_result, "")
        End If

        ' A fresh QBCompanyInfo ensures that a name left from an earlier test cannot count as
        ' success.
        QBCompanyInfo = New QBCompanyInfo
        getQBCompanyInfo()
        ' Success needs only one of type or name to be non-empty. On failure no message is added.
        If Not QBCompanyInfo.CompanyType = "" Or Not QBCompanyInfo.CompanyName = "" Then
            txt_test.Text &= "SUCCESSFUL"
            common.writeLogToTalreVo("", "Info", "QuickBooks Connection Test: SUCCESSFUL", AppLogEnum.App_Info_result, "")
            lbl_myob_company_name.Text = QBCompanyInfo.CompanyName
        End If


        Return CBool(v)
    End Function

    ''' <summary>
    ''' Only opens the dialog. The chosen path reaches the text box through the FileOk handler
    ''' below.
    ''' </summary>
    Private Sub Whereis_myofile_Click(sender As Object, e As EventArgs) Handles Button11.Click
        With OpenFileDialog2
            .InitialDirectory = "C:\"

            .Filter = "QuickBooks Company Files (*.qbw)|*.qbw"
            .ShowDialog()
        End With
    End Sub
    ''' <summary>
    ''' FileOk fires only when the user confirms a file, so cancelling leaves the stored path
    ''' unchanged. The same dialog is used by getQBVersion, so this handler also runs during its
    ''' recovery prompt.
    ''' </summary>
    Private Sub OpenFileDialog2_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog2.FileOk
        Dim filePathPath As String = OpenFileDialog2.FileName
        txt_location_of_data_file.Text = filePathPath
    End Sub

    Private Sub Whereis_exefile_Click(sender As Object, e As EventArgs)
        With OpenFileDialog3
            .InitialDirectory = "C:\"
            ' Setting FileName to "*.exe" pre-fills the name box. The chosen file is not read in
            ' this handler.
            .FileName = "*.exe"
            .ShowDialog()
        End With
    End Sub


    Private Sub Match_ID_click(sender As Object, e As EventArgs)
        MsgBox("Sorry - I dont work any more.  See article 57 on help.linkvendor.example for more information as to why", , "I am dont work")

    End Sub

    Private Sub Main_Help_Click(sender As Object, e As EventArgs) Handles btn_main_help.Click

        ' Process.Start hands url_wiki_manual to the shell, which opens it with the system's
        ' default handler.
        System.Diagnostics.Process.Start(url_wiki_manual)


    End Sub


End Class
