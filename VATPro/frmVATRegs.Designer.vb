<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVATRegs
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents CloseBtn As System.Windows.Forms.Button
	Public WithEvents SaveBtn As System.Windows.Forms.Button
	Public WithEvents AddNewBtn As System.Windows.Forms.Button
	Public WithEvents _lvSenders_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents lvSenders As System.Windows.Forms.ListView
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVATRegs))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SaveBtn = New System.Windows.Forms.Button()
        Me.AddNewBtn = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.lvSenders = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvSenders_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DeleteBtn = New System.Windows.Forms.Button()
        Me.v = New System.Windows.Forms.GroupBox()
        Me.VATRegDate = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cboStartMonth = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.optA = New System.Windows.Forms.RadioButton()
        Me.optQ = New System.Windows.Forms.RadioButton()
        Me.optO = New System.Windows.Forms.RadioButton()
        Me.optM = New System.Windows.Forms.RadioButton()
        Me.chkInAct = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkGoldSpec = New System.Windows.Forms.CheckBox()
        Me.chkPartExempt = New System.Windows.Forms.CheckBox()
        Me.chkMargin = New System.Windows.Forms.CheckBox()
        Me.chkRetail = New System.Windows.Forms.CheckBox()
        Me.chkCash = New System.Windows.Forms.CheckBox()
        Me.chkFlatRate = New System.Windows.Forms.CheckBox()
        Me.AddSenderBtn = New System.Windows.Forms.Button()
        Me.cbosenders = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.prinPlaceOfBis = New System.Windows.Forms.TextBox()
        Me.CompanyPostcode = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CompanyAddress3 = New System.Windows.Forms.TextBox()
        Me.CompanyAddress2 = New System.Windows.Forms.TextBox()
        Me.CompanyAddress1 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.VRN = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CompName = New System.Windows.Forms.TextBox()
        Me.c = New System.Windows.Forms.GroupBox()
        Me.ContactFore2 = New System.Windows.Forms.TextBox()
        Me.ContactSur = New System.Windows.Forms.TextBox()
        Me.ContactFore1 = New System.Windows.Forms.TextBox()
        Me.ContactTtl = New System.Windows.Forms.TextBox()
        Me.contactTelNo = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.chkIncInAct = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.findCName = New System.Windows.Forms.TextBox()
        Me.findVRN = New System.Windows.Forms.TextBox()
        Me.ImpRegsBtn = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.v.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.c.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CloseBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseBtn.Location = New System.Drawing.Point(640, 525)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseBtn.Size = New System.Drawing.Size(79, 25)
        Me.CloseBtn.TabIndex = 6
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = False
        '
        'SaveBtn
        '
        Me.SaveBtn.BackColor = System.Drawing.SystemColors.Control
        Me.SaveBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SaveBtn.Location = New System.Drawing.Point(470, 525)
        Me.SaveBtn.Name = "SaveBtn"
        Me.SaveBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaveBtn.Size = New System.Drawing.Size(79, 25)
        Me.SaveBtn.TabIndex = 4
        Me.SaveBtn.Text = "Save"
        Me.SaveBtn.UseVisualStyleBackColor = False
        '
        'AddNewBtn
        '
        Me.AddNewBtn.BackColor = System.Drawing.SystemColors.Control
        Me.AddNewBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AddNewBtn.Location = New System.Drawing.Point(355, 18)
        Me.AddNewBtn.Name = "AddNewBtn"
        Me.AddNewBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AddNewBtn.Size = New System.Drawing.Size(79, 25)
        Me.AddNewBtn.TabIndex = 0
        Me.AddNewBtn.Text = "Add New"
        Me.AddNewBtn.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.lvSenders)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(10, 16)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(340, 107)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        Me.Frame1.Text = " Select the required VAT Registration "
        '
        'lvSenders
        '
        Me.lvSenders.BackColor = System.Drawing.SystemColors.Window
        Me.lvSenders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me._lvSenders_ColumnHeader_1})
        Me.lvSenders.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvSenders.FullRowSelect = True
        Me.lvSenders.GridLines = True
        Me.lvSenders.HideSelection = False
        Me.lvSenders.Location = New System.Drawing.Point(8, 16)
        Me.lvSenders.MultiSelect = False
        Me.lvSenders.Name = "lvSenders"
        Me.lvSenders.Size = New System.Drawing.Size(318, 81)
        Me.lvSenders.TabIndex = 0
        Me.lvSenders.UseCompatibleStateImageBehavior = False
        Me.lvSenders.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "VAT Reg No."
        Me.ColumnHeader1.Width = 100
        '
        '_lvSenders_ColumnHeader_1
        '
        Me._lvSenders_ColumnHeader_1.Text = "Company Name"
        Me._lvSenders_ColumnHeader_1.Width = 192
        '
        'DeleteBtn
        '
        Me.DeleteBtn.BackColor = System.Drawing.SystemColors.Control
        Me.DeleteBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DeleteBtn.Location = New System.Drawing.Point(555, 525)
        Me.DeleteBtn.Name = "DeleteBtn"
        Me.DeleteBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DeleteBtn.Size = New System.Drawing.Size(79, 25)
        Me.DeleteBtn.TabIndex = 5
        Me.DeleteBtn.Text = "Delete"
        Me.DeleteBtn.UseVisualStyleBackColor = False
        '
        'v
        '
        Me.v.BackColor = System.Drawing.SystemColors.Control
        Me.v.Controls.Add(Me.VATRegDate)
        Me.v.Controls.Add(Me.Label15)
        Me.v.Controls.Add(Me.GroupBox4)
        Me.v.Controls.Add(Me.chkInAct)
        Me.v.Controls.Add(Me.AddNewBtn)
        Me.v.Controls.Add(Me.GroupBox3)
        Me.v.Controls.Add(Me.AddSenderBtn)
        Me.v.Controls.Add(Me.cbosenders)
        Me.v.Controls.Add(Me.Label7)
        Me.v.Controls.Add(Me.prinPlaceOfBis)
        Me.v.Controls.Add(Me.CompanyPostcode)
        Me.v.Controls.Add(Me.Label6)
        Me.v.Controls.Add(Me.Label9)
        Me.v.Controls.Add(Me.CompanyAddress3)
        Me.v.Controls.Add(Me.CompanyAddress2)
        Me.v.Controls.Add(Me.CompanyAddress1)
        Me.v.Controls.Add(Me.Label5)
        Me.v.Controls.Add(Me.VRN)
        Me.v.Controls.Add(Me.Label4)
        Me.v.Controls.Add(Me.CompName)
        Me.v.Controls.Add(Me.c)
        Me.v.Controls.Add(Me.Label1)
        Me.v.ForeColor = System.Drawing.SystemColors.ControlText
        Me.v.Location = New System.Drawing.Point(10, 129)
        Me.v.Name = "v"
        Me.v.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.v.Size = New System.Drawing.Size(709, 389)
        Me.v.TabIndex = 2
        Me.v.TabStop = False
        Me.v.Text = " VAT Registration Details "
        '
        'VATRegDate
        '
        Me.VATRegDate.AcceptsReturn = True
        Me.VATRegDate.BackColor = System.Drawing.SystemColors.Window
        Me.VATRegDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VATRegDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VATRegDate.Location = New System.Drawing.Point(479, 99)
        Me.VATRegDate.MaxLength = 10
        Me.VATRegDate.Name = "VATRegDate"
        Me.VATRegDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VATRegDate.Size = New System.Drawing.Size(101, 20)
        Me.VATRegDate.TabIndex = 19
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(355, 102)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(121, 17)
        Me.Label15.TabIndex = 18
        Me.Label15.Text = "VAT Registration Date"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cboStartMonth)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.optA)
        Me.GroupBox4.Controls.Add(Me.optQ)
        Me.GroupBox4.Controls.Add(Me.optO)
        Me.GroupBox4.Controls.Add(Me.optM)
        Me.GroupBox4.Location = New System.Drawing.Point(13, 299)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(327, 79)
        Me.GroupBox4.TabIndex = 12
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " Reporting Period "
        '
        'cboStartMonth
        '
        Me.cboStartMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStartMonth.FormattingEnabled = True
        Me.cboStartMonth.Location = New System.Drawing.Point(95, 49)
        Me.cboStartMonth.Name = "cboStartMonth"
        Me.cboStartMonth.Size = New System.Drawing.Size(180, 21)
        Me.cboStartMonth.TabIndex = 5
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(9, 52)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(62, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Start Month"
        '
        'optA
        '
        Me.optA.AutoSize = True
        Me.optA.Location = New System.Drawing.Point(183, 19)
        Me.optA.Name = "optA"
        Me.optA.Size = New System.Drawing.Size(65, 17)
        Me.optA.TabIndex = 2
        Me.optA.Text = "Annually"
        Me.optA.UseVisualStyleBackColor = True
        '
        'optQ
        '
        Me.optQ.AutoSize = True
        Me.optQ.Location = New System.Drawing.Point(95, 19)
        Me.optQ.Name = "optQ"
        Me.optQ.Size = New System.Drawing.Size(67, 17)
        Me.optQ.TabIndex = 1
        Me.optQ.Text = "Quarterly"
        Me.optQ.UseVisualStyleBackColor = True
        '
        'optO
        '
        Me.optO.AutoSize = True
        Me.optO.Location = New System.Drawing.Point(260, 19)
        Me.optO.Name = "optO"
        Me.optO.Size = New System.Drawing.Size(51, 17)
        Me.optO.TabIndex = 3
        Me.optO.Text = "Other"
        Me.optO.UseVisualStyleBackColor = True
        '
        'optM
        '
        Me.optM.AutoSize = True
        Me.optM.Location = New System.Drawing.Point(12, 19)
        Me.optM.Name = "optM"
        Me.optM.Size = New System.Drawing.Size(62, 17)
        Me.optM.TabIndex = 0
        Me.optM.Text = "Monthly"
        Me.optM.UseVisualStyleBackColor = True
        '
        'chkInAct
        '
        Me.chkInAct.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkInAct.Location = New System.Drawing.Point(355, 126)
        Me.chkInAct.Name = "chkInAct"
        Me.chkInAct.Size = New System.Drawing.Size(139, 17)
        Me.chkInAct.TabIndex = 20
        Me.chkInAct.Text = "Inactive Scheme"
        Me.chkInAct.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkGoldSpec)
        Me.GroupBox3.Controls.Add(Me.chkPartExempt)
        Me.GroupBox3.Controls.Add(Me.chkMargin)
        Me.GroupBox3.Controls.Add(Me.chkRetail)
        Me.GroupBox3.Controls.Add(Me.chkCash)
        Me.GroupBox3.Controls.Add(Me.chkFlatRate)
        Me.GroupBox3.Location = New System.Drawing.Point(346, 258)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(351, 120)
        Me.GroupBox3.TabIndex = 22
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " VAT Accounting Scheme Use Indicators "
        '
        'chkGoldSpec
        '
        Me.chkGoldSpec.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkGoldSpec.Location = New System.Drawing.Point(166, 81)
        Me.chkGoldSpec.Name = "chkGoldSpec"
        Me.chkGoldSpec.Size = New System.Drawing.Size(136, 31)
        Me.chkGoldSpec.TabIndex = 5
        Me.chkGoldSpec.Text = "gold special accounting scheme"
        Me.chkGoldSpec.UseVisualStyleBackColor = True
        '
        'chkPartExempt
        '
        Me.chkPartExempt.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPartExempt.Location = New System.Drawing.Point(166, 50)
        Me.chkPartExempt.Name = "chkPartExempt"
        Me.chkPartExempt.Size = New System.Drawing.Size(136, 31)
        Me.chkPartExempt.TabIndex = 3
        Me.chkPartExempt.Text = "partial exemption"
        Me.chkPartExempt.UseVisualStyleBackColor = True
        '
        'chkMargin
        '
        Me.chkMargin.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMargin.Location = New System.Drawing.Point(166, 19)
        Me.chkMargin.Name = "chkMargin"
        Me.chkMargin.Size = New System.Drawing.Size(136, 31)
        Me.chkMargin.TabIndex = 1
        Me.chkMargin.Text = "margins schemes"
        Me.chkMargin.UseVisualStyleBackColor = True
        '
        'chkRetail
        '
        Me.chkRetail.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkRetail.Location = New System.Drawing.Point(12, 81)
        Me.chkRetail.Name = "chkRetail"
        Me.chkRetail.Size = New System.Drawing.Size(136, 31)
        Me.chkRetail.TabIndex = 4
        Me.chkRetail.Text = "retail schemes"
        Me.chkRetail.UseVisualStyleBackColor = True
        '
        'chkCash
        '
        Me.chkCash.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkCash.Location = New System.Drawing.Point(12, 50)
        Me.chkCash.Name = "chkCash"
        Me.chkCash.Size = New System.Drawing.Size(136, 31)
        Me.chkCash.TabIndex = 2
        Me.chkCash.Text = "cash accounting"
        Me.chkCash.UseVisualStyleBackColor = True
        '
        'chkFlatRate
        '
        Me.chkFlatRate.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFlatRate.Location = New System.Drawing.Point(12, 19)
        Me.chkFlatRate.Name = "chkFlatRate"
        Me.chkFlatRate.Size = New System.Drawing.Size(136, 31)
        Me.chkFlatRate.TabIndex = 0
        Me.chkFlatRate.Text = "flat rate scheme"
        Me.chkFlatRate.UseVisualStyleBackColor = True
        '
        'AddSenderBtn
        '
        Me.AddSenderBtn.Location = New System.Drawing.Point(630, 45)
        Me.AddSenderBtn.Name = "AddSenderBtn"
        Me.AddSenderBtn.Size = New System.Drawing.Size(67, 23)
        Me.AddSenderBtn.TabIndex = 15
        Me.AddSenderBtn.Text = "Add"
        Me.AddSenderBtn.UseVisualStyleBackColor = True
        '
        'cbosenders
        '
        Me.cbosenders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbosenders.FormattingEnabled = True
        Me.cbosenders.Location = New System.Drawing.Point(479, 47)
        Me.cbosenders.Name = "cbosenders"
        Me.cbosenders.Size = New System.Drawing.Size(145, 21)
        Me.cbosenders.TabIndex = 14
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(355, 50)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(105, 17)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Sender"
        '
        'prinPlaceOfBis
        '
        Me.prinPlaceOfBis.AcceptsReturn = True
        Me.prinPlaceOfBis.BackColor = System.Drawing.SystemColors.Window
        Me.prinPlaceOfBis.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.prinPlaceOfBis.ForeColor = System.Drawing.SystemColors.WindowText
        Me.prinPlaceOfBis.Location = New System.Drawing.Point(124, 45)
        Me.prinPlaceOfBis.MaxLength = 50
        Me.prinPlaceOfBis.Name = "prinPlaceOfBis"
        Me.prinPlaceOfBis.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.prinPlaceOfBis.Size = New System.Drawing.Size(202, 20)
        Me.prinPlaceOfBis.TabIndex = 4
        '
        'CompanyPostcode
        '
        Me.CompanyPostcode.AcceptsReturn = True
        Me.CompanyPostcode.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyPostcode.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.CompanyPostcode.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CompanyPostcode.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompanyPostcode.Location = New System.Drawing.Point(124, 149)
        Me.CompanyPostcode.MaxLength = 50
        Me.CompanyPostcode.Name = "CompanyPostcode"
        Me.CompanyPostcode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompanyPostcode.Size = New System.Drawing.Size(202, 20)
        Me.CompanyPostcode.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(10, 42)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(105, 26)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Principal Place of Business"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label9.Location = New System.Drawing.Point(10, 152)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(105, 17)
        Me.Label9.TabIndex = 9
        Me.Label9.Text = "Post Code"
        '
        'CompanyAddress3
        '
        Me.CompanyAddress3.AcceptsReturn = True
        Me.CompanyAddress3.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyAddress3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CompanyAddress3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompanyAddress3.Location = New System.Drawing.Point(124, 123)
        Me.CompanyAddress3.MaxLength = 50
        Me.CompanyAddress3.Name = "CompanyAddress3"
        Me.CompanyAddress3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompanyAddress3.Size = New System.Drawing.Size(202, 20)
        Me.CompanyAddress3.TabIndex = 8
        '
        'CompanyAddress2
        '
        Me.CompanyAddress2.AcceptsReturn = True
        Me.CompanyAddress2.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyAddress2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CompanyAddress2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompanyAddress2.Location = New System.Drawing.Point(124, 97)
        Me.CompanyAddress2.MaxLength = 50
        Me.CompanyAddress2.Name = "CompanyAddress2"
        Me.CompanyAddress2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompanyAddress2.Size = New System.Drawing.Size(202, 20)
        Me.CompanyAddress2.TabIndex = 7
        '
        'CompanyAddress1
        '
        Me.CompanyAddress1.AcceptsReturn = True
        Me.CompanyAddress1.BackColor = System.Drawing.SystemColors.Window
        Me.CompanyAddress1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CompanyAddress1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompanyAddress1.Location = New System.Drawing.Point(124, 71)
        Me.CompanyAddress1.MaxLength = 50
        Me.CompanyAddress1.Name = "CompanyAddress1"
        Me.CompanyAddress1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompanyAddress1.Size = New System.Drawing.Size(202, 20)
        Me.CompanyAddress1.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(10, 74)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(105, 17)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "Company Address"
        '
        'VRN
        '
        Me.VRN.AcceptsReturn = True
        Me.VRN.BackColor = System.Drawing.SystemColors.Window
        Me.VRN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VRN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VRN.Location = New System.Drawing.Point(479, 73)
        Me.VRN.MaxLength = 9
        Me.VRN.Name = "VRN"
        Me.VRN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VRN.Size = New System.Drawing.Size(101, 20)
        Me.VRN.TabIndex = 17
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(355, 76)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(121, 17)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "VAT Registration No."
        '
        'CompName
        '
        Me.CompName.AcceptsReturn = True
        Me.CompName.BackColor = System.Drawing.SystemColors.Window
        Me.CompName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CompName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CompName.Location = New System.Drawing.Point(124, 19)
        Me.CompName.MaxLength = 50
        Me.CompName.Name = "CompName"
        Me.CompName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CompName.Size = New System.Drawing.Size(202, 20)
        Me.CompName.TabIndex = 2
        '
        'c
        '
        Me.c.BackColor = System.Drawing.SystemColors.Control
        Me.c.Controls.Add(Me.ContactFore2)
        Me.c.Controls.Add(Me.ContactSur)
        Me.c.Controls.Add(Me.ContactFore1)
        Me.c.Controls.Add(Me.ContactTtl)
        Me.c.Controls.Add(Me.contactTelNo)
        Me.c.Controls.Add(Me.Label11)
        Me.c.Controls.Add(Me.Label12)
        Me.c.Controls.Add(Me.Label13)
        Me.c.Controls.Add(Me.Label14)
        Me.c.ForeColor = System.Drawing.SystemColors.ControlText
        Me.c.Location = New System.Drawing.Point(13, 175)
        Me.c.Name = "c"
        Me.c.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.c.Size = New System.Drawing.Size(327, 118)
        Me.c.TabIndex = 11
        Me.c.TabStop = False
        Me.c.Text = " Contact "
        '
        'ContactFore2
        '
        Me.ContactFore2.AcceptsReturn = True
        Me.ContactFore2.BackColor = System.Drawing.SystemColors.Window
        Me.ContactFore2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContactFore2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContactFore2.Location = New System.Drawing.Point(214, 39)
        Me.ContactFore2.MaxLength = 35
        Me.ContactFore2.Name = "ContactFore2"
        Me.ContactFore2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContactFore2.Size = New System.Drawing.Size(99, 20)
        Me.ContactFore2.TabIndex = 4
        '
        'ContactSur
        '
        Me.ContactSur.AcceptsReturn = True
        Me.ContactSur.BackColor = System.Drawing.SystemColors.Window
        Me.ContactSur.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContactSur.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContactSur.Location = New System.Drawing.Point(111, 65)
        Me.ContactSur.MaxLength = 35
        Me.ContactSur.Name = "ContactSur"
        Me.ContactSur.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContactSur.Size = New System.Drawing.Size(202, 20)
        Me.ContactSur.TabIndex = 6
        '
        'ContactFore1
        '
        Me.ContactFore1.AcceptsReturn = True
        Me.ContactFore1.BackColor = System.Drawing.SystemColors.Window
        Me.ContactFore1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContactFore1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContactFore1.Location = New System.Drawing.Point(111, 39)
        Me.ContactFore1.MaxLength = 35
        Me.ContactFore1.Name = "ContactFore1"
        Me.ContactFore1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContactFore1.Size = New System.Drawing.Size(97, 20)
        Me.ContactFore1.TabIndex = 3
        '
        'ContactTtl
        '
        Me.ContactTtl.AcceptsReturn = True
        Me.ContactTtl.BackColor = System.Drawing.SystemColors.Window
        Me.ContactTtl.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContactTtl.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContactTtl.Location = New System.Drawing.Point(111, 16)
        Me.ContactTtl.MaxLength = 4
        Me.ContactTtl.Name = "ContactTtl"
        Me.ContactTtl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContactTtl.Size = New System.Drawing.Size(49, 20)
        Me.ContactTtl.TabIndex = 1
        '
        'contactTelNo
        '
        Me.contactTelNo.AcceptsReturn = True
        Me.contactTelNo.BackColor = System.Drawing.SystemColors.Window
        Me.contactTelNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.contactTelNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.contactTelNo.Location = New System.Drawing.Point(111, 91)
        Me.contactTelNo.MaxLength = 35
        Me.contactTelNo.Name = "contactTelNo"
        Me.contactTelNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.contactTelNo.Size = New System.Drawing.Size(202, 20)
        Me.contactTelNo.TabIndex = 8
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label11.Location = New System.Drawing.Point(8, 67)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(81, 17)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Surname"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label12.Location = New System.Drawing.Point(8, 41)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(81, 17)
        Me.Label12.TabIndex = 2
        Me.Label12.Text = "Forenames"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label13.Location = New System.Drawing.Point(8, 19)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(81, 17)
        Me.Label13.TabIndex = 0
        Me.Label13.Text = "Title"
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label14.Location = New System.Drawing.Point(8, 93)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(121, 17)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Telephone Number"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(105, 17)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Company Name"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ClearBtn)
        Me.GroupBox2.Controls.Add(Me.chkIncInAct)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.findCName)
        Me.GroupBox2.Controls.Add(Me.findVRN)
        Me.GroupBox2.Location = New System.Drawing.Point(356, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(363, 107)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Find"
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(276, 57)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearBtn.TabIndex = 5
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'chkIncInAct
        '
        Me.chkIncInAct.AutoSize = True
        Me.chkIncInAct.Location = New System.Drawing.Point(249, 31)
        Me.chkIncInAct.Name = "chkIncInAct"
        Me.chkIncInAct.Size = New System.Drawing.Size(102, 17)
        Me.chkIncInAct.TabIndex = 4
        Me.chkIncInAct.Text = "Include Inactive"
        Me.chkIncInAct.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(9, 62)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(71, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "VAT Reg No."
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(9, 31)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(82, 13)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Company Name"
        '
        'findCName
        '
        Me.findCName.AcceptsReturn = True
        Me.findCName.BackColor = System.Drawing.SystemColors.Window
        Me.findCName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.findCName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findCName.Location = New System.Drawing.Point(103, 28)
        Me.findCName.MaxLength = 50
        Me.findCName.Name = "findCName"
        Me.findCName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findCName.Size = New System.Drawing.Size(140, 20)
        Me.findCName.TabIndex = 1
        '
        'findVRN
        '
        Me.findVRN.AcceptsReturn = True
        Me.findVRN.BackColor = System.Drawing.SystemColors.Window
        Me.findVRN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.findVRN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findVRN.Location = New System.Drawing.Point(103, 59)
        Me.findVRN.MaxLength = 9
        Me.findVRN.Name = "findVRN"
        Me.findVRN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findVRN.Size = New System.Drawing.Size(140, 20)
        Me.findVRN.TabIndex = 3
        '
        'ImpRegsBtn
        '
        Me.ImpRegsBtn.Location = New System.Drawing.Point(10, 526)
        Me.ImpRegsBtn.Name = "ImpRegsBtn"
        Me.ImpRegsBtn.Size = New System.Drawing.Size(115, 23)
        Me.ImpRegsBtn.TabIndex = 3
        Me.ImpRegsBtn.Text = "Import Registrations"
        Me.ImpRegsBtn.UseVisualStyleBackColor = True
        '
        'frmVATRegs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(730, 555)
        Me.Controls.Add(Me.ImpRegsBtn)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.v)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.SaveBtn)
        Me.Controls.Add(Me.DeleteBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(18, 83)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmVATRegs"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Registrations"
        Me.Frame1.ResumeLayout(False)
        Me.v.ResumeLayout(False)
        Me.v.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.c.ResumeLayout(False)
        Me.c.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DeleteBtn As System.Windows.Forms.Button
    Public WithEvents v As System.Windows.Forms.GroupBox
    Public WithEvents CompName As System.Windows.Forms.TextBox
	Public WithEvents c As System.Windows.Forms.GroupBox
	Public WithEvents ContactFore2 As System.Windows.Forms.TextBox
	Public WithEvents ContactSur As System.Windows.Forms.TextBox
	Public WithEvents ContactFore1 As System.Windows.Forms.TextBox
	Public WithEvents ContactTtl As System.Windows.Forms.TextBox
    Public WithEvents contactTelNo As System.Windows.Forms.TextBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents VRN As System.Windows.Forms.TextBox
	Public WithEvents Label4 As System.Windows.Forms.Label
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Public WithEvents CompanyPostcode As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents CompanyAddress3 As System.Windows.Forms.TextBox
    Public WithEvents CompanyAddress2 As System.Windows.Forms.TextBox
	Public WithEvents CompanyAddress1 As System.Windows.Forms.TextBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents findCName As System.Windows.Forms.TextBox
    Public WithEvents findVRN As System.Windows.Forms.TextBox
    Public WithEvents prinPlaceOfBis As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents chkGoldSpec As System.Windows.Forms.CheckBox
    Friend WithEvents chkPartExempt As System.Windows.Forms.CheckBox
    Friend WithEvents chkMargin As System.Windows.Forms.CheckBox
    Friend WithEvents chkRetail As System.Windows.Forms.CheckBox
    Friend WithEvents chkCash As System.Windows.Forms.CheckBox
    Friend WithEvents chkFlatRate As System.Windows.Forms.CheckBox
    Friend WithEvents AddSenderBtn As System.Windows.Forms.Button
    Friend WithEvents cbosenders As System.Windows.Forms.ComboBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkInAct As System.Windows.Forms.CheckBox
	Friend WithEvents chkIncInAct As System.Windows.Forms.CheckBox
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents cboStartMonth As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents optA As System.Windows.Forms.RadioButton
    Friend WithEvents optQ As System.Windows.Forms.RadioButton
    Friend WithEvents optO As System.Windows.Forms.RadioButton
    Friend WithEvents optM As System.Windows.Forms.RadioButton
    Friend WithEvents ImpRegsBtn As System.Windows.Forms.Button
    Public WithEvents VATRegDate As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
#End Region
End Class
