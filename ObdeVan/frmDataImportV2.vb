' Collects a VAT registration, a period start and end date, a return due date and two folders,
' checks them, and passes them to a cDataImportV2 along with four callbacks. Those callbacks can
' be called from another thread, so each one first marshals itself onto the form's thread with
' Invoke. IsProcessing is set before the import starts and cleared in Complete or on an exception.
' While it is set, the form refuses to close and ignores OK. InitForm must run before use because
' it assigns Con.
Imports LandaVio
Imports ObdeVan.AddInFunctions
Imports LandaVio.Lists

Public Class frmDataImportV2

    Public Con As DataConnection
    Protected Proc As Boolean = True
    Protected IsProcessing As Boolean


    ''' <summary>
    ''' Cancelling the close while an import runs keeps the window alive, so the callbacks still
    ''' have a form to Invoke onto.
    ''' </summary>
    Private Sub frmAccImp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsProcessing Then
            e.Cancel = True
        End If
    End Sub


    ''' <summary>
    ''' A vrID of zero or less leaves the combo with no selection.
    ''' </summary>
    Public Sub InitForm(ByVal fCon As DataConnection, ByVal vrID As Long)
        Con = fCon

        Con.PopulateRegCB(cboVatRegs, True, False)

        SelectedVRID = vrID
    End Sub


    ''' <summary>
    ''' Parses the selected item's Ref as a Long. It yields 0 when nothing is selected or Ref does
    ''' not parse, and OKBtn_Click treats 0 as "no registration".
    ''' </summary>
    Private Property SelectedVRID() As Long
        Get
            Dim lfl As ListFld = cboVatRegs.SelectedItem
            If lfl Is Nothing Then Return 0

            Dim k As Long
            Long.TryParse(lfl.Ref, k)

            Return k
        End Get
        Set(ByVal value As Long)
            If value <= 0 Then
                cboVatRegs.SelectedIndex = -1
            Else

                SetLFList(cboVatRegs, CStr(value))

            End If

        End Set
    End Property


    ''' <summary>
    ''' The three date boxes share this handler. Text that IsDate accepts is reformatted, and
    ''' anything else is blanked, so the empty checks in OKBtn_Click also reject unparseable dates.
    ''' </summary>
    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles returnDueDate.Validated, periodStartDate.Validated, periodEndDate.Validated
        Dim tb As TextBox = CType(sender, TextBox)
        If tb.Text <> "" Then
            If IsDate(tb.Text) Then
                tb.Text = FormatDt(tb.Text)
            Else
                tb.Text = ""
            End If
        End If
    End Sub

    Private Sub FindCompBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindCompBtn.Click
        Dim sr As New selectVatReg
        sr.InitForm(Con, False, False)
        sr.ShowDialog()
        If sr.IsOK Then SelectedVRID = sr.vrID
        sr.Dispose()

    End Sub

    ''' <summary>
    ''' Index -1 means the selection was cleared, so the VRN label is blanked instead of looked up.
    ''' </summary>
    Private Sub cboVatRegs_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboVatRegs.SelectedIndexChanged
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
            Exit Sub
        End If
        vrn.Text = FormatVRN(Con.Get_VRNForReg(SelectedVRID))

    End Sub

    Private Sub OKBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OKBtn.Click
        If IsProcessing Then Exit Sub
        Try

            Dim vrID As Long = SelectedVRID
            ' Only the registration, the start and end dates and the VAT folder are required. An
            ' empty due date reaches the import as "".
            If vrID <= 0 Then
                MsgBox("Please select a VAT registration", MsgBoxStyle.Exclamation, "   Invalid Value")
                Exit Sub
            End If
            If periodStartDate.Text = "" Then
                MsgBox("Please enter a valid period start date", MsgBoxStyle.Exclamation, "   Invalid Value")
                periodStartDate.Focus()
                Exit Sub
            End If

            If periodEndDate.Text = "" Then
                MsgBox("Please enter a valid period end date", MsgBoxStyle.Exclamation, "   Invalid Value")
                periodEndDate.Focus()
                Exit Sub
            End If

            If ucfVATRep.Folder = "" Then
                MsgBox("Please select a VAT reporting file location", MsgBoxStyle.Exclamation, "   Invalid Value")
                Exit Sub
            End If

            Cursor = Windows.Forms.Cursors.WaitCursor

            ' This is set before the import object is built, so a throw from its constructor or
            ' Proc lands in the Catch, which clears the flag again.
            IsProcessing = True

            Dim p As New cDataImportV2(Con, AddressOf Complete, AddressOf incPB, AddressOf AddMsg, AddressOf initPB, vrID, ToISODt(periodStartDate), ToISODt(periodEndDate), ToISODt(returnDueDate), ucfVATRep.Folder, ucfEUA.Folder)
            p.Proc()

        Catch ex As Exception
            Cursor = Windows.Forms.Cursors.Default
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
            IsProcessing = False

        End Try

    End Sub

    ''' <summary>
    ''' Produces a four-digit year followed by a two-digit month and day, so day 5 of month 3 ends
    ''' in "-03-05". Text that does not parse gives "".
    ''' </summary>
    Private Function ToISODt(ByVal tb As TextBox) As String
        Dim dt As DateTime
        If DateTime.TryParse(tb.Text, dt) Then
            Return Format(dt, "yyyy-MM-dd")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' When called off the UI thread, it re-invokes itself there with the same arguments. A failure
    ''' with an empty msg shows nothing but still resets the form. IsProcessing must be cleared
    ''' before Close, or FormClosing would cancel it.
    ''' </summary>
    Public Sub Complete(ByVal IsSucc As Boolean, ByVal NoFile As Long, ByVal msg As String)

        If Me.InvokeRequired Then
            Dim d As New dlgComplete(AddressOf Complete)
            Me.Invoke(d, New Object() {IsSucc, NoFile, msg})
            Exit Sub
        End If

        If IsSucc Then
            Dim s As String = "The selected files have been imported"

            AddMsg("Process Complete: " & s)

            MsgBox(s, MsgBoxStyle.OkOnly, "   Process Complete")
        ElseIf msg <> "" Then
            AddMsg("Error Occurred: " & msg)
            MsgBox(msg, MsgBoxStyle.Exclamation, "Error Occurred")
        End If

        IsProcessing = False
        Application.DoEvents()
        Cursor = Windows.Forms.Cursors.Default
        Me.Close()

    End Sub

    ''' <summary>
    ''' Like initPB and AddMsg, this only marshals to the UI thread and pumps messages.
    ''' </summary>
    Public Sub incPB()
        If Me.InvokeRequired Then
            Dim d As New dlgincPB(AddressOf incPB)
            Me.Invoke(d)
            Exit Sub
        End If

        Application.DoEvents()
    End Sub


    Public Sub initPB(ByVal Max As Long)
        If Me.InvokeRequired Then
            Dim d As New dlginitPB(AddressOf initPB)
            Me.Invoke(d, New Object() {Max})
            Exit Sub
        End If

        Application.DoEvents()
    End Sub

    Public Sub AddMsg(ByVal msg As String)
        ' Empty messages are dropped before any cross-thread Invoke.
        If msg = "" Then Exit Sub
        If Me.InvokeRequired Then
            Dim d As New dlgAddMsg(AddressOf AddMsg)
            Me.Invoke(d, New Object() {msg})
            Exit Sub
        End If

        Application.DoEvents()
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        ' While processing, FormClosing cancels this close.
        Me.Close()
    End Sub
End Class
