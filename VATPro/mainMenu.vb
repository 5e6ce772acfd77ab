' Main menu form that enables or disables its buttons and menu items according to how many VAT
' registration records the data connection reports, opens setup, listing and report dialogs, and
' runs retrieval jobs off the UI thread. Each retrieval handler shows a prompt form and, unless it
' was cancelled, builds a cVATSub from shared settings and the prompt's choices, attaches Finish
' to its Finish event, and starts the matching job method on a new thread. Finish moves back onto
' the UI thread and shows a report dialog filled from the job's Success and Failed lists.
' SetVRCompName is run again after dialogs that may change registrations, senders or test users,
' so that the label, caption and enabled states stay in step with the database. Backup and restore
' close the shared connection before they work and reopen it afterwards.
Imports EvtaNor
Imports LandaVio
Friend Class mainMenu

#Region " Reference collections "

    ''' <summary>global reference collection used to reload modules</summary>
    Dim Refs As New RefsCol

    ''' <summary>reference collection used to reload modules</summary>
    Dim SLRefs As New RefsCol

    ''' <summary>reference global collection used to reload modules</summary>
    Public SalesRefs As New RefsCol

    ''' <summary>global reference collection used to reload modules</summary>
    Public PurcRefs As New RefsCol

    ''' <summary>global reference collection used to reload modules</summary>
    Public VATRefs As New RefsCol

    ''' <summary>global reference collection used to reload modules</summary>
    Public VATRegs As New RefsCol

    ''' <summary>global reference collection used to reload modules</summary>
    Public QSRefs As New RefsCol

    ''' <summary>
    ''' save info on last selected VRegcode in Quick Start
    ''' </summary>
    Public QS_LastKey As String = ""
#End Region

