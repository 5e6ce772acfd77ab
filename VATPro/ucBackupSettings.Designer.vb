<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBackupSettings
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.UcFolder1 = New VATPro.ucFolder()
        Me.SuspendLayout()
        '
        'UcFolder1
        '
        Me.UcFolder1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UcFolder1.Caption = "Backup Location"
        Me.UcFolder1.Folder = ""
        Me.UcFolder1.Location = New System.Drawing.Point(0, 0)
        Me.UcFolder1.Name = "UcFolder1"
        Me.UcFolder1.Size = New System.Drawing.Size(747, 67)
        Me.UcFolder1.TabIndex = 0
        '
        'ucBackupSettings
        '
        Me.AllowDrop = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.UcFolder1)
        Me.Name = "ucBackupSettings"
        Me.Size = New System.Drawing.Size(747, 67)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcFolder1 As ucFolder

End Class
