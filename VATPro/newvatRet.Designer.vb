<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class newvatRet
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(newvatRet))
        Me.cboVatRegs = New System.Windows.Forms.ComboBox()
        Me.FindCompBtn = New System.Windows.Forms.Button()
        Me.returnDueDate = New System.Windows.Forms.TextBox()
        Me.periodEndDate = New System.Windows.Forms.TextBox()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.periodStartDate = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'cboVatRegs
        '
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Location = New System.Drawing.Point(111, 12)
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(227, 21)
        Me.cboVatRegs.TabIndex = 1
        '
        'FindCompBtn
        '
        Me.FindCompBtn.Location = New System.Drawing.Point(209, 34)
        Me.FindCompBtn.Name = "FindCompBtn"
        Me.FindCompBtn.Size = New System.Drawing.Size(129, 23)
        Me.FindCompBtn.TabIndex = 4
        Me.FindCompBtn.Text = "Find VAT Registration"
        Me.FindCompBtn.UseVisualStyleBackColor = True
        '
        'returnDueDate
        '
        Me.returnDueDate.Location = New System.Drawing.Point(467, 58)
        Me.returnDueDate.Name = "returnDueDate"
        Me.returnDueDate.Size = New System.Drawing.Size(100, 20)
        Me.returnDueDate.TabIndex = 10
        '
        'periodEndDate
        '
        Me.periodEndDate.Location = New System.Drawing.Point(467, 35)
        Me.periodEndDate.Name = "periodEndDate"
        Me.periodEndDate.Size = New System.Drawing.Size(100, 20)
        Me.periodEndDate.TabIndex = 8
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(111, 36)
        Me.vrn.Name = "vrn"
        Me.vrn.ReadOnly = True
        Me.vrn.Size = New System.Drawing.Size(92, 20)
        Me.vrn.TabIndex = 3
        Me.vrn.TabStop = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(347, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 13)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "VAT Return Due Date"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(347, 39)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "VAT Period End Date"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(17, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Company Name"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "VAT Reg No"
        '
        'periodStartDate
        '
        Me.periodStartDate.Location = New System.Drawing.Point(467, 12)
        Me.periodStartDate.Name = "periodStartDate"
        Me.periodStartDate.Size = New System.Drawing.Size(100, 20)
        Me.periodStartDate.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(347, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "VAT Period Start Date"
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(411, 84)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(75, 23)
        Me.OKBtn.TabIndex = 11
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(492, 84)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(75, 23)
        Me.CancelBtn.TabIndex = 12
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'newvatRet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(592, 121)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.periodStartDate)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cboVatRegs)
        Me.Controls.Add(Me.FindCompBtn)
        Me.Controls.Add(Me.returnDueDate)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.periodEndDate)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.vrn)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label6)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "newvatRet"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Return"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents returnDueDate As System.Windows.Forms.TextBox
    Friend WithEvents periodEndDate As System.Windows.Forms.TextBox
    Friend WithEvents vrn As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FindCompBtn As System.Windows.Forms.Button
    Friend WithEvents cboVatRegs As System.Windows.Forms.ComboBox
    Friend WithEvents periodStartDate As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents OKBtn As System.Windows.Forms.Button
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
End Class
