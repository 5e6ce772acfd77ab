<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucFolderWDD
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ChangeBtn As System.Windows.Forms.Button
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ChangeBtn = New System.Windows.Forms.Button()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.ofdDlg = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboWS = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'ChangeBtn
        '
        Me.ChangeBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ChangeBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.ChangeBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ChangeBtn.Location = New System.Drawing.Point(570, 9)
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
        Me.txtFolder.Location = New System.Drawing.Point(10, 12)
        Me.txtFolder.MaxLength = 0
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.ReadOnly = True
        Me.txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFolder.Size = New System.Drawing.Size(543, 20)
        Me.txtFolder.TabIndex = 0
        Me.txtFolder.TabStop = False
        '
        'ofdDlg
        '
        Me.ofdDlg.FileName = "OpenFileDialog1"
        Me.ofdDlg.Filter = "Spreadsheet|*.xl*;*.xls;*.xla;*.xlt;*.xlm;*.xlc;*.xlw"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Worksheet"
        '
        'cboWS
        '
        Me.cboWS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboWS.FormattingEnabled = True
        Me.cboWS.Location = New System.Drawing.Point(110, 38)
        Me.cboWS.Name = "cboWS"
        Me.cboWS.Size = New System.Drawing.Size(236, 21)
        Me.cboWS.TabIndex = 3
        '
        'ucFolderWDD
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.cboWS)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.ChangeBtn)
        Me.Controls.Add(Me.txtFolder)
        Me.Name = "ucFolderWDD"
        Me.Size = New System.Drawing.Size(668, 72)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ofdDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Label1 As Label
    Friend WithEvents cboWS As ComboBox
End Class
