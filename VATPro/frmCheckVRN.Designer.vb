<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckVRN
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
        Me.txtVRNs = New System.Windows.Forms.TextBox()
        Me.chkReq = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboVatRegs = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.CheckBtn = New System.Windows.Forms.Button()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "VAT Numbers to check, one per line"
        '
        'txtVRNs
        '
        Me.txtVRNs.Location = New System.Drawing.Point(12, 32)
        Me.txtVRNs.Multiline = True
        Me.txtVRNs.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtVRNs.AcceptsReturn = True
        Me.txtVRNs.Name = "txtVRNs"
        Me.txtVRNs.Size = New System.Drawing.Size(436, 130)
        Me.txtVRNs.TabIndex = 1
        '
        'chkReq
        '
        Me.chkReq.Location = New System.Drawing.Point(12, 172)
        Me.chkReq.AutoSize = True
        Me.chkReq.Name = "chkReq"
        Me.chkReq.Size = New System.Drawing.Size(300, 17)
        Me.chkReq.TabIndex = 2
        Me.chkReq.Text = "Check as requester (gives a consultation number)"
        Me.chkReq.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 203)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(100, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Company"
        '
        'cboVatRegs
        '
        Me.cboVatRegs.Location = New System.Drawing.Point(110, 197)
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(220, 21)
        Me.cboVatRegs.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 231)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(100, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "VAT Reg No"
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(110, 225)
        Me.vrn.ReadOnly = True
        Me.vrn.TabStop = False
        Me.vrn.Name = "vrn"
        Me.vrn.Size = New System.Drawing.Size(100, 20)
        Me.vrn.TabIndex = 6
        '
        'CheckBtn
        '
        Me.CheckBtn.Location = New System.Drawing.Point(292, 255)
        Me.CheckBtn.Name = "CheckBtn"
        Me.CheckBtn.Size = New System.Drawing.Size(75, 23)
        Me.CheckBtn.TabIndex = 7
        Me.CheckBtn.Text = "Check"
        Me.CheckBtn.UseVisualStyleBackColor = True
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(373, 255)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 23)
        Me.CloseBtn.TabIndex = 8
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'frmCheckVRN
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(460, 290)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtVRNs)
        Me.Controls.Add(Me.chkReq)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboVatRegs)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.vrn)
        Me.Controls.Add(Me.CheckBtn)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCheckVRN"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Number Check"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtVRNs As System.Windows.Forms.TextBox
    Friend WithEvents chkReq As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboVatRegs As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents CheckBtn As System.Windows.Forms.Button
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
End Class
