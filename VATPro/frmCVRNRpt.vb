' Shows the results of a batch of VAT number checks in two lists, successful and failed, and lets
' the user export either list to Excel or CSV or print the checked successful rows. LoadRes fills
' both lists and sets IsSimp before the form is shown. The first Shown event then sizes the
' columns, and hides the last success column when IsSimp is set. IsSimp is also passed to the
' success exports and picks the print template.
Imports HSDVATControls
Friend Class frmCVRNRpt
    ''' <summary>
    ''' Set on the first Shown event so the column layout below runs only once per form instance.
    ''' </summary>
    Private fgShown As Boolean = False
    ''' <summary>
    ''' True means the next click checks every success row; it starts True to match the "Select All"
    ''' label that Load sets.
    ''' </summary>
    Private SelectAll As Boolean = True
    Public IsSimp As Boolean = False
    ''' <summary>
    ''' Call this before the form is shown, because frm_Shown reads IsSimp to lay out the columns.
    ''' Items are appended to whatever the lists already hold.
    ''' </summary>
    Public Sub LoadRes(lstS As List(Of ListViewItem), lstE As List(Of ListViewItem), fIsSimp As Boolean)
        IsSimp = fIsSimp
        Me.lvSucc.Items.AddRange(lstS.ToArray)
        Me.lvFailed.Items.AddRange(lstE.ToArray)
    End Sub
    Private Sub F_ExpToExcBtn_Click(sender As System.Object, e As System.EventArgs) Handles F_ExpToExcBtn.Click
        exportToExcel(lvFailed, {"", "", ""})
    End Sub
    Private Sub S_ExpToExcBtn_Click(sender As System.Object, e As System.EventArgs) Handles S_ExpToExcBtn.Click
        exportVRNCheck(lvSucc, IsSimp)
    End Sub
    Private Sub F_ExpToCSVBtn_Click(sender As System.Object, e As System.EventArgs) Handles F_ExpToCSVBtn.Click
        exportToCSV(lvFailed)
    End Sub

    Private Sub S_ExpToCSVBtn_Click(sender As System.Object, e As System.EventArgs) Handles S_ExpToCSVBtn.Click
        exportVRNCToCSV(lvSucc, IsSimp)
    End Sub

    Private Sub frm_Shown(sender As System.Object, e As System.EventArgs) Handles MyBase.Shown
        If Not fgShown Then
            fgShown = True
            ' The failed list's third column takes whatever width the first two columns leave,
            ' less 8.
            Dim fW As Single = lvFailed.Width - 8
            fW -= lvFailed.Columns(0).Width
            fW -= lvFailed.Columns(1).Width
            lvFailed.Columns(2).Width = fW
            ' With IsSimp, column 5's share moves into column 2. For a 784-wide list, column 2 is
            ' 216 and column 5 is 112 normally, but 328 and 0 (hidden) when IsSimp is set.
            Dim iRemoveCS As Integer = 112
            Dim iadd As Integer = 216
            If IsSimp Then
                iadd += iRemoveCS
                iRemoveCS = 0
            End If
            Dim fw2 As Integer = lvSucc.Width
            ' Each width is a fraction of the list width on a 784 basis. Column 0 is 112/784, so a
            ' 1568-wide list gives it 224.
            lvSucc.Columns(0).Width = 0.14285714285714285 * fw2
            lvSucc.Columns(1).Width = 0.2002551020408163 * fw2
            lvSucc.Columns(2).Width = (iadd / 784) * fw2
            lvSucc.Columns(3).Width = 0.10331632653061225 * fw2
            lvSucc.Columns(4).Width = 0.10331632653061225 * fw2
            lvSucc.Columns(5).Width = (iRemoveCS / 784) * fw2
            SetColWidth(lvFailed, 3)
        End If

    End Sub

    Private Sub CloseBtn_Click(sender As System.Object, e As System.EventArgs) Handles CloseBtn.Click
        Me.Close()
    End Sub

    Private Sub SelAllBtn_Click(sender As System.Object, e As System.EventArgs) Handles SelAllBtn.Click
        For i As Integer = 0 To lvSucc.Items.Count - 1
            lvSucc.Items(i).Checked = SelectAll
        Next
        ' The flag flips only after the loop, so one click checks or unchecks all rows and the
        ' label then offers the opposite action.
        SelectAll = Not SelectAll
        SetSABtn()
    End Sub
    Private Sub SetSABtn()
        If SelectAll = True Then
            SelAllBtn.Text = "Select All"
        Else
            SelAllBtn.Text = "Unselect All"
        End If
    End Sub

    Private Sub frmCVRNRpt_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        SetSABtn()
    End Sub

    Private Sub PrtRetBtn_Click(sender As System.Object, e As System.EventArgs) Handles PrtRetBtn.Click
        Dim fnl As HSDRTIPrinting.TemplatePrinter = Nothing
        Try

            If lvSucc.CheckedItems.Count = 0 Then
                MsgBox("Please select the VAT Numbers Checks to be printed.", MsgBoxStyle.Information, "   Print VAT Returns")
            ElseIf lvSucc.CheckedItems.Count > 0 Then
                Dim fSucc As Boolean = False

                fnl = New HSDRTIPrinting.TemplatePrinter
                fnl.AppDataPathString = AppDataPath
                Dim iCK As Integer
                ' IsSimp picks the template, but the X/Y print offsets below are always read under
                ' "VRNCHK".
                Dim FName As String = "VERVRNCHK"
                If IsSimp = True Then
                    FName = "VRNCHK"
                End If

                ' Printing goes ahead only if the printer was prepared for the number of checked
                ' rows. ResetProg is called on this path and in the Catch.
                If fnl.PrepPrinter(PRINTRETSINGLEDOC, lvSucc.CheckedItems.Count, True) Then
                    Dim ax As Decimal = XOffSet("VRNCHK")
                    Dim ay As Decimal = YOffSet("VRNCHK")
                    If fnl.LoadTemplate(FName, ax, ay) Then
                        ' Several checked rows go into one combined document when the printer is
                        ' in single-document mode. A single row, or separate-document mode, prints
                        ' each row as its own job named from the row's text.
                        If fnl.SingleDoc = True And lvSucc.CheckedItems.Count > 1 Then
                            fnl.SingleDocPrintVRetInit(lvSucc.CheckedItems.Count, "")
                            For iCK = 0 To lvSucc.CheckedItems.Count - 1


                                With lvSucc.CheckedItems(iCK)
                                    ' The row index is passed so each check is placed at its own
                                    ' position in the combined document between the Init and End
                                    ' calls.
                                    fnl.SingleDocPrintVRNCheck(iCK,
                                                               .SubItems(1).Text,
                                                               .Text,
                                                               .SubItems(2).Tag,
                                                               .SubItems(3).Text,
                                                               .SubItems(4).Text,
                                                               .SubItems(6).Text,
                                                               .SubItems(5).Text,
                                                               .SubItems(7).Text)
                                End With
                            Next
                            fnl.SingleDocPrintVRetEnd()
                        Else
                            For iCK = 0 To lvSucc.CheckedItems.Count - 1

                                Dim fItem As ListViewItem = lvSucc.CheckedItems(iCK)
                                Dim docName As String = "VAT Number Check " & fItem.Text
                                With fItem
                                    fnl.PrintVRNCheck(.SubItems(1).Text,
                                                               .Text,
                                                               .SubItems(2).Tag,
                                                               .SubItems(3).Text,
                                                               .SubItems(4).Text,
                                                               .SubItems(6).Text,
                                                               .SubItems(5).Text,
                                                               .SubItems(7).Text, docName)
                                End With
                            Next
                        End If
                    End If
                    fnl.ResetProg()
                End If
            End If

        Catch ex As Exception
            ' fnl stays Nothing if the error came before the printer was created, so the reset is
            ' skipped then.
            If fnl IsNot Nothing Then
                fnl.ResetProg()
            End If

            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        End Try
    End Sub
End Class
