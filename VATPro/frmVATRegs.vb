' A Windows form for keeping VAT registration records, with a filterable list of saved
' registrations beside an edit panel bound to one VATReg object held in SenderObj. Clicking a list
' row first autosaves the current record through ChkTouched and AutoSave, then LoadData replaces
' SenderObj and refills the controls. Save and AutoSave both check the form with ValidateForm,
' copy the controls into SenderObj with SavePRRec, and write it through DataCon, which also
' updates the LoadedVR selection and raises ResetComboItm. The flags m_IsSaving, srching,
' lvClickProc and SetFlag stop selection events from re-entering each other. PrepForm must run
' before use: it fills the sender combo, loads a blank record, then fills the list.
Option Strict Off
Option Explicit On
Imports LandaVio

Friend Class frmVATRegs
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The record shown in the edit fields. LoadData replaces it wholesale. An ID of zero or less
    ''' marks an unsaved new record in Save, IsBlank, ValidateForm and DeleteBtn_Click.
    ''' </summary>
    Private SenderObj As New VATReg(RTI.TestMode)
    Private lvwColumnSorter As HSDVATControls.ListViewColumnSorter
    ''' <summary>
    ''' Set for the duration of a Save button click, so a second click exits at once and ChkTouched
    ''' returns true without autosaving again.
    ''' </summary>
    Private m_IsSaving As Boolean = False
    ''' <summary>
    ''' Set just before Close so FormClosing does not autosave a record that was deleted or
    ''' discarded.
    ''' </summary>
    Private m_IsDeleted As Boolean = False
    ''' <summary>
    ''' Holds the ID of the record last saved by Save or loaded by a list click.
    ''' </summary>
    Public Last_prID As Integer
    ''' <summary>
    ''' True only while findCName_TextChanged auto-selects a single match. ChkTouched then skips
    ''' rewriting list rows, because PopLV has just rebuilt them.
    ''' </summary>
    Private srching As Boolean = False
    ''' <summary>
    ''' Raised at the end of every SavePRRec with the saved company name and ID.
    ''' </summary>
    Public Event ResetComboItm(ByVal n As String, ByVal id As Long)

    ''' <summary>
    ''' Maps the four period radio buttons to one-letter codes. The getter returns "" when none is
    ''' checked.
    ''' </summary>
    Protected Property ReportPeriod As String
        Get
            If optA.Checked Then
                Return "A"
            ElseIf optM.Checked Then
                Return "M"
            ElseIf optQ.Checked Then
                Return "Q"
            ElseIf optO.Checked Then
                Return "O"
            Else
                Return ""
            End If
        End Get
        Set(value As String)
            ' Only the first character counts, in any case, so "quarterly" selects optQ. Anything
            ' else, including an empty string, falls through to optO.
            Select Case UCase(Mid(value, 1, 1))
                Case "A"
                    optA.Checked = True
                Case "M"
                    optM.Checked = True
                Case "Q"
                    optQ.Checked = True
                Case Else
                    optO.Checked = True
            End Select
        End Set
    End Property
    ''' <summary>
    ''' A 1-based position in cboStartMonth, so the getter returns 0 when nothing is selected. The
    ''' setter caps the value at the item count: 5 with the three quarterly items selects index 2
    ''' (March), and 0 clears the selection.
    ''' </summary>
    Protected Property StartMonth As Integer
        Get
            Return cboStartMonth.SelectedIndex + 1
        End Get
        Set(value As Integer)
            Dim SIx As Integer = value
            If SIx > cboStartMonth.Items.Count Then SIx = cboStartMonth.Items.Count
            cboStartMonth.SelectedIndex = SIx - 1
        End Set
    End Property

    ''' <summary>
    ''' Installs the column sorter. In lite mode it disables searching, clearing, the inactive
    ''' filter and adding new records.
    ''' </summary>
    Private Sub Senders_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        On Error GoTo eRR_ON_ERROR
        lvwColumnSorter = New HSDVATControls.ListViewColumnSorter
        Me.lvSenders.ListViewItemSorter = lvwColumnSorter

        ' Cached because lvSenders_ItemClick and Save check it later.
        _IsLite = Constants.IsLite
        RTI.EnabTB(findCName, Not _IsLite)
        RTI.EnabTB(findVRN, Not _IsLite)
        ClearBtn.Enabled = Not _IsLite
        chkIncInAct.Enabled = Not _IsLite
        AddNewBtn.Enabled = Not _IsLite

        Exit Sub
eRR_ON_ERROR:
        DispErr()
    End Sub
    ''' <summary>
    ''' Reads the Ref of the ListFld selected in cbosenders as a Long and returns it as text, or ""
    ''' when nothing is selected. The setter clears the selection for non-numeric or non-positive
    ''' input, and otherwise selects the matching entry through SetLFList.
    ''' </summary>
    Private Property SelectedsndrID() As String
        Get
            Dim ID As Long
            Dim I As Lists.ListFld = cbosenders.SelectedItem

            If I Is Nothing Then
                Return ""
            End If
            ID = cLongS(I.Ref)
            Return ID
        End Get
        Set(ByVal Value As String)
            Dim ID As Long
            Long.TryParse(Value, ID)
            If ID <= 0 Then
                cbosenders.SelectedIndex = -1
            Else
                Lists.SetLFList(cbosenders, ID)
            End If
        End Set
    End Property
    Private Sub AddNewBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddNewBtn.Click
        AddNew()
    End Sub
    Private Sub CloseBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub
    Private Sub SaveBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SaveBtn.Click
        On Error GoTo eRR_ON_ERROR
        ' Guards against a re-entrant click while the save, and any AddNew it triggers, is still
        ' running.
        If m_IsSaving Then Exit Sub
        m_IsSaving = True
        Save()
        m_IsSaving = False
        Exit Sub
