<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelMpProf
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelMpProf))
        Me.lstH = New System.Windows.Forms.ListBox()
        Me.lvPairings = New System.Windows.Forms.ListView()
        Me._lvPairings_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvPairings_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstH
        '
        Me.lstH.BackColor = System.Drawing.SystemColors.Window
        Me.lstH.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstH.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstH.Location = New System.Drawing.Point(9, 19)
        Me.lstH.Name = "lstH"
        Me.lstH.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstH.Size = New System.Drawing.Size(185, 316)
        Me.lstH.TabIndex = 0
        '
        'lvPairings
        '
        Me.lvPairings.BackColor = System.Drawing.SystemColors.Window
        Me.lvPairings.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvPairings_ColumnHeader_1, Me._lvPairings_ColumnHeader_2})
        Me.lvPairings.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvPairings.FullRowSelect = True
        Me.lvPairings.HideSelection = False
        Me.lvPairings.Location = New System.Drawing.Point(6, 19)
        Me.lvPairings.Name = "lvPairings"
        Me.lvPairings.Size = New System.Drawing.Size(457, 316)
        Me.lvPairings.TabIndex = 0
        Me.lvPairings.UseCompatibleStateImageBehavior = False
        Me.lvPairings.View = System.Windows.Forms.View.Details
        '
        '_lvPairings_ColumnHeader_1
        '
        Me._lvPairings_ColumnHeader_1.Text = "System"
        Me._lvPairings_ColumnHeader_1.Width = 208
        '
        '_lvPairings_ColumnHeader_2
        '
        Me._lvPairings_ColumnHeader_2.Text = "Spreadsheet"
        Me._lvPairings_ColumnHeader_2.Width = 218
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lstH)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(200, 348)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Profile"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lvPairings)
        Me.GroupBox2.Location = New System.Drawing.Point(220, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(480, 348)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Column Links"
        '
        'OkBtn
        '
        Me.OkBtn.BackColor = System.Drawing.SystemColors.Control
        Me.OkBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkBtn.Location = New System.Drawing.Point(555, 366)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkBtn.Size = New System.Drawing.Size(73, 25)
        Me.OkBtn.TabIndex = 2
        Me.OkBtn.Text = "OK"
        Me.OkBtn.UseVisualStyleBackColor = False
        '
        'CancelBtn
        '
        Me.CancelBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CancelBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CancelBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CancelBtn.Location = New System.Drawing.Point(635, 366)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CancelBtn.Size = New System.Drawing.Size(65, 25)
        Me.CancelBtn.TabIndex = 3
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = False
        '
        'frmSelMpProf
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(711, 400)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSelMpProf"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Load Mapping"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents lstH As System.Windows.Forms.ListBox
    Public WithEvents lvPairings As System.Windows.Forms.ListView
    Public WithEvents _lvPairings_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents _lvPairings_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents OkBtn As System.Windows.Forms.Button
    Public WithEvents CancelBtn As System.Windows.Forms.Button
End Class
