<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPnltyLS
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPnltyLS))
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CommDt = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ExpiryReason = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PNumber = New System.Windows.Forms.TextBox()
        Me.ExpiryDt = New System.Windows.Forms.TextBox()
        Me.POrder = New System.Windows.Forms.TextBox()
        Me.CreationDt = New System.Windows.Forms.TextBox()
        Me.PCategory = New System.Windows.Forms.TextBox()
        Me.FAPInd = New System.Windows.Forms.TextBox()
        Me.PStatus = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lvLS = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lvAI = New HSDVATControls.SortedLV()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ViewFDBtn = New System.Windows.Forms.Button()
        Me.CDueDt = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.COutstand = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.CAmt = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.CRef = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(752, 466)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 4
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.CommDt)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.ExpiryReason)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.PNumber)
        Me.GroupBox1.Controls.Add(Me.ExpiryDt)
        Me.GroupBox1.Controls.Add(Me.POrder)
        Me.GroupBox1.Controls.Add(Me.CreationDt)
        Me.GroupBox1.Controls.Add(Me.PCategory)
        Me.GroupBox1.Controls.Add(Me.FAPInd)
        Me.GroupBox1.Controls.Add(Me.PStatus)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(815, 147)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Penalty Details"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Penalty Number"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(71, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Penalty Order"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 94)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Penalty Status"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 68)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Penalty Category"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(183, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Frequency Adjustment Point Indicator"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(396, 98)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(105, 13)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Communication Date"
        '
        'CommDt
        '
        Me.CommDt.Location = New System.Drawing.Point(507, 95)
        Me.CommDt.Name = "CommDt"
        Me.CommDt.ReadOnly = True
        Me.CommDt.Size = New System.Drawing.Size(100, 20)
        Me.CommDt.TabIndex = 17
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(396, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(72, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Creation Date"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(396, 72)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(75, 13)
        Me.Label8.TabIndex = 14
        Me.Label8.Text = "Expiry Reason"
        '
        'ExpiryReason
        '
        Me.ExpiryReason.Location = New System.Drawing.Point(507, 69)
        Me.ExpiryReason.Name = "ExpiryReason"
        Me.ExpiryReason.ReadOnly = True
        Me.ExpiryReason.Size = New System.Drawing.Size(297, 20)
        Me.ExpiryReason.TabIndex = 15
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(396, 46)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(61, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Expiry Date"
        '
        'PNumber
        '
        Me.PNumber.Location = New System.Drawing.Point(103, 13)
        Me.PNumber.Name = "PNumber"
        Me.PNumber.ReadOnly = True
        Me.PNumber.Size = New System.Drawing.Size(274, 20)
        Me.PNumber.TabIndex = 1
        '
        'ExpiryDt
        '
        Me.ExpiryDt.Location = New System.Drawing.Point(507, 43)
        Me.ExpiryDt.Name = "ExpiryDt"
        Me.ExpiryDt.ReadOnly = True
        Me.ExpiryDt.Size = New System.Drawing.Size(100, 20)
        Me.ExpiryDt.TabIndex = 13
        '
        'POrder
        '
        Me.POrder.Location = New System.Drawing.Point(103, 39)
        Me.POrder.Name = "POrder"
        Me.POrder.ReadOnly = True
        Me.POrder.Size = New System.Drawing.Size(100, 20)
        Me.POrder.TabIndex = 3
        '
        'CreationDt
        '
        Me.CreationDt.Location = New System.Drawing.Point(507, 17)
        Me.CreationDt.Name = "CreationDt"
        Me.CreationDt.ReadOnly = True
        Me.CreationDt.Size = New System.Drawing.Size(100, 20)
        Me.CreationDt.TabIndex = 11
        '
        'PCategory
        '
        Me.PCategory.Location = New System.Drawing.Point(103, 65)
        Me.PCategory.Name = "PCategory"
        Me.PCategory.ReadOnly = True
        Me.PCategory.Size = New System.Drawing.Size(100, 20)
        Me.PCategory.TabIndex = 5
        '
        'FAPInd
        '
        Me.FAPInd.Location = New System.Drawing.Point(195, 117)
        Me.FAPInd.Name = "FAPInd"
        Me.FAPInd.ReadOnly = True
        Me.FAPInd.Size = New System.Drawing.Size(41, 20)
        Me.FAPInd.TabIndex = 9
        '
        'PStatus
        '
        Me.PStatus.Location = New System.Drawing.Point(103, 91)
        Me.PStatus.Name = "PStatus"
        Me.PStatus.ReadOnly = True
        Me.PStatus.Size = New System.Drawing.Size(100, 20)
        Me.PStatus.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lvLS)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 165)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(815, 163)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Late Submissions"
        '
        'lvLS
        '
        Me.lvLS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvLS.DataRangeCol = -1
        Me.lvLS.FullRowSelect = True
        Me.lvLS.GridLines = True
        Me.lvLS.HideSelection = False
        Me.lvLS.Location = New System.Drawing.Point(6, 19)
        Me.lvLS.MultiSelect = False
        Me.lvLS.Name = "lvLS"
        Me.lvLS.Size = New System.Drawing.Size(798, 138)
        Me.lvLS.TabIndex = 0
        Me.lvLS.UseCompatibleStateImageBehavior = False
        Me.lvLS.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "ID"
        Me.ColumnHeader1.Width = 194
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Period"
        Me.ColumnHeader2.Width = 91
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Return Status"
        Me.ColumnHeader3.Width = 92
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Start Date"
        Me.ColumnHeader4.Width = 92
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "End Date"
        Me.ColumnHeader5.Width = 95
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Due Date"
        Me.ColumnHeader6.Width = 87
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Receipt Date"
        Me.ColumnHeader7.Width = 91
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lvAI)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 328)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(377, 132)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Appeal Information"
        '
        'lvAI
        '
        Me.lvAI.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9})
        Me.lvAI.DataRangeCol = -1
        Me.lvAI.FullRowSelect = True
        Me.lvAI.GridLines = True
        Me.lvAI.HideSelection = False
        Me.lvAI.Location = New System.Drawing.Point(6, 19)
        Me.lvAI.MultiSelect = False
        Me.lvAI.Name = "lvAI"
        Me.lvAI.Size = New System.Drawing.Size(348, 97)
        Me.lvAI.TabIndex = 0
        Me.lvAI.UseCompatibleStateImageBehavior = False
        Me.lvAI.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Status"
        Me.ColumnHeader8.Width = 151
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Level"
        Me.ColumnHeader9.Width = 165
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ViewFDBtn)
        Me.GroupBox4.Controls.Add(Me.CDueDt)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.COutstand)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.CAmt)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.CRef)
        Me.GroupBox4.Location = New System.Drawing.Point(400, 328)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(427, 132)
        Me.GroupBox4.TabIndex = 3
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Charge Details"
        '
        'ViewFDBtn
        '
        Me.ViewFDBtn.Location = New System.Drawing.Point(288, 94)
        Me.ViewFDBtn.Name = "ViewFDBtn"
        Me.ViewFDBtn.Size = New System.Drawing.Size(128, 23)
        Me.ViewFDBtn.TabIndex = 9
        Me.ViewFDBtn.Text = "View Financial Details"
        Me.ViewFDBtn.UseVisualStyleBackColor = True
        '
        'CDueDt
        '
        Me.CDueDt.Location = New System.Drawing.Point(146, 96)
        Me.CDueDt.Name = "CDueDt"
        Me.CDueDt.ReadOnly = True
        Me.CDueDt.Size = New System.Drawing.Size(100, 20)
        Me.CDueDt.TabIndex = 7
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(8, 102)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Due Date"
        '
        'COutstand
        '
        Me.COutstand.Location = New System.Drawing.Point(146, 70)
        Me.COutstand.Name = "COutstand"
        Me.COutstand.ReadOnly = True
        Me.COutstand.Size = New System.Drawing.Size(100, 20)
        Me.COutstand.TabIndex = 5
        Me.COutstand.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(8, 21)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(132, 13)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Penalty Charge Reference"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(8, 50)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(80, 13)
        Me.Label11.TabIndex = 2
        Me.Label11.Text = "Charge Amount"
        '
        'CAmt
        '
        Me.CAmt.Location = New System.Drawing.Point(146, 44)
        Me.CAmt.Name = "CAmt"
        Me.CAmt.ReadOnly = True
        Me.CAmt.Size = New System.Drawing.Size(100, 20)
        Me.CAmt.TabIndex = 3
        Me.CAmt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(8, 76)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(103, 13)
        Me.Label12.TabIndex = 4
        Me.Label12.Text = "Amount Outstanding"
        '
        'CRef
        '
        Me.CRef.Location = New System.Drawing.Point(146, 18)
        Me.CRef.Name = "CRef"
        Me.CRef.ReadOnly = True
        Me.CRef.Size = New System.Drawing.Size(270, 20)
        Me.CRef.TabIndex = 1
        '
        'frmPnltyLS
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(838, 497)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPnltyLS"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Late Submission Penalty Details"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents CommDt As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents ExpiryReason As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PNumber As System.Windows.Forms.TextBox
    Friend WithEvents ExpiryDt As System.Windows.Forms.TextBox
    Friend WithEvents POrder As System.Windows.Forms.TextBox
    Friend WithEvents CreationDt As System.Windows.Forms.TextBox
    Friend WithEvents PCategory As System.Windows.Forms.TextBox
    Friend WithEvents FAPInd As System.Windows.Forms.TextBox
    Friend WithEvents PStatus As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents COutstand As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents CAmt As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents CRef As System.Windows.Forms.TextBox
    Friend WithEvents lvLS As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvAI As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CDueDt As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ViewFDBtn As System.Windows.Forms.Button
End Class
