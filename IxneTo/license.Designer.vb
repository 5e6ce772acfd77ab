<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class license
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.serNo = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPin = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtLicNo = New System.Windows.Forms.TextBox()
        Me.RegBtn = New System.Windows.Forms.Button()
        Me.OnlineBtn = New System.Windows.Forms.Button()
        Me.SaveSerBtn = New System.Windows.Forms.Button()
        Me.LoadLicBtn = New System.Windows.Forms.Button()
        Me.lblMsg = New System.Windows.Forms.Label()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.CDGOpen = New System.Windows.Forms.OpenFileDialog()
        Me.CDGSave = New System.Windows.Forms.SaveFileDialog()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Serial Number"
        '
        'serNo
        '
        Me.serNo.Location = New System.Drawing.Point(130, 12)
        Me.serNo.Name = "serNo"
        Me.serNo.Size = New System.Drawing.Size(300, 20)
        Me.serNo.TabIndex = 1
        Me.serNo.ReadOnly = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 41)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "PIN No"
        '
        'txtPin
        '
        Me.txtPin.Location = New System.Drawing.Point(130, 38)
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(120, 20)
        Me.txtPin.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 67)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "License Number"
        '
        'txtLicNo
        '
        Me.txtLicNo.Location = New System.Drawing.Point(130, 64)
        Me.txtLicNo.Name = "txtLicNo"
        Me.txtLicNo.Size = New System.Drawing.Size(300, 20)
        Me.txtLicNo.TabIndex = 5
        '
        'RegBtn
        '
        Me.RegBtn.Location = New System.Drawing.Point(130, 94)
        Me.RegBtn.Name = "RegBtn"
        Me.RegBtn.Size = New System.Drawing.Size(145, 25)
        Me.RegBtn.TabIndex = 6
        Me.RegBtn.Text = "Register License"
        '
        'OnlineBtn
        '
        Me.OnlineBtn.Location = New System.Drawing.Point(285, 94)
        Me.OnlineBtn.Name = "OnlineBtn"
        Me.OnlineBtn.Size = New System.Drawing.Size(145, 25)
        Me.OnlineBtn.TabIndex = 7
        Me.OnlineBtn.Text = "Register Online"
        '
        'SaveSerBtn
        '
        Me.SaveSerBtn.Location = New System.Drawing.Point(130, 125)
        Me.SaveSerBtn.Name = "SaveSerBtn"
        Me.SaveSerBtn.Size = New System.Drawing.Size(145, 25)
        Me.SaveSerBtn.TabIndex = 8
        Me.SaveSerBtn.Text = "Save Serial Number File"
        '
        'LoadLicBtn
        '
        Me.LoadLicBtn.Location = New System.Drawing.Point(285, 125)
        Me.LoadLicBtn.Name = "LoadLicBtn"
        Me.LoadLicBtn.Size = New System.Drawing.Size(145, 25)
        Me.LoadLicBtn.TabIndex = 9
        Me.LoadLicBtn.Text = "Load License File"
        '
        'lblMsg
        '
        Me.lblMsg.Location = New System.Drawing.Point(12, 158)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(418, 35)
        Me.lblMsg.TabIndex = 10
        Me.lblMsg.Text = "Please register this copy with the license number for the serial number above."
        Me.lblMsg.ForeColor = System.Drawing.Color.Blue
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(355, 200)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(75, 25)
        Me.CloseBtn.TabIndex = 11
        Me.CloseBtn.Text = "Close"
        '
        'license
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseBtn
        Me.ClientSize = New System.Drawing.Size(444, 236)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.LoadLicBtn)
        Me.Controls.Add(Me.SaveSerBtn)
        Me.Controls.Add(Me.OnlineBtn)
        Me.Controls.Add(Me.RegBtn)
        Me.Controls.Add(Me.txtLicNo)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtPin)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.serNo)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "license"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   License"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents serNo As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents txtPin As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents txtLicNo As System.Windows.Forms.TextBox
    Public WithEvents RegBtn As System.Windows.Forms.Button
    Public WithEvents OnlineBtn As System.Windows.Forms.Button
    Public WithEvents SaveSerBtn As System.Windows.Forms.Button
    Public WithEvents LoadLicBtn As System.Windows.Forms.Button
    Public WithEvents lblMsg As System.Windows.Forms.Label
    Public WithEvents CloseBtn As System.Windows.Forms.Button
    Public CDGOpen As System.Windows.Forms.OpenFileDialog
    Public CDGSave As System.Windows.Forms.SaveFileDialog
End Class
