<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddInFunct
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso Not (components Is Nothing) Then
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddInFunct))
        Me.SortedLV1 = New HSDVATControls.SortedLV()
        Me.colEnab = New System.Windows.Forms.ColumnHeader()
        Me.colDesc = New System.Windows.Forms.ColumnHeader()
        Me.colPur = New System.Windows.Forms.ColumnHeader()
        Me.colSales = New System.Windows.Forms.ColumnHeader()
        Me.colVatRet = New System.Windows.Forms.ColumnHeader()
        Me.CloseBtn = New System.Windows.Forms.Button()
        Me.chkPFPurchases = New System.Windows.Forms.CheckBox()
        Me.chkPFSales = New System.Windows.Forms.CheckBox()
        Me.chkPFVATRets = New System.Windows.Forms.CheckBox()
        Me.EditCMBtn = New System.Windows.Forms.Button()
        Me.gbExcel = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkIDF = New System.Windows.Forms.CheckBox()
        Me.DateFormat = New System.Windows.Forms.TextBox()
        Me.gbDIFT = New System.Windows.Forms.GroupBox()
        Me.optXML = New System.Windows.Forms.RadioButton()
        Me.optCSV = New System.Windows.Forms.RadioButton()
        Me.optXLS = New System.Windows.Forms.RadioButton()
        Me.ViewImpTempBtn = New System.Windows.Forms.Button()
        Me.TxnCodeBtn = New System.Windows.Forms.Button()
        Me.gbExcel.SuspendLayout()
        Me.gbDIFT.SuspendLayout()
        Me.SuspendLayout()
        '
        'SortedLV1
        '
        Me.SortedLV1.CheckBoxes = True
        Me.SortedLV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colEnab, Me.colDesc, Me.colPur, Me.colSales, Me.colVatRet})
        Me.SortedLV1.DataRangeCol = -1
        Me.SortedLV1.FullRowSelect = True
        Me.SortedLV1.GridLines = True
        Me.SortedLV1.HideSelection = False
        Me.SortedLV1.Location = New System.Drawing.Point(47, 42)
        Me.SortedLV1.MultiSelect = False
        Me.SortedLV1.Name = "SortedLV1"
        Me.SortedLV1.Size = New System.Drawing.Size(590, 263)
        Me.SortedLV1.TabIndex = 0
        Me.SortedLV1.UseCompatibleStateImageBehavior = False
        Me.SortedLV1.View = System.Windows.Forms.View.Details
        '
        'colEnab
        '
        Me.colEnab.Text = "Enabled"
        Me.colEnab.Width = 51
        '
        'colDesc
        '
        Me.colDesc.Text = "Description"
        Me.colDesc.Width = 319
        '
        'colPur
        '
        Me.colPur.Text = "Purchases"
        Me.colPur.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colPur.Width = 68
        '
        'colSales
        '
        Me.colSales.Text = "Sales"
        Me.colSales.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colSales.Width = 45
        '
        'colVatRet
        '
        Me.colVatRet.Text = "VAT Returns"
        Me.colVatRet.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.colVatRet.Width = 78
        '
        'CloseBtn
        '
        Me.CloseBtn.Location = New System.Drawing.Point(491, 449)
        Me.CloseBtn.Name = "CloseBtn"
        Me.CloseBtn.Size = New System.Drawing.Size(146, 31)
        Me.CloseBtn.TabIndex = 9
        Me.CloseBtn.Text = "Close"
        Me.CloseBtn.UseVisualStyleBackColor = True
        '
        'chkPFPurchases
        '
        Me.chkPFPurchases.AutoSize = True
        Me.chkPFPurchases.Location = New System.Drawing.Point(47, 326)
        Me.chkPFPurchases.Name = "chkPFPurchases"
        Me.chkPFPurchases.Size = New System.Drawing.Size(338, 17)
        Me.chkPFPurchases.TabIndex = 1
        Me.chkPFPurchases.Text = "Display 'Processing Functions' button on Purchases Import Screen"
        Me.chkPFPurchases.UseVisualStyleBackColor = True
        '
        'chkPFSales
        '
        Me.chkPFSales.AutoSize = True
        Me.chkPFSales.Location = New System.Drawing.Point(47, 359)
        Me.chkPFSales.Name = "chkPFSales"
        Me.chkPFSales.Size = New System.Drawing.Size(314, 17)
        Me.chkPFSales.TabIndex = 2
        Me.chkPFSales.Text = "Display 'Processing Functions' button on Sales Import Screen"
        Me.chkPFSales.UseVisualStyleBackColor = True
        '
        'chkPFVATRets
        '
        Me.chkPFVATRets.AutoSize = True
        Me.chkPFVATRets.Location = New System.Drawing.Point(47, 392)
        Me.chkPFVATRets.Name = "chkPFVATRets"
        Me.chkPFVATRets.Size = New System.Drawing.Size(344, 17)
        Me.chkPFVATRets.TabIndex = 3
        Me.chkPFVATRets.Text = "Display 'Processing Functions' button on VAT Return Import Screen"
        Me.chkPFVATRets.UseVisualStyleBackColor = True
        '
        'EditCMBtn
        '
        Me.EditCMBtn.Location = New System.Drawing.Point(491, 367)
        Me.EditCMBtn.Name = "EditCMBtn"
        Me.EditCMBtn.Size = New System.Drawing.Size(146, 31)
        Me.EditCMBtn.TabIndex = 7
        Me.EditCMBtn.Text = "Edit Column Mappings"
        Me.EditCMBtn.UseVisualStyleBackColor = True
        '
        'gbExcel
        '
        Me.gbExcel.Controls.Add(Me.Label7)
        Me.gbExcel.Controls.Add(Me.chkIDF)
        Me.gbExcel.Controls.Add(Me.DateFormat)
        Me.gbExcel.Location = New System.Drawing.Point(47, 478)
        Me.gbExcel.Name = "gbExcel"
        Me.gbExcel.Size = New System.Drawing.Size(423, 52)
        Me.gbExcel.TabIndex = 5
        Me.gbExcel.TabStop = False
        Me.gbExcel.Text = " File Import Options "
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(198, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 13)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "CSV date format"
        '
        'chkIDF
        '
        Me.chkIDF.BackColor = System.Drawing.SystemColors.Control
        Me.chkIDF.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIDF.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIDF.Location = New System.Drawing.Point(6, 19)
        Me.chkIDF.Name = "chkIDF"
        Me.chkIDF.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIDF.Size = New System.Drawing.Size(204, 17)
        Me.chkIDF.TabIndex = 0
        Me.chkIDF.Text = "Excel dates are formatted as text"
        Me.chkIDF.UseVisualStyleBackColor = False
        '
        'DateFormat
        '
        Me.DateFormat.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
        Me.DateFormat.Location = New System.Drawing.Point(293, 18)
        Me.DateFormat.MaxLength = 50
        Me.DateFormat.Name = "DateFormat"
        Me.DateFormat.Size = New System.Drawing.Size(112, 20)
        Me.DateFormat.TabIndex = 2
        '
        'gbDIFT
        '
        Me.gbDIFT.Controls.Add(Me.optXML)
        Me.gbDIFT.Controls.Add(Me.optCSV)
        Me.gbDIFT.Controls.Add(Me.optXLS)
        Me.gbDIFT.Location = New System.Drawing.Point(47, 425)
        Me.gbDIFT.Name = "gbDIFT"
        Me.gbDIFT.Size = New System.Drawing.Size(338, 47)
        Me.gbDIFT.TabIndex = 4
        Me.gbDIFT.TabStop = False
        Me.gbDIFT.Text = " Default Import File Type "
        '
        'optXML
        '
        Me.optXML.AutoSize = True
        Me.optXML.Location = New System.Drawing.Point(201, 20)
        Me.optXML.Name = "optXML"
        Me.optXML.Size = New System.Drawing.Size(47, 17)
        Me.optXML.TabIndex = 2
        Me.optXML.TabStop = True
        Me.optXML.Text = "XML"
        Me.optXML.UseVisualStyleBackColor = True
        '
        'optCSV
        '
        Me.optCSV.AutoSize = True
        Me.optCSV.Location = New System.Drawing.Point(134, 19)
        Me.optCSV.Name = "optCSV"
        Me.optCSV.Size = New System.Drawing.Size(46, 17)
        Me.optCSV.TabIndex = 1
        Me.optCSV.TabStop = True
        Me.optCSV.Text = "CSV"
        Me.optCSV.UseVisualStyleBackColor = True
        '
        'optXLS
        '
        Me.optXLS.AutoSize = True
        Me.optXLS.Location = New System.Drawing.Point(14, 19)
        Me.optXLS.Name = "optXLS"
        Me.optXLS.Size = New System.Drawing.Size(114, 17)
        Me.optXLS.TabIndex = 0
        Me.optXLS.TabStop = True
        Me.optXLS.Text = "Excel Spreadsheet"
        Me.optXLS.UseVisualStyleBackColor = True
        '
        'ViewImpTempBtn
        '
        Me.ViewImpTempBtn.Location = New System.Drawing.Point(491, 326)
        Me.ViewImpTempBtn.Name = "ViewImpTempBtn"
        Me.ViewImpTempBtn.Size = New System.Drawing.Size(146, 31)
        Me.ViewImpTempBtn.TabIndex = 6
        Me.ViewImpTempBtn.Text = "View Import Templates"
        Me.ViewImpTempBtn.UseVisualStyleBackColor = True
        '
        'TxnCodeBtn
        '
        Me.TxnCodeBtn.Location = New System.Drawing.Point(491, 408)
        Me.TxnCodeBtn.Name = "TxnCodeBtn"
        Me.TxnCodeBtn.Size = New System.Drawing.Size(146, 31)
        Me.TxnCodeBtn.TabIndex = 8
        Me.TxnCodeBtn.Text = "Transaction Codes"
        Me.TxnCodeBtn.UseVisualStyleBackColor = True
        '
        'frmAddInFunct
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(694, 542)
        Me.Controls.Add(Me.TxnCodeBtn)
        Me.Controls.Add(Me.ViewImpTempBtn)
        Me.Controls.Add(Me.gbDIFT)
        Me.Controls.Add(Me.EditCMBtn)
        Me.Controls.Add(Me.chkPFVATRets)
        Me.Controls.Add(Me.chkPFSales)
        Me.Controls.Add(Me.chkPFPurchases)
        Me.Controls.Add(Me.CloseBtn)
        Me.Controls.Add(Me.SortedLV1)
        Me.Controls.Add(Me.gbExcel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddInFunct"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Import Processing Functions"
        Me.gbExcel.ResumeLayout(False)
        Me.gbExcel.PerformLayout()
        Me.gbDIFT.ResumeLayout(False)
        Me.gbDIFT.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SortedLV1 As HSDVATControls.SortedLV
    Friend WithEvents colDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents colPur As System.Windows.Forms.ColumnHeader
    Friend WithEvents colSales As System.Windows.Forms.ColumnHeader
    Friend WithEvents colVatRet As System.Windows.Forms.ColumnHeader
    Friend WithEvents CloseBtn As System.Windows.Forms.Button
    Friend WithEvents colEnab As System.Windows.Forms.ColumnHeader
    Public WithEvents chkPFPurchases As System.Windows.Forms.CheckBox
    Public WithEvents chkPFSales As System.Windows.Forms.CheckBox
    Public WithEvents chkPFVATRets As System.Windows.Forms.CheckBox
    Friend WithEvents EditCMBtn As Button
    Friend WithEvents gbExcel As GroupBox
    Friend WithEvents Label7 As Label
    Public WithEvents chkIDF As CheckBox
    Friend WithEvents DateFormat As TextBox
    Friend WithEvents gbDIFT As GroupBox
    Public WithEvents optXML As RadioButton
    Public WithEvents optCSV As RadioButton
    Public WithEvents optXLS As RadioButton
    Friend WithEvents ViewImpTempBtn As Button
    Friend WithEvents TxnCodeBtn As Button
End Class
