<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPaytRpt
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPaytRpt))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.F_ExpToCSVBtn = New System.Windows.Forms.Button()
        Me.F_ExpToExcBtn = New System.Windows.Forms.Button()
        Me.lvFailed = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.S_ExpToCSVBtn = New System.Windows.Forms.Button()
        Me.lvSucc = New HSDVATControls.SortedLV()
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.S_ExpToExcBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CloseBtn)
        Me.GroupBox1.Controls.Add(Me.F_ExpToCSVBtn)
        Me.GroupBox1.Controls.Add(Me.F_ExpToExcBtn)
        Me.GroupBox1.Controls.Add(Me.lvFailed)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 225)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(726, 207)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Exceptions  "
        '
        'F_ExpToCSVBtn
        '
        Me.F_ExpToCSVBtn.Location = New System.Drawing.Point(625, 59)
        Me.F_ExpToCSVBtn.Name = "F_ExpToCSVBtn"
        Me.F_ExpToCSVBtn.Size = New System.Drawing.Size(95, 34)
        Me.F_ExpToCSVBtn.TabIndex = 2
        Me.F_ExpToCSVBtn.Text = "Export To CSV"
        Me.F_ExpToCSVBtn.UseVisualStyleBackColor = True
        '
        'F_ExpToExcBtn
        '
        Me.F_ExpToExcBtn.Location = New System.Drawing.Point(625, 19)
        Me.F_ExpToExcBtn.Name = "F_ExpToExcBtn"
        Me.F_ExpToExcBtn.Size = New System.Drawing.Size(95, 34)
        Me.F_ExpToExcBtn.TabIndex = 1
        Me.F_ExpToExcBtn.Text = "Export To Excel"
        Me.F_ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'lvFailed
        '
        Me.lvFailed.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader5})
        Me.lvFailed.DataRangeCol = -1
        Me.lvFailed.FullRowSelect = True
        Me.lvFailed.GridLines = True
        Me.lvFailed.HideSelection = False
        Me.lvFailed.Location = New System.Drawing.Point(6, 19)
        Me.lvFailed.MultiSelect = False
        Me.lvFailed.Name = "lvFailed"
        Me.lvFailed.Size = New System.Drawing.Size(613, 182)
        Me.lvFailed.TabIndex = 0
        Me.lvFailed.UseCompatibleStateImageBehavior = False
        Me.lvFailed.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Company Name"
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.S_ExpToCSVBtn)
        Me.GroupBox2.Controls.Add(Me.lvSucc)
        Me.GroupBox2.Controls.Add(Me.S_ExpToExcBtn)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(726, 207)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Payments "
        '
        'S_ExpToCSVBtn
        '
        Me.S_ExpToCSVBtn.Location = New System.Drawing.Point(625, 59)
        Me.S_ExpToCSVBtn.Name = "S_ExpToCSVBtn"
        Me.S_ExpToCSVBtn.Size = New System.Drawing.Size(95, 34)
        Me.S_ExpToCSVBtn.TabIndex = 2
        Me.S_ExpToCSVBtn.Text = "Export To CSV"
        Me.S_ExpToCSVBtn.UseVisualStyleBackColor = True
        '
        'lvSucc
        '
        Me.lvSucc.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader4, Me.ColumnHeader6, Me.ColumnHeader7, Me.ColumnHeader3})
        Me.lvSucc.DataRangeCol = -1
        Me.lvSucc.FullRowSelect = True
        Me.lvSucc.GridLines = True
        Me.lvSucc.HideSelection = False
        Me.lvSucc.Location = New System.Drawing.Point(6, 19)
        Me.lvSucc.MultiSelect = False
        Me.lvSucc.Name = "lvSucc"
        Me.lvSucc.Size = New System.Drawing.Size(613, 182)
        Me.lvSucc.TabIndex = 0
        Me.lvSucc.UseCompatibleStateImageBehavior = False
        Me.lvSucc.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Company Name"
        Me.ColumnHeader4.Width = 194
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "VAT Reg No"
        Me.ColumnHeader6.Width = 102
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Payment Amount"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 122
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Date Received"
        Me.ColumnHeader3.Width = 107
        '
        'S_ExpToExcBtn
        '
        Me.S_ExpToExcBtn.Location = New System.Drawing.Point(625, 19)
        Me.S_ExpToExcBtn.Name = "S_ExpToExcBtn"
        Me.S_ExpToExcBtn.Size = New System.Drawing.Size(95, 34)
        Me.S_ExpToExcBtn.TabIndex = 1
        Me.S_ExpToExcBtn.Text = "Export To Excel"
        Me.S_ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(625, 176)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(95, 25)
        Me.CloseBtn.TabIndex = 4
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'frmPaytRpt
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(756, 448)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPaytRpt"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Payments"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents lvFailed As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvSucc As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents F_ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents S_ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents F_ExpToCSVBtn As System.Windows.Forms.Button
    Friend WithEvents S_ExpToCSVBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
