' Collects a VAT registration, period dates and output and Intrastat file locations, then hands
' them to cDataImportV3 along with four callbacks. The worker reports back through Complete,
' incPB, initPB and AddMsg, which may be called from another thread. IsProcessing is shared state:
' it is set when the import starts, blocks both closing the form and a second start, and is
' cleared in Complete or when starting the import throws.
Imports LandaVio
Imports LandaVio.Lists
Imports HSDVATControls

Public Class frmDataImportV3
    Public Con As DataConnection
    Protected Proc As Boolean = True
    ''' <summary>
    ''' True from the moment the import starts until Complete runs or starting the import fails.
    ''' </summary>
    Protected IsProcessing As Boolean
    ''' <summary>
    ''' A single default shared by all three Intrastat folder controls, so whichever control last
    ''' set it supplies the default to the others.
    ''' </summary>
    Dim DefSS As String

    Private Sub frmAccImp_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Cancelling the close keeps the form, and so the callback targets, alive while the import
        ' is still running.
        If IsProcessing Then
            e.Cancel = True
        End If
    End Sub

    Public Sub InitForm(ByVal fCon As DataConnection, ByVal vrID As Long)
        Con = fCon
        Con.PopulateRegCB(cboVatRegs, True, False)

        ' The setter clears the selection when vrID is zero or less.
        SelectedVRID = vrID

    End Sub

    Private Property SelectedVRID As Long
        Get
            ' Falls back to 0 when nothing is selected, the item is not a ListFld, or its Ref does
            ' not parse as a Long; callers treat any value of 0 or less as "no registration".
            SelectedVRID = 0
            If Not TypeOf (cboVatRegs.SelectedItem) Is ListFld Then Exit Property

            Dim lid As Long
            If Long.TryParse(CType(cboVatRegs.SelectedItem, ListFld).Ref, lid) Then Return lid

            Return 0
        End Get
        Set(value As Long)
            If value <= 0 Then
                cboVatRegs.SelectedIndex = -1
                Exit Property
            End If
            ' Selects the list entry whose Ref matches the ID as text, e.g. 42 becomes "42".
            SetLFList(cboVatRegs, CStr(value))
        End Set
    End Property


    Private Sub tbDate_Validated(sender As Object, e As EventArgs) Handles returnDueDate.Validated,
                                                                           periodStartDate.Validated,
                                                                           periodEndDate.Validated
        Dim tb As TextBox = DirectCast(sender, TextBox)

        ' An empty box is left empty so that an optional date such as the return due date can stay
        ' blank.
        If tb.Text = "" Then Exit Sub

        If IsDate(tb.Text) Then
            tb.Text = FormatDt(tb.Text)
            Exit Sub
        End If

        ' Clearing an unparseable entry means OKBtn_Click only has to test for an empty string to
        ' reject a bad date.
        tb.Text = ""
    End Sub

    Private Sub FindCompBtn_Click(sender As Object, e As EventArgs) Handles FindCompBtn.Click

        Dim f As New selectVatReg
        f.InitForm(Con, False, False)
        f.ShowDialog()

        ' The combo is changed only if the dialog was confirmed, which then refreshes the VRN
        ' display through SelectedIndexChanged.
        If f.IsOK Then SelectedVRID = f.vrID
        f.Dispose()

    End Sub


    Private Sub cboVatRegs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboVatRegs.SelectedIndexChanged
        ' A negative index means no selection, so the VRN box is emptied rather than looked up for
        ' ID 0.
        If cboVatRegs.SelectedIndex < 0 Then
            vrn.Text = ""
            Exit Sub
        End If
        vrn.Text = FormatVRN(Con.Get_VRNForReg(SelectedVRID))
    End Sub

    Private Sub OKBtn_Click(sender As Object, e As EventArgs) Handles OKBtn.Click
        ' Guards against starting a second import while one is running.
        If IsProcessing Then Exit Sub

        Try
            Dim vrID As Long = SelectedVRID
            If vrID <= 0 Then
                MsgBox("Please select a VAT registration", vbExclamation, "   Invalid Value")
                Exit Sub
            ElseIf periodStartDate.Text = "" Then
                MsgBox("Please enter a valid period start date", vbExclamation, "   Invalid Value")
                periodStartDate.Focus()
                Exit Sub
            ElseIf periodEndDate.Text = "" Then
                MsgBox("Please enter a valid period end date", vbExclamation, "   Invalid Value")
                periodEndDate.Focus()
                Exit Sub
            ElseIf ucfVATRep.Folder = "" Then
                MsgBox("Please select a VAT reporting file location", vbExclamation, "   Invalid Value")
                Exit Sub
            ElseIf UcFolderWDD1.Folder <> "" And UcFolderWDD1.WorkSheet = "" Then
                MsgBox("Please select a worksheet for the 1st Intrastat Return File Location", vbExclamation, "   Invalid Value")
                Exit Sub
            ElseIf UcFolderWDD2.Folder <> "" And UcFolderWDD2.WorkSheet = "" Then
                MsgBox("Please select a worksheet for the 2nd Intrastat Return File Location", vbExclamation, "   Invalid Value")
                Exit Sub
            ElseIf UcFolderWDD3.Folder <> "" And UcFolderWDD3.WorkSheet = "" Then
                MsgBox("Please select a worksheet for the 3rd Intrastat Return File Location", vbExclamation, "   Invalid Value")
                Exit Sub
            End If

            Me.Cursor = Cursors.WaitCursor
            IsProcessing = True
            ' Dates are passed as yyyy-MM-dd strings, and an empty return due date becomes "".
            Dim x As New cDataImportV3(Con, AddressOf Complete, AddressOf incPB, AddressOf AddMsg, AddressOf initPB, vrID, ToISODt(periodStartDate), ToISODt(periodEndDate), ToISODt(returnDueDate), ucfVATRep.Folder, UcFolderWDD1.Folder, UcFolderWDD1.WorkSheet, UcFolderWDD2.Folder, UcFolderWDD2.WorkSheet, UcFolderWDD3.Folder, UcFolderWDD3.WorkSheet)
            x.Proc()
        Catch ex As Exception
            ' Only a failure while building or starting the import is caught here; later outcomes
            ' arrive through Complete.
            Me.Cursor = Cursors.Default
            MsgBox(ex.Message, vbExclamation, "   Error Occurred")
            IsProcessing = False
        End Try

    End Sub

    Private Function ToISODt(ByVal tb As TextBox) As String
        Dim d As Date
        ' For example, a box holding a date parseable as 5 March 2024 yields "2024-03-05"; an
        ' empty or unparseable box yields "".
        If Date.TryParse(tb.Text, d) Then Return Format(d, "yyyy-MM-dd")
        Return ""
    End Function

    Public Sub Complete(ByVal IsSucc As Boolean, ByVal NoFile As Long, ByVal msg As String)
        ' When called from a worker thread, this re-enters itself on the UI thread through Invoke,
        ' with the same arguments.
        If Me.InvokeRequired Then
            Dim d As New AddInFunctions.dlgComplete(AddressOf Complete)
            Me.Invoke(d, New Object() {IsSucc, NoFile, msg})
        Else
            If IsSucc Then
                Dim s As String = "The selected files have been imported"
                AddMsg("Process Complete: " & s)
                MsgBox(s, vbOKOnly, "   Process Complete")
            ElseIf msg <> "" Then
                AddMsg("Error Occurred: " & msg)
                MsgBox(msg, vbExclamation, "Error Occurred")
            End If
            ' Cleared before Close, because FormClosing would otherwise cancel the close.
            IsProcessing = False
            Application.DoEvents()
            Me.Cursor = Cursors.Default
            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' Marshals to the UI thread and then only pumps pending messages so the form stays responsive.
    ''' </summary>
    Public Sub incPB()
        If Me.InvokeRequired Then
            Dim d As New AddInFunctions.dlgincPB(AddressOf incPB)
            Me.Invoke(d)
        Else

            Application.DoEvents()
        End If
    End Sub


    ''' <summary>
    ''' Marshals to the UI thread with Max, then only pumps pending messages.
    ''' </summary>
    Public Sub initPB(ByVal Max As Long)
        If Me.InvokeRequired Then
            Dim d As New AddInFunctions.dlginitPB(AddressOf initPB)
            Me.Invoke(d, New Object() {Max})
        Else
            Application.DoEvents()
        End If
    End Sub

    Public Sub AddMsg(ByVal msg As String)
        ' Empty messages return early, before any cross-thread Invoke.
        If msg = "" Then Exit Sub
        If Me.InvokeRequired Then
            Dim d As New AddInFunctions.dlgAddMsg(AddressOf AddMsg)
            Me.Invoke(d, New Object() {msg})
        Else

            Application.DoEvents()
        End If
    End Sub


    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' All three folder controls read the same shared default.
    ''' </summary>
    Private Sub UcFolderWDD1_GetDefault(ByRef S As String) Handles UcFolderWDD1.GetDefault,
                                                                   UcFolderWDD2.GetDefault,
                                                                   UcFolderWDD3.GetDefault
        S = DefSS
    End Sub

    ''' <summary>
    ''' Any of the three controls overwrites the shared default.
    ''' </summary>
    Private Sub UcFolderWDD1_SetDefault(s As String) Handles UcFolderWDD1.SetDefault,
                                                             UcFolderWDD2.SetDefault,
                                                             UcFolderWDD3.SetDefault
        DefSS = s
    End Sub

End Class
