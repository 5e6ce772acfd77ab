<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Sales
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
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.InvoiceNo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.invDate = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TxnCode = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.PaytDate = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.invDesc = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.netAmt = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.vatRate = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.vatAmt = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.grossAmt = New System.Windows.Forms.TextBox()
        Me.chkECMbrState = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.invNotes = New System.Windows.Forms.TextBox()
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
        Me.Label1.Text = "Company"
        '
        'cboVatRegs
        '
        Me.cboVatRegs.Location = New System.Drawing.Point(110, 12)
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(260, 21)
        Me.cboVatRegs.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(390, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "VAT Reg No"
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(470, 12)
        Me.vrn.ReadOnly = True
        Me.vrn.TabStop = False
        Me.vrn.Name = "vrn"
        Me.vrn.Size = New System.Drawing.Size(100, 20)
        Me.vrn.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Invoice No"
        '
        'InvoiceNo
        '
        Me.InvoiceNo.Location = New System.Drawing.Point(110, 40)
        Me.InvoiceNo.MaxLength = 50
        Me.InvoiceNo.Name = "InvoiceNo"
        Me.InvoiceNo.Size = New System.Drawing.Size(150, 20)
        Me.InvoiceNo.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(390, 43)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(100, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Invoice Date"
        '
        'invDate
        '
        Me.invDate.Location = New System.Drawing.Point(470, 40)
        Me.invDate.MaxLength = 10
        Me.invDate.Name = "invDate"
        Me.invDate.Size = New System.Drawing.Size(100, 20)
        Me.invDate.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 71)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Code"
        '
        'TxnCode
        '
        Me.TxnCode.Location = New System.Drawing.Point(110, 68)
        Me.TxnCode.MaxLength = 10
        Me.TxnCode.Name = "TxnCode"
        Me.TxnCode.Size = New System.Drawing.Size(60, 20)
        Me.TxnCode.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(390, 71)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(100, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Payment Date"
        '
        'PaytDate
        '
        Me.PaytDate.Location = New System.Drawing.Point(470, 68)
        Me.PaytDate.MaxLength = 10
        Me.PaytDate.Name = "PaytDate"
        Me.PaytDate.Size = New System.Drawing.Size(100, 20)
        Me.PaytDate.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 99)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(100, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Description"
        '
        'invDesc
        '
        Me.invDesc.Location = New System.Drawing.Point(110, 96)
        Me.invDesc.MaxLength = 255
        Me.invDesc.Name = "invDesc"
        Me.invDesc.Size = New System.Drawing.Size(460, 20)
        Me.invDesc.TabIndex = 13
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 127)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(100, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Net Amount"
        '
        'netAmt
        '
        Me.netAmt.Location = New System.Drawing.Point(110, 124)
        Me.netAmt.Name = "netAmt"
        Me.netAmt.Size = New System.Drawing.Size(100, 20)
        Me.netAmt.TabIndex = 15
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(390, 127)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(100, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "VAT Rate"
        '
        'vatRate
        '
        Me.vatRate.Location = New System.Drawing.Point(470, 124)
        Me.vatRate.Name = "vatRate"
        Me.vatRate.Size = New System.Drawing.Size(100, 20)
        Me.vatRate.TabIndex = 17
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 155)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 13)
        Me.Label10.TabIndex = 18
        Me.Label10.Text = "VAT Amount"
        '
        'vatAmt
        '
        Me.vatAmt.Location = New System.Drawing.Point(110, 152)
        Me.vatAmt.Name = "vatAmt"
        Me.vatAmt.Size = New System.Drawing.Size(100, 20)
        Me.vatAmt.TabIndex = 19
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(390, 155)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(100, 13)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Gross Amount"
        '
        'grossAmt
        '
        Me.grossAmt.Location = New System.Drawing.Point(470, 152)
        Me.grossAmt.Name = "grossAmt"
        Me.grossAmt.Size = New System.Drawing.Size(100, 20)
        Me.grossAmt.TabIndex = 21
        '
        'chkECMbrState
        '
        Me.chkECMbrState.Location = New System.Drawing.Point(110, 180)
        Me.chkECMbrState.AutoSize = True
        Me.chkECMbrState.Name = "chkECMbrState"
        Me.chkECMbrState.Size = New System.Drawing.Size(250, 17)
        Me.chkECMbrState.TabIndex = 22
        Me.chkECMbrState.Text = "Supplied to an EC member state"
        Me.chkECMbrState.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 209)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(100, 13)
        Me.Label13.TabIndex = 23
        Me.Label13.Text = "Notes"
        '
        'invNotes
        '
        Me.invNotes.Location = New System.Drawing.Point(110, 206)
        Me.invNotes.Multiline = True
        Me.invNotes.MaxLength = 255
        Me.invNotes.Name = "invNotes"
        Me.invNotes.Size = New System.Drawing.Size(460, 60)
        Me.invNotes.TabIndex = 24
        '
        'DeleteBtn
        '
        Me.DeleteBtn.Location = New System.Drawing.Point(110, 280)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.Size = New System.Drawing.Size(75, 23)
        Me.DeleteBtn.TabIndex = 25
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = True
        '
        'SaveBtn
        '
        Me.SaveBtn.Location = New System.Drawing.Point(414, 280)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.Size = New System.Drawing.Size(75, 23)
        Me.SaveBtn.TabIndex = 26
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(495, 280)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 27
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'Sales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 315)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboVatRegs)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.vrn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.InvoiceNo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.invDate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TxnCode)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.PaytDate)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.invDesc)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.netAmt)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.vatRate)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.vatAmt)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.grossAmt)
        Me.Controls.Add(Me.chkECMbrState)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.invNotes)
        Me.Controls.Add(Me.DeleteBtn)
        Me.Controls.Add(Me.SaveBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Sales"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Sales Invoice"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboVatRegs As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents InvoiceNo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents invDate As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TxnCode As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents PaytDate As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents invDesc As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents netAmt As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents vatRate As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents vatAmt As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents grossAmt As System.Windows.Forms.TextBox
    Friend WithEvents chkECMbrState As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents invNotes As System.Windows.Forms.TextBox
    Friend WithEvents DeleteBtn As System.Windows.Forms.Button
    Friend WithEvents SaveBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
