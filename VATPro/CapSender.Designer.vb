<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CapSender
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
Public WithEvents CancelBtn As System.Windows.Forms.Button
Public WithEvents OkBtn As System.Windows.Forms.Button
Public WithEvents Prog As System.Windows.Forms.ProgressBar
Public WithEvents cboSender As System.Windows.Forms.ComboBox
Public WithEvents Label2 As System.Windows.Forms.Label
'NOTE: The following procedure is required by the Windows Form Designer
'It can be modified using the Windows Form Designer.
'Do not modify it using the code editor.
<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CapSender))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.Prog = New System.Windows.Forms.ProgressBar()
        Me.cboSender = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CancelBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelBtn.Location = New System.Drawing.Point(304, 44)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelBtn.Size = New System.Drawing.Size(65, 25)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = False
        '
        'OkBtn
        '
        Me.OkBtn.BackColor = System.Drawing.SystemColors.Control
        Me.OkBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkBtn.Location = New System.Drawing.Point(224, 44)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkBtn.Size = New System.Drawing.Size(73, 25)
        Me.OkBtn.TabIndex = 2
        Me.OkBtn.Text = "Submit"
        Me.OkBtn.UseVisualStyleBackColor = False
        '
        'Prog
        '
        Me.Prog.Location = New System.Drawing.Point(8, 96)
        Me.Prog.Name = "Prog"
        Me.Prog.Size = New System.Drawing.Size(361, 17)
        Me.Prog.TabIndex = 4
        Me.Prog.Visible = False
        '
        'cboSender
        '
        Me.cboSender.BackColor = System.Drawing.SystemColors.Window
        Me.cboSender.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboSender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSender.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboSender.Location = New System.Drawing.Point(112, 12)
        Me.cboSender.Name = "cboSender"
        Me.cboSender.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboSender.Size = New System.Drawing.Size(257, 21)
        Me.cboSender.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(8, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(97, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Sender"
        '
        'CapSender
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(381, 85)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.Prog)
        Me.Controls.Add(Me.cboSender)
        Me.Controls.Add(Me.Label2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CapSender"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Returns Submission"
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
