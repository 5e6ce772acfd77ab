<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class mainMenu
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public CDGOpen As System.Windows.Forms.OpenFileDialog

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(mainMenu))
        Me.CDGOpen = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATProcessingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectRegistrationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurchasesAndSalesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATRetPRocTSI = New System.Windows.Forms.ToolStripMenuItem()
        Me.SubmissionHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PurchaseInvoicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SalesInvoicesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RetrieveDataFromHMRCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ObligationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATReturnsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATLiabilitiesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATPaymentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATNumberCheckToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicationSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FileLocationsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportProcessingFunctionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProxySettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AdvancedSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATRegistrationsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.SenderDetailsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ApplicationAddInsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VATRegAndSenderRecordsQuickStartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RemoveImportedDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.BackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RestoreFromBackupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RevokeLicenseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TestHeadersToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.vatRetBtn = New System.Windows.Forms.Button()
        Me.SalesBtn = New System.Windows.Forms.Button()
        Me.PurchaseBtn = New System.Windows.Forms.Button()
        Me.SnPOpnDlg = New System.Windows.Forms.OpenFileDialog()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PrcNSlsBtn = New System.Windows.Forms.Button()
        Me.SubHistBtn = New System.Windows.Forms.Button()
        Me.SelRegBtn = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DR_ObligBtn = New System.Windows.Forms.Button()
        Me.DR_VATRetBtn = New System.Windows.Forms.Button()
        Me.DR_LiabBtn = New System.Windows.Forms.Button()
        Me.DR_PaytBtn = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.AppSetBtn = New System.Windows.Forms.Button()
        Me.VATRegBtn = New System.Windows.Forms.Button()
        Me.SndrBtn = New System.Windows.Forms.Button()
        Me.AddInsBtn = New System.Windows.Forms.Button()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.selVRdetslbl = New System.Windows.Forms.ToolStripStatusLabel()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 345)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(0, 13)
        Me.Label1.TabIndex = 3
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.VATProcessingToolStripMenuItem, Me.RetrieveDataFromHMRCToolStripMenuItem, Me.SetupToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.ToolStripMenuItem1})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(658, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(93, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'VATProcessingToolStripMenuItem
        '
        Me.VATProcessingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectRegistrationToolStripMenuItem, Me.PurchasesAndSalesToolStripMenuItem, Me.VATRetPRocTSI, Me.SubmissionHistoryToolStripMenuItem, Me.PurchaseInvoicesToolStripMenuItem, Me.SalesInvoicesToolStripMenuItem})
        Me.VATProcessingToolStripMenuItem.Name = "VATProcessingToolStripMenuItem"
        Me.VATProcessingToolStripMenuItem.Size = New System.Drawing.Size(98, 20)
        Me.VATProcessingToolStripMenuItem.Text = "&VAT Processing"
        '
        'SelectRegistrationToolStripMenuItem
        '
        Me.SelectRegistrationToolStripMenuItem.Name = "SelectRegistrationToolStripMenuItem"
        Me.SelectRegistrationToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SelectRegistrationToolStripMenuItem.Text = "&Select Registration"
        '
        'PurchasesAndSalesToolStripMenuItem
        '
        Me.PurchasesAndSalesToolStripMenuItem.Name = "PurchasesAndSalesToolStripMenuItem"
        Me.PurchasesAndSalesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.PurchasesAndSalesToolStripMenuItem.Text = "Purchases &and Sales"
        '
        'VATRetPRocTSI
        '
        Me.VATRetPRocTSI.Name = "VATRetPRocTSI"
        Me.VATRetPRocTSI.Size = New System.Drawing.Size(179, 22)
        Me.VATRetPRocTSI.Text = "VAT &Returns"
        '
        'SubmissionHistoryToolStripMenuItem
        '
        Me.SubmissionHistoryToolStripMenuItem.Name = "SubmissionHistoryToolStripMenuItem"
        Me.SubmissionHistoryToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SubmissionHistoryToolStripMenuItem.Text = "Submission &History"
        '
        'PurchaseInvoicesToolStripMenuItem
        '
        Me.PurchaseInvoicesToolStripMenuItem.Name = "PurchaseInvoicesToolStripMenuItem"
        Me.PurchaseInvoicesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.PurchaseInvoicesToolStripMenuItem.Text = "&Purchase Invoices"
        Me.PurchaseInvoicesToolStripMenuItem.Visible = False
        '
        'SalesInvoicesToolStripMenuItem
        '
        Me.SalesInvoicesToolStripMenuItem.Name = "SalesInvoicesToolStripMenuItem"
        Me.SalesInvoicesToolStripMenuItem.Size = New System.Drawing.Size(179, 22)
        Me.SalesInvoicesToolStripMenuItem.Text = "&Sales Invoices"
        Me.SalesInvoicesToolStripMenuItem.Visible = False
        '
        'RetrieveDataFromHMRCToolStripMenuItem
        '
        Me.RetrieveDataFromHMRCToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ObligationsToolStripMenuItem, Me.VATReturnsToolStripMenuItem, Me.VATLiabilitiesToolStripMenuItem, Me.VATPaymentsToolStripMenuItem, Me.VATNumberCheckToolStripMenuItem})
        Me.RetrieveDataFromHMRCToolStripMenuItem.DropDownItems.Add("VAT P&enalties", Nothing, AddressOf VATPenaltiesToolStripMenuItem_Click)
        Me.RetrieveDataFromHMRCToolStripMenuItem.Name = "RetrieveDataFromHMRCToolStripMenuItem"
        Me.RetrieveDataFromHMRCToolStripMenuItem.Size = New System.Drawing.Size(129, 20)
        Me.RetrieveDataFromHMRCToolStripMenuItem.Text = "HMRC Data &Retrieval"
        '
        'ObligationsToolStripMenuItem
        '
        Me.ObligationsToolStripMenuItem.Name = "ObligationsToolStripMenuItem"
        Me.ObligationsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.ObligationsToolStripMenuItem.Text = "VAT &Obligations"
        '
        'VATReturnsToolStripMenuItem
        '
        Me.VATReturnsToolStripMenuItem.Name = "VATReturnsToolStripMenuItem"
        Me.VATReturnsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.VATReturnsToolStripMenuItem.Text = "VAT &Returns"
        '
        'VATLiabilitiesToolStripMenuItem
        '
        Me.VATLiabilitiesToolStripMenuItem.Name = "VATLiabilitiesToolStripMenuItem"
        Me.VATLiabilitiesToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.VATLiabilitiesToolStripMenuItem.Text = "VAT &Liabilities"
        '
        'VATPaymentsToolStripMenuItem
        '
        Me.VATPaymentsToolStripMenuItem.Name = "VATPaymentsToolStripMenuItem"
        Me.VATPaymentsToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.VATPaymentsToolStripMenuItem.Text = "VAT &Payments"
        '
        'VATNumberCheckToolStripMenuItem
        '
        Me.VATNumberCheckToolStripMenuItem.Name = "VATNumberCheckToolStripMenuItem"
        Me.VATNumberCheckToolStripMenuItem.Size = New System.Drawing.Size(176, 22)
        Me.VATNumberCheckToolStripMenuItem.Text = "VAT &Number Check"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ApplicationSettingsToolStripMenuItem, Me.VATRegistrationsToolStripMenuItem1, Me.SenderDetailsToolStripMenuItem1, Me.ApplicationAddInsToolStripMenuItem})
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.SetupToolStripMenuItem.Text = "&Setup"
        '
        'ApplicationSettingsToolStripMenuItem
        '
        Me.ApplicationSettingsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileLocationsToolStripMenuItem, Me.ImportProcessingFunctionsToolStripMenuItem, Me.ProxySettingsToolStripMenuItem, Me.AdvancedSettingsToolStripMenuItem})
        Me.ApplicationSettingsToolStripMenuItem.Name = "ApplicationSettingsToolStripMenuItem"
        Me.ApplicationSettingsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ApplicationSettingsToolStripMenuItem.Text = "Application Settings"
        '
        'FileLocationsToolStripMenuItem
        '
        Me.FileLocationsToolStripMenuItem.Name = "FileLocationsToolStripMenuItem"
        Me.FileLocationsToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.FileLocationsToolStripMenuItem.Text = "&File Locations"
        '
        'ImportProcessingFunctionsToolStripMenuItem
        '
        Me.ImportProcessingFunctionsToolStripMenuItem.Name = "ImportProcessingFunctionsToolStripMenuItem"
        Me.ImportProcessingFunctionsToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ImportProcessingFunctionsToolStripMenuItem.Text = "&Import Processing Functions"
        '
        'ProxySettingsToolStripMenuItem
        '
        Me.ProxySettingsToolStripMenuItem.Name = "ProxySettingsToolStripMenuItem"
        Me.ProxySettingsToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.ProxySettingsToolStripMenuItem.Text = "&Proxy Settings"
        '
        'AdvancedSettingsToolStripMenuItem
        '
        Me.AdvancedSettingsToolStripMenuItem.Name = "AdvancedSettingsToolStripMenuItem"
        Me.AdvancedSettingsToolStripMenuItem.Size = New System.Drawing.Size(225, 22)
        Me.AdvancedSettingsToolStripMenuItem.Text = "Advanced Settings"
        '
        'VATRegistrationsToolStripMenuItem1
        '
        Me.VATRegistrationsToolStripMenuItem1.Name = "VATRegistrationsToolStripMenuItem1"
        Me.VATRegistrationsToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.VATRegistrationsToolStripMenuItem1.Text = "VAT &Registrations"
        '
        'SenderDetailsToolStripMenuItem1
        '
        Me.SenderDetailsToolStripMenuItem1.Name = "SenderDetailsToolStripMenuItem1"
        Me.SenderDetailsToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.SenderDetailsToolStripMenuItem1.Text = "&Sender Details"
        '
        'ApplicationAddInsToolStripMenuItem
        '
        Me.ApplicationAddInsToolStripMenuItem.Name = "ApplicationAddInsToolStripMenuItem"
        Me.ApplicationAddInsToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.ApplicationAddInsToolStripMenuItem.Text = "Application &Add-Ins"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VATRegAndSenderRecordsQuickStartToolStripMenuItem, Me.ToolStripSeparator1, Me.RemoveImportedDataToolStripMenuItem, Me.ToolStripSeparator2, Me.BackupToolStripMenuItem, Me.RestoreFromBackupToolStripMenuItem, Me.ToolStripSeparator3, Me.RevokeLicenseToolStripMenuItem, Me.TestHeadersToolStripMenuItem})
        Me.ToolsToolStripMenuItem.DropDownItems.Add("Test &Agent Authorisation", Nothing, AddressOf TestAgentAuthToolStripMenuItem_Click)
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'VATRegAndSenderRecordsQuickStartToolStripMenuItem
        '
        Me.VATRegAndSenderRecordsQuickStartToolStripMenuItem.Name = "VATRegAndSenderRecordsQuickStartToolStripMenuItem"
        Me.VATRegAndSenderRecordsQuickStartToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.VATRegAndSenderRecordsQuickStartToolStripMenuItem.Text = "VAT Reg and Sender &Quick Start"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(236, 6)
        '
        'RemoveImportedDataToolStripMenuItem
        '
        Me.RemoveImportedDataToolStripMenuItem.Name = "RemoveImportedDataToolStripMenuItem"
        Me.RemoveImportedDataToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.RemoveImportedDataToolStripMenuItem.Text = "&Remove Imported Data"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(236, 6)
        '
        'BackupToolStripMenuItem
        '
        Me.BackupToolStripMenuItem.Name = "BackupToolStripMenuItem"
        Me.BackupToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.BackupToolStripMenuItem.Text = "&Backup"
        '
        'RestoreFromBackupToolStripMenuItem
        '
        Me.RestoreFromBackupToolStripMenuItem.Name = "RestoreFromBackupToolStripMenuItem"
        Me.RestoreFromBackupToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.RestoreFromBackupToolStripMenuItem.Text = "&Restore from backup"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(236, 6)
        '
        'RevokeLicenseToolStripMenuItem
        '
        Me.RevokeLicenseToolStripMenuItem.Name = "RevokeLicenseToolStripMenuItem"
        Me.RevokeLicenseToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.RevokeLicenseToolStripMenuItem.Text = "Revoke &License"
        '
        'TestHeadersToolStripMenuItem
        '
        Me.TestHeadersToolStripMenuItem.Name = "TestHeadersToolStripMenuItem"
        Me.TestHeadersToolStripMenuItem.Size = New System.Drawing.Size(239, 22)
        Me.TestHeadersToolStripMenuItem.Text = "Test Headers"
        Me.TestHeadersToolStripMenuItem.Visible = False
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(44, 20)
        Me.ToolStripMenuItem1.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(107, 22)
        Me.AboutToolStripMenuItem.Text = "&About"
        '
        'vatRetBtn
        '
        Me.vatRetBtn.Location = New System.Drawing.Point(28, 158)
        Me.vatRetBtn.Name = "vatRetBtn"
        Me.vatRetBtn.Size = New System.Drawing.Size(110, 42)
        Me.vatRetBtn.TabIndex = 2
        Me.vatRetBtn.Text = "VAT Returns"
        Me.vatRetBtn.UseVisualStyleBackColor = True
        '
        'SalesBtn
        '
        Me.SalesBtn.Location = New System.Drawing.Point(135, 336)
        Me.SalesBtn.Name = "SalesBtn"
        Me.SalesBtn.Size = New System.Drawing.Size(106, 22)
        Me.SalesBtn.TabIndex = 2
        Me.SalesBtn.Text = "Sales"
        Me.SalesBtn.UseVisualStyleBackColor = True
        Me.SalesBtn.Visible = False
        '
        'PurchaseBtn
        '
        Me.PurchaseBtn.Location = New System.Drawing.Point(12, 336)
        Me.PurchaseBtn.Name = "PurchaseBtn"
        Me.PurchaseBtn.Size = New System.Drawing.Size(106, 22)
        Me.PurchaseBtn.TabIndex = 1
        Me.PurchaseBtn.Text = "Purchases"
        Me.PurchaseBtn.UseVisualStyleBackColor = True
        Me.PurchaseBtn.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PrcNSlsBtn)
        Me.GroupBox1.Controls.Add(Me.SubHistBtn)
        Me.GroupBox1.Controls.Add(Me.SelRegBtn)
        Me.GroupBox1.Controls.Add(Me.vatRetBtn)
        Me.GroupBox1.Location = New System.Drawing.Point(37, 50)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(166, 280)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "VAT Processing"
        '
        'PrcNSlsBtn
        '
        Me.PrcNSlsBtn.Location = New System.Drawing.Point(28, 94)
        Me.PrcNSlsBtn.Name = "PrcNSlsBtn"
        Me.PrcNSlsBtn.Size = New System.Drawing.Size(110, 42)
        Me.PrcNSlsBtn.TabIndex = 1
        Me.PrcNSlsBtn.Text = "Purchases and Sales"
        Me.PrcNSlsBtn.UseVisualStyleBackColor = True
        Me.PrcNSlsBtn.Visible = False
        '
        'SubHistBtn
        '
        Me.SubHistBtn.Location = New System.Drawing.Point(28, 222)
        Me.SubHistBtn.Name = "SubHistBtn"
        Me.SubHistBtn.Size = New System.Drawing.Size(110, 42)
        Me.SubHistBtn.TabIndex = 3
        Me.SubHistBtn.Text = "Submission History"
        Me.SubHistBtn.UseVisualStyleBackColor = True
        '
        'SelRegBtn
        '
        Me.SelRegBtn.Location = New System.Drawing.Point(28, 30)
        Me.SelRegBtn.Name = "SelRegBtn"
        Me.SelRegBtn.Size = New System.Drawing.Size(110, 42)
        Me.SelRegBtn.TabIndex = 0
        Me.SelRegBtn.Text = "Select Registration"
        Me.SelRegBtn.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.DR_ObligBtn)
        Me.GroupBox2.Controls.Add(Me.DR_VATRetBtn)
        Me.GroupBox2.Controls.Add(Me.DR_LiabBtn)
        Me.GroupBox2.Controls.Add(Me.DR_PaytBtn)
        Me.GroupBox2.Location = New System.Drawing.Point(240, 50)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(166, 280)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "HMRC Data Retrieval"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(28, 222)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(110, 42)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "VAT Number Check"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DR_ObligBtn
        '
        Me.DR_ObligBtn.Location = New System.Drawing.Point(28, 30)
        Me.DR_ObligBtn.Name = "DR_ObligBtn"
        Me.DR_ObligBtn.Size = New System.Drawing.Size(110, 42)
        Me.DR_ObligBtn.TabIndex = 0
        Me.DR_ObligBtn.Text = "VAT Obligations"
        Me.DR_ObligBtn.UseVisualStyleBackColor = True
        '
        'DR_VATRetBtn
        '
        Me.DR_VATRetBtn.Location = New System.Drawing.Point(28, 78)
        Me.DR_VATRetBtn.Name = "DR_VATRetBtn"
        Me.DR_VATRetBtn.Size = New System.Drawing.Size(110, 42)
        Me.DR_VATRetBtn.TabIndex = 1
        Me.DR_VATRetBtn.Text = "VAT Returns"
        Me.DR_VATRetBtn.UseVisualStyleBackColor = True
        '
        'DR_LiabBtn
        '
        Me.DR_LiabBtn.Location = New System.Drawing.Point(28, 126)
        Me.DR_LiabBtn.Name = "DR_LiabBtn"
        Me.DR_LiabBtn.Size = New System.Drawing.Size(110, 42)
        Me.DR_LiabBtn.TabIndex = 2
        Me.DR_LiabBtn.Text = "VAT Liabilities"
        Me.DR_LiabBtn.UseVisualStyleBackColor = True
        '
        'DR_PaytBtn
        '
        Me.DR_PaytBtn.Location = New System.Drawing.Point(28, 174)
        Me.DR_PaytBtn.Name = "DR_PaytBtn"
        Me.DR_PaytBtn.Size = New System.Drawing.Size(110, 42)
        Me.DR_PaytBtn.TabIndex = 3
        Me.DR_PaytBtn.Text = "VAT Payments"
        Me.DR_PaytBtn.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.AppSetBtn)
        Me.GroupBox3.Controls.Add(Me.VATRegBtn)
        Me.GroupBox3.Controls.Add(Me.SndrBtn)
        Me.GroupBox3.Controls.Add(Me.AddInsBtn)
        Me.GroupBox3.Location = New System.Drawing.Point(447, 50)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(166, 280)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Setup"
        '
        'AppSetBtn
        '
        Me.AppSetBtn.Location = New System.Drawing.Point(28, 30)
        Me.AppSetBtn.Name = "AppSetBtn"
        Me.AppSetBtn.Size = New System.Drawing.Size(110, 42)
        Me.AppSetBtn.TabIndex = 0
        Me.AppSetBtn.Text = "Application Settings"
        Me.AppSetBtn.UseVisualStyleBackColor = True
        '
        'VATRegBtn
        '
        Me.VATRegBtn.Location = New System.Drawing.Point(28, 94)
        Me.VATRegBtn.Name = "VATRegBtn"
        Me.VATRegBtn.Size = New System.Drawing.Size(110, 42)
        Me.VATRegBtn.TabIndex = 1
        Me.VATRegBtn.Text = "VAT Registrations"
        Me.VATRegBtn.UseVisualStyleBackColor = True
        '
        'SndrBtn
        '
        Me.SndrBtn.Location = New System.Drawing.Point(28, 158)
        Me.SndrBtn.Name = "SndrBtn"
        Me.SndrBtn.Size = New System.Drawing.Size(110, 42)
        Me.SndrBtn.TabIndex = 2
        Me.SndrBtn.Text = "Sender Details"
        Me.SndrBtn.UseVisualStyleBackColor = True
        '
        'AddInsBtn
        '
        Me.AddInsBtn.Location = New System.Drawing.Point(28, 222)
        Me.AddInsBtn.Name = "AddInsBtn"
        Me.AddInsBtn.Size = New System.Drawing.Size(110, 42)
        Me.AddInsBtn.TabIndex = 3
        Me.AddInsBtn.Text = "Add-Ins"
        Me.AddInsBtn.UseVisualStyleBackColor = True
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.selVRdetslbl})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 365)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(658, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 5
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'selVRdetslbl
        '
        Me.selVRdetslbl.Name = "selVRdetslbl"
        Me.selVRdetslbl.Size = New System.Drawing.Size(128, 17)
        Me.selVRdetslbl.Text = "VRN - Company Name"
        '
        'mainMenu
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(658, 387)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.SalesBtn)
        Me.Controls.Add(Me.PurchaseBtn)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(111, 150)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "mainMenu"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "   VAT Pro   by Valvatec Software"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents vatRetBtn As System.Windows.Forms.Button
    Friend WithEvents SalesBtn As System.Windows.Forms.Button
    Friend WithEvents PurchaseBtn As System.Windows.Forms.Button
    Public WithEvents SnPOpnDlg As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RetrieveDataFromHMRCToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ObligationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATReturnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATLiabilitiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATPaymentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicationSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATRegistrationsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SenderDetailsToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ApplicationAddInsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATProcessingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurchaseInvoicesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SalesInvoicesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATRetPRocTSI As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SelectRegistrationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents SelRegBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents DR_ObligBtn As System.Windows.Forms.Button
    Friend WithEvents DR_VATRetBtn As System.Windows.Forms.Button
    Friend WithEvents DR_LiabBtn As System.Windows.Forms.Button
    Friend WithEvents DR_PaytBtn As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents AppSetBtn As System.Windows.Forms.Button
    Friend WithEvents VATRegBtn As System.Windows.Forms.Button
    Friend WithEvents SndrBtn As System.Windows.Forms.Button
    Friend WithEvents AddInsBtn As System.Windows.Forms.Button
    Friend WithEvents SubHistBtn As System.Windows.Forms.Button
    Friend WithEvents PrcNSlsBtn As System.Windows.Forms.Button
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents selVRdetslbl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PurchasesAndSalesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SubmissionHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveImportedDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VATRegAndSenderRecordsQuickStartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TestHeadersToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RestoreFromBackupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RevokeLicenseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FileLocationsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportProcessingFunctionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProxySettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdvancedSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents VATNumberCheckToolStripMenuItem As ToolStripMenuItem
End Class
