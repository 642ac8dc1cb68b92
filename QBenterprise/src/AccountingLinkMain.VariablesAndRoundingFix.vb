' Holds the form's shared state and three kinds of helper: recursive copying and renaming of
' registry subkeys, a routine that compares one QuickBooks transaction's total with a supplied
' amount and adds a rounding line to cancel the difference, and a vendor-type lookup that creates
' the type when it is missing. Both QuickBooks routines build qbXML as strings, send them through
' getQBReply, detect failure with getQBError or by searching the reply for status attributes, and
' read results with XmlDocument. They take the qbXML version, country mode and rounding items from
' QBHostInfo, so it must be filled before either is called. They report through the shared common
' helper and the debug flag.
Imports Newtonsoft.Json
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports IniParser
Imports System.Management
Imports System.Xml
Partial Public Class AccountingLinkMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Key Variables"
    ''' <summary>
    ''' Shared helper that this file uses for XML escaping (correctXML), for logging
    ''' (writeLogToTalreVo) and for debug output (write_debug).
    ''' </summary>
    Dim common As New Common
    Private WithEvents MYOBTest_worker As ComponentModel.BackgroundWorker
    Public V11 As Boolean = False
    ''' <summary>
    ''' Matches any single character that is not an ASCII digit, so Replace with an empty string
    ''' reduces text like "v13.0 R2" to "1302".
    ''' </summary>
    Dim RegexObj As New Regex("[^0-9]")
    Dim doClose As Boolean = False
    ''' <summary>
    ''' Both revision strings are read from splashscreen once, when this form instance is
    ''' constructed.
    ''' </summary>
    Public LargeRevision As String = splashscreen.LargeRevision
    Public SmallRevision As String = splashscreen.SmallRevision
    Dim LargeRevision_toupgrade As String = ""
    Dim SmallRevision_toupgrade As String = ""
    Public accountingLinkType As String = "QuickBooks"
    Dim QBProductName As String = ""
    Dim MajorVersion As String = ""
    Dim MinorVersion As String = ""
    Public QBCompanyInfo As QBCompanyInfo = New QBCompanyInfo
    Public QBHostInfo As QBHostInfo = New QBHostInfo
    Public talreVoConnectionInfo As talreVoConnectionInfo = New talreVoConnectionInfo
    Dim states As ArrayList = New ArrayList
    ''' <summary>
    ''' New String(0) {} makes a one-element array holding Nothing, not an empty one, so Length is 1
    ''' before any data is stored.
    ''' </summary>
    Public QBTerms_datedriven() As String = New String(0) {}
    Public QBTerms_standard() As String = New String(0) {}
    Public url_wiki_manual As String = "http://help.talrevo.co/?p=56"
    Dim url_wiki_setup As String = "http://help.talrevo.co/?p=56#setup"
    Dim lockdown As Boolean = False
    ''' <summary>
    ''' When True, QBroundingfix also writes amounts and failure detail through common.write_debug;
    ''' the log entries are written either way.
    ''' </summary>
    Public debug As Boolean = False
    Public stopme As Boolean = False

    Dim selectedCompany As String = ""
    Dim filtered As Boolean = False

#End Region
    Public settingsFileName As String = "qbSettings.ini"
    Dim PrintFont As Font = New System.Drawing.Font("Arial", 10)


    Public talreVoVersion As talreVoVersionInfo = New talreVoVersionInfo

    Public v11TranslateCommands As Collections.Specialized.NameValueCollection = New Collections.Specialized.NameValueCollection()

#Region "Sync Variables"
    ''' <summary>
    ''' These export buffers also start with one Nothing slot, so Length is 1 until they are
    ''' reassigned.
    ''' </summary>
    Dim exportClientLines() As String = New String(0) {}
    Dim exportClientLines2() As String = New String(0) {}

    Dim exportSupplierLines() As String = New String(0) {}
    Dim exportSupplierLines2() As String = New String(0) {}

    Dim exportEmployeetLines() As String = New String(0) {}
    Dim exportEmployeetLines2() As String = New String(0) {}

    Public clientIDs As ArrayList = New ArrayList
    Public supplierIDs As ArrayList = New ArrayList
    Public contractorIDs As ArrayList = New ArrayList
    Public employeeIDs As ArrayList = New ArrayList
    Public invoiceIDs As ArrayList = New ArrayList

    Dim postclientIDs As ArrayList = New ArrayList
    Dim postsupplierIDs As ArrayList = New ArrayList
    Dim postcontractorIDs As ArrayList = New ArrayList
    Dim postemployeeIDs As ArrayList = New ArrayList
    Public postinvoiceIDs As ArrayList = New ArrayList
