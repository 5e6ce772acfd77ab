<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class scrVATRets
    Inherits System.Windows.Forms.UserControl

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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.UcVatRegDets1 = New VATPro.ucVatRegDets()
        Me.ChangeVRBtn = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.fromDt = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.toDt = New System.Windows.Forms.TextBox()
        Me.chkUnsub = New System.Windows.Forms.CheckBox()
        Me.chkSubToday = New System.Windows.Forms.CheckBox()
        Me.chkDueMonth = New System.Windows.Forms.CheckBox()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.ListBtn = New System.Windows.Forms.Button()
        Me.NewRetBtn = New System.Windows.Forms.Button()
        Me.ViewRetBtn = New System.Windows.Forms.Button()
        Me.ImpRetBtn = New System.Windows.Forms.Button()
        Me.SubmitBtn = New System.Windows.Forms.Button()
        Me.lvVATRets = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UcVatRegDets1)
        Me.GroupBox1.Controls.Add(Me.ChangeVRBtn)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.chkUnsub)
        Me.GroupBox1.Controls.Add(Me.chkSubToday)
        Me.GroupBox1.Controls.Add(Me.chkDueMonth)
        Me.GroupBox1.Controls.Add(Me.ClearBtn)
        Me.GroupBox1.Controls.Add(Me.ListBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(734, 161)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.Text = " VAT Return filter options "
        '
        'UcVatRegDets1
        '
        Me.UcVatRegDets1.Location = New System.Drawing.Point(12, 23)
        Me.UcVatRegDets1.Name = "UcVatRegDets1"
        Me.UcVatRegDets1.Size = New System.Drawing.Size(351, 52)
        Me.UcVatRegDets1.TabIndex = 1
        '
        'ChangeVRBtn
        '
        Me.ChangeVRBtn.Location = New System.Drawing.Point(12, 75)
        Me.ChangeVRBtn.Name = "ChangeVRBtn"
        Me.ChangeVRBtn.Size = New System.Drawing.Size(103, 23)
        Me.ChangeVRBtn.TabIndex = 2
        Me.ChangeVRBtn.Text = "Change"
        Me.ChangeVRBtn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.fromDt)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.toDt)
        Me.GroupBox2.Location = New System.Drawing.Point(369, 17)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(258, 50)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.Text = " Return Due Date "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "From"
        '
        'fromDt
        '
        Me.fromDt.Location = New System.Drawing.Point(42, 23)
        Me.fromDt.MaxLength = 10
        Me.fromDt.Name = "fromDt"
        Me.fromDt.Size = New System.Drawing.Size(75, 20)
        Me.fromDt.TabIndex = 5
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(133, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "To"
        '
        'toDt
        '
        Me.toDt.Location = New System.Drawing.Point(159, 23)
        Me.toDt.MaxLength = 10
        Me.toDt.Name = "toDt"
        Me.toDt.Size = New System.Drawing.Size(75, 20)
        Me.toDt.TabIndex = 7
        '
        'chkUnsub
        '
        Me.chkUnsub.Location = New System.Drawing.Point(369, 75)
        Me.chkUnsub.AutoSize = True
        Me.chkUnsub.Name = "chkUnsub"
        Me.chkUnsub.Size = New System.Drawing.Size(160, 17)
        Me.chkUnsub.TabIndex = 8
        Me.chkUnsub.Text = "View Unsubmitted Only"
        Me.chkUnsub.UseVisualStyleBackColor = True
        '
        'chkSubToday
        '
        Me.chkSubToday.Location = New System.Drawing.Point(369, 100)
        Me.chkSubToday.AutoSize = True
        Me.chkSubToday.Name = "chkSubToday"
        Me.chkSubToday.Size = New System.Drawing.Size(160, 17)
        Me.chkSubToday.TabIndex = 9
        Me.chkSubToday.Text = "Submitted Today"
        Me.chkSubToday.UseVisualStyleBackColor = True
        '
        'chkDueMonth
        '
        Me.chkDueMonth.Location = New System.Drawing.Point(369, 125)
        Me.chkDueMonth.AutoSize = True
        Me.chkDueMonth.Name = "chkDueMonth"
        Me.chkDueMonth.Size = New System.Drawing.Size(160, 17)
        Me.chkDueMonth.TabIndex = 10
        Me.chkDueMonth.Text = "Due This Month"
        Me.chkDueMonth.UseVisualStyleBackColor = True
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(633, 17)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(95, 23)
        Me.ClearBtn.TabIndex = 11
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'ListBtn
        '
        Me.ListBtn.Location = New System.Drawing.Point(633, 45)
        Me.ListBtn.Name = "ListBtn"
        Me.ListBtn.Size = New System.Drawing.Size(95, 23)
        Me.ListBtn.TabIndex = 12
        Me.ListBtn.Text = "List Returns"
        Me.ListBtn.UseVisualStyleBackColor = True
        '
        'NewRetBtn
        '
        Me.NewRetBtn.Location = New System.Drawing.Point(639, 167)
        Me.NewRetBtn.Name = "NewRetBtn"
        Me.NewRetBtn.Size = New System.Drawing.Size(95, 34)
        Me.NewRetBtn.TabIndex = 13
        Me.NewRetBtn.Text = "New VAT Return"
        Me.NewRetBtn.UseVisualStyleBackColor = True
        '
        'ViewRetBtn
        '
        Me.ViewRetBtn.Location = New System.Drawing.Point(639, 207)
        Me.ViewRetBtn.Name = "ViewRetBtn"
        Me.ViewRetBtn.Size = New System.Drawing.Size(95, 34)
        Me.ViewRetBtn.TabIndex = 14
        Me.ViewRetBtn.Text = "View VAT Return"
        Me.ViewRetBtn.UseVisualStyleBackColor = True
        '
        'ImpRetBtn
        '
        Me.ImpRetBtn.Location = New System.Drawing.Point(639, 247)
        Me.ImpRetBtn.Name = "ImpRetBtn"
        Me.ImpRetBtn.Size = New System.Drawing.Size(95, 34)
        Me.ImpRetBtn.TabIndex = 15
        Me.ImpRetBtn.Text = "Import VAT Returns"
        Me.ImpRetBtn.UseVisualStyleBackColor = True
        '
        'SubmitBtn
        '
        Me.SubmitBtn.Location = New System.Drawing.Point(639, 287)
        Me.SubmitBtn.Name = "SubmitBtn"
        Me.SubmitBtn.Size = New System.Drawing.Size(95, 34)
        Me.SubmitBtn.TabIndex = 17
        Me.SubmitBtn.Text = "Submit VAT Returns"
        Me.SubmitBtn.UseVisualStyleBackColor = True
        '
        'lvVATRets
        '
        Me.lvVATRets.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lvVATRets.FullRowSelect = True
        Me.lvVATRets.HideSelection = False
        Me.lvVATRets.Location = New System.Drawing.Point(0, 167)
        Me.lvVATRets.MultiSelect = True
        Me.lvVATRets.Name = "lvVATRets"
        Me.lvVATRets.Size = New System.Drawing.Size(633, 390)
        Me.lvVATRets.TabIndex = 16
        Me.lvVATRets.UseCompatibleStateImageBehavior = False
        Me.lvVATRets.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "VAT Reg No"
        Me.ColumnHeader1.Width = 80
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Company Name"
        Me.ColumnHeader2.Width = 170
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Period End"
        Me.ColumnHeader3.Width = 80
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Due Date"
        Me.ColumnHeader4.Width = 80
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Amount Payable"
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Amount Repayable"
        Me.ColumnHeader6.Width = 100
        '
        'scrVATRets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(739, 563)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.NewRetBtn)
        Me.Controls.Add(Me.ViewRetBtn)
        Me.Controls.Add(Me.ImpRetBtn)
        Me.Controls.Add(Me.SubmitBtn)
        Me.Controls.Add(Me.lvVATRets)
        Me.Name = "scrVATRets"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UcVatRegDets1 As VATPro.ucVatRegDets
    Friend WithEvents ChangeVRBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents fromDt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents toDt As System.Windows.Forms.TextBox
    Friend WithEvents chkUnsub As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubToday As System.Windows.Forms.CheckBox
    Friend WithEvents chkDueMonth As System.Windows.Forms.CheckBox
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents ListBtn As System.Windows.Forms.Button
    Friend WithEvents NewRetBtn As System.Windows.Forms.Button
    Friend WithEvents ViewRetBtn As System.Windows.Forms.Button
    Friend WithEvents ImpRetBtn As System.Windows.Forms.Button
    Friend WithEvents SubmitBtn As System.Windows.Forms.Button
    Friend WithEvents lvVATRets As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
End Class
