' Edits sender records: a list view of senders sits beside fields for name, type and agent
' reference number, and all reads, writes and deletes go through My.Application.DataCon. Selecting
' a list item loads that sender. Moving away from a record with entries first autosaves it, and a
' failed autosave puts the selection back. Each save raises ResetComboItm with the sender's name
' and id. PrepForm fills the type drop-down, loads a blank record and fills the list; in lite mode
' the form works only with the first listed sender. The authorisation, link and agent buttons save
' first, then open another dialog.
Imports LandaVio
Imports LandaVio.GlobalProcs
Imports EvtaNor
Imports HSDVATDropDowns

Imports VATPro.clsInitialiseForm

Friend Class frmSndrs
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Record currently shown on the form; an sndrID of zero or less marks a new, unsaved sender.
	''' LoadData replaces the whole object.
	''' </summary>
	Private SenderObj As New LandaVio.SenderRec(RTI.TestMode)
	Dim lvwColumnSorter As HSDVATControls.ListViewColumnSorter
	''' <summary>
	''' Blocks a second save from starting while one runs, and makes ChkTouched pass during a save.
	''' </summary>
	Private m_IsSaving As Boolean = False
	''' <summary>
	''' Set when the shown sender is deleted or a new one is discarded, so FormClosing skips the
	''' autosave.
	''' </summary>
	Private m_IsDeleted As Boolean = False
	Public Last_prID As Integer
	''' <summary>
	''' Refreshed on every save; a sender saved again stays "new" while its id still equals
	''' LastNewSenderID.
	''' </summary>
	Public LastSenderWasNew As Boolean = False
	Public LastNewSenderID As Long
	Private _IsLite As Boolean
	
	Public Event ResetComboItm(ByVal n As String, ByVal id As Long)
	
	Private Sub Senders_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		On Error GoTo ErrHand

        '**********************************************
        'Form Senders_Load
        '**********************************************
        lvwColumnSorter = New HSDVATControls.ListViewColumnSorter()
		' Attaching the sorter here lets lvSenders_ColumnClick re-sort by changing only its column
		' and order.
		Me.lvSenders.ListViewItemSorter = lvwColumnSorter
		_IsLite = Constants.IsLite
		' Lite mode hides the links button and disables adding, so only the first sender in the
		' list can be used.
		AddNewBtn.Enabled = Not _IsLite
		Button1.Visible = Not _IsLite
		Exit Sub
ErrHand: 
		DispErr()
	End Sub
	
	Private Sub AddNewBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AddNewBtn.Click
		'**********************************************
		'AddNewBtn_Click
		'**********************************************
		AddNew()
	End Sub
	
	Private Sub CloseBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CloseBtn.Click
		'**********************************************
		'CloseBtn_Click
		'**********************************************
		Me.Close()
	End Sub
	
	Private Sub SaveBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles SaveBtn.Click
		On Error GoTo ErrHand

        '**********************************************
        'SaveBtn_click
        '**********************************************
        If m_IsSaving Then Exit Sub
		m_IsSaving = True
		Em = "SaveBtn"
		Save()
		m_IsSaving = False
		Exit Sub
ErrHand: 
		' Reset on error as well, or every later save would exit at the guard.
		m_IsSaving = False
		DispErr()
	End Sub
	
	''' <summary>
	''' Called from SelectedIndexChanged and the ShowSender methods rather than wired to an event.
	''' In lite mode the passed item is ignored and the first list item is always used.
	''' </summary>
	Private Sub lvSenders_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)
        '**********************************************
        'lvSenders ItemClick
        '**********************************************
        Dim id As Long
		If _IsLite Then
            If lvSenders.Items.Count > 0 Then
                Item = lvSenders.Items(0)
                ' Tag holds the sender id, so a match with the shown record means nothing needs
                ' loading.
                If Val(Item.Tag) <> SenderObj.sndrID Then
                    id = Val(Item.Tag)
                    LoadData(id)
                    Last_prID = SenderObj.sndrID
                End If
            End If
		ElseIf Val(Item.Tag) <> SenderObj.sndrID And Not _IsLite Then 
            ' If SetFlag is set, or the autosave of the current record fails validation, the list
            ' selection is moved back to the shown sender. SetFlag then stays True until the mouse
            ' moves over the form, so further clicks revert without another autosave attempt.
            If SetFlag OrElse Not ChkTouched() Then
                If SenderObj.sndrID > 0 Then
                    SetFlag = True
                    setLVByData(lvSenders, SenderObj.sndrID)
                End If
            Else
                id = Val(Item.Tag)
                LoadData(id)
                Last_prID = SenderObj.sndrID
            End If
		End If
    End Sub

    Private Sub lvSenders_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvSenders.ColumnClick
        '**********************************************
        'lvSenders ColumnClick
        '**********************************************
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
    ''' A non-blank record that fails validation cancels the close, keeping the form open for
    ''' correction.
    ''' </summary>
    Private Sub Senders_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (Not m_IsDeleted) AndAlso (Not IsBlank) Then
            If Not AutoSave() Then e.Cancel = True
        End If
    End Sub

    Private Sub SenderName_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles senderName.KeyPress, ARN.KeyPress, senderType.KeyPress
        '**********************************************
        'SenderName_KeyPress
        '**********************************************
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' A backslash typed into the name, type or ARN box is turned into Chr(0) and marked
        ' handled, so it never reaches the text.
        If eventArgs.KeyChar = "\" Then KeyAscii = 0
        If KeyAscii = 0 Then eventArgs.KeyChar = Chr(0)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clr False keeps the saved record on screen for the button handlers. IncARN True also
    ''' requires an ARN. Returns False only when validation fails.
    ''' </summary>
    Private Function Save(Optional Clr As Boolean = True, Optional IncARN As Boolean = False) As Boolean
        '**********************************************
        'Save
        '**********************************************
        Dim IsNewRec As Boolean
        Save = False
        If ValidateForm(IncARN) = False Then Exit Function
        ' Worked out before SavePRRec, because the list item must be added for a new sender but
        ' only renamed for an existing one.
        IsNewRec = SenderObj.sndrID <= 0
        SavePRRec()
        Dim SKey As String = CStr(SenderObj.sndrID)
        If IsNewRec Then
            Dim itm As ListViewItem = New ListViewItem()
            itm.Tag = SenderObj.sndrID
            ' The item's Name is the id string, so ContainsKey finds it by key on later saves.
            itm.Name = SKey
            itm.Text = SenderObj.SenderName
            lvSenders.Items.Add(itm)
        Else
            If lvSenders.Items.ContainsKey(SKey) Then
                Dim itm As ListViewItem = lvSenders.Items(SKey)
                itm.Text = SenderObj.SenderName

            End If
        End If
        Last_prID = Val(SenderObj.sndrID)
        If IsNewRec OrElse LastNewSenderID = Val(SenderObj.sndrID) Then
            LastSenderWasNew = True
            LastNewSenderID = Val(SenderObj.sndrID)
        Else
            LastSenderWasNew = False
        End If
        If Clr Then
            ' When exactly one sender is listed, that sender stays on screen instead of the form
            ' clearing to a blank new record.
            If Not lvSenders.Items.Count = 1 Then
                AddNew()
                lvSenders.SelectedIndices.Clear()
            End If
        End If
        Save = True

    End Function

    ''' <summary>
    ''' Shows a message and focuses the offending box on failure. The name is always required; the
    ''' ARN is checked only for the agent authorisation path.
    ''' </summary>
    Private Function ValidateForm(IncARN As Boolean) As Boolean
        '**********************************************
        'ValidateForm
        '**********************************************
        If Trim(senderName.Text) = "" Then
            MsgBox("Please enter a sender name", MsgBoxStyle.Exclamation, "   Missing Value")
            senderName.Focus()
            Exit Function
        ElseIf IncARN AndAlso Trim(ARN.Text) = "" Then
            MsgBox("Please enter an agent reference number", MsgBoxStyle.Exclamation, "   Missing Value")
            ARN.Focus()
            Exit Function
        Else
            Return True

        End If
    End Function

    ''' <summary>
    ''' Copies the trimmed fields into SenderObj, saves it, then raises ResetComboItm with the saved
    ''' name and id.
    ''' </summary>
    Private Sub SavePRRec()
        '**********************************************
        'SavePRRec
        '**********************************************
        SenderObj.SenderName = Trim(senderName.Text)
        SenderObj.SenderType = Trim(senderType.Text)
        SenderObj.ARN = Trim(ARN.Text)
        Dim IsNewRec As Boolean = SenderObj.sndrID <= 0
        My.Application.DataCon.SaveSenderRec(SenderObj, True)
        If IsNewRec OrElse LastNewSenderID = Val(SenderObj.sndrID) Then
            LastSenderWasNew = True
            LastNewSenderID = Val(SenderObj.sndrID)
		Else
			LastSenderWasNew = False
		End If
		
        RaiseEvent ResetComboItm(SenderObj.SenderName, SenderObj.sndrID)

    End Sub
	
    ''' <summary>
    ''' Validates without the ARN check, so a record can be autosaved with an empty agent reference.
    ''' </summary>
    Private Function AutoSave(Optional ByRef NoCls As Boolean = False) As Boolean
        '**********************************************
        'AutoSave
        '**********************************************
        AutoSave = False
        If ValidateForm(False) = False Then Exit Function
        SavePRRec()
        AutoSave = True
    End Function
	
	
	''' <summary>
	''' An id of 0 is what InitNew passes to get a blank record.
	''' </summary>
	Sub LoadData(ByRef id As Long)
        '**********************************************
        'LoadData
        'Load data for the requested sender
        '**********************************************
        ClearForm(Me)
		
        SenderObj = My.Application.DataCon.GetSenderRec(id, True)
		
		SenderName.Text = SenderObj.SenderName
		Dim dudField As String
		dudField = SenderObj.HMRCAuth
        ' HMRCAuth is held as a string. When it converts to True, the grant button is replaced by
        ' the authorisation date and a re-authorise button.
        If SToB(dudField) Then
            GrantBtn.Visible = False
            lblAuth.Visible = True
            lblAuth.Text = "Authorisation Granted " & FormatDt(SenderObj.AuthDate)
            ReAuthBtn.Visible = True
        Else
            GrantBtn.Visible = True
            lblAuth.Visible = False
            ReAuthBtn.Visible = False
        End If
        ARN.Text = Trim(SenderObj.ARN)
		senderType.Text = SenderObj.SenderType
		' Runs after ARN is filled, so a sender whose type is not Agent ends with an empty,
		' disabled ARN box.
		EnabARN()
	End Sub


    ''' <summary>
    ''' Returns True when there is nothing to save, or the autosave succeeded. After a save it makes
    ''' sure the list has an item for the sender, with Tag and Name set to the id.
    ''' </summary>
    Private Function ChkTouched() As Boolean
        '**********************************************
        'ChkTouched
        '**********************************************
        If m_IsSaving Then Return True
        If IsBlank Then Return True 'Allow blank record to pass thru'
        If AutoSave() Then
            ChkTouched = True
            Dim itm As ListViewItem
            If SenderObj.sndrID > 0 Then
                ' A saved sender missing from the list, for example right after its first
                ' autosave, gets a new item.
                itm = GetLVIByData(lvSenders, SenderObj.sndrID)
                If itm Is Nothing Then itm = lvSenders.Items.Add(SenderObj.SenderName)
            Else
                itm = lvSenders.Items.Add(SenderObj.SenderName)
            End If
            itm.Tag = CStr(SenderObj.sndrID)
            itm.Name = CStr(SenderObj.sndrID)
            itm.Text = SenderObj.SenderName
        Else
            ChkTouched = False
        End If

    End Function

    ''' <summary>
    ''' An existing sender is never blank. A new one counts as blank only while its name box is
    ''' empty, since the name is the only field counted.
    ''' </summary>
    Private ReadOnly Property IsBlank As Boolean
        Get
            Dim FlCount = 0
            IsBlank = True

            If SenderObj.sndrID > 0 Then
                '*********** Existing sender record
                IsBlank = False
                Exit Property
            End If

            '*********** New sender record
            If senderName.Text <> "" Then FlCount += 1

            If FlCount > 0 Then IsBlank = False 'This is a new record with at least one item filled in'

        End Get
    End Property

    ''' <summary>
    ''' If the current record cannot be autosaved it stays on screen and no blank record is shown.
    ''' </summary>
    Private Sub AddNew()
        '**********************************************
        'AddNew
        '**********************************************
        If ChkTouched() = False Then Exit Sub
        ShowSenderClr()

    End Sub


    Public Sub ShowSenderSelect()
        '**********************************************
        'ShowSenderSelect
        '**********************************************
        If lvSenders.Items.Count = 1 Then
            ClearForm(Me)
            lvSenders.Items(0).Selected = True
            lvSenders_ItemClick(lvSenders.Items(0))
        Else
            ShowSenderClr()
        End If

    End Sub

    Public Sub ShowSenderClr()
        '**********************************************
        'ShowSenderClr
        '**********************************************
        ClearForm(Me)
        ' In lite mode with any sender listed, the first sender is shown instead of a blank
        ' record.
        If _IsLite And lvSenders.Items.Count > 0 Then
            lvSenders.Items(0).Selected = True
            lvSenders_ItemClick(lvSenders.Items(0))
        Else
            InitNew()
            senderName.Focus()
        End If

    End Sub

    Private Sub PopLV()
        '**********************************************
        'PopLV
        '**********************************************
        My.Application.DataCon.PopulateSendersLV(lvSenders)

    End Sub

    Private Function Validate_Renamed() As Boolean
        '**********************************************
        'Validate
        '**********************************************
        Dim msg As String = ""

        Validate_Renamed = False
        If senderName.Text = "" Then
            MsgBox("Please enter a sender name", MsgBoxStyle.Exclamation, "   Missing Value")
            senderName.Focus()
            Exit Function
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Appends R to M with a comma separator after trimming both. For example, M " A " and R "B"
    ''' give "A, B", M "" and R " B " give "B", and a blank R leaves M trimmed.
    ''' </summary>
    Private Sub AddToStr(ByRef M As String, R As String)
        '**********************************************
        'AddToStr
        '**********************************************
        Dim st As String
        st = Trim(R)
        M = Trim(M)
        If M <> "" Then
            If st <> "" Then
                M = M & ", " & st
            End If
        Else
            M = st
        End If
    End Sub

    Private Sub InitNew()
        Dim id As Long = 0
        LoadData(id)
    End Sub


    Private Sub lvSenders_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lvSenders.SelectedIndexChanged
        '**********************************************
        'lvSenders SelectedIndexChanged
        '**********************************************
        Try
            ' Selection changes that clear the selection are ignored; errors from loading are
            ' shown as a message.
            If lvSenders.SelectedItems.Count > 0 Then lvSenders_ItemClick(lvSenders.SelectedItems(0))
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' The type drop-down is filled before InitNew, so the blank record's type can be set. The list
    ''' is filled last.
    ''' </summary>
    Public Sub PrepForm()
        '**********************************************
        'PrepForm
        '**********************************************
        _IsLite = Constants.IsLite
        PopDropDown(senderType, "SenderType")
        InitNew()
        PopLV()

    End Sub

    Private Sub DeleteBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteBtn.Click
        '***********************************************
        'DeleteBtn Click
        '***********************************************
        Dim msg As String
        msg = "Are you sure that you want to delete this Sender?"
        If MsgBox(msg, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "   Delete Sender") = MsgBoxResult.Yes Then
            ' An unsaved new sender has nothing stored, so it is simply discarded by closing.
            If Val(SenderObj.sndrID) < 1 Then
                'New record
                m_IsDeleted = True
                Close()
            ElseIf Delete() Then
                m_IsDeleted = True
                Close()
            End If
        End If

    End Sub

    ''' <summary>
    ''' DataCon reports a refused delete through msg; any non-empty message, or an exception, counts
    ''' as failure.
    ''' </summary>
    Private Function Delete() As Boolean
        '***********************************************
        'Delete
        '***********************************************
        Delete = False
        Dim msg As String = ""
        Try
            My.Application.DataCon.DeleteSenderRec(SenderObj, msg)
            If msg <> "" Then
                MsgBox(msg, MsgBoxStyle.Exclamation, "   Delete Sender")
                Return False
            End If
            Return True
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly)
            Return False
        End Try

    End Function

    Private Sub GrantBtn_Click(sender As Object, e As EventArgs) Handles GrantBtn.Click, ReAuthBtn.Click
        '***********************************************
        'Grant Button Click
        '***********************************************
        If Not Save(False) Then Exit Sub

        Dim vs As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, UserSettingsFile, xmlPath, Licensing.SerNo, Licensing.PinNo, Licensing.LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
		Dim id As Long = cLongS(SenderObj.sndrID)

        ' Reloading after authorisation refreshes the granted label and the grant and re-authorise
        ' buttons.
        If vs.Authorise(id, True) Then
            LoadData(id)
        End If

    End Sub

    Private Sub frmSndrs_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        senderName.Focus()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The links dialog works with the stored id, so the sender is saved first and reloaded
        ' after the dialog closes.
        If Not Save(False) Then Exit Sub

        Dim f As New setSndrLnks()
        Dim id As Long = cLongS(SenderObj.sndrID)
        f.InitForm(id, SenderObj.SenderName)
        f.ShowDialog()
        LoadData(id)

    End Sub

    ''' <summary>
    ''' Set when a list click is reverted; cleared by mouse movement over the form itself.
    ''' </summary>
    Private SetFlag As Boolean = False
    Private Sub frmSndrs_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove

        SetFlag = False

    End Sub

    Private Sub senderName_TextChanged(sender As Object, e As EventArgs) Handles senderName.TextChanged

    End Sub

    Private Sub senderType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles senderType.SelectedIndexChanged
        EnabARN()
    End Sub

    Private Sub EnabARN()
        ' Compared in upper case, so any casing of "Agent" enables the ARN box and the agent
        ' authorisation button.
        If UCase(Trim(senderType.Text)) = "AGENT" Then
            EnabTB(ARN, True)
            agtAuthBtn.Enabled = True
        Else
            EnabTB(ARN, False)
            agtAuthBtn.Enabled = False
            ARN.Text = ""
        End If

    End Sub

    Private Sub agtAuthBtn_Click(sender As Object, e As EventArgs) Handles agtAuthBtn.Click

        ' A visible grant button means the sender has no HMRC authorisation yet, and agent
        ' authorisation needs it.
        If GrantBtn.Visible Then
            MsgBox("Please grant authorisation for VAT Pro to interact with HMRC first",
                   MsgBoxStyle.Information, "Unauthorised sender") : Exit Sub
        End If

        ' The ARN is required here, so the agent dialog always gets a saved sender with an agent
        ' reference.
        If Not Save(False, True) Then Exit Sub
        Dim f As New frmAgtAuthg
        Dim id As Long = cLongS(SenderObj.sndrID)
        f.LoadAgent(id)
        f.ShowDialog()

    End Sub

End Class
