Imports VATPro

''' <summary>
''' Submission History (VAT Processing → Submission History): what was sent to HMRC, filtered,
''' viewed, printed and exported.
''' </summary>
Public Class VATRetHistoryTests

    ''' <summary>
    ''' Keeps a submission of the return as cVATSub.SubmitReturns does: on success the return gets
    ''' HMRC's receipt and is marked submitted.
    ''' </summary>
    Private Shared Sub Sent(ByVal R As LandaVio.VATReturn, ByVal VRN As String, ByVal At As String, ByVal ErrMsg As String, Optional ByVal IsTest As Boolean = False)
        ' RecID is built from the return's ID (return 1 gives REC1); IsSuccess is Yes only when
        ' ErrMsg is empty, and IsTest is stored as the text True or False.
        Dim S As New LandaVio.SubRec With {.vatRetID = CStr(R.vatRetID), .vatRegID = R.vatRegistrationID, .VRN = VRN, .TimeStamp = At,
                                           .RecID = "REC" & R.vatRetID, .IsTest = CStr(IsTest), .IsSuccess = If(ErrMsg = "", "Yes", "No"), .ErrorMsg = ErrMsg}
        ' HMRC's receipt data is saved only for a successful submission, with each key built from
        ' the return ID so that every return's receipt differs.
        If ErrMsg = "" Then Con.API_SaveVATRet(New LandaVio.API_VATRetData With {.retID = R.vatRetID, .PeriodKey = "24A" & R.vatRetID, .ProcessingDate = At,
                                                                                     .PaymentIndicator = "BANK", .formBundleNumber = "00000000000" & R.vatRetID, .chargeRefNumber = "XM00000000" & R.vatRetID})
        Con.SaveSubmission(S)
    End Sub

    ' Job: the history listed and filtered (status, date, test submissions, a limit), a return
    ' viewed and printed, and the list exported.
    <Fact>
    Public Sub SubmissionHistory_FilteredViewedPrintedAndExported()
        Using App As New VATProApp
            Dim A As Long = App.AddVATReg("123456782", "Alpha Ltd")
            Dim B As Long = App.AddVATReg("987654321", "Beta Ltd")
            ' Three submissions follow: Alpha's first quarter accepted, its second refused, and
            ' Beta's quarter accepted as a test; their list item names 1, 2 and 3 are used below.
            Sent(VATRetScreenTests.AddReturn(A, #3/31/2024#, #5/7/2024#, 1000D, 400D), "123456782", "2024-05-01T10:00:00Z", "")
            Sent(VATRetScreenTests.AddReturn(A, #6/30/2024#, #8/7/2024#, 100D, 300D), "123456782", "2024-08-01T10:00:00Z", "No VAT Obligation exists for the period")
            Sent(VATRetScreenTests.AddReturn(B, #3/31/2024#, #5/7/2024#, 50D, 10D), "987654321", "2024-05-02T10:00:00Z", "", True)

            Dim F As New subHistory
            F.Init()
            F.Show()
            Dim Listed = Function() String.Join(" ", F.lvHist.Items.Cast(Of ListViewItem).Select(Function(I) I.Name))
            ' Test submissions are left out by default and the newest comes first; 1000 − 400 =
            ' 600 shows as VAT due, while 100 − 300 = −200 shows £200.00 in the reclaimed column.
            Assert.Equal({"123456782|Alpha Ltd|01/08/2024 10:00:00|30/06/2024|07/08/2024||£200.00",
                          "123456782|Alpha Ltd|01/05/2024 10:00:00|31/03/2024|07/05/2024|£600.00|"}, Rows(F.lvHist))
            Assert.Equal("No VAT Obligation exists for the period", F.lvHist.Items(0).ToolTipText)
            F.chkExcTest.Checked = False
            ' Including test submissions brings in 3, ordered by time: 2 (1 Aug), 3 (2 May), 1 (1
            ' May).
            Assert.Equal("2 3 1", Listed())
            F.optStatFail.Checked = True
            Assert.Equal("2", Listed())
            F.optStatSuc.Checked = True
            Assert.Equal("3 1", Listed())
            F.optStatAll.Checked = True
            F.optDateBefore.Checked = True
            ' Submission 1, made on 1 May, is listed for "before 1/5/2024" and submission 3, made
            ' on 2 May, for "after 2/5/2024", so both bounds include their own day.
            Type(F.txtDateBefore, "1/5/2024")
            Assert.Equal("1", Listed())
            F.optDateAfter.Checked = True
            Type(F.txtDateAfter, "2/5/2024")
            Assert.Equal("2 3", Listed())
            F.optDateAll.Checked = True
            ' A limit of 1 keeps only the newest; it is reset to 50 so the later steps see every
            ' submission.
            F.txtLimit.Text = "1"
            Assert.Equal("2", Listed())
            F.txtLimit.Text = "50"

            Dim Sub1 As ListViewItem = F.lvHist.Items("1")
            Sub1.Selected = True
            Dim Boxes As String = Nothing
            Run(Sub() F.ViewRetBtn.PerformClick(),
                Answer("vatRet", Sub(D)
                                     Dim V As vatRet = D
                                     Boxes = String.Join("|", {V.VATTotal, V.VATPurchases, V.VATNet}.Select(Function(T) T.Text)) & " " & V.SaveBtn.Visible
                                     Click(V, "Close")
                                 End Sub))
            ' A return opened from the history shows its boxes 3, 4 and 5 read-only, its Save
            ' button hidden.
            Assert.Equal("1000.00|400.00|600.00 False", Boxes)

            ' Printed collects the PDFs written while the click runs; Assert.Single checks there
            ' is exactly one, named after the VAT number.
            Dim Pdf As String = Assert.Single(TestData.Printed("VAT Return 123456782*.pdf", Sub() F.PrintToPdfBtn.PerformClick()))
            ' Code page 1252 is used so that the pound sign in the printed text compares equal.
            Dim Printed As String = IO.File.ReadAllText(Pdf, System.Text.Encoding.GetEncoding(1252))
            ' A period ending after March 2021 prints on the template with the Northern Ireland boxes.
            Assert.Contains("(Box 2 - VAT due in the period on acquisitions of goods made in Northern) Tj", Printed)
            Assert.Contains("(Alpha Ltd) Tj", Printed)
            Assert.Contains("(£600.00) Tj", Printed)
            ' With a second return chosen too, each prints.
            F.lvHist.Items("3").Selected = True
            ' With two items selected, one PDF is written for each, the second under Beta's
            ' number.
            Dim Both As String() = TestData.Printed("VAT Return *.pdf", Sub() F.PrintToPdfBtn.PerformClick())
            Assert.Equal(2, Both.Length)
            Assert.Contains(Both, Function(P) IO.Path.GetFileName(P).StartsWith("VAT Return 987654321"))

            Dim Out As String = SnPListTests.ExportFolder()
            F.ExpToExcBtn.PerformClick()
            ' The export begins with a header row and then follows the list's order, so its first
            ' data row is the newest submission.
            Assert.Equal({"VAT Reg No|Company Name|Submission|Period End|Return Due|VAT Due|VAT Reclaimed",
                          "123456782|Alpha Ltd|01/08/2024 10:00:00|30/06/2024|07/08/2024||£200.00"}, SnPListTests.ExportedRows(Out).Take(2))
            F.Close()
        End Using
    End Sub
End Class
