<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditMp
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing Then
				If Not components Is Nothing Then
					components.Dispose()
				End If
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public WithEvents lstH As System.Windows.Forms.ListBox
	Public WithEvents lvPairings As System.Windows.Forms.ListView
	Public WithEvents _lvPairings_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvPairings_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEditMp))
		Me.lstH = New System.Windows.Forms.ListBox
		Me.lvPairings = New System.Windows.Forms.ListView
		Me._lvPairings_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
		Me._lvPairings_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
		Me.GroupBox1 = New System.Windows.Forms.GroupBox
		Me.Button1 = New System.Windows.Forms.Button
		Me.SetAsDefBtn = New System.Windows.Forms.Button
		Me.NewBtn = New System.Windows.Forms.Button
		Me.GroupBox2 = New System.Windows.Forms.GroupBox
		Me.CancelBtn = New System.Windows.Forms.Button
		Me.GroupBox3 = New System.Windows.Forms.GroupBox
		Me.SaveBtn = New System.Windows.Forms.Button
		Me.txtSS = New System.Windows.Forms.TextBox
		Me.txtSys = New System.Windows.Forms.TextBox
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.optVR = New System.Windows.Forms.RadioButton
		Me.optP = New System.Windows.Forms.RadioButton
		Me.optS = New System.Windows.Forms.RadioButton
		Me.GroupBox1.SuspendLayout()
		Me.GroupBox2.SuspendLayout()
		Me.GroupBox3.SuspendLayout()
		Me.SuspendLayout()
		'
		'lstH
		'
		Me.lstH.BackColor = System.Drawing.SystemColors.Window
		Me.lstH.Cursor = System.Windows.Forms.Cursors.Default
		Me.lstH.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lstH.Location = New System.Drawing.Point(9, 19)
		Me.lstH.Name = "lstH"
		Me.lstH.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lstH.Size = New System.Drawing.Size(230, 173)
		Me.lstH.TabIndex = 0
		'
		'lvPairings
		'
		Me.lvPairings.BackColor = System.Drawing.SystemColors.Window
		Me.lvPairings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvPairings_ColumnHeader_1, Me._lvPairings_ColumnHeader_2})
		Me.lvPairings.ForeColor = System.Drawing.SystemColors.WindowText
		Me.lvPairings.FullRowSelect = True
		Me.lvPairings.HideSelection = False
		Me.lvPairings.Location = New System.Drawing.Point(6, 19)
		Me.lvPairings.Name = "lvPairings"
		Me.lvPairings.Size = New System.Drawing.Size(439, 316)
		Me.lvPairings.TabIndex = 0
		Me.lvPairings.UseCompatibleStateImageBehavior = False
		Me.lvPairings.View = System.Windows.Forms.View.Details
		'
		'_lvPairings_ColumnHeader_1
		'
		Me._lvPairings_ColumnHeader_1.Text = "System"
		Me._lvPairings_ColumnHeader_1.Width = 201
		'
		'_lvPairings_ColumnHeader_2
		'
		Me._lvPairings_ColumnHeader_2.Text = "Spreadsheet"
		Me._lvPairings_ColumnHeader_2.Width = 208
		'
		'GroupBox1
		'
		Me.GroupBox1.Controls.Add(Me.Button1)
		Me.GroupBox1.Controls.Add(Me.SetAsDefBtn)
		Me.GroupBox1.Controls.Add(Me.NewBtn)
		Me.GroupBox1.Controls.Add(Me.lstH)
		Me.GroupBox1.Location = New System.Drawing.Point(12, 35)
		Me.GroupBox1.Name = "GroupBox1"
		Me.GroupBox1.Size = New System.Drawing.Size(248, 231)
		Me.GroupBox1.TabIndex = 3
		Me.GroupBox1.TabStop = False
		Me.GroupBox1.Text = "Profile"
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Location = New System.Drawing.Point(79, 200)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(64, 25)
		Me.Button1.TabIndex = 2
		Me.Button1.Text = "Delete"
		Me.Button1.UseVisualStyleBackColor = False
		'
		'SetAsDefBtn
		'
		Me.SetAsDefBtn.BackColor = System.Drawing.SystemColors.Control
		Me.SetAsDefBtn.Cursor = System.Windows.Forms.Cursors.Default
		Me.SetAsDefBtn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SetAsDefBtn.Location = New System.Drawing.Point(149, 200)
		Me.SetAsDefBtn.Name = "SetAsDefBtn"
		Me.SetAsDefBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SetAsDefBtn.Size = New System.Drawing.Size(90, 25)
		Me.SetAsDefBtn.TabIndex = 3
		Me.SetAsDefBtn.Text = "Set as default"
		Me.SetAsDefBtn.UseVisualStyleBackColor = False
		'
		'NewBtn
		'
		Me.NewBtn.BackColor = System.Drawing.SystemColors.Control
		Me.NewBtn.Cursor = System.Windows.Forms.Cursors.Default
		Me.NewBtn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.NewBtn.Location = New System.Drawing.Point(9, 200)
		Me.NewBtn.Name = "NewBtn"
		Me.NewBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NewBtn.Size = New System.Drawing.Size(64, 25)
		Me.NewBtn.TabIndex = 1
		Me.NewBtn.Text = "New"
		Me.NewBtn.UseVisualStyleBackColor = False
		'
		'GroupBox2
		'
		Me.GroupBox2.Controls.Add(Me.lvPairings)
		Me.GroupBox2.Location = New System.Drawing.Point(266, 35)
		Me.GroupBox2.Name = "GroupBox2"
		Me.GroupBox2.Size = New System.Drawing.Size(458, 348)
		Me.GroupBox2.TabIndex = 4
		Me.GroupBox2.TabStop = False
		Me.GroupBox2.Text = "Column Links"
		'
		'CancelBtn
		'
		Me.CancelBtn.BackColor = System.Drawing.SystemColors.Control
		Me.CancelBtn.Cursor = System.Windows.Forms.Cursors.Default
		Me.CancelBtn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.CancelBtn.Location = New System.Drawing.Point(659, 389)
		Me.CancelBtn.Name = "CancelBtn"
		Me.CancelBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CancelBtn.Size = New System.Drawing.Size(65, 25)
		Me.CancelBtn.TabIndex = 7
		Me.CancelBtn.Text = "Close"
		Me.CancelBtn.UseVisualStyleBackColor = False
		'
		'GroupBox3
		'
		Me.GroupBox3.Controls.Add(Me.SaveBtn)
		Me.GroupBox3.Controls.Add(Me.txtSS)
		Me.GroupBox3.Controls.Add(Me.txtSys)
		Me.GroupBox3.Controls.Add(Me.Label2)
		Me.GroupBox3.Controls.Add(Me.Label1)
		Me.GroupBox3.Location = New System.Drawing.Point(12, 272)
		Me.GroupBox3.Name = "GroupBox3"
		Me.GroupBox3.Size = New System.Drawing.Size(248, 111)
		Me.GroupBox3.TabIndex = 5
		Me.GroupBox3.TabStop = False
		Me.GroupBox3.Text = "Edit Mappings"
		'
		'SaveBtn
		'
		Me.SaveBtn.BackColor = System.Drawing.SystemColors.Control
		Me.SaveBtn.Cursor = System.Windows.Forms.Cursors.Default
		Me.SaveBtn.ForeColor = System.Drawing.SystemColors.ControlText
		Me.SaveBtn.Location = New System.Drawing.Point(166, 77)
		Me.SaveBtn.Name = "SaveBtn"
		Me.SaveBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.SaveBtn.Size = New System.Drawing.Size(73, 25)
		Me.SaveBtn.TabIndex = 4
		Me.SaveBtn.Text = "Save"
		Me.SaveBtn.UseVisualStyleBackColor = False
		'
		'txtSS
		'
		Me.txtSS.Location = New System.Drawing.Point(79, 51)
		Me.txtSS.Name = "txtSS"
		Me.txtSS.Size = New System.Drawing.Size(160, 20)
		Me.txtSS.TabIndex = 3
		'
		'txtSys
		'
		Me.txtSys.Location = New System.Drawing.Point(76, 19)
		Me.txtSys.Name = "txtSys"
		Me.txtSys.ReadOnly = True
		Me.txtSys.Size = New System.Drawing.Size(163, 20)
		Me.txtSys.TabIndex = 1
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.Location = New System.Drawing.Point(6, 54)
		Me.Label2.Name = "Label2"
		Me.Label2.Size = New System.Drawing.Size(67, 13)
		Me.Label2.TabIndex = 2
		Me.Label2.Text = "Spreadsheet"
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.Location = New System.Drawing.Point(6, 25)
		Me.Label1.Name = "Label1"
		Me.Label1.Size = New System.Drawing.Size(41, 13)
		Me.Label1.TabIndex = 0
		Me.Label1.Text = "System"
		'
		'optVR
		'
		Me.optVR.AutoSize = True
		Me.optVR.Checked = True
		Me.optVR.Location = New System.Drawing.Point(12, 12)
		Me.optVR.Name = "optVR"
		Me.optVR.Size = New System.Drawing.Size(86, 17)
		Me.optVR.TabIndex = 0
		Me.optVR.TabStop = True
		Me.optVR.Text = "VAT Returns"
		Me.optVR.UseVisualStyleBackColor = True
		'
		'optP
		'
		Me.optP.AutoSize = True
		Me.optP.Location = New System.Drawing.Point(120, 12)
		Me.optP.Name = "optP"
		Me.optP.Size = New System.Drawing.Size(75, 17)
		Me.optP.TabIndex = 1
		Me.optP.Text = "Purchases"
		Me.optP.UseVisualStyleBackColor = True
		'
		'optS
		'
		Me.optS.AutoSize = True
		Me.optS.Location = New System.Drawing.Point(232, 12)
		Me.optS.Name = "optS"
		Me.optS.Size = New System.Drawing.Size(51, 17)
		Me.optS.TabIndex = 2
		Me.optS.Text = "Sales"
		Me.optS.UseVisualStyleBackColor = True
		'
		'frmEditMp
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(737, 425)
		Me.Controls.Add(Me.optS)
		Me.Controls.Add(Me.GroupBox3)
		Me.Controls.Add(Me.optP)
		Me.Controls.Add(Me.optVR)
		Me.Controls.Add(Me.CancelBtn)
		Me.Controls.Add(Me.GroupBox2)
		Me.Controls.Add(Me.GroupBox1)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "frmEditMp"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "   Edit Column Mappings"
		Me.GroupBox1.ResumeLayout(False)
		Me.GroupBox2.ResumeLayout(False)
		Me.GroupBox3.ResumeLayout(False)
		Me.GroupBox3.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
	Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
	Public WithEvents CancelBtn As System.Windows.Forms.Button
	Public WithEvents SetAsDefBtn As System.Windows.Forms.Button
	Public WithEvents NewBtn As System.Windows.Forms.Button
	Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
	Public WithEvents SaveBtn As System.Windows.Forms.Button
	Friend WithEvents txtSS As System.Windows.Forms.TextBox
	Friend WithEvents txtSys As System.Windows.Forms.TextBox
	Friend WithEvents Label2 As System.Windows.Forms.Label
	Friend WithEvents Label1 As System.Windows.Forms.Label
	Friend WithEvents optVR As System.Windows.Forms.RadioButton
	Friend WithEvents optP As System.Windows.Forms.RadioButton
	Friend WithEvents optS As System.Windows.Forms.RadioButton
	Public WithEvents Button1 As System.Windows.Forms.Button
#End Region
End Class
