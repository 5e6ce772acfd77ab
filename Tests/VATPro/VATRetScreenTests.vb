Imports VATPro

''' <summary>
''' The VAT Returns screen (VAT Processing → VAT Returns) as the user works it.
''' </summary>
Public Class VATRetScreenTests

    ''' <summary>
    ''' Saves a quarterly return straight through DataCon, with no screen involved. The start date
    ''' is one day after PeriodEnd, minus three months, so 31/03/2020 gives 01/04/2020 and then
    ''' 01/01/2020. Totals are five times the VAT figures.
    ''' </summary>
    Friend Shared Function AddReturn(ByVal vrID As Long, ByVal PeriodEnd As Date, ByVal Due As Date, ByVal Sales As Decimal, ByVal Purchases As Decimal) As LandaVio.VATReturn
        Dim R As New LandaVio.VATReturn
        R.InitNew()
        R.vatRegistrationID = CStr(vrID)
        R.periodStartDate = Format(PeriodEnd.AddDays(1).AddMonths(-3), "yyyy-MM-dd")
        R.periodEndDate = Format(PeriodEnd, "yyyy-MM-dd")
        R.returnDueDate = Format(Due, "yyyy-MM-dd")
        R.calcVatTots = "False"
        ' VATNet is the absolute difference, so 200 and 50 give 150, while 10 and 80 give 70
        ' rather than -70. VATTotal copies Sales.
        R.VATSales = Sales : R.VATTotal = Sales : R.VATPurchases = Purchases : R.VATNet = Math.Abs(Sales - Purchases)
        R.totalSales = Sales * 5 : R.totalPurchases = Purchases * 5
        Global.VATPro.My.MyProject.Application.DataCon.SaveVATRet(R, False)
        Return R
    End Function

    ''' <summary>
    ''' Clicking List reruns the query with the current filters. The period-end column (subitem 2)
    ''' is then sorted as plain text, so dd/MM/yyyy values order by day first: "30/06/2020" comes
    ''' before "31/03/2020".
    ''' </summary>
    Private Shared Function Listed(ByVal S As scrVATRets) As String
        S.ListBtn.PerformClick()
        Return String.Join(" ", S.lvVATRets.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text).OrderBy(Function(X) X))
    End Function

    ' Job: list returns with the screen's filters (due dates, unsubmitted, submitted today, due
    ' this month).
    <Fact>
    Public Sub VATReturns_ListedWithTheScreensFilters()
        Using App As New VATProApp
            Dim vrID As Long = App.AddVATReg("123456782", "First Ltd")
            ' Taking the first of this month, the first return ends on the last day of the month
            ' before last and is due on the 7th of this month. So it is the only one the
            ' due-this-month filter catches. Example: in May 2024 it ends 31/03/2024 and is due
            ' 07/05/2024.
            Dim ThisMonth As Date = New Date(Now.Year, Now.Month, 1)
            AddReturn(vrID, ThisMonth.AddMonths(-1).AddDays(-1), ThisMonth.AddDays(6), 100D, 40D)
            AddReturn(vrID, #3/31/2020#, #5/7/2020#, 200D, 50D)
            Dim Sent As LandaVio.VATReturn = AddReturn(vrID, #6/30/2020#, #8/7/2020#, 10D, 80D)
            ' Recording an API result with a period key for the third return makes it count as
            ' submitted today, so the screen's opening list leaves it out.
            Global.VATPro.My.MyProject.Application.DataCon.API_SaveVATRet(New LandaVio.API_VATRetData With {.retID = Sent.vatRetID, .PeriodKey = "20A2"})

            Dim F As New lstVATRets
            F.Show()
            Dim S As scrVATRets = F.ScrVATRets1
            Dim Latest As String = Format(ThisMonth.AddMonths(-1).AddDays(-1), "dd/MM/yyyy")
            ' Only the two unsubmitted returns are shown when the screen first opens.
            Assert.Equal("31/03/2020 " & Latest, String.Join(" ", S.lvVATRets.Items.Cast(Of ListViewItem).Select(Function(I) I.SubItems(2).Text).OrderBy(Function(X) X)))
            ' The VRN is shown grouped 3-4-2. A payable net (200 - 50) goes in column 4 and leaves
            ' column 5 empty.
            Assert.Equal({"123 4567 82", "First Ltd", "31/03/2020", "07/05/2020", "£150.00", ""},
                         S.lvVATRets.Items.Cast(Of ListViewItem).Single(Function(I) I.SubItems(2).Text = "31/03/2020").SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(X) X.Text))
            ' Clear drops every filter, so all three returns come back.
            S.ClearBtn.PerformClick()
            Assert.Equal("30/06/2020 31/03/2020 " & Latest, Listed(S))
            ' Only the 30/06/2020 period end falls inside this range.
            S.fromDt.Text = "01/06/2020" : S.toDt.Text = "31/12/2020"
            Assert.Equal("30/06/2020", Listed(S))
            ' A repayable net (10 - 80) moves to column 5 and leaves column 4 empty.
            Assert.Equal("", S.lvVATRets.Items(0).SubItems(4).Text)
            Assert.Equal("£70.00", S.lvVATRets.Items(0).SubItems(5).Text)
            S.ClearBtn.PerformClick()
            S.chkSubToday.Checked = True
            Assert.Equal("30/06/2020", Listed(S))
            S.ClearBtn.PerformClick()
            S.chkDueMonth.Checked = True
            Assert.Equal(Latest, Listed(S))
            ' A period ended before April 2021 is shown with the boxes' EC wording.
            S.ClearBtn.PerformClick()
            ' This refills the list after Clear; its text is not needed here.
            Listed(S)
            S.lvVATRets.Items.Cast(Of ListViewItem).Single(Function(I) I.SubItems(2).Text = "31/03/2020").Selected = True
            Dim Box2 As String = Nothing
            ' The handler reads Box 2's label from the vatRet dialog that View opens, then closes
            ' it so Run can return.
            Run(Sub() S.ViewRetBtn.PerformClick(), Answer("vatRet", Sub(D)
                                                                       Box2 = CType(D, vatRet).Label8.Text
                                                                       Click(D, "Close")
                                                                   End Sub))
            Assert.Equal("Box 2 - VAT due in the period on acquisitions from other member states of the EC", Box2)
            F.Close()
        End Using
    End Sub

    ' Job: a return made by hand (New VAT Return, then its boxes), edited, and deleted.
    <Fact>
    Public Sub VATReturn_CreatedByHand_EditedAndDeleted()
        Using App As New VATProApp
            App.AddVATReg("123456782", "First Ltd")
            Dim F As New lstVATRets
            F.Show()
            Dim S As scrVATRets = F.ScrVATRets1
            ' New VAT Return first asks for the dates in newvatRet and then opens vatRet for the
            ' boxes. Dates typed as d/M/yyyy are listed as dd/MM/yyyy.
            Run(Sub() S.NewRetBtn.PerformClick(),
                Answer("newvatRet", Sub(D)
                                        Dim N As newvatRet = D
                                        Type(N.periodStartDate, "1/1/2024") : Type(N.periodEndDate, "31/3/2024") : Type(N.returnDueDate, "7/5/2024")
                                        Click(N, "OK")
                                    End Sub),
                Answer("vatRet", Sub(D)
                                     Dim V As vatRet = D
                                     Assert.Equal("123 4567 82", V.vrn.Text)
                                     ' Sales of 1000 against purchases of 400 give a payable net
                                     ' of £600.00 in column 4.
                                     V.VATSales.Text = "1000.00" : V.VATPurchases.Text = "400.00" : V.totalSales.Text = "5000" : V.totalPurchase.Text = "2000"
                                     Click(V, "Save")
                                 End Sub))
            Assert.Equal({"123 4567 82|First Ltd|31/03/2024|07/05/2024|£600.00|"}, Rows(S.lvVATRets))

            S.lvVATRets.Items(0).Selected = True
            Run(Sub() S.ViewRetBtn.PerformClick(),
                Answer("vatRet", Sub(D)
                                     Dim V As vatRet = D
                                     ' VATTotal shows the same figure as the sales entered.
                                     Assert.Equal("1000.00", V.VATTotal.Text)
                                     ' Purchases of 1200 now exceed sales of 1000, so the £200.00
                                     ' net moves to the repayable column.
                                     V.VATPurchases.Text = "1200.00"
                                     Click(V, "Save")
                                 End Sub))
            Assert.Equal({"123 4567 82|First Ltd|31/03/2024|07/05/2024||£200.00"}, Rows(S.lvVATRets))
            Dim R As LandaVio.VATReturn = Global.VATPro.My.MyProject.Application.DataCon.GetVatRet(CLng(S.lvVATRets.Items(0).Tag))
            ' The stored VATNet stays positive (200) even when the return is a repayment.
            Assert.Equal({1000D, 1200D, 200D, 5000D, 2000D}, {R.VATTotal, R.VATPurchases, R.VATNet, R.totalSales, R.totalPurchases})

            S.lvVATRets.Items(0).Selected = True
            ' Double-clicking the row opens the return. Delete asks for confirmation, and Run
            ' returns that prompt's caption and text.
            Assert.Equal({"   Delete: Delete this VAT return?"},
                         Run(Sub() DoubleClick(S.lvVATRets, S.lvVATRets.Items(0)), Press("vatRet", "Delete"), Press("MessageBoxForm", "Yes")))
            Assert.Empty(S.lvVATRets.Items)
            F.Close()
        End Using
    End Sub
End Class
