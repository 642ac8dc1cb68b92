Imports System.Windows.Forms.VisualStyles

''' <summary>
''' Checkbox cell that draws a greyed, disabled-style glyph whenever the cell is read-only.
''' </summary>
Friend Class dgvcbcell
    Inherits DataGridViewCheckBoxCell

    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal elementState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        ' The base cell paints first, so the disabled glyph drawn below lands on top of its normal
        ' check box.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, elementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        If Me.ReadOnly = True Then
            Dim size As System.Drawing.Size = CheckBoxRenderer.GetGlyphSize(graphics, CheckBoxState.CheckedDisabled)
            Dim loc As Point = cellBounds.Location
            ' This centres the glyph: a 100x22 cell with a 13x13 glyph gives offsets
            ' (100-13-1)/2=43 and (22-13-1)/2=4.
            loc.Offset(CInt((cellBounds.Width - size.Width - 1) / 2), CInt((cellBounds.Height - size.Height - 1) / 2))
            ' Only a Boolean True counts as checked, so Nothing, DBNull or any other value draws
            ' the unchecked glyph.
            If True.Equals(value) Then
                CheckBoxRenderer.DrawCheckBox(graphics, loc, CheckBoxState.CheckedDisabled)
            Else
                CheckBoxRenderer.DrawCheckBox(graphics, loc, CheckBoxState.UncheckedDisabled)
            End If
        End If
    End Sub
End Class
