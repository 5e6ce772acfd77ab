<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class subHistory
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(subHistory))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.optStatFail = New System.Windows.Forms.RadioButton
        Me.optStatSuc = New System.Windows.Forms.RadioButton
        Me.optStatAll = New System.Windows.Forms.RadioButton
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.txtDateAfter = New System.Windows.Forms.TextBox
        Me.txtDateBefore = New System.Windows.Forms.TextBox
        Me.optDateAfter = New System.Windows.Forms.RadioButton
        Me.optDateBefore = New System.Windows.Forms.RadioButton
        Me.optDateAll = New System.Windows.Forms.RadioButton
        Me.GroupBox3 = New System.Windows.Forms.GroupBox
        Me.txtLimit = New System.Windows.Forms.TextBox
        Me.chkExcTest = New System.Windows.Forms.CheckBox
        Me.chkLmt = New System.Windows.Forms.CheckBox
        Me.cboSender = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.lvHist = New HSDVATControls.SortedLV
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.CloseBtn = New System.Windows.Forms.Button
        Me.ChangeVRBtn = New System.Windows.Forms.Button
        Me.ViewRespBtn = New System.Windows.Forms.Button
        Me.ViewRetBtn = New System.Windows.Forms.Button
        Me.ExpToExcBtn = New System.Windows.Forms.Button
        Me.PrintToPdfBtn = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.UcVatRegDets1 = New VATPro.ucVatRegDets
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optStatFail)
        Me.GroupBox1.Controls.Add(Me.optStatSuc)
        Me.GroupBox1.Controls.Add(Me.optStatAll)
        Me.GroupBox1.Location = New System.Drawing.Point(21, 88)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(223, 100)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Filter View By Status "
        '
        'optStatFail
        '
        Me.optStatFail.AutoSize = True
        Me.optStatFail.Location = New System.Drawing.Point(16, 70)
        Me.optStatFail.Name = "optStatFail"
        Me.optStatFail.Size = New System.Drawing.Size(53, 17)
        Me.optStatFail.TabIndex = 2
        Me.optStatFail.Text = "Failed"
        Me.optStatFail.UseVisualStyleBackColor = True
        '
        'optStatSuc
        '
        Me.optStatSuc.AutoSize = True
        Me.optStatSuc.Location = New System.Drawing.Point(16, 47)
        Me.optStatSuc.Name = "optStatSuc"
        Me.optStatSuc.Size = New System.Drawing.Size(77, 17)
        Me.optStatSuc.TabIndex = 1
        Me.optStatSuc.Text = "Successful"
        Me.optStatSuc.UseVisualStyleBackColor = True
        '
        'optStatAll
        '
        Me.optStatAll.AutoSize = True
        Me.optStatAll.Checked = True
        Me.optStatAll.Location = New System.Drawing.Point(16, 24)
        Me.optStatAll.Name = "optStatAll"
        Me.optStatAll.Size = New System.Drawing.Size(97, 17)
        Me.optStatAll.TabIndex = 0
        Me.optStatAll.TabStop = True
        Me.optStatAll.Text = "All Submissions"
        Me.optStatAll.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtDateAfter)
        Me.GroupBox2.Controls.Add(Me.txtDateBefore)
        Me.GroupBox2.Controls.Add(Me.optDateAfter)
        Me.GroupBox2.Controls.Add(Me.optDateBefore)
        Me.GroupBox2.Controls.Add(Me.optDateAll)
        Me.GroupBox2.Location = New System.Drawing.Point(273, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(211, 100)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Filter View By Date"
        '
        'txtDateAfter
        '
        Me.txtDateAfter.Location = New System.Drawing.Point(94, 74)
        Me.txtDateAfter.Name = "txtDateAfter"
        Me.txtDateAfter.Size = New System.Drawing.Size(100, 20)
        Me.txtDateAfter.TabIndex = 4
        '
        'txtDateBefore
        '
        Me.txtDateBefore.Location = New System.Drawing.Point(94, 47)
        Me.txtDateBefore.Name = "txtDateBefore"
        Me.txtDateBefore.Size = New System.Drawing.Size(100, 20)
        Me.txtDateBefore.TabIndex = 2
        '
        'optDateAfter
        '
        Me.optDateAfter.AutoSize = True
        Me.optDateAfter.Location = New System.Drawing.Point(15, 70)
        Me.optDateAfter.Name = "optDateAfter"
        Me.optDateAfter.Size = New System.Drawing.Size(47, 17)
        Me.optDateAfter.TabIndex = 3
        Me.optDateAfter.Text = "After"
        Me.optDateAfter.UseVisualStyleBackColor = True
        '
        'optDateBefore
        '
        Me.optDateBefore.AutoSize = True
        Me.optDateBefore.Location = New System.Drawing.Point(15, 47)
        Me.optDateBefore.Name = "optDateBefore"
        Me.optDateBefore.Size = New System.Drawing.Size(56, 17)
        Me.optDateBefore.TabIndex = 1
        Me.optDateBefore.Text = "Before"
        Me.optDateBefore.UseVisualStyleBackColor = True
        '
        'optDateAll
        '
        Me.optDateAll.AutoSize = True
        Me.optDateAll.Checked = True
        Me.optDateAll.Location = New System.Drawing.Point(15, 24)
        Me.optDateAll.Name = "optDateAll"
        Me.optDateAll.Size = New System.Drawing.Size(97, 17)
        Me.optDateAll.TabIndex = 0
        Me.optDateAll.TabStop = True
        Me.optDateAll.Text = "All Submissions"
        Me.optDateAll.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtLimit)
        Me.GroupBox3.Controls.Add(Me.chkExcTest)
        Me.GroupBox3.Controls.Add(Me.chkLmt)
        Me.GroupBox3.Controls.Add(Me.cboSender)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(507, 88)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(200, 100)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " Other Filters "
        '
        'txtLimit
        '
        Me.txtLimit.Location = New System.Drawing.Point(130, 48)
        Me.txtLimit.Name = "txtLimit"
        Me.txtLimit.Size = New System.Drawing.Size(29, 20)
        Me.txtLimit.TabIndex = 3
        Me.txtLimit.Text = "50"
        '
        'chkExcTest
        '
        Me.chkExcTest.AutoSize = True
        Me.chkExcTest.Checked = True
        Me.chkExcTest.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkExcTest.Location = New System.Drawing.Point(23, 77)
        Me.chkExcTest.Name = "chkExcTest"
        Me.chkExcTest.Size = New System.Drawing.Size(149, 17)
        Me.chkExcTest.TabIndex = 4
        Me.chkExcTest.Text = "Exclude Test Submissions"
        Me.chkExcTest.UseVisualStyleBackColor = True
        '
        'chkLmt
        '
        Me.chkLmt.AutoSize = True
        Me.chkLmt.Checked = True
        Me.chkLmt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkLmt.Location = New System.Drawing.Point(23, 50)
        Me.chkLmt.Name = "chkLmt"
        Me.chkLmt.Size = New System.Drawing.Size(101, 17)
        Me.chkLmt.TabIndex = 2
        Me.chkLmt.Text = "Limit List Size to"
        Me.chkLmt.UseVisualStyleBackColor = True
        '
        'cboSender
        '
        Me.cboSender.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSender.FormattingEnabled = True
        Me.cboSender.Location = New System.Drawing.Point(73, 19)
        Me.cboSender.Name = "cboSender"
        Me.cboSender.Size = New System.Drawing.Size(121, 21)
        Me.cboSender.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Sender"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lvHist)
        Me.GroupBox4.Location = New System.Drawing.Point(21, 272)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(686, 227)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = " Submission History "
        '
        'lvHist
        '
        Me.lvHist.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvHist.DataRangeCol = -1
        Me.lvHist.FullRowSelect = True
        Me.lvHist.GridLines = True
        Me.lvHist.HideSelection = False
        Me.lvHist.Location = New System.Drawing.Point(6, 19)
        Me.lvHist.Name = "lvHist"
        Me.lvHist.Size = New System.Drawing.Size(668, 202)
        Me.lvHist.TabIndex = 0
        Me.lvHist.UseCompatibleStateImageBehavior = False
        Me.lvHist.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "VAT Reg"
        Me.ColumnHeader1.Width = 70
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Company Name"
        Me.ColumnHeader2.Width = 90
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Submission"
        Me.ColumnHeader3.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Period End"
        Me.ColumnHeader4.Width = 88
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Return Due"
        Me.ColumnHeader5.Width = 89
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "VAT Due"
        Me.ColumnHeader6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader6.Width = 84
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "VAT Reclaimed"
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader7.Width = 93
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(598, 23)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(97, 30)
        Me.CloseBtn.TabIndex = 11
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'ChangeVRBtn
        '
        Me.ChangeVRBtn.Location = New System.Drawing.Point(413, 23)
        Me.ChangeVRBtn.Name = "ChangeVRBtn"
        Me.ChangeVRBtn.Size = New System.Drawing.Size(97, 30)
        Me.ChangeVRBtn.TabIndex = 1
        Me.ChangeVRBtn.Text = "Change"
        Me.ChangeVRBtn.UseVisualStyleBackColor = True
        '
        'ViewRespBtn
        '
        Me.ViewRespBtn.Location = New System.Drawing.Point(43, 218)
        Me.ViewRespBtn.Name = "ViewRespBtn"
        Me.ViewRespBtn.Size = New System.Drawing.Size(97, 30)
        Me.ViewRespBtn.TabIndex = 5
        Me.ViewRespBtn.Text = "View Response"
        Me.ViewRespBtn.UseVisualStyleBackColor = True
        '
        'ViewRetBtn
        '
        Me.ViewRetBtn.Location = New System.Drawing.Point(228, 218)
        Me.ViewRetBtn.Name = "ViewRetBtn"
        Me.ViewRetBtn.Size = New System.Drawing.Size(97, 30)
        Me.ViewRetBtn.TabIndex = 6
        Me.ViewRetBtn.Text = "View Return"
        Me.ViewRetBtn.UseVisualStyleBackColor = True
        '
        'ExpToExcBtn
        '
        Me.ExpToExcBtn.Location = New System.Drawing.Point(598, 218)
        Me.ExpToExcBtn.Name = "ExpToExcBtn"
        Me.ExpToExcBtn.Size = New System.Drawing.Size(97, 30)
        Me.ExpToExcBtn.TabIndex = 8
        Me.ExpToExcBtn.Text = "Export to Excel"
        Me.ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'PrintToPdfBtn
        '
        Me.PrintToPdfBtn.Location = New System.Drawing.Point(413, 218)
        Me.PrintToPdfBtn.Name = "PrintToPdfBtn"
        Me.PrintToPdfBtn.Size = New System.Drawing.Size(97, 30)
        Me.PrintToPdfBtn.TabIndex = 9
        Me.PrintToPdfBtn.Text = "Print Return"
        Me.PrintToPdfBtn.UseVisualStyleBackColor = True
        '
        'UcVatRegDets1
        '
        Me.UcVatRegDets1.CompName = "[Company Name]"
        Me.UcVatRegDets1.Location = New System.Drawing.Point(21, 23)
        Me.UcVatRegDets1.Name = "UcVatRegDets1"
        Me.UcVatRegDets1.Sep = 110
        Me.UcVatRegDets1.Size = New System.Drawing.Size(386, 44)
        Me.UcVatRegDets1.TabIndex = 0
        Me.UcVatRegDets1.VRN = "[VRN]"
        '
        'subHistory
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(719, 523)
        Me.Controls.Add(Me.PrintToPdfBtn)
        Me.Controls.Add(Me.ExpToExcBtn)
        Me.Controls.Add(Me.ViewRetBtn)
        Me.Controls.Add(Me.ViewRespBtn)
        Me.Controls.Add(Me.ChangeVRBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.UcVatRegDets1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "subHistory"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Submission History"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcVatRegDets1 As VATPro.ucVatRegDets
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents optStatFail As System.Windows.Forms.RadioButton
    Friend WithEvents optStatSuc As System.Windows.Forms.RadioButton
    Friend WithEvents optStatAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtDateAfter As System.Windows.Forms.TextBox
    Friend WithEvents txtDateBefore As System.Windows.Forms.TextBox
    Friend WithEvents optDateAfter As System.Windows.Forms.RadioButton
    Friend WithEvents optDateBefore As System.Windows.Forms.RadioButton
    Friend WithEvents optDateAll As System.Windows.Forms.RadioButton
    Friend WithEvents txtLimit As System.Windows.Forms.TextBox
    Friend WithEvents chkExcTest As System.Windows.Forms.CheckBox
    Friend WithEvents chkLmt As System.Windows.Forms.CheckBox
    Friend WithEvents cboSender As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lvHist As HSDVATControls.SortedLV
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents ChangeVRBtn As System.Windows.Forms.Button
    Friend WithEvents ViewRespBtn As System.Windows.Forms.Button
    Friend WithEvents ViewRetBtn As System.Windows.Forms.Button
    Friend WithEvents ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents PrintToPdfBtn As System.Windows.Forms.Button
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
