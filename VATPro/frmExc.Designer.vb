<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExc
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ExportToExcelBtn As System.Windows.Forms.Button
	Public WithEvents OkBtn As System.Windows.Forms.Button
	Public WithEvents _lvExcs_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
	Public WithEvents _lvExcs_ColumnHeader_2 As System.Windows.Forms.ColumnHeader
	Public WithEvents lvExcs As System.Windows.Forms.ListView
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExc))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ExportToExcelBtn = New System.Windows.Forms.Button()
        Me.OkBtn = New System.Windows.Forms.Button()
        Me.lvExcs = New System.Windows.Forms.ListView()
        Me._lvExcs_ColumnHeader_1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me._lvExcs_ColumnHeader_2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'ExportToExcelBtn
        '
        Me.ExportToExcelBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ExportToExcelBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ExportToExcelBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.ExportToExcelBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ExportToExcelBtn.Location = New System.Drawing.Point(8, 423)
        Me.ExportToExcelBtn.Name = "ExportToExcelBtn"
        Me.ExportToExcelBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ExportToExcelBtn.Size = New System.Drawing.Size(113, 25)
        Me.ExportToExcelBtn.TabIndex = 1
        Me.ExportToExcelBtn.Text = "Export To Excel"
        Me.ExportToExcelBtn.UseVisualStyleBackColor = False
        '
        'OkBtn
        '
        Me.OkBtn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.OkBtn.BackColor = System.Drawing.SystemColors.Control
        Me.OkBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.OkBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OkBtn.Location = New System.Drawing.Point(730, 423)
        Me.OkBtn.Name = "OkBtn"
        Me.OkBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OkBtn.Size = New System.Drawing.Size(73, 25)
        Me.OkBtn.TabIndex = 2
        Me.OkBtn.Text = "OK"
        Me.OkBtn.UseVisualStyleBackColor = False
        '
        'lvExcs
        '
        Me.lvExcs.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lvExcs.BackColor = System.Drawing.SystemColors.Window
        Me.lvExcs.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me._lvExcs_ColumnHeader_1, Me._lvExcs_ColumnHeader_2})
        Me.lvExcs.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvExcs.FullRowSelect = True
        Me.lvExcs.HideSelection = False
        Me.lvExcs.Location = New System.Drawing.Point(8, 6)
        Me.lvExcs.Name = "lvExcs"
        Me.lvExcs.Size = New System.Drawing.Size(795, 411)
        Me.lvExcs.TabIndex = 0
        Me.lvExcs.UseCompatibleStateImageBehavior = False
        Me.lvExcs.View = System.Windows.Forms.View.Details
        '
        '_lvExcs_ColumnHeader_1
        '
        Me._lvExcs_ColumnHeader_1.Text = "Row"
        Me._lvExcs_ColumnHeader_1.Width = 67
        '
        '_lvExcs_ColumnHeader_2
        '
        Me._lvExcs_ColumnHeader_2.Text = "Message"
        Me._lvExcs_ColumnHeader_2.Width = 696
        '
        'frmExc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(813, 454)
        Me.Controls.Add(Me.ExportToExcelBtn)
        Me.Controls.Add(Me.OkBtn)
        Me.Controls.Add(Me.lvExcs)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExc"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   FPS Exceptions"
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
