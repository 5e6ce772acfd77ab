<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class capAIRef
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(capAIRef))
		Me.txtCode = New System.Windows.Forms.TextBox
		Me.Label8 = New System.Windows.Forms.Label
		Me.OKBtn = New System.Windows.Forms.Button
		Me.CancelBtn = New System.Windows.Forms.Button
		Me.SuspendLayout()
		'
		'txtCode
		'
		Me.txtCode.Location = New System.Drawing.Point(110, 12)
		Me.txtCode.MaxLength = 50
		Me.txtCode.Name = "txtCode"
		Me.txtCode.Size = New System.Drawing.Size(317, 20)
		Me.txtCode.TabIndex = 1
		'
		'Label8
		'
		Me.Label8.AutoSize = True
		Me.Label8.Location = New System.Drawing.Point(16, 15)
		Me.Label8.Name = "Label8"
		Me.Label8.Size = New System.Drawing.Size(66, 13)
		Me.Label8.TabIndex = 0
		Me.Label8.Text = "Add-In Code"
		'
		'OKBtn
		'
		Me.OKBtn.Location = New System.Drawing.Point(301, 38)
		Me.OKBtn.Name = "OKBtn"
		Me.OKBtn.Size = New System.Drawing.Size(60, 23)
		Me.OKBtn.TabIndex = 2
		Me.OKBtn.Text = "OK"
		Me.OKBtn.UseVisualStyleBackColor = True
		'
		'CancelBtn
		'
		Me.CancelBtn.Location = New System.Drawing.Point(367, 38)
		Me.CancelBtn.Name = "CancelBtn"
		Me.CancelBtn.Size = New System.Drawing.Size(60, 23)
		Me.CancelBtn.TabIndex = 3
		Me.CancelBtn.Text = "Cancel"
		Me.CancelBtn.UseVisualStyleBackColor = True
		'
		'capAIRef
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(96, 96)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.ClientSize = New System.Drawing.Size(439, 77)
		Me.Controls.Add(Me.CancelBtn)
		Me.Controls.Add(Me.OKBtn)
		Me.Controls.Add(Me.txtCode)
		Me.Controls.Add(Me.Label8)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "capAIRef"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "  Enter Add-In Code"
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
    Friend WithEvents txtCode As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
End Class
