<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OTSnPMenu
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OTSnPMenu))
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.ExsDocBtn = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.OpenTmpBtn = New System.Windows.Forms.Button()
        Me.procFuncBtn = New System.Windows.Forms.Button()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.pb = New System.Windows.Forms.ProgressBar()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(92, 195)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(110, 42)
        Me.CloseBtn.TabIndex = 3
        Me.CloseBtn.Text = "Import Data"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'ExsDocBtn
        '
        Me.ExsDocBtn.Location = New System.Drawing.Point(92, 83)
        Me.ExsDocBtn.Name = "ExsDocBtn"
        Me.ExsDocBtn.Size = New System.Drawing.Size(110, 42)
        Me.ExsDocBtn.TabIndex = 1
        Me.ExsDocBtn.Text = "Select File to Import"
        Me.ExsDocBtn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.CloseBtn)
        Me.GroupBox3.Controls.Add(Me.procFuncBtn)
        Me.GroupBox3.Controls.Add(Me.ExsDocBtn)
        Me.GroupBox3.Controls.Add(Me.OpenTmpBtn)
        Me.GroupBox3.Location = New System.Drawing.Point(31, 24)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(294, 263)
        Me.GroupBox3.TabIndex = 0
        Me.GroupBox3.TabStop = False
        '
        'OpenTmpBtn
        '
        Me.OpenTmpBtn.Location = New System.Drawing.Point(92, 27)
        Me.OpenTmpBtn.Name = "OpenTmpBtn"
        Me.OpenTmpBtn.Size = New System.Drawing.Size(110, 42)
        Me.OpenTmpBtn.TabIndex = 0
        Me.OpenTmpBtn.Text = "Open Template"
        Me.OpenTmpBtn.UseVisualStyleBackColor = True
        '
        'procFuncBtn
        '
        Me.procFuncBtn.Location = New System.Drawing.Point(92, 139)
        Me.procFuncBtn.Name = "procFuncBtn"
        Me.procFuncBtn.Size = New System.Drawing.Size(110, 42)
        Me.procFuncBtn.TabIndex = 2
        Me.procFuncBtn.Text = "Processing Functions"
        Me.procFuncBtn.UseVisualStyleBackColor = True
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(28, 304)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(34, 13)
        Me.lbl1.TabIndex = 1
        Me.lbl1.Text = "[Text]"
        '
        'pb
        '
        Me.pb.Location = New System.Drawing.Point(31, 320)
        Me.pb.Name = "pb"
        Me.pb.Size = New System.Drawing.Size(294, 12)
        Me.pb.TabIndex = 2
        '
        'OTSnPMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(359, 354)
        Me.Controls.Add(Me.pb)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OTSnPMenu"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   <T> Data Import"
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents ExsDocBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents pb As System.Windows.Forms.ProgressBar
    Friend WithEvents procFuncBtn As System.Windows.Forms.Button
    Friend WithEvents OpenTmpBtn As System.Windows.Forms.Button
End Class
