<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUnLic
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
	Public CDGSave As System.Windows.Forms.SaveFileDialog
	Public WithEvents SaveRevFileBtn As System.Windows.Forms.Button
	Public WithEvents CloseBtn As System.Windows.Forms.Button
	Public WithEvents txtRvk As System.Windows.Forms.TextBox
	Public WithEvents txtPinNo As System.Windows.Forms.TextBox
	Public WithEvents txtLicNo As System.Windows.Forms.TextBox
	Public WithEvents txtSerNo As System.Windows.Forms.TextBox
	Public WithEvents OnlineBtn As System.Windows.Forms.Button
	Public WithEvents GenBtn As System.Windows.Forms.Button
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUnLic))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CDGSave = New System.Windows.Forms.SaveFileDialog()
        Me.SaveRevFileBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.txtRvk = New System.Windows.Forms.TextBox()
        Me.txtPinNo = New System.Windows.Forms.TextBox()
        Me.txtLicNo = New System.Windows.Forms.TextBox()
        Me.txtSerNo = New System.Windows.Forms.TextBox()
        Me.OnlineBtn = New System.Windows.Forms.Button()
        Me.GenBtn = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SaveRevFileBtn
        '
        Me.SaveRevFileBtn.BackColor = System.Drawing.SystemColors.Control
        Me.SaveRevFileBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.SaveRevFileBtn.Enabled = False
        Me.SaveRevFileBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SaveRevFileBtn.Location = New System.Drawing.Point(235, 104)
        Me.SaveRevFileBtn.Name = "SaveRevFileBtn"
        Me.SaveRevFileBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaveRevFileBtn.Size = New System.Drawing.Size(185, 25)
        Me.SaveRevFileBtn.TabIndex = 12
        Me.SaveRevFileBtn.Text = "Save Revocation Code"
        Me.SaveRevFileBtn.UseVisualStyleBackColor = False
        '
        'CloseBtn
        '
        Me.CloseBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CloseBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseBtn.Location = New System.Drawing.Point(246, 361)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseBtn.Size = New System.Drawing.Size(185, 25)
        Me.CloseBtn.TabIndex = 11
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = False
        '
        'txtRvk
        '
        Me.txtRvk.AcceptsReturn = True
        Me.txtRvk.BackColor = System.Drawing.SystemColors.Control
        Me.txtRvk.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRvk.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRvk.Location = New System.Drawing.Point(127, 78)
        Me.txtRvk.MaxLength = 0
        Me.txtRvk.Name = "txtRvk"
        Me.txtRvk.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRvk.Size = New System.Drawing.Size(293, 20)
        Me.txtRvk.TabIndex = 9
        '
        'txtPinNo
        '
        Me.txtPinNo.AcceptsReturn = True
        Me.txtPinNo.BackColor = System.Drawing.SystemColors.Control
        Me.txtPinNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPinNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPinNo.Location = New System.Drawing.Point(103, 53)
        Me.txtPinNo.MaxLength = 0
        Me.txtPinNo.Name = "txtPinNo"
        Me.txtPinNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtPinNo.Size = New System.Drawing.Size(73, 20)
        Me.txtPinNo.TabIndex = 5
        '
        'txtLicNo
        '
        Me.txtLicNo.AcceptsReturn = True
        Me.txtLicNo.BackColor = System.Drawing.SystemColors.Control
        Me.txtLicNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtLicNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtLicNo.Location = New System.Drawing.Point(103, 30)
        Me.txtLicNo.MaxLength = 0
        Me.txtLicNo.Name = "txtLicNo"
        Me.txtLicNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLicNo.Size = New System.Drawing.Size(334, 20)
        Me.txtLicNo.TabIndex = 4
        '
        'txtSerNo
        '
        Me.txtSerNo.AcceptsReturn = True
        Me.txtSerNo.BackColor = System.Drawing.SystemColors.Control
        Me.txtSerNo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSerNo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSerNo.Location = New System.Drawing.Point(103, 8)
        Me.txtSerNo.MaxLength = 0
        Me.txtSerNo.Name = "txtSerNo"
        Me.txtSerNo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtSerNo.Size = New System.Drawing.Size(334, 20)
        Me.txtSerNo.TabIndex = 3
        '
        'OnlineBtn
        '
        Me.OnlineBtn.BackColor = System.Drawing.SystemColors.Control
        Me.OnlineBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OnlineBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OnlineBtn.Location = New System.Drawing.Point(235, 25)
        Me.OnlineBtn.Name = "OnlineBtn"
        Me.OnlineBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OnlineBtn.Size = New System.Drawing.Size(185, 25)
        Me.OnlineBtn.TabIndex = 2
        Me.OnlineBtn.Text = "Revoke License Online"
        Me.OnlineBtn.UseVisualStyleBackColor = False
        '
        'GenBtn
        '
        Me.GenBtn.BackColor = System.Drawing.SystemColors.Control
        Me.GenBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.GenBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GenBtn.Location = New System.Drawing.Point(235, 28)
        Me.GenBtn.Name = "GenBtn"
        Me.GenBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GenBtn.Size = New System.Drawing.Size(185, 25)
        Me.GenBtn.TabIndex = 1
        Me.GenBtn.Text = "Generate Revocation Code"
        Me.GenBtn.UseVisualStyleBackColor = False
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.Blue
        Me.Label6.Location = New System.Drawing.Point(3, 62)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(417, 35)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Process"
        Me.Label6.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(3, 81)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(90, 13)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Revocation Code"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(8, 56)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(89, 17)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "PIN No"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(8, 32)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(89, 17)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "License Number "
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 8)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(89, 17)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Serial Number "
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.OnlineBtn)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Location = New System.Drawing.Point(11, 82)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(426, 108)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Option 1 - Online Licensing"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(206, 37)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Use this option if your PC is connected to the internet"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.GenBtn)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.SaveRevFileBtn)
        Me.GroupBox2.Controls.Add(Me.txtRvk)
        Me.GroupBox2.Location = New System.Drawing.Point(11, 196)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(426, 160)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Option 2 - Revoke License via email"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(3, 104)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(206, 51)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Please email the revocation code to licensing@software-vendor.example to complete " &
    "the process."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(3, 28)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(206, 47)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Use this option if you are unable to connect to the online licensing server"
        '
        'frmUnLic
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(449, 398)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.txtPinNo)
        Me.Controls.Add(Me.txtLicNo)
        Me.Controls.Add(Me.txtSerNo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUnLic"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Revoke License"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
#End Region
End Class
