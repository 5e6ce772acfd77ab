''' <summary>
''' Shows the outcome of a VAT return batch: failed entries in lvFailed and successful returns in
''' lvSucc, each list with its own Excel and CSV export buttons. Each successful row is rebuilt into
''' a VATReturn object by RetFromLVItem, which both the detail dialog and printing use, so the row's
''' column layout is what carries the data. Checked rows are printed through a template printer,
''' either as one combined document or one print per return. The SelectAll flag drives both the
''' check-all toggle and the caption that SetSABtn gives its button.
''' </summary>
Friend Class frmRetRpt

    ''' <summary>
    ''' Last mouse position over lvSucc, kept by MouseMove because the DoubleClick event carries no
    ''' coordinates for the hit test.
    ''' </summary>
    Dim CurX, curY As Integer
    ''' <summary>
    ''' Makes the column sizing in Shown run only once, even if the Shown event fires again.
    ''' </summary>
    Dim fgShown As Boolean = False
    ''' <summary>
    ''' True means the next click of SelAllBtn checks every row; false means it unchecks them.
    ''' </summary>
    Dim SelectAll As Boolean = True

    Private Sub F_ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F_ExpToExcBtn.Click
        Export.exportToExcel(lvFailed, New String() {"", "", ""})
    End Sub

    Private Sub S_ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S_ExpToExcBtn.Click
        Export.exportVATRetFromLV(lvSucc)
    End Sub

    Private Sub F_ExpToCSVBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F_ExpToCSVBtn.Click
        Export.exportToCSV(lvFailed)
    End Sub

    Private Sub S_ExpToCSVBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles S_ExpToCSVBtn.Click
        Export.exportVATRettoCSV(lvSucc)
    End Sub

    Private Sub lvSucc_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSucc.DoubleClick
        ' Uses the position stored by MouseMove, so a double-click on empty space finds no item
        ' and does nothing.
        Dim hti As ListViewHitTestInfo = lvSucc.HitTest(CurX, curY)
        If Not (hti Is Nothing OrElse hti.Item Is Nothing) Then
            hti.Item.Selected = True
            ' The detail dialog opens only when exactly one row is selected, so the hit item must
            ' end up as the sole selection.
            Button1_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub lvSucc_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvSucc.ItemChecked

    End Sub

    Private Sub lvSucc_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvSucc.MouseMove
        CurX = e.X
        curY = e.Y
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If lvSucc.SelectedItems.Count = 1 Then
            Using vrs As vatRetSum = New vatRetSum
                ' The return is rebuilt from the row's text, not looked up elsewhere, so the
                ' dialog shows what the list shows.
                vrs.Ret = RetFromLVItem(lvSucc.SelectedItems(0))
                vrs.LoadData()
                vrs.ShowDialog()
            End Using
        End If
    End Sub

    Private Sub PrtRetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrtRetBtn.Click
        Dim tmpPr As HSDRTIPrinting.TemplatePrinter = Nothing

        Try
            Dim tRet As LandaVio.VATReturn

            ' Printing works on checked rows; the selection used by the detail view plays no part
            ' here.
            If lvSucc.CheckedItems.Count = 0 Then
                MsgBox("Please select the VAT Returns to be printed.", MsgBoxStyle.Information, "   Print VAT Returns")
            ElseIf lvSucc.CheckedItems.Count > 0 Then
                Dim pFailed As Boolean = False
                Dim Xc As Decimal
                Dim Ycd As Decimal
                Dim i As Integer
                Dim tStr As String

                tmpPr = New HSDRTIPrinting.TemplatePrinter
                tmpPr.AppDataPathString = Properties.AppDataPath
                tStr = "VATRET"
                ' If the printer cannot be prepared for this many documents, nothing is printed
                ' and ResetProg is not called.
                If tmpPr.PrepPrinter(Properties.PRINTRETSINGLEDOC, lvSucc.CheckedItems.Count, True) Then
                    Xc = Properties.XOffSet("VATRET")
                    Ycd = Properties.YOffSet("VATRET")

                    ' The base "VATRET" template must load first; each return then reloads a
                    ' template chosen by its period end date, keeping the same offsets.
                    If (tmpPr.LoadTemplate(tStr, Xc, Ycd)) Then
                        ' A single combined document is only built for two or more returns; a
                        ' single checked return always goes through PrintVatRet.
                        If (tmpPr.SingleDoc And lvSucc.CheckedItems.Count > 1) Then
                            tmpPr.SingleDocPrintVRetInit(lvSucc.CheckedItems.Count, "")
                            For i = 0 To lvSucc.CheckedItems.Count - 1
                                tRet = RetFromLVItem(lvSucc.CheckedItems(i))
                                tmpPr.LoadTemplate(MoveXSL.GetVRTmpName(tRet.periodEndDate), Xc, Ycd)
                                tmpPr.SingleDocPrintVRet(i, miscData.GetVRPrintDatFromObj(tRet))
                            Next
                            tmpPr.SingleDocPrintVRetEnd()
                        Else
                            For i = 0 To lvSucc.CheckedItems.Count - 1
                                tRet = RetFromLVItem(lvSucc.CheckedItems(i))
                                tmpPr.LoadTemplate(MoveXSL.GetVRTmpName(tRet.periodEndDate), Xc, Ycd)
                                tmpPr.PrintVatRet(miscData.GetVRPrintDatFromObj(tRet))
                            Next
                        End If
                    End If
                    ' Runs whenever the printer was prepared, even if the base template failed to
                    ' load.
                    tmpPr.ResetProg()
                End If
            End If
        Catch excp As Exception
            ' tmpPr is still Nothing if the failure came before the printer was created, so
            ' ResetProg is skipped.
            If Not (tmpPr Is Nothing) Then
                tmpPr.ResetProg()
            End If
            MsgBox(excp.Message, MsgBoxStyle.Exclamation, excp.Source)
        End Try
    End Sub

    ''' <summary>
    ''' Column positions are fixed: Tag holds the registration ID, sub-items 2 and 3 are the period
    ''' dates, 5 to 13 are currency amounts and 14 and 15 are copied as raw text; sub-items 1 and 4
    ''' are not read. Changing how lvSucc is filled means changing these indexes.
    ''' </summary>
    Private Function RetFromLVItem(ByVal itm As ListViewItem) As LandaVio.VATReturn
        Dim ret As LandaVio.VATReturn

        ret = New LandaVio.VATReturn()
        ret.vatRegistrationID = CStr(itm.Tag)
        ret.periodStartDate = LandaVio.GlobalProcs.FormatXD(itm.SubItems(2).Text)
        ret.periodEndDate = LandaVio.GlobalProcs.FormatXD(itm.SubItems(3).Text)
        ret.VATSales = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(5).Text)
        ret.VATAquisitions = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(6).Text)
        ret.VATTotal = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(7).Text)
        ret.VATPurchases = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(8).Text)
        ret.VATNet = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(9).Text)
        ret.totalSales = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(10).Text)
        ret.totalPurchases = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(11).Text)
        ret.totalSupplies = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(12).Text)
        ret.totalAquisitions = LandaVio.GlobalProcs.ToCurrency(itm.SubItems(13).Text)
        ret.returnDueDate = itm.SubItems(14).Text
        ret.submittedDate = itm.SubItems(15).Text

        Return ret
    End Function

    Private Sub SelAllBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SelAllBtn.Click
        Dim i As Integer

        ' An empty list checks nothing, but the flag still flips and the caption still changes.
        For i = 0 To lvSucc.Items.Count - 1
            lvSucc.Items(i).Checked = SelectAll
        Next

        SelectAll = Not (SelectAll)

        SetSABtn()
    End Sub

    Private Sub frmRetRpt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub frmRetRpt_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i As Integer
        Dim totWidth As Single

        If Not fgShown Then
            fgShown = True

            ' The third failed column gets the space the first two leave; e.g. width 500, columns
            ' of 100 and 150 give 500-8-100-150 = 242.
            totWidth = lvFailed.Width - 8

            totWidth -= lvFailed.Columns(0).Width


            totWidth -= lvFailed.Columns(1).Width
            lvFailed.Columns(2).Width = CInt(totWidth)

            i = lvSucc.Width
            ' Each column is a fixed fraction of the current list width, so a 1000-pixel list
            ' gives the first column 290 pixels.
            lvSucc.Columns(0).Width = CInt(0.2903752039151713 * i)
            lvSucc.Columns(1).Width = CInt(0.13539967373572595 * i)
            lvSucc.Columns(2).Width = CInt(0.15171288743882544 * i)
            lvSucc.Columns(3).Width = CInt(0.1500815660685155 * i)
            lvSucc.Columns(4).Width = CInt(0.14845024469820556 * i)
            SetSABtn()
            MiscFunctions.SetColWidth(lvFailed, 3)
        End If
    End Sub

    Private Sub SetSABtn()
        If SelectAll Then
            SelAllBtn.Text = "Select All"
        Else
            SelAllBtn.Text = "Unselect All"
        End If
    End Sub
End Class
