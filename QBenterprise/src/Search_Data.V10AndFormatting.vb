' Turns XML server responses that list supplier invoices, contractor invoices and inventory
' journals into typed result objects, then hands each batch to the matching _v11 processing
' routine. Each routine logs a failure instead of throwing it. Each response is decoded, has
' spaced ampersands escaped and is loaded into an XmlDocument. Each record node is then renamed to
' its result class name so XmlSerializer can read it. Small helpers normalise account numbers,
' BSBs, ABNs, dates, addresses and payment terms into NameValueCollections that carry a warning,
' the old value and the new value. update_label and the two show_search routines drive the
' progress and search controls.
Imports System.IO
Imports System.Globalization
Imports System.Xml
Imports System.Xml.Serialization

Partial Public Class Search_Data
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one SupplierInvoiceResult per SupplierInvoice record, attaches its Department
    ''' children and classifies it. The full list goes to process_supplier_invoices_v11 only if
    ''' every record parsed; one failing record sends the whole batch into the Catch.
    ''' </summary>
    Public Sub process_supplier_invoices2(ByVal server_response As String)

        If AccountingLinkMain.debug Then common.write_debug("Start Process Supplier Invoices and Credits")        'DEBUG

        server_response = common.decodeXML(server_response, True)

        ' Only ampersands with a space on each side are escaped, so "A & B" loads. A bare "A&B" is
        ' left as is, makes LoadXml fail and is logged by the Catch.
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            'process supplier invoices

            Dim supplierinvoice As New SupplierInvoiceResult

            Dim doc As New XmlDocument
            doc.LoadXml(server_response)

            ' If the response has no SupplierInvoices element, Item(0) returns Nothing, the
            ' SelectNodes call below throws, and the Catch logs it.
            Dim b As XmlNode = doc.GetElementsByTagName("SupplierInvoices").Item(0)
            Dim xList As IList(Of SupplierInvoiceResult) = New List(Of SupplierInvoiceResult)()

            ' The leading "//" makes the XPath search the whole document from its root, not only
            ' inside b, so SupplierInvoice nodes anywhere in the response are picked up.
            Dim allTheInvoices1 As XmlNodeList = b.SelectNodes("//SupplierInvoice")

            For Each nodeInvoice1 As XmlNode In allTheInvoices1

                Dim xs1 As New XmlSerializer(supplierinvoice.GetType())

                Dim jsonText1 As String = nodeInvoice1.OuterXml.Replace("<SupplierInvoice>", "<SupplierInvoiceResult>").Replace("</SupplierInvoice>", "</SupplierInvoiceResult>")    'search results output the object with the "ContractorInvoice" node name. Deserialize requires the same object name as the class. (SupplierInvoiceResult) so we substitute here.

                ' The renames match only tags written exactly as shown, with no attributes or
                ' whitespace; a root tag carrying attributes keeps its original name.
                jsonText1 = jsonText1.Replace("<ContractorInvoice>", "<SupplierInvoiceResult>").Replace("</ContractorInvoice>", "</SupplierInvoiceResult>")

                supplierinvoice = CType(xs1.Deserialize(New StringReader(jsonText1)), SupplierInvoiceResult)
                ' Keeps the renamed XML text of the record on the result, alongside the parsed
                ' values.
                supplierinvoice.json = jsonText1

                ' "./Department" selects only the direct Department children of this invoice node,
                ' unlike the document-wide "//" searches.
                Dim allTheDepartments As XmlNodeList = nodeInvoice1.SelectNodes("./Department")
                Dim i_allTheDepartments As IList(Of SupplierInvoiceDepartmentResult) = New List(Of SupplierInvoiceDepartmentResult)()
                For Each allTheDepartment As XmlNode In allTheDepartments
                    Dim i_SupplierInvoiceDepartmentResult As New SupplierInvoiceDepartmentResult        'not working if this is declared outside the loop.
                    Dim xs_d As New XmlSerializer(i_SupplierInvoiceDepartmentResult.GetType())
                    Dim jsonText As String = allTheDepartment.OuterXml.Replace("<Department>", "<SupplierInvoiceDepartmentResult>").Replace("</Department>", "</SupplierInvoiceDepartmentResult>")    'search results output the object with the "Department" node name. Deserialize requires the same object name as the class (SupplierInvoiceDepartmentResult) so we substitute here.
                    i_SupplierInvoiceDepartmentResult = CType(xs_d.Deserialize(New StringReader(jsonText)), SupplierInvoiceDepartmentResult)
                    i_allTheDepartments.Add(i_SupplierInvoiceDepartmentResult)
                Next
                ' Departments is replaced with the freshly parsed list, so an invoice with no
                ' Department children gets an empty list rather than Nothing.
                supplierinvoice.Departments = i_allTheDepartments

                ' Classification is a case-sensitive substring test applied in order. "Contractor"
                ' wins first, any other text containing "Invoice" is a supplier invoice, and
                ' everything else, for example "Credit Note", is a supplier credit. If InvoiceType
                ' is Nothing, Contains throws and the whole batch is abandoned.
                If supplierinvoice.InvoiceType.Contains("Contractor") Then
                    supplierinvoice.Type = "Contractor Invoice"
                Else
                    If supplierinvoice.InvoiceType.Contains("Invoice") Then
                        supplierinvoice.Type = "Supplier Invoice"
                    Else
                        supplierinvoice.Type = "Supplier Credit"
                    End If
                End If

                xList.Add(supplierinvoice)
            Next
            'Process Suppler invoices and Credits
            process_supplier_invoices_v11(xList)

        Catch ex As Exception
            ' Every failure lands here, from parsing through process_supplier_invoices_v11 itself.
            ' Nothing is rethrown, so the caller learns of a failed batch only through this log
            ' and txttoadd.
            AccountingLinkMain.txttoadd = "Error Processing Supplier Invoices: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
        End Try

    End Sub

    ''' <summary>
    ''' Runs the same pipeline as process_supplier_invoices2 but reads ContractorInvoices and
    ''' ContractorInvoice nodes. It then reuses process_supplier_invoices_v11, so both kinds share
    ''' one processing path.
    ''' </summary>
    Public Sub process_contractor_invoices2(ByVal server_response As String)

        If AccountingLinkMain.debug Then common.write_debug("Start Process Contractor Invoices")        'DEBUG

        server_response = common.decodeXML(server_response, True)

        server_response = Replace(server_response, " & ", " &amp; ")

        Try

            'process contractor invoices

            Dim supplierinvoice As New SupplierInvoiceResult

            Dim doc As New XmlDocument
            doc.LoadXml(server_response)

            ' As in the supplier routine, a missing ContractorInvoices element gives Nothing here,
            ' and the next SelectNodes throws into the Catch.
            Dim b As XmlNode = doc.GetElementsByTagName("ContractorInvoices").Item(0)
            Dim xList As IList(Of SupplierInvoiceResult) = New List(Of SupplierInvoiceResult)()

            Dim allTheInvoices1 As XmlNodeList = b.SelectNodes("//ContractorInvoice")

            For Each nodeInvoice1 As XmlNode In allTheInvoices1

                Dim xs1 As New XmlSerializer(supplierinvoice.GetType())
                Dim jsonText1 As String = nodeInvoice1.OuterXml.Replace("<ContractorInvoice>", "<SupplierInvoiceResult>").Replace("</SupplierInvoice>", "</SupplierInvoiceResult>")  'search results output the object with the "ContractorInvoice" node name. Deserialize requires the same object name as the class. (SupplierInvoiceResult) so we substitute here.
                ' These ContractorInvoice open and close renames turn each record root into
                ' SupplierInvoiceResult for the serializer.
                jsonText1 = jsonText1.Replace("<ContractorInvoice>", "<SupplierInvoiceResult>").Replace("</ContractorInvoice>", "</SupplierInvoiceResult>")
                supplierinvoice = CType(xs1.Deserialize(New StringReader(jsonText1)), SupplierInvoiceResult)
                supplierinvoice.json = jsonText1

                Dim allTheDepartments As XmlNodeList = nodeInvoice1.SelectNodes("./Department")
                Dim i_allTheDepartments As IList(Of SupplierInvoiceDepartmentResult) = New List(Of SupplierInvoiceDepartmentResult)()
                For Each allTheDepartment As XmlNode In allTheDepartments
                    Dim i_SupplierInvoiceDepartmentResult As New SupplierInvoiceDepartmentResult        'not working if this is declared outside the loop.
                    Dim xs_d As New XmlSerializer(i_SupplierInvoiceDepartmentResult.GetType())
                    Dim jsonText As String = allTheDepartment.OuterXml.Replace("<Department>", "<SupplierInvoiceDepartmentResult>").Replace("</Department>", "</SupplierInvoiceDepartmentResult>")    'search results output the object with the "Department" node name. Deserialize requires the same object name as the class (SupplierInvoiceDepartmentResult) so we substitute here.
                    i_SupplierInvoiceDepartmentResult = CType(xs_d.Deserialize(New StringReader(jsonText)), SupplierInvoiceDepartmentResult)
                    i_allTheDepartments.Add(i_SupplierInvoiceDepartmentResult)
                Next
                supplierinvoice.Departments = i_allTheDepartments

                ' The InvoiceType text is not consulted here, so every record inside
                ' ContractorInvoices is typed "Contractor Invoice".
                supplierinvoice.Type = "Contractor Invoice"     'Since we already know the type 

                xList.Add(supplierinvoice)
            Next
            'Process Suppler invoices and Credits as a Supplier Invoice
            process_supplier_invoices_v11(xList)

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Supplier Invoices: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
        End Try

    End Sub

    ''' <summary>
    ''' Reads an inventory journal response. If it carries an Errors element, each Error is logged
    ''' and nothing else is processed; otherwise every InventoryJounal node is deserialized and the
    ''' list goes to process_inventory_journals_v11.
    ''' </summary>
    Public Sub process_inventory_journals2(ByVal server_response As String)
        If AccountingLinkMain.debug Then common.write_debug("Start Process Inventory Journals")        'DEBUG

        server_response = common.decodeXML(server_response, True)
        server_response = Replace(server_response, " & ", " &amp; ")

        Try
            Dim xmlDoc As XmlDocument
            Dim errorNodes As XmlNodeList
            Dim InventoryJournals As XmlNodeList

            Dim thisInventoryJournal As New InventoryJournalResult
            Dim allTheInventoryJournals As IList(Of InventoryJournalResult) = New List(Of InventoryJournalResult)()

            Dim thiserror As New ErrorResult
            Dim allTheErrors As IList(Of ErrorResult) = New List(Of ErrorResult)()

            xmlDoc = New XmlDocument()

            xmlDoc.LoadXml(server_response)

            Dim ErrorList As XmlNodeList = xmlDoc.GetElementsByTagName("Errors")

            ' Any Errors element, even an empty one, takes this branch and ends the routine, so a
            ' response that mixes errors and journals never reaches journal processing.
            If ErrorList.Count > 0 Then
                ' "//Error" searches the whole document, so Error elements outside the first
                ' Errors block are logged too.
                errorNodes = ErrorList.Item(0).SelectNodes("//Error")
                For Each nodError As XmlNode In errorNodes
                    Dim xs As New XmlSerializer(thiserror.GetType())   'deserialize functions
                    Dim jsonText As String = nodError.OuterXml.Replace("<Error>", "<ErrorResult>").Replace("</Error>", "</ErrorResult>")
                    thiserror = CType(xs.Deserialize(New StringReader(jsonText)), ErrorResult)
                    thiserror.json = jsonText
                    ' Server-reported errors are logged as Failed_Result, which keeps them apart
                    ' from the local exceptions that the Catch below logs as Error_Result.
                    common.writeLogToTalreVo("", "Error", thiserror.ErrorType & " :: " & thiserror.Message, AppLogEnum.Failed_Result, "")
                Next
                Exit Sub
            Else
                'process InventoryJournals
                InventoryJournals = xmlDoc.GetElementsByTagName("InventoryJournals").Item(0).SelectNodes("//InventoryJounal")

                For Each nodeInventoryJournal As XmlNode In InventoryJournals
                    Dim xs As New XmlSerializer(thisInventoryJournal.GetType())   'deserialize functions
                    Dim jsonText As String = nodeInventoryJournal.OuterXml.Replace("<InventoryJounal>", "<InventoryJournalResult>").Replace("</InventoryJounal>", "</InventoryJournalResult>")
                    thisInventoryJournal = CType(xs.Deserialize(New StringReader(jsonText)), InventoryJournalResult)
                    thisInventoryJournal.json = jsonText
                    allTheInventoryJournals.Add(thisInventoryJournal)
                Next

                process_inventory_journals_v11(allTheInventoryJournals)
            End If

        Catch ex As Exception
            AccountingLinkMain.txttoadd = "Error Processing Inventory Journals: " & ex.Message
            common.writeLogToTalreVo("", "Error", AccountingLinkMain.txttoadd, AppLogEnum.Error_Result, "")
        End Try

    End Sub

    ''' <summary>
    ''' Strips dashes and spaces, then either caps the result at 9 characters or marks a non-numeric
    ''' value. For example, "123-456-7890" becomes "1234567890", which is 10 long, so newValue is
    ''' "123456789" with a truncation warning. An empty string passes through with no warning.
    ''' </summary>
    Public Function formatAccountNo(ByVal thisString As String)

        Dim retBuilder As New System.Collections.Specialized.NameValueCollection
        retBuilder.Add("warning", "")
        retBuilder.Add("oldValue", thisString)
        retBuilder.Add("newValue", "")

        Try

            If thisString <> "" Then

                thisString = thisString.Replace("-", "")
                thisString = thisString.Replace(" ", "")

                ' The numeric test runs only in the Else branch, so a value longer than 9
                ' characters is truncated without being checked for digits.
                If thisString.Length > 9 Then
                    thisString = thisString.Substring(0, 9)
                    retBuilder("warning") = "WARNING - Bank Account number '" & thisString & "' is too long. Truncated to 9 numbers." & vbNewLine
                Else
                    If Not IsNumeric(thisString) Then
                        retBuilder("warning") = "WARNING - Bank Account number '" & thisString & "' is invalid. Must be 9 numbers. Bank account number will not be imported." & vbNewLine
                        ' newValue becomes the literal "Invalid" while oldValue still holds the
                        ' caller's text, so a rejected number shows in both this value and the
                        ' warning.
                        thisString = "Invalid"
                    End If
                End If

            End If

        Catch ex As Exception
        End Try

        retBuilder("newValue") = thisString

        Return retBuilder

    End Function

    ''' <summary>
    ''' Returns the input unchanged as both oldValue and newValue with an empty warning, giving BSBs
    ''' the same result shape as the other format functions.
    ''' </summary>
    Public Function formatBSB(ByVal thisString As String)

        Dim retBuilder As New System.Collections.Specialized.NameValueCollection
        retBuilder.Add("warning", "")
        retBuilder.Add("oldValue", thisString)
        retBuilder.Add("newValue", "")

        retBuilder("newValue") = thisString

        Return retBuilder

    End Function

    ''' <summary>
    ''' Maps a day count and a term type to PaymentIsDue and BalanceDueDays codes. 0 days gives code
    ''' 0 with no days; a positive count gives code 4 with "month" and code 2 with "invoice", both
    ''' carrying the count. For example, 30 and "invoice" give "2" and "30". Any other type, or a
    ''' negative count, leaves both values empty.
    ''' </summary>
    Public Function getPaymentTerms(ByVal days As Integer, ByVal type As String)

        Dim retBuilder As New System.Collections.Specialized.NameValueCollection
        retBuilder.Add("PaymentIsDue", "")
        retBuilder.Add("BalanceDueDays", "")

        If days = "0" Then 'due on reciept of invoice options.
            retBuilder("PaymentIsDue") = "0"
            retBuilder("BalanceDueDays") = ""
        ElseIf days > "0" And type = "month" Then
            retBuilder("PaymentIsDue") = "4"
            retBuilder("BalanceDueDays") = days
        ElseIf days > "0" And type = "invoice" Then
            retBuilder("PaymentIsDue") = "2"
            retBuilder("BalanceDueDays") = days
        End If

        Return retBuilder
        'PaymentIsDue (AAD.Payment Is Due) DEFAULT 3 - options: 0=day of month follow, 1=days after e.o.m., 2=days after invoice date, 3=COD, 4=NET, 5=prox
        'BalanceDueDays (AAD.Balance Due Days) DEFAULT 0 this value should correspond to the above and is the number of days to be added to the above option give.

    End Function

    ''' <summary>
    ''' Removes spaces and dashes only when the input is longer than 11 characters. So "12 345 678
    ''' 901" becomes "12345678901", while "123-45" is returned as given. There is no Try here, so a
    ''' Nothing input throws on Length.
    ''' </summary>
    Public Function formatABN(ByVal thisString As String)

        Dim retBuilder As New System.Collections.Specialized.NameValueCollection
        retBuilder.Add("warning", "")
        retBuilder.Add("oldValue", thisString)
        retBuilder.Add("newValue", "")

        If thisString.Length > 11 Then
            thisString = thisString.Replace(" ", "")
            thisString = thisString.Replace("-", "")
        End If

        retBuilder("newValue") = thisString

        Return retBuilder

    End Function

    ''' <summary>
    ''' Splits an address on line breaks into at most four lines. replace_enters first turns every
    ''' line-break form into vbCrLf, so mixed endings split the same way. The count from
    ''' common.CharCount picks how many parts are copied: with 2 breaks, three lines fill Address1
    ''' to Address3 and Address4 stays empty. Text with no break goes whole into Address1.
    ''' </summary>
    Public Function myobAddressFormat(ByVal address As String, ByVal type As String) ' type = conatc or postal

        Dim retBuilder As New System.Collections.Specialized.NameValueCollection
        retBuilder.Add("warning", "")
        retBuilder.Add("Address1", "")
        retBuilder.Add("Address2", "")
        retBuilder.Add("Address3", "")
        retBuilder.Add("Address4", "")

        address = replace_enters(address, vbCrLf)
        If address.Contains(vbCrLf) Then
            'need to split by enter and if greater than 4 entries throw out the rest
            Dim enters As Short
            enters = common.CharCount(address, vbCrLf, False)
            Dim tmparr() As String = Split(address, vbCrLf)
            If enters = 1 Then
                retBuilder("Address1") = tmparr(0)
                retBuilder("Address2") = tmparr(1)
                retBuilder("Address3") = ""
                retBuilder("Address4") = ""
            ElseIf enters = 2 Then
                retBuilder("Address1") = tmparr(0)
                retBuilder("Address2") = tmparr(1)
                retBuilder("Address3") = tmparr(2)
                retBuilder("Address4") = ""
            Else
                retBuilder("Address1") = tmparr(0)
                retBuilder("Address2") = tmparr(1)
                retBuilder("Address3") = tmparr(2)
                retBuilder("Address4") = tmparr(3)
            End If
            If enters > 3 Then
                retBuilder("warning") = "WARNING - Only the first 4 lines of the " & type & " Address will be Transfered" & vbNewLine
            End If
        Else
            retBuilder("Address1") = address
        End If

        Return retBuilder

    End Function

    ''' <summary>
    ''' Parses the text as a date and returns it in newValue as year-month-day with dashes.
    ''' Unparseable text comes back unchanged with the warning "Invalid Date Format". Null or empty
    ''' input comes back unchanged with no warning.
    ''' </summary>
    Public Function formatDate(ByVal thisString As String, Optional forsimPRO As Boolean = False)

        If String.IsNullOrEmpty(thisString) Then Return New System.Collections.Specialized.NameValueCollection From {{"warning", ""}, {"oldValue", thisString}, {"newValue", thisString}}

        Dim thisdate As DateTime = Now()
        Dim provider As CultureInfo = New CultureInfo("en-AU")

        provider.DateTimeFormat.DateSeparator = "-"
        provider.DateTimeFormat.ShortDatePattern = "yyyy\-MM\-dd"

        Try
            ' DateTime.Parse without a format provider uses the current thread culture, so
            ' ambiguous day and month order is read according to the machine's regional settings.
            thisdate = DateTime.Parse(thisString)
            ' The escaped dashes in the format string are literal, so the output uses dashes
            ' whatever the culture's date separator is.
            Return New System.Collections.Specialized.NameValueCollection From {{"warning", ""}, _
                                    {"oldValue", thisString}, _
                                    {"newValue", thisdate.ToString("yyyy\-MM\-dd")}}

        Catch ex As Exception
            Return New System.Collections.Specialized.NameValueCollection From {{"warning", "Invalid Date Format"}, _
                        {"oldValue", thisString}, _
                        {"newValue", thisString}}

        End Try

    End Function

    ''' <summary>
    ''' Replaces every line-break form with withWhat, a space by default: real CR and LF characters
    ''' as well as the text sequences \n, \r\n and \r. Each form is first swapped for a long marker
    ''' string, and only the marker is replaced at the end. This way a withWhat of vbCrLf, as
    ''' myobAddressFormat passes, is not consumed by the later replacements.
    ''' </summary>
    Public Function replace_enters(ByVal thistext As String, Optional ByVal withWhat As String = " ")

        Dim replaced As Object = "$#%$@#@$#$#%&(*(*#*$$%#&%*#$*@(#$&@#$@#)$)@*#($*#(&%#$*(@#*$&@#(*$@(#&$@#(*%&#$$@)$(@#"

        thistext = thistext.Replace(vbCrLf, replaced)
        thistext = thistext.Replace(Chr(10), replaced)
        thistext = thistext.Replace(Chr(13), replaced)

        ' In VB these literals are a backslash followed by a letter, not control characters, so
        ' these lines handle line breaks that appear as escaped text.
        thistext = thistext.Replace("\n", replaced)
        thistext = thistext.Replace("\r\n", replaced)
        thistext = thistext.Replace("\r", replaced)

        thistext = thistext.Replace(vbCr, replaced)
        thistext = thistext.Replace(vbCrLf, replaced)
        thistext = thistext.Replace(vbLf, replaced)
        thistext = thistext.Replace(Environment.NewLine, replaced)

        thistext = thistext.Replace(vbCrLf, replaced)
        thistext = thistext.Replace(replaced, withWhat)

        Return thistext

    End Function

    ''' <summary>
    ''' Advances the progress display. On every thismod-th count, read from lbl_data_found before
    ''' incrementing, it moves ProgressBar1 to data_count and pumps window messages. If update is
    ''' set, data_count then grows by one, and the label shows it alone or as "n of datatotalcount"
    ''' when count is non-zero. Errors are swallowed and the result is always True.
    ''' </summary>
    Public Function update_label(Optional update As Boolean = True, Optional count As Integer = 0)
        Try
            If AccountingLinkMain.lbl_data_found.Text = "" Then AccountingLinkMain.lbl_data_found.Text = "0"

            ' Clamping thismod to 1..30 keeps the Mod below from dividing by zero and refreshes
            ' the bar at least every 30 records.
            If thismod < 1 Then thismod = 1
            If thismod > 30 Then thismod = 30


            Dim mod_count As String = AccountingLinkMain.lbl_data_found.Text
            ' For example, label "12 of 40" has "of" at index 3, so Substring(0, 2) gives "12" and
            ' drops the space before "of".
            If mod_count.IndexOf("of") > 0 Then
                mod_count = mod_count.Substring(0, mod_count.IndexOf("of") - 1)
            End If

            If CType(mod_count, Integer) Mod thismod = 0 Then
                Try
                    ' Assigning a value outside the bar's Minimum to Maximum range throws
                    ' ArgumentOutOfRangeException, so the Catch pins the bar to Maximum instead.
                    AccountingLinkMain.ProgressBar1.Value = data_count
                Catch ex As Exception
                    AccountingLinkMain.ProgressBar1.Value = AccountingLinkMain.ProgressBar1.Maximum
                End Try

                ' DoEvents lets the form repaint during a long import loop; calling it only on
                ' every thismod-th record keeps those repaints infrequent.
                Application.DoEvents()
            End If

            If update Then
                If count = 0 Then
                    data_count += 1
                    AccountingLinkMain.lbl_data_found.Text = data_count
                Else
                    data_count += 1
                    AccountingLinkMain.lbl_data_found.Text = data_count & " of " & datatotalcount
                End If
            End If
        Catch ex As Exception
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Sets up the search panel for a free-text search: shows the text box and hides both date
    ''' pickers and their labels. The search note and options group are shown only when
    ''' AccountingLinkMain.V11 is set. Always returns True.
    ''' </summary>
    Public Function show_search_text(ByVal labeltext As String)

        Label32.Visible = True
        Label32.Text = "2) Enter " & labeltext & " to Search"
        txt_search.Visible = True
        dtp_date1.Visible = False
        dtp_date2.Visible = False
        Label33.Visible = False
        Label34.Visible = False

        'V11 need first name / last name - myob. Company name - QB
        If AccountingLinkMain.V11 Then
            lbl_searhNote.Visible = True
            gb_searchOptions.Visible = True
        Else
            lbl_searhNote.Visible = False
            gb_searchOptions.Visible = False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Sets up the search panel for a date-range search, the counterpart of show_search_text: shows
    ''' both date pickers and their labels and hides the text box. The search note and options group
    ''' are always hidden, whatever V11 holds.
    ''' </summary>
    Public Function show_search_daterange(ByVal labeltext As String)

        Label32.Visible = True
        Label32.Text = "2) Select From and to dates to Search for " & labeltext
        txt_search.Visible = False
        dtp_date1.Visible = True
        dtp_date2.Visible = True
        Label33.Visible = True
        Label34.Visible = True

        'V11 need first name / last name - myob. Company name - QB
        lbl_searhNote.Visible = False
        gb_searchOptions.Visible = False

        Return True

    End Function


End Class
