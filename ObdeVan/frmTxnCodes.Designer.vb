<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTxnCodes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmTxnCodes))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.S_PrintBtn = New System.Windows.Forms.Button()
        Me.S_ExpToExcBtn = New System.Windows.Forms.Button()
        Me.UpdBtn = New System.Windows.Forms.Button()
        Me.lvTxnCodes = New HSDVATControls.SortedLV()
        Me.coltcRef = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDesc = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colNotes = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colEntry = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colAlt = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tcAltRef = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.P_PrintBtn = New System.Windows.Forms.Button()
        Me.P_ExpToExcBtn = New System.Windows.Forms.Button()
        Me.UpdPurBtn = New System.Windows.Forms.Button()
        Me.lvTxnCodesPur = New HSDVATControls.SortedLV()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tcAltRefPur = New System.Windows.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.S_PrintBtn)
        Me.GroupBox1.Controls.Add(Me.S_ExpToExcBtn)
        Me.GroupBox1.Controls.Add(Me.UpdBtn)
        Me.GroupBox1.Controls.Add(Me.lvTxnCodes)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.tcAltRef)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(793, 244)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Sales"
        '
        'S_PrintBtn
        '
        Me.S_PrintBtn.Location = New System.Drawing.Point(692, 210)
        Me.S_PrintBtn.Name = "S_PrintBtn"
        Me.S_PrintBtn.Size = New System.Drawing.Size(95, 23)
        Me.S_PrintBtn.TabIndex = 5
        Me.S_PrintBtn.Text = "Print"
        Me.S_PrintBtn.UseVisualStyleBackColor = True
        '
        'S_ExpToExcBtn
        '
        Me.S_ExpToExcBtn.Location = New System.Drawing.Point(591, 210)
        Me.S_ExpToExcBtn.Name = "S_ExpToExcBtn"
        Me.S_ExpToExcBtn.Size = New System.Drawing.Size(95, 23)
        Me.S_ExpToExcBtn.TabIndex = 4
        Me.S_ExpToExcBtn.Text = "Export To Excel"
        Me.S_ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'UpdBtn
        '
        Me.UpdBtn.Location = New System.Drawing.Point(510, 210)
        Me.UpdBtn.Name = "UpdBtn"
        Me.UpdBtn.Size = New System.Drawing.Size(75, 23)
        Me.UpdBtn.TabIndex = 3
        Me.UpdBtn.Text = "Update"
        Me.UpdBtn.UseVisualStyleBackColor = True
        '
        'lvTxnCodes
        '
        Me.lvTxnCodes.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.coltcRef, Me.colDesc, Me.colNotes, Me.colEntry, Me.colAlt})
        Me.lvTxnCodes.DataRangeCol = -1
        Me.lvTxnCodes.FullRowSelect = True
        Me.lvTxnCodes.GridLines = True
        Me.lvTxnCodes.HideSelection = False
        Me.lvTxnCodes.Location = New System.Drawing.Point(6, 19)
        Me.lvTxnCodes.MultiSelect = False
        Me.lvTxnCodes.Name = "lvTxnCodes"
        Me.lvTxnCodes.Size = New System.Drawing.Size(781, 187)
        Me.lvTxnCodes.TabIndex = 0
        Me.lvTxnCodes.UseCompatibleStateImageBehavior = False
        Me.lvTxnCodes.View = System.Windows.Forms.View.Details
        '
        'coltcRef
        '
        Me.coltcRef.Text = "Code"
        Me.coltcRef.Width = 53
        '
        'colDesc
        '
        Me.colDesc.Text = "Description"
        Me.colDesc.Width = 238
        '
        'colNotes
        '
        Me.colNotes.Text = "Notes"
        Me.colNotes.Width = 178
        '
        'colEntry
        '
        Me.colEntry.Text = "VAT Return Entry"
        Me.colEntry.Width = 181
        '
        'colAlt
        '
        Me.colAlt.Text = "Alternative Code"
        Me.colAlt.Width = 102
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 215)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(85, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Alternative Code"
        '
        'tcAltRef
        '
        Me.tcAltRef.Location = New System.Drawing.Point(97, 212)
        Me.tcAltRef.MaxLength = 100
        Me.tcAltRef.Name = "tcAltRef"
        Me.tcAltRef.Size = New System.Drawing.Size(407, 20)
        Me.tcAltRef.TabIndex = 2
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.P_PrintBtn)
        Me.GroupBox2.Controls.Add(Me.P_ExpToExcBtn)
        Me.GroupBox2.Controls.Add(Me.UpdPurBtn)
        Me.GroupBox2.Controls.Add(Me.lvTxnCodesPur)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.tcAltRefPur)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 262)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(793, 276)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Purchases"
        '
        'P_PrintBtn
        '
        Me.P_PrintBtn.Location = New System.Drawing.Point(692, 247)
        Me.P_PrintBtn.Name = "P_PrintBtn"
        Me.P_PrintBtn.Size = New System.Drawing.Size(95, 23)
        Me.P_PrintBtn.TabIndex = 5
        Me.P_PrintBtn.Text = "Print"
        Me.P_PrintBtn.UseVisualStyleBackColor = True
        '
        'P_ExpToExcBtn
        '
        Me.P_ExpToExcBtn.Location = New System.Drawing.Point(591, 247)
        Me.P_ExpToExcBtn.Name = "P_ExpToExcBtn"
        Me.P_ExpToExcBtn.Size = New System.Drawing.Size(95, 23)
        Me.P_ExpToExcBtn.TabIndex = 4
        Me.P_ExpToExcBtn.Text = "Export To Excel"
        Me.P_ExpToExcBtn.UseVisualStyleBackColor = True
        '
        'UpdPurBtn
        '
        Me.UpdPurBtn.Location = New System.Drawing.Point(510, 247)
        Me.UpdPurBtn.Name = "UpdPurBtn"
        Me.UpdPurBtn.Size = New System.Drawing.Size(75, 23)
        Me.UpdPurBtn.TabIndex = 3
        Me.UpdPurBtn.Text = "Update"
        Me.UpdPurBtn.UseVisualStyleBackColor = True
        '
        'lvTxnCodesPur
        '
        Me.lvTxnCodesPur.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader5})
        Me.lvTxnCodesPur.DataRangeCol = -1
        Me.lvTxnCodesPur.FullRowSelect = True
        Me.lvTxnCodesPur.GridLines = True
        Me.lvTxnCodesPur.HideSelection = False
        Me.lvTxnCodesPur.Location = New System.Drawing.Point(6, 19)
        Me.lvTxnCodesPur.MultiSelect = False
        Me.lvTxnCodesPur.Name = "lvTxnCodesPur"
        Me.lvTxnCodesPur.Size = New System.Drawing.Size(781, 222)
        Me.lvTxnCodesPur.TabIndex = 0
        Me.lvTxnCodesPur.UseCompatibleStateImageBehavior = False
        Me.lvTxnCodesPur.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Code"
        Me.ColumnHeader1.Width = 53
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Description"
        Me.ColumnHeader2.Width = 238
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Notes"
        Me.ColumnHeader3.Width = 178
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "VAT Return Entry"
        Me.ColumnHeader4.Width = 181
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Alternative Code"
        Me.ColumnHeader5.Width = 102
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 252)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Alternative Code"
        '
        'tcAltRefPur
        '
        Me.tcAltRefPur.Location = New System.Drawing.Point(97, 249)
        Me.tcAltRefPur.MaxLength = 100
        Me.tcAltRefPur.Name = "tcAltRefPur"
        Me.tcAltRefPur.Size = New System.Drawing.Size(407, 20)
        Me.tcAltRefPur.TabIndex = 2
        '
        'frmTxnCodes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(817, 550)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTxnCodes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   Transaction Codes"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents UpdBtn As System.Windows.Forms.Button
    Friend WithEvents lvTxnCodes As HSDVATControls.SortedLV
    Friend WithEvents coltcRef As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents colNotes As System.Windows.Forms.ColumnHeader
    Friend WithEvents colEntry As System.Windows.Forms.ColumnHeader
    Friend WithEvents colAlt As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tcAltRef As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents UpdPurBtn As System.Windows.Forms.Button
    Friend WithEvents lvTxnCodesPur As HSDVATControls.SortedLV
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tcAltRefPur As System.Windows.Forms.TextBox
    Friend WithEvents S_PrintBtn As System.Windows.Forms.Button
    Friend WithEvents S_ExpToExcBtn As System.Windows.Forms.Button
    Friend WithEvents P_PrintBtn As System.Windows.Forms.Button
    Friend WithEvents P_ExpToExcBtn As System.Windows.Forms.Button
End Class
