' A form for working with senders and VAT registrations, each picked from a combo box and read or
' saved through My.Application.DataCon. It edits stored fields (a sender's ARN, a registration's
' date and client type) by reading the record, changing it and saving it back. The cVATSub
' operations for listing, submitting, getting, deleting and checking start a new thread. Each of
' those handlers first calls SetCols to rebuild the lvSucc columns and tag the list with a letter
' code, and Finish later fills lvSucc and lvFailed on the UI thread. The copy, accept and reject
' buttons read sub-items of the selected row by position, choosing the index from that tag.
Imports LandaVio
Imports EvtaNor
Imports System.Text.RegularExpressions
Public Class Form1
    ''' <summary>
    ''' The ARN is saved only when the text matches the case-sensitive pattern: one capital letter,
    ''' "ARN", then exactly seven digits. "XARN1234567" passes, but "xARN1234567" or "XARN123456"
    ''' fails and is ignored without any message.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        If S IsNot Nothing Then
            Dim Pat As String = "^[A-Z]ARN[0-9]{7}$"
            If Regex.IsMatch(TextBox1.Text, Pat) Then
                ' The record is read fresh and only ARN is changed before saving, so the sender's
                ' other stored fields are written back as they were.
                Dim SR As SenderRec = My.Application.DataCon.GetSenderRec(cLongS(S.Ref), True)
                SR.ARN = TextBox1.Text
                My.Application.DataCon.SaveSenderRec(SR, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps TextBox1 showing the selected sender's stored ARN, so Button1 starts from the current
    ''' value.
    ''' </summary>
    Private Sub ComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbosenders.SelectedIndexChanged
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        If S IsNot Nothing Then
            Dim SR As SenderRec = My.Application.DataCon.GetSenderRec(cLongS(S.Ref), True)
            TextBox1.Text = SR.ARN
        End If
    End Sub
    Public Sub PopSenders()
        My.Application.DataCon.PopulateSendersCB(Me.cbosenders, True)
    End Sub
    Public Sub PopVR()
        My.Application.DataCon.PopulateRegCB(Me.cboVR, False, False)
    End Sub
    ''' <summary>
    ''' Both combo boxes must be filled here before any handler can find a selected item. PopSenders
    ''' and PopVR are public, so other code may refill the lists.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PopSenders()
        PopVR()
    End Sub

    ''' <summary>
    ''' Lists authorisation requests for the selected sender, passed to the constructor as a
    ''' one-element array of sender refs. SetCols("L") runs before the null check, so the list is
    ''' reset even when no sender is selected.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        SetCols("L")
        If S IsNot Nothing Then
            Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), {cLongS(S.Ref)}, False, _
                                              UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            AddHandler cAPI.Finish, AddressOf Finish
            ' The thread object is not kept, so results only come back through the Finish handler
            ' added just above.
            Dim APIThread As Threading.Thread = New Threading.Thread(AddressOf cAPI.ListAuthRequests)
            APIThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' When raised on a worker thread, Finish calls itself again through a dlg_Finish delegate with
    ''' Me.Invoke. Invoke blocks the worker until the UI thread has filled the lists. Both lists are
    ''' cleared first. Every Process case shown then adds Success and Failed the same way, so any
    ''' other Process value leaves both lists empty.
    ''' </summary>
    Public Sub Finish(ByVal API As cVATSub, ByVal Proc As cVATSub.Process, ByVal RV As Boolean)
        If Me.InvokeRequired Then
            Dim d As New dlg_Finish(AddressOf Finish)
            Me.Invoke(d, API, Proc, RV)
        Else
            Me.lvSucc.Items.Clear()
            Me.lvFailed.Items.Clear()
            Select Case Proc
                Case cVATSub.Process.CheckRelationships
                    ' Success and Failed are turned into arrays and added as list view items.
                    ' Their sub-items fill lvSucc's columns in the order SetCols laid out for the
                    ' operation.
                    Me.lvSucc.Items.AddRange(API.Success.ToArray)
                    Me.lvFailed.Items.AddRange(API.Failed.ToArray)
                Case cVATSub.Process.ListAuthReq
                    Me.lvSucc.Items.AddRange(API.Success.ToArray)
                    Me.lvFailed.Items.AddRange(API.Failed.ToArray)
                Case cVATSub.Process.DeleteInvitations
                    Me.lvSucc.Items.AddRange(API.Success.ToArray)
                    Me.lvFailed.Items.AddRange(API.Failed.ToArray)
                Case cVATSub.Process.GetInvitations
                    Me.lvSucc.Items.AddRange(API.Success.ToArray)
                    Me.lvFailed.Items.AddRange(API.Failed.ToArray)
                Case cVATSub.Process.SubAuthReq
                    Me.lvSucc.Items.AddRange(API.Success.ToArray)
                    Me.lvFailed.Items.AddRange(API.Failed.ToArray)
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Creates a test user synchronously on the UI thread, with no sender refs (Nothing) and the
    ''' fourth argument True. A Nothing result shows nothing. Otherwise the user's details are
    ''' copied into a modal frmNewUser dialog, and any exception is reported in a message box.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, True, _
                                              UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            Dim NU As NewAUser = cAPI.CreateATestUSer
            If NU IsNot Nothing Then
                Dim nfrm As frmNewUser = New frmNewUser
                nfrm.SetTextAA(NU.userID, NU.userPwd, NU.userFullNamen, NU.emailAddress, NU.ARN, NU.groupID)
                nfrm.ShowDialog()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    ''' <summary>
    ''' The date is saved only if TextBox2 parses under the current culture. What is stored is
    ''' FormatXD's output, not the typed text, so the box may later show a different format.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        If C IsNot Nothing Then
            Dim Dte As Date
            If Date.TryParse(TextBox2.Text, Dte) Then
                Dim VR As VATReg = My.Application.DataCon.GetVATReg(cLongS(C.Ref))
                VR.VatRegDate = FormatXD(Dte)
                My.Application.DataCon.SaveVATReg(VR, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets client type "B" and updates TextBox3 before saving, so the display matches the stored
    ''' value.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        If C IsNot Nothing Then
            Dim VR As VATReg = My.Application.DataCon.GetVATReg(cLongS(C.Ref))
            VR.ClientType = "B"
            TextBox3.Text = VR.ClientType
            My.Application.DataCon.SaveVATReg(VR, True)
        End If
    End Sub

    ''' <summary>
    ''' Same as Button5, but stores client type "P".
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        If C IsNot Nothing Then
            Dim VR As VATReg = My.Application.DataCon.GetVATReg(cLongS(C.Ref))
            VR.ClientType = "P"
            TextBox3.Text = VR.ClientType
            My.Application.DataCon.SaveVATReg(VR, True)
        End If
    End Sub

    ''' <summary>
    ''' Submits an agent authorisation for one sender and registration pair, given as a single
    ''' AgentIDS in AgntID. SetCols("R") lays out ARN, VRN and Location.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        SetCols("R")
        If C IsNot Nothing AndAlso S IsNot Nothing Then
            Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, _
                                              UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            cAPI.AgntID = {New AgentIDS(cLongS(S.Ref), cLongS(C.Ref))}
            AddHandler cAPI.Finish, AddressOf Finish
            Dim APIThread As Threading.Thread = New Threading.Thread(AddressOf cAPI.SubmitAgentAuth)
            APIThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Gets invitations for the selected sender and registration pair. The "G" layout is ARN,
    ''' Location, Date Requested, Status and Client Action URL.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        SetCols("G")
        If C IsNot Nothing AndAlso S IsNot Nothing Then
            Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, _
                                              UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            cAPI.AgntID = {New AgentIDS(cLongS(S.Ref), cLongS(C.Ref))}
            AddHandler cAPI.Finish, AddressOf Finish
            Dim APIThread As Threading.Thread = New Threading.Thread(AddressOf cAPI.GetInvitations)
            APIThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Deletes invitations for the pair. The "D" layout has only ARN and VRN, and the copy button
    ''' is hidden.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        SetCols("D")
        If C IsNot Nothing AndAlso S IsNot Nothing Then
            Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, _
                                              UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            cAPI.AgntID = {New AgentIDS(cLongS(S.Ref), cLongS(C.Ref))}
            AddHandler cAPI.Finish, AddressOf Finish
            Dim APIThread As Threading.Thread = New Threading.Thread(AddressOf cAPI.DeleteInvitations)
            APIThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Checks the relationship for the pair. The "C" layout is ARN, VRN and Date Requested.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim C As Lists.ListFld = cboVR.SelectedItem
        Dim S As Lists.ListFld = cbosenders.SelectedItem
        SetCols("C")
        If C IsNot Nothing AndAlso S IsNot Nothing Then
            Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, _
                                              UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            cAPI.AgntID = {New AgentIDS(cLongS(S.Ref), cLongS(C.Ref))}
            AddHandler cAPI.Finish, AddressOf Finish
            Dim APIThread As Threading.Thread = New Threading.Thread(AddressOf cAPI.CheckRelationShip)
            APIThread.Start()
        End If
    End Sub

    ''' <summary>
    ''' Shows the stored registration date and client type, which Button4, Button5 and Button6
    ''' overwrite.
    ''' </summary>
    Private Sub cboVR_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVR.SelectedIndexChanged
        Dim C As Lists.ListFld = cboVR.SelectedItem
        If C IsNot Nothing Then
            Dim VR As VATReg = My.Application.DataCon.GetVATReg(cLongS(C.Ref))
            TextBox2.Text = VR.VatRegDate
            TextBox3.Text = VR.ClientType
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the lvSucc columns for an operation code and stores that code in Tag for the copy,
    ''' accept and reject handlers. ARN always comes first. For example, "L" and "G" give ARN,
    ''' Location, Date Requested, Status and Client Action URL at indices 0 to 4, "R" gives ARN, VRN
    ''' and Location at 0 to 2, "D" gives ARN and VRN, and "C" gives ARN, VRN and Date Requested.
    ''' </summary>
    Private Sub SetCols(ByVal Typ As String)
        Me.lvSucc.Items.Clear()
        Me.lvSucc.Columns.Clear()
        Me.lvSucc.Tag = Typ
        Me.lvSucc.Columns.Add("ARN", "ARN", 90, HorizontalAlignment.Left, "")
        If Typ = "D" Or Typ = "R" Or Typ = "C" Then
            Me.lvSucc.Columns.Add("VRN", "VRN", 90, HorizontalAlignment.Left, "")
        End If
        If Typ = "R" Or Typ = "L" Or Typ = "G" Then
            Me.lvSucc.Columns.Add("Location", "Location", 90, HorizontalAlignment.Left, "")
        End If
        If Typ = "L" Or Typ = "G" Or Typ = "C" Then
            Me.lvSucc.Columns.Add("REqDate", "Date Requested", 90, HorizontalAlignment.Left, "")
        End If
        If Typ = "L" Or Typ = "G" Then
            Me.lvSucc.Columns.Add("Status", "Status", 90, HorizontalAlignment.Left, "")
        End If
        If Typ = "L" Or Typ = "G" Then
            Me.lvSucc.Columns.Add("ClientActionURL", "Client Action URL", 90, HorizontalAlignment.Left, "")
        End If
        ' The copy button is shown only for the "L", "G" and "R" layouts.
        CopyURLBtn.Visible = Typ = "L" Or Typ = "G" Or Typ = "R"
    End Sub

    ''' <summary>
    ''' Copies from the first selected row only. It uses sub-item 3 when the tag is "R", otherwise
    ''' sub-item 4, which in the "L" and "G" layouts is the Client Action URL column. The clipboard
    ''' is cleared before the text is set.
    ''' </summary>
    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyURLBtn.Click
        Dim CopyString As String = ""
        If lvSucc.SelectedItems.Count > 0 Then
            If Me.lvSucc.Tag = "R" Then
                CopyString = lvSucc.SelectedItems(0).SubItems(3).Text
            Else
                CopyString = lvSucc.SelectedItems(0).SubItems(4).Text
            End If
            Clipboard.Clear()
            Clipboard.SetText(CopyString)
        End If

    End Sub

    ''' <summary>
    ''' Takes sub-item 4 when the tag is "R", otherwise sub-item 5, and passes it to
    ''' AccetoInvitation with True. The call is synchronous. A message appears only when it returns
    ''' True, so a False result is silent.
    ''' </summary>
    Private Sub AcceptBtn_Click(sender As Object, e As EventArgs) Handles AcceptBtn.Click
        Dim CopyString As String = ""
        If lvSucc.SelectedItems.Count > 0 Then
            If Me.lvSucc.Tag = "R" Then
                CopyString = lvSucc.SelectedItems(0).SubItems(4).Text
            Else
                CopyString = lvSucc.SelectedItems(0).SubItems(5).Text
            End If
            Try
                Dim AR As Boolean
                Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, True, _
                                                  UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
                AR = cAPI.AccetoInvitation(CopyString, True)
                If AR Then
                    MsgBox("invitation Accepted")
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Mirrors AcceptBtn_Click with the same sub-item choice, but passes False to AccetoInvitation
    ''' to reject.
    ''' </summary>
    Private Sub RejectBtn_Click(sender As Object, e As EventArgs) Handles RejectBtn.Click
        Dim CopyString As String = ""
        If lvSucc.SelectedItems.Count > 0 Then
            If Me.lvSucc.Tag = "R" Then
                CopyString = lvSucc.SelectedItems(0).SubItems(4).Text
            Else
                CopyString = lvSucc.SelectedItems(0).SubItems(5).Text
            End If
            Try
                Dim AR As Boolean
                Dim cAPI As cVATSub = New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, True, _
                                                  UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
                AR = cAPI.AccetoInvitation(CopyString, False)
                If AR Then
                    MsgBox("invitation rejected")
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
            End Try
        End If
    End Sub
End Class