#Region " Form Control "

    ''' <summary>
    ''' Enables the four data retrieval buttons and the retrieval menu item only when at least one
    ''' VAT registration record exists, so a count of 0 disables all five. SetVRCompName has already
    ''' set these same controls from the same condition before it calls this.
    ''' </summary>
    Private Sub DisableCenterOpt()
        Dim cnt As Long = My.Application.DataCon.GetNoVatRegRecs

        Dim enbl As Boolean = cnt > 0

        DR_LiabBtn.Enabled = enbl
        DR_ObligBtn.Enabled = enbl
        DR_PaytBtn.Enabled = enbl
        DR_VATRetBtn.Enabled = enbl
        RetrieveDataFromHMRCToolStripMenuItem.Enabled = enbl

    End Sub

    ''' <summary>
    ''' Runs SetVRCompName once on load, so the label, caption and enabled states reflect the
    ''' database before the user can click anything.
    ''' </summary>
    Private Sub mainMenu_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        SetVRCompName()

    End Sub

#End Region

#Region " Initialise "

    ''' <summary>
    ''' Set the selected VR Company Name in the bottom right corner of the form
    ''' </summary>
    ''' <remarks></remarks>
    Sub SetVRCompName()
        Dim tdk As String = SelectVRCaption
        ' The count is read once here and drives every enabled or disabled decision below.
        Dim cnt As Long = My.Application.DataCon.GetNoVatRegRecs

        ' With no registrations left, the shared selection is cleared so that an ID from a removed
        ' record is not kept. A SelectedVRID of 0 then falls into the "All" branch below.
        If cnt = 0 Then
            'reset 05/03/2019
            SelectedVRID = 0
            SelectedVRN = ""
            SelectedName = ""
        End If

        'set vrn and company name
        If SelectedVRID <= 0 Then
            ' Any ID of zero or below is treated as meaning that no single registration is chosen.
            selVRdetslbl.Text = "All VAT Registrations Selected"
        Else
            ' Shows the selected registration number and name, joined by " - ".
            selVRdetslbl.Text = SelectVRNoLabel & " - " & SelectVRNameLabel
        End If

        'gray out items if no records available
        Dim avail As Boolean = cnt > 0

        ' Choosing between registrations needs two or more records. For example, cnt = 1 gives
        ' avail True but avl False, so processing is enabled but the selector stays disabled.
        Dim avl As Boolean = cnt > 1
        ' In the Lite edition the selector is disabled whatever the count.
        avl = If(IsLite, False, avl)

        ' The processing and retrieval entry points need only one record, so they follow avail and
        ' not avl.
        VATProcessingToolStripMenuItem.Enabled = avail
        RetrieveDataFromHMRCToolStripMenuItem.Enabled = avail

        SelectRegistrationToolStripMenuItem.Enabled = avl
        SelRegBtn.Enabled = avl
        PurchaseBtn.Enabled = avail
        PrcNSlsBtn.Enabled = avail
        SubHistBtn.Enabled = avail

        SalesBtn.Enabled = avail
        vatRetBtn.Enabled = avail
        DR_ObligBtn.Enabled = avail
        DR_VATRetBtn.Enabled = avail
        DR_LiabBtn.Enabled = avail
        DR_PaytBtn.Enabled = avail

        ' DisableCenterOpt reads the count again from the database and applies cnt > 0 to the
        ' retrieval buttons.
        DisableCenterOpt()
        ' In all three editions the separate sales and purchase buttons are hidden. The combined
        ' purchases-and-sales button is hidden only in the Bridge edition, and only the Bridge
        ' caption differs. Visibility is set apart from Enabled, so a hidden button may still be
        ' enabled.
        If IsLite Then
            SalesBtn.Visible = False
            PurchaseBtn.Visible = False
            PrcNSlsBtn.Visible = True
            Text = "   VAT Pro Making Tax Digital   by Valvatec Software"
        ElseIf IsBridge Then
            SalesBtn.Visible = False
            PurchaseBtn.Visible = False
            PrcNSlsBtn.Visible = False
            Text = "   Bridging VAT Pro Making Tax Digital   by Valvatec Software"
        Else
            SalesBtn.Visible = False
            PurchaseBtn.Visible = False
            PrcNSlsBtn.Visible = True
            Text = "   VAT Pro Making Tax Digital   by Valvatec Software"
        End If
    End Sub
#End Region

#Region "   File "

    ''' <summary>
    ''' show about screen to show version info etc.
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub About_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Shows the about form modally.
        aboutVELROLIX.ShowDialog()
    End Sub

#End Region

#Region "   Setup "

    Private Sub Settings_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles FileLocationsToolStripMenuItem.Click, AppSetBtn.Click
        ' Setup opens only when advanced settings allow admin access. Otherwise the click does
        ' nothing.
        If My.Application.AdvSetting.AllowAdminAccess Then


            ' The database path is saved before the setup dialog so that a change can be detected
            ' afterwards. StrComp with Text comparison treats paths that differ only in letter
            ' case as unchanged, so no reconnect happens for those.
            Dim tdk As String = PayrollsFile

            Dim Setups As New frmSetup
            Setups.ShowDialog()

            'DB location may have changed
            If StrComp(tdk, PayrollsFile, CompareMethod.Text) <> 0 Then
                'reload DB
                Call My.Application.ResetDatabaseCon(tdk)

                'update vrname and user
                Call Me.SetVRCompName()
            Else
                'AppSettings did not include a DB change so no need to reconnect but
                'still need to reset the company and user names if a test user has been added or some other change affecting this
                If Setups.AddedTest Then Call Me.SetVRCompName()
            End If

        End If

    End Sub

    Private Sub VATRegs_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VATRegBtn.Click, VATRegistrationsToolStripMenuItem1.Click
        ' Admin-gated like Setup. PrepForm and ShowSenderSelect run before the dialog opens.
        ' SetVRCompName runs afterwards whatever the user did, because adding or removing
        ' registrations changes the count that drives the enabled states.
        If My.Application.AdvSetting.AllowAdminAccess Then
            Dim VBF As New frmVATRegs
            Call VBF.PrepForm()
            Call VBF.ShowSenderSelect()
            VBF.ShowDialog()

            'update vrname and user in case any changes to dropdown or name
            Call Me.SetVRCompName()
        End If
    End Sub

    Private Sub Senders_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SndrBtn.Click, SenderDetailsToolStripMenuItem1.Click
        ' Same admin-gated pattern as the registrations dialog, followed by a refresh of the label
        ' and enabled states.
        If My.Application.AdvSetting.AllowAdminAccess Then
            Dim SBF As New frmSndrs
            Call SBF.PrepForm()
            Call SBF.ShowSenderSelect()
            SBF.ShowDialog()

            'update vrname and user in case any changes to dropdown
            Call Me.SetVRCompName()
        End If

    End Sub

    Private Sub AddIns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddInsBtn.Click, ApplicationAddInsToolStripMenuItem.Click

        ' Unlike the setup handlers above, this one is not gated on admin access. The add-ins form
        ' receives the shared connection and PIN before it is shown.
        Dim AIF As New ObdeVan.AddIns

        AIF.Con = My.Application.DataCon
        AIF.PIN = PinNo
        AIF.ShowDialog()

    End Sub

#End Region

#Region "   Data Retrieval "

    Private Sub DR_Obligations_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DR_ObligBtn.Click, ObligationsToolStripMenuItem.Click

        ' Of the retrieval handlers, only this one also passes the HasStartDt and HasEndDt flags
        ' and a status filter from the prompt.
        Dim Prmpt As New frmRetOblig
        Call Prmpt.PrepForm()
        Call Prmpt.ShowDialog()

        If Not Prmpt.Cancelled Then
            ' The job receives the shared connection, the converted SERVSTAT value, the
            ' registration ID chosen in the prompt, the settings and XML paths, the licence
            ' values, this form's size, and the product name and version.
            Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(SERVSTAT), Prmpt.retID, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                         Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)

            VAT.StartDt = Prmpt.sdt
            VAT.HasStartDt = Prmpt.HasSDT
            VAT.EndDt = Prmpt.edt
            VAT.HasEndDt = Prmpt.HasEDT

            ' The status choice from the prompt is copied onto the job before it starts.
            VAT.Stat = Prmpt.Stat

            'add all relevant event handlers
            AddHandler VAT.Finish, New EvtaNor.cVATSub.FinishEventHandler(AddressOf Finish)

            'launch thread
            Dim Thread As New System.Threading.Thread(AddressOf VAT.ListObligations)

            ' ListObligations runs on a new thread, so this handler returns at once. Results
            ' arrive later through Finish. The thread is not marked as a background thread, so it
            ' keeps the process alive until it ends.
            Thread.Start()
        End If
    End Sub

    Private Sub DR_VATReturns_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DR_VATRetBtn.Click, VATReturnsToolStripMenuItem.Click

        ' Same prompt, job and thread pattern as obligations, but only the start and end dates are
        ' copied.
        Dim Prmpt As New frmRetReturns
        Call Prmpt.PrepForm()
        Call Prmpt.ShowDialog()

        If Not Prmpt.Cancelled Then
            Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(SERVSTAT), Prmpt.retID, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                         Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)

            VAT.StartDt = Prmpt.sdt
            VAT.EndDt = Prmpt.edt

            'add all relevant event handlers
            AddHandler VAT.Finish, New EvtaNor.cVATSub.FinishEventHandler(AddressOf Finish)

            'launch thread
            Dim Thread As New System.Threading.Thread(AddressOf VAT.GetReturn)

            ' GetReturn runs on its own thread. Finish reports the outcome under the GetRet case.
            Thread.Start()
        End If

    End Sub

    Private Sub DR_VATLiabilities_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DR_LiabBtn.Click, VATLiabilitiesToolStripMenuItem.Click

        ' Liabilities follow the same pattern, with only the date range copied from the prompt.
        Dim Prmpt As New frmRetLiab
        Call Prmpt.PrepForm()
        Call Prmpt.ShowDialog()

        If Not Prmpt.Cancelled Then
            Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(SERVSTAT), Prmpt.retID, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                         Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)

            VAT.StartDt = Prmpt.sdt
            VAT.EndDt = Prmpt.edt

            'add all relevant event handlers
            AddHandler VAT.Finish, New EvtaNor.cVATSub.FinishEventHandler(AddressOf Finish)

            'launch thread
            Dim Thread As New System.Threading.Thread(AddressOf VAT.ListLiabilities)

            ' ListLiabilities runs on its own thread. Finish reports the outcome under the
            ' ListLiab case.
            Thread.Start()
        End If

    End Sub

    Private Sub DR_VATPayments_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DR_PaytBtn.Click, VATPaymentsToolStripMenuItem.Click

        ' Payments follow the same pattern, with only the date range copied from the prompt.
        Dim Prmpt As New frmRetPayt
        Call Prmpt.PrepForm()
        Call Prmpt.ShowDialog()

        If Not Prmpt.Cancelled Then
            Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(SERVSTAT), Prmpt.retID, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                         Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)

            VAT.StartDt = Prmpt.sdt
            VAT.EndDt = Prmpt.edt

            'add all relevant event handlers
            AddHandler VAT.Finish, New EvtaNor.cVATSub.FinishEventHandler(AddressOf Finish)

            'launch thread
            Dim Thread As New System.Threading.Thread(AddressOf VAT.ListPayments)

            ' ListPayments runs on its own thread. Finish reports the outcome under the ListPyts
            ' case.
            Thread.Start()
        End If

    End Sub
#End Region

#Region "   VAT Processing   "

    Private Sub SelectRegistration_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SelRegBtn.Click, SelectRegistrationToolStripMenuItem.Click
        ' The choice of registration is handled entirely by LoadedVR.
        Call LoadedVR.SetSelectedVR()
    End Sub

    Private Sub Purchase_Click(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles PurchaseBtn.Click, PurchaseInvoicesToolStripMenuItem.Click
        Dim dlog As New lstPurchases
        dlog.ShowDialog()
    End Sub

    ''' <summary>
    ''' The sales button is hidden in every edition, but the sales menu item still reaches this
    ''' handler.
    ''' </summary>
    Private Sub SalesBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SalesBtn.Click, SalesInvoicesToolStripMenuItem.Click
        Dim dlog As New lstSales
        dlog.ShowDialog()
    End Sub

    Private Sub vatRetBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles vatRetBtn.Click, VATRetPRocTSI.Click
        Dim dlg As New lstVATRets
        dlg.ShowDialog()
    End Sub
#End Region

#Region "   Data Ops   "

    ''' <summary>
    ''' Handles the successful completion of the VAT API Process.
    ''' </summary>
    ''' <param name="API">cVATSub  object containing relevant info</param>
    ''' <param name="Proc">EvtaNor.cVATSub.Process Enum</param>
    Public Sub Finish(ByVal API As EvtaNor.cVATSub, ByVal Proc As cVATSub.Process, ByVal RV As Boolean) 'handles API.Finish

        ' Finish is raised on the worker thread, where InvokeRequired is True. It then calls
        ' itself again on the UI thread through a dlg_Finish delegate. Invoke waits for that call,
        ' so the worker stays blocked until the report dialog below is closed.
        If Me.InvokeRequired Then
            Dim d As New Constants.dlg_Finish(AddressOf Finish)
            Me.Invoke(d, New Object() {API, Proc, RV})
        Else
            'setup vars depending on process completed
            Select Case Proc
                ' Each case builds a different report form but fills its lvSucc and lvFailed lists
                ' the same way, from the job's Success and Failed collections. A Proc value not
                ' listed here shows nothing.
                Case cVATSub.Process.ListObl
                    Dim prmpt As New frmObligRpt

                    'add info based on success/failure of obligation retrieval
                    prmpt.lvSucc.Items.AddRange(API.Success.ToArray)
                    ' Failures go into a list separate from successes, so one dialog can show
                    ' partial results.
                    prmpt.lvFailed.Items.AddRange(API.Failed.ToArray)

                    prmpt.ShowDialog()
                Case cVATSub.Process.GetRet
                    'display to screen that return has been downloaded
                    Dim prmpt As New frmRetRpt

                    'add info based on success/failure of obligation retrieval
                    prmpt.lvSucc.Items.AddRange(API.Success.ToArray)
                    prmpt.lvFailed.Items.AddRange(API.Failed.ToArray)

                    prmpt.ShowDialog()
                Case cVATSub.Process.ListLiab
                    'display amounts due
                    Dim prmpt As New frmLiabRpt

                    'add info based on success/failure of obligation retrieval
                    prmpt.lvSucc.Items.AddRange(API.Success.ToArray)
                    prmpt.lvFailed.Items.AddRange(API.Failed.ToArray)

                    prmpt.ShowDialog()
                Case cVATSub.Process.ListPyts
                    Dim prmpt As New frmPaytRpt

                    'add info based on success/failure of obligation retrieval
                    prmpt.lvSucc.Items.AddRange(API.Success.ToArray)
                    prmpt.lvFailed.Items.AddRange(API.Failed.ToArray)

                    prmpt.ShowDialog()
                ' This case reports the outcome of the ListPenalties job.
                Case cVATSub.Process.GetPenaties
                    Dim prmpt As New frmPntlyRpt

                    'add info based on success/failure of obligation retrieval
                    prmpt.lvSucc.Items.AddRange(API.Success.ToArray)
                    prmpt.lvFailed.Items.AddRange(API.Failed.ToArray)

                    prmpt.ShowDialog()
            End Select
        End If

    End Sub

