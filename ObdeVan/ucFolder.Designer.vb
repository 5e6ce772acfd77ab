<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFolder
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Friend WithEvents ChangeBtn As System.Windows.Forms.Button
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChangeBtn = New System.Windows.Forms.Button()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ofdDlg = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChangeBtn
        '
        Me.ChangeBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeBtn.Location = New System.Drawing.Point(576, 27)
        Me.ChangeBtn.Name = "ChangeBtn"
        Me.ChangeBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChangeBtn.Size = New System.Drawing.Size(81, 25)
        Me.ChangeBtn.TabIndex = 1
        Me.ChangeBtn.Text = "Browse"
        Me.ChangeBtn.UseVisualStyleBackColor = False
        '
        'txtFolder
        '
        Me.txtFolder.AcceptsReturn = True
        Me.txtFolder.BackColor = System.Drawing.SystemColors.Control
        Me.txtFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFolder.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFolder.Location = New System.Drawing.Point(16, 30)
        Me.txtFolder.MaxLength = 0
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFolder.Size = New System.Drawing.Size(543, 20)
        Me.txtFolder.TabIndex = 0
        Me.txtFolder.TabStop = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.ChangeBtn)
        Me.GroupBox1.Controls.Add(Me.txtFolder)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(675, 70)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'ofdDlg
        '
        Me.ofdDlg.FileName = "OpenFileDialog1"
        Me.ofdDlg.Filter = "Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw"
        '
        'ucFolder
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "ucFolder"
        Me.Size = New System.Drawing.Size(678, 70)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ofdDlg As System.Windows.Forms.OpenFileDialog

End Class
