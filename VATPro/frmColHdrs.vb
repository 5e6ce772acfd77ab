' Lets the user pair spreadsheet headers, held as ListFld entries (text plus Ref) in lstH, with
' system fields shown as rows of lvPairings. In each row, subitem 1 shows the paired header's text
' and its Tag keeps that header's Ref. Assigning moves a header out of lstH into the focused row,
' and unassigning or replacing it moves the header back to the end of lstH. Any such change sets
' UpdatedMapping, so OK first saves the pairing as a mapping profile through caller-supplied
' delegates, then hands lvPairings to Ref.GetResData. Loading a profile clears every row and pairs
' the rows again from the chosen profile.
Option Strict Off
Option Explicit On
Imports LandaVio.Lists
Imports LandaVio.GlobalProcs
Friend Class frmColHdrs
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to False on Load and to True only on the OK path after the results have been handed
    ''' over, so closing by Cancel or the window leaves IsOK False.
    ''' </summary>
    Private fgOk As Boolean
    Private lvwColumnSorter As HSDVATControls.ListViewColumnSorter
    ''' <summary>
    ''' Name of the current mapping profile. An empty value means no profile is loaded, so saving on
    ''' OK asks for a name.
    ''' </summary>
    Public LoadedMapping As String
    Public SubTyp As String
    ''' <summary>
    ''' Set by any assign or unassign, and cleared once a profile is saved or loaded.
    ''' </summary>
    Public UpdatedMapping As Boolean = False


    ''' <summary>
    ''' Supplied by the caller. It is called with lvPairings, a profile name and a default flag, and
    ''' returns True when the save succeeded.
    ''' </summary>
    Public SaveMappingProfDlg As cImportBase.dlg_SaveMapping
    Public ListProfMapsDlg As cImportBase.dlg_ListMappings
    Public PopulateMappingProfDlg As cImportBase.dlg_PopulateMappingProf

    ''' <summary>
    ''' Receives the final pairings in OkBtn_Click.
    ''' </summary>
    Public Ref As _IImport

    ''' <summary>
    ''' Both values must be non-empty, otherwise the label is cleared. For example, ("A1", "A3")
    ''' shows "Title Cell: A1   First Header Cell: A3".
    ''' </summary>
    Public Sub SetLabel(ByVal TitleFld As String, ByVal HdrField As String)

        If TitleFld <> "" And HdrField <> "" Then
            Dim SB As New System.Text.StringBuilder
            SB.AppendFormat("Title Cell: {0}   First Header Cell: {1}", TitleFld, HdrField)
            Label1.Text = SB.ToString()

        Else

            Label1.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' Clicking the same column again flips the order. For example, clicking column 0 twice sorts
    ''' ascending and then descending, and clicking column 1 afterwards starts again at ascending.
    ''' </summary>
    Private Sub lvPairings_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvPairings.ColumnClick
        ' Determine whether the column is the same as the last column clicked. 
        If e.Column = lvwColumnSorter.SortColumn Then
            ' Reverse the current sort direction for this column.
            If lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending Then
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Descending
            Else
                lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending. 
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = System.Windows.Forms.SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options. 
        Me.lvPairings.Sort()

    End Sub


    Public ReadOnly Property IsOK() As Boolean
        Get
            IsOK = fgOk
        End Get
    End Property
    Private Sub CancelBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Moves the selected header into the focused row. A header already in that row is returned to
    ''' lstH first.
    ''' </summary>
    Private Sub AssignBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AssignBtn.Click
        Dim li As Integer
        ' This local Ref shadows the form's Ref field inside this method.
        Dim Ref As Integer
        Dim Des As String
        li = lstH.SelectedIndex

        If lvPairings.FocusedItem Is Nothing Then MsgBox("Please Select A System Field") : Exit Sub
        If li = -1 Then MsgBox("Please Select A Spreadsheat Header") : Exit Sub
        UpdatedMapping = True
        Dim LFld As LandaVio.Lists.ListFld
        ' Captured before any insert, because the displaced header added below would otherwise be
        ' what is selected or shifted.
        LFld = lstH.SelectedItem
        If lvPairings.FocusedItem.SubItems.Count > 1 Then

            If lvPairings.FocusedItem.SubItems.Item(1).Text <> "" Then
                Dim lvi2 As System.Windows.Forms.ListViewItem = lvPairings.FocusedItem
                ' The displaced header goes to the end of lstH (index Count), so index li of the
                ' header being assigned stays valid for the RemoveAt below.
                Dim d As String = lvi2.SubItems.Item(1).Text, ind2 As Integer = lstH.Items.Count, Ref2 As Integer = cIntS(lvi2.SubItems.Item(1).Tag)
                lstH.Items().Insert(ind2, New LandaVio.Lists.ListFld(d, CStr(Ref2)))
                lvi2.SubItems.Item(1).Text = ""
                lvi2.SubItems.Item(1).Tag = ""
            End If

        End If

        Des = LFld.Text
        Ref = cIntS(LFld.Ref)
        lstH.Items.RemoveAt(li)
        If lvPairings.FocusedItem.SubItems.Count > 1 Then
            lvPairings.FocusedItem.SubItems.Item(1).Text = Des
        Else
            ' Rows with no subitem yet get one inserted at position 1, so the Tag line below
            ' always has a subitem to write to.
            lvPairings.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Des))
        End If
        lvPairings.FocusedItem.SubItems.Item(1).Tag = CStr(Ref)

    End Sub

    Private Sub UnassignBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles UnassignBtn.Click
        If lvPairings.FocusedItem Is Nothing Then MsgBox("Please Select A System Field") : Exit Sub
        Unasign()
    End Sub

    ''' <summary>
    ''' Puts the focused row's header back at the end of lstH, rebuilding its ListFld from the row's
    ''' text and the Ref kept in the Tag.
    ''' </summary>
    Private Sub Unasign()
        Dim Des As String
        Dim Ind As Integer
        Ind = GetIndex()
        ' A row without an assigned header (GetIndex returns -1) is left as it is, and
        ' UpdatedMapping stays unchanged.
        If Ind < 0 Then Exit Sub
        UpdatedMapping = True
        Des = lvPairings.FocusedItem.SubItems.Item(1).Text
        Dim ind2 As Integer = lstH.Items.Count
        lstH.Items().Insert(ind2, New LandaVio.Lists.ListFld(Des, CStr(Ind)))
        If lvPairings.FocusedItem.SubItems.Count > 1 Then
            lvPairings.FocusedItem.SubItems.Item(1).Text = ""
        Else
            lvPairings.FocusedItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, ""))
        End If
        lvPairings.FocusedItem.SubItems.Item(1).Tag = ""
    End Sub

    ''' <summary>
    ''' Returns the Ref stored in the focused row's subitem 1 Tag. It returns -1 when no row is
    ''' focused, the row has no subitem, or the Tag is empty.
    ''' </summary>
    Private Function GetIndex() As Integer
        GetIndex = -1

        If lvPairings.FocusedItem Is Nothing Then Exit Function
        If lvPairings.FocusedItem.SubItems.Count < 2 Then Exit Function
        If lvPairings.FocusedItem.SubItems.Item(1).Tag <> "" Then
            GetIndex = CInt(Val(lvPairings.FocusedItem.SubItems.Item(1).Tag))

        End If
    End Function


    Private Sub frmColHdrs_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        fgOk = False
        lvwColumnSorter = New HSDVATControls.ListViewColumnSorter()
        lvPairings.ListViewItemSorter = lvwColumnSorter

    End Sub
    Private Sub lstH_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstH.DoubleClick
        AssignBtn_Click(AssignBtn, New System.EventArgs())
    End Sub
    Private Sub lvPairings_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvPairings.DoubleClick
        UnassignBtn_Click(UnassignBtn, New System.EventArgs())
    End Sub
    Private Sub OkBtn_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OkBtn.Click
        If UpdatedMapping Then
            ' If saving fails or the naming dialog is cancelled, the form stays open and nothing
            ' is passed on.
            If Not SaveMapping(False) Then Exit Sub
        End If
        Ref.GetResData(lvPairings)
        fgOk = True
        Me.Close()

    End Sub
    Private Sub SaveMapBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveMapBtn.Click

        SaveMapping(True)

    End Sub

    ''' <summary>
    ''' Returns True when the flow may go on. With IsSave False and a profile loaded, the profile is
    ''' overwritten without a prompt and the default flag is passed as False. Otherwise frmCapMap
    ''' asks for a name. If the user continues without saving, the result is still True.
    ''' </summary>
    Private Function SaveMapping(ByVal IsSave As Boolean) As Boolean
        SaveMapping = False

        If Not IsSave AndAlso LoadedMapping <> "" Then
            If SaveMappingProfDlg(lvPairings, LoadedMapping, False) Then
                UpdatedMapping = False
                Return True
            End If
        Else

            Dim FrmM As New frmCapMap
            FrmM.SetUp(LoadedMapping, IsSave)
            FrmM.ShowDialog()
            If FrmM.CanContinue Then
                If FrmM.Save Then

                    If SaveMappingProfDlg(lvPairings, FrmM.PrfName, FrmM.IsDef) Then
                        LoadedMapping = FrmM.PrfName
                        UpdatedMapping = False
                        Return True
                    End If
                Else
                    Return True
                End If
            End If
        End If
    End Function
    Private Sub LoadMapBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadMapBtn.Click
        ' ListProfMapsDlg fills the selector's list with profile names, and is also given the
        ' current profile name.
        Dim FrmSel As New frmSelMpProf
        FrmSel.PopulateMappingProfDlg = PopulateMappingProfDlg
        ListProfMapsDlg(FrmSel.lstH, LoadedMapping)

        FrmSel.SubTyp = SubTyp
        FrmSel.ShowDialog()
        If Not FrmSel.IsOK Then Exit Sub
        UpdatedMapping = False
        LoadedMapping = FrmSel._ProfileName
        Dim lvi As System.Windows.Forms.ListViewItem
        ' The first pass sends every assigned header back to lstH, so all rows start empty before
        ' the profile is applied.
        For Each lvi In Me.lvPairings.Items
            If lvi.SubItems.Count > 1 Then

                If lvi.SubItems.Item(1).Text <> "" Then
                    Dim d As String = lvi.SubItems.Item(1).Text, ind2 As Integer = lstH.Items.Count, Ref2 As Integer = cIntS(lvi.SubItems.Item(1).Tag)
                    lstH.Items().Insert(ind2, New LandaVio.Lists.ListFld(d, CStr(Ref2)))
                    lvi.SubItems.Item(1).Text = ""
                    lvi.SubItems.Item(1).Tag = ""
                End If

            End If
        Next
        ' The second pass finds the matching profile row through the item's key, using this row's
        ' Text. It reads the header Ref from that row's Tag and moves the header with that Ref out
        ' of lstH. Profile rows with no header, or whose Ref is not in lstH, leave the row empty.
        For Each lvi In Me.lvPairings.Items
            If FrmSel.lvPairings.Items.ContainsKey(lvi.Text) Then

                Dim lvi2 As System.Windows.Forms.ListViewItem = FrmSel.lvPairings.Items.Item(lvi.Text)
                If lvi2.SubItems.Count < 2 Then Continue For
                If lvi2.SubItems.Item(1).Text = "" Then Continue For
                Dim ind As Long = CLng(lvi2.SubItems.Item(1).Tag)
                If ind < 0 Then Continue For
                ind = getheaderlstbInd(ind)
                If ind < 0 Then Continue For

                Dim LFld As LandaVio.Lists.ListFld
                LFld = lstH.Items().Item(CInt(ind))
                Dim Des As String = LFld.Text
                lstH.Items().RemoveAt(CInt(ind))

                If lvi.SubItems.Count > 1 Then
                    lvi.SubItems.Item(1).Text = Des
                Else
                    lvi.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Des))
                End If
                lvi.SubItems.Item(1).Tag = LFld.Ref

            End If
        Next
    End Sub


    ''' <summary>
    ''' Linear search of lstH by Ref. If the Refs are "4", "7", "2", then id 7 gives 1, and an id
    ''' that is absent gives -1.
    ''' </summary>
    Private Function getheaderlstbInd(ByVal id As Long) As Long
        Dim LFld As LandaVio.Lists.ListFld
        getheaderlstbInd = -1
        For Ind As Integer = 0 To lstH.Items.Count - 1
            LFld = lstH.Items().Item(Ind)
            If cLongS(LFld.Ref) = id Then
                getheaderlstbInd = Ind
                Exit For
            End If
        Next

    End Function


End Class
