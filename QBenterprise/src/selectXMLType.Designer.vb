<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class selectXMLType
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cb_xmltypes = New System.Windows.Forms.ComboBox()
        Me.btn_ok = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cb_xmltypes
        '
        Me.cb_xmltypes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_xmltypes.FormattingEnabled = True
        Me.cb_xmltypes.Location = New System.Drawing.Point(15, 15)
        Me.cb_xmltypes.Name = "cb_xmltypes"
        Me.cb_xmltypes.Size = New System.Drawing.Size(220, 21)
        Me.cb_xmltypes.TabIndex = 0
        '
        'btn_ok
        '
        Me.btn_ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btn_ok.Location = New System.Drawing.Point(160, 50)
        Me.btn_ok.Name = "btn_ok"
        Me.btn_ok.Size = New System.Drawing.Size(75, 23)
        Me.btn_ok.TabIndex = 1
        Me.btn_ok.Text = "OK"
        Me.btn_ok.UseVisualStyleBackColor = True
        '
        'selectXMLType
        '
        Me.AcceptButton = Me.btn_ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(250, 85)
        Me.Controls.Add(Me.btn_ok)
        Me.Controls.Add(Me.cb_xmltypes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "selectXMLType"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Show XML Log"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cb_xmltypes As ComboBox
    Friend WithEvents btn_ok As Button
End Class
