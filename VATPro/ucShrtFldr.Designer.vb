<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucShrtFldr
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
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents ChangeBtn As System.Windows.Forms.Button
    Friend WithEvents txtFolder As System.Windows.Forms.TextBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It may be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        ChangeBtn = New System.Windows.Forms.Button
        txtFolder = New System.Windows.Forms.TextBox
        OpenFolderBtn = New System.Windows.Forms.Button
        SuspendLayout()
        '
        'ChangeBtn
        '
        ChangeBtn.BackColor = System.Drawing.SystemColors.Control
        ChangeBtn.Cursor = System.Windows.Forms.Cursors.Default
        ChangeBtn.ForeColor = System.Drawing.SystemColors.ControlText
        ChangeBtn.Location = New System.Drawing.Point(147, 26)
        ChangeBtn.Name = "ChangeBtn"
        ChangeBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        ChangeBtn.Size = New System.Drawing.Size(81, 25)
        ChangeBtn.TabIndex = 1
        ChangeBtn.Text = "Change"
        ChangeBtn.UseVisualStyleBackColor = False
        '
        'txtFolder
        '
        txtFolder.AcceptsReturn = True
        txtFolder.BackColor = System.Drawing.SystemColors.Control
        txtFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        txtFolder.ForeColor = System.Drawing.SystemColors.WindowText
        txtFolder.Location = New System.Drawing.Point(0, 0)
        txtFolder.MaxLength = 0
        txtFolder.Name = "txtFolder"
        txtFolder.ReadOnly = True
        txtFolder.RightToLeft = System.Windows.Forms.RightToLeft.No
        txtFolder.Size = New System.Drawing.Size(352, 20)
        txtFolder.TabIndex = 0
        txtFolder.TabStop = False
        '
        'OpenFolderBtn
        '
        OpenFolderBtn.BackColor = System.Drawing.SystemColors.Control
        OpenFolderBtn.Cursor = System.Windows.Forms.Cursors.Default
        OpenFolderBtn.ForeColor = System.Drawing.SystemColors.ControlText
        OpenFolderBtn.Location = New System.Drawing.Point(271, 26)
        OpenFolderBtn.Name = "OpenFolderBtn"
        OpenFolderBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        OpenFolderBtn.Size = New System.Drawing.Size(81, 25)
        OpenFolderBtn.TabIndex = 2
        OpenFolderBtn.Text = "Open"
        OpenFolderBtn.UseVisualStyleBackColor = False
        '
        'ucShrtFldr
        '
        Me.AccessibleRole = System.Windows.Forms.AccessibleRole.None
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(OpenFolderBtn)
        Me.Controls.Add(ChangeBtn)
        Me.Controls.Add(txtFolder)
        Name = "ucShrtFldr"
        Size = New System.Drawing.Size(352, 54)
        ResumeLayout(False)
        PerformLayout()

    End Sub
    Friend WithEvents OpenFolderBtn As System.Windows.Forms.Button

End Class