eRR_ON_ERROR:
        ' Cleared on error too, or every later save would exit at once.
        m_IsSaving = False
        DispErr()
    End Sub
    ''' <summary>
    ''' Blocks re-entry: reselecting the previous row through setLVByData raises
    ''' ItemSelectionChanged, which calls lvSenders_ItemClick again.
    ''' </summary>
    Private lvClickProc As Boolean = False
    ''' <summary>
    ''' Ignores the row that is already loaded, deselections and lite mode. If SetFlag is set, or
    ''' the current record fails to autosave, it reselects the current record's row so the list
    ''' matches the edit panel. Otherwise it loads the clicked row's ID.
    ''' </summary>
    Private Sub lvSenders_ItemClick(Item As ListViewItem)
        If lvClickProc Then Exit Sub
        If cLongS(Item.Tag) = SenderObj.ID Then
            Exit Sub
        End If
        If Not Item.Selected Then
            Exit Sub
        End If
        If _IsLite Then Exit Sub
        lvClickProc = True
        ' With SetFlag already true, ChkTouched is not called at all, so no autosave or validation
        ' message happens. Only a mouse move over the form clears the flag.
        If SetFlag OrElse Not ChkTouched() Then
            If (SenderObj.ID > 0) Then
                SetFlag = True
                RTI.setLVByData(lvSenders, SenderObj.ID)
            End If
        Else
            ' Val accepts the tag whether it was stored as a number (Save) or as text
            ' (ChkTouched).
            LoadData(Val(Item.Tag))
            Last_prID = SenderObj.ID
        End If
        lvClickProc = False
    End Sub

    Private Sub lvSenders_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvSenders.ColumnClick
        ' Determine if the clicked column is already the column that is 
        ' being sorted.
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If
        ' Perform the sort with these new sort options.
        Me.lvSenders.Sort()
    End Sub

    ''' <summary>
    ''' A form with real content is autosaved on close. If ValidateForm rejects it, its message has
    ''' already been shown and closing is cancelled.
    ''' </summary>
    Private Sub Senders_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If (Not m_IsDeleted) AndAlso (Not IsBlank) Then
            If Not AutoSave() Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Swallows backslashes, and NUL characters too: both end with Index 0, which replaces the key
    ''' with Chr(0) and marks it handled. VRN is also wired to Nbr_KeyPress.
    ''' </summary>
    Private Sub SenderName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles contactTelNo.KeyPress, VRN.KeyPress, ContactTtl.KeyPress, ContactSur.KeyPress, ContactFore2.KeyPress, ContactFore1.KeyPress, CompName.KeyPress, CompanyPostcode.KeyPress, CompanyAddress3.KeyPress, CompanyAddress2.KeyPress, CompanyAddress1.KeyPress, prinPlaceOfBis.KeyPress
        Dim Index As Short = Asc(eventArgs.KeyChar)
        If eventArgs.KeyChar = "\" Then Index = 0
        If Index = 0 Then eventArgs.KeyChar = Chr(0)
        If Index = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub findTB_KeyDown(sender As Object, e As KeyEventArgs) Handles findVRN.KeyDown, findCName.KeyDown
        ' Enter re-queries the list with the current filters. TextChanged also re-queries on every
        ' edit.
        If e.KeyData = Keys.Enter Then
            PopLV()
        End If
    End Sub

    Private Sub findTB_KeyPress(sender As Object, e As KeyPressEventArgs) Handles findVRN.KeyPress, findCName.KeyPress
        If Asc(e.KeyChar) = 13 Then
            PopLV()
        End If
    End Sub
    Private Sub findTB_KeyUp(sender As Object, e As KeyEventArgs) Handles findVRN.KeyUp, findCName.KeyUp

    End Sub
    ''' <summary>
    ''' Returns False with no change when validation fails. Otherwise it saves, adds or refreshes
    ''' the record's list row, publishes the record to LoadedVR, and may move the form on to a fresh
    ''' blank record.
    ''' </summary>
    Private Function Save() As Boolean
        Dim I As Boolean
        Dim A As String
        Dim LI As ListViewItem

        Save = False

        If Not ValidateForm() Then
            Exit Function
        End If

        ' Recorded before SavePRRec, so the branch below still knows the record was new after the
        ' save. The new row is tagged with the ID as it stands after the save.
        I = (SenderObj.ID <= 0)

        SavePRRec()

        A = CStr(SenderObj.ID)

        If I Then
            LI = New ListViewItem
            LI.Tag = SenderObj.ID
            LI.Name = A
            LI.Text = FormatVRN(SenderObj.VRN)
            LI.SubItems.Add(SenderObj.CompanyName)
            lvSenders.Items.Add(LI)
        Else
            ' Rows are found by Name, which holds the ID as text. If no row has that key, for
            ' instance when the search filter hid it, the list is left unchanged.
            If lvSenders.Items.ContainsKey(A) Then
                LI = lvSenders.Items(A)
                LI.Text = FormatVRN(SenderObj.VRN)
                LI.SubItems(1).Text = SenderObj.CompanyName
            End If
        End If

        Last_prID = Val(SenderObj.ID)
        LoadedVR.SelectedVRID = Last_prID
        LoadedVR.SelectedVRN = FormatVRN(SenderObj.VRN)
        LoadedVR.SelectedName = SenderObj.CompanyName
        ' With exactly one row the form stays on the saved record. Otherwise it moves to a blank
        ' one. When called from SaveBtn_Click, m_IsSaving is still set, so AddNew's ChkTouched
        ' returns true at once and does not save again.
        If (lvSenders.Items.Count <> 1) And Not _IsLite Then
            AddNew()
            lvSenders.SelectedIndices.Clear()
        End If

        Save = True
    End Function
    ''' <summary>
    ''' The minimum needed to store a record: a VRN and a company name that are not blank after
    ''' trimming, plus a chosen sender for new records only. The first failure shows a message,
    ''' focuses the field and returns False.
    ''' </summary>
    Private Function ValidateForm() As Boolean
        ValidateForm = False
        If Trim(VRN.Text) = "" Then
            MsgBox("Please enter a VAT registration number", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Missing Value")
            VRN.Focus()
            Exit Function
        End If
        If Trim(CompName.Text) = "" Then
            MsgBox("Please enter a company name", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Missing Value")
            CompName.Focus()
            Exit Function
        End If

        If cbosenders.SelectedItem Is Nothing AndAlso Not (SenderObj.ID > 0) Then
            MsgBox("Please select a sender", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Missing Value")
            cbosenders.Focus()
            Exit Function
        End If


        ValidateForm = True
    End Function
    ''' <summary>
    ''' True if any Touched_ flag on SenderObj is set. It checks them in a fixed order and returns
    ''' early, and the last flag's value is returned directly.
    ''' </summary>
    Private Function IsTouched() As Boolean
        If Not Not SenderObj.Touched_CompanyName Then Return True
        If Not Not SenderObj.Touched_ContactTtl Then Return True
        If Not Not SenderObj.Touched_ContactFore1 Then Return True
        If Not Not SenderObj.Touched_ContactFore2 Then Return True
        If Not Not SenderObj.Touched_ContactSur Then Return True
        If Not Not SenderObj.Touched_contactTelNo Then Return True
        If Not Not SenderObj.Touched_CompanyAddress1 Then Return True
        If Not Not SenderObj.Touched_CompanyAddress2 Then Return True
        If Not Not SenderObj.Touched_CompanyAddress3 Then Return True
        If Not Not SenderObj.Touched_CompanyPostcode Then Return True
        If Not Not SenderObj.Touched_BranchCode Then Return True
        If Not Not SenderObj.Touched_BranchPostCode Then Return True
        If Not Not SenderObj.Touched_VRN Then Return True
        If Not Not SenderObj.Touched_DoNotSubmit Then Return True
        If Not Not SenderObj.Touched_ImpFileLoc Then Return True
        If Not Not SenderObj.Touched_encPrincPlaceOfBus Then Return True
        If Not Not SenderObj.Touched_sndrID Then Return True
        If Not Not SenderObj.Touched_flatRate Then Return True
        If Not Not SenderObj.Touched_cashAcc Then Return True
        If Not Not SenderObj.Touched_retailSchm Then Return True
        If Not Not SenderObj.Touched_marginSchm Then Return True
        If Not Not SenderObj.Touched_partialExmpt Then Return True
        If Not Not SenderObj.Touched_goldSpecAccShm Then Return True
        If Not Not SenderObj.Touched_InActive Then Return True
        If Not Not SenderObj.Touched_ReportPeriod Then Return True
        If Not Not SenderObj.Touched_StartMonth Then Return True
        Return SenderObj.Touched_VatRegDate
    End Function

    ''' <summary>
    ''' Copies every control into SenderObj and writes it with SaveVATReg. The name and contact
    ''' fields are trimmed, but the address lines and postcode are stored as typed.
    ''' </summary>
    Private Sub SavePRRec()
        Dim Touched As Boolean
        SenderObj.CompanyName = Trim(CompName.Text)
        SenderObj.ContactTtl = Trim(ContactTtl.Text)
        SenderObj.ContactFore1 = Trim(ContactFore1.Text)
        SenderObj.ContactFore2 = Trim(ContactFore2.Text)
        SenderObj.ContactSur = Trim(ContactSur.Text)
        SenderObj.contactTelNo = Trim(contactTelNo.Text)
        SenderObj.CompanyAddress1 = CompanyAddress1.Text
        SenderObj.CompanyAddress2 = CompanyAddress2.Text
        SenderObj.CompanyAddress3 = CompanyAddress3.Text
        SenderObj.CompanyPostcode = CompanyPostcode.Text
        SenderObj.VRN = Trim(VRN.Text)
        ' ProvideValid shows its own message for invalid contact details, but the save still goes
        ' ahead: the record is just stored with DoNotSubmit set.
        SenderObj.DoNotSubmit = Not ProvideValid()
        SenderObj.VatRegDate = FormatXD(VATRegDate.Text)
        SenderObj.encPrincPlaceOfBus = prinPlaceOfBis.Text
        SenderObj.sndrID = SelectedsndrID


        ' The checkbox states are stored as the strings "True"/"False". LoadData turns them back
        ' into booleans with SToB.
        SenderObj.flatRate = IIf(chkFlatRate.Checked, "True", "False")
        SenderObj.cashAcc = IIf(chkCash.Checked, "True", "False")
        SenderObj.retailSchm = IIf(chkRetail.Checked, "True", "False")
        SenderObj.marginSchm = IIf(chkMargin.Checked, "True", "False")
        SenderObj.partialExmpt = IIf(chkPartExempt.Checked, "True", "False")
        SenderObj.goldSpecAccShm = IIf(chkGoldSpec.Checked, "True", "False")
        SenderObj.InActive = IIf(chkInAct.Checked, "True", "False")
        SenderObj.ReportPeriod = ReportPeriod
        ' Stored as text of the 1-based position, which is "0" for the O period because its month
        ' list is empty.
        SenderObj.StartMonth = CStr(StartMonth)
        ' Read before SaveVATReg runs, and used below to decide whether a record that is not the
        ' current selection takes over LoadedVR.
        Touched = IsTouched()
        My.Application.DataCon.SaveVATReg(SenderObj, True)
        ' If this record is already the selected one, only its VRN and name are refreshed.
        ' Otherwise a saved record with touched fields becomes the new selection.
        If SenderObj.ID = LoadedVR.SelectedVRID Then
            LoadedVR.SelectedVRN = FormatVRN(SenderObj.VRN)
            LoadedVR.SelectedName = SenderObj.CompanyName
        ElseIf (SenderObj.ID > 0) AndAlso Touched Then
            LoadedVR.SelectedVRID = SenderObj.ID
            LoadedVR.SelectedVRN = FormatVRN(SenderObj.VRN)
            LoadedVR.SelectedName = SenderObj.CompanyName
        End If
        RaiseEvent ResetComboItm(SenderObj.CompanyName, SenderObj.ID)
    End Sub
    ''' <summary>
    ''' Used when leaving a record. It validates and saves but, unlike Save, does not touch list
    ''' rows or reset the form.
    ''' </summary>
    Private Function AutoSave(Optional ByRef NoCls As Boolean = False) As Boolean
        AutoSave = False
        If Not ValidateForm() Then
            Exit Function
        End If
        SavePRRec()

        AutoSave = True
    End Function
    ''' <summary>
    ''' id 0 is how InitNew asks for a blank record.
    ''' </summary>
    Public Sub LoadData(ByRef id As Long)

        SenderObj = My.Application.DataCon.GetVATReg(id)
        CompName.Text = SenderObj.CompanyName
        ContactTtl.Text = SenderObj.ContactTtl
        ContactFore1.Text = SenderObj.ContactFore1
        ContactFore2.Text = SenderObj.ContactFore2
        ContactSur.Text = SenderObj.ContactSur
        contactTelNo.Text = SenderObj.contactTelNo
        CompanyAddress1.Text = SenderObj.CompanyAddress1
        CompanyAddress2.Text = SenderObj.CompanyAddress2
        CompanyAddress3.Text = SenderObj.CompanyAddress3
        CompanyPostcode.Text = SenderObj.CompanyPostcode
        VRN.Text = SenderObj.VRN
        VATRegDate.Text = FormatDt(SenderObj.VatRegDate)
        prinPlaceOfBis.Text = SenderObj.encPrincPlaceOfBus
        SelectedsndrID = SenderObj.sndrID

        chkFlatRate.Checked = SToB(SenderObj.flatRate)
        chkCash.Checked = SToB(SenderObj.cashAcc)
        chkRetail.Checked = SToB(SenderObj.retailSchm)
        chkMargin.Checked = SToB(SenderObj.marginSchm)
        chkPartExempt.Checked = SToB(SenderObj.partialExmpt)
        chkGoldSpec.Checked = SToB(SenderObj.goldSpecAccShm)
        chkInAct.Checked = SToB(SenderObj.InActive)
        ' Setting ReportPeriod may raise CheckedChanged and rebuild the month list. The explicit
        ' InitStartMonth covers the case where the right radio button was already checked and no
        ' event fired. StartMonth is set last so its position indexes the list built for this
        ' period.
        ReportPeriod = SenderObj.ReportPeriod
        InitStartMonth()
        StartMonth = cIntS(SenderObj.StartMonth)

    End Sub

    ''' <summary>
    ''' Returns whether the caller may leave the current record. It returns True while saving or
    ''' when the record is blank, and False if the autosave fails validation. After a successful
    ''' autosave it makes sure the list has a row showing the record.
    ''' </summary>
    Private Function ChkTouched() As Boolean
        If m_IsSaving Then
            ChkTouched = True
            Exit Function
        End If
        If IsBlank Then
            ChkTouched = True
            Exit Function
        End If
        If Not AutoSave() Then
            ChkTouched = False
            Exit Function
        End If
        ChkTouched = True
        ' The return value is already True here. The row update below is skipped during a
        ' search-driven selection.
        If srching Then Exit Function
        Dim LI As ListViewItem
        If SenderObj.ID > 0 Then
            LI = RTI.GetLVIByData(lvSenders, SenderObj.ID)
            If Not LI Is Nothing Then
                LI.Tag = CStr(SenderObj.ID)
                LI.Text = FormatVRN(SenderObj.VRN)
                LI.SubItems(1).Text = SenderObj.CompanyName
            Else
                ' Items.Add sets the company name as the text, which is then replaced by the
                ' formatted VRN. The name goes into sub-item 1, matching the VRN/name layout used
                ' by Save.
                LI = lvSenders.Items.Add(SenderObj.CompanyName)
                LI.Tag = CStr(SenderObj.ID)
                LI.Name = CStr(SenderObj.ID)
                LI.Text = FormatVRN(SenderObj.VRN)
                LI.SubItems.Add(SenderObj.CompanyName)
            End If
        Else
            LI = lvSenders.Items.Add(SenderObj.CompanyName)
            LI.Tag = CStr(SenderObj.ID)
            LI.Name = CStr(SenderObj.ID)
            LI.Text = FormatVRN(SenderObj.VRN)
            LI.SubItems.Add(SenderObj.CompanyName)
        End If
    End Function
    ''' <summary>
    ''' A saved record is never blank. A new record is blank only when all ten name, contact and
    ''' address boxes are empty, so one with only a VRN or a date counts as blank and is dropped
    ''' without an autosave.
    ''' </summary>
    Private ReadOnly Property IsBlank() As Boolean
        Get
            Dim Count As Integer = 0
            IsBlank = True

            If (SenderObj.ID > 0) Then
                IsBlank = False
                Exit Property
            End If

            If CompName.Text <> "" Then
                Count = Count + 1
            End If
            If ContactFore2.Text <> "" Then
                Count = Count + 1
            End If
            If ContactSur.Text <> "" Then
                Count = Count + 1
            End If
            If ContactFore1.Text <> "" Then
                Count = Count + 1
            End If
            If ContactTtl.Text <> "" Then
                Count = Count + 1
            End If
            If contactTelNo.Text <> "" Then
                Count = Count + 1
            End If
            If CompanyAddress1.Text <> "" Then
                Count = Count + 1
            End If
            If CompanyAddress2.Text <> "" Then
                Count = Count + 1
            End If
            If CompanyAddress3.Text <> "" Then
                Count = Count + 1
            End If
            If CompanyPostcode.Text <> "" Then
                Count = Count + 1
            End If
            If Count > 0 Then
                IsBlank = False
            End If
            Exit Property
        End Get
    End Property
    ''' <summary>
    ''' Autosaves the current record first. If that fails validation, the form stays on the current
    ''' record.
    ''' </summary>
    Private Sub AddNew()
        If Not ChkTouched() Then Exit Sub
        ShowSenderClr()
    End Sub
    ''' <summary>
    ''' With one registration, setting Selected already raises ItemSelectionChanged and loads the
    ''' row. The explicit ItemClick call then returns early, because that ID is already loaded.
    ''' </summary>
    Public Sub ShowSenderSelect()
        If lvSenders.Items.Count = 1 Then
            ClearForm(Me)
            lvSenders.Items(0).Selected = True
            lvSenders_ItemClick(lvSenders.Items(0))
        Else
            ShowSenderClr()
        End If
    End Sub
    Public Sub ShowSenderClr()
        ' Clearing a search box that had text raises TextChanged, which re-queries the list before
        ' the form is reset.
        findCName.Text = ""
        findVRN.Text = ""
        ClearForm(Me)
        InitNew()
        CompName.Focus()
    End Sub
    ''' <summary>
    ''' Passes both search strings and the inverse of the include-inactive box, so inactive
    ''' registrations are left out unless it is ticked.
    ''' </summary>
    Private Sub PopLV()
        My.Application.DataCon.PopulateVatRegLV(lvSenders, findCName.Text, findVRN.Text, Not chkIncInAct.Checked, True)
    End Sub
    'UPGRADE_NOTE: Validate was upgraded to Validate_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
    Private Function Validate_Renamed() As Boolean

        ' Checks each contact field's format only when that field has text. Forename 1 is checked
        ' only when a title is also entered, and the company name is tested without trimming.
        Dim E As String = ""
        Validate_Renamed = False

        If CompName.Text = "" Then
            MsgBox("Please enter a company name", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Missing Value")
            CompName.Focus()
            Exit Function
        End If
        If ContactTtl.Text <> "" AndAlso Not ValidTitle Then
            MsgBox("Please enter a valid contact title", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Invalid Value")
            ContactTtl.Focus()
            Exit Function
        End If
        If ContactFore1.Text <> "" AndAlso ContactTtl.Text <> "" AndAlso Not ValidFore1 Then
            MsgBox("Please enter a valid contact forename 1", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Invalid Value")
            ContactFore1.Focus()
            Exit Function
        End If
        If ContactFore2.Text <> "" AndAlso Not ValidFore2 Then
            MsgBox("Please enter a valid contact forename 2", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Invalid Value")
            ContactFore2.Focus()
            Exit Function
        End If
        If ContactSur.Text <> "" AndAlso Not ValidSur Then
            MsgBox("Please enter a valid contact surname", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Invalid Value")
            ContactSur.Focus()
            Exit Function
        End If
        If contactTelNo.Text <> "" AndAlso Not ValidTelno Then
            MsgBox("Please enter a valid contact telephone number", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Exclamation, "   Invalid Value")
            contactTelNo.Focus()
            Exit Function
        End If

        Return True

    End Function
    ''' <summary>
    ''' Gathers every failing field into one comma-separated list and shows a single message. If the
    ''' title and telephone fail, the message reads "Must provide valid Title, Telephone Number
    ''' before any submissions are allowed to be made."
    ''' </summary>
    Private Function ProvideValid() As Boolean
        'returns false if any provide values are blank.
        Dim E As String = ""

        If Trim(CompName.Text) = "" Then AddToStr(E, "company name")
        If Not ValidTitle Then AddToStr(E, "Title")
        If Not ValidFore1 Then AddToStr(E, "Forename 1")
        If Not ValidFore2 Then AddToStr(E, "Forename 2")
        If Not ValidSur Then AddToStr(E, "Surname")
        If Not ValidTelno Then AddToStr(E, "Telephone Number")

        If E <> "" Then
            MsgBox("Must provide valid " & E & " before any submissions are allowed to be made.", MsgBoxStyle.ApplicationModal + MsgBoxStyle.Information, "   Invalid Values")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Appends R to M with ", " between them, after trimming both. An empty R leaves M unchanged.
    ''' Example: M = "Title" and R = " Surname " gives "Title, Surname".
    ''' </summary>
    Private Sub AddToStr(ByRef M As String, R As String)
        Dim T As String = Trim(R)
        M = Trim(M)
        If M <> "" Then
            If T <> "" Then M &= ", " & T
        Else
            M = T
        End If
    End Sub
    ''' <summary>
    ''' These read-only wrappers run the Validation checks on the current text. Both forenames use
    ''' ValidFore.
    ''' </summary>
    Private ReadOnly Property ValidTitle As Boolean
        Get
            Return Validation.ValidTitle(ContactTtl.Text)
        End Get
    End Property
    Private ReadOnly Property ValidFore1 As Boolean
        Get
            Return Validation.ValidFore(ContactFore1.Text)
        End Get
    End Property
    Private ReadOnly Property ValidFore2 As Boolean
        Get
            Return Validation.ValidFore(ContactFore2.Text)
        End Get
    End Property
    Private ReadOnly Property ValidSur As Boolean
        Get
            Return Validation.ValidSur(ContactSur.Text)
        End Get
    End Property
    Private ReadOnly Property ValidTelno As Boolean
        Get
            Return Validation.ValidTelno(contactTelNo.Text)
        End Get
    End Property
    ''' <summary>
    ''' True when the trimmed text matches any of the Like patterns, checked in order. With no
    ''' patterns, UBound is -1, the loop never runs, and the result is False.
    ''' </summary>
    Private Function ValidateTB(ByRef TB As TextBox, ByVal ParamArray p() As Object) As Boolean
        ValidateTB = False
        Dim I As Integer
        For I = 0 To UBound(p)
            If Trim(TB.Text) Like p(I) Then
                ValidateTB = True
                Exit For
            End If
        Next I
    End Function

    ''' <summary>
    ''' Loads a blank record, then picks the sender automatically when only one exists.
    ''' </summary>
    Private Sub InitNew()
        LoadData(0)
        If cbosenders.Items.Count = 1 Then cbosenders.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' This event fires for deselection too, so only the newly selected item is passed on.
    ''' </summary>
    Private Sub lvSenders_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles lvSenders.ItemSelectionChanged
        If e.Item.Selected Then
            lvSenders_ItemClick(e.Item)
        End If
    End Sub
    ''' <summary>
    ''' The combo is filled first so the sender selection in InitNew and LoadData can find its
    ''' entries. The list is filled last.
    ''' </summary>
    Public Sub PrepForm()
        PopSenders()
        InitNew()
        PopLV()
    End Sub

    Private Sub DeleteBtn_Click(sender As Object, e As System.EventArgs) Handles DeleteBtn.Click
        If MsgBox("Are you sure that you want to delete this VAT registration?", MsgBoxStyle.ApplicationModal + MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, "   Delete VAT Registration") = MsgBoxResult.Yes Then
            ' An unsaved record has nothing to delete. Setting m_IsDeleted stops FormClosing from
            ' autosaving it.
            If Val(SenderObj.ID) < 1 Then
                m_IsDeleted = True
                Me.Close()
            ElseIf Delete() Then
                m_IsDeleted = True


                Me.Close()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Any exception from DeleteVatReg is shown and returns False, so the form stays open.
    ''' </summary>
    Private Function Delete() As Boolean
        Dim E As String = ""
        Delete = False
        Try
            My.Application.DataCon.DeleteVatReg(SenderObj)
            If E <> "" Then
                MsgBox(E, MsgBoxStyle.Exclamation, "   Delete VAT Registration")
                Delete = False
            Else
                Delete = True
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' fNbrI maps each typed character. A result of 0 swallows the key, and any other result
    ''' replaces it.
    ''' </summary>
    Private Sub Nbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles VRN.KeyPress, findVRN.KeyPress
        Dim Index As Short = Asc(eventArgs.KeyChar)
        Index = fNbrI(Index)
        eventArgs.KeyChar = Chr(Index)
        If Index = 0 Then eventArgs.Handled = True
    End Sub
    ''' <summary>
    ''' Remembers the selected sender's Ref, refills the combo, and reselects that sender when its
    ''' Ref is positive.
    ''' </summary>
    Public Sub PopSenders()
        Dim S As String = ""
        If cbosenders.SelectedIndex > -1 Then
            Dim S1 As Lists.ListFld = cbosenders.SelectedItem
            S = S1.Ref
        End If

        My.Application.DataCon.PopulateSendersCB(cbosenders, True)
        If S <> "" AndAlso cLongS(S) > 0 Then
            Lists.SetLFList(cbosenders, S)
        End If

    End Sub

    ''' <summary>
    ''' Opens the sender form modally on a blank sender. Afterwards the combo is refreshed, and a
    ''' sender created there is selected. Otherwise PopSenders restores the previous choice.
    ''' </summary>
    Private Sub AddSenderBtn_Click(sender As Object, e As EventArgs) Handles AddSenderBtn.Click
        Dim F As New frmSndrs
        F.PrepForm()
        F.ShowSenderClr()
        F.ShowDialog()
        PopSenders()
        If F.LastSenderWasNew Then
            Lists.SetLFList(cbosenders, F.LastNewSenderID)
        End If
    End Sub

    ''' <summary>
    ''' One handler serves both search boxes and the inactive checkbox, so the list is re-queried on
    ''' every keystroke. Setting Selected already raises ItemSelectionChanged, which runs
    ''' lvSenders_ItemClick while srching is set. The explicit call then acts only if that first
    ''' call did not load the row.
    ''' </summary>
    Private Sub findCName_TextChanged(sender As Object, e As EventArgs) Handles findCName.TextChanged, findVRN.TextChanged, chkIncInAct.CheckedChanged
        PopLV()
        ' With zero or several matches nothing is selected, and the edit panel keeps its current
        ' record.
        If lvSenders.Items.Count = 1 Then
            srching = True
            lvSenders.Items(0).Selected = True
            lvSenders_ItemClick(lvSenders.Items(0))
            srching = False
        End If
    End Sub

    Private Sub ClearBtn_Click(sender As Object, e As EventArgs) Handles ClearBtn.Click
        ' Each assignment that changes a value raises findCName_TextChanged, so the list can be
        ' re-queried up to three times.
        findVRN.Text = ""
        findCName.Text = ""

        chkIncInAct.Checked = False
    End Sub

    Private Sub frmVATRegs_Shown(sender As Object, e As System.EventArgs) Handles MyBase.Shown
        CompName.Focus()
    End Sub

    Private Sub optPeriodChange_CheckedChanged(sender As Object, e As EventArgs) Handles optA.CheckedChanged, optM.CheckedChanged, optQ.CheckedChanged, optO.CheckedChanged
        Dim RB As RadioButton = sender
        ' CheckedChanged fires for both the unchecked and the checked button, so only the newly
        ' checked one rebuilds the list.
        If Not RB.Checked Then Exit Sub
        InitStartMonth()
    End Sub
    ''' <summary>
    ''' The period decides the months offered: O gives none, M gives January, Q gives January to
    ''' March, and A gives all twelve. Because every list starts at January, index + 1 equals the
    ''' month number.
    ''' </summary>
    Private Sub InitStartMonth()
        Dim CurSIx As Integer = cboStartMonth.SelectedIndex
        cboStartMonth.Items.Clear()
        Dim Stp As Integer = 0
        If optO.Checked Then Stp = 0
        If optM.Checked Then Stp = 1
        If optQ.Checked Then Stp = 3
        If optA.Checked Then Stp = 12
        If Stp >= 1 Then
            cboStartMonth.Items.Add(New Lists.ListFld("January", 1))
        End If
        If Stp >= 3 Then
            cboStartMonth.Items.Add(New Lists.ListFld("February", 2))
            cboStartMonth.Items.Add(New Lists.ListFld("March", 3))
        End If
        If Stp = 12 Then
            cboStartMonth.Items.Add(New Lists.ListFld("April", 4))
            cboStartMonth.Items.Add(New Lists.ListFld("May", 5))
            cboStartMonth.Items.Add(New Lists.ListFld("June", 6))
            cboStartMonth.Items.Add(New Lists.ListFld("July", 7))
            cboStartMonth.Items.Add(New Lists.ListFld("August", 8))
            cboStartMonth.Items.Add(New Lists.ListFld("September", 9))
            cboStartMonth.Items.Add(New Lists.ListFld("October", 10))
            cboStartMonth.Items.Add(New Lists.ListFld("November", 11))
            cboStartMonth.Items.Add(New Lists.ListFld("December", 12))
        End If
        ' The combo is disabled when the list is empty (O, or no option checked).
        cboStartMonth.Enabled = (cboStartMonth.Items.Count > 0)
        Select Case cboStartMonth.Items.Count
            Case 0
                cboStartMonth.SelectedIndex = -1
            Case 1
                cboStartMonth.SelectedIndex = 0
            Case 2 To 3
                ' Keeps the month within the quarter: May (index 4) under annual becomes index 1,
                ' February, under quarterly. A previous -1 gives -1 Mod 3 = -1, so nothing is
                ' selected.
                cboStartMonth.SelectedIndex = CurSIx Mod 3
            Case Else
                ' Annual keeps the old index, which is always valid because the earlier list was
                ' the same size or shorter.
                cboStartMonth.SelectedIndex = CurSIx
        End Select
    End Sub

    Private Sub frmVATRegs_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove
        ' Clears the revert flag so the next list click tries the autosave again.
        SetFlag = False
    End Sub

    Private Sub ImpRegsBtn_Click(sender As Object, e As EventArgs) Handles ImpRegsBtn.Click

        ' The import dialog gets and returns the registration refs through mainMenu.VATRegs. They
        ' are copied back even when no import ran.
        Dim F As New OTSnPMenu(SnPMenu._MenuTyp.Reg)
        F.Refs = mainMenu.VATRegs
        F.ShowDialog()
        mainMenu.VATRegs = F.Refs
        ' The combo and list are refreshed only after an import actually ran.
        If Not F.ImportRan Then Exit Sub
        PopSenders()
        PopLV()


    End Sub
    ''' <summary>
    ''' Set by lvSenders_ItemClick when it reverts the selection, and cleared by mouse movement over
    ''' the form.
    ''' </summary>
    Private SetFlag As Boolean = False
    Private _IsLite As Boolean

    Private Sub tbDate_Validated(sender As Object, e As EventArgs) Handles VATRegDate.Validated
        Dim T As TextBox = sender
        If T.Text = "" Then Exit Sub
        ' When focus leaves the date box, a parsable date is rewritten through FormatDt and
        ' anything else is cleared. The text left in the box is therefore a formatted date or
        ' empty.
        If IsDate(T.Text) Then
            T.Text = FormatDt(T.Text)
        Else
            T.Text = ""
        End If

    End Sub

End Class
