Partial Public Class ProgramTests
    ''' <summary>
    ''' Tests run in ordinal name order, one at a time, so this runs first of the Job tests here and
    ''' the later ones build on the same running program.
    ''' </summary>
    <Fact>
    Public Sub Job06_LoadShowsEachTickedTypeWithItsQuickBooksRequest()
        TheProgram.Start()
        ' AllTypes holds all nine type boxes, so every record type is loaded at once.
        TheProgram.Run(Sub() LoadData(AllTypes()))
        ' Supplier and Contractor both become vendors, and the three bill kinds all map to
        ' BillAdd, so one tag can stand for several row types.
        Dim requests As New Dictionary(Of String, String) From {
            {"Client", "<CustomerAdd>"}, {"Supplier", "<VendorAdd>"}, {"Contractor", "<VendorAdd>"}, {"Employee", "<EmployeeAdd>"},
            {"Invoice", "<InvoiceAdd>"}, {"Payment", "<ReceivePaymentAdd>"}, {"Supplier Invoice", "<BillAdd>"},
            {"Supplier Credit", "<BillAdd>"}, {"Contractor Invoice", "<BillAdd>"}, {"Inventory", "<JournalEntryAdd>"}}
        For Each request In requests
            ' NotEmpty proves each type loaded at least one row. Contains needs only one matching
            ' row, so an Invoice row carrying another request still passes when a sibling carries
            ' InvoiceAdd.
            Dim loaded = TheProgram.Run(Function() RowsOf(request.Key).Select(Function(r) Xml(r)).ToList())
            Assert.NotEmpty(loaded)
            Assert.Contains(loaded, Function(x) x.Contains(request.Value))
        Next
        ' Cell 4 holds the record's number; First throws and fails the test if no row has 1001.
        Dim invoice1001 As String = TheProgram.Run(Function() Xml(Rows().First(Function(r) CStr(r.Cells(4).Value) = "1001")))
        Assert.Contains("<RefNumber>1001</RefNumber>", invoice1001)
        ' A CRLF in talreVo's address is one line break.
        Assert.Contains("<Addr2>Level 2</Addr2><Addr3>45 George Street</Addr3>", invoice1001)
        ' The ship-to address is the site's, with the site's suburb and postcode.
        Assert.Contains("<Addr3>12 Harbour Road</Addr3><City>Parramatta</City>", invoice1001)
        Assert.Contains("<PostalCode>2150</PostalCode>", invoice1001)
        ' Payment 2005 is refused for its finance fee; the next payment totals its own invoices only.
        Assert.Equal("200", TheProgram.Run(Function() DirectCast(RowsOf("Payment").First(Function(r) CStr(r.Cells(4).Value) = "2006").Cells(5).Value, Specialized.NameValueCollection)("PaymentTotal")))
        ' Invoice 1003 goes to QuickBooks as a credit memo, not an invoice.
        Assert.Contains("<CreditMemoAdd>", TheProgram.Run(Function() Xml(Rows().First(Function(r) CStr(r.Cells(4).Value) = "1003"))))
        ' Data_Exists is the string "Yes", not a Boolean.
        Assert.Equal("Yes", TheProgram.Run(Function() Window.Data_Exists))
    End Sub

    <Fact>
    Public Sub Job07_SearchFindsInvoicesByNumberListRangeAndDate()
        TheProgram.Start()
        ' Each search returns the Invoice rows' numbers sorted, so the array checks do not depend
        ' on grid order.
        Dim search = Function(item As String, text As String) As String()
                         Return TheProgram.Run(Function()
                                                   SearchFor(item, text, fromDate:=New Date(2024, 2, 1), toDate:=New Date(2024, 3, 11))
                                                   Return RowsOf("Invoice").Select(Function(r) CStr(r.Cells(4).Value)).OrderBy(Function(n) n).ToArray()
                                               End Function)
                     End Function
        ' As at a start with no load yet: no QuickBooks terms read. A search reads them, as a load
        ' does, so it adds none that QuickBooks has, and counts the grid.
        Dim logged As Integer = TheProgram.Run(Function()
                                                   ' New String(0) {} has upper bound 0, so each term
                                                   ' list is one Nothing entry, not an empty array.
                                                   Window.QBTerms_standard = New String(0) {}
                                                   Window.QBTerms_datedriven = New String(0) {}
                                                   Return Window.txt_history.TextLength
                                               End Function)
        ' One number, a pipe list and a hyphen range; 1001-1003 expands to three invoices.
        Assert.Equal({"1002"}, search("Invoice by Number", "1002"))
        Assert.Equal({"1001", "1003"}, search("Invoice by Number", "1001|1003"))
        Assert.Equal({"1001", "1002", "1003"}, search("Invoice by Number", "1001-1003"))
        Assert.DoesNotContain("already in use", TheProgram.Run(Function() Window.txt_history.Text.Substring(logged)))
        Assert.NotEqual("0 of 0", TheProgram.Run(Function() Window.lbl_selected_inv.Text))
        ' With empty text only the date window applies, so 1003, found by number above, is left
        ' out.
        Assert.Equal({"1000", "1001", "1002"}, search("Invoice by Date Range", ""))
        Assert.Equal("Yes", TheProgram.Run(Function() Window.Data_Exists))
        ' With no record type ticked the search window opens with nothing to choose.
        Assert.Equal(0, TheProgram.Run(Function()
                                           ' The ticks are saved and restored after counting, so
                                           ' the shared window keeps its boxes for whatever runs
                                           ' next.
                                           Dim ticked = AllTypes().Where(Function(b) b.Checked).ToList()
                                           For Each box In AllTypes()
                                               box.Checked = False
                                           Next
                                           Press(Window.btn_search_data)
                                           Dim choices As Integer = Forms.Search_Data.cb_search.Items.Count
                                           ticked.ForEach(Sub(b) b.Checked = True)
                                           Return choices
                                       End Function))
    End Sub

    <Fact>
    Public Sub Job08_ViewDataShowsOneTypeSelectsRowsAndShowsARowsData()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           LoadData(Window.cb_clients, Window.cb_invoices)
                           Window.DataTab.SelectedTab = Window.tabViewData
                           Window.rb_vd_invoices.Checked = True
                       End Sub)
        ' With the invoice filter on, every visible row is an Invoice or a Credit.
        Assert.All(TheProgram.Run(Function() Rows().Where(Function(r) r.Visible).Select(Function(r) CStr(r.Cells(0).Value)).ToList()), Sub(t) Assert.Contains(t, {"Invoice", "Credit"}))
        ' Filtering hides rows rather than removing them, so client rows stay in the grid, not
        ' visible.
        Assert.Contains(TheProgram.Run(Function() RowsOf("Client")), Function(r) Not r.Visible)
        TheProgram.Run(Sub() Window.btn_toggle_select.PerformClick())
        ' One toggle leaves cell 2 False on every invoice row.
        Assert.All(TheProgram.Run(Function() RowsOf("Invoice").Select(Function(r) r.Cells(2).Value).ToList()), Sub(v) Assert.False(CBool(v)))
        TheProgram.Run(Sub()
                           Window.rb_vd_all.Checked = True
                           Dim client = RowsOf("Client").First()
                           client.Cells(3).Value = True
                           Window.Button15.PerformClick()
                           ' OnCellMouseDown is protected, so Raise reaches it by reflection.
                           ' Arguments: column 1, the client's row index, local point (1, 1), and
                           ' a single right click at (1, 1) with no wheel delta.
                           Raise(Window.dgv_view_data, "OnCellMouseDown", New DataGridViewCellMouseEventArgs(1, client.Index, 1, 1, New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)))
                           Window.ShowXMLFromTalreVoToolStripMenuItem1.PerformClick()
                       End Sub)
        ' By the end of these steps the client row's cell 2 is ticked.
        Assert.True(TheProgram.Run(Function() CBool(RowsOf("Client").First().Cells(2).Value)))
        Assert.Contains("AccRecContactName", TheProgram.Run(Function() Forms.ViewData.TextBox1.Text))
        ' The ViewData default instance is closed so it is not left open for later tests.
        TheProgram.Run(Sub() Forms.ViewData.Close())
    End Sub

    <Fact>
    Public Sub Job09_PostSendsTheTickedRowsToQuickBooksAndFlagsThem()
        TheProgram.Start()
        TheProgram.Run(Sub()
                           Window.txt_sales.Text = "talreVo Sales Default"
                           Window.txt_purchase.Text = "talreVo Purchase Default"
                           LoadData(AllTypes())
                           ' A journal already in QuickBooks is not flagged while flagging duplicates is off.
                           Window.cb_flagondup.Checked = False
                           ' Sending journal IJ000002 before the post puts it in QuickBooks first,
                           ' so the post meets it as a duplicate.
                           Window.getQBReply(Xml(RowsOf("Inventory").First(Function(r) CStr(r.Cells(4).Value) = "IJ000002")))
                           Press(Window.btn_post_data)
                       End Sub)
        ' CompanyRefs reads RefNumber, or Name where a record has none, so clients match by name
        ' and invoices by number.
        Assert.Contains("Acme Constructions Pty Ltd", CompanyRefs("Customer"))
        Assert.Contains("Sparky Wholesale Pty Ltd", CompanyRefs("Vendor"))
        Assert.Contains("Alice Nguyen", CompanyRefs("Employee"))
        Assert.Contains("1001", CompanyRefs("Invoice"))
        Assert.Contains("1003", CompanyRefs("CreditMemo"))
        Assert.Contains("SW-88812", CompanyRefs("Bill"))
        Assert.Contains("JS-0042", CompanyRefs("Bill"))
        Assert.Contains("IJ000001", CompanyRefs("JournalEntry"))
        ' The payment of invoice 1001 is applied to it and tagged with its talreVo number.
        Dim invoice = Company().Descendants("InvoiceRet").First(Function(i) CStr(i.Element("RefNumber")) = "1001")
        ' A zero balance shows the payment was applied to invoice 1001.
        Assert.Equal(0D, CDec(invoice.Element("BalanceRemaining").Value))
        Assert.Contains(Company().Descendants("ReceivePaymentRet"), Function(p) p.Descendants("DataExtValue").Any(Function(v) v.Value = "2001"))
        ' Flagged in talreVo: the next load no longer lists them; the failures stay.
        TheProgram.Run(Sub() LoadData(AllTypes()))
        Dim left = TheProgram.Run(Function() Rows().Select(Function(r) CStr(r.Cells(4).Value)).ToList())
        Assert.DoesNotContain("1001", left)
        Assert.DoesNotContain("2001", left)
        Assert.DoesNotContain("SW-88812", left)
        ' 1007 was not flagged, and IJ000002 was the duplicate left unflagged.
        Assert.Contains("1007", left)
        Assert.Contains("IJ000002", left)
    End Sub

    ''' <summary>
    ''' Ordinal order puts "_" (0x5F) before "b" (0x62), so this runs just after Job09.
    ''' </summary>
    <Fact>
    Public Sub Job09b_PostReportsAClientUpdateThatQuickBooksRefuses()
        TheProgram.Start()
        ' The client is in QuickBooks (posted once), so posting it again sends an update; this one
        ' names a customer type QuickBooks does not have.
        Dim history As String = TheProgram.Run(Function()
                                                   LoadData(Window.cb_clients)
                                                   ' The first post puts the clients into QuickBooks,
                                                   ' so the second post of Bayside Cafe becomes an
                                                   ' update.
                                                   Press(Window.btn_post_data)
                                                   SearchFor("Client by Name", "Bayside Cafe")
                                                   ' Single throws unless the search leaves exactly one
                                                   ' client row; cell 7 holds that row's QBXMLClient.
                                                   DirectCast(RowsOf("Client").Single().Cells(7).Value, Global.QBenterprise.QBXMLClient).CustomerTypeRef = New Global.QBenterprise.QBXMLListType With {.FullName = "No Such Type"}
                                                   Dim before As Integer = Window.txt_history.TextLength
                                                   Press(Window.btn_post_data)
                                                   Return Window.txt_history.Text.Substring(before)
                                               End Function)
        Assert.Contains("Not Exported into QuickBooks", history)
        ' Removing "Not Exported into QuickBooks" first means a leftover "Exported into
        ' QuickBooks" plus CRLF can only come from a success line.
        Assert.DoesNotContain("Exported into QuickBooks" & vbCrLf, history.Replace("Not Exported into QuickBooks", ""))
    End Sub
End Class