#End Region


    Dim thisStopwatch As New Stopwatch
    Dim thisTimer As New Timer
    Dim totalTimeUpdateBGWorker As ComponentModel.BackgroundWorker = New ComponentModel.BackgroundWorker
    Dim stopExecution As Boolean = False

    Dim hold_talrevo_user As String = ""
    Dim hold_talrevo_pass As String = ""
    Dim hold_Host As String = ""

    Dim simPROlite_webaddress As String = "https://simproliteuk.talrevo.co"
    Dim simPROstreamline_webaddress As String = "https://streamline.talrevo.co"
    ''' <summary>
    ''' An upper bound of 100 gives 101 slots, indices 0 through 100.
    ''' </summary>
    Public company_ID_Array(100) As String
    Public company_Name(100) As String
    Public simprolite_ID As String = ""
    '* Determine the Program Files directory
    Dim program_files As String = My.Computer.FileSystem.SpecialDirectories.ProgramFiles


    Dim inputTitle As String = "Please enter your talreVo password"
    Dim flag_client As Boolean = True
    Dim flag_supinv As Boolean = True
    Dim flag_con As Boolean = True
    Dim flag_invoice As Boolean = True
    Dim flag_payment As Boolean = True
    Dim flag_job As Boolean = True
    Dim flag_sup As Boolean = True
    Dim flag_coninv As Boolean = True
    Public talrevo_changed As Boolean = True


    ''' <summary>
    ''' QBroundingfix overwrites this with the last status line or exception message, so a caller
    ''' that reads it after the call sees that text.
    ''' </summary>
    Public txttoadd As String = ""
    Public tab As String = "     "

    Dim display_payment_count As Integer = 0
    Dim inv_journal_track As String = ""

    Public xmlRequests As Dictionary(Of String, String) = New Dictionary(Of String, String)

    Public xml_client As String = ""
    Public xml_supplier As String = ""
    Public xml_employee As String = ""
    Public xml_contractor As String = ""
    Public xml_invoices As String = ""
    Public xml_payments As String = ""
    Public xml_supinv As String = ""
    Public xml_coninv As String = ""
    Public xml_jobs As String = ""
    Public xml_journal As String = ""

    Public xml_client_count As Integer = 0
    Public xml_supplier_count As Integer = 0
    Public xml_employee_count As Integer = 0
    Public xml_jobs_count As Integer = 0
    Public xml_contractor_count As Integer = 0
    Public xml_invoices_count As Integer = 0
    Public xml_payments_count As Integer = 0
    Public xml_supinv_count As Integer = 0
    Public xml_coninv_count As Integer = 0
    Public xml_journal_count As Integer = 0
    Public invoice_lines_count As Integer = 0
    ''' <summary>
    ''' One-element arrays like the others above; index 0 starts as Nothing.
    ''' </summary>
    Dim all_missing_invoices As String() = New String(0) {}
    Dim all_missing_clients As String() = New String(0) {}
    Public parser As New FileIniDataParser()
    Dim appDataPath As String = ""
    Public settingsPath As String = ""

    Public isMultiHost As Boolean = False
    Public hostKeys As ArrayList = New ArrayList
    Dim tempSelectedCompany As String = ""

    Dim QBTerms As List(Of QBXMLTerms) = New List(Of QBXMLTerms)
    Dim QBCurrencies As List(Of QBXMLCurrency) = New List(Of QBXMLCurrency)

    Dim QBPaymentDataExtensionString As String = "Mdsa77Sd62"
    Dim QBPaymentDataExtensionGUID As String = ""


    Function backup_registry()
        Return True
    End Function

