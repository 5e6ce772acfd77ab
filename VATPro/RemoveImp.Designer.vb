<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RemoveImp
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RemoveImp))
        Me.RemImpBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.lvImps = New HSDVATControls.SortedLV()
        Me.colProcess = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'RemImpBtn
        '
        Me.RemImpBtn.Location = New System.Drawing.Point(519, 320)
        Me.RemImpBtn.Name = "RemImpBtn"
        Me.RemImpBtn.Size = New System.Drawing.Size(149, 30)
        Me.RemImpBtn.TabIndex = 1
        Me.RemImpBtn.Text = "Remove Import"
        Me.RemImpBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(571, 12)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(97, 30)
        Me.CloseBtn.TabIndex = 2
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'lvImps
        '
        Me.lvImps.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colProcess, Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lvImps.DataRangeCol = -1
        Me.lvImps.FullRowSelect = True
        Me.lvImps.GridLines = True
        Me.lvImps.HideSelection = False
        Me.lvImps.Location = New System.Drawing.Point(12, 48)
        Me.lvImps.MultiSelect = False
        Me.lvImps.Name = "lvImps"
        Me.lvImps.Size = New System.Drawing.Size(656, 262)
        Me.lvImps.TabIndex = 0
        Me.lvImps.UseCompatibleStateImageBehavior = False
        Me.lvImps.View = System.Windows.Forms.View.Details
        '
        'colProcess
        '
        Me.colProcess.Text = "Process"
        Me.colProcess.Width = 110
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Location"
        Me.ColumnHeader1.Width = 381
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Date"
        Me.ColumnHeader2.Width = 134
        '
        'RemoveImp
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(680, 362)
        Me.Controls.Add(Me.RemImpBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.lvImps)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RemoveImp"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Remove Imported Data"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lvImps As HSDVATControls.SortedLV
    Friend WithEvents colProcess As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents RemImpBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
