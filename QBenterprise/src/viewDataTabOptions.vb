''' <summary>
''' Lets the user give each invoice and supplier-invoice field a numeric slot and an on/off
''' checkbox, storing every choice in the "NUD" section of an ini store through the shared Common
''' helper. Load restores the stored values into the spinners and checkboxes. A spinner edit, by
''' mouse or key, saves the new value and then looks for one other spinner in the same group holding
''' that value. If it finds one, it moves that spinner to the lowest free slot and saves it too.
''' Checkbox changes are saved as "True"/"False" text, which Load converts back.
''' </summary>
Public Class viewDataTabOptions

    ''' <summary>
    ''' Upper bound of the free-slot search for the nud_invoice group, matching the ten invoice
    ''' spinners wired to the handlers below.
    ''' </summary>
    Public thisNumber As Integer = 10
    ''' <summary>
    ''' Upper bound of the free-slot search for the nud_supinvoice group, matching its eight wired
    ''' spinners.
    ''' </summary>
    Public thisSupNumber As Integer = 8
    Public common As New Common

    ''' <summary>
    ''' Keeps slot numbers unique within a group after a mouse edit.
    ''' </summary>
    Private Sub NumericUpDown9_MouseUp(sender As Object, e As MouseEventArgs) Handles nud_invoice_currency.MouseUp, nud_invoice_totalEx.MouseUp, nud_invoice_totalInc.MouseUp, nud_invoice_gst.MouseUp, nud_invoice_clientName.MouseUp, nud_invoice_date.MouseUp, nud_invoice_category.MouseUp, nud_invoice_jobNo.MouseUp, nud_invoice_orderNumber.MouseUp, nud_invoice_dueDate.MouseUp, nud_supinvoice_date.MouseUp, nud_supinvoice_clientName.MouseUp, nud_supinvoice_currency.MouseUp, nud_supinvoice_PONumber.MouseUp, nud_supinvoice_category.MouseUp, nud_supinvoice_supplierNumber.MouseUp, nud_supinvoice_totalEx.MouseUp, nud_supinvoice_totalInc.MouseUp
        Dim thisNud As NumericUpDown = sender
        ' The edited spinner's value is saved first, so it always wins a clash and the other
        ' spinner is the one that moves.
        common.iniSave("NUD", thisNud.Name, thisNud.Value)
        Dim thisNum As Decimal = 0
        Dim thisNudText As String = ""
        ' InStr returns a position, and any non-zero position counts as True. "nud_invoice" does
        ' not occur inside "nud_supinvoice", so the two prefixes split the spinners into two
        ' separate groups.
        If (InStr(thisNud.Name, "nud_invoice")) Then
            thisNum = thisNumber
            thisNudText = "nud_invoice"
        Else
            thisNum = thisSupNumber
            thisNudText = "nud_supinvoice"
        End If
        For Each c As Control In Controls
            If TypeOf c Is NumericUpDown Then
                Dim thisRow As NumericUpDown = c
                ' Only the first clashing spinner found in the same group is handled, because of
                ' the Exit Sub below.
                If (thisRow.Value = thisNud.Value And thisRow IsNot thisNud) And (InStr(thisRow.Name, thisNudText)) Then
                    Dim index As Decimal = 1
                    Dim numAvailable As Boolean = False
                    Dim availableNum As Decimal = 0
                    ' Tries candidate slots 1 to thisNum in order. For example, with the invoice
                    ' group holding 1, 2, 3, 4 and a clash on 3, the slots 1 to 4 are taken and 5
                    ' is chosen.
                    Do Until index = thisNum + 1
                        numAvailable = False
                        For Each d As Control In Controls
                            If TypeOf d Is NumericUpDown Then
                                Dim thischeck As NumericUpDown = d
                                ' The edited spinner is skipped here, but the clashing spinner
                                ' still holds the same value, so that value stays marked as taken.
                                If (thischeck IsNot thisNud) Then
                                    If InStr(thischeck.Name, thisNudText) Then
                                        If thischeck.Value = index Then
                                            numAvailable = True
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' If every slot from 1 to thisNum is in use, availableNum keeps its
                        ' initial 0.
                        If numAvailable = False Then
                            availableNum = index
                            Exit Do
                        End If
                        index += 1
                    Loop
                    ' Setting Value from code does not raise MouseUp or KeyUp, so this move cannot
                    ' trigger another round of reassignment.
                    thisRow.Value = availableNum
                    common.iniSave("NUD", thisRow.Name, availableNum)
                    Exit Sub
                End If
            End If
        Next
    End Sub


    ''' <summary>
    ''' Applies the same save and reassignment logic after keyboard edits, which MouseUp alone would
    ''' not catch.
    ''' </summary>
    Private Sub NumericUpDown9_KeyUp(sender As Object, e As KeyEventArgs) Handles nud_invoice_currency.KeyUp, nud_invoice_totalEx.KeyUp, nud_invoice_totalInc.KeyUp, nud_invoice_gst.KeyUp, nud_invoice_clientName.KeyUp, nud_invoice_date.KeyUp, nud_invoice_category.KeyUp, nud_invoice_jobNo.KeyUp, nud_invoice_orderNumber.KeyUp, nud_invoice_dueDate.KeyUp, nud_supinvoice_date.KeyUp, nud_supinvoice_clientName.KeyUp, nud_supinvoice_currency.KeyUp, nud_supinvoice_PONumber.KeyUp, nud_supinvoice_category.KeyUp, nud_supinvoice_supplierNumber.KeyUp, nud_supinvoice_totalEx.KeyUp, nud_supinvoice_totalInc.KeyUp
        Dim thisNud As NumericUpDown = sender
        common.iniSave("NUD", thisNud.Name, thisNud.Value)
        Dim thisNum As Decimal = 0
        Dim thisNudText As String = ""
        If (InStr(thisNud.Name, "nud_invoice")) Then
            thisNum = thisNumber
            thisNudText = "nud_invoice"
        Else
            thisNum = thisSupNumber
            thisNudText = "nud_supinvoice"
        End If
        For Each c As Control In Controls
            If TypeOf c Is NumericUpDown Then
                Dim thisRow As NumericUpDown = c
                If (thisRow.Value = thisNud.Value And thisRow IsNot thisNud) And (InStr(thisRow.Name, thisNudText)) Then
                    Dim index As Decimal = 1
                    Dim numAvailable As Boolean = False
                    Dim availableNum As Decimal = 0
                    Do Until index = thisNum + 1
                        numAvailable = False
                        For Each d As Control In Controls
                            If TypeOf d Is NumericUpDown Then
                                Dim thischeck As NumericUpDown = d
                                If (thischeck IsNot thisNud) Then
                                    If InStr(thischeck.Name, thisNudText) Then
                                        If thischeck.Value = index Then
                                            numAvailable = True
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        If numAvailable = False Then
                            availableNum = index
                            Exit Do
                        End If
                        index += 1
                    Loop
                    thisRow.Value = availableNum
                    common.iniSave("NUD", thisRow.Name, availableNum)
                    Exit Sub
                End If
            End If
        Next
    End Sub
    Private Sub cb_invoice_jobNo_CheckedChanged(sender As Object, e As EventArgs) Handles cb_invoice_jobNo.CheckedChanged, cb_invoice_orderNumber.CheckedChanged _
        , cb_invoice_category.CheckedChanged, cb_invoice_currency.CheckedChanged, cb_invoice_date.CheckedChanged, cb_invoice_gst.CheckedChanged _
        , cb_invoice_totalInc.CheckedChanged, cb_invoice_totalEx.CheckedChanged, cb_invoice_clientName.CheckedChanged, cb_invoice_dueDate.CheckedChanged _
        , cb_supinvoice_clientName.CheckedChanged, cb_supinvoice_category.CheckedChanged, cb_supinvoice_currency.CheckedChanged _
        , cb_supinvoice_PONumber.CheckedChanged, cb_supinvoice_supplierNumber.CheckedChanged, cb_supinvoice_totalEx.CheckedChanged _
        , cb_supinvoice_totalInc.CheckedChanged, cb_supinvoice_date.CheckedChanged

        Dim thisCB As CheckBox = sender
        ' The Boolean is stored as its text form, which Load turns back into Checked.
        common.iniSave("NUD", thisCB.Name, thisCB.Checked.ToString)

    End Sub

    ''' <summary>
    ''' Restores every spinner and checkbox from the same "NUD" section the handlers write to,
    ''' looking each one up by its control name.
    ''' </summary>
    Private Sub viewDataTabOptions_Load(sender As Object, e As EventArgs) Handles Me.Load
        For Each c As Control In Controls
            If TypeOf c Is NumericUpDown Then
                Dim currChild As NumericUpDown = c
                Dim thisGet = common.iniLoad("NUD", currChild.Name)
                ' An empty result means nothing has been stored for this control yet, so its
                ' designer value is kept. Stored text is converted to Decimal implicitly.
                If thisGet <> "" Then
                    currChild.Value = thisGet
                End If
            End If
        Next
        For Each c As Control In Controls
            If TypeOf c Is CheckBox Then
                Dim currChild As CheckBox = c
                Dim thisGet = common.iniLoad("NUD", currChild.Name)
                If thisGet <> "" Then
                    ' "True"/"False" text written by the checkbox handler is converted implicitly
                    ' to a Boolean here.
                    currChild.Checked = thisGet
                End If
            End If
        Next

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Hides the form instead of closing it, so the instance and its control values stay alive
        ' for the next time it is shown.
        Hide()
    End Sub
End Class
