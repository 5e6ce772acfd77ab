<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetVatReg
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSetVatReg))
        Me.lblSVRCap = New System.Windows.Forms.Label()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.lvVRS = New System.Windows.Forms.ListView()
        Me.colVRN = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.chkIncInAct = New System.Windows.Forms.CheckBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.findCName = New System.Windows.Forms.TextBox()
        Me.findVRN = New System.Windows.Forms.TextBox()
        Me.lblSVRVal = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblSVRCap
        '
        Me.lblSVRCap.AutoSize = True
        Me.lblSVRCap.Location = New System.Drawing.Point(45, 14)
        Me.lblSVRCap.Name = "lblSVRCap"
        Me.lblSVRCap.Size = New System.Drawing.Size(108, 13)
        Me.lblSVRCap.TabIndex = 0
        Me.lblSVRCap.Text = "Selected Registration"
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(304, 14)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(97, 30)
        Me.CloseBtn.TabIndex = 2
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lvVRS)
        Me.GroupBox1.Location = New System.Drawing.Point(25, 63)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(387, 195)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Select the required VAT Registration "
        '
        'lvVRS
        '
        Me.lvVRS.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colVRN, Me.colName})
        Me.lvVRS.FullRowSelect = True
        Me.lvVRS.GridLines = True
        Me.lvVRS.HideSelection = False
        Me.lvVRS.Location = New System.Drawing.Point(19, 19)
        Me.lvVRS.Name = "lvVRS"
        Me.lvVRS.Size = New System.Drawing.Size(346, 158)
        Me.lvVRS.TabIndex = 0
        Me.lvVRS.UseCompatibleStateImageBehavior = False
        Me.lvVRS.View = System.Windows.Forms.View.Details
        '
        'colVRN
        '
        Me.colVRN.Text = "VAT Reg No."
        Me.colVRN.Width = 87
        '
        'colName
        '
        Me.colName.Text = "Company Name"
        Me.colName.Width = 229
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ClearBtn)
        Me.GroupBox2.Controls.Add(Me.chkIncInAct)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label22)
        Me.GroupBox2.Controls.Add(Me.findCName)
        Me.GroupBox2.Controls.Add(Me.findVRN)
        Me.GroupBox2.Location = New System.Drawing.Point(25, 264)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(387, 98)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Find"
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(279, 54)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(97, 30)
        Me.ClearBtn.TabIndex = 5
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'chkIncInAct
        '
        Me.chkIncInAct.AutoSize = True
        Me.chkIncInAct.Location = New System.Drawing.Point(279, 27)
        Me.chkIncInAct.Name = "chkIncInAct"
        Me.chkIncInAct.Size = New System.Drawing.Size(102, 17)
        Me.chkIncInAct.TabIndex = 4
        Me.chkIncInAct.Text = "Include Inactive"
        Me.chkIncInAct.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label10.Location = New System.Drawing.Point(16, 63)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(71, 13)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "VAT Reg No."
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label22.Location = New System.Drawing.Point(16, 28)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(82, 13)
        Me.Label22.TabIndex = 0
        Me.Label22.Text = "Company Name"
        '
        'findCName
        '
        Me.findCName.AcceptsReturn = True
        Me.findCName.BackColor = System.Drawing.SystemColors.Window
        Me.findCName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.findCName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findCName.Location = New System.Drawing.Point(110, 25)
        Me.findCName.MaxLength = 50
        Me.findCName.Name = "findCName"
        Me.findCName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findCName.Size = New System.Drawing.Size(149, 20)
        Me.findCName.TabIndex = 1
        '
        'findVRN
        '
        Me.findVRN.AcceptsReturn = True
        Me.findVRN.BackColor = System.Drawing.SystemColors.Window
        Me.findVRN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.findVRN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findVRN.Location = New System.Drawing.Point(110, 60)
        Me.findVRN.MaxLength = 9
        Me.findVRN.Name = "findVRN"
        Me.findVRN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findVRN.Size = New System.Drawing.Size(149, 20)
        Me.findVRN.TabIndex = 3
        '
        'lblSVRVal
        '
        Me.lblSVRVal.Location = New System.Drawing.Point(45, 27)
        Me.lblSVRVal.Name = "lblSVRVal"
        Me.lblSVRVal.Size = New System.Drawing.Size(253, 33)
        Me.lblSVRVal.TabIndex = 1
        Me.lblSVRVal.Text = "Selected Registration"
        '
        'frmSetVatReg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(449, 379)
        Me.Controls.Add(Me.lblSVRVal)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.lblSVRCap)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSetVatReg"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Select Registration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblSVRCap As System.Windows.Forms.Label
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents lvVRS As System.Windows.Forms.ListView
    Friend WithEvents colVRN As System.Windows.Forms.ColumnHeader
    Friend WithEvents colName As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents chkIncInAct As System.Windows.Forms.CheckBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents findCName As System.Windows.Forms.TextBox
    Public WithEvents findVRN As System.Windows.Forms.TextBox
    Friend WithEvents lblSVRVal As System.Windows.Forms.Label
End Class
