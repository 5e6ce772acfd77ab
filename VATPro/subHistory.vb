' Lists past VAT return submissions in a list view and lets the user open, print to PDF, export to
' Excel or view the response of the selected rows. The list can be filtered by status, date range,
' sender, row limit and test exclusion. Init fills the sender combo and the registration details,
' and every filter change runs through PopLV, which rebuilds the columns and has the data
' connection refill the rows. Filter events are ignored until the form has been shown. When an
' opened return reports itself deleted, its row is blanked and its Tag set to 0, and every later
' action treats a Tag of 0 or less as removed.
Imports LandaVio
Imports LandaVioClass
Imports VATPro.miscData

Friend Class subHistory

    ''' <summary>
    ''' Set only in the Shown handler; until then Poplv_controlChanged ignores filter events, so
    ''' setting up controls in Init does not rebuild the list once per event.
    ''' </summary>
    Protected fgLoaded As Boolean = False
    Protected firstShown As Boolean = False

    ''' <summary>
    ''' Last mouse position over lvHist, stored by MouseMove and reused by DoubleClick for its hit
    ''' test.
    ''' </summary>
    Protected VR_curX As Integer
    Protected VR_curY As Integer

    ''' <summary>
    ''' Called after any registration change so that both the rows and the column layout follow the
    ''' newly selected registration.
    ''' </summary>
    Private Sub SetVRLbl()
        UcVatRegDets1.VRN = SelectVRNoLabel
        UcVatRegDets1.CompName = SelectVRNameLabel
        PopLV()
    End Sub

    Public Sub Init()
        SetVRLbl()
        My.Application.DataCon.PopulateSHSendersCB(cboSender, True)
        ' The "[All]" entry has an empty Ref, so PopLV passes sender 0 for it.
        cboSender.Items.Insert(0, New Lists.ListFld("[All]", ""))
        ' Each date box is visible only while its matching date option is checked.
        txtDateAfter.Visible = optDateAfter.Checked
        txtDateBefore.Visible = optDateBefore.Checked
    End Sub

    Private Sub ChangeVRBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChangeVRBtn.Click
        If SetSelectedVR() Then

        End If
        ' Runs whatever SetSelectedVR returns, so the labels and list are refreshed even if the
        ' selection did not change.
        SetVRLbl()
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Close()
    End Sub

    ''' <summary>
    ''' Valid text is rewritten in short date format and invalid text is cleared. Either change
    ''' raises TextChanged, which rebuilds the list once the form is loaded.
    ''' </summary>
    Private Sub tbDate_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDateAfter.Validated, txtDateBefore.Validated
        Dim tb As TextBox = DirectCast(sender, TextBox)
        If tb.Text <> "" Then
            If IsDate(tb.Text) Then
                tb.Text = Format(CDate(tb.Text), "d")
            Else
                tb.Text = ""
            End If
        End If
    End Sub

    Private Sub PopLV()
        Dim dtBefore As String = ""
        Dim dtAfter As String = ""
        Dim bOK As Boolean = True
        ' Stays at the enum's default value when the "All" status option is chosen.
        Dim stat As StatFlag = Nothing
        If optStatFail.Checked Then
            stat = StatFlag.Failed
        ElseIf optStatSuc.Checked Then
            stat = StatFlag.Success
        End If
        ' A date filter applies only when its option is checked and its box is not empty.
        ' Unparseable text sets bOK to False, which leaves the current list untouched rather than
        ' clearing it.
        If optDateAfter.Checked AndAlso txtDateAfter.Text <> "" Then
            If IsDate(txtDateAfter.Text) Then
                dtAfter = FormatXD(txtDateAfter.Text)
            Else
                bOK = False
            End If
        End If
        If optDateBefore.Checked AndAlso txtDateBefore.Text <> "" Then
            If IsDate(txtDateBefore.Text) Then
                dtBefore = FormatXD(txtDateBefore.Text)
            Else
                bOK = False
            End If
        End If
        Dim selSender As Lists.ListFld = CType(cboSender.SelectedItem, Lists.ListFld)
        Dim sender As Long = 0
        If Not selSender Is Nothing Then
            If selSender.Ref <> "" Then
                sender = cLongS(selSender.Ref)
            End If
        End If
        Dim lmt As Long = cLongS(txtLimit.Text)
        If bOK Then
            ' Column widths are fixed fractions of the list width. For example, at a width of 835
            ' they come to 100, 125, 144 (143.75 rounded), 100, 100, 105 and 125.
            Dim wid As Single = lvHist.Width
            lvHist.Clear()
            Dim headers As New List(Of ColumnHeader)
            ' With no registration selected, two leading registration columns are added. This
            ' shifts the column indexes that setItmDelete and ExpToExcBtn_Click rely on.
            If SelectedVRID <= 0 Then
                AddColumn(headers, "VAT Reg No", CInt(0.11976047904191617 * wid), HorizontalAlignment.Left)
                AddColumn(headers, "Company Name", CInt(0.1497005988023952 * wid), HorizontalAlignment.Left)
            End If
            AddColumn(headers, "Submission", CInt(0.1721556886227545 * wid), HorizontalAlignment.Left)
            AddColumn(headers, "Period End", CInt(0.11976047904191617 * wid), HorizontalAlignment.Left)
            AddColumn(headers, "Return Due", CInt(0.11976047904191617 * wid), HorizontalAlignment.Left)
            AddColumn(headers, "VAT Due", CInt(0.12574850299401197 * wid), HorizontalAlignment.Right)
            AddColumn(headers, "VAT Reclaimed", CInt(0.1497005988023952 * wid), HorizontalAlignment.Right)
            lvHist.Columns.AddRange(headers.ToArray)
            My.Application.DataCon.PopulateSubHistLv(lvHist, SelectedVRID, stat, dtBefore, dtAfter, sender, chkLmt.Checked, lmt, chkExcTest.Checked, True, True)
        End If
    End Sub

    Private Sub Poplv_controlChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optStatAll.CheckedChanged, optStatFail.CheckedChanged, optStatSuc.CheckedChanged, txtDateAfter.TextChanged, txtDateBefore.TextChanged, optDateAfter.CheckedChanged, optDateBefore.CheckedChanged, optDateAll.CheckedChanged, txtLimit.TextChanged, chkLmt.CheckedChanged, cboSender.SelectedIndexChanged, chkExcTest.CheckedChanged
        If fgLoaded Then
            ' Switching radio buttons raises CheckedChanged on both the old and the new button.
            ' Acting only on the checked one rebuilds the list once.
            If TypeOf (sender) Is RadioButton Then
                Dim rbtn As RadioButton = DirectCast(sender, RadioButton)
                If rbtn.Checked Then
                    txtDateAfter.Visible = optDateAfter.Checked
                    txtDateBefore.Visible = optDateBefore.Checked
                    PopLV()
                End If
            Else
                PopLV()
            End If
        End If
    End Sub

    Private Sub subHistory_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        fgLoaded = True
    End Sub

    Private Sub lvHist_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvHist.MouseLeave
    End Sub

    ''' <summary>
    ''' Marks a row whose return was deleted. The column after "Submission" (index 3 when
    ''' registration columns are shown, 1 otherwise) reads "Removed", later columns are blanked, and
    ''' a Tag of 0 makes view and print refuse the row.
    ''' </summary>
    Private Sub setItmDelete(ByRef itm As ListViewItem)
        Dim idx As Integer = 3
        If SelectedVRID > 0 Then
            idx = 1
        End If
        itm.Tag = 0
        itm.SubItems(idx).Text = "Removed"
        For i As Integer = idx + 1 To itm.SubItems.Count - 1
            itm.SubItems(i).Text = ""
        Next
    End Sub

    Private Sub lvHist_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvHist.MouseMove
        ' The hit test and tooltip run only when the pointer has actually moved since the last
        ' event.
        If VR_curX <> e.X OrElse VR_curY <> e.Y Then
            Dim curItem As ListViewHitTestInfo
            curItem = lvHist.HitTest(e.X, e.Y)

            If Not curItem.Item Is Nothing Then
                ' Static keeps the reference to ToolTip1 across calls.
                Static ToolTip As ToolTip = ToolTip1
                With ToolTip
                    .ShowAlways = True
                    .UseFading = True
                    ' Cursor.Position is in screen coordinates, so the point 1 pixel right and 20
                    ' pixels below the cursor is converted to list coordinates. The tooltip then
                    ' shows for 2000 ms.
                    .Show(curItem.Item.ToolTipText, lvHist, lvHist.PointToClient(Cursor.Position + New System.Drawing.Size(1, 20)), 2000)
                End With
            Else
                ToolTip1.Hide(lvHist)
            End If
            curItem = Nothing
        End If
        VR_curX = e.X
        VR_curY = e.Y
    End Sub

    Private Sub lvHist_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvHist.DoubleClick
        ' Uses the position recorded by MouseMove rather than the current selection to find the
        ' clicked row.
        If lvHist.HitTest(VR_curX, VR_curY).Item Is Nothing Then Return
        Dim itm As ListViewItem = lvHist.HitTest(VR_curX, VR_curY).Item
        ' The row Tag holds the return ID, and a value of 0 or less means setItmDelete has already
        ' marked it removed.
        Dim selID As Long = cLongS(itm.Tag)
        If selID <= 0 Then
            MsgBox("This VAT return has been removed from the system", vbInformation, "   View Return")
            Return
        End If
        If LoadVR(selID) Then

            setItmDelete(itm)
        End If
    End Sub

    ''' <summary>
    ''' An ID of 0 or less starts a new return: the newvatRet dialog runs first, and only if it
    ''' reports Updated is the full return form shown. Otherwise the stored return opens with
    ''' DoesSave off. The function returns True only when the form reports Deleted, and any
    ''' exception is shown in a message box with the result left False.
    ''' </summary>
    Public Function LoadVR(ByVal vrID As Long) As Boolean
        LoadVR = False
        Try
            Dim nextID As Long = 0
            Dim bDoShow As Boolean = True
            If vrID <= 0 Then
                'need to load data for current vat reg and current date
                Dim vatRet As New newvatRet
                vatRet.Ret = New VATReturn
                vatRet.Ret.InitNew()

                vatRet.LoadData()

                vatRet.ShowDialog()
                If vatRet.Updated Then
                    Dim retFrm As New vatRet
                    retFrm.Ret = vatRet.Ret
                    retFrm.LoadData()
                    retFrm.ShowDialog()
                End If
            Else
                Dim vatRet As New vatRet
                vatRet.DoesSave = False
                vatRet.Ret = My.Application.DataCon.GetVatRet(vrID)
                vatRet.LoadData()
                vatRet.ShowDialog()
                If vatRet.Deleted Then
                    LoadVR = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Function

    Private Sub ViewRetBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewRetBtn.Click
        ' Needs exactly one selected row; otherwise nothing happens.
        If lvHist.SelectedItems.Count <> 1 Then Return
        Dim selID As Long = cLongS(lvHist.SelectedItems(0).Tag)
        If selID <= 0 Then
            MsgBox("This VAT return has been removed from the system", vbInformation, "   View Return")
            Return
        End If
        If LoadVR(selID) Then
            setItmDelete(lvHist.SelectedItems(0))
        End If
    End Sub


    Private Sub PrintToPdfBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToPdfBtn.Click
        Dim tpl As HSDRTIPrinting.TemplatePrinter = Nothing
        Try
            If lvHist.SelectedItems.Count = 0 Then
                MsgBox("Please select a VAT Return to be printed.", vbInformation, "   Print VAT Returns")
                Return
            End If
            ' A single removed row among the selection stops the whole print run.
            Dim selOK As Boolean = True
            For Each itm As ListViewItem In lvHist.SelectedItems
                If cLongS(itm.Tag) <= 0 Then selOK = False
            Next
            If Not selOK Then
                MsgBox("One or more selected VAT Returns have been removed from the system", vbInformation, "   Print VAT Returns")
                Return
            End If
            If lvHist.SelectedItems.Count > 0 Then
                Dim bRet As Boolean = False
                Dim tName As String = ""
                tpl = New HSDRTIPrinting.TemplatePrinter
                tpl.AppDataPathString = AppDataPath
                tName = AppDataPath & "\"
                Dim dataType As String = "VATRET"
                ' If PrepPrinter returns False, nothing is printed. A combined document is used
                ' only when the printer chose single-document output and more than one return is
                ' selected.
                If tpl.PrepPrinter(PRINTRETSINGLEDOC, lvHist.SelectedItems.Count, True) Then
                    ' Several returns go into one document when single-document printing is chosen.
                    Dim OneDoc As Boolean = tpl.SingleDoc And lvHist.SelectedItems.Count > 1
                    If OneDoc Then tpl.SingleDocPrintVRetInit(lvHist.SelectedItems.Count, dataType)
                    For i As Integer = 0 To lvHist.SelectedItems.Count - 1
                        Dim sqlLoad As String = lvHist.SelectedItems(i).Tag
                        Dim pdfData As VatRetData = My.Application.DataCon.GetVATRetPRintData(cLongS(sqlLoad))
                        ' The template is chosen per return from its ToDate. A return whose
                        ' template fails to load is skipped and the loop continues.
                        If tpl.LoadTemplate(GetVRTmpName(pdfData.ToDate), XOffSet(dataType), YOffSet(dataType)) Then
                            If OneDoc Then tpl.SingleDocPrintVRet(i, pdfData) Else tpl.PrintVatRet(pdfData)
                        End If
                    Next
                    ' The combined document is closed only after every selected return has been
                    ' added. ResetProg runs on both the normal path and the error path.
                    If OneDoc Then tpl.SingleDocPrintVRetEnd()
                    tpl.ResetProg()
                End If

            End If
        Catch ex As Exception
            If Not tpl Is Nothing Then
                tpl.ResetProg()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        End Try
    End Sub

    Private Sub ExpToExcBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExpToExcBtn.Click
        Dim fldTypes() As String
        If SelectedVRID <= 0 Then
            ' The formats follow the column order, with two blank formats for the registration
            ' columns added when no registration is selected.
            fldTypes = {"", "", "G", "d", "d", "£#,##0.00", "£#,##0.00"}
        Else
            fldTypes = {"G", "d", "d", "£#,##0.00", "£#,##0.00"}
        End If
        exportToExcel(lvHist, fldTypes)
    End Sub

    Private Sub ViewRespBtn_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ViewRespBtn.Click
        If lvHist.SelectedItems.Count <> 1 Then Exit Sub
        ' The submission ID for the response comes from the row's Name, not from its Tag.
        Dim subID As Long = cLongS(lvHist.SelectedItems.Item(0).Name)

        Dim subform As New frmSubResp
        subform.Init(subID)
        subform.ShowDialog()

    End Sub

    Private Sub lvHist_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvHist.SelectedIndexChanged

    End Sub

End Class
