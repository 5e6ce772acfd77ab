<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class lstPrcSls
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
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(lstPrcSls))
    Me.TabControl1 = New System.Windows.Forms.TabControl()
    Me.PurchasesTab = New System.Windows.Forms.TabPage()
    Me.lvPurchases = New HSDVATControls.SortedLV()
    Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader17 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.SalesTab = New System.Windows.Forms.TabPage()
    Me.lvSales = New HSDVATControls.SortedLV()
    Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader19 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ColumnHeader16 = CType(New System.Windows.Forms.ColumnHeader(),System.Windows.Forms.ColumnHeader)
    Me.ExpToExcBtn = New System.Windows.Forms.Button()
    Me.ImpPurchasesBtn = New System.Windows.Forms.Button()
    Me.ChangeVRBtn = New System.Windows.Forms.Button()
    Me.CloseBtn = New System.Windows.Forms.Button()
    Me.AddRetBtn = New System.Windows.Forms.Button()
    Me.UcVatRegDets1 = New VATPro.ucVatRegDets()
    Me.TabControl1.SuspendLayout
    Me.PurchasesTab.SuspendLayout
    Me.SalesTab.SuspendLayout
    Me.SuspendLayout
    '
    'TabControl1
    '
    Me.TabControl1.Controls.Add(Me.PurchasesTab)
    Me.TabControl1.Controls.Add(Me.SalesTab)
    Me.TabControl1.Location = New System.Drawing.Point(12, 78)
    Me.TabControl1.Name = "TabControl1"
    Me.TabControl1.SelectedIndex = 0
    Me.TabControl1.Size = New System.Drawing.Size(813, 410)
    Me.TabControl1.TabIndex = 5
    '
    'PurchasesTab
    '
    Me.PurchasesTab.BackColor = System.Drawing.SystemColors.Control
    Me.PurchasesTab.Controls.Add(Me.lvPurchases)
    Me.PurchasesTab.Location = New System.Drawing.Point(4, 22)
    Me.PurchasesTab.Name = "PurchasesTab"
    Me.PurchasesTab.Padding = New System.Windows.Forms.Padding(3)
    Me.PurchasesTab.Size = New System.Drawing.Size(805, 384)
    Me.PurchasesTab.TabIndex = 0
    Me.PurchasesTab.Text = "Purchases"
    '
    'lvPurchases
    '
    Me.lvPurchases.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader17, Me.ColumnHeader8, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
    Me.lvPurchases.DataRangeCol = -1
    Me.lvPurchases.FullRowSelect = true
    Me.lvPurchases.GridLines = true
    Me.lvPurchases.HideSelection = false
    Me.lvPurchases.Location = New System.Drawing.Point(6, 6)
    Me.lvPurchases.MultiSelect = false
    Me.lvPurchases.Name = "lvPurchases"
    Me.lvPurchases.Size = New System.Drawing.Size(793, 372)
    Me.lvPurchases.TabIndex = 0
    Me.lvPurchases.UseCompatibleStateImageBehavior = false
    Me.lvPurchases.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader1
    '
    Me.ColumnHeader1.Text = "Company Name"
    Me.ColumnHeader1.Width = 89
    '
    'ColumnHeader2
    '
    Me.ColumnHeader2.Text = "VAT Reg No"
    Me.ColumnHeader2.Width = 79
    '
    'ColumnHeader3
    '
    Me.ColumnHeader3.Text = "Invoice Date"
    Me.ColumnHeader3.Width = 80
    '
    'ColumnHeader17
    '
    Me.ColumnHeader17.Text = "Payment Date"
    Me.ColumnHeader17.Width = 83
    '
    'ColumnHeader8
    '
    Me.ColumnHeader8.Text = "Invoice Number"
    Me.ColumnHeader8.Width = 91
    '
    'ColumnHeader4
    '
    Me.ColumnHeader4.Text = "Description"
    Me.ColumnHeader4.Width = 111
    '
    'ColumnHeader5
    '
    Me.ColumnHeader5.Text = "Net Amount"
    Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader5.Width = 71
    '
    'ColumnHeader6
    '
    Me.ColumnHeader6.Text = "VAT Amount"
    Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader6.Width = 74
    '
    'ColumnHeader7
    '
    Me.ColumnHeader7.Text = "Gross Amount"
    Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader7.Width = 84
    '
    'SalesTab
    '
    Me.SalesTab.BackColor = System.Drawing.SystemColors.Control
    Me.SalesTab.Controls.Add(Me.lvSales)
    Me.SalesTab.Location = New System.Drawing.Point(4, 22)
    Me.SalesTab.Name = "SalesTab"
    Me.SalesTab.Padding = New System.Windows.Forms.Padding(3)
    Me.SalesTab.Size = New System.Drawing.Size(805, 384)
    Me.SalesTab.TabIndex = 1
    Me.SalesTab.Text = "Sales"
    '
    'lvSales
    '
    Me.lvSales.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader12, Me.ColumnHeader19, Me.ColumnHeader11, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15, Me.ColumnHeader16})
    Me.lvSales.DataRangeCol = -1
    Me.lvSales.FullRowSelect = true
    Me.lvSales.GridLines = true
    Me.lvSales.HideSelection = false
    Me.lvSales.Location = New System.Drawing.Point(6, 6)
    Me.lvSales.MultiSelect = false
    Me.lvSales.Name = "lvSales"
    Me.lvSales.Size = New System.Drawing.Size(793, 372)
    Me.lvSales.TabIndex = 0
    Me.lvSales.UseCompatibleStateImageBehavior = false
    Me.lvSales.View = System.Windows.Forms.View.Details
    '
    'ColumnHeader9
    '
    Me.ColumnHeader9.Text = "Company Name"
    Me.ColumnHeader9.Width = 89
    '
    'ColumnHeader10
    '
    Me.ColumnHeader10.Text = "VAT Reg No"
    Me.ColumnHeader10.Width = 79
    '
    'ColumnHeader12
    '
    Me.ColumnHeader12.Text = "Invoice Date"
    Me.ColumnHeader12.Width = 76
    '
    'ColumnHeader19
    '
    Me.ColumnHeader19.Text = "Payment Date"
    Me.ColumnHeader19.Width = 81
    '
    'ColumnHeader11
    '
    Me.ColumnHeader11.Text = "Invoice Number"
    Me.ColumnHeader11.Width = 91
    '
    'ColumnHeader13
    '
    Me.ColumnHeader13.Text = "Description"
    Me.ColumnHeader13.Width = 111
    '
    'ColumnHeader14
    '
    Me.ColumnHeader14.Text = "Net Amount"
    Me.ColumnHeader14.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader14.Width = 71
    '
    'ColumnHeader15
    '
    Me.ColumnHeader15.Text = "VAT Amount"
    Me.ColumnHeader15.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader15.Width = 74
    '
    'ColumnHeader16
    '
    Me.ColumnHeader16.Text = "Gross Amount"
    Me.ColumnHeader16.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
    Me.ColumnHeader16.Width = 84
    '
    'ExpToExcBtn
    '
    Me.ExpToExcBtn.Location = New System.Drawing.Point(713, 48)
    Me.ExpToExcBtn.Name = "ExpToExcBtn"
    Me.ExpToExcBtn.Size = New System.Drawing.Size(108, 30)
    Me.ExpToExcBtn.TabIndex = 4
    Me.ExpToExcBtn.Text = "Export To Excel"
    Me.ExpToExcBtn.UseVisualStyleBackColor = true
    '
    'ImpPurchasesBtn
    '
    Me.ImpPurchasesBtn.Location = New System.Drawing.Point(523, 48)
    Me.ImpPurchasesBtn.Name = "ImpPurchasesBtn"
    Me.ImpPurchasesBtn.Size = New System.Drawing.Size(108, 30)
    Me.ImpPurchasesBtn.TabIndex = 2
    Me.ImpPurchasesBtn.Text = "Import Purchases"
    Me.ImpPurchasesBtn.UseVisualStyleBackColor = true
    '
    'ChangeVRBtn
    '
    Me.ChangeVRBtn.Location = New System.Drawing.Point(523, 12)
    Me.ChangeVRBtn.Name = "ChangeVRBtn"
    Me.ChangeVRBtn.Size = New System.Drawing.Size(108, 30)
    Me.ChangeVRBtn.TabIndex = 1
    Me.ChangeVRBtn.Text = "Change"
    Me.ChangeVRBtn.UseVisualStyleBackColor = true
    '
    'CloseBtn
    '
    Me.CloseBtn.Location = New System.Drawing.Point(713, 12)
    Me.CloseBtn.Name = "CloseBtn"
    Me.CloseBtn.Size = New System.Drawing.Size(108, 30)
    Me.CloseBtn.TabIndex = 3
    Me.CloseBtn.Text = "Close"
    Me.CloseBtn.UseVisualStyleBackColor = true
    '
    'AddRetBtn
    '
    Me.AddRetBtn.Location = New System.Drawing.Point(670, 494)
    Me.AddRetBtn.Name = "AddRetBtn"
    Me.AddRetBtn.Size = New System.Drawing.Size(149, 30)
    Me.AddRetBtn.TabIndex = 6
    Me.AddRetBtn.Text = "Generate VAT Return"
    Me.AddRetBtn.UseVisualStyleBackColor = true
    '
    'UcVatRegDets1
    '
    Me.UcVatRegDets1.CompName = "[Company Name]"
    Me.UcVatRegDets1.Location = New System.Drawing.Point(12, 12)
    Me.UcVatRegDets1.Name = "UcVatRegDets1"
    Me.UcVatRegDets1.Sep = 110
    Me.UcVatRegDets1.Size = New System.Drawing.Size(395, 44)
    Me.UcVatRegDets1.TabIndex = 0
    Me.UcVatRegDets1.VRN = "[VRN]"
    '
    'lstPrcSls
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(96!, 96!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
    Me.ClientSize = New System.Drawing.Size(836, 535)
    Me.Controls.Add(Me.AddRetBtn)
    Me.Controls.Add(Me.CloseBtn)
    Me.Controls.Add(Me.ChangeVRBtn)
    Me.Controls.Add(Me.TabControl1)
    Me.Controls.Add(Me.ImpPurchasesBtn)
    Me.Controls.Add(Me.ExpToExcBtn)
    Me.Controls.Add(Me.UcVatRegDets1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
    Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "lstPrcSls"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "   Purchases And Sales"
    Me.TabControl1.ResumeLayout(false)
    Me.PurchasesTab.ResumeLayout(false)
    Me.SalesTab.ResumeLayout(false)
    Me.ResumeLayout(false)

End Sub

    Friend WithEvents UcVatRegDets1 As VATPro.ucVatRegDets
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents PurchasesTab As System.Windows.Forms.TabPage
    Friend WithEvents SalesTab As System.Windows.Forms.TabPage
    Friend WithEvents lvPurchases As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents ImpPurchasesBtn As System.Windows.Forms.Button
    Friend WithEvents lvSales As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader16 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ChangeVRBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents AddRetBtn As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader17 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader19 As System.Windows.Forms.ColumnHeader
End Class
