<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChkVRNRes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChkVRNRes))
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lbl_ProcDate = New System.Windows.Forms.Label
        Me.lbl_requester = New System.Windows.Forms.Label
        Me.lbl_Reference = New System.Windows.Forms.Label
        Me.trgtName = New System.Windows.Forms.TextBox
        Me.trgtNumber = New System.Windows.Forms.TextBox
        Me.trgtAddress = New System.Windows.Forms.TextBox
        Me.trgtPostcode = New System.Windows.Forms.TextBox
        Me.trgtCounrty = New System.Windows.Forms.TextBox
        Me.procDate = New System.Windows.Forms.TextBox
        Me.requester = New System.Windows.Forms.TextBox
        Me.reference = New System.Windows.Forms.TextBox
        Me.Button1 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(566, 247)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(111, 23)
        Me.CancelBtn.TabIndex = 17
        Me.CancelBtn.Text = "Close"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Target Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Target VAT Number"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(45, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Address"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 147)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(52, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Postcode"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 173)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(71, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Country Code"
        '
        'lbl_ProcDate
        '
        Me.lbl_ProcDate.AutoSize = True
        Me.lbl_ProcDate.Location = New System.Drawing.Point(12, 250)
        Me.lbl_ProcDate.Name = "lbl_ProcDate"
        Me.lbl_ProcDate.Size = New System.Drawing.Size(85, 13)
        Me.lbl_ProcDate.TabIndex = 10
        Me.lbl_ProcDate.Text = "Processing Date"
        '
        'lbl_requester
        '
        Me.lbl_requester.AutoSize = True
        Me.lbl_requester.Location = New System.Drawing.Point(12, 199)
        Me.lbl_requester.Name = "lbl_requester"
        Me.lbl_requester.Size = New System.Drawing.Size(74, 13)
        Me.lbl_requester.TabIndex = 12
        Me.lbl_requester.Text = "Requested By"
        '
        'lbl_Reference
        '
        Me.lbl_Reference.AutoSize = True
        Me.lbl_Reference.Location = New System.Drawing.Point(12, 224)
        Me.lbl_Reference.Name = "lbl_Reference"
        Me.lbl_Reference.Size = New System.Drawing.Size(105, 13)
        Me.lbl_Reference.TabIndex = 14
        Me.lbl_Reference.Text = "Consultation Number"
        '
        'trgtName
        '
        Me.trgtName.Location = New System.Drawing.Point(139, 9)
        Me.trgtName.Name = "trgtName"
        Me.trgtName.ReadOnly = True
        Me.trgtName.Size = New System.Drawing.Size(421, 20)
        Me.trgtName.TabIndex = 1
        Me.trgtName.TabStop = False
        '
        'trgtNumber
        '
        Me.trgtNumber.Location = New System.Drawing.Point(139, 35)
        Me.trgtNumber.Name = "trgtNumber"
        Me.trgtNumber.ReadOnly = True
        Me.trgtNumber.Size = New System.Drawing.Size(200, 20)
        Me.trgtNumber.TabIndex = 3
        Me.trgtNumber.TabStop = False
        '
        'trgtAddress
        '
        Me.trgtAddress.Location = New System.Drawing.Point(139, 61)
        Me.trgtAddress.Multiline = True
        Me.trgtAddress.Name = "trgtAddress"
        Me.trgtAddress.ReadOnly = True
        Me.trgtAddress.Size = New System.Drawing.Size(421, 77)
        Me.trgtAddress.TabIndex = 5
        Me.trgtAddress.TabStop = False
        '
        'trgtPostcode
        '
        Me.trgtPostcode.Location = New System.Drawing.Point(139, 144)
        Me.trgtPostcode.Name = "trgtPostcode"
        Me.trgtPostcode.ReadOnly = True
        Me.trgtPostcode.Size = New System.Drawing.Size(133, 20)
        Me.trgtPostcode.TabIndex = 7
        Me.trgtPostcode.TabStop = False
        '
        'trgtCounrty
        '
        Me.trgtCounrty.Location = New System.Drawing.Point(139, 170)
        Me.trgtCounrty.Name = "trgtCounrty"
        Me.trgtCounrty.ReadOnly = True
        Me.trgtCounrty.Size = New System.Drawing.Size(65, 20)
        Me.trgtCounrty.TabIndex = 9
        Me.trgtCounrty.TabStop = False
        '
        'procDate
        '
        Me.procDate.Location = New System.Drawing.Point(139, 247)
        Me.procDate.Name = "procDate"
        Me.procDate.ReadOnly = True
        Me.procDate.Size = New System.Drawing.Size(200, 20)
        Me.procDate.TabIndex = 11
        Me.procDate.TabStop = False
        '
        'requester
        '
        Me.requester.Location = New System.Drawing.Point(139, 196)
        Me.requester.Name = "requester"
        Me.requester.ReadOnly = True
        Me.requester.Size = New System.Drawing.Size(200, 20)
        Me.requester.TabIndex = 13
        Me.requester.TabStop = False
        '
        'reference
        '
        Me.reference.Location = New System.Drawing.Point(139, 221)
        Me.reference.Name = "reference"
        Me.reference.ReadOnly = True
        Me.reference.Size = New System.Drawing.Size(200, 20)
        Me.reference.TabIndex = 15
        Me.reference.TabStop = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(566, 9)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(111, 23)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Print"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'frmChkVRNRes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(688, 281)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.reference)
        Me.Controls.Add(Me.requester)
        Me.Controls.Add(Me.procDate)
        Me.Controls.Add(Me.trgtCounrty)
        Me.Controls.Add(Me.trgtPostcode)
        Me.Controls.Add(Me.trgtAddress)
        Me.Controls.Add(Me.trgtNumber)
        Me.Controls.Add(Me.trgtName)
        Me.Controls.Add(Me.lbl_Reference)
        Me.Controls.Add(Me.lbl_requester)
        Me.Controls.Add(Me.lbl_ProcDate)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CancelBtn)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmChkVRNRes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check VAT Number"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lbl_ProcDate As System.Windows.Forms.Label
    Friend WithEvents lbl_requester As System.Windows.Forms.Label
    Friend WithEvents lbl_Reference As System.Windows.Forms.Label
    Friend WithEvents trgtName As System.Windows.Forms.TextBox
    Friend WithEvents trgtNumber As System.Windows.Forms.TextBox
    Friend WithEvents trgtAddress As System.Windows.Forms.TextBox
    Friend WithEvents trgtPostcode As System.Windows.Forms.TextBox
    Friend WithEvents trgtCounrty As System.Windows.Forms.TextBox
    Friend WithEvents procDate As System.Windows.Forms.TextBox
    Friend WithEvents requester As System.Windows.Forms.TextBox
    Friend WithEvents reference As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
End Class
