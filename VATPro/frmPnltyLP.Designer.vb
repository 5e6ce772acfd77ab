<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPnltyLP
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPnltyLP))
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.penaltyAmountOutstanding = New System.Windows.Forms.TextBox()
        Me.penaltyAmountPaid = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.penaltyAmountPosted = New System.Windows.Forms.TextBox()
        Me.penaltyAmountAccruing = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.principalChargeReference = New System.Windows.Forms.TextBox()
        Me.penaltyCategory = New System.Windows.Forms.TextBox()
        Me.penaltyStatus = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.latePaymentPenalty1HigherRatePercentage = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.latePaymentPenalty1LowerRatePercentage = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.latePaymentPenalty1HigherRateCalculation = New System.Windows.Forms.TextBox()
        Me.latePaymentPenalty1LowerRateCalculationA = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.lvAI = New HSDVATControls.SortedLV()
        Me.ColumnHeader8 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader9 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.latePaymentPenalty2Days = New System.Windows.Forms.TextBox()
        Me.latePaymentPenalty2Percentage = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.ViewFDBtn = New System.Windows.Forms.Button()
        Me.penaltyChargeCreationDate = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.penaltyChargeDueDate = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.communicationsDate = New System.Windows.Forms.TextBox()
        Me.penaltyChargeReference = New System.Windows.Forms.TextBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.principalChargeLatestClearing = New System.Windows.Forms.TextBox()
        Me.principalChargeDueDate = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.principalChargeBillingTo = New System.Windows.Forms.TextBox()
        Me.principalChargeBillingFrom = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.principalChargeDocNumber = New System.Windows.Forms.TextBox()
        Me.principalChargeMainTransaction = New System.Windows.Forms.TextBox()
        Me.principalChargeSubTransaction = New System.Windows.Forms.TextBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.lvTTP = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(727, 527)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 7
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.penaltyAmountOutstanding)
        Me.GroupBox1.Controls.Add(Me.penaltyAmountPaid)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.penaltyAmountPosted)
        Me.GroupBox1.Controls.Add(Me.penaltyAmountAccruing)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.principalChargeReference)
        Me.GroupBox1.Controls.Add(Me.penaltyCategory)
        Me.GroupBox1.Controls.Add(Me.penaltyStatus)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(414, 197)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Penalty Details"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(7, 146)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(67, 13)
        Me.Label10.TabIndex = 10
        Me.Label10.Text = "Amount Paid"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(7, 172)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(103, 13)
        Me.Label11.TabIndex = 12
        Me.Label11.Text = "Amount Outstanding"
        '
        'penaltyAmountOutstanding
        '
        Me.penaltyAmountOutstanding.Location = New System.Drawing.Point(150, 169)
        Me.penaltyAmountOutstanding.Name = "penaltyAmountOutstanding"
        Me.penaltyAmountOutstanding.ReadOnly = True
        Me.penaltyAmountOutstanding.Size = New System.Drawing.Size(100, 20)
        Me.penaltyAmountOutstanding.TabIndex = 13
        Me.penaltyAmountOutstanding.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'penaltyAmountPaid
        '
        Me.penaltyAmountPaid.Location = New System.Drawing.Point(150, 143)
        Me.penaltyAmountPaid.Name = "penaltyAmountPaid"
        Me.penaltyAmountPaid.ReadOnly = True
        Me.penaltyAmountPaid.Size = New System.Drawing.Size(100, 20)
        Me.penaltyAmountPaid.TabIndex = 11
        Me.penaltyAmountPaid.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(7, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Amount Accruing"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(7, 120)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(79, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Amount Posted"
        '
        'penaltyAmountPosted
        '
        Me.penaltyAmountPosted.Location = New System.Drawing.Point(150, 117)
        Me.penaltyAmountPosted.Name = "penaltyAmountPosted"
        Me.penaltyAmountPosted.ReadOnly = True
        Me.penaltyAmountPosted.Size = New System.Drawing.Size(100, 20)
        Me.penaltyAmountPosted.TabIndex = 9
        Me.penaltyAmountPosted.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'penaltyAmountAccruing
        '
        Me.penaltyAmountAccruing.Location = New System.Drawing.Point(150, 91)
        Me.penaltyAmountAccruing.Name = "penaltyAmountAccruing"
        Me.penaltyAmountAccruing.ReadOnly = True
        Me.penaltyAmountAccruing.Size = New System.Drawing.Size(100, 20)
        Me.penaltyAmountAccruing.TabIndex = 7
        Me.penaltyAmountAccruing.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(7, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(137, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Principal Charge Reference"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(7, 68)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Penalty Status"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(7, 42)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Penalty Category"
        '
        'principalChargeReference
        '
        Me.principalChargeReference.Location = New System.Drawing.Point(150, 13)
        Me.principalChargeReference.Name = "principalChargeReference"
        Me.principalChargeReference.ReadOnly = True
        Me.principalChargeReference.Size = New System.Drawing.Size(258, 20)
        Me.principalChargeReference.TabIndex = 1
        '
        'penaltyCategory
        '
        Me.penaltyCategory.Location = New System.Drawing.Point(150, 39)
        Me.penaltyCategory.Name = "penaltyCategory"
        Me.penaltyCategory.ReadOnly = True
        Me.penaltyCategory.Size = New System.Drawing.Size(100, 20)
        Me.penaltyCategory.TabIndex = 3
        '
        'penaltyStatus
        '
        Me.penaltyStatus.Location = New System.Drawing.Point(150, 65)
        Me.penaltyStatus.Name = "penaltyStatus"
        Me.penaltyStatus.ReadOnly = True
        Me.penaltyStatus.Size = New System.Drawing.Size(100, 20)
        Me.penaltyStatus.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(6, 91)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(122, 13)
        Me.Label9.TabIndex = 6
        Me.Label9.Text = "Higher Rate Percentage"
        '
        'latePaymentPenalty1HigherRatePercentage
        '
        Me.latePaymentPenalty1HigherRatePercentage.Location = New System.Drawing.Point(168, 91)
        Me.latePaymentPenalty1HigherRatePercentage.Name = "latePaymentPenalty1HigherRatePercentage"
        Me.latePaymentPenalty1HigherRatePercentage.ReadOnly = True
        Me.latePaymentPenalty1HigherRatePercentage.Size = New System.Drawing.Size(100, 20)
        Me.latePaymentPenalty1HigherRatePercentage.TabIndex = 7
        Me.latePaymentPenalty1HigherRatePercentage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(156, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Lower Rate Calculation Amount"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(6, 42)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(120, 13)
        Me.Label8.TabIndex = 2
        Me.Label8.Text = "Lower Rate Percentage"
        '
        'latePaymentPenalty1LowerRatePercentage
        '
        Me.latePaymentPenalty1LowerRatePercentage.Location = New System.Drawing.Point(168, 39)
        Me.latePaymentPenalty1LowerRatePercentage.Name = "latePaymentPenalty1LowerRatePercentage"
        Me.latePaymentPenalty1LowerRatePercentage.ReadOnly = True
        Me.latePaymentPenalty1LowerRatePercentage.Size = New System.Drawing.Size(100, 20)
        Me.latePaymentPenalty1LowerRatePercentage.TabIndex = 3
        Me.latePaymentPenalty1LowerRatePercentage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(158, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Higher Rate Calculation Amount"
        '
        'latePaymentPenalty1HigherRateCalculation
        '
        Me.latePaymentPenalty1HigherRateCalculation.Location = New System.Drawing.Point(168, 65)
        Me.latePaymentPenalty1HigherRateCalculation.Name = "latePaymentPenalty1HigherRateCalculation"
        Me.latePaymentPenalty1HigherRateCalculation.ReadOnly = True
        Me.latePaymentPenalty1HigherRateCalculation.Size = New System.Drawing.Size(100, 20)
        Me.latePaymentPenalty1HigherRateCalculation.TabIndex = 5
        Me.latePaymentPenalty1HigherRateCalculation.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'latePaymentPenalty1LowerRateCalculationA
        '
        Me.latePaymentPenalty1LowerRateCalculationA.Location = New System.Drawing.Point(168, 13)
        Me.latePaymentPenalty1LowerRateCalculationA.Name = "latePaymentPenalty1LowerRateCalculationA"
        Me.latePaymentPenalty1LowerRateCalculationA.ReadOnly = True
        Me.latePaymentPenalty1LowerRateCalculationA.Size = New System.Drawing.Size(100, 20)
        Me.latePaymentPenalty1LowerRateCalculationA.TabIndex = 1
        Me.latePaymentPenalty1LowerRateCalculationA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.lvAI)
        Me.GroupBox3.Location = New System.Drawing.Point(432, 215)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(370, 132)
        Me.GroupBox3.TabIndex = 5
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
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.latePaymentPenalty1LowerRateCalculationA)
        Me.GroupBox2.Controls.Add(Me.latePaymentPenalty1HigherRateCalculation)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.latePaymentPenalty1LowerRatePercentage)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.latePaymentPenalty1HigherRatePercentage)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Location = New System.Drawing.Point(432, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(370, 123)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Late Payment Penalty 1"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.latePaymentPenalty2Days)
        Me.GroupBox4.Controls.Add(Me.latePaymentPenalty2Percentage)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Location = New System.Drawing.Point(432, 141)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(370, 68)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Late Payment Penalty 2"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(6, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(146, 13)
        Me.Label12.TabIndex = 0
        Me.Label12.Text = "Days since Day 31 of Penalty"
        '
        'latePaymentPenalty2Days
        '
        Me.latePaymentPenalty2Days.Location = New System.Drawing.Point(168, 13)
        Me.latePaymentPenalty2Days.Name = "latePaymentPenalty2Days"
        Me.latePaymentPenalty2Days.ReadOnly = True
        Me.latePaymentPenalty2Days.Size = New System.Drawing.Size(100, 20)
        Me.latePaymentPenalty2Days.TabIndex = 1
        Me.latePaymentPenalty2Days.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'latePaymentPenalty2Percentage
        '
        Me.latePaymentPenalty2Percentage.Location = New System.Drawing.Point(168, 39)
        Me.latePaymentPenalty2Percentage.Name = "latePaymentPenalty2Percentage"
        Me.latePaymentPenalty2Percentage.ReadOnly = True
        Me.latePaymentPenalty2Percentage.Size = New System.Drawing.Size(100, 20)
        Me.latePaymentPenalty2Percentage.TabIndex = 3
        Me.latePaymentPenalty2Percentage.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(6, 42)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Percentage Rate"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.ViewFDBtn)
        Me.GroupBox5.Controls.Add(Me.penaltyChargeCreationDate)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Controls.Add(Me.penaltyChargeDueDate)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.Label16)
        Me.GroupBox5.Controls.Add(Me.communicationsDate)
        Me.GroupBox5.Controls.Add(Me.penaltyChargeReference)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 215)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(414, 132)
        Me.GroupBox5.TabIndex = 1
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Charge Details"
        '
        'ViewFDBtn
        '
        Me.ViewFDBtn.Location = New System.Drawing.Point(269, 100)
        Me.ViewFDBtn.Name = "ViewFDBtn"
        Me.ViewFDBtn.Size = New System.Drawing.Size(128, 22)
        Me.ViewFDBtn.TabIndex = 8
        Me.ViewFDBtn.Text = "View Financial Details"
        Me.ViewFDBtn.UseVisualStyleBackColor = True
        '
        'penaltyChargeCreationDate
        '
        Me.penaltyChargeCreationDate.Location = New System.Drawing.Point(150, 18)
        Me.penaltyChargeCreationDate.Name = "penaltyChargeCreationDate"
        Me.penaltyChargeCreationDate.ReadOnly = True
        Me.penaltyChargeCreationDate.Size = New System.Drawing.Size(100, 20)
        Me.penaltyChargeCreationDate.TabIndex = 1
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(7, 21)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 13)
        Me.Label18.TabIndex = 0
        Me.Label18.Text = "Creation Date"
        '
        'penaltyChargeDueDate
        '
        Me.penaltyChargeDueDate.Location = New System.Drawing.Point(150, 97)
        Me.penaltyChargeDueDate.Name = "penaltyChargeDueDate"
        Me.penaltyChargeDueDate.ReadOnly = True
        Me.penaltyChargeDueDate.Size = New System.Drawing.Size(100, 20)
        Me.penaltyChargeDueDate.TabIndex = 7
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(7, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(53, 13)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "Due Date"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(7, 74)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(132, 13)
        Me.Label15.TabIndex = 4
        Me.Label15.Text = "Penalty Charge Reference"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(7, 48)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(110, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "Communications Date"
        '
        'communicationsDate
        '
        Me.communicationsDate.Location = New System.Drawing.Point(150, 45)
        Me.communicationsDate.Name = "communicationsDate"
        Me.communicationsDate.ReadOnly = True
        Me.communicationsDate.Size = New System.Drawing.Size(100, 20)
        Me.communicationsDate.TabIndex = 3
        '
        'penaltyChargeReference
        '
        Me.penaltyChargeReference.Location = New System.Drawing.Point(150, 71)
        Me.penaltyChargeReference.Name = "penaltyChargeReference"
        Me.penaltyChargeReference.ReadOnly = True
        Me.penaltyChargeReference.Size = New System.Drawing.Size(247, 20)
        Me.penaltyChargeReference.TabIndex = 5
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.principalChargeLatestClearing)
        Me.GroupBox6.Controls.Add(Me.principalChargeDueDate)
        Me.GroupBox6.Controls.Add(Me.Label20)
        Me.GroupBox6.Controls.Add(Me.Label21)
        Me.GroupBox6.Controls.Add(Me.principalChargeBillingTo)
        Me.GroupBox6.Controls.Add(Me.principalChargeBillingFrom)
        Me.GroupBox6.Controls.Add(Me.Label22)
        Me.GroupBox6.Controls.Add(Me.Label23)
        Me.GroupBox6.Controls.Add(Me.Label24)
        Me.GroupBox6.Controls.Add(Me.principalChargeDocNumber)
        Me.GroupBox6.Controls.Add(Me.principalChargeMainTransaction)
        Me.GroupBox6.Controls.Add(Me.principalChargeSubTransaction)
        Me.GroupBox6.Location = New System.Drawing.Point(12, 353)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(414, 197)
        Me.GroupBox6.TabIndex = 2
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Principal Charge Details"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(7, 146)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(53, 13)
        Me.Label17.TabIndex = 10
        Me.Label17.Text = "Due Date"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(7, 172)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(77, 13)
        Me.Label19.TabIndex = 12
        Me.Label19.Text = "Latest Clearing"
        '
        'principalChargeLatestClearing
        '
        Me.principalChargeLatestClearing.Location = New System.Drawing.Point(150, 169)
        Me.principalChargeLatestClearing.Name = "principalChargeLatestClearing"
        Me.principalChargeLatestClearing.ReadOnly = True
        Me.principalChargeLatestClearing.Size = New System.Drawing.Size(100, 20)
        Me.principalChargeLatestClearing.TabIndex = 13
        '
        'principalChargeDueDate
        '
        Me.principalChargeDueDate.Location = New System.Drawing.Point(150, 143)
        Me.principalChargeDueDate.Name = "principalChargeDueDate"
        Me.principalChargeDueDate.ReadOnly = True
        Me.principalChargeDueDate.Size = New System.Drawing.Size(100, 20)
        Me.principalChargeDueDate.TabIndex = 11
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(7, 94)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(86, 13)
        Me.Label20.TabIndex = 6
        Me.Label20.Text = "Billing From Date"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(7, 120)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(76, 13)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "Billing To Date"
        '
        'principalChargeBillingTo
        '
        Me.principalChargeBillingTo.Location = New System.Drawing.Point(150, 117)
        Me.principalChargeBillingTo.Name = "principalChargeBillingTo"
        Me.principalChargeBillingTo.ReadOnly = True
        Me.principalChargeBillingTo.Size = New System.Drawing.Size(100, 20)
        Me.principalChargeBillingTo.TabIndex = 9
        '
        'principalChargeBillingFrom
        '
        Me.principalChargeBillingFrom.Location = New System.Drawing.Point(150, 91)
        Me.principalChargeBillingFrom.Name = "principalChargeBillingFrom"
        Me.principalChargeBillingFrom.ReadOnly = True
        Me.principalChargeBillingFrom.Size = New System.Drawing.Size(100, 20)
        Me.principalChargeBillingFrom.TabIndex = 7
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(7, 16)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(96, 13)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Document Number"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(7, 68)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(85, 13)
        Me.Label23.TabIndex = 4
        Me.Label23.Text = "Sub Transaction"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(7, 42)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(89, 13)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "Main Transaction"
        '
        'principalChargeDocNumber
        '
        Me.principalChargeDocNumber.Location = New System.Drawing.Point(150, 13)
        Me.principalChargeDocNumber.Name = "principalChargeDocNumber"
        Me.principalChargeDocNumber.ReadOnly = True
        Me.principalChargeDocNumber.Size = New System.Drawing.Size(258, 20)
        Me.principalChargeDocNumber.TabIndex = 1
        '
        'principalChargeMainTransaction
        '
        Me.principalChargeMainTransaction.Location = New System.Drawing.Point(150, 39)
        Me.principalChargeMainTransaction.Name = "principalChargeMainTransaction"
        Me.principalChargeMainTransaction.ReadOnly = True
        Me.principalChargeMainTransaction.Size = New System.Drawing.Size(258, 20)
        Me.principalChargeMainTransaction.TabIndex = 3
        '
        'principalChargeSubTransaction
        '
        Me.principalChargeSubTransaction.Location = New System.Drawing.Point(150, 65)
        Me.principalChargeSubTransaction.Name = "principalChargeSubTransaction"
        Me.principalChargeSubTransaction.ReadOnly = True
        Me.principalChargeSubTransaction.Size = New System.Drawing.Size(258, 20)
        Me.principalChargeSubTransaction.TabIndex = 5
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.lvTTP)
        Me.GroupBox7.Location = New System.Drawing.Point(432, 353)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(370, 132)
        Me.GroupBox7.TabIndex = 6
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Time To Pay"
        '
        'lvTTP
        '
        Me.lvTTP.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvTTP.DataRangeCol = -1
        Me.lvTTP.FullRowSelect = True
        Me.lvTTP.GridLines = True
        Me.lvTTP.HideSelection = False
        Me.lvTTP.Location = New System.Drawing.Point(6, 19)
        Me.lvTTP.MultiSelect = False
        Me.lvTTP.Name = "lvTTP"
        Me.lvTTP.Size = New System.Drawing.Size(348, 97)
        Me.lvTTP.TabIndex = 0
        Me.lvTTP.UseCompatibleStateImageBehavior = False
        Me.lvTTP.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Start Date"
        Me.ColumnHeader1.Width = 151
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "End Date"
        Me.ColumnHeader2.Width = 165
        '
        'frmPnltyLP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(818, 562)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPnltyLP"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Late Payment Penalty Details"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CloseBtn As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents latePaymentPenalty1HigherRatePercentage As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents latePaymentPenalty1LowerRatePercentage As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents principalChargeReference As TextBox
    Friend WithEvents latePaymentPenalty1HigherRateCalculation As TextBox
    Friend WithEvents latePaymentPenalty1LowerRateCalculationA As TextBox
    Friend WithEvents penaltyCategory As TextBox
    Friend WithEvents penaltyStatus As TextBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lvAI As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader8 As ColumnHeader
    Friend WithEvents ColumnHeader9 As ColumnHeader
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents penaltyAmountOutstanding As TextBox
    Friend WithEvents penaltyAmountPaid As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents penaltyAmountPosted As TextBox
    Friend WithEvents penaltyAmountAccruing As TextBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents latePaymentPenalty2Days As TextBox
    Friend WithEvents latePaymentPenalty2Percentage As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents penaltyChargeCreationDate As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents penaltyChargeDueDate As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents communicationsDate As TextBox
    Friend WithEvents penaltyChargeReference As TextBox
    Friend WithEvents GroupBox6 As GroupBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents principalChargeLatestClearing As TextBox
    Friend WithEvents principalChargeDueDate As TextBox
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents principalChargeBillingTo As TextBox
    Friend WithEvents principalChargeBillingFrom As TextBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents principalChargeDocNumber As TextBox
    Friend WithEvents principalChargeMainTransaction As TextBox
    Friend WithEvents principalChargeSubTransaction As TextBox
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents lvTTP As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ViewFDBtn As Button
End Class
