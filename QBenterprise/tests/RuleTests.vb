Imports System.Reflection
Imports QBenterprise

Partial Public Class ProgramTests
    ''' <summary>
    ''' Calls an instance method by name, public or not, through reflection. GetMethod returns
    ''' Nothing for an unknown name, so Invoke then throws; the arguments must match the method's
    ''' parameter types.
    ''' </summary>
    Private Shared Function CallPrivate(target As Object, method As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(method, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    <Fact>
    Public Sub CheckGenerateQBXMLWritesPropertiesInOrderWithListsAndNothingLeftOut()
        TheProgram.Start()
        Dim invoice As New QBXMLInvoice With {.CustomerRef = New QBXMLListType With {.FullName = "Acme"}, .TxnDate = "2024-03-04", .RefNumber = "1001"}
        invoice.InvoiceLineAdd.Add(New QBXMLInvoiceLine With {.Desc = "Labour", .Rate = "800"})
        invoice.InvoiceLineAdd.Add(New QBXMLInvoiceLine With {.Desc = "Parts", .Rate = "200", .SalesTaxCodeRef = New QBXMLListType With {.FullName = "TAX"}})
        ' The version in the header is read from the host info, so the expected text follows
        ' whatever version the company file reports.
        Dim version As String = TheProgram.Run(Function() Window.QBHostInfo.SupportedQBXMLVersion)
        ' The expected text shows the request named after the given name plus "Rq", properties in
        ' declaration order and one InvoiceLineAdd per line. Unset properties and the empty credit
        ' memo list are left out, while IsPending appears as false without being set.
        Assert.Equal("<?xml version=""1.0"" ?><?qbxml version=""" & version & """?><QBXML><QBXMLMsgsRq onError=""stopOnError""><InvoiceAddRq><InvoiceAdd>" &
                     "<CustomerRef><FullName>Acme</FullName></CustomerRef><TxnDate>2024-03-04</TxnDate><RefNumber>1001</RefNumber><IsPending>false</IsPending>" &
                     "<InvoiceLineAdd><Desc>Labour</Desc><Rate>800</Rate></InvoiceLineAdd>" &
                     "<InvoiceLineAdd><Desc>Parts</Desc><Rate>200</Rate><SalesTaxCodeRef><FullName>TAX</FullName></SalesTaxCodeRef></InvoiceLineAdd>" &
                     "</InvoiceAdd></InvoiceAddRq></QBXMLMsgsRq></QBXML>",
                     TheProgram.Run(Function() Common.generateQBXML(invoice, "InvoiceAdd")))
        ' generateQBXML must leave the lists as they were: still two invoice lines and no credit
        ' memo lines.
        Assert.Equal(2, invoice.InvoiceLineAdd.Count)
        Assert.Empty(invoice.CreditMemoLineAdd)
    End Sub

    <Fact>
    Public Sub CheckQuickBooksRepliesAreReadAsSuccessNotFoundOrError()
        TheProgram.Start()
        Dim customer As New QBXMLClient With {.Name = "Reply Check Pty Ltd"}
        ' getQBReply sends the request and getQBError reads the status of the named reply element.
        Dim added = TheProgram.Run(Function() Window.getQBError("CustomerAddRs", Window.getQBReply(Common.generateQBXML(customer, "CustomerAdd"))))
        Assert.False(added.isError)
        Assert.Equal("0", added.statusCode)
        ' Adding the same customer name a second time is expected to be refused with severity
        ' "Error".
        Dim again = TheProgram.Run(Function() Window.getQBError("CustomerAddRs", Window.getQBReply(Common.generateQBXML(customer, "CustomerAdd"))))
        Assert.True(again.isError)
        Assert.Equal("Error", again.statusSeverity)
        Dim found = TheProgram.Run(Function() DirectCast(Window.getQBClient("Reply Check Pty Ltd"), QBRecordInfo))
        Assert.True(found.Exists)
        ' An invoice number that does not exist reads as both not found and an error.
        Dim missing = TheProgram.Run(Function() DirectCast(Window.getQBInvoice("NO-SUCH-INVOICE", True), QBRecordInfo))
        Assert.False(missing.Exists)
        Assert.True(missing.isError)
    End Sub

    <Fact>
    Public Sub CheckSearchByNameIsExactContainsStartsOrEnds()
        TheProgram.Start()
        ' Runs a client search with the given option button name and returns the ids from column
        ' 4, sorted so the order of rows does not matter.
        Dim search = Function(text As String, options As String) As String()
                         Return TheProgram.Run(Function()
                                                   SearchFor("Client by Name", text, options)
                                                   Return RowsOf("Client").Select(Function(r) CStr(r.Cells(4).Value)).OrderBy(Function(n) n).ToArray()
                                               End Function)
                     End Function
        ' Exact matching needs the whole name, so "Bayside" alone finds nothing.
        Assert.Equal({"2"}, search("Bayside Cafe", "rb_exact"))
        Assert.Empty(search("Bayside", "rb_exact"))
        ' Contains finds the text anywhere in a name, here in two clients.
        Assert.Equal({"1", "5"}, search("ons", "rb_contains"))
        ' Lower-case "bay" still finds "Bayside Cafe", so starts-with ignores case.
        Assert.Equal({"2"}, search("bay", "rb_startsWith"))
        Assert.Equal({"5"}, search("Plumbing", "rb_endWith"))
    End Sub

    <Fact>
    Public Sub CheckTermsAreFoundOrAddedAsNetDaysAndEndOfMonth()
        TheProgram.Start()
        ' Loading reads the terms QuickBooks has.
        TheProgram.Run(Sub() LoadData())
        ' get_terms takes days and a type as strings. Type "2" gives net terms, "Due on receipt"
        ' for 0 and "Net N" otherwise; type "4" gives "N EOM". Terms the company lacks are added,
        ' as the CompanyRefs checks show.
        Assert.Equal("Due on receipt", TheProgram.Run(Function() CStr(CallPrivate(Forms.Search_Data, "get_terms", "0", "2"))))
        Assert.Equal("Net 30", TheProgram.Run(Function() CStr(CallPrivate(Forms.Search_Data, "get_terms", "30", "2"))))
        Assert.Equal("Net 45", TheProgram.Run(Function() CStr(CallPrivate(Forms.Search_Data, "get_terms", "45", "2"))))
        Assert.Equal("20 EOM", TheProgram.Run(Function() CStr(CallPrivate(Forms.Search_Data, "get_terms", "20", "4"))))
        Assert.Contains("Net 45", CompanyRefs("StandardTerms"))
        Assert.Contains("20 EOM", CompanyRefs("DateDrivenTerms"))
        ' A term QuickBooks refuses to add is not used; due on receipt stands in for it.
        TheProgram.Run(Sub() Window.getQBReply(Common.generateQBXML(New QBXMLTerms With {.Name = "Net 21"}, "StandardTermsAdd")))
        Assert.Equal("Due on receipt", TheProgram.Run(Function() CStr(CallPrivate(Forms.Search_Data, "get_terms", "21", "2"))))
        Assert.DoesNotContain("Net 21|21", TheProgram.Run(Function() Window.QBTerms_standard))
        ' Nor is one that could not be added because QuickBooks could not be reached.
        Dim dataFile As String = TheProgram.Run(Function() Window.txt_location_of_data_file.Text)
        ' A data file path that does not exist makes the add fail; the real path is restored right
        ' after the call.
        TheProgram.Run(Sub() Window.txt_location_of_data_file.Text = "/nonexistent/company.qbw")
        Assert.Equal("Due on receipt", TheProgram.Run(Function() CStr(CallPrivate(Forms.Search_Data, "get_terms", "22", "2"))))
        TheProgram.Run(Sub() Window.txt_location_of_data_file.Text = dataFile)
        Assert.DoesNotContain("Net 22|22", TheProgram.Run(Function() Window.QBTerms_standard))
    End Sub

    <Fact>
    Public Sub CheckSettingsFallBackToTheLinkSection()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           ' One value goes in LINK and one in a company's own section, to show
                           ' which wins on lookup.
                           Program.iniSave("LINK", "fallback_check", "from link")
                           Program.iniSave("some_company", "own_key", "own value")
                       End Sub)
        Assert.Equal("own value", TheProgram.Run(Function() CStr(Program.iniLoad("some_company", "own_key"))))
        ' A key missing from its own section is read from LINK, even for a section that does not
        ' exist; a key found in neither reads as "".
        Assert.Equal("from link", TheProgram.Run(Function() CStr(Program.iniLoad("some_company", "fallback_check"))))
        Assert.Equal("from link", TheProgram.Run(Function() CStr(Program.iniLoad("no_such_section", "fallback_check"))))
        Assert.Equal("", TheProgram.Run(Function() CStr(Program.iniLoad("no_such_section", "no_such_key"))))
    End Sub

    <Fact>
    Public Sub CheckLogFiltersShowOnlyTheirKinds()
        TheProgram.Start()
        TheProgram.Run(Sub() Window.DataTab.SelectedTab = Window.tabHistory)
        ' Maps filter indexes to the tags each may show: index 1 covers three success tags and
        ' index 2 three failure tags.
        Dim kinds As New Dictionary(Of Integer, String) From {{1, "tran_success|tran_ver_success|tran_flag_success"}, {2, "tran_fail|tran_ver_fail|tran_flag_fail"}, {3, "warning"}, {5, "app_info"}}
        TheProgram.Run(Sub()
                           ' Six lines, one per tag, in the same "time :: [tag] :: level :: text"
                           ' form, so that every filter has at least one line to show.
                           Window.txt_history.Text = String.Join(vbCrLf, {"[tran_success]", "[tran_fail]", "[warning]", "[error]", "[app_info]", "[tran_flag_fail]"}.Select(Function(t) "12/15/2026 1:00:00 PM :: " & t & "  :: Info :: line"))
                       End Sub)
        For Each kind In kinds
            Dim shown = TheProgram.Run(Function()
                                           Window.cb_history_filter.SelectedIndex = kind.Key
                                           Return Window.txt_filtered.Text.Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries).ToList()
                                       End Function)
            Assert.NotEmpty(shown)
            ' Every line a filter shows must carry one of its listed tags.
            Assert.All(shown, Sub(l) Assert.Matches("\[(" & kind.Value & ")\]", l))
        Next
        Assert.True(TheProgram.Run(Function()
                                       ' Index 0 is expected to show the full history box and hide
                                       ' the filtered one.
                                       Window.cb_history_filter.SelectedIndex = 0
                                       Return Window.txt_history.Visible And Not Window.txt_filtered.Visible
                                   End Function))
        ' Text filtering is case-sensitive; no text shows the whole history.
        Assert.Empty(TheProgram.Run(Function()
                                        ' Upper-case "LINE" matches nothing, though every line
                                        ' ends with "line".
                                        Window.TextBox1.Text = "LINE"
                                        Program.filterLogsText()
                                        Return Window.txt_filtered.Text.Trim()
                                    End Function))
        Assert.True(TheProgram.Run(Function()
                                       Window.TextBox1.Text = ""
                                       Program.filterLogsText()
                                       Return Window.txt_history.Visible
                                   End Function))
    End Sub

    <Fact>
    Public Sub CheckXmlTextIsDecodedAndCorrectedWithoutDoubleEscaping()
        TheProgram.Start()
        ' Named and numeric entities are both decoded, so the result holds the plain characters.
        Assert.Equal("Tom's & Co <1> #2 50%", TheProgram.Run(Function() CStr(Program.decodeXML("Tom&#039;s &amp; Co &lt;1&gt; &#35;2 50&#37;"))))
        ' With the second argument True, "&amp;" is left encoded.
        Assert.Equal("a &amp; b", TheProgram.Run(Function() CStr(Program.decodeXML("a &amp; b", True))))
        ' correctXML escapes &, < and > but leaves the apostrophe as it is.
        Assert.Equal("O'Brien &amp; Sons &lt;Ltd&gt;", TheProgram.Run(Function() CStr(Program.correctXML("O'Brien & Sons <Ltd>"))))
        ' An "&amp;" that is already escaped is not escaped a second time.
        Assert.Equal("A &amp; B", TheProgram.Run(Function() CStr(Program.correctXML("A &amp; B"))))
    End Sub

    <Fact>
    Public Sub CheckTalreVoErrorReplyIsReportedAndNothingIsFlagged()
        TheProgram.Start()
        ' v11Flag for an invoice number the server lacks returns a collection with Flagged "0" and
        ' a warning text.
        Dim flag = TheProgram.Run(Function() DirectCast(Forms.Search_Data.v11Flag("Invoices", "999999"), Specialized.NameValueCollection))
        Assert.Equal("0", flag("Flagged"))
        Assert.Equal("Invoice: 999999 NOT Flagged in talreVo", flag("Warning"))
        Assert.Contains("(talreVo Error Code: 5)", TheProgram.Run(Function() Window.txt_history.Text))
        ' A reply without an error member is no error.
        Assert.False(TheProgram.Run(Function() CBool(Program.parseError("{""result"":true}"))))
        ' An employee the server refuses to insert (here into a company it does not have) is not
        ' counted as imported.
        Dim imported As Integer = 0
        TheProgram.Run(Sub()
                           ' company_ID is saved and put back in Finally, so later tests do not
                           ' run against company "999".
                           Dim companyId As String = Window.company_ID
                           Window.company_ID = "999"
                           ' An ApplicationException from the refused insert is caught, so the
                           ' count check below still runs.
                           Try
                               ' The counter passed in is expected to stay at 0 after the refusal.
                               Window.doEmployeeImportIntosimPRO(New Global.QBenterprise.EmployeeResult With {.EmployeeName = "Alice Nguyen"}, "https://" & Window.talreVoConnectionInfo.host & "/api/?input=json", imported)
                           Catch ex As ApplicationException
                           Finally
                               Window.company_ID = companyId
                           End Try
                       End Sub)
        Assert.Equal(0, imported)
    End Sub

    <Fact>
    Public Sub CheckWrongCredentialsAreReported()
        TheProgram.Start()
        Dim reported = TheProgram.MessagesDuring(Sub()
                                                     Window.txt_talrevo_password.Text = "wrong"
                                                     ' The failure message may go to a dialog or to
                                                     ' txt_test, so the check searches both.
                                                     Program.test_talrevo()
                                                     ' The right password is restored in the same block,
                                                     ' so the last check can succeed.
                                                     Window.txt_talrevo_password.Text = "demo123"
                                                 End Sub)
        Assert.Contains("talreVo Authentication Details are Invalid", reported & TheProgram.Run(Function() Window.txt_test.Text))
        Assert.True(TheProgram.Run(Function() CBool(Program.test_talrevo())))
    End Sub
End Class
