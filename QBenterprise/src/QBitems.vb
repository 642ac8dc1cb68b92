' Lets the user choose which QuickBooks items fill each role the link needs, loading them over
' qbXML and remembering each choice per host and company in an INI store. LoadQBItems queries all
' active items and splits Service items into ServiceList and Non-Inventory items into
' NonInventoryList. Below qbXML 8 it also builds one sales and one purchase drop-down per tax code
' from getTALREVOTaxCodes, then restores a stored choice or auto-picks one by name for every box.
' qbItemChange saves each selection change, and OK_Button validates the boxes and copies the
' chosen items into the shared AccountingLinkMain.QBHostInfo. Button3_Click creates the items the
' auto-pick looks for, using getAccount for their account references, then restarts the
' application.
Imports System.Windows.Forms
Imports System.Xml

''' <summary>
''' Form class whose handlers read and write the shared AccountingLinkMain.QBHostInfo and
''' AccountingLinkMain.talreVoConnectionInfo. Apart from the two item lists below and the tax-code
''' list, it keeps no state of its own between calls: selections live in the combo boxes, the INI
''' store and QBHostInfo.
''' </summary>
Public Class QBitems
    ''' <summary>
    ''' Tax codes used to generate the per-code sales and purchase boxes and, in Button3_Click, one
    ''' sales and one purchase item per code. It is reassigned only by LoadQBItems below qbXML 8, so
    ''' at 8 or later it keeps the empty list it starts with unless an earlier load filled it.
    ''' </summary>
    Public talreVoTaxCodes As IList(Of TaxCodes) = New List(Of TaxCodes)
    ''' <summary>
    ''' Helper used for the per-company INI store (iniLoad and iniSave), debug logging,
    ''' writeLogToTalreVo, the connection test and enabling or disabling the main buttons.
    ''' </summary>
    Public common As New Common
    ''' <summary>
    ''' Non-Inventory items from the last parsed item query, in reply order. Every purchase-side
    ''' combo box is filled from this list in the same order, so a box's SelectedIndex is used
    ''' directly as an index here; filling a box in any other order, or from the other list, breaks
    ''' that mapping.
    ''' </summary>
    Public NonInventoryList As IList(Of QBXMLItem) = New List(Of QBXMLItem)
    ''' <summary>
    ''' Service items from the last parsed item query, in reply order. Every sales-side combo box is
    ''' filled from this list in the same order, so its SelectedIndex doubles as an index into this
    ''' list in OK_Button and in the restore code of LoadQBItems.
    ''' </summary>
    Public ServiceList As IList(Of QBXMLItem) = New List(Of QBXMLItem)

    ' ===================================================================================================
    ' OK button handler
    '
    Private Sub OK_Button(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button1.Click

        ' Set when any required box has no selection. Every box is checked before returning, so
        ' all empty boxes are painted red in one pass instead of one per click.
        Dim block_object As Boolean = False
        '-------
        ' Validate Item selection
        '-------
        If (QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8) Then
            ' fp_sales also holds the generated labels; the TypeOf check skips them so only the
            ' combo boxes are validated.
            For Each ctrl As Control In fp_sales.Controls
                If TypeOf (ctrl) Is ComboBox Then
                    Dim cb_item As ComboBox = CType(ctrl, ComboBox)
                    ' A box with nothing selected compares equal to the empty string here, so it
                    ' is painted red; qbItemChange paints it white again once the user picks an
                    ' item.
                    If cb_item.SelectedItem = "" Then
                        cb_item.BackColor = Color.Red
                        block_object = True
                    End If
                End If
            Next
            For Each ctrl As Control In fp_purchase.Controls
                If TypeOf (ctrl) Is ComboBox Then
                    Dim cb_item As ComboBox = CType(ctrl, ComboBox)
                    If cb_item.SelectedItem = "" Then
                        cb_item.BackColor = Color.Red
                        block_object = True
                    End If
                End If
            Next
            ' The CIS box is required only for a United Kingdom setup, the same condition under
            ' which LoadQBItems shows it.
            If QBenterprise.AccountingLinkMain.talreVoVersion.Country = "United Kingdom" And cb_cis.SelectedItem = "" Then
                cb_cis.BackColor = Color.Red
                block_object = True
            End If
            If cb_freight.SelectedItem = "" Then
                cb_freight.BackColor = Color.Red
                block_object = True
            End If
            If cb_restock.SelectedItem = "" Then
                cb_restock.BackColor = Color.Red
                block_object = True
            End If
            If cb_rounding.SelectedItem = "" Then
                cb_rounding.BackColor = Color.Red
                block_object = True
            End If
            If cb_rounding_purchase.SelectedItem = "" Then
                cb_rounding_purchase.BackColor = Color.Red
                block_object = True
            End If
        End If

        ' The default sales and purchase boxes are required in every qbXML version, because they
        ' are the only boxes left visible at 8 or later.
        If cb_default_sales.SelectedItem = "" Then
            cb_default_sales.BackColor = Color.Red
            block_object = True
        End If
        If cb_default_purchase.SelectedItem = "" Then
            cb_default_purchase.BackColor = Color.Red
            block_object = True
        End If

        ' The no-tax defaults are hidden at qbXML 8 or later, so they are only required below it.
        If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 Then
            If cb_default_notax_sales.SelectedItem = "" Then
                cb_default_notax_sales.BackColor = Color.Red
                block_object = True
            End If
            If cb_default_notax_purchase.SelectedItem = "" Then
                cb_default_notax_purchase.BackColor = Color.Red
                block_object = True
            End If
        End If

        ' Nothing is written to QBHostInfo or the INI store until every required box has a
        ' selection.
        If block_object Then
            MessageBox.Show("You must select an Item for each before you an use the link.", "Items not selected", MessageBoxButtons.OK)
            Return
        End If

        ' The mapping is only stored when a host and a company are known, because together they
        ' form the INI section name: host "srv1" and company "co1" give section "srv1_co1".
        ' Without them the handler skips straight to enabling the buttons and hiding the form.
        If (Not String.IsNullOrEmpty(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host) And Not String.IsNullOrEmpty(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany)) Then

            ' TaxItems is rebuilt from scratch so entries from LoadQBItems or an earlier OK are
            ' dropped. Entries go in as all sales boxes in control order, then all purchase boxes,
            ' whereas LoadQBItems adds the sales and then the purchase item for each tax code in
            ' turn.
            QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems = New List(Of QBXMLItem)

            '-------
            ' Create mapping Dictionary, add a tax item object for each what is selected on this form
            '-------
            For Each ctrl As Control In fp_sales.Controls
                If TypeOf (ctrl) Is ComboBox Then
                    ' add items
                    Dim cb_item As ComboBox = CType(ctrl, ComboBox)
                    ' The box was filled in ServiceList order, so SelectedIndex picks the matching
                    ' QBXMLItem. An index of -1 throws, and the empty Catch then skips that box,
                    ' leaving it out of both TaxItems and the INI store.
                    Try
                        QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems.Add(Me.ServiceList(cb_item.SelectedIndex))
                        ' Stored under the box's own name, such as salesItemSelection_S for tax
                        ' code S, which is exactly the key LoadQBItems reads back to restore the
                        ' choice. The value is the item name, not its index.
                        common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, cb_item.Name, Me.ServiceList(cb_item.SelectedIndex).Name)
                    Catch ex As Exception
                    End Try
                End If
            Next
            For Each ctrl As Control In fp_purchase.Controls
                If TypeOf (ctrl) Is ComboBox Then
                    ' add items
                    Dim cb_item As ComboBox = CType(ctrl, ComboBox)
                    Try
                        ' Purchase boxes were filled from NonInventoryList, so the same index is
                        ' valid there.
                        QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems.Add(Me.NonInventoryList(cb_item.SelectedIndex))
                        common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, cb_item.Name, Me.NonInventoryList(cb_item.SelectedIndex).Name)
                    Catch ex As Exception
                    End Try
                End If
            Next

            ' Each role has its own Try, so a failing role does not stop the remaining ones from
            ' being stored.
            If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 Then
                'Generate other items to be used by the Itemind process
                Try
                    ' CIS is mapped only for United Kingdom, matching where cb_cis is required
                    ' above and shown by LoadQBItems.
                    If QBenterprise.AccountingLinkMain.talreVoVersion.Country = "United Kingdom" Then
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemCIS = Me.NonInventoryList(cb_cis.SelectedIndex)
                        common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_cis", Me.NonInventoryList(cb_cis.SelectedIndex).Name)
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' Freight, restocking, purchase rounding and the purchase no-tax default index
                    ' NonInventoryList because their boxes are filled from it; sales rounding and
                    ' the sales no-tax default index ServiceList.
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemFreight = Me.NonInventoryList(cb_freight.SelectedIndex)
                    common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_freight", Me.NonInventoryList(cb_freight.SelectedIndex).Name)
                Catch ex As Exception
                End Try
                Try
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemRestock = Me.NonInventoryList(cb_restock.SelectedIndex)
                    common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_restock", Me.NonInventoryList(cb_restock.SelectedIndex).Name)
                Catch ex As Exception
                End Try
                Try
                    ' Sales rounding takes its item from ServiceList, since cb_rounding is filled
                    ' with Service item names.
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemRoundingSales = Me.ServiceList(cb_rounding.SelectedIndex)
                    common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_rounding", Me.ServiceList(cb_rounding.SelectedIndex).Name)
                Catch ex As Exception
                End Try
                Try
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemRoundingPurchase = Me.NonInventoryList(cb_rounding_purchase.SelectedIndex)
                    common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_rounding_purchase", Me.NonInventoryList(cb_rounding_purchase.SelectedIndex).Name)
                Catch ex As Exception
                End Try
                Try
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxSales = Me.ServiceList(cb_default_notax_sales.SelectedIndex)
                    common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_notax_sales", Me.ServiceList(cb_default_notax_sales.SelectedIndex).Name)
                Catch ex As Exception
                End Try
                Try
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxPurchase = Me.NonInventoryList(cb_default_notax_purchase.SelectedIndex)
                    common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_notax_purchase", Me.NonInventoryList(cb_default_notax_purchase.SelectedIndex).Name)
                Catch ex As Exception
                End Try
            End If

            Try
                ' The two default items are stored in every version; at qbXML 8 or later they are
                ' the only mapping this form produces.
                QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultSales = Me.ServiceList(cb_default_sales.SelectedIndex)
                common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_sales", Me.ServiceList(cb_default_sales.SelectedIndex).Name)
            Catch ex As Exception
            End Try
            Try
                QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultPurchase = Me.NonInventoryList(cb_default_purchase.SelectedIndex)
                common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_purchase", Me.NonInventoryList(cb_default_purchase.SelectedIndex).Name)
            Catch ex As Exception
            End Try
        End If

        ' Runs whether or not a host and company were known. The form is hidden rather than
        ' closed, so its lists and generated controls stay in place for the next LoadQBItems.
        common.enable_buttons()
        Me.Hide()

    End Sub
    ' ===================================================================================================
    ' Cancel button handler
    '
    Private Sub Cancel_Button(ByVal sender As System.Object, _
    ByVal e As System.EventArgs) Handles Button2.Click

        ' Cancelling the mapping ends the whole application: Application.Exit is called first and
        ' the main form is then closed as well.
        Me.Hide()
        Application.Exit()
        AccountingLinkMain.Close()
    End Sub
    ' ===================================================================================================
    '
    Public Sub qbItemChange(sender As Object, e As EventArgs)
        ' Attached as the SelectedIndexChanged handler of every mapping box, so it also runs when
        ' LoadQBItems selects an item in code, re-saving the restored or auto-picked value.
        Dim cbo As ComboBox = CType(sender, ComboBox)
        ' The item name is saved, not the index, so the choice still resolves after the item list
        ' changes order; LoadQBItems matches it back by name. Without a host and company there is
        ' no section to save into, and only the colour reset happens.
        If (Not String.IsNullOrEmpty(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host) And Not String.IsNullOrEmpty(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany)) Then
            common.iniSave(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, cbo.Name, cbo.SelectedItem)
        End If

        ' Clears the red marking OK_Button puts on boxes left empty.
        cbo.BackColor = Color.White
    End Sub
    '===================================================================================================
    '
    Public Function LoadQBItems(Optional skiptest As Boolean = False)
        ' Starts True and is only ever cleared. A role that cannot be resolved sets it False, but
        ' processing continues so every other box is still filled and restored.
        Dim ReturnVal As Boolean = True
        If (Not String.IsNullOrEmpty(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host) And Not String.IsNullOrEmpty(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany)) Then
            ' The connection test gates the buttons: on failure they are disabled and the function
            ' returns before any list or control is touched.
            If (common.test_talrevo) Then
                common.enable_buttons()
            Else
                common.disable_buttons()
                Return "Unable to Communicate with talreVo"
            End If
            '----------------------------------------------------------------------------------------------
            ' Load list of QB items (non inventory)
            ' --------------------------------------------------------------------------------------------

            Dim gxmlRq As String = ""
            ' A single ItemQueryRq for active items of every type; the reply is filtered to
            ' Service and Non-Inventory items below. The version in the header is the one the host
            ' reported in QBHostInfo.
            gxmlRq += ("<?xml version=""1.0"" ?>")
            gxmlRq += ("<?qbxml version=""" &
                    QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion &
                    """?>")
            gxmlRq += ("<QBXML>")
            gxmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
            gxmlRq += ("<ItemQueryRq>")
            gxmlRq += ("<ActiveStatus>ActiveOnly</ActiveStatus>")
            gxmlRq += ("</ItemQueryRq>")
            gxmlRq += ("</QBXMLMsgsRq>")
            gxmlRq += ("</QBXML>")

            common.write_debug(("[LoadQBItems] REQUEST:" & gxmlRq))

            Try

                Dim ResponseString As String = QBenterprise.AccountingLinkMain.getQBReply(gxmlRq, False)
                common.write_debug(("[LoadQBItems] RESPONSE:" & ResponseString))
                ' An empty reply skips parsing, so both lists keep their previous contents and the
                ' boxes are rebuilt from them.
                If Not String.IsNullOrEmpty(ResponseString) Then
                    Dim xmlreply As New XmlDocument
                    xmlreply.LoadXml(ResponseString)
                    ' Process reply here
                    Dim oNode As XmlNode = xmlreply.GetElementsByTagName("ItemQueryRs").Item(0)
                    ' oNode is the first ItemQueryRs element. If the reply has none, or a status
                    ' attribute is missing, the Nothing that comes back makes the next member
                    ' access throw, and the Catch returns the exception message.
                    Dim hAttributes As XmlAttributeCollection = oNode.Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error"
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value

                    ' A status other than OK is only logged; any items that did come back are
                    ' still loaded.
                    If Not statusMessage.Contains("Status OK") Then
                        common.write_debug(("[LoadQBItems] QB Message:" & statusMessage))
                    End If

                    ' The lists are cleared only after the status has been read, so a reply that
                    ' fails before this point leaves the previous lists intact.
                    Me.ServiceList.Clear()
                    ' The XPath starts with //, so it searches the whole reply document rather
                    ' than only below oNode; with a single query per request the result is the
                    ' same.
                    Dim itemNodeList As XmlNodeList = oNode.SelectNodes("//ItemServiceRet")
                    For Each itemNode As XmlNode In itemNodeList

                        Dim newItemObject As QBXMLItem = New QBXMLItem
                        ' Each entry needs EditSequence, ListID and Name. A missing child makes
                        ' SelectSingleNode return Nothing, InnerText then throws, and the load
                        ' returns that message with the list only partly filled.
                        newItemObject.EditSequence = itemNode.SelectSingleNode("./EditSequence").InnerText
                        newItemObject.ListID = itemNode.SelectSingleNode("./ListID").InnerText    ''ListID
                        newItemObject.Name = itemNode.SelectSingleNode("./Name").InnerText    ''Name
                        ' Type is set from which Ret element was matched, not read from the reply.
                        newItemObject.Type = "Service"
                        Me.ServiceList.Add(newItemObject)

                    Next

                    ' Same parsing for Non-Inventory items; these feed every purchase-side box.
                    Dim itemNodeList2 As XmlNodeList = oNode.SelectNodes("//ItemNonInventoryRet")
                    Me.NonInventoryList.Clear()
                    For Each itemNode As XmlNode In itemNodeList2
                        Dim newItemObject As QBXMLItem = New QBXMLItem
                        newItemObject.EditSequence = itemNode.SelectSingleNode("./EditSequence").InnerText
                        newItemObject.ListID = itemNode.SelectSingleNode("./ListID").InnerText    ''ListID
                        newItemObject.Name = itemNode.SelectSingleNode("./Name").InnerText    ''Name
                        newItemObject.Type = "Non-Inventory"
                        Me.NonInventoryList.Add(newItemObject)

                    Next

                End If
            Catch ex As Exception
                ' Any failure during the query or parsing is logged through writeLogToTalreVo and
                ' the debug log, and its message is returned before any control is rebuilt.
                common.writeLogToTalreVo("", "Error", ex.Message, AppLogEnum.Error_Result, "")
                common.write_debug(("[LoadQBItems] EXCEPTION:" & ex.Message))
                Return ex.Message
            End Try

            ' ctrlCnt is the X and ctrlCnt2 the Y for the generated labels. For the first tax code
            ' both labels sit at (10,10) and Y becomes 20; after that code X moves to 30 and Y
            ' resets to 10, so the second code's labels go to (30,10). The combo boxes get no
            ' location.
            Dim ctrlCnt As Integer = 10 'Location.X 
            Dim ctrlCnt2 As Integer = 10 'Location.y (used to place selections evenly when they become visable)
            '-------
            ' Re-start processing by re-populating user info
            '-------
            QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems = New List(Of QBXMLItem)
            ' TaxItems and both panels are reset so repeated loads do not stack duplicate entries
            ' or controls.
            fp_sales.Controls.Clear()
            fp_purchase.Controls.Clear()
            Dim storedItem As String = ""
            Dim foundItem As Boolean = False
            If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 Then
                ' Tax codes are fetched fresh on every load below qbXML 8; the list drives both
                ' the generated boxes here and the items Button3_Click creates.
                Me.talreVoTaxCodes = QBenterprise.AccountingLinkMain.getTALREVOTaxCodes("%")

                '-------
                ' Generate Labels and Dropdowns from available tax codes
                '-------
                If (talreVoTaxCodes.Count > 0) Then
                    For Each talreVoTaxCode As TaxCodes In talreVoTaxCodes
                        ' A failure while building one tax code's controls is swallowed, so that
                        ' code ends up with fewer or no boxes and the loop moves on to the next
                        ' code.
                        Try
                            ' Labels
                            Dim salesLabel As New Label
                            salesLabel.Text = talreVoTaxCode.TaxName & " Item"
                            salesLabel.Name = "sales_" & talreVoTaxCode.TaxName
                            salesLabel.AutoSize = True
                            salesLabel.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10, System.Drawing.FontStyle.Bold)
                            salesLabel.Location = New Drawing.Point(ctrlCnt, ctrlCnt2)
                            fp_sales.Controls.Add(salesLabel)
                            Dim purchaseLabel As New Label
                            purchaseLabel.Text = talreVoTaxCode.TaxName & " Item"
                            purchaseLabel.Name = "purchase_" & talreVoTaxCode.TaxName
                            purchaseLabel.AutoSize = True
                            purchaseLabel.Font = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 10, System.Drawing.FontStyle.Bold)
                            purchaseLabel.Location = New Drawing.Point(ctrlCnt, ctrlCnt2)
                            fp_purchase.Controls.Add(purchaseLabel)
                            ctrlCnt2 = ctrlCnt2 + 10
                            ' Combo Boxes
                            Dim salesSelection As New ComboBox
                            ' DropDownList allows only listed names, so a selection always
                            ' corresponds to an entry of ServiceList.
                            salesSelection.DropDownStyle = ComboBoxStyle.DropDownList
                            ' The handler is attached before the stored value is applied, so
                            ' restoring or auto-picking a value also runs qbItemChange and
                            ' re-saves it.
                            AddHandler salesSelection.SelectedIndexChanged, AddressOf qbItemChange
                            ' The tax name is upper-cased in the box name, which is also the INI
                            ' key, so tax codes "s" and "S" share the key salesItemSelection_S.
                            salesSelection.Name = "salesItemSelection_" & talreVoTaxCode.TaxName.ToUpper
                            Dim i As Integer
                            ' Names are added in ServiceList order so SelectedIndex maps straight
                            ' back to the QBXMLItem.
                            For Each item As QBXMLItem In Me.ServiceList
                                salesSelection.Items.Add(item.Name)
                            Next
                            'Attempt to get previously selected item
                            i = 0
                            ' A name stored in an earlier session takes precedence over the
                            ' name-based guess below.
                            storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, salesSelection.Name)
                            If storedItem <> "" Then
                                Try
                                    ' If the stored name is no longer in the list, the box stays
                                    ' at index -1, the ServiceList lookup throws, and the load is
                                    ' reported as incomplete; the user then has to pick again.
                                    salesSelection.SelectedItem = storedItem
                                    QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems.Add(Me.ServiceList(salesSelection.SelectedIndex))
                                Catch ex As Exception
                                    ReturnVal = False
                                End Try
                            Else
                                i = 0
                                foundItem = False
                                ' Auto-pick: a name matches when, lower-cased, it contains
                                ' "talrevo" and "sales" and ends with a space plus the tax name.
                                ' For tax code "S", "talreVo Sales S" becomes "talrevo sales s",
                                ' which ends with " s" and matches; these are the names
                                ' Button3_Click creates. The loop does not stop at a match, so
                                ' every match is added to TaxItems and the last one stays
                                ' selected.
                                For Each ii As String In salesSelection.Items
                                    If ((ii.ToLower().Contains("talrevo") And ii.ToLower().Contains("sales")) And ii.ToLower().EndsWith(" " & talreVoTaxCode.TaxName.ToLower())) Then
                                        salesSelection.SelectedIndex = i
                                        QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems.Add(Me.ServiceList(salesSelection.SelectedIndex))
                                        foundItem = True
                                    End If
                                    i = i + 1
                                Next
                                ' No matching item leaves this box empty and makes the load return
                                ' "false".
                                If Not foundItem Then
                                    ReturnVal = False
                                End If
                            End If
                            salesSelection.Size = New Size(200, 10)
                            fp_sales.Controls.Add(salesSelection)
                            ' ---------------------------------------------------------------
                            Dim purchaseSelection As New ComboBox
                            purchaseSelection.DropDownStyle = ComboBoxStyle.DropDownList
                            AddHandler purchaseSelection.SelectedIndexChanged, AddressOf qbItemChange
                            ' The purchase box key follows the same pattern with the
                            ' purchaseItemSelection_ prefix and an upper-cased tax name.
                            purchaseSelection.Name = "purchaseItemSelection_" & talreVoTaxCode.TaxName.ToUpper

                            ' Filled in NonInventoryList order so its SelectedIndex maps back to
                            ' NonInventoryList.
                            For Each item As QBXMLItem In Me.NonInventoryList
                                purchaseSelection.Items.Add(item.Name)
                            Next
                            'Attempt to get previously selected item
                            storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, purchaseSelection.Name)
                            If storedItem <> "" Then
                                Try
                                    purchaseSelection.SelectedItem = storedItem
                                    QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems.Add(Me.NonInventoryList(purchaseSelection.SelectedIndex))
                                Catch ex As Exception
                                    ReturnVal = False
                                End Try
                            Else
                                i = 0
                                foundItem = False
                                For Each ii As String In purchaseSelection.Items
                                    ' Same rule with "purchase": for tax code "S", "talreVo
                                    ' Purchase S" matches, which is the name Button3_Click gives
                                    ' the purchase item for that code.
                                    If ((ii.ToLower().Contains("talrevo") And ii.ToLower().Contains("purchase")) And ii.ToLower().EndsWith(" " & talreVoTaxCode.TaxName.ToLower())) Then
                                        purchaseSelection.SelectedIndex = i
                                        QBenterprise.AccountingLinkMain.QBHostInfo.TaxItems.Add(Me.NonInventoryList(purchaseSelection.SelectedIndex))
                                        foundItem = True
                                    End If
                                    i = i + 1

                                Next
                                If Not foundItem Then
                                    ReturnVal = False
                                End If
                            End If
                            purchaseSelection.Size = New Size(200, 10)
                            fp_purchase.Controls.Add(purchaseSelection)

                            'Increment location variables.
                            ctrlCnt2 = 10
                            ' Moves the next tax code's labels 20 to the right and back to the top
                            ' row.
                            ctrlCnt = ctrlCnt + 20
                        Catch ex As Exception

                        End Try
                    Next
                Else
                    ' With zero tax codes the function returns here, before the fixed role boxes
                    ' are filled or shown, so they keep whatever items they held.
                    Return "No Tax Codes Returned from talreVo"
                End If
            End If

            ' At qbXML 8 or later only the two default boxes are used: every per-code and role
            ' control is hidden and the form shrinks to 782x180.
            If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion >= 8 Then
                Label8.Text = "Default line items to use on Sales (Customer Invoices) and Purchase Items (Receipts)"
                Label10.Text = "Default Sales Line Item"
                Label5.Text = "Default Purchase Line Item"
                ' hide old line
                Label6.Hide()
                Label7.Hide()
                cb_rounding.Hide()
                cb_rounding_purchase.Hide()
                Label12.Hide()
                Label13.Hide()
                cb_default_notax_purchase.Hide()
                cb_default_notax_sales.Hide()
                fp_purchase.Hide()
                fp_sales.Hide()
                Label3.Hide()
                Label11.Hide()
                lbl_cis.Hide()
                cb_freight.Hide()
                cb_restock.Hide()
                cb_cis.Hide()
                btn_aus_addItems.Hide()
                Label9.Hide()
                MinimumSize = New Size(782, 180)
                Size = New Size(782, 180)
                ' Cleared before refilling so repeated loads do not duplicate names, then filled
                ' in list order to keep the index mapping.
                cb_default_purchase.Items.Clear()
                cb_default_sales.Items.Clear()
                ' AddHandler runs on every LoadQBItems call, so after several loads one change
                ' calls qbItemChange several times; each call saves the same value.
                AddHandler cb_default_purchase.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_default_sales.SelectedIndexChanged, AddressOf qbItemChange
                For Each item As QBXMLItem In Me.NonInventoryList
                    cb_default_purchase.Items.Add(item.Name)
                Next
                For Each item As QBXMLItem In Me.ServiceList
                    cb_default_sales.Items.Add(item.Name)
                Next
                Me.Refresh()
            Else
                ' Below qbXML 8 everything is shown again, the form grows to 782x439, and OK and
                ' Cancel are moved below the larger layout.
                Label8.Text = "Items used to select the tax code to use on Sales (Customer Invoices) and Purchase Items (Receipts)"
                Label10.Text = "Default Sales Line Item"
                Label5.Text = "Default Purchase Line Item"
                Label6.Show()
                Label7.Show()
                cb_rounding.Show()
                cb_rounding_purchase.Show()
                Label12.Show()
                Label13.Show()
                cb_default_notax_purchase.Show()
                cb_default_notax_sales.Show()
                fp_purchase.Show()
                fp_sales.Show()
                Label3.Show()
                Label11.Show()
                lbl_cis.Show()
                cb_freight.Show()
                cb_restock.Show()
                cb_cis.Show()
                btn_aus_addItems.Show()
                Label9.Show()
                MinimumSize = New Size(782, 439)
                Size = New Size(782, 439)
                Button1.Location = New Point(484, 362)
                Button2.Location = New Point(626, 362)

                ' All role boxes are cleared first so their items match the freshly loaded lists
                ' exactly.
                cb_cis.Items.Clear()
                cb_freight.Items.Clear()
                cb_restock.Items.Clear()
                cb_rounding.Items.Clear()
                cb_rounding_purchase.Items.Clear()
                cb_default_purchase.Items.Clear()
                cb_default_sales.Items.Clear()
                cb_default_notax_purchase.Items.Clear()
                cb_default_notax_sales.Items.Clear()


                AddHandler cb_cis.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_freight.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_restock.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_rounding.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_rounding_purchase.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_default_purchase.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_default_sales.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_default_notax_purchase.SelectedIndexChanged, AddressOf qbItemChange
                AddHandler cb_default_notax_sales.SelectedIndexChanged, AddressOf qbItemChange

                ' Every purchase-side role box takes NonInventoryList names and every sales-side
                ' box ServiceList names. OK_Button and the restore code below index the same
                ' lists, so a box must never be filled from the other list.
                For Each item As QBXMLItem In Me.NonInventoryList
                    cb_cis.Items.Add(item.Name)
                    cb_freight.Items.Add(item.Name)
                    cb_restock.Items.Add(item.Name)
                    cb_rounding_purchase.Items.Add(item.Name)
                    cb_default_purchase.Items.Add(item.Name)
                    cb_default_notax_purchase.Items.Add(item.Name)
                Next
                For Each item As QBXMLItem In Me.ServiceList
                    cb_rounding.Items.Add(item.Name)
                    cb_default_sales.Items.Add(item.Name)
                    cb_default_notax_sales.Items.Add(item.Name)
                Next
            End If

            '-------------
            'Attempt to get previously selected Item values

            If (QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 And (QBenterprise.AccountingLinkMain.talreVoVersion.Country = "United Kingdom")) Then
                ' CIS controls are shown only below qbXML 8 in a United Kingdom setup; the Else
                ' hides them in every other case, including 8 or later, where they were already
                ' hidden.
                cb_cis.Visible = True
                lbl_cis.Visible = True
                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_cis")
                If storedItem <> "" Then
                    Try
                        ' A stored name no longer in the list leaves index -1, the lookup throws,
                        ' and the load reports "false".
                        cb_cis.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemCIS = Me.NonInventoryList(cb_cis.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    For Each i As String In cb_cis.Items
                        ' Auto-pick for CIS takes any name containing both "talrevo" and "cis",
                        ' such as "talreVo CIS" created by Button3_Click; the last match wins.
                        If (i.ToLower().Contains("talrevo") And i.ToLower().Contains("cis")) Then
                            cb_cis.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemCIS = Me.NonInventoryList(cb_cis.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If
            Else
                cb_cis.Visible = False
                lbl_cis.Visible = False

            End If
            ' Freight, restocking and both rounding roles exist only below qbXML 8.
            If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 Then

                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_freight")
                If storedItem <> "" Then
                    Try
                        cb_freight.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemFreight = Me.NonInventoryList(cb_freight.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    For Each i As String In cb_freight.Items
                        ' "talreVo Freight", as created by Button3_Click, satisfies this match.
                        If (i.ToLower().Contains("talrevo") And i.ToLower().Contains("freight")) Then
                            cb_freight.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemFreight = Me.NonInventoryList(cb_freight.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If

                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_restock")
                If storedItem <> "" Then
                    Try
                        cb_restock.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemRestock = Me.NonInventoryList(cb_restock.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    For Each i As String In cb_restock.Items
                        ' "talreVo Restocking Fee" contains "restocking" and is picked here.
                        If (i.ToLower().Contains("talrevo") And i.ToLower().Contains("restocking")) Then
                            cb_restock.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemRestock = Me.NonInventoryList(cb_restock.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If

                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_rounding")
                If storedItem <> "" Then
                    Try
                        cb_rounding.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemRoundingSales = Me.ServiceList(cb_rounding.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    For Each i As String In cb_rounding.Items
                        ' Sales rounding searches the Service names for "talrevo" plus
                        ' "adjustment", which "talreVo Sales Adjustment" satisfies.
                        If (i.ToLower().Contains("talrevo") And i.ToLower().Contains("adjustment")) Then
                            cb_rounding.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemRoundingSales = Me.ServiceList(cb_rounding.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If


                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_rounding_purchase")
                If storedItem <> "" Then
                    Try
                        cb_rounding_purchase.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemRoundingPurchase = Me.NonInventoryList(cb_rounding_purchase.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    For Each i As String In cb_rounding_purchase.Items
                        ' Purchase rounding does not require "talrevo", only "adjustment" and
                        ' "purchase", so any Non-Inventory name containing both qualifies,
                        ' including "talreVo Purchase Adjustment"; the last match wins.
                        If (i.ToLower().Contains("adjustment") And i.ToLower().Contains("purchase")) Then
                            cb_rounding_purchase.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemRoundingPurchase = Me.NonInventoryList(cb_rounding_purchase.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If
            End If

            ' The default sales role is restored in every version, since it stays visible at qbXML
            ' 8 or later.
            storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_sales")
            If storedItem <> "" Then
                Try
                    cb_default_sales.SelectedItem = storedItem
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultSales = Me.ServiceList(cb_default_sales.SelectedIndex)
                Catch ex As Exception
                    ReturnVal = False
                End Try
            Else
                Dim ii As Integer = 0
                Dim found = False
                For Each i As String In cb_default_sales.Items
                    ' Names containing "no tax" are excluded so a no-tax default item is not taken
                    ' as the taxed default; "talreVo Sales Default" matches.
                    If (i.ToLower().Contains("default") And i.ToLower().Contains("sales") And Not i.ToLower.Contains("no tax")) Then
                        cb_default_sales.SelectedIndex = ii
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultSales = Me.ServiceList(cb_default_sales.SelectedIndex)
                        found = True
                    End If
                    ii = ii + 1
                Next
                If Not found Then
                    ReturnVal = False
                End If
            End If

            ' The no-tax defaults are used only below qbXML 8.
            If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 Then
                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_notax_sales")
                If storedItem <> "" Then
                    Try
                        cb_default_notax_sales.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxSales = Me.ServiceList(cb_default_notax_sales.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    ' The candidates come from cb_default_sales, which was filled from ServiceList
                    ' in the same loop and order as cb_default_notax_sales, so ii is also a valid
                    ' index for cb_default_notax_sales.
                    For Each i As String In cb_default_sales.Items
                        If (i.ToLower().Contains("default") And i.ToLower().Contains("no tax") And i.ToLower().Contains("sales")) Then
                            cb_default_notax_sales.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxSales = Me.ServiceList(cb_default_notax_sales.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If
            End If

            ' The default purchase role is restored in every version, like the default sales role.
            storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_purchase")
            If storedItem <> "" Then
                Try
                    cb_default_purchase.SelectedItem = storedItem
                    QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultPurchase = Me.NonInventoryList(cb_default_purchase.SelectedIndex)
                Catch ex As Exception
                    ReturnVal = False
                End Try
            Else
                Dim ii As Integer = 0
                Dim found = False
                For Each i As String In cb_default_purchase.Items
                    ' As for sales, "no tax" names are excluded; "talreVo Purchase Default"
                    ' matches.
                    If (i.ToLower().Contains("default") And i.ToLower().Contains("purchase") And Not i.ToLower.Contains("no tax")) Then
                        cb_default_purchase.SelectedIndex = ii
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultPurchase = Me.NonInventoryList(cb_default_purchase.SelectedIndex)
                        found = True
                    End If
                    ii = ii + 1
                Next
                If Not found Then
                    ReturnVal = False
                End If
            End If

            If QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion < 8 Then
                storedItem = common.iniLoad(QBenterprise.AccountingLinkMain.talreVoConnectionInfo.host & "_" & QBenterprise.AccountingLinkMain.talreVoConnectionInfo.selectedCompany, "cb_default_notax_purchase")
                If storedItem <> "" Then
                    Try
                        cb_default_notax_purchase.SelectedItem = storedItem
                        QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxPurchase = Me.NonInventoryList(cb_default_notax_purchase.SelectedIndex)
                    Catch ex As Exception
                        ReturnVal = False
                    End Try
                Else
                    Dim ii As Integer = 0
                    Dim found = False
                    For Each i As String In cb_default_notax_purchase.Items
                        ' The no-tax purchase default needs "default", "no tax" and "purchase" all
                        ' present in the lower-cased name.
                        If (i.ToLower().Contains("default") And i.ToLower().Contains("no tax") And i.ToLower().Contains("purchase")) Then
                            cb_default_notax_purchase.SelectedIndex = ii
                            QBenterprise.AccountingLinkMain.QBHostInfo.ItemDefaultNoTaxPurchase = Me.NonInventoryList(cb_default_notax_purchase.SelectedIndex)
                            found = True
                        End If
                        ii = ii + 1
                    Next
                    If Not found Then
                        ReturnVal = False
                    End If
                End If
            End If

        End If

        ' The result is returned as a string: "true" only when no role cleared ReturnVal.
        If ReturnVal Then
            Return "true"
        Else
            Return "false"
        End If

    End Function

    ''' <summary>
    ''' This needs talreVoTaxCodes from an earlier LoadQBItems, and that list is filled only below
    ''' qbXML 8, which is the only mode in which this button is shown.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles btn_aus_addItems.Click
        ' Holds one message per add whose status was not OK. These are reported together at the
        ' end, while an exception ends the run at once.
        Dim failedItems As New ArrayList
        ' With no tax codes nothing is created and the user is told why; the closing message and
        ' restart at the end still follow.
        If Me.talreVoTaxCodes.Count > 0 Then
            ' The per-code items reference tax codes by FullName, so codes of the same names must
            ' already exist in QuickBooks. The role items created later carry no tax code and must
            ' be set by hand, as the message states.
            Dim userResponse As MsgBoxResult = MsgBox("Please make sure that the Tax Codes in talreVo match the tax codes in QuickBooks before running this process.  You will need to manually specifiy the correct tax codes on the " _
                                         & If(QBenterprise.AccountingLinkMain.talreVoVersion.Country = "United Kingdom", "Default, Adjustment, Restocking Fee, Freight and CIS", "Default, Adjustment, Restocking Fee and Freight") _
                                         & " items created in QuickBooks" & vbCrLf & vbCrLf & "Do you wish to add the required items into QuickBooks?. ", MsgBoxStyle.YesNo, "Add Items to QuickBooks")

            ' Any answer other than Yes skips every request; the code after this If still runs.
            If userResponse = MsgBoxResult.Yes Then

                '------------------------------
                ' Add Sales Tax Items
                '------------------------------
                Dim QBADDItem_xmlRq As String = ""
                ' One Service item per tax code, named "talreVo Sales " plus the tax name, which
                ' is exactly the pattern LoadQBItems auto-picks for that code's sales box.
                For Each talreVoTaxCode As TaxCodes In talreVoTaxCodes
                    ' The request string is reset for each tax code because each add is sent as
                    ' its own qbXML document.
                    QBADDItem_xmlRq = ""
                    '----------------------------------------------------
                    'Write info to QuickBooks
                    '----------------------------------------------------
                    QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                    QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                    QBADDItem_xmlRq += ("<QBXML>")
                    QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                    QBADDItem_xmlRq += ("<ItemServiceAddRq>")
                    QBADDItem_xmlRq += ("<ItemServiceAdd>")
                    QBADDItem_xmlRq += ("<Name>" & "talreVo Sales " & talreVoTaxCode.TaxName & "</Name>")
                    QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                    ' Sets the item's tax code to the code of the same name, which is what makes
                    ' the item usable for selecting that tax code.
                    QBADDItem_xmlRq += ("<SalesTaxCodeRef><FullName>" & talreVoTaxCode.TaxName & "</FullName></SalesTaxCodeRef>")  ' Assign Tax Code
                    QBADDItem_xmlRq += ("<SalesOrPurchase>")
                    QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code " & talreVoTaxCode.TaxName & " for Sales Line Items" & "</Desc>")
                    QBADDItem_xmlRq += ("<AccountRef>")
                    ' getAccount is called for each item and asks QuickBooks for the first active
                    ' Income account; its ListID and FullName fill AccountRef.
                    Dim accInfo() As String = getAccount("Income")
                    QBADDItem_xmlRq += ("<ListID>" & accInfo(0) & "</ListID>")
                    QBADDItem_xmlRq += ("<FullName>" & accInfo(1) & "</FullName>")
                    QBADDItem_xmlRq += ("</AccountRef>")
                    QBADDItem_xmlRq += ("</SalesOrPurchase>")
                    QBADDItem_xmlRq += ("</ItemServiceAdd>")
                    QBADDItem_xmlRq += ("</ItemServiceAddRq>")
                    QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                    QBADDItem_xmlRq += ("</QBXML>")

                    Dim NewItemResponseString As String
                    Try
                        NewItemResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                        Dim QBNewItem_xmlreply As New XmlDocument
                        QBNewItem_xmlreply.LoadXml(NewItemResponseString)
                        '-------
                        ' Get the main XML node
                        '-------
                        Dim QBNewItem_xmlNodeList As XmlNodeList = QBNewItem_xmlreply.GetElementsByTagName("ItemServiceAddRs")
                        ' Only the first ItemServiceAddRs is read, since each request holds a
                        ' single add.
                        Dim oNode As XmlNode = QBNewItem_xmlNodeList(0)
                        Dim hAttributes As XmlAttributeCollection = oNode.Attributes
                        Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                        Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                        Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                        ' Compared exactly with "Status OK": any other text is recorded and shown
                        ' in the summary but does not stop the run.
                        If statusMessage <> "Status OK" Then
                            failedItems.Add("A problem occured while adding Sales Item for tax code " & talreVoTaxCode.TaxName & " to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                        End If
                    Catch ex As Exception
                        ' On an exception the form is hidden and the handler exits, so items
                        ' already created stay in QuickBooks and the summary and restart are
                        ' skipped.
                        MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                        Me.Hide()
                        Exit Sub
                    End Try

                Next
                '------------------------------
                ' Add Purchase Tax Items
                '------------------------------
                For Each talreVoTaxCode As TaxCodes In talreVoTaxCodes
                    ' Purchase items are Non-Inventory items named "talreVo Purchase " plus the
                    ' tax name, matching the purchase auto-pick, and are posted to an Expense
                    ' account.
                    QBADDItem_xmlRq = ""
                    '----------------------------------------------------
                    'Write info to QuickBooks
                    '----------------------------------------------------
                    QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                    QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                    QBADDItem_xmlRq += ("<QBXML>")
                    QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                    QBADDItem_xmlRq += ("<ItemNonInventoryAddRq>")
                    QBADDItem_xmlRq += ("<ItemNonInventoryAdd>")
                    QBADDItem_xmlRq += ("<Name>" & "talreVo Purchase " & talreVoTaxCode.TaxName & "</Name>")
                    QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                    QBADDItem_xmlRq += ("<SalesTaxCodeRef><FullName>" & talreVoTaxCode.TaxName & "</FullName></SalesTaxCodeRef>")
                    QBADDItem_xmlRq += ("<SalesOrPurchase>")
                    QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code " & talreVoTaxCode.TaxName & " for Purchase Line Items" & "</Desc>")
                    QBADDItem_xmlRq += ("<AccountRef>")
                    Dim accInfo() As String = getAccount("Expense")
                    QBADDItem_xmlRq += ("<ListID>" & accInfo(0) & "</ListID>")
                    QBADDItem_xmlRq += ("<FullName>" & accInfo(1) & "</FullName>")
                    QBADDItem_xmlRq += ("</AccountRef>")
                    QBADDItem_xmlRq += ("</SalesOrPurchase>")
                    QBADDItem_xmlRq += ("</ItemNonInventoryAdd>")
                    QBADDItem_xmlRq += ("</ItemNonInventoryAddRq>")
                    QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                    QBADDItem_xmlRq += ("</QBXML>")

                    Dim NewItemResponseString As String
                    Try
                        NewItemResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                        Dim QBNewItem_xmlreply As New XmlDocument
                        QBNewItem_xmlreply.LoadXml(NewItemResponseString)
                        '-------
                        ' Get the main XML node
                        '-------
                        Dim QBNewItem_xmlNodeList As XmlNodeList = QBNewItem_xmlreply.GetElementsByTagName("ItemNonInventoryAddRs")
                        ' Reads the first ItemNonInventoryAddRs; the status handling is the same
                        ' as for the sales items.
                        Dim oNode As XmlNode = QBNewItem_xmlNodeList(0)
                        Dim hAttributes As XmlAttributeCollection = oNode.Attributes
                        Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                        Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                        Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                        If statusMessage <> "Status OK" Then
                            failedItems.Add("A problem occured while adding Purchase Item for tax code " & talreVoTaxCode.TaxName & " to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                        End If
                    Catch ex As Exception
                        MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                        Me.Hide()
                        Exit Sub
                    End Try

                Next

                '----------------------------------------------------
                'Write Freight Item
                '----------------------------------------------------
                QBADDItem_xmlRq = ("")
                ' The role items from here on are created once each, not per tax code, and have no
                ' SalesTaxCodeRef, so their tax codes have to be set in QuickBooks afterwards.
                QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                QBADDItem_xmlRq += ("<QBXML>")
                QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                QBADDItem_xmlRq += ("<ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("<ItemNonInventoryAdd>")
                ' Named so the freight auto-pick, which needs "talrevo" and "freight", finds it.
                QBADDItem_xmlRq += ("<Name>" & "talreVo Freight" & "</Name>")
                QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                QBADDItem_xmlRq += ("<SalesOrPurchase>")
                QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for Freight Line Items" & "</Desc>")
                QBADDItem_xmlRq += ("<AccountRef>")
                Dim accInfo2() As String = getAccount("Expense")
                QBADDItem_xmlRq += ("<ListID>" & accInfo2(0) & "</ListID>")
                QBADDItem_xmlRq += ("<FullName>" & accInfo2(1) & "</FullName>")
                QBADDItem_xmlRq += ("</AccountRef>")
                QBADDItem_xmlRq += ("</SalesOrPurchase>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAdd>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                QBADDItem_xmlRq += ("</QBXML>")

                Dim NewItemFreightResponseString As String
                Try
                    NewItemFreightResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                    Dim QBNewFreightItem_xmlreply As New XmlDocument
                    QBNewFreightItem_xmlreply.LoadXml(NewItemFreightResponseString)
                    '-------
                    ' Get the main XML node
                    '-------
                    Dim NewFreightItem_xmlNodeList As XmlNodeList = QBNewFreightItem_xmlreply.GetElementsByTagName("ItemNonInventoryAddRs")
                    Dim toNode2 As XmlNode = NewFreightItem_xmlNodeList(0)
                    Dim hAttributes As XmlAttributeCollection = toNode2.Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                    If statusMessage <> "Status OK" Then
                        failedItems.Add("A problem occured while adding Item for Freight to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                    End If
                Catch ex As Exception
                    MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                    Me.Hide()
                    Exit Sub
                End Try

                '----------------------------------------------------
                'Write Restocking Fee Item
                '----------------------------------------------------
                QBADDItem_xmlRq = ("")
                QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                QBADDItem_xmlRq += ("<QBXML>")
                QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                QBADDItem_xmlRq += ("<ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("<ItemNonInventoryAdd>")
                ' "talreVo Restocking Fee" contains "restocking", so the restock auto-pick finds
                ' it.
                QBADDItem_xmlRq += ("<Name>" & "talreVo Restocking Fee" & "</Name>")
                QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                QBADDItem_xmlRq += ("<SalesOrPurchase>")
                QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for Restocking Fee Line Items" & "</Desc>")
                QBADDItem_xmlRq += ("<AccountRef>")
                Dim accInfo3() As String = getAccount("Expense")
                QBADDItem_xmlRq += ("<ListID>" & accInfo3(0) & "</ListID>")
                QBADDItem_xmlRq += ("<FullName>" & accInfo3(1) & "</FullName>")
                QBADDItem_xmlRq += ("</AccountRef>")
                QBADDItem_xmlRq += ("</SalesOrPurchase>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAdd>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                QBADDItem_xmlRq += ("</QBXML>")

                Dim NewItemRestockResponseString As String
                Try
                    NewItemRestockResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                    Dim QBNewRestockItem_xmlreply As New XmlDocument
                    QBNewRestockItem_xmlreply.LoadXml(NewItemRestockResponseString)
                    '-------
                    ' Get the main XML node
                    '-------
                    Dim NewRestockItem_xmlNodeList As XmlNodeList = QBNewRestockItem_xmlreply.GetElementsByTagName("ItemNonInventoryAddRs")
                    Dim toNode3 As XmlNode = NewRestockItem_xmlNodeList(0)
                    Dim hAttributes As XmlAttributeCollection = toNode3.Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                    If statusMessage <> "Status OK" Then
                        failedItems.Add("A problem occured while adding Item for Restocking Fee to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                    End If
                Catch ex As Exception
                    MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                    Me.Hide()
                    Exit Sub
                End Try

                '----------------------------------------------------
                'Write Rounding Item
                '----------------------------------------------------
                QBADDItem_xmlRq = ("")
                QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                QBADDItem_xmlRq += ("<QBXML>")
                QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                QBADDItem_xmlRq += ("<ItemServiceAddRq>")
                QBADDItem_xmlRq += ("<ItemServiceAdd>")
                ' Created as a Service item so it appears in ServiceList and satisfies the sales
                ' rounding match on "talrevo" and "adjustment".
                QBADDItem_xmlRq += ("<Name>" & "talreVo Sales Adjustment" & "</Name>")
                QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                QBADDItem_xmlRq += ("<SalesOrPurchase>")
                QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for Sales Rounding Adjustment Line Items" & "</Desc>")
                QBADDItem_xmlRq += ("<AccountRef>")
                Dim accInfo4() As String = getAccount("Income")
                QBADDItem_xmlRq += ("<ListID>" & accInfo4(0) & "</ListID>")
                QBADDItem_xmlRq += ("<FullName>" & accInfo4(1) & "</FullName>")
                QBADDItem_xmlRq += ("</AccountRef>")
                QBADDItem_xmlRq += ("</SalesOrPurchase>")
                QBADDItem_xmlRq += ("</ItemServiceAdd>")
                QBADDItem_xmlRq += ("</ItemServiceAddRq>")
                QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                QBADDItem_xmlRq += ("</QBXML>")

                Dim NewItemRoundingSalesResponseString As String
                Try
                    NewItemRoundingSalesResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                    Dim QBNewRoundingItem_xmlreply As New XmlDocument
                    QBNewRoundingItem_xmlreply.LoadXml(NewItemRoundingSalesResponseString)
                    '-------
                    ' Get the main XML node
                    '-------
                    Dim NewRoundingItem_xmlNodeList As XmlNodeList = QBNewRoundingItem_xmlreply.GetElementsByTagName("ItemServiceAddRs")
                    Dim toNode3 As XmlNode = NewRoundingItem_xmlNodeList(0)
                    Dim hAttributes As XmlAttributeCollection = toNode3.Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                    If statusMessage <> "Status OK" Then
                        failedItems.Add("A problem occured while adding Item for Sales Rounding Adjustment to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                    End If
                Catch ex As Exception
                    MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                    Me.Hide()
                    Exit Sub
                End Try

                '----------------------------------------------------
                'Write Rounding Item purchase
                '----------------------------------------------------
                QBADDItem_xmlRq = ("")
                QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                QBADDItem_xmlRq += ("<QBXML>")
                QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                QBADDItem_xmlRq += ("<ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("<ItemNonInventoryAdd>")
                ' Created as a Non-Inventory item so it appears in NonInventoryList and satisfies
                ' the purchase rounding match on "adjustment" and "purchase".
                QBADDItem_xmlRq += ("<Name>" & "talreVo Purchase Adjustment" & "</Name>")
                QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                QBADDItem_xmlRq += ("<SalesOrPurchase>")
                QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for Purchase Rounding Adjustment Line Items" & "</Desc>")
                QBADDItem_xmlRq += ("<AccountRef>")
                Dim accInfo5() As String = getAccount("Expense")
                QBADDItem_xmlRq += ("<ListID>" & accInfo5(0) & "</ListID>")
                QBADDItem_xmlRq += ("<FullName>" & accInfo5(1) & "</FullName>")
                QBADDItem_xmlRq += ("</AccountRef>")
                QBADDItem_xmlRq += ("</SalesOrPurchase>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAdd>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                QBADDItem_xmlRq += ("</QBXML>")

                Dim NewItemRoundingPurchaseResponseString As String
                Try
                    NewItemRoundingPurchaseResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                    Dim QBNewRoundingItem_xmlreply As New XmlDocument
                    QBNewRoundingItem_xmlreply.LoadXml(NewItemRoundingPurchaseResponseString)
                    '-------
                    ' Get the main XML node
                    '-------
                    Dim NewRoundingItem_xmlNodeList As XmlNodeList = QBNewRoundingItem_xmlreply.GetElementsByTagName("ItemNonInventoryAddRs")
                    ' Reads the attributes straight from the first ItemNonInventoryAddRs; the
                    ' status handling matches the other adds.
                    Dim hAttributes As XmlAttributeCollection = NewRoundingItem_xmlNodeList(0).Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                    If statusMessage <> "Status OK" Then
                        failedItems.Add("A problem occured while adding Item for Purchase Rounding Adjustment to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                    End If
                Catch ex As Exception
                    MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                    Me.Hide()
                    Exit Sub
                End Try


                '---------------------------------------------------
                'Write Default Item
                '----------------------------------------------------
                QBADDItem_xmlRq = ("")
                QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                QBADDItem_xmlRq += ("<QBXML>")
                QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                QBADDItem_xmlRq += ("<ItemServiceAddRq>")
                QBADDItem_xmlRq += ("<ItemServiceAdd>")
                ' Contains "default" and "sales" but not "no tax", so LoadQBItems auto-picks it as
                ' the default sales item.
                QBADDItem_xmlRq += ("<Name>" & "talreVo Sales Default" & "</Name>")
                QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                QBADDItem_xmlRq += ("<SalesOrPurchase>")
                QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for Default Sales Line Items" & "</Desc>")
                QBADDItem_xmlRq += ("<AccountRef>")
                Dim accInfo6() As String = getAccount("Income")
                QBADDItem_xmlRq += ("<ListID>" & accInfo6(0) & "</ListID>")
                QBADDItem_xmlRq += ("<FullName>" & accInfo6(1) & "</FullName>")
                QBADDItem_xmlRq += ("</AccountRef>")
                QBADDItem_xmlRq += ("</SalesOrPurchase>")
                QBADDItem_xmlRq += ("</ItemServiceAdd>")
                QBADDItem_xmlRq += ("</ItemServiceAddRq>")
                QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                QBADDItem_xmlRq += ("</QBXML>")

                Dim NewItemDefaultResponseString As String
                Try
                    NewItemDefaultResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                    Dim QBNewDefaultItem_xmlreply As New XmlDocument
                    QBNewDefaultItem_xmlreply.LoadXml(NewItemDefaultResponseString)
                    '-------
                    ' Get the main XML node
                    '-------
                    Dim NewDefaultItem_xmlNodeList As XmlNodeList = QBNewDefaultItem_xmlreply.GetElementsByTagName("ItemServiceAddRs")
                    Dim toNode3 As XmlNode = NewDefaultItem_xmlNodeList(0)
                    Dim hAttributes As XmlAttributeCollection = toNode3.Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                    If statusMessage <> "Status OK" Then
                        failedItems.Add("A problem occured while adding Item for Default Sales to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                    End If
                Catch ex As Exception
                    MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                    Me.Hide()
                    Exit Sub
                End Try

                '----------------------------------------------------
                'Write Default Purchase Item
                '----------------------------------------------------
                QBADDItem_xmlRq = ("")
                QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                QBADDItem_xmlRq += ("<QBXML>")
                QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                QBADDItem_xmlRq += ("<ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("<ItemNonInventoryAdd>")
                ' Contains "default" and "purchase" but not "no tax", so it becomes the
                ' auto-picked default purchase item.
                QBADDItem_xmlRq += ("<Name>" & "talreVo Purchase Default" & "</Name>")
                QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                QBADDItem_xmlRq += ("<SalesOrPurchase>")
                QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for Default Purchase Line Items" & "</Desc>")
                QBADDItem_xmlRq += ("<AccountRef>")
                Dim accInfo7() As String = getAccount("Expense")
                QBADDItem_xmlRq += ("<ListID>" & accInfo7(0) & "</ListID>")
                QBADDItem_xmlRq += ("<FullName>" & accInfo7(1) & "</FullName>")
                QBADDItem_xmlRq += ("</AccountRef>")
                QBADDItem_xmlRq += ("</SalesOrPurchase>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAdd>")
                QBADDItem_xmlRq += ("</ItemNonInventoryAddRq>")
                QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                QBADDItem_xmlRq += ("</QBXML>")

                Dim NewItemDefaultPurchaseResponseString As String
                Try
                    NewItemDefaultPurchaseResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                    Dim QBNewDefaultItem_xmlreply As New XmlDocument
                    QBNewDefaultItem_xmlreply.LoadXml(NewItemDefaultPurchaseResponseString)
                    '-------
                    ' Get the main XML node
                    '-------
                    Dim NewDefaultItem_xmlNodeList As XmlNodeList = QBNewDefaultItem_xmlreply.GetElementsByTagName("ItemNonInventoryAddRs")
                    Dim oNode As XmlNode = NewDefaultItem_xmlNodeList(0)
                    Dim hAttributes As XmlAttributeCollection = oNode.Attributes
                    Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                    Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                    Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                    If statusMessage <> "Status OK" Then
                        failedItems.Add("A problem occured while adding Item for Default Purchase to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                    End If
                Catch ex As Exception
                    MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                    Me.Hide()
                    Exit Sub
                End Try

                '----------------------------------------------------
                'Write CIS Item
                '----------------------------------------------------
                If QBenterprise.AccountingLinkMain.talreVoVersion.Country = "United Kingdom" Then ' Check if this is UK else skip
                    ' The CIS item is created only for a United Kingdom setup, matching where
                    ' LoadQBItems shows and auto-picks cb_cis.
                    QBADDItem_xmlRq = ("")
                    QBADDItem_xmlRq += ("<?xml version=""1.0"" ?>")
                    QBADDItem_xmlRq += ("<?qbxml version=""" & QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion & """?>")
                    QBADDItem_xmlRq += ("<QBXML>")
                    QBADDItem_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
                    QBADDItem_xmlRq += ("<ItemNonInventoryAddRq>")
                    QBADDItem_xmlRq += ("<ItemNonInventoryAdd>")
                    QBADDItem_xmlRq += ("<Name>" & "talreVo CIS" & "</Name>")
                    QBADDItem_xmlRq += ("<IsActive>1</IsActive>")
                    QBADDItem_xmlRq += ("<SalesOrPurchase>")
                    QBADDItem_xmlRq += ("<Desc>" & "Used to apply Tax Code for CIS Line Items" & "</Desc>")
                    QBADDItem_xmlRq += ("<AccountRef>")
                    Dim accInfo8() As String = getAccount("Expense")
                    QBADDItem_xmlRq += ("<ListID>" & accInfo8(0) & "</ListID>")
                    QBADDItem_xmlRq += ("<FullName>" & accInfo8(1) & "</FullName>")
                    QBADDItem_xmlRq += ("</AccountRef>")
                    QBADDItem_xmlRq += ("</SalesOrPurchase>")
                    QBADDItem_xmlRq += ("</ItemNonInventoryAdd>")
                    QBADDItem_xmlRq += ("</ItemNonInventoryAddRq>")
                    QBADDItem_xmlRq += ("</QBXMLMsgsRq>")
                    QBADDItem_xmlRq += ("</QBXML>")

                    Dim NewItemCISResponseString As String
                    Try
                        NewItemCISResponseString = QBenterprise.AccountingLinkMain.getQBReply(QBADDItem_xmlRq, False)
                        Dim QBNewCISItem_xmlreply As New XmlDocument
                        QBNewCISItem_xmlreply.LoadXml(NewItemCISResponseString)
                        '-------
                        ' Get the main XML node
                        '-------
                        Dim NewCISItem_xmlNodeList As XmlNodeList = QBNewCISItem_xmlreply.GetElementsByTagName("ItemNonInventoryAddRs")
                        Dim toNode3 As XmlNode = NewCISItem_xmlNodeList(0)
                        Dim hAttributes As XmlAttributeCollection = toNode3.Attributes
                        Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
                        Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error" 
                        Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
                        If statusMessage <> "Status OK" Then
                            failedItems.Add("A problem occured while adding Item for CIS to Items list in QuickBooks." & vbCrLf & statusCode & vbCrLf & statusMessage)
                        End If
                    Catch ex As Exception
                        MsgBox("Exception : Error adding Items to Items list in QuickBooks." & vbCrLf & ex.Message)
                        Me.Hide()
                        Exit Sub
                    End Try
                End If
            End If
        Else
            MsgBox("Unable to Add Item to QuickBooks." & vbCrLf & "Please double check that the tax codes on the new line items in QuickBooks are correct." & vbCrLf & "No Tax Codes Found in talreVo.", MsgBoxStyle.OkCancel, "Cannot Add")
        End If

        ' All non-OK statuses are shown together in one dialog, one message per line.
        If (failedItems.Count > 0) Then
            Dim msgstr As String = ""
            For Each i As String In failedItems
                msgstr = msgstr + i + vbCrLf
            Next
            MessageBox.Show(msgstr, "Errors / Warnings", MessageBoxButtons.OK)
        End If

        ' A new process is started from the same executable and this one exits, so the newly
        ' created items are picked up by a fresh start instead of by refreshing the lists in
        ' place.
        MsgBox("Items have been added to QuickBooks.  You will now need to restart the Accounting Link.", MsgBoxStyle.OkOnly, "Items Added")
        Process.Start(Application.ExecutablePath)
        System.Windows.Forms.Application.Exit()
    End Sub
    ''' <summary>
    ''' Returns a string array whose element 0 is the ListID and element 1 the FullName of the first
    ''' active account of accountType. With no such account both are empty strings. On an exception
    ''' it shows the message and returns False instead of an array.
    ''' </summary>
    Public Function getAccount(accountType As String)
        Dim accID As String = ""
        Dim accName As String = ""
        Dim acctRet_xmlRq As String = ""

        acctRet_xmlRq += ("<?xml version=""1.0"" ?>")
        acctRet_xmlRq += ("<?qbxml version=""" &
                      QBenterprise.AccountingLinkMain.QBHostInfo.SupportedQBXMLVersion &
                      """?>")
        acctRet_xmlRq += ("<QBXML>")
        acctRet_xmlRq += ("<QBXMLMsgsRq onError=""stopOnError"">")
        acctRet_xmlRq += ("<AccountQueryRq>")
        ' MaxReturned 1 limits the reply to one account, so the loop below runs at most once and
        ' the account used is whichever one QuickBooks returns first.
        acctRet_xmlRq += ("<MaxReturned>1</MaxReturned>")
        acctRet_xmlRq += ("<ActiveStatus>ActiveOnly</ActiveStatus>")
        ' accountType goes into the request unchanged; this file passes only "Income" or
        ' "Expense".
        acctRet_xmlRq += ("<AccountType>" & accountType & "</AccountType>")
        acctRet_xmlRq += ("</AccountQueryRq>")
        acctRet_xmlRq += ("</QBXMLMsgsRq>")
        acctRet_xmlRq += ("</QBXML>")

        Try
            '----------------------------------------------------
            ' Get Account ID value from QuickBooks
            Dim ResponseString As String
            ResponseString = QBenterprise.AccountingLinkMain.getQBReply(acctRet_xmlRq, False)
            '----------------------------------------------------
            Dim xmlreply As New XmlDocument
            xmlreply.LoadXml(ResponseString)
            Dim oNode As XmlNode = xmlreply.GetElementsByTagName("AccountQueryRs").Item(0)
            Dim hAttributes As XmlAttributeCollection = oNode.Attributes
            'Response Status Node
            '------
            Dim statusCode = hAttributes.GetNamedItem("statusCode").Value
            Dim statusSeverity = hAttributes.GetNamedItem("statusSeverity").Value                    ' Severity will be either "Info", "Warn" or "Error"
            Dim statusMessage = hAttributes.GetNamedItem("statusMessage").Value
            ' The // XPath searches the whole reply; for each AccountRet the last ListID and
            ' FullName children found are the ones kept.
            Dim custList As XmlNodeList = oNode.SelectNodes("//AccountRet")

            For i = 0 To (custList.Count - 1)
                Dim accountNode As XmlNode = CType(custList.Item(i), XmlNode)
                For Each ListIDNode As XmlElement In accountNode.SelectNodes("./ListID")
                    accID = ListIDNode.InnerText
                Next
                For Each ListNameNode As XmlElement In accountNode.SelectNodes("./FullName")
                    accName = ListNameNode.InnerText
                Next
            Next
            '----------------------------------------------------

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkCancel, "Error")
            Return False
        End Try
        ' Declared with upper bound 2, so the array has three elements; only the first two are
        ' filled.
        Dim accountdetails(2) As String
        accountdetails(0) = accID
        accountdetails(1) = accName
        Return accountdetails
    End Function

End Class
