<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class scrSales
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.findInvDesc = New System.Windows.Forms.TextBox()
        Me.findInvNo = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.ListBtn = New System.Windows.Forms.Button()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.chkUnsub = New System.Windows.Forms.CheckBox()
        Me.AddSalesBtn = New System.Windows.Forms.Button()
        Me.ViewSalesBtn = New System.Windows.Forms.Button()
        Me.ImpSalesBtn = New System.Windows.Forms.Button()
        Me.ExpToExcBtn = New System.Windows.Forms.Button()
        Me.lvSales = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UcVatRegDets1)
        Me.GroupBox1.Controls.Add(Me.ChangeVRBtn)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.findInvDesc)
        Me.GroupBox1.Controls.Add(Me.findInvNo)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.ListBtn)
        Me.GroupBox1.Controls.Add(Me.ClearBtn)
        Me.GroupBox1.Controls.Add(Me.chkUnsub)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(734, 161)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Sales filter options "
        '
        'UcVatRegDets1
        '
        Me.UcVatRegDets1.CompName = "[Company Name]"
        Me.UcVatRegDets1.Location = New System.Drawing.Point(12, 23)
        Me.UcVatRegDets1.Name = "UcVatRegDets1"
        Me.UcVatRegDets1.Sep = 90
        Me.UcVatRegDets1.Size = New System.Drawing.Size(351, 52)
        Me.UcVatRegDets1.TabIndex = 17
        Me.UcVatRegDets1.VRN = "[VRN]"
        '
        'ChangeVRBtn
        '
        Me.ChangeVRBtn.Location = New System.Drawing.Point(12, 75)
        Me.ChangeVRBtn.Name = "ChangeVRBtn"
        Me.ChangeVRBtn.Size = New System.Drawing.Size(103, 23)
        Me.ChangeVRBtn.TabIndex = 3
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
        Me.GroupBox2.TabIndex = 16
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " VAT Accounting Date "
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(30, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "From"
        '
        'fromDt
        '
        Me.fromDt.Location = New System.Drawing.Point(42, 23)
        Me.fromDt.Name = "fromDt"
        Me.fromDt.Size = New System.Drawing.Size(75, 20)
        Me.fromDt.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(133, 26)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(20, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "To"
        '
        'toDt
        '
        Me.toDt.Location = New System.Drawing.Point(159, 23)
        Me.toDt.Name = "toDt"
        Me.toDt.Size = New System.Drawing.Size(75, 20)
        Me.toDt.TabIndex = 8
        '
        'findInvDesc
        '
        Me.findInvDesc.Location = New System.Drawing.Point(495, 103)
        Me.findInvDesc.Name = "findInvDesc"
        Me.findInvDesc.Size = New System.Drawing.Size(132, 20)
        Me.findInvDesc.TabIndex = 15
        '
        'findInvNo
        '
        Me.findInvNo.Location = New System.Drawing.Point(495, 75)
        Me.findInvNo.Name = "findInvNo"
        Me.findInvNo.Size = New System.Drawing.Size(132, 20)
        Me.findInvNo.TabIndex = 13
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(366, 106)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(98, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Invoice Description"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(366, 78)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Invoice Number"
        '
        'ListBtn
        '
        Me.ListBtn.Location = New System.Drawing.Point(633, 45)
        Me.ListBtn.Name = "ListBtn"
        Me.ListBtn.Size = New System.Drawing.Size(95, 23)
        Me.ListBtn.TabIndex = 11
        Me.ListBtn.Text = "List Sales"
        Me.ListBtn.UseVisualStyleBackColor = True
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(633, 17)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(95, 23)
        Me.ClearBtn.TabIndex = 10
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'chkUnsub
        '
        Me.chkUnsub.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkUnsub.Location = New System.Drawing.Point(366, 129)
        Me.chkUnsub.Name = "chkUnsub"
        Me.chkUnsub.Size = New System.Drawing.Size(143, 24)
        Me.chkUnsub.TabIndex = 9
        Me.chkUnsub.Text = "View Unsubmitted Only"
        Me.chkUnsub.UseVisualStyleBackColor = True
        '
        'AddSalesBtn
        '
        Me.AddSalesBtn.Location = New System.Drawing.Point(639, 167)
        Me.AddSalesBtn.Name = "AddSalesBtn"
        Me.AddSalesBtn.Size = New System.Drawing.Size(95, 34)
        Me.AddSalesBtn.TabIndex = 2
        Me.AddSalesBtn.Text = "Add Sales Record"
        Me.AddSalesBtn.UseVisualStyleBackColor = True
        '
        'ViewSalesBtn
        '
        Me.ViewSalesBtn.Location = New System.Drawing.Point(639, 207)
        Me.ViewSalesBtn.Name = "ViewSalesBtn"
        Me.ViewSalesBtn.Size = New System.Drawing.Size(95, 34)
        Me.ViewSalesBtn.TabIndex = 3
        Me.ViewSalesBtn.Text = "View Sales Record"
        Me.ViewSalesBtn.UseVisualStyleBackColor = True
        '
        'ImpSalesBtn
        '
        Me.ImpSalesBtn.Location = New System.Drawing.Point(639, 247)
        Me.ImpSalesBtn.Name = "ImpSalesBtn"
        Me.ImpSalesBtn.Size = New System.Drawing.Size(95, 34)
        Me.ImpSalesBtn.TabIndex = 4
        Me.ImpSalesBtn.Text = "Import Sales"
        Me.ImpSalesBtn.UseVisualStyleBackColor = True
        '
        'ExpToExcBtn
        '
        Me.ExpToExcBtn.Location = New System.Drawing.Point(639, 523)
        Me.ExpToExcBtn.Name = "ExpToExcBtn"
        Me.ExpToExcBtn.Size = New System.Drawing.Size(95, 34)
        Me.ExpToExcBtn.TabIndex = 5
        Me.ExpToExcBtn.Text = "Export To Excel"
        Me.ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'lvSales
        '
        Me.lvSales.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader9, Me.ColumnHeader8, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvSales.DataRangeCol = -1
        Me.lvSales.FullRowSelect = True
        Me.lvSales.GridLines = True
        Me.lvSales.HideSelection = False
        Me.lvSales.Location = New System.Drawing.Point(0, 167)
        Me.lvSales.MultiSelect = False
        Me.lvSales.Name = "lvSales"
        Me.lvSales.Size = New System.Drawing.Size(633, 390)
        Me.lvSales.TabIndex = 1
        Me.lvSales.UseCompatibleStateImageBehavior = False
        Me.lvSales.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Company Name"
        Me.ColumnHeader1.Width = 89
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "VAT Reg No"
        Me.ColumnHeader2.Width = 79
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Invoice Number"
        Me.ColumnHeader8.Width = 91
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Payment Date"
        Me.ColumnHeader3.Width = 71
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Description"
        Me.ColumnHeader4.Width = 111
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Net Amount"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 71
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "VAT Amount"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 74
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Gross Amount"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 84
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Invoice Date"
        Me.ColumnHeader9.Width = 71
        '
        'scrSales
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.lvSales)
        Me.Controls.Add(Me.ExpToExcBtn)
        Me.Controls.Add(Me.ImpSalesBtn)
        Me.Controls.Add(Me.ViewSalesBtn)
        Me.Controls.Add(Me.AddSalesBtn)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "scrSales"
        Me.Size = New System.Drawing.Size(739, 563)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ListBtn As System.Windows.Forms.Button
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents chkUnsub As System.Windows.Forms.CheckBox
    Friend WithEvents toDt As System.Windows.Forms.TextBox
    Friend WithEvents fromDt As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents AddSalesBtn As System.Windows.Forms.Button
    Friend WithEvents ViewSalesBtn As System.Windows.Forms.Button
    Friend WithEvents ImpSalesBtn As System.Windows.Forms.Button
    Friend WithEvents ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents lvSales As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents findInvDesc As System.Windows.Forms.TextBox
    Friend WithEvents findInvNo As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ChangeVRBtn As System.Windows.Forms.Button
    Friend WithEvents UcVatRegDets1 As VATPro.ucVatRegDets

End Class
