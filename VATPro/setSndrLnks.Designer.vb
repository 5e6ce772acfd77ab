<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class setSndrLnks
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then

            components.Dispose()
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(setSndrLnks))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ClearBtn = New System.Windows.Forms.Button()
        Me.findPName = New System.Windows.Forms.TextBox()
        Me.findPRef = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.lvVR = New System.Windows.Forms.ListView()
        Me.lvVr_Linked = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvVR_colVRN = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lvVR_colName = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.LinkAllBtn = New System.Windows.Forms.Button()
        Me.RemoveBtn = New System.Windows.Forms.Button()
        Me.ShowBtn = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ClearBtn)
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
        Me.ClearBtn.TabIndex = 4
        Me.ClearBtn.Text = "Clear"
        Me.ClearBtn.UseVisualStyleBackColor = True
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
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(417, 370)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(101, 39)
        Me.CancelBtn.TabIndex = 5
        Me.CancelBtn.Text = "Close"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'lvVR
        '
        Me.lvVR.BackColor = System.Drawing.SystemColors.Window
        Me.lvVR.CheckBoxes = True
        Me.lvVR.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvVr_Linked, Me.lvVR_colVRN, Me.lvVR_colName})
        Me.lvVR.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvVR.FullRowSelect = True
        Me.lvVR.GridLines = True
        Me.lvVR.HideSelection = False
        Me.lvVR.Location = New System.Drawing.Point(9, 90)
        Me.lvVR.Name = "lvVR"
        Me.lvVR.Size = New System.Drawing.Size(399, 319)
        Me.lvVR.TabIndex = 1
        Me.lvVR.UseCompatibleStateImageBehavior = False
        Me.lvVR.View = System.Windows.Forms.View.Details
        '
        'lvVr_Linked
        '
        Me.lvVr_Linked.Text = "Linked"
        Me.lvVr_Linked.Width = 49
        '
        'lvVR_colVRN
        '
        Me.lvVR_colVRN.Text = "VAT Reg No"
        Me.lvVR_colVRN.Width = 93
        '
        'lvVR_colName
        '
        Me.lvVR_colName.Text = "Company Name"
        Me.lvVR_colName.Width = 229
        '
        'LinkAllBtn
        '
        Me.LinkAllBtn.Location = New System.Drawing.Point(414, 90)
        Me.LinkAllBtn.Name = "LinkAllBtn"
        Me.LinkAllBtn.Size = New System.Drawing.Size(101, 39)
        Me.LinkAllBtn.TabIndex = 2
        Me.LinkAllBtn.Text = "Link all"
        Me.LinkAllBtn.UseVisualStyleBackColor = True
        '
        'RemoveBtn
        '
        Me.RemoveBtn.Location = New System.Drawing.Point(414, 135)
        Me.RemoveBtn.Name = "RemoveBtn"
        Me.RemoveBtn.Size = New System.Drawing.Size(101, 39)
        Me.RemoveBtn.TabIndex = 3
        Me.RemoveBtn.Text = "Remove Links"
        Me.RemoveBtn.UseVisualStyleBackColor = True
        '
        'ShowBtn
        '
        Me.ShowBtn.Location = New System.Drawing.Point(414, 180)
        Me.ShowBtn.Name = "ShowBtn"
        Me.ShowBtn.Size = New System.Drawing.Size(101, 39)
        Me.ShowBtn.TabIndex = 4
        Me.ShowBtn.Text = "Show Linked Only"
        Me.ShowBtn.UseVisualStyleBackColor = True
        '
        'setSndrLnks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(530, 421)
        Me.Controls.Add(Me.ShowBtn)
        Me.Controls.Add(Me.RemoveBtn)
        Me.Controls.Add(Me.LinkAllBtn)
        Me.Controls.Add(Me.lvVR)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "setSndrLnks"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Find VAT Registration"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents findPName As System.Windows.Forms.TextBox
    Public WithEvents findPRef As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Public WithEvents lvVR As System.Windows.Forms.ListView
    Public WithEvents lvVR_colName As System.Windows.Forms.ColumnHeader
    Public WithEvents lvVR_colVRN As System.Windows.Forms.ColumnHeader
    Friend WithEvents ClearBtn As System.Windows.Forms.Button
    Friend WithEvents lvVr_Linked As System.Windows.Forms.ColumnHeader
    Friend WithEvents LinkAllBtn As System.Windows.Forms.Button
    Friend WithEvents RemoveBtn As System.Windows.Forms.Button
    Friend WithEvents ShowBtn As System.Windows.Forms.Button
End Class
