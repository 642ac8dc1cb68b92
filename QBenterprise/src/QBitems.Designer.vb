<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class QBitems
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btn_aus_addItems = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.fp_sales = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.fp_purchase = New System.Windows.Forms.FlowLayoutPanel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lbl_cis = New System.Windows.Forms.Label()
        Me.cb_freight = New System.Windows.Forms.ComboBox()
        Me.cb_cis = New System.Windows.Forms.ComboBox()
        Me.cb_rounding = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cb_rounding_purchase = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cb_default_purchase = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cb_default_sales = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cb_restock = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cb_default_notax_purchase = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cb_default_notax_sales = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(484, 362)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(127, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "OK"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(626, 362)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(126, 23)
        Me.Button2.TabIndex = 1
        Me.Button2.Text = "Exit Link"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(-10, 9)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(248, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Default QuickBooks Items"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn_aus_addItems
        '
        Me.btn_aus_addItems.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btn_aus_addItems.ForeColor = System.Drawing.Color.Black
        Me.btn_aus_addItems.Location = New System.Drawing.Point(484, 335)
        Me.btn_aus_addItems.Name = "btn_aus_addItems"
        Me.btn_aus_addItems.Size = New System.Drawing.Size(268, 23)
        Me.btn_aus_addItems.TabIndex = 13
        Me.btn_aus_addItems.Text = "Add required line items to QuickBooks"
        Me.btn_aus_addItems.UseVisualStyleBackColor = True
        '
        'fp_sales
        '
        Me.fp_sales.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.fp_sales.AutoScroll = True
        Me.fp_sales.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.fp_sales.Location = New System.Drawing.Point(17, 150)
        Me.fp_sales.Name = "fp_sales"
        Me.fp_sales.Size = New System.Drawing.Size(345, 150)
        Me.fp_sales.TabIndex = 14
        Me.fp_sales.WrapContents = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(19, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(134, 25)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "Sales Items"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(392, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(174, 25)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Purchase Items"
        '
        'fp_purchase
        '
        Me.fp_purchase.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.fp_purchase.AutoScroll = True
        Me.fp_purchase.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.fp_purchase.Location = New System.Drawing.Point(396, 150)
        Me.fp_purchase.Name = "fp_purchase"
        Me.fp_purchase.Size = New System.Drawing.Size(356, 150)
        Me.fp_purchase.TabIndex = 17
        Me.fp_purchase.WrapContents = False
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(19, 316)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(89, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "Freight Item"
        '
        'lbl_cis
        '
        Me.lbl_cis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_cis.AutoSize = True
        Me.lbl_cis.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbl_cis.Location = New System.Drawing.Point(19, 370)
        Me.lbl_cis.Name = "lbl_cis"
        Me.lbl_cis.Size = New System.Drawing.Size(65, 16)
        Me.lbl_cis.TabIndex = 19
        Me.lbl_cis.Text = "CIS Item"
        '
        'cb_freight
        '
        Me.cb_freight.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_freight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_freight.FormattingEnabled = True
        Me.cb_freight.Location = New System.Drawing.Point(206, 314)
        Me.cb_freight.Name = "cb_freight"
        Me.cb_freight.Size = New System.Drawing.Size(257, 21)
        Me.cb_freight.TabIndex = 20
        '
        'cb_cis
        '
        Me.cb_cis.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_cis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_cis.FormattingEnabled = True
        Me.cb_cis.Location = New System.Drawing.Point(206, 369)
        Me.cb_cis.Name = "cb_cis"
        Me.cb_cis.Size = New System.Drawing.Size(257, 21)
        Me.cb_cis.TabIndex = 21
        '
        'cb_rounding
        '
        Me.cb_rounding.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_rounding.FormattingEnabled = True
        Me.cb_rounding.Location = New System.Drawing.Point(212, 93)
        Me.cb_rounding.Name = "cb_rounding"
        Me.cb_rounding.Size = New System.Drawing.Size(150, 21)
        Me.cb_rounding.TabIndex = 23
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(21, 95)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(187, 16)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "Rounding Adjustment Item"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(382, 38)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(2, 260)
        Me.Label9.TabIndex = 26
        '
        'cb_rounding_purchase
        '
        Me.cb_rounding_purchase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_rounding_purchase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_rounding_purchase.FormattingEnabled = True
        Me.cb_rounding_purchase.Location = New System.Drawing.Point(615, 93)
        Me.cb_rounding_purchase.Name = "cb_rounding_purchase"
        Me.cb_rounding_purchase.Size = New System.Drawing.Size(137, 21)
        Me.cb_rounding_purchase.TabIndex = 28
        '
        'Label7
        '
        Me.Label7.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(394, 95)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(187, 16)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Rounding Adjustment Item"
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(225, 3)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(464, 38)
        Me.Label8.TabIndex = 29
        Me.Label8.Text = "Items used to select the tax code to use on Sales (Customer Invoices) and / or Pu" &
    "rchase Items (Receipts)"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cb_default_purchase
        '
        Me.cb_default_purchase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_default_purchase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_default_purchase.FormattingEnabled = True
        Me.cb_default_purchase.Location = New System.Drawing.Point(615, 64)
        Me.cb_default_purchase.Name = "cb_default_purchase"
        Me.cb_default_purchase.Size = New System.Drawing.Size(137, 21)
        Me.cb_default_purchase.TabIndex = 33
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(394, 66)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(189, 16)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "Default Tax Purchase Item"
        '
        'cb_default_sales
        '
        Me.cb_default_sales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_default_sales.FormattingEnabled = True
        Me.cb_default_sales.Location = New System.Drawing.Point(212, 64)
        Me.cb_default_sales.Name = "cb_default_sales"
        Me.cb_default_sales.Size = New System.Drawing.Size(150, 21)
        Me.cb_default_sales.TabIndex = 31
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(21, 66)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(164, 16)
        Me.Label10.TabIndex = 30
        Me.Label10.Text = "Default Tax Sales Item"
        '
        'cb_restock
        '
        Me.cb_restock.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cb_restock.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_restock.FormattingEnabled = True
        Me.cb_restock.Location = New System.Drawing.Point(206, 341)
        Me.cb_restock.Name = "cb_restock"
        Me.cb_restock.Size = New System.Drawing.Size(257, 21)
        Me.cb_restock.TabIndex = 35
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(19, 343)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(150, 16)
        Me.Label11.TabIndex = 34
        Me.Label11.Text = "Restocking Fee Item"
        '
        'cb_default_notax_purchase
        '
        Me.cb_default_notax_purchase.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cb_default_notax_purchase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_default_notax_purchase.FormattingEnabled = True
        Me.cb_default_notax_purchase.Location = New System.Drawing.Point(615, 122)
        Me.cb_default_notax_purchase.Name = "cb_default_notax_purchase"
        Me.cb_default_notax_purchase.Size = New System.Drawing.Size(137, 21)
        Me.cb_default_notax_purchase.TabIndex = 37
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(394, 124)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(213, 16)
        Me.Label12.TabIndex = 36
        Me.Label12.Text = "Default No Tax Purchase Item"
        '
        'cb_default_notax_sales
        '
        Me.cb_default_notax_sales.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_default_notax_sales.FormattingEnabled = True
        Me.cb_default_notax_sales.Location = New System.Drawing.Point(212, 122)
        Me.cb_default_notax_sales.Name = "cb_default_notax_sales"
        Me.cb_default_notax_sales.Size = New System.Drawing.Size(150, 21)
        Me.cb_default_notax_sales.TabIndex = 39
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(21, 124)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(188, 16)
        Me.Label13.TabIndex = 38
        Me.Label13.Text = "Default No Tax Sales Item"
        '
        'QBitems
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(766, 401)
        Me.ControlBox = False
        Me.Controls.Add(Me.cb_default_notax_sales)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.cb_default_notax_purchase)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.cb_restock)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.cb_default_purchase)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cb_default_sales)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.cb_rounding_purchase)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.cb_rounding)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cb_cis)
        Me.Controls.Add(Me.cb_freight)
        Me.Controls.Add(Me.lbl_cis)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.fp_purchase)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.fp_sales)
        Me.Controls.Add(Me.btn_aus_addItems)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.MinimumSize = New System.Drawing.Size(722, 369)
        Me.Name = "QBitems"
        Me.Text = "Quickbooks Items"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btn_aus_addItems As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents fp_sales As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents fp_purchase As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbl_cis As System.Windows.Forms.Label
    Friend WithEvents cb_freight As System.Windows.Forms.ComboBox
    Friend WithEvents cb_cis As System.Windows.Forms.ComboBox
    Friend WithEvents cb_rounding As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cb_rounding_purchase As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cb_default_purchase As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cb_default_sales As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cb_restock As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cb_default_notax_purchase As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cb_default_notax_sales As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
End Class
