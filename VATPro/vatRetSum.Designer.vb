<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class vatRetSum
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(vatRetSum))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.periodStartDate = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.cboVatRegs = New System.Windows.Forms.ComboBox()
        Me.periodEndDate = New System.Windows.Forms.TextBox()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.VATSales = New System.Windows.Forms.TextBox()
        Me.VATAquisitions = New System.Windows.Forms.TextBox()
        Me.VATTotal = New System.Windows.Forms.TextBox()
        Me.VATPurchases = New System.Windows.Forms.TextBox()
        Me.VATNet = New System.Windows.Forms.TextBox()
        Me.totalSales = New System.Windows.Forms.TextBox()
        Me.totalPurchase = New System.Windows.Forms.TextBox()
        Me.totalSupplies = New System.Windows.Forms.TextBox()
        Me.totalAquisitions = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PrintVRBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.pnlTots = New System.Windows.Forms.Panel()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlTots.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.periodStartDate)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.cboVatRegs)
        Me.GroupBox1.Controls.Add(Me.periodEndDate)
        Me.GroupBox1.Controls.Add(Me.vrn)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(751, 75)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'periodStartDate
        '
        Me.periodStartDate.Location = New System.Drawing.Point(645, 13)
        Me.periodStartDate.Name = "periodStartDate"
        Me.periodStartDate.Size = New System.Drawing.Size(100, 20)
        Me.periodStartDate.TabIndex = 8
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(489, 16)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(112, 13)
        Me.Label21.TabIndex = 7
        Me.Label21.Text = "VAT Period Start Date"
        '
        'cboVatRegs
        '
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Location = New System.Drawing.Point(100, 12)
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(273, 21)
        Me.cboVatRegs.TabIndex = 1
        '
        'periodEndDate
        '
        Me.periodEndDate.Location = New System.Drawing.Point(645, 36)
        Me.periodEndDate.Name = "periodEndDate"
        Me.periodEndDate.Size = New System.Drawing.Size(100, 20)
        Me.periodEndDate.TabIndex = 10
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(100, 36)
        Me.vrn.Name = "vrn"
        Me.vrn.ReadOnly = True
        Me.vrn.Size = New System.Drawing.Size(111, 20)
        Me.vrn.TabIndex = 3
        Me.vrn.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(489, 39)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "VAT Period End Date"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Company Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "VAT Reg No"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(3, 3)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(274, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Box 1 - VAT due in the period on sales and other outputs"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 26)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(387, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Box 2 - VAT due in the period on acquisitions from other member states of the EC"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(3, 49)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(114, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Box 3 – Total VAT due"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(3, 72)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(486, 13)
        Me.Label10.TabIndex = 6
        Me.Label10.Text = "Box 4 - VAT reclaimed in the period on purchases and other inputs (including acqui" & _
    "sitions from the EC)"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(3, 95)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(241, 13)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "Box 5 - Net VAT to be paid to HMRC or reclaimed"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(3, 118)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(326, 13)
        Me.Label12.TabIndex = 10
        Me.Label12.Text = "Box 6 - Total value of sales and all other outputs excluding any VAT"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(3, 141)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(344, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "Box 7 - Total value of purchases and all other inputs excluding any VAT"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(3, 164)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(515, 13)
        Me.Label14.TabIndex = 14
        Me.Label14.Text = "Box 8 - Total value of all supplies of goods and related costs, excluding any VAT" & _
    ", to other EC member states"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(3, 187)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(543, 13)
        Me.Label15.TabIndex = 16
        Me.Label15.Text = "Box 9 - Total value of all acquisitions of goods and related costs, excluding any " & _
    "VAT, from other EC member states"
        '
        'VATSales
        '
        Me.VATSales.Location = New System.Drawing.Point(641, 0)
        Me.VATSales.Name = "VATSales"
        Me.VATSales.Size = New System.Drawing.Size(100, 20)
        Me.VATSales.TabIndex = 1
        '
        'VATAquisitions
        '
        Me.VATAquisitions.Location = New System.Drawing.Point(641, 23)
        Me.VATAquisitions.Name = "VATAquisitions"
        Me.VATAquisitions.Size = New System.Drawing.Size(100, 20)
        Me.VATAquisitions.TabIndex = 3
        '
        'VATTotal
        '
        Me.VATTotal.Location = New System.Drawing.Point(641, 46)
        Me.VATTotal.Name = "VATTotal"
        Me.VATTotal.Size = New System.Drawing.Size(100, 20)
        Me.VATTotal.TabIndex = 5
        '
        'VATPurchases
        '
        Me.VATPurchases.Location = New System.Drawing.Point(641, 69)
        Me.VATPurchases.Name = "VATPurchases"
        Me.VATPurchases.Size = New System.Drawing.Size(100, 20)
        Me.VATPurchases.TabIndex = 7
        '
        'VATNet
        '
        Me.VATNet.Location = New System.Drawing.Point(641, 92)
        Me.VATNet.Name = "VATNet"
        Me.VATNet.Size = New System.Drawing.Size(100, 20)
        Me.VATNet.TabIndex = 9
        '
        'totalSales
        '
        Me.totalSales.Location = New System.Drawing.Point(641, 115)
        Me.totalSales.Name = "totalSales"
        Me.totalSales.Size = New System.Drawing.Size(100, 20)
        Me.totalSales.TabIndex = 11
        '
        'totalPurchase
        '
        Me.totalPurchase.Location = New System.Drawing.Point(641, 138)
        Me.totalPurchase.Name = "totalPurchase"
        Me.totalPurchase.Size = New System.Drawing.Size(100, 20)
        Me.totalPurchase.TabIndex = 13
        '
        'totalSupplies
        '
        Me.totalSupplies.Location = New System.Drawing.Point(641, 161)
        Me.totalSupplies.Name = "totalSupplies"
        Me.totalSupplies.Size = New System.Drawing.Size(100, 20)
        Me.totalSupplies.TabIndex = 15
        '
        'totalAquisitions
        '
        Me.totalAquisitions.Location = New System.Drawing.Point(641, 184)
        Me.totalAquisitions.Name = "totalAquisitions"
        Me.totalAquisitions.Size = New System.Drawing.Size(100, 20)
        Me.totalAquisitions.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PrintVRBtn)
        Me.GroupBox2.Controls.Add(Me.CloseBtn)
        Me.GroupBox2.Controls.Add(Me.pnlTots)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 93)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(752, 274)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "VAT Return Totals"
        '
        'PrintVRBtn
        '
        Me.PrintVRBtn.Location = New System.Drawing.Point(532, 237)
        Me.PrintVRBtn.Name = "PrintVRBtn"
        Me.PrintVRBtn.Size = New System.Drawing.Size(104, 23)
        Me.PrintVRBtn.TabIndex = 8
        Me.PrintVRBtn.Text = "Print Return"
        Me.PrintVRBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(642, 237)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(104, 23)
        Me.CloseBtn.TabIndex = 9
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'pnlTots
        '
        Me.pnlTots.Controls.Add(Me.totalAquisitions)
        Me.pnlTots.Controls.Add(Me.totalSupplies)
        Me.pnlTots.Controls.Add(Me.totalPurchase)
        Me.pnlTots.Controls.Add(Me.totalSales)
        Me.pnlTots.Controls.Add(Me.VATNet)
        Me.pnlTots.Controls.Add(Me.VATAquisitions)
        Me.pnlTots.Controls.Add(Me.VATTotal)
        Me.pnlTots.Controls.Add(Me.VATPurchases)
        Me.pnlTots.Controls.Add(Me.VATSales)
        Me.pnlTots.Controls.Add(Me.Label7)
        Me.pnlTots.Controls.Add(Me.Label12)
        Me.pnlTots.Controls.Add(Me.Label13)
        Me.pnlTots.Controls.Add(Me.Label11)
        Me.pnlTots.Controls.Add(Me.Label14)
        Me.pnlTots.Controls.Add(Me.Label10)
        Me.pnlTots.Controls.Add(Me.Label15)
        Me.pnlTots.Controls.Add(Me.Label9)
        Me.pnlTots.Controls.Add(Me.Label8)
        Me.pnlTots.Location = New System.Drawing.Point(5, 16)
        Me.pnlTots.Name = "pnlTots"
        Me.pnlTots.Size = New System.Drawing.Size(741, 215)
        Me.pnlTots.TabIndex = 0
        '
        'vatRetSum
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(773, 377)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "vatRetSum"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Return"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.pnlTots.ResumeLayout(False)
        Me.pnlTots.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents periodEndDate As System.Windows.Forms.TextBox
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents VATSales As System.Windows.Forms.TextBox
    Friend WithEvents VATAquisitions As System.Windows.Forms.TextBox
    Friend WithEvents VATTotal As System.Windows.Forms.TextBox
    Friend WithEvents VATPurchases As System.Windows.Forms.TextBox
    Friend WithEvents VATNet As System.Windows.Forms.TextBox
    Friend WithEvents totalSales As System.Windows.Forms.TextBox
    Friend WithEvents totalPurchase As System.Windows.Forms.TextBox
    Friend WithEvents totalSupplies As System.Windows.Forms.TextBox
    Friend WithEvents totalAquisitions As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents pnlTots As System.Windows.Forms.Panel
    Friend WithEvents cboVatRegs As System.Windows.Forms.ComboBox
    Friend WithEvents periodStartDate As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents PrintVRBtn As System.Windows.Forms.Button
End Class