#Region "Helper Functions"

    ''' <summary>
    ''' Copies the subkey keyNameToCopy under ParentKey to newKeyName under NewParentKey, with every
    ''' value and nested subkey. CreateSubKey opens the destination if it already exists, so values
    ''' with matching names are overwritten and other values stay.
    ''' </summary>
    Function CopyKey(ByVal ParentKey As Microsoft.Win32.RegistryKey, ByVal NewParentKey As Microsoft.Win32.RegistryKey, ByVal keyNameToCopy As String, ByVal newKeyName As String)
        'Create a new subkey and open the subkey to copy
        Using destinationKey As Microsoft.Win32.RegistryKey = NewParentKey.CreateSubKey(newKeyName)
            ' OpenSubKey returns Nothing for a missing name, so the source subkey must exist or
            ' the recursive copy fails on its first member access.
            Using sourceKey As Microsoft.Win32.RegistryKey = ParentKey.OpenSubKey(keyNameToCopy)
                'Call my recursive function to copy all the subkeys and values.
                RecurseCopyKey(sourceKey, destinationKey)
            End Using
        End Using
        ' Always True; any failure surfaces as an exception from the registry calls instead of a
        ' False result.
        Return True
    End Function
    ''' <summary>
    ''' Renames by copying and then deleting, in that order, so the data exists under the new name
    ''' before the old tree is removed. ParentKey must be opened writable for DeleteSubKeyTree. If
    ''' the copy throws, the delete is never reached and the old key stays.
    ''' </summary>
    Function RenameSubKey(ByVal ParentKey As Microsoft.Win32.RegistryKey, ByVal newParentKey As Microsoft.Win32.RegistryKey, ByVal subKeyName As String, ByVal newSubKeyName As String)
        'Copy the old key to a new name key.
        CopyKey(ParentKey, newParentKey, subKeyName, newSubKeyName)
        'Delete the old Key
        ParentKey.DeleteSubKeyTree(subKeyName)
        Return True
    End Function
    ''' <summary>
    ''' Depth-first copy: first all values of sourceKey, then each child key, which is opened,
    ''' created at the destination and copied by a recursive call before the next sibling.
    ''' </summary>
    Function RecurseCopyKey(ByVal sourceKey As Microsoft.Win32.RegistryKey, ByVal destinationKey As Microsoft.Win32.RegistryKey)
        Dim valueName As String
        Dim objValue As Object
        Dim valKind As Microsoft.Win32.RegistryValueKind
        Dim subkey As String
        'Copy all the values from current key 
        For Each valueName In sourceKey.GetValueNames()
            objValue = sourceKey.GetValue(valueName)
            ' The value kind is read and passed to SetValue so that, for example, a DWORD stays a
            ' DWORD and is not stored as a string.
            valKind = sourceKey.GetValueKind(valueName)
            destinationKey.SetValue(valueName, objValue, valKind)
        Next
        'Loop through the subkeys and call this function recursively
        For Each subkey In sourceKey.GetSubKeyNames()
            ' Each pair of child handles is closed by Using as soon as that branch is copied, so
            ' only one chain of handles per level is open at a time.
            Using scrKey As Microsoft.Win32.RegistryKey = sourceKey.OpenSubKey(subkey)
                Using dskKey As Microsoft.Win32.RegistryKey = destinationKey.CreateSubKey(subkey)
                    RecurseCopyKey(scrKey, dskKey)
                End Using
            End Using
        Next
        Return True
    End Function
    ''' <summary>
    ''' Looks up one transaction of the given type by reference number and computes QuickBooks total
    ''' minus incGSTamount, rounded to cents. When the difference is not zero, it sends a Mod
    ''' request that keeps the existing lines and adds one "Rounding Adjustment" line of the
    ''' opposite sign. Returns "nai" when the lookup does not succeed or the Mod fails, "error" on
    ''' any exception, and "" otherwise, including when no reference matches or the difference is
    ''' zero.
    ''' </summary>
    Public Function QBroundingfix(invoice As String, incGSTamount As Double, Optional type As String = "Invoice", Optional card As String = Nothing)


        ' Only invoice references lose leading zeros, e.g. "000123" becomes "123"; the same
        ' trimmed value is used both in the query and in the exact comparison below.
        If type = "Invoice" Then invoice = invoice.TrimStart("0")
        Dim reply As String = ""

        reply = reply & "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>"
        reply = reply & "<?qbxml version=" & Chr(34) & QBHostInfo.SupportedQBXMLVersion & Chr(34) & "?>"
        reply = reply & "<QBXML>"
        reply = reply & "<QBXMLMsgsRq onError=" & Chr(34) & "stopOnError" & Chr(34) & ">"
        reply = reply & "<" & type & "QueryRq>"
        ' Bills and vendor credits are filtered by vendor full name plus a Contains match on the
        ' reference, so several transactions can come back; the other types query an exact
        ' RefNumber.
        If type = "VendorCredit" Or type = "Bill" Then
            reply = reply & "<EntityFilter>"
            reply += "<FullName>" & common.correctXML(card) & "</FullName>"
            reply = reply & "</EntityFilter>"
            reply = reply & "<RefNumberFilter>"
            reply = reply & "<MatchCriterion>Contains</MatchCriterion>"
            reply = reply & "<RefNumber>" & common.correctXML(invoice) & "</RefNumber>"
            reply = reply & "</RefNumberFilter>"
        Else
            reply = reply & "<RefNumber>" & common.correctXML(invoice) & "</RefNumber>"
        End If
        ' Line items are requested because every existing line has to be repeated in the Mod
        ' request built below.
        reply = reply & "<IncludeLineItems>1</IncludeLineItems>"
        reply = reply & "</" & type & "QueryRq>"
        reply = reply & "</QBXMLMsgsRq>"
        reply = reply & "</QBXML>"
        Dim subtotal As Double
        Dim QBGST As Double
        Dim total As Double
        Try
            ' The reply string replaces the request; everything after this point parses it.
            reply = getQBReply(reply, False)

            ' A reply that holds neither status 0 nor a Warn severity is parsed only to log its
            ' status. A Warn reply skips this logging and still ends in the "nai" return further
            ' down.
            If InStr(reply, "statusCode=" & Chr(34) & "0" & Chr(34)) = 0 And InStr(reply, "statusSeverity=" & Chr(34) & "Warn" & Chr(34)) = 0 Then
                ' A Nothing reply makes both InStr checks return 0 and lands here. Only DoEvents
                ' runs, and the function then returns "nai".
                If reply = Nothing Then
                    Application.DoEvents()
                Else

                    Dim xmlDoc As New XmlDocument
                    xmlDoc.LoadXml(reply)

                    ' Status attributes are taken from the first QueryRs element; if the reply has
                    ' none, Item(0) is Nothing and the exception handler returns "error".
                    Dim QBattributeCollection As XmlAttributeCollection = xmlDoc.GetElementsByTagName(type & "QueryRs").Item(0).Attributes
                    Dim statusCode As String = QBattributeCollection.GetNamedItem("statusCode").Value
                    Dim statusSeverity As String = QBattributeCollection.GetNamedItem("statusSeverity").Value
                    Dim statusMessage As String = QBattributeCollection.GetNamedItem("statusMessage").Value

                    txttoadd = statusSeverity.ToUpper & " - (" & statusCode & ")" & statusMessage
                    common.writeLogToTalreVo("", "Error", txttoadd)
                    If debug = True Then common.write_debug("A non-exception error occured when looking up " & type & " INC GST amount: " & statusSeverity.ToUpper & " - (" & statusCode & ")" & statusMessage)
                End If
            End If

            ' Success path: only entered when the reply contains a status code of 0.
            If InStr(reply, "statusCode=" & Chr(34) & "0" & Chr(34)) <> 0 Then
                Dim xmlDoc As New XmlDocument
                xmlDoc.LoadXml(reply)
                Dim nodes As XmlNodeList = xmlDoc.GetElementsByTagName(type & "QueryRs")
                For Each node As XmlNode In nodes
                    Dim taxvar As Double
                    ' GetElementsByTagName searches the whole document, so every Ret element is
                    ' visited. The outer loop runs once per QueryRs, which is one for this single
                    ' request.
                    Dim store As XmlNodeList = xmlDoc.GetElementsByTagName(type & "Ret")

                    Dim invoiceID, timestamp As String
                    invoiceID = ""
                    timestamp = ""

                    For Each inode As XmlNode In store
                        ' The exact comparison picks the right transaction out of a Contains
                        ' search. For example, a search on "12" that returns "12" and "120"
                        ' adjusts only "12"; if nothing matches, nothing is changed and "" is
                        ' returned.
                        If inode.SelectSingleNode("RefNumber").InnerText = invoice Then
                            invoiceID = inode.SelectSingleNode("TxnID").InnerText
                            ' The EditSequence is sent back with the TxnID in the Mod request;
                            ' QuickBooks accepts a modification only against the current edit
                            ' sequence.
                            timestamp = inode.SelectSingleNode("EditSequence").InnerText

                            ' Invoices add SalesTaxTotal to Subtotal. For the other three types a
                            ' single amount field is taken as the whole total and tax is set to 0.
                            ' For any other type, subtotal and QBGST keep their earlier values,
                            ' starting at 0.
                            If type = "Invoice" Then
                                subtotal = CDbl(inode.SelectSingleNode("Subtotal").InnerText)
                                QBGST = CDbl(inode.SelectSingleNode("SalesTaxTotal").InnerText)
                            ElseIf type = "Bill" Then
                                subtotal = CDbl(inode.SelectSingleNode("AmountDue").InnerText)
                                QBGST = 0.0
                            ElseIf type = "VendorCredit" Then
                                subtotal = CDbl(inode.SelectSingleNode("CreditAmount").InnerText)
                                QBGST = 0.0
                            ElseIf type = "CreditMemo" Then
                                subtotal = CDbl(inode.SelectSingleNode("TotalAmount").InnerText)
                                QBGST = 0.0
                            End If
                            total = subtotal + QBGST
                            ' Positive means QuickBooks is higher than talreVo, negative means
                            ' lower. Example: QuickBooks 110.05 and talreVo 110.00 give 0.05.
                            taxvar = (total - incGSTamount)

                            ' Rounding removes floating-point noise; 110.05 - 110.00 evaluates to
                            ' about 0.0499999 and becomes 0.05, so tiny residues below half a cent
                            ' round to 0 and trigger no adjustment.
                            taxvar = Math.Round(taxvar, 2, MidpointRounding.AwayFromZero)
                            Dim counter As Integer = 0
                            ' Bill lines are read from ItemLineRet; the other types use their own
                            ' prefix, e.g. InvoiceLineRet or CreditMemoLineRet. The relative .//
                            ' path keeps the search inside this transaction.
                            Dim InvoiceLineXML As XmlNodeList = inode.SelectNodes(".//" & If(type = "Bill", "Item", type) & "LineRet")
                            ' With no lines the upper bound is -1, which gives an empty array, so
                            ' the resend loops below do nothing.
                            Dim allinvlines(InvoiceLineXML.Count - 1) As String
                            For Each inlinenode As XmlNode In InvoiceLineXML
                                allinvlines(counter) = inlinenode.InnerXml
                                counter += 1
                            Next
                            If debug Then common.write_debug("Amounts for Invoice " & invoice & _
                             ": Sub Total: " & subtotal & vbCrLf & "Tax: " & QBGST & vbCrLf & _
                            "Total: " & total & vbCrLf & _
                            "TalreVo total: " & incGSTamount & vbCrLf & _
                             "Difference: " & taxvar)

                            ' QuickBooks is higher than the supplied amount, so a negative line is
                            ' added.
                            If taxvar > 0 Then

                                '   Adjust by decreasing sales
                                reply = ""
                                reply = reply & "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>"
                                reply = reply & "<?qbxml version=" & Chr(34) & QBHostInfo.SupportedQBXMLVersion & Chr(34) & "?>"
                                reply = reply & "<QBXML>"
                                reply = reply & "<QBXMLMsgsRq onError=" & Chr(34) & "stopOnError" & Chr(34) & ">"
                                reply = reply & "<" & type & "ModRq>"
                                reply = reply & "<" & type & "Mod>"
                                reply = reply & "<TxnID>" & invoiceID & "</TxnID>"
                                reply = reply & "<EditSequence>" & timestamp & "</EditSequence>"

                                ' Each existing line is sent back with its own inner XML,
                                ' including its TxnLineID, so it is kept in the modified
                                ' transaction next to the new one.
                                If allinvlines.Length > 0 Then
                                    For Each invlineXML As String In allinvlines
                                        reply = reply & "<" & If(type = "Bill", "Item", type) & "LineMod>"
                                        reply = reply & invlineXML
                                        reply = reply & "</" & If(type = "Bill", "Item", type) & "LineMod>"
                                    Next
                                End If
                                reply = reply & "<" & If(type = "Bill", "Item", type) & "LineMod>"
                                ' A TxnLineID of -1 tells QuickBooks this LineMod adds a new line
                                ' instead of changing an existing one.
                                reply = reply & "<TxnLineID>-1</TxnLineID>"
                                reply = reply & "<ItemRef>"

                                If type = "Invoice" Then
                                    ' For US and CA country modes the rounding item is referenced
                                    ' by its full name; every other mode uses its ListID. Invoices
                                    ' and credit memos use the sales rounding item, and bills and
                                    ' vendor credits use the purchase one.
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingSales.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingSales.ListID & "</ListID>"
                                    End If
                                ElseIf type = "Bill" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingPurchase.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingPurchase.ListID & "</ListID>"
                                    End If
                                ElseIf type = "VendorCredit" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingPurchase.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingPurchase.ListID & "</ListID>"
                                    End If
                                ElseIf type = "CreditMemo" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingSales.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingSales.ListID & "</ListID>"
                                    End If
                                End If
                                reply = reply & "</ItemRef>"
                                reply = reply & "<Desc>Rounding Adjustment</Desc>"
                                ' With a quantity of 1 the Amount below is the whole value of the
                                ' new line.
                                reply = reply & "<Quantity>1</Quantity>"
                                ' The line amount takes the opposite sign so it cancels the
                                ' difference. Example: QuickBooks 100.03 and talreVo 100.00 give
                                ' 0.03, so a -0.03 line is added. The log below negates it again
                                ' and reports 0.03.
                                taxvar *= -1
                                reply = reply & "<Amount>" & taxvar.ToString("F2") & "</Amount>"
                                reply = reply & "</" & If(type = "Bill", "Item", type) & "LineMod>"
                                reply = reply & "</" & type & "Mod>"
                                reply = reply & "</" & type & "ModRq>"
                                reply = reply & "</QBXMLMsgsRq>"
                                reply = reply & "</QBXML>"

                                ' Any error status in the Mod response stops processing at once
                                ' with "nai", even if other matching transactions remain to be
                                ' visited.
                                reply = getQBReply(reply, False)
                                Dim returnData As QBErrorInfo = getQBError(type & "ModRs", reply)
                                If returnData.isError Then
                                    common.writeLogToTalreVo("", type & " Adjustment", "Adjustment of " & type & " " & invoice & " by " & taxvar * -1 & " failed: " & returnData.statusMessage & " [" & returnData.statusSeverity & " (" & returnData.statusCode & ")]", AppLogEnum.Failed_Result)
                                    Return "nai"
                                Else
                                    common.writeLogToTalreVo("", type & " Adjustment", type & " " & invoice & " Adjusted by " & taxvar * -1, AppLogEnum.Success_Result)
                                End If
                            ElseIf taxvar < 0 Then

                                '   Adjust by increasing sales
                                reply = ""
                                ' Mirror of the positive branch with a positive line. The request
                                ' is rebuilt in full because reply still holds the query response.
                                reply = reply & "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>"
                                reply = reply & "<?qbxml version=" & Chr(34) & QBHostInfo.SupportedQBXMLVersion & Chr(34) & "?>"
                                reply = reply & "<QBXML>"
                                reply = reply & "<QBXMLMsgsRq onError=" & Chr(34) & "stopOnError" & Chr(34) & ">"
                                reply = reply & "<" & type & "ModRq>"
                                reply = reply & "<" & type & "Mod>"
                                reply = reply & "<TxnID>" & invoiceID & "</TxnID>"
                                reply = reply & "<EditSequence>" & timestamp & "</EditSequence>"

                                If allinvlines.Length > 0 Then
                                    For Each invlineXML As String In allinvlines
                                        reply = reply & "<" & If(type = "Bill", "Item", type) & "LineMod>"
                                        reply = reply & invlineXML
                                        reply = reply & "</" & If(type = "Bill", "Item", type) & "LineMod>"
                                    Next
                                End If
                                reply = reply & "<" & If(type = "Bill", "Item", type) & "LineMod>"
                                reply = reply & "<TxnLineID>-1</TxnLineID>"
                                reply = reply & "<ItemRef>"

                                If type = "Invoice" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingSales.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingSales.ListID & "</ListID>"
                                    End If
                                ElseIf type = "Bill" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingPurchase.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingPurchase.ListID & "</ListID>"
                                    End If
                                ElseIf type = "VendorCredit" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingPurchase.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingPurchase.ListID & "</ListID>"
                                    End If
                                ElseIf type = "CreditMemo" Then
                                    If QBHostInfo.CountryMode = "US" Or QBHostInfo.CountryMode = "CA" Then
                                        reply = reply & "<FullName>" & QBHostInfo.ItemRoundingSales.Name & "</FullName>"
                                    Else
                                        reply = reply & "<ListID>" & QBHostInfo.ItemRoundingSales.ListID & "</ListID>"
                                    End If
                                End If
                                reply = reply & "</ItemRef>"
                                reply = reply & "<Desc>Rounding Adjustment</Desc>"
                                reply = reply & "<Quantity>1</Quantity>"
                                ' Here the difference is negative, so the line is its absolute
                                ' value. Example: QuickBooks 99.98 and talreVo 100.00 give -0.02,
                                ' so a +0.02 line is added.
                                reply = reply & "<Amount>" & (Math.Abs(taxvar)).ToString("F2") & "</Amount>"
                                reply = reply & "</" & If(type = "Bill", "Item", type) & "LineMod>"
                                reply = reply & "</" & type & "Mod>"
                                reply = reply & "</" & type & "ModRq>"
                                reply = reply & "</QBXMLMsgsRq>"
                                reply = reply & "</QBXML>"

                                ' Same send and error check as the positive branch, logging the
                                ' absolute difference on failure.
                                reply = getQBReply(reply, False)
                                Dim returnData As QBErrorInfo = getQBError(type & "ModRs", reply)
                                If returnData.isError Then
                                    common.writeLogToTalreVo("", type & " Adjustment", "Adjustment of " & type & " " & invoice & " by " & Math.Abs(taxvar) & " failed: " & returnData.statusMessage & " [" & returnData.statusSeverity & " (" & returnData.statusCode & ")]", AppLogEnum.Failed_Result)
                                    Return "nai"
                                Else
                                    ' taxvar is still negative here, so multiplying by -1 logs the
                                    ' positive amount added, e.g. 0.02.
                                    common.writeLogToTalreVo("", type & " Adjustment", type & " " & invoice & " Adjusted by " & taxvar * -1, AppLogEnum.Success_Result)
                                End If
                            End If

                        End If
                    Next
                Next
            Else
                ' Reached for any reply without status 0, including Warn replies and a Nothing
                ' reply.
                If debug Then common.write_debug("TXN for " & type & " " & invoice & ": nai")
                Return "nai"

            End If

        Catch e As Exception
            ' Catches failures from the send, from XML parsing and from missing elements, e.g. an
            ' invoice without a Subtotal node, where InnerText on Nothing throws. The message is
            ' kept in txttoadd and logged.
            txttoadd = "Error trying to resolve the TXN of the " & type & ": " & e.Message
            common.writeLogToTalreVo("", "Invoice", txttoadd, AppLogEnum.Failed_Result)
            If debug = True Then common.write_debug("An exception error occured when trying to resolve the TXN of the " & type & ": " & e.Message)
            Return "error"
        End Try

        ' Success or nothing to do: every matching transaction was adjusted or already agreed, or
        ' no reference matched exactly.
        Return ""
    End Function