#End Region

#Region "  Exit "

    ''' <summary>
    ''' Closes this form.
    ''' </summary>
    Private Sub ExitToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ExitToolStripMenuItem.Click
        'close everything down
        Me.Close()
    End Sub

#End Region

#Region " Submission history "

    Private Sub SubHistBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SubHistBtn.Click, SubmissionHistoryToolStripMenuItem.Click
        ' Init has to run before ShowDialog so that the history list is loaded when the form
        ' appears.
        Dim lst As New subHistory
        lst.Init()
        lst.ShowDialog()
    End Sub

    Private Sub PrcNSlsBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles PrcNSlsBtn.Click, PurchasesAndSalesToolStripMenuItem.Click
        ' As with history, Init loads the combined purchases and sales list before the form is
        ' shown.
        Dim lst As New lstPrcSls
        lst.Init()
        lst.ShowDialog()
    End Sub

#End Region

#Region "  Remove imported data  "

    Private Sub RemoveImportedDataToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RemoveImportedDataToolStripMenuItem.Click
        Dim frm As New RemoveImp
        frm.ShowDialog()
    End Sub

#End Region

#Region " QuickStart VAT Reg & Sender  "

    ''' <summary>
    ''' Initiates quick start process to set the registration, sender company acc prds and pre-reg submission value
    ''' </summary>
    ''' <param name="eventSender"></param>
    ''' <param name="eventArgs"></param>
    ''' <remarks></remarks>
    Private Sub VATRegAndSenderRecordsQuickStartToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles VATRegAndSenderRecordsQuickStartToolStripMenuItem.Click

        ' The label is refreshed only when the quick start reports that an import ran, so
        ' cancelling leaves the current selection display as it was.
        Dim qsf As New QSMenu
        qsf.ShowDialog()

        If qsf.ImportRan Then
            'update vrname and user in case any changes to dropdown, name or submision number
            Call Me.SetVRCompName()
        End If

    End Sub

#End Region

#Region "  test  "

    Private Sub SetupToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SetupToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Any exception from building, initialising or showing the header check form is shown in a
    ''' message box instead of leaving the click handler.
    ''' </summary>
    Private Sub TestHeadersToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TestHeadersToolStripMenuItem.Click
        Try
            Dim chk As New frmCheckHdrs
            chk.Init()
            chk.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

#End Region

#Region " Backup "

    Private Sub BackupToolStripMenuItem_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BackupToolStripMenuItem.Click
        ' The backup object is given the app data, user settings and mappings paths and the
        ' product name before NextLocation is read for the prompt.
        Dim bKup As New AlnoDor.cBackUp

        bKup.AppDataPath = AppDataPath
        bKup.UserSettings = UserSettingsFile
        bKup.AppName = My.Application.Info.ProductName
        bKup.MappingFile = MappingsPath

        ' DefaultButton2 makes Cancel the default, so pressing Enter does not start a backup. The
        ' connection is closed only after the user confirms.
        If MsgBox("This will create a copy of the sender data and submission files in [" & bKup.NextLocation & "].", MsgBoxStyle.OkCancel + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Information, "   Create Backup") = MsgBoxResult.Ok Then
            'close DB connection to be safe
            My.Application.DataCon.Close()

            'do backup
            If bKup.BackUpProcess() Then
                ' Location is read after the backup and is shown only when BackUpProcess returned
                ' True.
                MsgBox("Backup [" & bKup.Location & "] has successfully been created", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "   Create Backup")
            Else
                MsgBox("Failed to create Backup.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "   Create Backup")
            End If

            'reopen
            My.Application.DataCon.Open()

        End If

    End Sub

#End Region

#Region " Restore "

    Private Sub RestoreFromBackupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RestoreFromBackupToolStripMenuItem.Click

        ' doUpdate starts False. The path reset and UpgradeDB below run only if it is True after
        ' Restore returns success.
        Dim rest As New RTIRestore.cRestore(My.Application.Info.ProductName)
        Dim doUpdate As Boolean = False

        'close the DB
        My.Application.DataCon.Close()

        ' The restore source comes from the backup location stored in the user settings file. The
        ' connection is already closed at this point.
        If rest.Restore(doUpdate, Properties.GetBackupLocation(UserSettingsFile)) Then

            'update sendercred.xml link to pick up the restored paths from sender cred file if restore successful
            If doUpdate Then
                ' The connection is pointed at PayrollsFile before UpgradeDB(False) runs, so the
                ' upgrade acts on the restored database path.
                My.Application.DataCon.Path = PayrollsFile
                Call UpgradeDB(False)
            End If
        End If

        'reopen the db
        My.Application.DataCon.Open()

    End Sub

#End Region

#Region " Revoke License "

    Private Sub RevokeLicenseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RevokeLicenseToolStripMenuItem.Click
        ' The revoke object takes the current licence from GetLic and the PIN, licence and serial
        ' numbers. The main form closes only when RevokeLicense returns True.
        Dim rvk As New LanraRex.RevokeAppClass With {.CL = GetLic(), .PinNo = PinNo, .LicNo = LicNo, .SerNo = SerNo}
        If rvk.RevokeLicense Then
            Me.Close()
        End If
    End Sub

#End Region

#Region " Processing Functions "

    Private Sub ImportProcessingFunctionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportProcessingFunctionsToolStripMenuItem.Click
        Dim impf As New ObdeVan.frmAddInFunct

        ' The three checkboxes are loaded from the stored properties before the dialog opens and
        ' written back after it closes, whatever way it was closed.
        impf.Con = My.Application.DataCon
        impf.XML_Path = Properties.xmlPath
        impf.PinNo = PinNo
        impf.chkPFPurchases.Checked = Properties.ProcFuncPurc
        impf.chkPFSales.Checked = Properties.ProcFuncSale
        impf.chkPFVATRets.Checked = Properties.ProcFuncVATRet

        ' The add-in form is given ShowColsMap as a callback to open the column mapping.
        impf.ColMap = AddressOf AddInsLoad.ShowColsMap

        impf.ShowDialog()

        Properties.ProcFuncPurc = impf.chkPFPurchases.Checked
        Properties.ProcFuncSale = impf.chkPFSales.Checked
        Properties.ProcFuncVATRet = impf.chkPFVATRets.Checked
    End Sub

#End Region

#Region " Proxy Settings "

    Private Sub ProxySettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ProxySettingsToolStripMenuItem.Click
        ' Proxy settings are read from and saved to the user settings file.
        VELROLIXProxySet.Settings.Showsettings(UserSettingsFile)
    End Sub

#End Region

#Region " Advanced settings "

    Private Sub AdvancedSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AdvancedSettingsToolStripMenuItem.Click
        Dim as1 As New frmAdvSett
        Dim TY As String = ""

        ' The advanced settings form gets a fixed app key, an expiry refresh callback and an empty
        ' next tax year before it is shown.
        as1.AppKey = "VATPRO1"
        as1.RefreshExpDate = AddressOf RefreshExpDateFromServer
        as1.NextTaxYear = TY

        as1.ShowDialog()

        TY = as1.NextTaxYear

        'if test user was added need to update comp and sender name shown
        If as1.AddedTest Then Call Me.SetVRCompName()

    End Sub

#End Region

#Region " Test Agent Auth Process "

    Private Sub TestAgentAuthToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Opens Form1 modally.
        Dim agt As New Form1
        agt.ShowDialog()
    End Sub

#End Region

#Region " Check VAT Reg Number "

    ''' <summary>
    ''' Open the process to check the VAT Number for the selected registration
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles VATNumberCheckToolStripMenuItem.Click, Button1.Click
        Dim vrnchk As New frmCheckVRN
        ' The check form is loaded for the currently selected registration ID before it is shown.
        vrnchk.LoadAgent(LoadedVR.SelectedVRID)
        vrnchk.ShowDialog()
    End Sub

#End Region

#Region " VAT Penalties "

    Private Sub VATPenaltiesToolStripMenuItem_Click(sender As Object, e As EventArgs)
        ' Penalties follow the retrieval pattern, but no date range is copied from the prompt onto
        ' the job.
        Dim Prmpt As New frmRetPntly
        Call Prmpt.PrepForm()
        Call Prmpt.ShowDialog()

        If Not Prmpt.Cancelled Then
            Dim VAT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(SERVSTAT), Prmpt.retID, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo,
                                         Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)

            'add all relevant event handlers
            AddHandler VAT.Finish, New EvtaNor.cVATSub.FinishEventHandler(AddressOf Finish)

            'launch thread
            Dim Thread As New System.Threading.Thread(AddressOf VAT.ListPenalties)

            ' ListPenalties runs on its own thread, and Finish reports the outcome under the
            ' GetPenaties case.
            Thread.Start()
        End If
    End Sub

#End Region

End Class
