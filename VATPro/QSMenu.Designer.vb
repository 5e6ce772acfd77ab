<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QSMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(QSMenu))
        Me.ImportDataBtn = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImportDataBtn
        '
        Me.ImportDataBtn.Location = New System.Drawing.Point(92, 83)
        Me.ImportDataBtn.Name = "ImportDataBtn"
        Me.ImportDataBtn.Size = New System.Drawing.Size(110, 42)
        Me.ImportDataBtn.TabIndex = 3
        Me.ImportDataBtn.Text = "Import Data"
        Me.ImportDataBtn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CloseBtn)
        Me.GroupBox3.Controls.Add(Me.ImportDataBtn)
        Me.GroupBox3.Location = New System.Drawing.Point(31, 24)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(294, 153)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(92, 27)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(110, 42)
        Me.CloseBtn.TabIndex = 2
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(28, 191)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(34, 13)
        Me.lbl1.TabIndex = 1
        Me.lbl1.Text = "[Text]"
        '
        'pb
        '
        Me.pb.Location = New System.Drawing.Point(31, 207)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(294, 12)
        Me.pb.TabIndex = 2
        '
        'QSMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(359, 246)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "QSMenu"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VAT Reg and Sender Records Quick Start"
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ImportDataBtn As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents lbl1 As Label
    Friend WithEvents pb As ProgressBar
    Friend WithEvents CloseBtn As Button
End Class
