<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCapMap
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCapMap))
        Me.yesBtn = New System.Windows.Forms.Button()
        Me.NoBtn = New System.Windows.Forms.Button()
        Me.chkDef = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProfileName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'yesBtn
        '
        Me.yesBtn.Location = New System.Drawing.Point(172, 94)
        Me.yesBtn.Name = "yesBtn"
        Me.yesBtn.Size = New System.Drawing.Size(75, 23)
        Me.yesBtn.TabIndex = 4
        Me.yesBtn.Text = "Yes"
        Me.yesBtn.UseVisualStyleBackColor = True
        '
        'NoBtn
        '
        Me.NoBtn.Location = New System.Drawing.Point(253, 94)
        Me.NoBtn.Name = "NoBtn"
        Me.NoBtn.Size = New System.Drawing.Size(75, 23)
        Me.NoBtn.TabIndex = 5
        Me.NoBtn.Text = "No"
        Me.NoBtn.UseVisualStyleBackColor = True
        '
        'chkDef
        '
        Me.chkDef.AutoSize = True
        Me.chkDef.Location = New System.Drawing.Point(97, 63)
        Me.chkDef.Name = "chkDef"
        Me.chkDef.Size = New System.Drawing.Size(94, 17)
        Me.chkDef.TabIndex = 3
        Me.chkDef.Text = "Use as default"
        Me.chkDef.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(397, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Changes have been made to the mappings, do you wish to save these changes?"
        '
        'ProfileName
        '
        Me.ProfileName.Location = New System.Drawing.Point(97, 37)
        Me.ProfileName.Name = "ProfileName"
        Me.ProfileName.Size = New System.Drawing.Size(312, 20)
        Me.ProfileName.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 40)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(67, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Profile Name"
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(334, 94)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 6
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'frmCapMap
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(420, 132)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ProfileName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkDef)
        Me.Controls.Add(Me.NoBtn)
        Me.Controls.Add(Me.yesBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCapMap"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Save Column Links"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents yesBtn As Button
    Friend WithEvents NoBtn As Button
    Friend WithEvents chkDef As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents ProfileName As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents CancelBtn As Button
End Class
