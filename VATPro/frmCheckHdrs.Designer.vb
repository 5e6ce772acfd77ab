<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckHdrs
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckHdrs))
        Me.optHdr = New System.Windows.Forms.RadioButton()
        Me.optPrev = New System.Windows.Forms.RadioButton()
        Me.cboAPIS = New System.Windows.Forms.ComboBox()
        Me.TestHdrsBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtRes = New System.Windows.Forms.TextBox()
        Me.CopyBtn = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'optHdr
        '
        Me.optHdr.AutoSize = True
        Me.optHdr.Location = New System.Drawing.Point(12, 12)
        Me.optHdr.Name = "optHdr"
        Me.optHdr.Size = New System.Drawing.Size(89, 17)
        Me.optHdr.TabIndex = 0
        Me.optHdr.TabStop = True
        Me.optHdr.Text = "Headers Only"
        Me.optHdr.UseVisualStyleBackColor = True
        '
        'optPrev
        '
        Me.optPrev.AutoSize = True
        Me.optPrev.Location = New System.Drawing.Point(12, 35)
        Me.optPrev.Name = "optPrev"
        Me.optPrev.Size = New System.Drawing.Size(111, 17)
        Me.optPrev.TabIndex = 1
        Me.optPrev.TabStop = True
        Me.optPrev.Text = "Previous Sandbox"
        Me.optPrev.UseVisualStyleBackColor = True
        '
        'cboAPIS
        '
        Me.cboAPIS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAPIS.FormattingEnabled = True
        Me.cboAPIS.Location = New System.Drawing.Point(129, 35)
        Me.cboAPIS.Name = "cboAPIS"
        Me.cboAPIS.Size = New System.Drawing.Size(522, 21)
        Me.cboAPIS.TabIndex = 2
        '
        'TestHdrsBtn
        '
        Me.TestHdrsBtn.Location = New System.Drawing.Point(713, 9)
        Me.TestHdrsBtn.Name = "TestHdrsBtn"
        Me.TestHdrsBtn.Size = New System.Drawing.Size(75, 23)
        Me.TestHdrsBtn.TabIndex = 3
        Me.TestHdrsBtn.Text = "Test Headers"
        Me.TestHdrsBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CopyBtn)
        Me.GroupBox1.Controls.Add(Me.txtRes)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 62)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(776, 670)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Result"
        '
        'txtRes
        '
        Me.txtRes.Location = New System.Drawing.Point(6, 19)
        Me.txtRes.Multiline = True
        Me.txtRes.Name = "txtRes"
        Me.txtRes.ReadOnly = True
        Me.txtRes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRes.Size = New System.Drawing.Size(755, 608)
        Me.txtRes.TabIndex = 0
        '
        'CopyBtn
        '
        Me.CopyBtn.Location = New System.Drawing.Point(686, 633)
        Me.CopyBtn.Name = "CopyBtn"
        Me.CopyBtn.Size = New System.Drawing.Size(75, 23)
        Me.CopyBtn.TabIndex = 1
        Me.CopyBtn.Text = "Copy"
        Me.CopyBtn.UseVisualStyleBackColor = True
        '
        'frmCheckHdrs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 744)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TestHdrsBtn)
        Me.Controls.Add(Me.cboAPIS)
        Me.Controls.Add(Me.optPrev)
        Me.Controls.Add(Me.optHdr)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCheckHdrs"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check Headers Per API"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents optHdr As System.Windows.Forms.RadioButton
    Friend WithEvents optPrev As System.Windows.Forms.RadioButton
    Friend WithEvents cboAPIS As System.Windows.Forms.ComboBox
    Friend WithEvents TestHdrsBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtRes As System.Windows.Forms.TextBox
    Friend WithEvents CopyBtn As System.Windows.Forms.Button
End Class
