<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckRel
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cboVatRegs = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.VatRegDate = New System.Windows.Forms.TextBox()
        Me.CheckBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Client"
        '
        'cboVatRegs
        '
        Me.cboVatRegs.Location = New System.Drawing.Point(110, 12)
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(296, 21)
        Me.cboVatRegs.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 43)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "VAT Reg No"
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(110, 40)
        Me.vrn.ReadOnly = True
        Me.vrn.TabStop = False
        Me.vrn.Name = "vrn"
        Me.vrn.Size = New System.Drawing.Size(100, 20)
        Me.vrn.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(220, 43)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "VAT Reg Date"
        '
        'VatRegDate
        '
        Me.VatRegDate.Location = New System.Drawing.Point(306, 40)
        Me.VatRegDate.MaxLength = 10
        Me.VatRegDate.Name = "VatRegDate"
        Me.VatRegDate.Size = New System.Drawing.Size(100, 20)
        Me.VatRegDate.TabIndex = 5
        '
        'CheckBtn
        '
        Me.CheckBtn.Location = New System.Drawing.Point(250, 95)
        Me.CheckBtn.Name = "CheckBtn"
        Me.CheckBtn.Size = New System.Drawing.Size(75, 23)
        Me.CheckBtn.TabIndex = 6
        Me.CheckBtn.Text = "Check"
        Me.CheckBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(331, 95)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 7
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'frmCheckRel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 130)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cboVatRegs)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.vrn)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.VatRegDate)
        Me.Controls.Add(Me.CheckBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCheckRel"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Check Relationship"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cboVatRegs As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents VatRegDate As System.Windows.Forms.TextBox
    Friend WithEvents CheckBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
