<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDataImportV3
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDataImportV3))
        Me.periodStartDate = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cboVatRegs = New System.Windows.Forms.ComboBox()
        Me.FindCompBtn = New System.Windows.Forms.Button()
        Me.returnDueDate = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.periodEndDate = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.vrn = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CancelBtn = New System.Windows.Forms.Button()
        Me.OKBtn = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.UcFolderWDD3 = New ObdeVan.ucFolderWDD()
        Me.UcFolderWDD2 = New ObdeVan.ucFolderWDD()
        Me.UcFolderWDD1 = New ObdeVan.ucFolderWDD()
        Me.ucfVATRep = New ObdeVan.ucFolder()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'periodStartDate
        '
        Me.periodStartDate.Location = New System.Drawing.Point(588, 12)
        Me.periodStartDate.Name = "periodStartDate"
        Me.periodStartDate.Size = New System.Drawing.Size(100, 20)
        Me.periodStartDate.TabIndex = 17
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(468, 15)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(112, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "VAT Period Start Date"
        '
        'cboVatRegs
        '
        Me.cboVatRegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVatRegs.FormattingEnabled = True
        Me.cboVatRegs.Location = New System.Drawing.Point(107, 12)
        Me.cboVatRegs.Name = "cboVatRegs"
        Me.cboVatRegs.Size = New System.Drawing.Size(316, 21)
        Me.cboVatRegs.TabIndex = 12
        '
        'FindCompBtn
        '
        Me.FindCompBtn.Location = New System.Drawing.Point(205, 34)
        Me.FindCompBtn.Name = "FindCompBtn"
        Me.FindCompBtn.Size = New System.Drawing.Size(218, 23)
        Me.FindCompBtn.TabIndex = 15
        Me.FindCompBtn.Text = "Find VAT Registration"
        Me.FindCompBtn.UseVisualStyleBackColor = True
        '
        'returnDueDate
        '
        Me.returnDueDate.Location = New System.Drawing.Point(588, 58)
        Me.returnDueDate.Name = "returnDueDate"
        Me.returnDueDate.Size = New System.Drawing.Size(100, 20)
        Me.returnDueDate.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 13)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "VAT Reg No"
        '
        'periodEndDate
        '
        Me.periodEndDate.Location = New System.Drawing.Point(588, 35)
        Me.periodEndDate.Name = "periodEndDate"
        Me.periodEndDate.Size = New System.Drawing.Size(100, 20)
        Me.periodEndDate.TabIndex = 19
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(82, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Company Name"
        '
        'vrn
        '
        Me.vrn.Location = New System.Drawing.Point(107, 36)
        Me.vrn.Name = "vrn"
        Me.vrn.ReadOnly = True
        Me.vrn.Size = New System.Drawing.Size(92, 20)
        Me.vrn.TabIndex = 14
        Me.vrn.TabStop = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(468, 39)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(109, 13)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "VAT Period End Date"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(468, 61)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 13)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "VAT Return Due Date"
        '
        'CancelBtn
        '
        Me.CancelBtn.Location = New System.Drawing.Point(609, 403)
        Me.CancelBtn.Name = "CancelBtn"
        Me.CancelBtn.Size = New System.Drawing.Size(79, 28)
        Me.CancelBtn.TabIndex = 24
        Me.CancelBtn.Text = "Cancel"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OKBtn
        '
        Me.OKBtn.Location = New System.Drawing.Point(524, 403)
        Me.OKBtn.Name = "OKBtn"
        Me.OKBtn.Size = New System.Drawing.Size(79, 28)
        Me.OKBtn.TabIndex = 25
        Me.OKBtn.Text = "OK"
        Me.OKBtn.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.UcFolderWDD3)
        Me.GroupBox1.Controls.Add(Me.UcFolderWDD2)
        Me.GroupBox1.Controls.Add(Me.UcFolderWDD1)
        Me.GroupBox1.Location = New System.Drawing.Point(16, 160)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(672, 237)
        Me.GroupBox1.TabIndex = 26
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Intrastat Return File Location"
        '
        'UcFolderWDD3
        '
        Me.UcFolderWDD3.Folder = ""
        Me.UcFolderWDD3.Location = New System.Drawing.Point(6, 160)
        Me.UcFolderWDD3.Name = "UcFolderWDD3"
        Me.UcFolderWDD3.Size = New System.Drawing.Size(660, 70)
        Me.UcFolderWDD3.TabIndex = 2
        '
        'UcFolderWDD2
        '
        Me.UcFolderWDD2.Folder = ""
        Me.UcFolderWDD2.Location = New System.Drawing.Point(6, 90)
        Me.UcFolderWDD2.Name = "UcFolderWDD2"
        Me.UcFolderWDD2.Size = New System.Drawing.Size(660, 70)
        Me.UcFolderWDD2.TabIndex = 1
        '
        'UcFolderWDD1
        '
        Me.UcFolderWDD1.Folder = ""
        Me.UcFolderWDD1.Location = New System.Drawing.Point(6, 19)
        Me.UcFolderWDD1.Name = "UcFolderWDD1"
        Me.UcFolderWDD1.Size = New System.Drawing.Size(660, 71)
        Me.UcFolderWDD1.TabIndex = 0
        '
        'ucfVATRep
        '
        Me.ucfVATRep.Caption = " VAT Reporting File Location "
        Me.ucfVATRep.Folder = ""
        Me.ucfVATRep.Location = New System.Drawing.Point(16, 84)
        Me.ucfVATRep.Name = "ucfVATRep"
        Me.ucfVATRep.Size = New System.Drawing.Size(672, 70)
        Me.ucfVATRep.TabIndex = 22
        '
        'frmDataImportV3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(703, 443)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.OKBtn)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.ucfVATRep)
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
        Me.Name = "frmDataImportV3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Return Data Import"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents periodStartDate As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents cboVatRegs As ComboBox
    Friend WithEvents FindCompBtn As Button
    Friend WithEvents returnDueDate As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents periodEndDate As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents vrn As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents ucfVATRep As ucFolder
    Friend WithEvents CancelBtn As Button
    Friend WithEvents OKBtn As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents UcFolderWDD1 As ucFolderWDD
    Friend WithEvents UcFolderWDD3 As ucFolderWDD
    Friend WithEvents UcFolderWDD2 As ucFolderWDD
End Class
