<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSndrs
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents CloseBtn As System.Windows.Forms.Button
    Public WithEvents SaveBtn As System.Windows.Forms.Button
    Public WithEvents AddNewBtn As System.Windows.Forms.Button
    Public WithEvents _lvSenders_ColumnHeader_1 As System.Windows.Forms.ColumnHeader
    Public WithEvents lvSenders As System.Windows.Forms.ListView
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSndrs))
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        CloseBtn = New System.Windows.Forms.Button()
        SaveBtn = New System.Windows.Forms.Button()
        AddNewBtn = New System.Windows.Forms.Button()
        Frame1 = New System.Windows.Forms.GroupBox()
        lvSenders = New System.Windows.Forms.ListView()
        _lvSenders_ColumnHeader_1 = New System.Windows.Forms.ColumnHeader()
        DeleteBtn = New System.Windows.Forms.Button()
        v = New System.Windows.Forms.GroupBox()
        agtAuthBtn = New System.Windows.Forms.Button()
        ARN = New System.Windows.Forms.TextBox()
        Label3 = New System.Windows.Forms.Label()
        senderType = New System.Windows.Forms.ComboBox()
        ReAuthBtn = New System.Windows.Forms.Button()
        Button1 = New System.Windows.Forms.Button()
        Label2 = New System.Windows.Forms.Label()
        Label6 = New System.Windows.Forms.Label()
        GrantBtn = New System.Windows.Forms.Button()
        senderName = New System.Windows.Forms.TextBox()
        Label1 = New System.Windows.Forms.Label()
        lblAuth = New System.Windows.Forms.Label()
        Frame1.SuspendLayout()
        v.SuspendLayout()
        SuspendLayout()
        ' 
        ' CloseBtn
        ' 
        CloseBtn.BackColor = System.Drawing.SystemColors.Control
        CloseBtn.ForeColor = System.Drawing.SystemColors.ControlText
        CloseBtn.Location = New System.Drawing.Point(350, 126)
        CloseBtn.Name = "CloseBtn"
        CloseBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        CloseBtn.Size = New System.Drawing.Size(79, 25)
        CloseBtn.TabIndex = 15
        CloseBtn.Text = "Close"
        CloseBtn.UseVisualStyleBackColor = False
        ' 
        ' SaveBtn
        ' 
        SaveBtn.BackColor = System.Drawing.SystemColors.Control
        SaveBtn.ForeColor = System.Drawing.SystemColors.ControlText
        SaveBtn.Location = New System.Drawing.Point(180, 126)
        SaveBtn.Name = "SaveBtn"
        SaveBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        SaveBtn.Size = New System.Drawing.Size(79, 25)
        SaveBtn.TabIndex = 13
        SaveBtn.Text = "Save"
        SaveBtn.UseVisualStyleBackColor = False
        ' 
        ' AddNewBtn
        ' 
        AddNewBtn.BackColor = System.Drawing.SystemColors.Control
        AddNewBtn.ForeColor = System.Drawing.SystemColors.ControlText
        AddNewBtn.Location = New System.Drawing.Point(322, 16)
        AddNewBtn.Name = "AddNewBtn"
        AddNewBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        AddNewBtn.Size = New System.Drawing.Size(107, 25)
        AddNewBtn.TabIndex = 1
        AddNewBtn.Text = "Add New"
        AddNewBtn.UseVisualStyleBackColor = False
        ' 
        ' Frame1
        ' 
        Frame1.BackColor = System.Drawing.SystemColors.Control
        Frame1.Controls.Add(lvSenders)
        Frame1.Controls.Add(AddNewBtn)
        Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Frame1.Location = New System.Drawing.Point(8, 0)
        Frame1.Name = "Frame1"
        Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Frame1.Size = New System.Drawing.Size(439, 107)
        Frame1.TabIndex = 0
        Frame1.TabStop = False
        Frame1.Text = " Sender List "
        ' 
        ' lvSenders
        ' 
        lvSenders.BackColor = System.Drawing.SystemColors.Window
        lvSenders.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {_lvSenders_ColumnHeader_1})
        lvSenders.ForeColor = System.Drawing.SystemColors.WindowText
        lvSenders.FullRowSelect = True
        lvSenders.GridLines = True
        lvSenders.HideSelection = False
        lvSenders.Location = New System.Drawing.Point(8, 16)
        lvSenders.MultiSelect = False
        lvSenders.Name = "lvSenders"
        lvSenders.Size = New System.Drawing.Size(308, 81)
        lvSenders.TabIndex = 0
        lvSenders.UseCompatibleStateImageBehavior = False
        lvSenders.View = System.Windows.Forms.View.Details
        ' 
        ' _lvSenders_ColumnHeader_1
        ' 
        _lvSenders_ColumnHeader_1.Text = "Name"
        _lvSenders_ColumnHeader_1.Width = 283
        ' 
        ' DeleteBtn
        ' 
        DeleteBtn.BackColor = System.Drawing.SystemColors.Control
        DeleteBtn.ForeColor = System.Drawing.SystemColors.ControlText
        DeleteBtn.Location = New System.Drawing.Point(265, 126)
        DeleteBtn.Name = "DeleteBtn"
        DeleteBtn.RightToLeft = System.Windows.Forms.RightToLeft.No
        DeleteBtn.Size = New System.Drawing.Size(79, 25)
        DeleteBtn.TabIndex = 14
        DeleteBtn.Text = "Delete"
        DeleteBtn.UseVisualStyleBackColor = False
        ' 
        ' v
        ' 
        v.BackColor = System.Drawing.SystemColors.Control
        v.Controls.Add(agtAuthBtn)
        v.Controls.Add(ARN)
        v.Controls.Add(Label3)
        v.Controls.Add(senderType)
        v.Controls.Add(ReAuthBtn)
        v.Controls.Add(Button1)
        v.Controls.Add(Label2)
        v.Controls.Add(Label6)
        v.Controls.Add(GrantBtn)
        v.Controls.Add(DeleteBtn)
        v.Controls.Add(CloseBtn)
        v.Controls.Add(SaveBtn)
        v.Controls.Add(senderName)
        v.Controls.Add(Label1)
        v.Controls.Add(lblAuth)
        v.ForeColor = System.Drawing.SystemColors.ControlText
        v.Location = New System.Drawing.Point(8, 113)
        v.Name = "v"
        v.RightToLeft = System.Windows.Forms.RightToLeft.No
        v.Size = New System.Drawing.Size(439, 160)
        v.TabIndex = 1
        v.TabStop = False
        ' 
        ' agtAuthBtn
        ' 
        agtAuthBtn.Location = New System.Drawing.Point(306, 97)
        agtAuthBtn.Name = "agtAuthBtn"
        agtAuthBtn.Size = New System.Drawing.Size(123, 23)
        agtAuthBtn.TabIndex = 10
        agtAuthBtn.Text = "Agent Authorisation"
        agtAuthBtn.UseVisualStyleBackColor = True
        ' 
        ' ARN
        ' 
        ARN.AcceptsReturn = True
        ARN.BackColor = System.Drawing.SystemColors.Window
        ARN.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        ARN.Cursor = System.Windows.Forms.Cursors.IBeam
        ARN.ForeColor = System.Drawing.SystemColors.WindowText
        ARN.Location = New System.Drawing.Point(141, 98)
        ARN.MaxLength = 12
        ARN.Name = "ARN"
        ARN.RightToLeft = System.Windows.Forms.RightToLeft.No
        ARN.Size = New System.Drawing.Size(162, 20)
        ARN.TabIndex = 9
        ' 
        ' Label3
        ' 
        Label3.BackColor = System.Drawing.SystemColors.Control
        Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Label3.Location = New System.Drawing.Point(8, 102)
        Label3.Name = "Label3"
        Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label3.Size = New System.Drawing.Size(131, 17)
        Label3.TabIndex = 8
        Label3.Text = "Agent Reference Number"
        ' 
        ' senderType
        ' 
        senderType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        senderType.FormattingEnabled = True
        senderType.Location = New System.Drawing.Point(141, 71)
        senderType.Name = "senderType"
        senderType.Size = New System.Drawing.Size(252, 21)
        senderType.TabIndex = 7
        ' 
        ' ReAuthBtn
        ' 
        ReAuthBtn.Location = New System.Drawing.Point(340, 42)
        ReAuthBtn.Name = "ReAuthBtn"
        ReAuthBtn.Size = New System.Drawing.Size(89, 23)
        ReAuthBtn.TabIndex = 5
        ReAuthBtn.Text = "Re-authorise"
        ReAuthBtn.UseVisualStyleBackColor = True
        ' 
        ' Button1
        ' 
        Button1.Location = New System.Drawing.Point(11, 126)
        Button1.Name = "Button1"
        Button1.Size = New System.Drawing.Size(144, 25)
        Button1.TabIndex = 12
        Button1.Text = "Link VAT Registrations"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Label2
        ' 
        Label2.BackColor = System.Drawing.SystemColors.Control
        Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Label2.Location = New System.Drawing.Point(8, 42)
        Label2.Name = "Label2"
        Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label2.Size = New System.Drawing.Size(121, 32)
        Label2.TabIndex = 2
        Label2.Text = "VAT Pro authorised to interact with HMRC"
        ' 
        ' Label6
        ' 
        Label6.BackColor = System.Drawing.SystemColors.Control
        Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Label6.Location = New System.Drawing.Point(8, 74)
        Label6.Name = "Label6"
        Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label6.Size = New System.Drawing.Size(105, 17)
        Label6.TabIndex = 6
        Label6.Text = "Sender Type"
        ' 
        ' GrantBtn
        ' 
        GrantBtn.Location = New System.Drawing.Point(141, 42)
        GrantBtn.Name = "GrantBtn"
        GrantBtn.Size = New System.Drawing.Size(123, 23)
        GrantBtn.TabIndex = 4
        GrantBtn.Text = "Grant Authorisation"
        GrantBtn.UseVisualStyleBackColor = True
        ' 
        ' senderName
        ' 
        senderName.AcceptsReturn = True
        senderName.BackColor = System.Drawing.SystemColors.Window
        senderName.Cursor = System.Windows.Forms.Cursors.IBeam
        senderName.ForeColor = System.Drawing.SystemColors.WindowText
        senderName.Location = New System.Drawing.Point(141, 16)
        senderName.MaxLength = 50
        senderName.Name = "senderName"
        senderName.RightToLeft = System.Windows.Forms.RightToLeft.No
        senderName.Size = New System.Drawing.Size(291, 20)
        senderName.TabIndex = 1
        ' 
        ' Label1
        ' 
        Label1.BackColor = System.Drawing.SystemColors.Control
        Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Label1.Location = New System.Drawing.Point(8, 19)
        Label1.Name = "Label1"
        Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label1.Size = New System.Drawing.Size(105, 17)
        Label1.TabIndex = 0
        Label1.Text = "Sender Name"
        ' 
        ' lblAuth
        ' 
        lblAuth.Location = New System.Drawing.Point(138, 47)
        lblAuth.Name = "lblAuth"
        lblAuth.Size = New System.Drawing.Size(178, 18)
        lblAuth.TabIndex = 3
        lblAuth.Text = "Authoristation Granted 23/33/2999" & vbCrLf
        ' 
        ' frmSndrs
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(96F, 96F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        BackColor = System.Drawing.SystemColors.Control
        ClientSize = New System.Drawing.Size(454, 281)
        Controls.Add(v)
        Controls.Add(Frame1)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Location = New System.Drawing.Point(18, 83)
        MaximizeBox = False
        MinimizeBox = False
        Name = "frmSndrs"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        ShowInTaskbar = False
        SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Text = "   Senders"
        Frame1.ResumeLayout(False)
        v.ResumeLayout(False)
        v.PerformLayout()
        ResumeLayout(False)
    End Sub
    Public WithEvents DeleteBtn As System.Windows.Forms.Button
    Public WithEvents v As System.Windows.Forms.GroupBox
    Friend WithEvents senderType As System.Windows.Forms.ComboBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents senderName As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GrantBtn As System.Windows.Forms.Button
    Friend WithEvents lblAuth As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ReAuthBtn As System.Windows.Forms.Button
    Friend WithEvents agtAuthBtn As System.Windows.Forms.Button
    Public WithEvents ARN As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
#End Region
End Class
