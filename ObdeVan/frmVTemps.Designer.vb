<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVTemps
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVTemps))
        Me.VRStyle1BTn = New System.Windows.Forms.Button()
        Me.VRStyle2BTn = New System.Windows.Forms.Button()
        Me.SaleTxnCodeBtn = New System.Windows.Forms.Button()
        Me.PurchaseTxnCodeBtn = New System.Windows.Forms.Button()
        Me.SaleNoTxnCodeBtn = New System.Windows.Forms.Button()
        Me.PurchaseNoTxnCodeBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'VRStyle1BTn
        '
        Me.VRStyle1BTn.Location = New System.Drawing.Point(12, 12)
        Me.VRStyle1BTn.Name = "VRStyle1BTn"
        Me.VRStyle1BTn.Size = New System.Drawing.Size(194, 34)
        Me.VRStyle1BTn.TabIndex = 0
        Me.VRStyle1BTn.Text = "VAT Return Spreadsheet Style 1"
        Me.VRStyle1BTn.UseVisualStyleBackColor = True
        '
        'VRStyle2BTn
        '
        Me.VRStyle2BTn.Location = New System.Drawing.Point(12, 56)
        Me.VRStyle2BTn.Name = "VRStyle2BTn"
        Me.VRStyle2BTn.Size = New System.Drawing.Size(194, 34)
        Me.VRStyle2BTn.TabIndex = 1
        Me.VRStyle2BTn.Text = "VAT Return Spreadsheet Style 2"
        Me.VRStyle2BTn.UseVisualStyleBackColor = True
        '
        'SaleTxnCodeBtn
        '
        Me.SaleTxnCodeBtn.Location = New System.Drawing.Point(12, 100)
        Me.SaleTxnCodeBtn.Name = "SaleTxnCodeBtn"
        Me.SaleTxnCodeBtn.Size = New System.Drawing.Size(194, 34)
        Me.SaleTxnCodeBtn.TabIndex = 2
        Me.SaleTxnCodeBtn.Text = "Sale Transactions " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "with Transaction Codes"
        Me.SaleTxnCodeBtn.UseVisualStyleBackColor = True
        '
        'PurchaseTxnCodeBtn
        '
        Me.PurchaseTxnCodeBtn.Location = New System.Drawing.Point(12, 144)
        Me.PurchaseTxnCodeBtn.Name = "PurchaseTxnCodeBtn"
        Me.PurchaseTxnCodeBtn.Size = New System.Drawing.Size(194, 34)
        Me.PurchaseTxnCodeBtn.TabIndex = 3
        Me.PurchaseTxnCodeBtn.Text = "Purchase Transactions " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "with Transaction Codes"
        Me.PurchaseTxnCodeBtn.UseVisualStyleBackColor = True
        '
        'SaleNoTxnCodeBtn
        '
        Me.SaleNoTxnCodeBtn.Location = New System.Drawing.Point(12, 188)
        Me.SaleNoTxnCodeBtn.Name = "SaleNoTxnCodeBtn"
        Me.SaleNoTxnCodeBtn.Size = New System.Drawing.Size(194, 34)
        Me.SaleNoTxnCodeBtn.TabIndex = 4
        Me.SaleNoTxnCodeBtn.Text = "Sale Transactions " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "without Transaction Codes"
        Me.SaleNoTxnCodeBtn.UseVisualStyleBackColor = True
        '
        'PurchaseNoTxnCodeBtn
        '
        Me.PurchaseNoTxnCodeBtn.Location = New System.Drawing.Point(12, 232)
        Me.PurchaseNoTxnCodeBtn.Name = "PurchaseNoTxnCodeBtn"
        Me.PurchaseNoTxnCodeBtn.Size = New System.Drawing.Size(194, 34)
        Me.PurchaseNoTxnCodeBtn.TabIndex = 5
        Me.PurchaseNoTxnCodeBtn.Text = "Purchase Transactions " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "without Transaction Codes"
        Me.PurchaseNoTxnCodeBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(12, 276)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(194, 34)
        Me.CloseBtn.TabIndex = 6
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'frmVTemps
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(218, 323)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.PurchaseNoTxnCodeBtn)
        Me.Controls.Add(Me.SaleNoTxnCodeBtn)
        Me.Controls.Add(Me.PurchaseTxnCodeBtn)
        Me.Controls.Add(Me.SaleTxnCodeBtn)
        Me.Controls.Add(Me.VRStyle2BTn)
        Me.Controls.Add(Me.VRStyle1BTn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVTemps"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   View Import Templates"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents VRStyle1BTn As System.Windows.Forms.Button
    Friend WithEvents VRStyle2BTn As System.Windows.Forms.Button
    Friend WithEvents SaleTxnCodeBtn As System.Windows.Forms.Button
    Friend WithEvents PurchaseTxnCodeBtn As System.Windows.Forms.Button
    Friend WithEvents SaleNoTxnCodeBtn As System.Windows.Forms.Button
    Friend WithEvents PurchaseNoTxnCodeBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
