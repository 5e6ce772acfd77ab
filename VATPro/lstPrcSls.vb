''' <summary>
''' Lists purchase and sales records in two tabbed list views and opens the dialogs that import
''' records, edit or delete one record, and create a VAT return. PopLV rebuilds both lists from
''' My.Application.DataCon. It runs on Init, after a registration change, after an import that ran
''' and after a VAT return is made. Editing one record instead patches its row in place through the
''' UpdateItm helpers, which find the row by the record ID held in each item's Name.
''' LoadedVR.SelectedVRID and Properties.DB_UseTxnCode decide the column layout, and the same two
''' values drive the export formats and the sub-item indexes used when patching, so all three must
''' change together.
''' </summary>
Friend Class lstPrcSls


    ''' <summary>
    ''' Tabs are told apart by Name. When neither tab is selected, both properties are False: the
    ''' import click then does nothing and the export falls back to the sales list.
    ''' </summary>
    Private ReadOnly Property IsPurch As Boolean
        Get
            Return TabControl1.SelectedTab.Name = PurchasesTab.Name
        End Get
    End Property

    Private ReadOnly Property IsSales As Boolean
        Get
            Return TabControl1.SelectedTab.Name = SalesTab.Name
        End Get
    End Property


    ''' <summary>
    ''' Copies the selected registration's number and name into the header control. Callers run it
    ''' before PopLV, so the header and the lists show the same selection.
    ''' </summary>
    Private Sub SetVRLbl()

        UcVatRegDets1.VRN = LoadedVR.SelectVRNoLabel
        UcVatRegDets1.CompName = LoadedVR.SelectVRNameLabel

    End Sub

    ''' <summary>
    ''' Only the tab-change handler calls this, so the button keeps its designer text until the
    ''' first tab switch.
    ''' </summary>
    Private Sub SetCaption()

        If IsSales = True Then
            ImpPurchasesBtn.Text = "Import Sales"

        Else
            ImpPurchasesBtn.Text = "Import Purchases"

        End If

    End Sub

    ''' <summary>
    ''' Fills the header and both lists from the current LoadedVR selection.
    ''' </summary>
    Public Sub Init()
        SetVRLbl()
        PopLV()

    End Sub

    Private Sub ChangeVRBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeVRBtn.Click

        ' The result of SetSelectedVR is ignored, so the header and both lists are refreshed
        ' whatever it returns.
        If LoadedVR.SetSelectedVR = True Then
            'do nothing
        End If

        SetVRLbl()
        PopLV()

    End Sub

    Private Sub TabControl1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabControl1.SelectedIndexChanged
        SetCaption()

    End Sub


    Private Sub ImpPurchasesBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ImpPurchasesBtn.Click

        ' When the add-in check returns True, the lists are reloaded at once and the built-in
        ' import menu below is skipped.
        If ObdeVan.AddInChecker.RunAddInInstead(My.Application.DataCon, Licensing.PinNo) = True Then
            PopLV()
            Exit Sub
        End If


        ' The Sales default is always overwritten or the method exits, so it only keeps the
        ' variable assigned.
        Dim menuTyp As SnPMenu._MenuTyp = SnPMenu._MenuTyp.Sales

        If IsPurch = True Then
            menuTyp = SnPMenu._MenuTyp.Purchases
        ElseIf IsSales = True Then
            menuTyp = SnPMenu._MenuTyp.Sales
        Else
            Exit Sub
        End If

        If menuTyp = SnPMenu._MenuTyp.Purchases Then
            Dim F As SnPMenu = New SnPMenu(SnPMenu._MenuTyp.Purchases, True)

            ' Refs go in from mainMenu and are copied back after the modal dialog closes, so
            ' whatever the dialog left in them carries over to the next import of the same kind.
            ' The lists are reloaded only when ImportRan is True.
            F.Refs = mainMenu.PurcRefs
            F.ShowDialog()
            mainMenu.PurcRefs = F.Refs

            If F.ImportRan = True Then PopLV()

        Else

            Dim F As SnPMenu = New SnPMenu(SnPMenu._MenuTyp.Sales, True)

            F.Refs = mainMenu.SalesRefs
            F.ShowDialog()
            mainMenu.SalesRefs = F.Refs

            If F.ImportRan = True Then PopLV()

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds both lists completely, columns included: purchases first, then sales.
    ''' </summary>
    Private Sub PopLV()
        PopPurchaseLV()
        PopSalesLV()

    End Sub

    Private Sub PopSalesLV()
        ' Clear removes the columns as well as the items, which is why the headers are rebuilt on
        ' every call.
        lvSales.Clear()

        Dim PanW As Integer = lvSales.Width

        ' Widths are fixed fractions of the list's current width, rounded to Integer on
        ' assignment. For a 1000-pixel list, Col1 is 97.1 and becomes 97, and Col7 is 163.9 and
        ' becomes 164.
        Dim Col1 As Integer = 0.09709962168978563 * PanW
        Dim Col3 As Integer = 0.09205548549810845 * PanW
        Dim Col4 As Integer = 0.09205548549810845 * PanW
        Dim Col18 As Integer = 0.1008827238335435 * PanW
        Dim Col6 As Integer = 0.05044136191677175 * PanW
        Dim Col7 As Integer = 0.16393442622950818 * PanW
        Dim Col8 As Integer = 0.08953341740226986 * PanW
        Dim Col9 As Integer = 0.09331651954602774 * PanW
        Dim Col10 As Integer = 0.09962168978562422 * PanW


        Dim cHdr As List(Of ColumnHeader) = New List(Of ColumnHeader)

        ' A SelectedVRID of zero or less puts Company and VAT Reg No columns in front. The same
        ' test is passed to PopulateSalesLv below.
        If LoadedVR.SelectedVRID <= 0 Then
            AddColumn(cHdr, "Company", Col1, ListViewAlignment.Default)
            AddColumn(cHdr, "VAT Reg No", Col3, ListViewAlignment.Default)

        End If

        AddColumn(cHdr, "Invoice Date", Col4, ListViewAlignment.Default)
        AddColumn(cHdr, "Payment Date", Col18, ListViewAlignment.Default)

        ' Invoice No reuses the Col3 width.
        AddColumn(cHdr, "Invoice No", Col3, ListViewAlignment.Default)
        If Properties.DB_UseTxnCode = True Then
            AddColumn(cHdr, "Code", Col6, ListViewAlignment.Default)
            AddColumn(cHdr, "Description", Col7, ListViewAlignment.Default)
        Else
            ' Without a Code column, Description takes the combined Col6 and Col7 share (0.0504 +
            ' 0.1639 = 0.2144), so the total width stays the same.
            AddColumn(cHdr, "Description", CInt(0.21437578814627994 * PanW), ListViewAlignment.Default)
        End If

        AddColumn(cHdr, "Net Amount", Col8, ListViewAlignment.Left)
        AddColumn(cHdr, "VAT Amount", Col9, ListViewAlignment.Left)
        AddColumn(cHdr, "Gross Amount", Col10, ListViewAlignment.Left)


        lvSales.Columns.AddRange(cHdr.ToArray)

        ' Passes on the same SelectedVRID <= 0 test and DB_UseTxnCode flag that shaped the
        ' headers, plus Not IncInActive. The remaining arguments are fixed.
        My.Application.DataCon.PopulateSalesLv(lvSales, LoadedVR.SelectedVRID, "", "", False, Not LoadedVR.IncInActive, "", "", LoadedVR.SelectedVRID <= 0, True, True, Properties.DB_UseTxnCode)


    End Sub


    ''' <summary>
    ''' Same scheme as PopSalesLV, but Invoice No gets its own width and two VAT columns,
    ''' recoverable and non-recoverable, take the place of one.
    ''' </summary>
    Private Sub PopPurchaseLV()
        lvPurchases.Clear()

        Dim PanW As Integer = lvPurchases.Width

        Dim Col1 As Integer = 0.09709962168978563 * PanW
        Dim Col3 As Integer = 0.09205548549810845 * PanW
        Dim Col4 As Integer = 0.09205548549810845 * PanW
        Dim Col18 As Integer = 0.1008827238335435 * PanW

        Dim Col5 As Integer = 0.09583858764186633 * PanW
        Dim Col6 As Integer = 0.05044136191677175 * PanW
        Dim Col7 As Integer = 0.18032786885245902 * PanW
        Dim Col8 As Integer = 0.08953341740226986 * PanW
        Dim Col9 As Integer = 0.1223203026481715 * PanW
        Dim Col10 As Integer = 0.13240857503152584 * PanW
        Dim Col11 As Integer = 0.09962168978562422 * PanW


        Dim cHdr As List(Of ColumnHeader) = New List(Of ColumnHeader)

        If LoadedVR.SelectedVRID <= 0 Then
            AddColumn(cHdr, "Company", Col1, ListViewAlignment.Default)
            AddColumn(cHdr, "VAT Reg No", Col3, ListViewAlignment.Default)

        End If


        AddColumn(cHdr, "Invoice Date", Col4, ListViewAlignment.Default)
        AddColumn(cHdr, "Payment Date", Col18, ListViewAlignment.Default)

        AddColumn(cHdr, "Invoice No", Col5, ListViewAlignment.Default)

        If Properties.DB_UseTxnCode = True Then
            AddColumn(cHdr, "Code", Col6, ListViewAlignment.Default)
            AddColumn(cHdr, "Description", Col7, ListViewAlignment.Default)
        Else
            ' 0.2308 is Col6 plus Col7 (0.0504 + 0.1803), keeping the total width when the Code
            ' column is absent.
            AddColumn(cHdr, "Description", CInt(0.23076923076923078 * PanW), ListViewAlignment.Default)
        End If

        AddColumn(cHdr, "Net Amount", Col8, ListViewAlignment.Left)
        AddColumn(cHdr, "VAT Recoverable", Col9, ListViewAlignment.Left)
        AddColumn(cHdr, "Non Recoverable VAT", Col10, ListViewAlignment.Left)
        AddColumn(cHdr, "Gross Amount", Col11, ListViewAlignment.Left)


        lvPurchases.Columns.AddRange(cHdr.ToArray)

        My.Application.DataCon.PopulatePurchasesLv(lvPurchases, LoadedVR.SelectedVRID, "", "", False, Not LoadedVR.IncInActive, "", "", LoadedVR.SelectedVRID <= 0, True, True, Properties.DB_UseTxnCode)


    End Sub


    Private Sub CloseBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseBtn.Click
        Close()

    End Sub


    Private Sub ExpToExcBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExpToExcBtn.Click

        ' Builds one format string per list column, in column order: "d" for the two dates, the
        ' pound pattern for money columns, and an empty string for unformatted columns. On the
        ' purchases tab, with no registration selected and codes on, that gives 2 + 2 + 1 + 1 + 1
        ' + 4 = 11 entries, one per header added in PopPurchaseLV. Any column change there must be
        ' mirrored here.
        Dim ColFs As String() = Nothing

        If LoadedVR.SelectedVRID <= 0 Then
            AddToSA(ColFs, "")
            AddToSA(ColFs, "")
        End If

        AddToSA(ColFs, "d")
        AddToSA(ColFs, "d")
        AddToSA(ColFs, "")
        If Properties.DB_UseTxnCode = True Then
            AddToSA(ColFs, "")
        End If
        AddToSA(ColFs, "")

        AddToSA(ColFs, "£#,##0.00")
        AddToSA(ColFs, "£#,##0.00")
        ' Only purchases have the Non Recoverable VAT column, so only they get a fourth money
        ' format.
        If IsPurch = True Then
            AddToSA(ColFs, "£#,##0.00")
        End If
        AddToSA(ColFs, "£#,##0.00")

        ' Any tab other than purchases exports the sales list.
        If IsPurch = True Then
            ExportToExcel(lvPurchases, ColFs)
        Else
            ExportToExcel(lvSales, ColFs)
        End If

    End Sub

    ''' <summary>
    ''' Appends Vl to A by growing it one slot. Nothing becomes a one-element array holding Vl at
    ''' index 0, and a two-element array grows to three with Vl at index 2. A is ByRef because ReDim
    ''' Preserve puts a new array in it.
    ''' </summary>
    Protected Sub AddToSA(ByRef A As String(), ByVal Vl As String)
        Dim I As Integer = 0

        If A IsNot Nothing Then I = UBound(A) + 1
        ReDim Preserve A(I)

        A(I) = Vl

    End Sub

    Private Sub lvPurchases_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvPurchases.DoubleClick

        ' DoubleClick carries no position, so the hit test uses the last point stored by
        ' lvPurchases_MouseMove, in the list's client coordinates.
        Dim lvIt As ListViewHitTestInfo = lvPurchases.HitTest(lvX_P, lvY_P)


        If lvIt IsNot Nothing Then
            ' Item is Nothing when the double click lands outside any row.
            If lvIt.Item IsNot Nothing Then

                lvIt.Item.Selected = True
                ' The Tag holds the record ID as text; cLongS turns it into the Long that
                ' LoadPurchasesRec takes.
                LoadPurchasesRec(LandaVio.GlobalProcs.cLongS(CStr(lvIt.Item.Tag)))

            End If
        End If

    End Sub

    ''' <summary>
    ''' The _P pair is set from lvPurchases and the _S pair from lvSales on every mouse move. They
    ''' are read only by the double-click hit tests.
    ''' </summary>
    Private lvY_P As Integer
    Private lvX_P As Integer
    Private lvY_S As Integer
    Private lvX_S As Integer

    Private Sub lvPurchases_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvPurchases.MouseMove

        lvX_P = e.X
        lvY_P = e.Y

    End Sub


    Private Sub lvSales_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvSales.DoubleClick
        Dim lvIt As ListViewHitTestInfo = lvSales.HitTest(lvX_S, lvY_S)

        If Not lvIt Is Nothing Then
            If lvIt.Item IsNot Nothing Then
                lvIt.Item.Selected = True
                LoadSalesRec(LandaVio.GlobalProcs.cLongS(CStr(lvIt.Item.Tag)))

            End If
        End If
    End Sub

    Private Sub lvSales_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvSales.MouseMove
        lvX_S = e.X
        lvY_S = e.Y

    End Sub


    ''' <summary>
    ''' vrID is the record key taken from the row's Tag. It is used both to load the record and to
    ''' find its row again. The dialog is modal, so Deleted and Updated are read only after it
    ''' closes, and Deleted takes priority. Any exception is shown in a message box instead of
    ''' propagating.
    ''' </summary>
    Public Sub LoadPurchasesRec(ByVal vrID As Long)


        Try

            Dim F As Purchases = New Purchases()
            F.PurchasesRec = My.Application.DataCon.GetPurchases(vrID)
            F.LoadData(False)
            F.ShowDialog()

            If F.Deleted = True Then
                RemoveItm(lvPurchases, CStr(vrID))
            ElseIf F.Updated = True Then
                Purch_UpdateItm(lvPurchases, F.PurchasesRec, F.VR_CompName, F.VR_VRN)

            End If


        Catch ex As Exception
            MsgBox(ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Looks the row up by its Name key. A key not in the list leaves the list unchanged.
    ''' </summary>
    Private Sub RemoveItm(ByVal lv As ListView, ky As String)

        If lv.Items.ContainsKey(ky) = True Then lv.Items.RemoveByKey(ky)

    End Sub

    ''' <summary>
    ''' Patches the row whose Name is the purchaseID, or adds a new row when no row has that key. CN
    ''' and VRN are used only for a new row.
    ''' </summary>
    Private Sub Purch_UpdateItm(ByVal lv As ListView, ByVal r As LandaVio.Purchases, ByVal CN As String, ByVal VRN As String)
        Dim ky As String = CStr(r.purchaseID)

        If lv.Items.ContainsKey(ky) = True Then
            Dim lvItem As ListViewItem = lv.Items(ky)
            ' The Code column, there with transaction codes, is taken out while the others are
            ' set and put back after the invoice number.
            Dim CI As Integer = If(LoadedVR.SelectedVRID > 0, 3, 5)
            ' CI is where Code sits. It is index 3, after Invoice Date, Payment Date and Invoice
            ' No, when one registration is selected. It is index 5 when Company and VAT Reg No
            ' lead the row.
            If Properties.DB_UseTxnCode Then lvItem.SubItems.RemoveAt(CI)

            If LoadedVR.SelectedVRID > 0 Then
                lvItem.Text = LandaVio.GlobalProcs.FormatDt(r.invDate)
                lvItem.SubItems(1).Text = LandaVio.GlobalProcs.FormatDt(r.PaytDate)
                lvItem.SubItems(2).Text = r.InvoiceNo
                lvItem.SubItems(3).Text = r.purchaseDesc
                lvItem.SubItems(4).Text = LandaVio.GlobalProcs.FormatCurrPS(r.netAmt)
                lvItem.SubItems(5).Text = LandaVio.GlobalProcs.FormatCurrPS(r.RecVAT)
                lvItem.SubItems(6).Text = LandaVio.GlobalProcs.FormatCurrPS(r.NonRecVAT)
                lvItem.SubItems(7).Text = LandaVio.GlobalProcs.FormatCurrPS(r.grossAmt)
            Else
                ' With no single registration selected, cells 0 and 1 (Company and VAT Reg No)
                ' keep their existing text.
                lvItem.SubItems(2).Text = LandaVio.GlobalProcs.FormatDt(r.invDate)
                lvItem.SubItems(3).Text = LandaVio.GlobalProcs.FormatDt(r.PaytDate)
                lvItem.SubItems(4).Text = r.InvoiceNo
                lvItem.SubItems(5).Text = r.purchaseDesc
                lvItem.SubItems(6).Text = LandaVio.GlobalProcs.FormatCurrPS(r.netAmt)
                lvItem.SubItems(7).Text = LandaVio.GlobalProcs.FormatCurrPS(r.RecVAT)
                lvItem.SubItems(8).Text = LandaVio.GlobalProcs.FormatCurrPS(r.NonRecVAT)
                lvItem.SubItems(9).Text = LandaVio.GlobalProcs.FormatCurrPS(r.grossAmt)

            End If
            If Properties.DB_UseTxnCode Then lvItem.SubItems.Insert(CI, New ListViewItem.ListViewSubItem(lvItem, r.TxnCode))


            lvItem = Nothing
        Else
            ' Rows made here get the record ID as both Name and Tag, so RemoveItm and the
            ' double-click handlers can find them.
            Dim lvItem As New ListViewItem
            lvItem.Name = ky
            lvItem.Tag = ky

            If LoadedVR.SelectedVRID > 0 Then

                lvItem.Text = CN
                lvItem.SubItems.Add(VRN)
                lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatDt(r.invDate))
            Else
                lvItem.Text = LandaVio.GlobalProcs.FormatDt(r.invDate)
            End If

            lvItem.SubItems.Add(r.InvoiceNo)
            lvItem.SubItems.Add(r.purchaseDesc)
            lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatCurrPS(r.netAmt))
            lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatCurrPS(r.RecVAT))

            lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatCurrPS(r.grossAmt))

            lv.Items.Add(lvItem)

        End If

    End Sub

    ''' <summary>
    ''' Works like LoadPurchasesRec, but for the sales list and the Sales dialog.
    ''' </summary>
    Public Sub LoadSalesRec(ByVal vrID As Long)
        Try

            Dim F As Sales = New Sales()
            F.salesRec = My.Application.DataCon.GetSales(vrID)
            F.LoadData(False)
            F.ShowDialog()

            If F.Deleted = True Then
                RemoveItm(lvSales, CStr(vrID))

            Else
                If F.Updated = True Then
                    Sales_UpdateItm(lvSales, F.salesRec, F.VR_CompName, F.VR_VRN)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message)

        End Try


    End Sub


    Private Sub Sales_UpdateItm(ByVal lv As ListView, ByVal r As LandaVio.Sales, ByVal CN As String, ByVal VRN As String)
        Dim ky As String = CStr(r.salesID)

        If lv.Items.ContainsKey(ky) = True Then

            Dim lvItem As ListViewItem = lv.Items(ky)
            ' Same in-place patch as Purch_UpdateItm, but with one VAT column. Once Code is
            ' removed, a one-registration row runs from index 0 to 6.
            Dim CI As Integer = If(LoadedVR.SelectedVRID > 0, 3, 5)
            If Properties.DB_UseTxnCode Then lvItem.SubItems.RemoveAt(CI)

            If LoadedVR.SelectedVRID > 0 Then
                lvItem.Text = LandaVio.GlobalProcs.FormatDt(r.invDate)
                lvItem.SubItems(1).Text = LandaVio.GlobalProcs.FormatDt(r.PaytDate)

                lvItem.SubItems(2).Text = r.InvoiceNo
                lvItem.SubItems(3).Text = r.salesDesc
                lvItem.SubItems(4).Text = LandaVio.GlobalProcs.FormatCurrPS(r.netAmt)
                lvItem.SubItems(5).Text = LandaVio.GlobalProcs.FormatCurrPS(r.vatAmt)
                lvItem.SubItems(6).Text = LandaVio.GlobalProcs.FormatCurrPS(r.grossAmt)
            Else

                lvItem.SubItems(2).Text = LandaVio.GlobalProcs.FormatDt(r.invDate)
                lvItem.SubItems(3).Text = LandaVio.GlobalProcs.FormatDt(r.PaytDate)
                lvItem.SubItems(4).Text = r.InvoiceNo
                lvItem.SubItems(5).Text = r.salesDesc
                lvItem.SubItems(6).Text = LandaVio.GlobalProcs.FormatCurrPS(r.netAmt)
                lvItem.SubItems(7).Text = LandaVio.GlobalProcs.FormatCurrPS(r.vatAmt)
                lvItem.SubItems(8).Text = LandaVio.GlobalProcs.FormatCurrPS(r.grossAmt)

            End If
            If Properties.DB_UseTxnCode Then lvItem.SubItems.Insert(CI, New ListViewItem.ListViewSubItem(lvItem, r.TxnCode))

            lvItem = Nothing
        Else
            Dim lvItem As New ListViewItem
            lvItem.Name = ky
            lvItem.Tag = ky
            If LoadedVR.SelectedVRID > 0 Then

                lvItem.Text = CN
                lvItem.SubItems.Add(VRN)

                lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatDt(r.invDate))
            Else
                lvItem.Text = LandaVio.GlobalProcs.FormatDt(r.invDate)

            End If

            lvItem.SubItems.Add(r.InvoiceNo)
            lvItem.SubItems.Add(r.salesDesc)
            lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatCurrPS(r.netAmt))
            lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatCurrPS(r.vatAmt))

            lvItem.SubItems.Add(LandaVio.GlobalProcs.FormatCurrPS(r.grossAmt))

            lv.Items.Add(lvItem)

        End If

    End Sub

    Private Sub AddRetBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddRetBtn.Click
        GenerateVatRet()
    End Sub

    ''' <summary>
    ''' Starts a fresh VATReturn. When a registration is selected, the return is linked to it, with
    ''' the ID stored as text. Only if the first dialog reports Updated is the same Ret object
    ''' handed to the vatRet form; both lists are reloaded after that form closes. Exceptions are
    ''' shown in a message box.
    ''' </summary>
    Public Sub GenerateVatRet()

        Try
            Dim F As newvatRet = New newvatRet()
            F.Ret = New LandaVio.VATReturn()
            F.Ret.InitNew()
            If LoadedVR.SelectedVRID > 0 Then F.Ret.vatRegistrationID = CStr(LoadedVR.SelectedVRID)

            F.LoadData()
            F.ShowDialog()
            If F.Updated = True Then

                Dim F2 As vatRet = New vatRet()
                F2.Ret = F.Ret
                F2.LoadData()
                F2.ShowDialog()
                Me.PopLV()

            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

End Class
