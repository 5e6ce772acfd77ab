<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.cbosenders = New System.Windows.Forms.ComboBox()
        Me.lvFailed = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvSucc = New HSDVATControls.SortedLV()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.cboVR = New System.Windows.Forms.ComboBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.CopyURLBtn = New System.Windows.Forms.Button()
        Me.RejectBtn = New System.Windows.Forms.Button()
        Me.AcceptBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(378, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(105, 27)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Set ARN"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(272, 16)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(100, 20)
        Me.TextBox1.TabIndex = 1
        '
        'cbosenders
        '
        Me.cbosenders.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbosenders.FormattingEnabled = True
        Me.cbosenders.Location = New System.Drawing.Point(145, 16)
        Me.cbosenders.Name = "cbosenders"
        Me.cbosenders.Size = New System.Drawing.Size(121, 21)
        Me.cbosenders.TabIndex = 2
        '
        'lvFailed
        '
        Me.lvFailed.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader5})
        Me.lvFailed.DataRangeCol = -1
        Me.lvFailed.FullRowSelect = True
        Me.lvFailed.GridLines = True
        Me.lvFailed.HideSelection = False
        Me.lvFailed.Location = New System.Drawing.Point(145, 75)
        Me.lvFailed.MultiSelect = False
        Me.lvFailed.Name = "lvFailed"
        Me.lvFailed.Size = New System.Drawing.Size(632, 121)
        Me.lvFailed.TabIndex = 3
        Me.lvFailed.UseCompatibleStateImageBehavior = False
        Me.lvFailed.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ARN"
        Me.ColumnHeader1.Width = 127
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "VAT Reg No"
        Me.ColumnHeader2.Width = 95
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Message"
        Me.ColumnHeader5.Width = 383
        '
        'lvSucc
        '
        Me.lvSucc.CheckBoxes = True
        Me.lvSucc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader3, Me.ColumnHeader8})
        Me.lvSucc.DataRangeCol = -1
        Me.lvSucc.FullRowSelect = True
        Me.lvSucc.GridLines = True
        Me.lvSucc.HideSelection = False
        Me.lvSucc.Location = New System.Drawing.Point(145, 202)
        Me.lvSucc.MultiSelect = False
        Me.lvSucc.Name = "lvSucc"
        Me.lvSucc.Size = New System.Drawing.Size(632, 140)
        Me.lvSucc.TabIndex = 4
        Me.lvSucc.UseCompatibleStateImageBehavior = False
        Me.lvSucc.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "ARN"
        Me.ColumnHeader4.Width = 178
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "VAT Reg No"
        Me.ColumnHeader6.Width = 83
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Period Start Date"
        Me.ColumnHeader7.Width = 93
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Period End Date"
        Me.ColumnHeader3.Width = 92
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Net VAT Due"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader8.Width = 91
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 45)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(115, 27)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "List Auth Request"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(12, 12)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(115, 27)
        Me.Button3.TabIndex = 6
        Me.Button3.Text = "Create Test Agent"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'cboVR
        '
        Me.cboVR.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVR.FormattingEnabled = True
        Me.cboVR.Location = New System.Drawing.Point(145, 49)
        Me.cboVR.Name = "cboVR"
        Me.cboVR.Size = New System.Drawing.Size(121, 21)
        Me.cboVR.TabIndex = 8
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(272, 49)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(100, 20)
        Me.TextBox2.TabIndex = 7
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(378, 45)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(105, 27)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Set Vat Reg Date"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(489, 45)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(105, 27)
        Me.Button5.TabIndex = 10
        Me.Button5.Text = "Set Business"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(600, 45)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(105, 27)
        Me.Button6.TabIndex = 11
        Me.Button6.Text = "Set Personal"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 78)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(115, 27)
        Me.Button7.TabIndex = 12
        Me.Button7.Text = "Request Auth"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(12, 111)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(115, 27)
        Me.Button8.TabIndex = 13
        Me.Button8.Text = "Get Invitation"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(12, 144)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(115, 27)
        Me.Button9.TabIndex = 14
        Me.Button9.Text = "Delete Invitation"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(12, 177)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(115, 27)
        Me.Button10.TabIndex = 15
        Me.Button10.Text = "Check Relationship"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.Location = New System.Drawing.Point(711, 49)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(47, 20)
        Me.TextBox3.TabIndex = 16
        '
        'CopyURLBtn
        '
        Me.CopyURLBtn.Location = New System.Drawing.Point(702, 348)
        Me.CopyURLBtn.Name = "CopyURLBtn"
        Me.CopyURLBtn.Size = New System.Drawing.Size(75, 23)
        Me.CopyURLBtn.TabIndex = 17
        Me.CopyURLBtn.Text = "Copy URL"
        Me.CopyURLBtn.UseVisualStyleBackColor = True
        '
        'RejectBtn
        '
        Me.RejectBtn.Location = New System.Drawing.Point(621, 348)
        Me.RejectBtn.Name = "RejectBtn"
        Me.RejectBtn.Size = New System.Drawing.Size(75, 23)
        Me.RejectBtn.TabIndex = 18
        Me.RejectBtn.Text = "Reject"
        Me.RejectBtn.UseVisualStyleBackColor = True
        '
        'AcceptBtn
        '
        Me.AcceptBtn.Location = New System.Drawing.Point(538, 348)
        Me.AcceptBtn.Name = "AcceptBtn"
        Me.AcceptBtn.Size = New System.Drawing.Size(75, 23)
        Me.AcceptBtn.TabIndex = 19
        Me.AcceptBtn.Text = "Accept"
        Me.AcceptBtn.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 386)
        Me.Controls.Add(Me.AcceptBtn)
        Me.Controls.Add(Me.RejectBtn)
        Me.Controls.Add(Me.CopyURLBtn)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.cboVR)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lvFailed)
        Me.Controls.Add(Me.lvSucc)
        Me.Controls.Add(Me.cbosenders)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents cbosenders As System.Windows.Forms.ComboBox
    Friend WithEvents lvFailed As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvSucc As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents cboVR As System.Windows.Forms.ComboBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents CopyURLBtn As System.Windows.Forms.Button
    Friend WithEvents RejectBtn As System.Windows.Forms.Button
    Friend WithEvents AcceptBtn As System.Windows.Forms.Button

End Class
