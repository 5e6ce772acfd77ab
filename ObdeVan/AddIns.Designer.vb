<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddIns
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lvAddIns = New System.Windows.Forms.ListView
        Me.colAddIn = New System.Windows.Forms.ColumnHeader
        Me.colStatus = New System.Windows.Forms.ColumnHeader
        Me.RunBtn = New System.Windows.Forms.Button
        Me.CodeBtn = New System.Windows.Forms.Button
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lvAddIns
        '
        Me.lvAddIns.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colAddIn, Me.colStatus})
        Me.lvAddIns.FullRowSelect = True
        Me.lvAddIns.HideSelection = False
        Me.lvAddIns.Location = New System.Drawing.Point(12, 12)
        Me.lvAddIns.MultiSelect = False
        Me.lvAddIns.Name = "lvAddIns"
        Me.lvAddIns.Size = New System.Drawing.Size(560, 150)
        Me.lvAddIns.TabIndex = 0
        Me.lvAddIns.View = System.Windows.Forms.View.Details
        '
        'colAddIn
        '
        Me.colAddIn.Text = "Add-In"
        Me.colAddIn.Width = 440
        '
        'colStatus
        '
        Me.colStatus.Text = "Status"
        Me.colStatus.Width = 100
        '
        'RunBtn
        '
        Me.RunBtn.Location = New System.Drawing.Point(12, 170)
        Me.RunBtn.Name = "RunBtn"
        Me.RunBtn.Size = New System.Drawing.Size(110, 23)
        Me.RunBtn.TabIndex = 1
        Me.RunBtn.Text = "Open Add-In"
        Me.RunBtn.UseVisualStyleBackColor = True
        '
        'CodeBtn
        '
        Me.CodeBtn.Location = New System.Drawing.Point(128, 170)
        Me.CodeBtn.Name = "CodeBtn"
        Me.CodeBtn.Size = New System.Drawing.Size(130, 23)
        Me.CodeBtn.TabIndex = 2
        Me.CodeBtn.Text = "Enter Add-In Code"
        Me.CodeBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(497, 170)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 3
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'AddIns
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(584, 205)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.CodeBtn)
        Me.Controls.Add(Me.RunBtn)
        Me.Controls.Add(Me.lvAddIns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddIns"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  Application Add-Ins"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvAddIns As System.Windows.Forms.ListView
    Friend WithEvents colAddIn As System.Windows.Forms.ColumnHeader
    Friend WithEvents colStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents RunBtn As System.Windows.Forms.Button
    Friend WithEvents CodeBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
