<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class selectVatReg
#Region "Windows Form Designer generated code "
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(selectVatReg))
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.chkIncDereg = New System.Windows.Forms.CheckBox()
        Me.findPName = New System.Windows.Forms.TextBox()
        Me.findPRef = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.lvVR = New System.Windows.Forms.ListView()
        Me.lvVR_colVRN = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvVR_colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(15, 90)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(135, 17)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Select a VAT Registration"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ClearBtn)
        Me.GroupBox1.Controls.Add(Me.chkIncDereg)
        Me.GroupBox1.Controls.Add(Me.findPName)
        Me.GroupBox1.Controls.Add(Me.findPRef)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label16)
        Me.GroupBox1.Location = New System.Drawing.Point(9, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(506, 71)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Find VAT Registration "
        '
        'ClearBtn
        '
        Me.ClearBtn.Location = New System.Drawing.Point(425, 13)
        Me.ClearBtn.Name = "ClearBtn"
        Me.ClearBtn.Size = New System.Drawing.Size(75, 23)
        Me.ClearBtn.TabIndex = 6
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
        '
        'chkIncDereg
        '
        Me.chkIncDereg.AutoSize = True
        Me.chkIncDereg.Location = New System.Drawing.Point(257, 41)
        Me.chkIncDereg.Name = "chkIncDereg"
        Me.chkIncDereg.Size = New System.Drawing.Size(149, 17)
        Me.chkIncDereg.TabIndex = 4
        Me.chkIncDereg.Text = "Include Inactive Schemes"
        Me.chkIncDereg.UseVisualStyleBackColor = True
        Me.chkIncDereg.Visible = False
        '
        'findPName
        '
        Me.findPName.AcceptsReturn = True
        Me.findPName.BackColor = System.Drawing.SystemColors.Window
        Me.findPName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.findPName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findPName.Location = New System.Drawing.Point(139, 13)
        Me.findPName.MaxLength = 50
        Me.findPName.Name = "findPName"
        Me.findPName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findPName.Size = New System.Drawing.Size(267, 20)
        Me.findPName.TabIndex = 1
        '
        'findPRef
        '
        Me.findPRef.AcceptsReturn = True
        Me.findPRef.BackColor = System.Drawing.SystemColors.Window
        Me.findPRef.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.findPRef.ForeColor = System.Drawing.SystemColors.WindowText
        Me.findPRef.Location = New System.Drawing.Point(139, 39)
        Me.findPRef.MaxLength = 9
        Me.findPRef.Name = "findPRef"
        Me.findPRef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.findPRef.Size = New System.Drawing.Size(101, 20)
        Me.findPRef.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label15.Location = New System.Drawing.Point(6, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(82, 13)
        Me.Label15.TabIndex = 0
        Me.Label15.Text = "Company Name"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label16.Location = New System.Drawing.Point(6, 42)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(127, 13)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "VAT Registration Number"
        '
        'OkBtn
        '
        Me.OkBtn.Location = New System.Drawing.Point(362, 389)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.Size = New System.Drawing.Size(75, 23)
        Me.OkBtn.TabIndex = 3
        Me.OkBtn.Text = "OK"
        Me.OkBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(443, 389)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 4
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'lvVR
        '
        Me.lvVR.BackColor = System.Drawing.SystemColors.Window
        Me.lvVR.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvVR_colVRN, Me.lvVR_colName})
        Me.lvVR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvVR.FullRowSelect = True
        Me.lvVR.GridLines = True
        Me.lvVR.HideSelection = False
        Me.lvVR.Location = New System.Drawing.Point(148, 90)
        Me.lvVR.Name = "lvVR"
        Me.lvVR.Size = New System.Drawing.Size(367, 293)
        Me.lvVR.TabIndex = 2
        Me.lvVR.UseCompatibleStateImageBehavior = False
        Me.lvVR.View = System.Windows.Forms.View.Details
        '
        'lvVR_colVRN
        '
        Me.lvVR_colVRN.Text = "VAT Reg No"
        Me.lvVR_colVRN.Width = 98
        '
        'lvVR_colName
        '
        Me.lvVR_colName.Text = "Company Name"
        Me.lvVR_colName.Width = 234
        '
        'selectVatReg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(530, 421)
        Me.Controls.Add(Me.lvVR)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "selectVatReg"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Find VAT Registration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents chkIncDereg As System.Windows.Forms.CheckBox
    Public WithEvents findPName As System.Windows.Forms.TextBox
    Public WithEvents findPRef As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents OkBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Public WithEvents lvVR As System.Windows.Forms.ListView
    Public WithEvents lvVR_colName As System.Windows.Forms.ColumnHeader
    Public WithEvents lvVR_colVRN As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
#End Region
End Class
