<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSetup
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
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetup))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.mdbSearch = New System.Windows.Forms.OpenFileDialog()
        Me.ProxySetBtn = New System.Windows.Forms.Button()
        Me.gbPR = New System.Windows.Forms.GroupBox()
        Me.OpenALocBtn = New System.Windows.Forms.Button()
        Me.openDLocBtn = New System.Windows.Forms.Button()
        Me.StdFlr = New System.Windows.Forms.TextBox()
        Me.SelectFileBtn = New System.Windows.Forms.Button()
        Me.txtAltLoc = New System.Windows.Forms.TextBox()
        Me.prAlt = New System.Windows.Forms.RadioButton()
        Me.prStd = New System.Windows.Forms.RadioButton()
        Me.SelectFile = New System.Windows.Forms.OpenFileDialog()
        Me.AdvancedSettingBtn = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.UcFolder1 = New VATPro.ucFolder()
        Me.UcBackupSettings1 = New VATPro.ucBackupSettings()
        Me.gbPR.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CloseBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseBtn.Location = New System.Drawing.Point(664, 300)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseBtn.Size = New System.Drawing.Size(81, 25)
        Me.CloseBtn.TabIndex = 5
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = False
        '
        'mdbSearch
        '
        Me.mdbSearch.FileName = "OpenFileDialog1"
        Me.mdbSearch.Filter = "Database Files |*.mdb"
        Me.mdbSearch.Title = "   Select Database"
        '
        'ProxySetBtn
        '
        Me.ProxySetBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ProxySetBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.ProxySetBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ProxySetBtn.Location = New System.Drawing.Point(352, 300)
        Me.ProxySetBtn.Name = "ProxySetBtn"
        Me.ProxySetBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ProxySetBtn.Size = New System.Drawing.Size(150, 25)
        Me.ProxySetBtn.TabIndex = 3
        Me.ProxySetBtn.Text = "Proxy Settings And Testing"
        Me.ProxySetBtn.UseVisualStyleBackColor = False
        '
        'gbPR
        '
        Me.gbPR.Controls.Add(Me.OpenALocBtn)
        Me.gbPR.Controls.Add(Me.openDLocBtn)
        Me.gbPR.Controls.Add(Me.StdFlr)
        Me.gbPR.Controls.Add(Me.SelectFileBtn)
        Me.gbPR.Controls.Add(Me.txtAltLoc)
        Me.gbPR.Controls.Add(Me.prAlt)
        Me.gbPR.Controls.Add(Me.prStd)
        Me.gbPR.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbPR.Location = New System.Drawing.Point(12, 12)
        Me.gbPR.Name = "gbPR"
        Me.gbPR.Size = New System.Drawing.Size(753, 110)
        Me.gbPR.TabIndex = 0
        Me.gbPR.TabStop = False
        Me.gbPR.Text = " Database Location "
        '
        'OpenALocBtn
        '
        Me.OpenALocBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OpenALocBtn.Location = New System.Drawing.Point(14, 66)
        Me.OpenALocBtn.Name = "OpenALocBtn"
        Me.OpenALocBtn.Size = New System.Drawing.Size(59, 25)
        Me.OpenALocBtn.TabIndex = 3
        Me.OpenALocBtn.Text = "Open"
        Me.OpenALocBtn.UseVisualStyleBackColor = False
        '
        'openDLocBtn
        '
        Me.openDLocBtn.BackColor = System.Drawing.SystemColors.Control
        Me.openDLocBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.openDLocBtn.Location = New System.Drawing.Point(14, 25)
        Me.openDLocBtn.Name = "openDLocBtn"
        Me.openDLocBtn.Size = New System.Drawing.Size(59, 25)
        Me.openDLocBtn.TabIndex = 0
        Me.openDLocBtn.Text = "Open"
        Me.openDLocBtn.UseVisualStyleBackColor = False
        '
        'StdFlr
        '
        Me.StdFlr.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.StdFlr.Location = New System.Drawing.Point(103, 28)
        Me.StdFlr.Name = "StdFlr"
        Me.StdFlr.ReadOnly = True
        Me.StdFlr.Size = New System.Drawing.Size(543, 20)
        Me.StdFlr.TabIndex = 2
        '
        'SelectFileBtn
        '
        Me.SelectFileBtn.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SelectFileBtn.Location = New System.Drawing.Point(652, 66)
        Me.SelectFileBtn.Name = "SelectFileBtn"
        Me.SelectFileBtn.Size = New System.Drawing.Size(81, 25)
        Me.SelectFileBtn.TabIndex = 6
        Me.SelectFileBtn.Text = "Change"
        Me.SelectFileBtn.UseVisualStyleBackColor = False
        '
        'txtAltLoc
        '
        Me.txtAltLoc.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txtAltLoc.Location = New System.Drawing.Point(103, 69)
        Me.txtAltLoc.Name = "txtAltLoc"
        Me.txtAltLoc.ReadOnly = True
        Me.txtAltLoc.Size = New System.Drawing.Size(543, 20)
        Me.txtAltLoc.TabIndex = 5
        '
        'prAlt
        '
        Me.prAlt.AutoSize = True
        Me.prAlt.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prAlt.Location = New System.Drawing.Point(83, 72)
        Me.prAlt.Name = "prAlt"
        Me.prAlt.Size = New System.Drawing.Size(14, 13)
        Me.prAlt.TabIndex = 4
        Me.prAlt.TabStop = True
        Me.prAlt.UseVisualStyleBackColor = True
        '
        'prStd
        '
        Me.prStd.AutoSize = True
        Me.prStd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.prStd.Location = New System.Drawing.Point(83, 31)
        Me.prStd.Name = "prStd"
        Me.prStd.Size = New System.Drawing.Size(14, 13)
        Me.prStd.TabIndex = 1
        Me.prStd.TabStop = True
        Me.prStd.UseVisualStyleBackColor = True
        '
        'SelectFile
        '
        Me.SelectFile.CheckFileExists = False
        Me.SelectFile.DefaultExt = "mdb"
        Me.SelectFile.FileName = "SelectFile"
        Me.SelectFile.Filter = "mdb File|*.mdb"
        Me.SelectFile.Title = "Select Payroll File"
        '
        'AdvancedSettingBtn
        '
        Me.AdvancedSettingBtn.BackColor = System.Drawing.SystemColors.Control
        Me.AdvancedSettingBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.AdvancedSettingBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.AdvancedSettingBtn.Location = New System.Drawing.Point(508, 300)
        Me.AdvancedSettingBtn.Name = "AdvancedSettingBtn"
        Me.AdvancedSettingBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AdvancedSettingBtn.Size = New System.Drawing.Size(150, 25)
        Me.AdvancedSettingBtn.TabIndex = 4
        Me.AdvancedSettingBtn.Text = "Advanced Settings"
        Me.AdvancedSettingBtn.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Location = New System.Drawing.Point(175, 300)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(171, 25)
        Me.Button1.TabIndex = 6
        Me.Button1.Text = "Import Processing Functions"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'UcFolder1
        '
        Me.UcFolder1.Caption = "Document Save Location"
        Me.UcFolder1.Folder = ""
        Me.UcFolder1.Location = New System.Drawing.Point(12, 128)
        Me.UcFolder1.Name = "UcFolder1"
        Me.UcFolder1.Size = New System.Drawing.Size(753, 74)
        Me.UcFolder1.TabIndex = 1
        '
        'UcBackupSettings1
        '
        Me.UcBackupSettings1.AllowDrop = True
        Me.UcBackupSettings1.AppDataPath = Nothing
        Me.UcBackupSettings1.Location = New System.Drawing.Point(12, 208)
        Me.UcBackupSettings1.Name = "UcBackupSettings1"
        Me.UcBackupSettings1.Size = New System.Drawing.Size(753, 74)
        Me.UcBackupSettings1.TabIndex = 2
        Me.UcBackupSettings1.UserSettings = Nothing
        '
        'frmSetup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(784, 348)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.AdvancedSettingBtn)
        Me.Controls.Add(Me.gbPR)
        Me.Controls.Add(Me.UcFolder1)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.UcBackupSettings1)
        Me.Controls.Add(Me.ProxySetBtn)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetup"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Pro Settings"
        Me.gbPR.ResumeLayout(False)
        Me.gbPR.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents UcFolder1 As ucFolder
    Friend WithEvents mdbSearch As System.Windows.Forms.OpenFileDialog
    Friend WithEvents UcBackupSettings1 As VATPro.ucBackupSettings
    Public WithEvents ProxySetBtn As System.Windows.Forms.Button
    Friend WithEvents gbPR As System.Windows.Forms.GroupBox
    Friend WithEvents OpenALocBtn As System.Windows.Forms.Button
    Friend WithEvents openDLocBtn As System.Windows.Forms.Button
    Friend WithEvents StdFlr As System.Windows.Forms.TextBox
    Friend WithEvents SelectFileBtn As System.Windows.Forms.Button
    Friend WithEvents txtAltLoc As System.Windows.Forms.TextBox
    Friend WithEvents prAlt As System.Windows.Forms.RadioButton
    Friend WithEvents prStd As System.Windows.Forms.RadioButton
    Friend WithEvents SelectFile As System.Windows.Forms.OpenFileDialog
    Public WithEvents AdvancedSettingBtn As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
#End Region
End Class
