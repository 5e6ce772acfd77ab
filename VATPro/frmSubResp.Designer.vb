<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSubResp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSubResp))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.chkMTD = New System.Windows.Forms.CheckBox()
        Me.subTimeStamp = New System.Windows.Forms.TextBox()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PeriodKey = New System.Windows.Forms.TextBox()
        Me.periodStartDate = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.returnDueDate = New System.Windows.Forms.TextBox()
        Me.periodEndDate = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.CompName = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.pnlMTD = New System.Windows.Forms.Panel()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.processingDate = New System.Windows.Forms.TextBox()
        Me.subSignature = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.formBundleNumber = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PaymentIndicator = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.RecID = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.chargeRefNumber = New System.Windows.Forms.TextBox()
        Me.pnlError = New System.Windows.Forms.Panel()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.ErrorMsg = New System.Windows.Forms.TextBox()
        Me.pnlNonMTD = New System.Windows.Forms.Panel()
        Me.AASBalPayt = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.InfNotNarr = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.DDInstrStat = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.DDColDate = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.PaytInd = New System.Windows.Forms.TextBox()
        Me.netVATDue = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.paytNotNarr = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.vatDecRef = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.paytDueDate = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.pnlMTD.SuspendLayout()
        Me.pnlError.SuspendLayout()
        Me.pnlNonMTD.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.chkMTD)
        Me.GroupBox1.Controls.Add(Me.subTimeStamp)
        Me.GroupBox1.Controls.Add(Me.CloseBtn)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.PeriodKey)
        Me.GroupBox1.Controls.Add(Me.periodStartDate)
        Me.GroupBox1.Controls.Add(Me.Label21)
        Me.GroupBox1.Controls.Add(Me.returnDueDate)
        Me.GroupBox1.Controls.Add(Me.periodEndDate)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.vrn)
        Me.GroupBox1.Controls.Add(Me.CompName)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(587, 152)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Return Details "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(296, 106)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(87, 13)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "MTD Submission"
        Me.Label14.Visible = False
        '
        'chkMTD
        '
        Me.chkMTD.AutoSize = True
        Me.chkMTD.Enabled = False
        Me.chkMTD.Location = New System.Drawing.Point(426, 105)
        Me.chkMTD.Name = "chkMTD"
        Me.chkMTD.Size = New System.Drawing.Size(15, 14)
        Me.chkMTD.TabIndex = 16
        Me.chkMTD.UseVisualStyleBackColor = True
        Me.chkMTD.Visible = False
        '
        'subTimeStamp
        '
        Me.subTimeStamp.Location = New System.Drawing.Point(426, 53)
        Me.subTimeStamp.Name = "subTimeStamp"
        Me.subTimeStamp.ReadOnly = True
        Me.subTimeStamp.Size = New System.Drawing.Size(136, 20)
        Me.subTimeStamp.TabIndex = 12
        Me.subTimeStamp.TabStop = False
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(487, 25)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(73, 23)
        Me.CloseBtn.TabIndex = 2
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(296, 82)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(58, 13)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Period Key"
        Me.Label8.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(296, 56)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(114, 13)
        Me.Label13.TabIndex = 11
        Me.Label13.Text = "Submission Timestamp"
        '
        'PeriodKey
        '
        Me.PeriodKey.Location = New System.Drawing.Point(426, 79)
        Me.PeriodKey.Name = "PeriodKey"
        Me.PeriodKey.ReadOnly = True
        Me.PeriodKey.Size = New System.Drawing.Size(44, 20)
        Me.PeriodKey.TabIndex = 14
        Me.PeriodKey.TabStop = False
        Me.PeriodKey.Visible = False
        '
        'periodStartDate
        '
        Me.periodStartDate.Location = New System.Drawing.Point(145, 79)
        Me.periodStartDate.Name = "periodStartDate"
        Me.periodStartDate.ReadOnly = True
        Me.periodStartDate.Size = New System.Drawing.Size(136, 20)
        Me.periodStartDate.TabIndex = 6
        Me.periodStartDate.TabStop = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(15, 82)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(112, 13)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "VAT Period Start Date"
        '
        'returnDueDate
        '
        Me.returnDueDate.Location = New System.Drawing.Point(145, 125)
        Me.returnDueDate.Name = "returnDueDate"
        Me.returnDueDate.ReadOnly = True
        Me.returnDueDate.Size = New System.Drawing.Size(136, 20)
        Me.returnDueDate.TabIndex = 10
        Me.returnDueDate.TabStop = False
        '
        'periodEndDate
        '
        Me.periodEndDate.Location = New System.Drawing.Point(145, 102)
        Me.periodEndDate.Name = "periodEndDate"
        Me.periodEndDate.ReadOnly = True
        Me.periodEndDate.Size = New System.Drawing.Size(136, 20)
        Me.periodEndDate.TabIndex = 8
        Me.periodEndDate.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(15, 128)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "VAT Return Due Date"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(15, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "VAT Period End Date"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "VAT Reg No"
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(145, 53)
        Me.vrn.Name = "vrn"
        Me.vrn.ReadOnly = True
        Me.vrn.Size = New System.Drawing.Size(136, 20)
        Me.vrn.TabIndex = 4
        Me.vrn.TabStop = False
        '
        'CompName
        '
        Me.CompName.Location = New System.Drawing.Point(145, 25)
        Me.CompName.Name = "CompName"
        Me.CompName.ReadOnly = True
        Me.CompName.Size = New System.Drawing.Size(336, 20)
        Me.CompName.TabIndex = 1
        Me.CompName.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(15, 28)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(82, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Company Name"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.pnlMTD)
        Me.GroupBox2.Controls.Add(Me.pnlError)
        Me.GroupBox2.Controls.Add(Me.pnlNonMTD)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 170)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(587, 294)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Response Details "
        '
        'pnlMTD
        '
        Me.pnlMTD.Controls.Add(Me.Label25)
        Me.pnlMTD.Controls.Add(Me.Label3)
        Me.pnlMTD.Controls.Add(Me.processingDate)
        Me.pnlMTD.Controls.Add(Me.subSignature)
        Me.pnlMTD.Controls.Add(Me.Label4)
        Me.pnlMTD.Controls.Add(Me.Label10)
        Me.pnlMTD.Controls.Add(Me.formBundleNumber)
        Me.pnlMTD.Controls.Add(Me.Label7)
        Me.pnlMTD.Controls.Add(Me.PaymentIndicator)
        Me.pnlMTD.Controls.Add(Me.Label12)
        Me.pnlMTD.Controls.Add(Me.RecID)
        Me.pnlMTD.Controls.Add(Me.Label9)
        Me.pnlMTD.Controls.Add(Me.chargeRefNumber)
        Me.pnlMTD.Location = New System.Drawing.Point(6, 19)
        Me.pnlMTD.Name = "pnlMTD"
        Me.pnlMTD.Size = New System.Drawing.Size(565, 116)
        Me.pnlMTD.TabIndex = 0
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(12, 15)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(100, 13)
        Me.Label25.TabIndex = 12
        Me.Label25.Text = "Submission Receipt"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(11, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(85, 13)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Processing Date"
        '
        'processingDate
        '
        Me.processingDate.Location = New System.Drawing.Point(141, 38)
        Me.processingDate.Name = "processingDate"
        Me.processingDate.ReadOnly = True
        Me.processingDate.Size = New System.Drawing.Size(136, 20)
        Me.processingDate.TabIndex = 1
        Me.processingDate.TabStop = False
        '
        'subSignature
        '
        Me.subSignature.Location = New System.Drawing.Point(141, 116)
        Me.subSignature.Name = "subSignature"
        Me.subSignature.ReadOnly = True
        Me.subSignature.Size = New System.Drawing.Size(415, 20)
        Me.subSignature.TabIndex = 11
        Me.subSignature.TabStop = False
        Me.subSignature.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 67)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(106, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Form Bundle Number"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(11, 119)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(92, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Receipt Signature"
        Me.Label10.Visible = False
        '
        'formBundleNumber
        '
        Me.formBundleNumber.Location = New System.Drawing.Point(141, 64)
        Me.formBundleNumber.Name = "formBundleNumber"
        Me.formBundleNumber.ReadOnly = True
        Me.formBundleNumber.Size = New System.Drawing.Size(136, 20)
        Me.formBundleNumber.TabIndex = 3
        Me.formBundleNumber.TabStop = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(288, 41)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(97, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Payment Indication"
        '
        'PaymentIndicator
        '
        Me.PaymentIndicator.Location = New System.Drawing.Point(418, 38)
        Me.PaymentIndicator.Name = "PaymentIndicator"
        Me.PaymentIndicator.ReadOnly = True
        Me.PaymentIndicator.Size = New System.Drawing.Size(136, 20)
        Me.PaymentIndicator.TabIndex = 5
        Me.PaymentIndicator.TabStop = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(11, 93)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(58, 13)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "Receipt ID"
        '
        'RecID
        '
        Me.RecID.Location = New System.Drawing.Point(141, 90)
        Me.RecID.Name = "RecID"
        Me.RecID.ReadOnly = True
        Me.RecID.Size = New System.Drawing.Size(415, 20)
        Me.RecID.TabIndex = 9
        Me.RecID.TabStop = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(288, 67)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(101, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Charge Ref Number"
        '
        'chargeRefNumber
        '
        Me.chargeRefNumber.Location = New System.Drawing.Point(418, 64)
        Me.chargeRefNumber.Name = "chargeRefNumber"
        Me.chargeRefNumber.ReadOnly = True
        Me.chargeRefNumber.Size = New System.Drawing.Size(136, 20)
        Me.chargeRefNumber.TabIndex = 7
        Me.chargeRefNumber.TabStop = False
        '
        'pnlError
        '
        Me.pnlError.Controls.Add(Me.Label11)
        Me.pnlError.Controls.Add(Me.ErrorMsg)
        Me.pnlError.Location = New System.Drawing.Point(6, 19)
        Me.pnlError.Name = "pnlError"
        Me.pnlError.Size = New System.Drawing.Size(565, 213)
        Me.pnlError.TabIndex = 14
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(9, 15)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(75, 13)
        Me.Label11.TabIndex = 16
        Me.Label11.Text = "Error Message"
        '
        'ErrorMsg
        '
        Me.ErrorMsg.Location = New System.Drawing.Point(139, 8)
        Me.ErrorMsg.Multiline = True
        Me.ErrorMsg.Name = "ErrorMsg"
        Me.ErrorMsg.ReadOnly = True
        Me.ErrorMsg.Size = New System.Drawing.Size(415, 196)
        Me.ErrorMsg.TabIndex = 17
        Me.ErrorMsg.TabStop = False
        '
        'pnlNonMTD
        '
        Me.pnlNonMTD.Controls.Add(Me.AASBalPayt)
        Me.pnlNonMTD.Controls.Add(Me.Label23)
        Me.pnlNonMTD.Controls.Add(Me.InfNotNarr)
        Me.pnlNonMTD.Controls.Add(Me.Label24)
        Me.pnlNonMTD.Controls.Add(Me.DDInstrStat)
        Me.pnlNonMTD.Controls.Add(Me.Label22)
        Me.pnlNonMTD.Controls.Add(Me.DDColDate)
        Me.pnlNonMTD.Controls.Add(Me.Label20)
        Me.pnlNonMTD.Controls.Add(Me.Label19)
        Me.pnlNonMTD.Controls.Add(Me.PaytInd)
        Me.pnlNonMTD.Controls.Add(Me.netVATDue)
        Me.pnlNonMTD.Controls.Add(Me.Label18)
        Me.pnlNonMTD.Controls.Add(Me.paytNotNarr)
        Me.pnlNonMTD.Controls.Add(Me.Label17)
        Me.pnlNonMTD.Controls.Add(Me.vatDecRef)
        Me.pnlNonMTD.Controls.Add(Me.Label16)
        Me.pnlNonMTD.Controls.Add(Me.paytDueDate)
        Me.pnlNonMTD.Controls.Add(Me.Label15)
        Me.pnlNonMTD.Location = New System.Drawing.Point(6, 19)
        Me.pnlNonMTD.Name = "pnlNonMTD"
        Me.pnlNonMTD.Size = New System.Drawing.Size(565, 263)
        Me.pnlNonMTD.TabIndex = 1
        '
        'AASBalPayt
        '
        Me.AASBalPayt.Location = New System.Drawing.Point(139, 237)
        Me.AASBalPayt.Name = "AASBalPayt"
        Me.AASBalPayt.ReadOnly = True
        Me.AASBalPayt.Size = New System.Drawing.Size(136, 20)
        Me.AASBalPayt.TabIndex = 17
        Me.AASBalPayt.TabStop = False
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(11, 240)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(122, 13)
        Me.Label23.TabIndex = 16
        Me.Label23.Text = "AAS Balancing Payment"
        '
        'InfNotNarr
        '
        Me.InfNotNarr.Location = New System.Drawing.Point(139, 161)
        Me.InfNotNarr.Multiline = True
        Me.InfNotNarr.Name = "InfNotNarr"
        Me.InfNotNarr.ReadOnly = True
        Me.InfNotNarr.Size = New System.Drawing.Size(415, 70)
        Me.InfNotNarr.TabIndex = 15
        Me.InfNotNarr.TabStop = False
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(11, 164)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(115, 13)
        Me.Label24.TabIndex = 14
        Me.Label24.Text = "Information Notification"
        '
        'DDInstrStat
        '
        Me.DDInstrStat.Location = New System.Drawing.Point(418, 135)
        Me.DDInstrStat.Name = "DDInstrStat"
        Me.DDInstrStat.ReadOnly = True
        Me.DDInstrStat.Size = New System.Drawing.Size(136, 20)
        Me.DDInstrStat.TabIndex = 13
        Me.DDInstrStat.TabStop = False
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(288, 138)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(108, 13)
        Me.Label22.TabIndex = 12
        Me.Label22.Text = "DD Instruction Status"
        '
        'DDColDate
        '
        Me.DDColDate.Location = New System.Drawing.Point(139, 136)
        Me.DDColDate.Name = "DDColDate"
        Me.DDColDate.ReadOnly = True
        Me.DDColDate.Size = New System.Drawing.Size(136, 20)
        Me.DDColDate.TabIndex = 11
        Me.DDColDate.TabStop = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(11, 139)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(98, 13)
        Me.Label20.TabIndex = 10
        Me.Label20.Text = "DD Collection Date"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(290, 34)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(92, 13)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "Payment Indicator"
        '
        'PaytInd
        '
        Me.PaytInd.Location = New System.Drawing.Point(420, 31)
        Me.PaytInd.Name = "PaytInd"
        Me.PaytInd.ReadOnly = True
        Me.PaytInd.Size = New System.Drawing.Size(134, 20)
        Me.PaytInd.TabIndex = 7
        Me.PaytInd.TabStop = False
        '
        'netVATDue
        '
        Me.netVATDue.Location = New System.Drawing.Point(420, 8)
        Me.netVATDue.Name = "netVATDue"
        Me.netVATDue.ReadOnly = True
        Me.netVATDue.Size = New System.Drawing.Size(136, 20)
        Me.netVATDue.TabIndex = 5
        Me.netVATDue.TabStop = False
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(290, 11)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(66, 13)
        Me.Label18.TabIndex = 4
        Me.Label18.Text = "Net Vat Due"
        '
        'paytNotNarr
        '
        Me.paytNotNarr.Location = New System.Drawing.Point(139, 61)
        Me.paytNotNarr.Multiline = True
        Me.paytNotNarr.Name = "paytNotNarr"
        Me.paytNotNarr.ReadOnly = True
        Me.paytNotNarr.Size = New System.Drawing.Size(415, 66)
        Me.paytNotNarr.TabIndex = 9
        Me.paytNotNarr.TabStop = False
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(9, 64)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(104, 13)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "Payment Notification"
        '
        'vatDecRef
        '
        Me.vatDecRef.Location = New System.Drawing.Point(139, 35)
        Me.vatDecRef.Name = "vatDecRef"
        Me.vatDecRef.ReadOnly = True
        Me.vatDecRef.Size = New System.Drawing.Size(136, 20)
        Me.vatDecRef.TabIndex = 3
        Me.vatDecRef.TabStop = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(9, 38)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(105, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "VAT Declaration Ref"
        '
        'paytDueDate
        '
        Me.paytDueDate.Location = New System.Drawing.Point(139, 8)
        Me.paytDueDate.Name = "paytDueDate"
        Me.paytDueDate.ReadOnly = True
        Me.paytDueDate.Size = New System.Drawing.Size(136, 20)
        Me.paytDueDate.TabIndex = 1
        Me.paytDueDate.TabStop = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(9, 11)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(97, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Payment Due Date"
        '
        'frmSubResp
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(611, 477)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSubResp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Submission Response"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.pnlMTD.ResumeLayout(False)
        Me.pnlMTD.PerformLayout()
        Me.pnlError.ResumeLayout(False)
        Me.pnlError.PerformLayout()
        Me.pnlNonMTD.ResumeLayout(False)
        Me.pnlNonMTD.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents CompName As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents periodStartDate As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents returnDueDate As System.Windows.Forms.TextBox
    Friend WithEvents periodEndDate As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents subSignature As System.Windows.Forms.TextBox
    Friend WithEvents ErrorMsg As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents RecID As System.Windows.Forms.TextBox
    Friend WithEvents chargeRefNumber As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents processingDate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents formBundleNumber As System.Windows.Forms.TextBox
    Friend WithEvents PaymentIndicator As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents PeriodKey As System.Windows.Forms.TextBox
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents subTimeStamp As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents chkMTD As System.Windows.Forms.CheckBox
    Friend WithEvents pnlMTD As System.Windows.Forms.Panel
    Friend WithEvents pnlNonMTD As System.Windows.Forms.Panel
    Friend WithEvents AASBalPayt As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents InfNotNarr As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents DDInstrStat As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents DDColDate As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents PaytInd As System.Windows.Forms.TextBox
    Friend WithEvents netVATDue As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents paytNotNarr As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents vatDecRef As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents paytDueDate As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents pnlError As System.Windows.Forms.Panel
    Friend WithEvents Label25 As Label
End Class