#End Region
#Region "QB HELPER FUNCTIONS"

    ''' <summary>
    ''' Returns a QBRecordInfo for the vendor type whose full name is type. It first queries for the
    ''' type and, if the query succeeds but finds none, adds it and reads the new ListID and
    ''' EditSequence. If the query itself reports an error, the record is returned as it was
    ''' created, with no add attempted.
    ''' </summary>
    Function getQBVendorType(type As String)
        Dim returnDataData As QBRecordInfo = New QBRecordInfo
        Dim exists As Boolean = False
        Dim reply As String = ""
        reply = reply & "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>"
        reply = reply & "<?qbxml version=" & Chr(34) & QBHostInfo.SupportedQBXMLVersion & Chr(34) & "?>"
        reply = reply & "<QBXML>"
        reply = reply & "<QBXMLMsgsRq onError=" & Chr(34) & "stopOnError" & Chr(34) & ">"
        reply = reply & "<VendorTypeQueryRq>"
        reply = reply & "<FullName>" & type & "</FullName>"
        reply = reply & "</VendorTypeQueryRq>"
        reply = reply & "</QBXMLMsgsRq>"
        reply = reply & "</QBXML>"

        reply = getQBReply(reply, False)
        ' getQBError decides from the VendorTypeQueryRs element whether the query failed; a
        ' failure is logged and skips both parsing and the add.
        Dim returnData As QBErrorInfo = getQBError("VendorTypeQueryRs", reply)

        If returnData.isError Then
            common.writeLogToTalreVo("", "", returnData.statusMessage & " [" & returnData.statusSeverity & " (" & returnData.statusCode & ")]", AppLogEnum.Error_Result)
        Else
            Dim xmlDoc As XmlDocument = New XmlDocument
            xmlDoc.LoadXml(reply)

            Dim node As XmlNode = xmlDoc.GetElementsByTagName("VendorTypeQueryRs").Item(0)
            Dim QBattributeCollection As XmlAttributeCollection = node.Attributes
            ' The // path searches the whole document from the root, not just below node. If
            ' several VendorTypeRet elements come back, the last one's values are kept.
            Dim nodes As XmlNodeList = node.SelectNodes("//VendorTypeRet")
            Dim i As Integer
            For i = 0 To nodes.Count - 1 Step 1
                Dim listNode As XmlNode = nodes.Item(i)
                returnDataData.ListID = listNode.SelectSingleNode("./ListID").InnerText
                returnDataData.EditSequence = listNode.SelectSingleNode("./EditSequence").InnerText
                exists = True
            Next
            ' Only an empty successful query leads to the add; the name sent is the same string
            ' that was queried.
            If exists = False Then 'add 
                reply = ""
                reply = reply & "<?xml version=" & Chr(34) & "1.0" & Chr(34) & " ?>"
                reply = reply & "<?qbxml version=" & Chr(34) & QBHostInfo.SupportedQBXMLVersion & Chr(34) & "?>"
                reply = reply & "<QBXML>"
                reply = reply & "<QBXMLMsgsRq onError=" & Chr(34) & "stopOnError" & Chr(34) & ">"
                reply = reply & "<VendorTypeAddRq>"
                reply = reply & "<VendorTypeAdd>"
                reply = reply & "<Name>" & type & "</Name>"
                reply = reply & "</VendorTypeAdd>"
                reply = reply & "</VendorTypeAddRq>"
                reply = reply & "</QBXMLMsgsRq>"
                reply = reply & "</QBXML>"

                reply = getQBReply(reply, False)
                ' The add status is checked and logged, but parsing goes on. With no VendorTypeRet
                ' in the response, ListID keeps its starting value and Exists is not set by the
                ' check below.
                returnData = getQBError("VendorTypeAddRs", reply)

                If returnData.isError Then
                    common.writeLogToTalreVo("", "", returnData.statusMessage & " [" & returnData.statusSeverity & " (" & returnData.statusCode & ")]", AppLogEnum.Error_Result)
                End If

                Dim addXmlDoc As XmlDocument = New XmlDocument
                addXmlDoc.LoadXml(reply)

                Dim addNode As XmlNode = addXmlDoc.GetElementsByTagName("VendorTypeAddRs").Item(0)
                Dim addAttributeCollection As XmlAttributeCollection = addNode.Attributes
                nodes = addNode.SelectNodes("//VendorTypeRet")
                For i = 0 To nodes.Count - 1 Step 1
                    Dim listNode As XmlNode = nodes.Item(i)
                    returnDataData.ListID = listNode.SelectSingleNode("./ListID").InnerText
                    returnDataData.EditSequence = listNode.SelectSingleNode("./EditSequence").InnerText
                Next
            End If
            ' Exists depends only on a non-empty ListID, whether it came from the query or from
            ' the add.
            If returnDataData.ListID <> "" Then returnDataData.Exists = True
        End If
        ' Callers get the same record object in all three outcomes: found, added, or failed.
        Return returnDataData
    End Function
#End Region

End Class
