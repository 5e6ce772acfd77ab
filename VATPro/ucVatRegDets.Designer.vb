<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucVatRegDets
  Inherits System.Windows.Forms.UserControl

  'UserControl overrides dispose to clean up the component list.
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
    Me.lblVRNTtl = New System.Windows.Forms.Label()
    Me.lblVRNCap = New System.Windows.Forms.Label()
    Me.lblCNTtl = New System.Windows.Forms.Label()
    Me.lblCNcap = New System.Windows.Forms.Label()
    Me.SuspendLayout()
    '
    'lblVRNTtl
    '
    Me.lblVRNTtl.AutoSize = True
    Me.lblVRNTtl.Location = New System.Drawing.Point(-3, 0)
    Me.lblVRNTtl.Name = "lblVRNTtl"
    Me.lblVRNTtl.Size = New System.Drawing.Size(87, 13)
    Me.lblVRNTtl.TabIndex = 0
    Me.lblVRNTtl.Text = "VAT Registration"
    '
    'lblVRNCap
    '
    Me.lblVRNCap.Location = New System.Drawing.Point(-3, 20)
    Me.lblVRNCap.Name = "lblVRNCap"
    Me.lblVRNCap.Size = New System.Drawing.Size(100, 23)
    Me.lblVRNCap.TabIndex = 1
    Me.lblVRNCap.Text = "[VRN]"
    '
    'lblCNTtl
    '
    Me.lblCNTtl.AutoSize = True
    Me.lblCNTtl.Location = New System.Drawing.Point(110, 0)
    Me.lblCNTtl.Name = "lblCNTtl"
    Me.lblCNTtl.Size = New System.Drawing.Size(82, 13)
    Me.lblCNTtl.TabIndex = 2
    Me.lblCNTtl.Text = "Company Name"
    '
    'lblCNcap
    '
    Me.lblCNcap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
        Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
    Me.lblCNcap.Location = New System.Drawing.Point(110, 20)
    Me.lblCNcap.Name = "lblCNcap"
    Me.lblCNcap.Size = New System.Drawing.Size(502, 28)
    Me.lblCNcap.TabIndex = 3
    Me.lblCNcap.Text = "[Company Name]"
    '
    'ucVatRegDets
    '
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
    Me.Controls.Add(Me.lblCNcap)
    Me.Controls.Add(Me.lblCNTtl)
    Me.Controls.Add(Me.lblVRNCap)
    Me.Controls.Add(Me.lblVRNTtl)
    Me.Name = "ucVatRegDets"
    Me.Size = New System.Drawing.Size(615, 52)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents lblVRNTtl As System.Windows.Forms.Label
  Friend WithEvents lblVRNCap As System.Windows.Forms.Label
  Friend WithEvents lblCNTtl As System.Windows.Forms.Label
  Friend WithEvents lblCNcap As System.Windows.Forms.Label

End Class
