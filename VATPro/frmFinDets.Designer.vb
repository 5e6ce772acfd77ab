<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFinDets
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.totalOverdue = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.totalNotYetDue = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.totalBalance = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.totalCredit = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.totalCleared = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.totalAccountPostedInterest = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.totalAccountAccruingInterest = New System.Windows.Forms.TextBox()
        Me.lvDocs = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader7 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvItems = New HSDVATControls.SortedLV()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader10 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader11 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader12 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader13 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader14 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader15 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Total Overdue"
        '
        'totalOverdue
        '
        Me.totalOverdue.Location = New System.Drawing.Point(107, 12)
        Me.totalOverdue.ReadOnly = True
        Me.totalOverdue.TabStop = False
        Me.totalOverdue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalOverdue.Name = "totalOverdue"
        Me.totalOverdue.Size = New System.Drawing.Size(85, 20)
        Me.totalOverdue.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(202, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Total Not Yet Due"
        '
        'totalNotYetDue
        '
        Me.totalNotYetDue.Location = New System.Drawing.Point(297, 12)
        Me.totalNotYetDue.ReadOnly = True
        Me.totalNotYetDue.TabStop = False
        Me.totalNotYetDue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalNotYetDue.Name = "totalNotYetDue"
        Me.totalNotYetDue.Size = New System.Drawing.Size(85, 20)
        Me.totalNotYetDue.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(392, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(95, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Total Balance"
        '
        'totalBalance
        '
        Me.totalBalance.Location = New System.Drawing.Point(487, 12)
        Me.totalBalance.ReadOnly = True
        Me.totalBalance.TabStop = False
        Me.totalBalance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalBalance.Name = "totalBalance"
        Me.totalBalance.Size = New System.Drawing.Size(85, 20)
        Me.totalBalance.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(582, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(95, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Total Credit"
        '
        'totalCredit
        '
        Me.totalCredit.Location = New System.Drawing.Point(677, 12)
        Me.totalCredit.ReadOnly = True
        Me.totalCredit.TabStop = False
        Me.totalCredit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalCredit.Name = "totalCredit"
        Me.totalCredit.Size = New System.Drawing.Size(85, 20)
        Me.totalCredit.TabIndex = 7
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 43)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(95, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Total Cleared"
        '
        'totalCleared
        '
        Me.totalCleared.Location = New System.Drawing.Point(107, 40)
        Me.totalCleared.ReadOnly = True
        Me.totalCleared.TabStop = False
        Me.totalCleared.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalCleared.Name = "totalCleared"
        Me.totalCleared.Size = New System.Drawing.Size(85, 20)
        Me.totalCleared.TabIndex = 9
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(202, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(95, 13)
        Me.Label6.TabIndex = 10
        Me.Label6.Text = "Posted Interest"
        '
        'totalAccountPostedInterest
        '
        Me.totalAccountPostedInterest.Location = New System.Drawing.Point(297, 40)
        Me.totalAccountPostedInterest.ReadOnly = True
        Me.totalAccountPostedInterest.TabStop = False
        Me.totalAccountPostedInterest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalAccountPostedInterest.Name = "totalAccountPostedInterest"
        Me.totalAccountPostedInterest.Size = New System.Drawing.Size(85, 20)
        Me.totalAccountPostedInterest.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(392, 43)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(95, 13)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Accruing Interest"
        '
        'totalAccountAccruingInterest
        '
        Me.totalAccountAccruingInterest.Location = New System.Drawing.Point(487, 40)
        Me.totalAccountAccruingInterest.ReadOnly = True
        Me.totalAccountAccruingInterest.TabStop = False
        Me.totalAccountAccruingInterest.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.totalAccountAccruingInterest.Name = "totalAccountAccruingInterest"
        Me.totalAccountAccruingInterest.Size = New System.Drawing.Size(85, 20)
        Me.totalAccountAccruingInterest.TabIndex = 13
        '
        'lvDocs
        '
        Me.lvDocs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader7})
        Me.lvDocs.FullRowSelect = True
        Me.lvDocs.HideSelection = False
        Me.lvDocs.Location = New System.Drawing.Point(12, 72)
        Me.lvDocs.Name = "lvDocs"
        Me.lvDocs.Size = New System.Drawing.Size(760, 120)
        Me.lvDocs.TabIndex = 14
        Me.lvDocs.UseCompatibleStateImageBehavior = False
        Me.lvDocs.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Posting Date"
        Me.ColumnHeader1.Width = 100
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Issue Date"
        Me.ColumnHeader2.Width = 100
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Total Amount"
        Me.ColumnHeader3.Width = 110
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Cleared Amount"
        Me.ColumnHeader4.Width = 110
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Outstanding Amount"
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Interest Posted"
        Me.ColumnHeader6.Width = 100
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Interest Accruing"
        Me.ColumnHeader7.Width = 100
        '
        'lvItems
        '
        Me.lvItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader8, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13, Me.ColumnHeader14, Me.ColumnHeader15})
        Me.lvItems.FullRowSelect = True
        Me.lvItems.HideSelection = False
        Me.lvItems.Location = New System.Drawing.Point(12, 200)
        Me.lvItems.Name = "lvItems"
        Me.lvItems.Size = New System.Drawing.Size(760, 160)
        Me.lvItems.TabIndex = 22
        Me.lvItems.UseCompatibleStateImageBehavior = False
        Me.lvItems.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Charge"
        Me.ColumnHeader8.Width = 180
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Period From"
        Me.ColumnHeader9.Width = 80
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Period To"
        Me.ColumnHeader10.Width = 80
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "Period Key"
        Me.ColumnHeader11.Width = 70
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "Due Date"
        Me.ColumnHeader12.Width = 80
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Amount"
        Me.ColumnHeader13.Width = 90
        '
        'ColumnHeader14
        '
        Me.ColumnHeader14.Text = "Interest Posted"
        Me.ColumnHeader14.Width = 85
        '
        'ColumnHeader15
        '
        Me.ColumnHeader15.Text = "Interest Accruing"
        Me.ColumnHeader15.Width = 85
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(697, 368)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 31
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'frmFinDets
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 400)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.totalOverdue)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.totalNotYetDue)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.totalBalance)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.totalCredit)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.totalCleared)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.totalAccountPostedInterest)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.totalAccountAccruingInterest)
        Me.Controls.Add(Me.lvDocs)
        Me.Controls.Add(Me.lvItems)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFinDets"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Financial Details"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents totalOverdue As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents totalNotYetDue As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents totalBalance As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents totalCredit As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents totalCleared As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents totalAccountPostedInterest As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents totalAccountAccruingInterest As System.Windows.Forms.TextBox
    Friend WithEvents lvDocs As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvItems As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader11 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader13 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader14 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader15 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
