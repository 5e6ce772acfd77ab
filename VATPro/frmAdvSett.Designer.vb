<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAdvSett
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAdvSett))
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.chkMTDTest = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CreateTestAgentBtn = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CreateTestUserBtn = New System.Windows.Forms.Button()
        Me.gbExp = New System.Windows.Forms.GroupBox()
        Me.ReqLicBtn = New System.Windows.Forms.Button()
        Me.tbDiff = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.gbSec = New System.Windows.Forms.GroupBox()
        Me.chkAdminPassword = New System.Windows.Forms.CheckBox()
        Me.chkSubmissionPassword = New System.Windows.Forms.CheckBox()
        Me.AdminPwd = New System.Windows.Forms.TextBox()
        Me.SubPwd = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.gbExp.SuspendLayout()
        Me.gbSec.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseBtn
        '
        Me.CloseBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CloseBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CloseBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CloseBtn.Location = New System.Drawing.Point(373, 489)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CloseBtn.Size = New System.Drawing.Size(81, 25)
        Me.CloseBtn.TabIndex = 5
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = False
        '
        'chkMTDTest
        '
        Me.chkMTDTest.AutoSize = True
        Me.chkMTDTest.Location = New System.Drawing.Point(18, 157)
        Me.chkMTDTest.Name = "chkMTDTest"
        Me.chkMTDTest.Size = New System.Drawing.Size(207, 17)
        Me.chkMTDTest.TabIndex = 2
        Me.chkMTDTest.Text = "Making Tax Digital (Sand Box) Testing"
        Me.chkMTDTest.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CreateTestAgentBtn)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.CreateTestUserBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 180)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(448, 86)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " SANDBOX Test Credentials"
        '
        'CreateTestAgentBtn
        '
        Me.CreateTestAgentBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CreateTestAgentBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CreateTestAgentBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CreateTestAgentBtn.Location = New System.Drawing.Point(350, 19)
        Me.CreateTestAgentBtn.Name = "CreateTestAgentBtn"
        Me.CreateTestAgentBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CreateTestAgentBtn.Size = New System.Drawing.Size(90, 49)
        Me.CreateTestAgentBtn.TabIndex = 2
        Me.CreateTestAgentBtn.Text = "Create Test Agent"
        Me.CreateTestAgentBtn.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(9, 19)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(227, 59)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Click the button to create the following:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "A test user on the HMRC's test se" &
    "rver" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "A test sender record" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "A test VAT registration record"
        '
        'CreateTestUserBtn
        '
        Me.CreateTestUserBtn.BackColor = System.Drawing.SystemColors.Control
        Me.CreateTestUserBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.CreateTestUserBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CreateTestUserBtn.Location = New System.Drawing.Point(242, 19)
        Me.CreateTestUserBtn.Name = "CreateTestUserBtn"
        Me.CreateTestUserBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CreateTestUserBtn.Size = New System.Drawing.Size(90, 49)
        Me.CreateTestUserBtn.TabIndex = 1
        Me.CreateTestUserBtn.Text = "Create Test Credentials"
        Me.CreateTestUserBtn.UseVisualStyleBackColor = False
        '
        'gbExp
        '
        Me.gbExp.Controls.Add(Me.ReqLicBtn)
        Me.gbExp.Controls.Add(Me.tbDiff)
        Me.gbExp.Controls.Add(Me.Label2)
        Me.gbExp.Location = New System.Drawing.Point(12, 12)
        Me.gbExp.Name = "gbExp"
        Me.gbExp.Size = New System.Drawing.Size(448, 56)
        Me.gbExp.TabIndex = 0
        Me.gbExp.TabStop = False
        Me.gbExp.Text = " Licensing "
        '
        'ReqLicBtn
        '
        Me.ReqLicBtn.BackColor = System.Drawing.SystemColors.Control
        Me.ReqLicBtn.Cursor = System.Windows.Forms.Cursors.Default
        Me.ReqLicBtn.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ReqLicBtn.Location = New System.Drawing.Point(180, 16)
        Me.ReqLicBtn.Name = "ReqLicBtn"
        Me.ReqLicBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ReqLicBtn.Size = New System.Drawing.Size(262, 23)
        Me.ReqLicBtn.TabIndex = 2
        Me.ReqLicBtn.Text = "Request license for tax year ending 00/00/2000"
        Me.ReqLicBtn.UseVisualStyleBackColor = False
        '
        'tbDiff
        '
        Me.tbDiff.Location = New System.Drawing.Point(142, 18)
        Me.tbDiff.Name = "tbDiff"
        Me.tbDiff.ReadOnly = True
        Me.tbDiff.Size = New System.Drawing.Size(32, 20)
        Me.tbDiff.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 21)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(129, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Number of days remaining"
        '
        'gbSec
        '
        Me.gbSec.Controls.Add(Me.chkAdminPassword)
        Me.gbSec.Controls.Add(Me.chkSubmissionPassword)
        Me.gbSec.Controls.Add(Me.AdminPwd)
        Me.gbSec.Controls.Add(Me.SubPwd)
        Me.gbSec.Location = New System.Drawing.Point(12, 74)
        Me.gbSec.Name = "gbSec"
        Me.gbSec.Size = New System.Drawing.Size(448, 77)
        Me.gbSec.TabIndex = 1
        Me.gbSec.TabStop = False
        Me.gbSec.Text = " Security Settings "
        '
        'chkAdminPassword
        '
        Me.chkAdminPassword.AutoSize = True
        Me.chkAdminPassword.Location = New System.Drawing.Point(6, 19)
        Me.chkAdminPassword.Name = "chkAdminPassword"
        Me.chkAdminPassword.Size = New System.Drawing.Size(180, 17)
        Me.chkAdminPassword.TabIndex = 0
        Me.chkAdminPassword.Text = "Administration password required"
        Me.chkAdminPassword.UseVisualStyleBackColor = True
        '
        'chkSubmissionPassword
        '
        Me.chkSubmissionPassword.AutoSize = True
        Me.chkSubmissionPassword.Location = New System.Drawing.Point(6, 43)
        Me.chkSubmissionPassword.Name = "chkSubmissionPassword"
        Me.chkSubmissionPassword.Size = New System.Drawing.Size(168, 17)
        Me.chkSubmissionPassword.TabIndex = 2
        Me.chkSubmissionPassword.Text = "Submission password required"
        Me.chkSubmissionPassword.UseVisualStyleBackColor = True
        '
        'AdminPwd
        '
        Me.AdminPwd.Location = New System.Drawing.Point(268, 16)
        Me.AdminPwd.MaxLength = 50
        Me.AdminPwd.Name = "AdminPwd"
        Me.AdminPwd.Size = New System.Drawing.Size(174, 20)
        Me.AdminPwd.TabIndex = 1
        '
        'SubPwd
        '
        Me.SubPwd.Location = New System.Drawing.Point(268, 41)
        Me.SubPwd.MaxLength = 50
        Me.SubPwd.Name = "SubPwd"
        Me.SubPwd.Size = New System.Drawing.Size(174, 20)
        Me.SubPwd.TabIndex = 3
        '
        'frmAdvSett
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(472, 526)
        Me.Controls.Add(Me.gbSec)
        Me.Controls.Add(Me.gbExp)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkMTDTest)
        Me.Controls.Add(Me.CloseBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdvSett"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Advanced Settings"
        Me.GroupBox1.ResumeLayout(False)
        Me.gbExp.ResumeLayout(False)
        Me.gbExp.PerformLayout()
        Me.gbSec.ResumeLayout(False)
        Me.gbSec.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents chkMTDTest As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Public WithEvents CreateTestUserBtn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents gbExp As System.Windows.Forms.GroupBox
    Friend WithEvents ReqLicBtn As System.Windows.Forms.Button
    Friend WithEvents tbDiff As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbSec As System.Windows.Forms.GroupBox
    Friend WithEvents chkAdminPassword As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubmissionPassword As System.Windows.Forms.CheckBox
    Friend WithEvents AdminPwd As System.Windows.Forms.TextBox
    Friend WithEvents SubPwd As System.Windows.Forms.TextBox
    Public WithEvents CreateTestAgentBtn As System.Windows.Forms.Button
End Class
