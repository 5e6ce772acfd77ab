<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmUpdatePDMsg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpdatePDMsg))
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkAppAll = New System.Windows.Forms.CheckBox
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.SkipBtn = New System.Windows.Forms.Button
        Me.IgnoreBtn = New System.Windows.Forms.Button
        Me.UpdateBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(573, 156)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Label1"
        '
        'chkAppAll
        '
        Me.chkAppAll.AutoSize = True
        Me.chkAppAll.Location = New System.Drawing.Point(15, 168)
        Me.chkAppAll.Name = "chkAppAll"
        Me.chkAppAll.Size = New System.Drawing.Size(245, 17)
        Me.chkAppAll.TabIndex = 1
        Me.chkAppAll.Text = "Perform this action for all conflicts on import file"
        Me.chkAppAll.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(12, 191)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(109, 36)
        Me.CancelBtn.TabIndex = 2
        Me.CancelBtn.Text = "Cancel Import of all records"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'SkipBtn
        '
        Me.SkipBtn.Location = New System.Drawing.Point(127, 191)
        Me.SkipBtn.Name = "SkipBtn"
        Me.SkipBtn.Size = New System.Drawing.Size(133, 36)
        Me.SkipBtn.TabIndex = 3
        Me.SkipBtn.Text = "Skip Import for this record only"
        Me.SkipBtn.UseVisualStyleBackColor = True
        '
        'IgnoreBtn
        '
        Me.IgnoreBtn.Location = New System.Drawing.Point(269, 191)
        Me.IgnoreBtn.Name = "IgnoreBtn"
        Me.IgnoreBtn.Size = New System.Drawing.Size(150, 36)
        Me.IgnoreBtn.TabIndex = 4
        Me.IgnoreBtn.Text = "Ignore message and create duplicate record"
        Me.IgnoreBtn.UseVisualStyleBackColor = True
        '
        'UpdateBtn
        '
        Me.UpdateBtn.Location = New System.Drawing.Point(425, 191)
        Me.UpdateBtn.Name = "UpdateBtn"
        Me.UpdateBtn.Size = New System.Drawing.Size(160, 36)
        Me.UpdateBtn.TabIndex = 5
        Me.UpdateBtn.Text = "Update existing record with paid date from import file"
        Me.UpdateBtn.UseVisualStyleBackColor = True
        '
        'frmUpdatePDMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(599, 237)
        Me.Controls.Add(Me.UpdateBtn)
        Me.Controls.Add(Me.IgnoreBtn)
        Me.Controls.Add(Me.SkipBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.chkAppAll)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpdatePDMsg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Previously Imported"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkAppAll As System.Windows.Forms.CheckBox
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents SkipBtn As System.Windows.Forms.Button
    Friend WithEvents IgnoreBtn As System.Windows.Forms.Button
    Friend WithEvents UpdateBtn As System.Windows.Forms.Button
End Class
