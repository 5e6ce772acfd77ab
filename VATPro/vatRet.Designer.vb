<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class vatRet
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboVatRegs = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.periodStartDate = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.periodEndDate = New System.Windows.Forms.TextBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.returnDueDate = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.VATSales = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.VATAquisitions = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.VATTotal = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.VATPurchases = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.VATNet = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.totalSales = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.totalPurchase = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.totalSupplies = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.totalAquisitions = New System.Windows.Forms.TextBox()
        Me.RecalcBtn = New System.Windows.Forms.Button()
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Company Name"
        '
        'cboVatRegs
        '
        Me.cboVatRegs.Location = New System.Drawing.Point(110, 12)
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(300, 21)
        Me.cboVatRegs.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(489, 15)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(120, 13)
        Me.Label21.TabIndex = 2
        Me.Label21.Text = "VAT Period Start Date"
        '
        'periodStartDate
        '
        Me.periodStartDate.Location = New System.Drawing.Point(640, 12)
        Me.periodStartDate.MaxLength = 10
        Me.periodStartDate.Name = "periodStartDate"
        Me.periodStartDate.Size = New System.Drawing.Size(120, 20)
        Me.periodStartDate.TabIndex = 3
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "VAT Reg No"
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(110, 38)
        Me.vrn.ReadOnly = True
        Me.vrn.TabStop = False
        Me.vrn.Name = "vrn"
        Me.vrn.Size = New System.Drawing.Size(100, 20)
        Me.vrn.TabIndex = 5
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(489, 41)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(120, 13)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "VAT Period End Date"
        '
        'periodEndDate
        '
        Me.periodEndDate.Location = New System.Drawing.Point(640, 38)
        Me.periodEndDate.MaxLength = 10
        Me.periodEndDate.Name = "periodEndDate"
        Me.periodEndDate.Size = New System.Drawing.Size(120, 20)
        Me.periodEndDate.TabIndex = 7
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(12, 67)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(400, 13)
        Me.lblStatus.TabIndex = 8
        Me.lblStatus.Text = ""
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(489, 67)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Return Due Date"
        '
        'returnDueDate
        '
        Me.returnDueDate.Location = New System.Drawing.Point(640, 64)
        Me.returnDueDate.MaxLength = 10
        Me.returnDueDate.Name = "returnDueDate"
        Me.returnDueDate.Size = New System.Drawing.Size(120, 20)
        Me.returnDueDate.TabIndex = 10
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 103)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(600, 13)
        Me.Label7.TabIndex = 11
        Me.Label7.Text = "Box 1 - VAT due in the period on sales and other outputs"
        '
        'VATSales
        '
        Me.VATSales.Location = New System.Drawing.Point(640, 100)
        Me.VATSales.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.VATSales.Name = "VATSales"
        Me.VATSales.Size = New System.Drawing.Size(120, 20)
        Me.VATSales.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 127)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(600, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Box 2 - VAT due in the period on acquisitions from other member states of the EC"
        '
        'VATAquisitions
        '
        Me.VATAquisitions.Location = New System.Drawing.Point(640, 124)
        Me.VATAquisitions.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.VATAquisitions.Name = "VATAquisitions"
        Me.VATAquisitions.Size = New System.Drawing.Size(120, 20)
        Me.VATAquisitions.TabIndex = 14
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 151)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(600, 13)
        Me.Label9.TabIndex = 15
        Me.Label9.Text = "Box 3 - Total VAT due"
        '
        'VATTotal
        '
        Me.VATTotal.Location = New System.Drawing.Point(640, 148)
        Me.VATTotal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.VATTotal.Name = "VATTotal"
        Me.VATTotal.Size = New System.Drawing.Size(120, 20)
        Me.VATTotal.TabIndex = 16
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 175)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(600, 13)
        Me.Label10.TabIndex = 17
        Me.Label10.Text = "Box 4 - VAT reclaimed in the period on purchases and other inputs (including acquisitions from the EC)"
        '
        'VATPurchases
        '
        Me.VATPurchases.Location = New System.Drawing.Point(640, 172)
        Me.VATPurchases.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.VATPurchases.Name = "VATPurchases"
        Me.VATPurchases.Size = New System.Drawing.Size(120, 20)
        Me.VATPurchases.TabIndex = 18
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(12, 199)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(600, 13)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "Box 5 - Net VAT to be paid to HMRC or reclaimed"
        '
        'VATNet
        '
        Me.VATNet.Location = New System.Drawing.Point(640, 196)
        Me.VATNet.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.VATNet.Name = "VATNet"
        Me.VATNet.Size = New System.Drawing.Size(120, 20)
        Me.VATNet.TabIndex = 20
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 223)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(600, 13)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Box 6 - Total value of sales and all other outputs excluding any VAT"
        '
        'totalSales
        '
        Me.totalSales.Location = New System.Drawing.Point(640, 220)
        Me.totalSales.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalSales.Name = "totalSales"
        Me.totalSales.Size = New System.Drawing.Size(120, 20)
        Me.totalSales.TabIndex = 22
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 247)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(600, 13)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Box 7 - Total value of purchases and all other inputs excluding any VAT"
        '
        'totalPurchase
        '
        Me.totalPurchase.Location = New System.Drawing.Point(640, 244)
        Me.totalPurchase.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalPurchase.Name = "totalPurchase"
        Me.totalPurchase.Size = New System.Drawing.Size(120, 20)
        Me.totalPurchase.TabIndex = 24
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 271)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(600, 13)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Box 8 - Total value of all supplies of goods and related costs, excluding any VAT, to other EC member states"
        '
        'totalSupplies
        '
        Me.totalSupplies.Location = New System.Drawing.Point(640, 268)
        Me.totalSupplies.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalSupplies.Name = "totalSupplies"
        Me.totalSupplies.Size = New System.Drawing.Size(120, 20)
        Me.totalSupplies.TabIndex = 26
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(12, 295)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(600, 13)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Box 9 - Total value of all acquisitions of goods and related costs, excluding any VAT, from other EC member states"
        '
        'totalAquisitions
        '
        Me.totalAquisitions.Location = New System.Drawing.Point(640, 292)
        Me.totalAquisitions.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalAquisitions.Name = "totalAquisitions"
        Me.totalAquisitions.Size = New System.Drawing.Size(120, 20)
        Me.totalAquisitions.TabIndex = 28
        '
        'RecalcBtn
        '
        Me.RecalcBtn.Location = New System.Drawing.Point(12, 324)
        Me.RecalcBtn.Name = "RecalcBtn"
        Me.RecalcBtn.Size = New System.Drawing.Size(90, 23)
        Me.RecalcBtn.TabIndex = 29
        Me.RecalcBtn.Text = "Recalculate"
        Me.RecalcBtn.UseVisualStyleBackColor = True
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Location = New System.Drawing.Point(108, 324)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBtn.TabIndex = 30
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(604, 324)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.TabIndex = 31
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(685, 324)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 32
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'vatRet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 359)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboVatRegs)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.periodStartDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.vrn)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.periodEndDate)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.returnDueDate)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.VATSales)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.VATAquisitions)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.VATTotal)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.VATPurchases)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.VATNet)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.totalSales)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.totalPurchase)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.totalSupplies)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.totalAquisitions)
        Me.Controls.Add(Me.RecalcBtn)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.SaveBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "vatRet"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Return"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboVatRegs As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents periodStartDate As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents periodEndDate As System.Windows.Forms.TextBox
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents returnDueDate As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents VATSales As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents VATAquisitions As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents VATTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents VATPurchases As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents VATNet As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents totalSales As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents totalPurchase As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents totalSupplies As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents totalAquisitions As System.Windows.Forms.TextBox
    Friend WithEvents RecalcBtn As System.Windows.Forms.Button
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
