<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInvRpt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmInvRpt))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.AcceptBtn = New System.Windows.Forms.Button()
        Me.RejectBtn = New System.Windows.Forms.Button()
        Me.CopyURLBtn = New System.Windows.Forms.Button()
        Me.lvSucc = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.S_ExpToExcBtn = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.AcceptBtn)
        Me.GroupBox2.Controls.Add(Me.RejectBtn)
        Me.GroupBox2.Location = New System.Drawing.Point(687, 236)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(109, 79)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Test Support"
        '
        'AcceptBtn
        '
        Me.AcceptBtn.Location = New System.Drawing.Point(6, 19)
        Me.AcceptBtn.Name = "AcceptBtn"
        Me.AcceptBtn.Size = New System.Drawing.Size(97, 23)
        Me.AcceptBtn.TabIndex = 21
        Me.AcceptBtn.Text = "Accept Invitation"
        Me.AcceptBtn.UseVisualStyleBackColor = True
        '
        'RejectBtn
        '
        Me.RejectBtn.Location = New System.Drawing.Point(6, 48)
        Me.RejectBtn.Name = "RejectBtn"
        Me.RejectBtn.Size = New System.Drawing.Size(97, 23)
        Me.RejectBtn.TabIndex = 20
        Me.RejectBtn.Text = "Reject Invitation"
        Me.RejectBtn.UseVisualStyleBackColor = True
        '
        'CopyURLBtn
        '
        Me.CopyURLBtn.Location = New System.Drawing.Point(687, 41)
        Me.CopyURLBtn.Name = "CopyURLBtn"
        Me.CopyURLBtn.Size = New System.Drawing.Size(109, 23)
        Me.CopyURLBtn.TabIndex = 18
        Me.CopyURLBtn.Text = "Copy URL"
        Me.CopyURLBtn.UseVisualStyleBackColor = True
        '
        'lvSucc
        '
        Me.lvSucc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader3, Me.ColumnHeader8, Me.ColumnHeader9})
        Me.lvSucc.DataRangeCol = -1
        Me.lvSucc.FullRowSelect = True
        Me.lvSucc.GridLines = True
        Me.lvSucc.HideSelection = False
        Me.lvSucc.Location = New System.Drawing.Point(12, 12)
        Me.lvSucc.MultiSelect = False
        Me.lvSucc.Name = "lvSucc"
        Me.lvSucc.Size = New System.Drawing.Size(669, 332)
        Me.lvSucc.TabIndex = 3
        Me.lvSucc.UseCompatibleStateImageBehavior = False
        Me.lvSucc.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "VRN"
        Me.ColumnHeader1.Width = 64
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Company"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Created"
        Me.ColumnHeader4.Width = 70
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Service"
        Me.ColumnHeader6.Width = 61
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Status"
        Me.ColumnHeader7.Width = 59
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Updated"
        Me.ColumnHeader3.Width = 85
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Expires On"
        Me.ColumnHeader8.Width = 70
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Client Action URL"
        Me.ColumnHeader9.Width = 137
        '
        'S_ExpToExcBtn
        '
        Me.S_ExpToExcBtn.Location = New System.Drawing.Point(687, 12)
        Me.S_ExpToExcBtn.Name = "S_ExpToExcBtn"
        Me.S_ExpToExcBtn.Size = New System.Drawing.Size(109, 23)
        Me.S_ExpToExcBtn.TabIndex = 1
        Me.S_ExpToExcBtn.Text = "Export To Excel"
        Me.S_ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(687, 70)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(109, 23)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Cancel Invitation"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(687, 321)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(109, 23)
        Me.CloseBtn.TabIndex = 20
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'frmInvRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(808, 356)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.CopyURLBtn)
        Me.Controls.Add(Me.lvSucc)
        Me.Controls.Add(Me.S_ExpToExcBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmInvRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Invitations"
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents S_ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents lvSucc As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CopyURLBtn As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents AcceptBtn As System.Windows.Forms.Button
    Friend WithEvents RejectBtn As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
