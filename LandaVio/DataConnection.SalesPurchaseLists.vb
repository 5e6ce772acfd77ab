' Fills WinForms ListViews and report lists from sales, purchase and submission records,
' decrypting the encrypted description, amount and id columns with a new Encryptor on each call.
' Every method follows the same path: a query helper returns an OleDbDataReader, the method walks
' it once, builds items or records locally, closes the reader and then hands the results over.
' When an error occurs the reader is closed and ShowErr reports it, so callers get an empty view,
' a partial result or Nothing rather than an exception. The flags decide which subitems are added,
' so the ListView's column headers must be set up to match the same flags.
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Windows.Forms
Imports VATProTypes
Imports LandaVioClass

Partial Public Class DataConnection

    ''' <summary>
    ''' Lists sales rows with columns, in order: CompanyName and formatted VRN (only when IncVRDet),
    ''' first date, second date, invoice number, txnCode (only when UseTxnCode), description, then
    ''' net, VAT and gross. The description is decrypted here and matched against InvDesc on the
    ''' client side.
    ''' </summary>
    Public Sub PopulateSalesLv(lv As ListView, vrID As Long, InvFrom As String, InvTo As String, _
                               Unsub As Boolean, ExcInAct As Boolean, InvDesc As String, _
                               InvNo As String, IncVRDet As Boolean, InvDtFirst As Boolean, _
                               ExcAllocated As Boolean, UseTxnCode As Boolean)
        Dim dr As OleDbDataReader = Nothing
        ' Cleared before the Try, so a failed query leaves an empty list rather than stale rows.
        lv.Items.Clear()

        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            ' Items are collected here and added with one AddRange after reading, instead of one
            ' Add per row.
            Dim lstLvItems As New List(Of ListViewItem)
            dr = SalesForList(Connection, vrID, InvFrom, InvTo, Unsub, ExcInAct, InvDesc, InvNo, ExcAllocated)

            While dr.Read
                Dim d = GetTextDec(enc, dr, "encsalesDesc")
                ' InStr returns a 1-based position, or 0 when the text is absent, and
                ' CompareMethod.Text ignores case: d "Office chairs" with InvDesc "CHAIR" gives 8,
                ' so the row is kept. An empty InvDesc keeps every row.
                If InvDesc = "" OrElse InStr(d, InvDesc, CompareMethod.Text) >= 1 Then
                    Dim sqlID = GetTextTest(dr, "salesID")
                    Dim itm As New ListViewItem
                    ' Both Name and Tag hold salesID as text, so an item can be found by key with
                    ' Items.Find or read from a selection.
                    itm.Name = sqlID
                    itm.Tag = sqlID
                    Dim invDt As String = ""
                    Dim payDt As String = ""
                    ' InvDtFirst only swaps which date fills the first date column; both dates are
                    ' always shown.
                    If InvDtFirst Then
                        invDt = GetTextFrmt(dr, "invDate", "d")
                        payDt = GetTextFrmt(dr, "PaytDate", "d")
                    Else
                        invDt = GetTextFrmt(dr, "PaytDate", "d")
                        payDt = GetTextFrmt(dr, "invDate", "d")
                    End If

                    ' With IncVRDet the first date becomes a subitem behind company and VRN.
                    ' Otherwise it is the item text, so every later column index moves down by
                    ' two.
                    If IncVRDet Then
                        itm.Text = GetTextTest(dr, "CompanyName")
                        itm.SubItems.Add(FormatVRN(GetTextTest(dr, "VRN")))
                        itm.SubItems.Add(invDt)
                    Else
                        itm.Text = invDt
                    End If
                    itm.SubItems.Add(payDt)
                    itm.SubItems.Add(GetTextTest(dr, "invoiceNo"))
                    ' The optional txnCode column shifts the description and amount columns by one
                    ' when present.
                    If UseTxnCode Then
                        itm.SubItems.Add(GetTextTest(dr, "txnCode"))
                    End If
                    itm.SubItems.Add(d)
                    ' Amounts are decrypted and formatted with a pound-sign format to two
                    ' decimals.
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encnetAmt", "£#,##0.00"))
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encvatAmt", "£#,##0.00"))
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encGrossAmt", "£#,##0.00"))
                    lstLvItems.Add(itm)
                End If
            End While
            ' The reader is closed before the items are added, so the connection is free again
            ' while the view updates.
            dr.Close()
            lv.Items.AddRange(lstLvItems.ToArray)

        Catch ex As Exception
            ' dr is still Nothing if SalesForList itself threw, hence the check.
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors PopulateSalesLv for purchases, keyed by purchaseID. It has separate recoverable and
    ''' non-recoverable VAT columns, so it has one more amount column than the sales list.
    ''' </summary>
    Public Sub PopulatePurchasesLv(lv As ListView, vrID As Long, InvFrom As String, InvTo As String, _
                                   Unsub As Boolean, ExcInAct As Boolean, InvDesc As String, _
                                   InvNo As String, IncVRDet As Boolean, InvDtFirst As Boolean, _
                                   ExcAllocated As Boolean, UseTxnCode As Boolean)
        Dim dr As OleDbDataReader = Nothing
        lv.Items.Clear()

        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim lstLvItems As New List(Of ListViewItem)
            dr = PurchaseForList(Connection, vrID, InvFrom, InvTo, Unsub, ExcInAct, InvDesc, InvNo, ExcAllocated)

            While dr.Read
                Dim d = GetTextDec(enc, dr, "encpurchaseDesc")
                If InvDesc = "" OrElse InStr(d, InvDesc, CompareMethod.Text) >= 1 Then
                    Dim sqlID = GetTextTest(dr, "purchaseID")
                    Dim itm As New ListViewItem
                    itm.Name = sqlID
                    itm.Tag = sqlID
                    Dim isClW = GetBoolean(dr, "cashAcc")
                    If isClW Then
                        Dim ddtPayt As Integer = dr.GetOrdinal("PaytDate")
                        Dim isDBNull As Boolean = dr.IsDBNull(ddtPayt)
                    End If
                    Dim invDt As String = ""
                    Dim payDt As String = ""
                    If InvDtFirst Then
                        invDt = GetTextFrmt(dr, "invDate", "d")
                        payDt = GetTextFrmt(dr, "PaytDate", "d")
                    Else
                        invDt = GetTextFrmt(dr, "PaytDate", "d")
                        payDt = GetTextFrmt(dr, "invDate", "d")
                    End If

                    If IncVRDet Then
                        itm.Text = GetTextTest(dr, "CompanyName")
                        itm.SubItems.Add(FormatVRN(GetTextTest(dr, "VRN")))
                        itm.SubItems.Add(invDt)
                    Else
                        itm.Text = invDt
                    End If
                    itm.SubItems.Add(payDt)
                    itm.SubItems.Add(GetTextTest(dr, "invoiceNo"))
                    If UseTxnCode Then
                        itm.SubItems.Add(GetTextTest(dr, "txnCode"))
                    End If
                    itm.SubItems.Add(d)
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encnetAmt", "£#,##0.00"))
                    ' Recoverable VAT comes before non-recoverable VAT, and gross is always the
                    ' last column.
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encRecVAT", "£#,##0.00"))
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encNonRecVAT", "£#,##0.00"))
                    itm.SubItems.Add(GetTextCurrFrmtDec(enc, dr, "encGrossAmt", "£#,##0.00"))
                    lstLvItems.Add(itm)
                End If
            End While
            dr.Close()
            lv.Items.AddRange(lstLvItems.ToArray)

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Lists the sales attached to one VAT return and returns the column sums through the ByRef
    ''' totals. The decrypted amounts are passed to FrmtPencAsPnd for display and summed as whole
    ''' numbers with cLongS. Columns are invoice number, invoice date, payment date, optional
    ''' TxnCode, description, net, VAT and gross.
    ''' </summary>
    Public Sub PopulateSalesForVRLv(lv As ListView, vrID As Long, ByRef TotNet As Long, _
                                    ByRef TotVat As Long, ByRef TotGross As Long, IncTxnCode As Boolean)
        Dim dr As OleDbDataReader = Nothing
        lv.Items.Clear()
        ' Totals are reset before the Try, so they are zero if the query fails. If it fails midway
        ' they hold the sum of the rows read so far.
        TotNet = 0 : TotVat = 0 : TotGross = 0

        Try
            Dim IsForWarr = IsVatRetForCashAcc(m_con, vrID)
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim lstLvItems As New List(Of ListViewItem)
            ' An empty order string leaves row ordering to SalesForVRList.
            dr = SalesForVRList(Connection, vrID, "")

            While dr.Read
                Dim sqlID = GetTextTest(dr, "salesID")
                Dim itm As New ListViewItem
                itm.Name = sqlID
                itm.Tag = sqlID
                itm.Text = GetTextTest(dr, "InvoiceNo")
                itm.SubItems.Add(GetTextFrmt(dr, "invDate", "d"))
                itm.SubItems.Add(GetTextFrmt(dr, "PaytDate", "d"))
                If IncTxnCode Then itm.SubItems.Add(GetText(dr, "TxnCode"))
                itm.SubItems.Add(GetTextDec(enc, dr, "encsalesDesc"))
                Dim Net = GetTextDec(enc, dr, "encnetAmt")
                Dim Vat = GetTextDec(enc, dr, "encvatAmt")
                Dim CV = GetTextDec(enc, dr, "encGrossAmt")
                itm.SubItems.Add(FrmtPencAsPnd(Net))
                itm.SubItems.Add(FrmtPencAsPnd(Vat))
                itm.SubItems.Add(FrmtPencAsPnd(CV))
                ' Sums use the raw decrypted values, not the formatted text: net values "12345"
                ' and "500" give TotNet 12845.
                TotNet += cLongS(Net)
                TotVat += cLongS(Vat)
                TotGross += cLongS(CV)
                lstLvItems.Add(itm)
            End While
            dr.Close()
            lv.Items.AddRange(lstLvItems.ToArray)

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Purchases counterpart of PopulateSalesForVRLv. It adds a fourth total, totNRVat, and a
    ''' non-recoverable VAT column before gross.
    ''' </summary>
    Public Sub PopulatePurchasesForVRLv(lv As ListView, vrID As Long, ByRef TotNet As Long, _
                                        ByRef TotVat As Long, ByRef TotGross As Long, _
                                        ByRef totNRVat As Long, IncTxnCode As Boolean)
        Dim dr As OleDbDataReader = Nothing
        lv.Items.Clear()
        TotNet = 0 : TotVat = 0 : TotGross = 0 : totNRVat = 0

        Try
            Dim IsForWarr = IsVatRetForCashAcc(m_con, vrID)
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim lstLvItems As New List(Of ListViewItem)
            dr = PurchaseForVRList(Connection, vrID, "")
            TotNet = 0 : TotVat = 0 : TotGross = 0

            While dr.Read
                Dim sqlID = GetTextTest(dr, "purchaseID")
                Dim itm As New ListViewItem
                itm.Name = sqlID
                itm.Tag = sqlID
                itm.Text = GetTextTest(dr, "InvoiceNo")
                itm.SubItems.Add(GetTextFrmt(dr, "invDate", "d"))
                itm.SubItems.Add(GetTextFrmt(dr, "PaytDate", "d"))
                If IncTxnCode Then itm.SubItems.Add(GetText(dr, "TxnCode"))
                itm.SubItems.Add(GetTextDec(enc, dr, "encpurchaseDesc"))
                Dim Net = GetTextDec(enc, dr, "encnetAmt")
                Dim RVat = GetTextDec(enc, dr, "encRecVAT")
                Dim NRVat = GetTextDec(enc, dr, "encNonRecVAT")
                Dim CV = GetTextDec(enc, dr, "encGrossAmt")
                itm.SubItems.Add(FrmtPencAsPnd(Net))
                itm.SubItems.Add(FrmtPencAsPnd(RVat))
                itm.SubItems.Add(FrmtPencAsPnd(NRVat))
                itm.SubItems.Add(FrmtPencAsPnd(CV))
                TotNet += cLongS(Net)
                ' TotVat collects recoverable VAT only. Non-recoverable VAT is kept apart in
                ' totNRVat and is not added to TotVat.
                TotVat += cLongS(RVat)
                TotGross += cLongS(CV)
                totNRVat += cLongS(NRVat)
                lstLvItems.Add(itm)
            End While
            dr.Close()
            lv.Items.AddRange(lstLvItems.ToArray)

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Builds SalesRpt records for export from the same query as the VR list, newest first by
    ''' invoice date or, with OrderByPaidDate, by payment date. The result list is created first, so
    ''' after an error the caller still gets the rows read before the failure.
    ''' </summary>
    Public Function GetSalesRSForExport(vrID As Long, OrderByPaidDate As Boolean) As List(Of SalesRpt)
        GetSalesRSForExport = New List(Of SalesRpt)
        Dim dr As OleDbDataReader = Nothing

        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            ' The clause is passed as text into the query, and its S. prefix qualifies the columns
            ' by the alias that query uses.
            Dim ord As String = "S.invDate DESC"
            If OrderByPaidDate Then ord = "S.PaytDate DESC"
            dr = SalesForVRList(Connection, vrID, ord)

            While dr.Read
                Dim ss As New SalesRpt
                ss.InvoiceNo = GetTextTest(dr, "InvoiceNo")
                ' Export dates use the fixed yyyy-MM-dd pattern, unlike the culture-dependent "d"
                ' short date used in the list views.
                ss.invDate = GetTextFrmt(dr, "invDate", "yyyy-MM-dd")
                ss.PaytDate = GetTextFrmt(dr, "PaytDate", "yyyy-MM-dd")
                ss.salesDesc = GetTextDec(enc, dr, "encsalesDesc")
                ss.TxnCode = GetText(dr, "TxnCode")
                ' Amounts are read as decrypted Decimals rather than formatted text, so the export
                ' keeps numeric values.
                ss.netAmt = GetDecimalDec(enc, dr, "encnetAmt")
                ss.vatAmt = GetDecimalDec(enc, dr, "encvatAmt")
                ss.GrossAmt = GetDecimalDec(enc, dr, "encGrossAmt")
                GetSalesRSForExport.Add(ss)
            End While
            dr.Close()

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Function

    ''' <summary>
    ''' Purchases counterpart of GetSalesRSForExport. It orders by the P.-prefixed dates and exports
    ''' recoverable and non-recoverable VAT separately.
    ''' </summary>
    Public Function GetPurchasesRSForExport(vrID As Long, OrderByPaidDate As Boolean) As List(Of PurchasesRpt)
        GetPurchasesRSForExport = New List(Of PurchasesRpt)
        Dim dr As OleDbDataReader = Nothing

        Try
            Dim IsForWarr = IsVatRetForCashAcc(m_con, vrID)
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim ord As String = "P.invDate DESC"
            If OrderByPaidDate Then ord = "P.PaytDate DESC"
            dr = PurchaseForVRList(Connection, vrID, ord)

            While dr.Read
                Dim ss As New PurchasesRpt
                ss.InvoiceNo = GetTextTest(dr, "InvoiceNo")
                ss.invDate = GetTextFrmt(dr, "invDate", "yyyy-MM-dd")
                ss.PaytDate = GetTextFrmt(dr, "PaytDate", "yyyy-MM-dd")
                ss.purchaseDesc = GetTextDec(enc, dr, "encpurchaseDesc")
                ss.TxnCode = GetText(dr, "TxnCode")
                ss.netAmt = GetDecimalDec(enc, dr, "encnetAmt")
                ss.RecVAT = GetDecimalDec(enc, dr, "encRecVAT")
                ss.NonRecVAT = GetDecimalDec(enc, dr, "encNonRecVAT")
                ss.GrossAmt = GetDecimalDec(enc, dr, "encGrossAmt")
                GetPurchasesRSForExport.Add(ss)
            End While
            dr.Close()

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Function

    ''' <summary>
    ''' Lists submission records returned by SubmissionRecs under the status, date range, sender,
    ''' record limit and test filters. Each row gets a status tooltip, and failed submissions are
    ''' coloured maroon.
    ''' </summary>
    Public Sub PopulateSubHistLv(lv As ListView, vrID As Long, Stat As StatFlag, _
                                 BeforeDate As String, AfterDate As String, _
                                 sndrID As Long, LmtRec As Boolean, lmtNum As Long, _
                                 ExcTest As Boolean, SetToolTip As Boolean, SetExcToRed As Boolean)
        Dim dr As OleDbDataReader = Nothing
        lv.Items.Clear()

        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim lstLvItems As New List(Of ListViewItem)
            dr = SubmissionRecs(Connection, vrID, Stat, BeforeDate, AfterDate, sndrID, LmtRec, lmtNum, ExcTest)
            While dr.Read
                Dim tt As String = "Submission Successful"
                ' IsSucc holds the inverse of the IsSuccess column, so it is True for a failed
                ' submission. In that case the tooltip shows ErrorMsg and the row is coloured at
                ' the end.
                Dim IsSucc = Not GetBoolean(dr, "IsSuccess") : If IsSucc Then tt = GetText(dr, "ErrorMsg")
                Dim subID = GetTextTest(dr, "subID")
                Dim vrID1 = GetTextTest(dr, "vatRetID")
                Dim itm As New ListViewItem
                itm.ToolTipText = tt
                itm.Name = subID
                ' Name keys the item by submission id, while Tag carries the VAT return id, which
                ' is empty when the submission has no linked return.
                itm.Tag = vrID1
                ' A positive vrID lists one return's submissions, so the VRN and company columns
                ' are left out and the timestamp becomes the item text.
                If vrID > 0 Then
                    itm.Text = GetTextFrmtG(dr, "subTimeStamp")
                Else
                    itm.Text = GetTextTest(dr, "VRN")
                    itm.SubItems.Add(GetTextTest(dr, "CompanyName"))
                    itm.SubItems.Add(GetTextFrmtG(dr, "subTimeStamp"))
                End If
                ' An empty vatRetID shows "Removed" with a blank due date, and the amount columns
                ' below are left blank too.
                If vrID1 = "" Then
                    itm.SubItems.Add("Removed")
                    itm.SubItems.Add("")
                Else
                    itm.SubItems.Add(GetTextFrmt(dr, "PeriodEndDate", "d"))
                    itm.SubItems.Add(GetTextFrmt(dr, "returnDueDate", "d"))
                End If
                ' Decrypted values go through cLongS and then to Decimal for the comparison below.
                Dim Net = CDec(cLongS(GetTextDec(enc, dr, "encVATNet")))
                Dim Total = CDec(cLongS(GetTextDec(enc, dr, "encVATTotal")))
                Dim act = CDec(cLongS(GetTextDec(enc, dr, "encVATPurchases")))
                Dim actAct = cLongS(GetTextDec(enc, dr, "encActVATPurchases"))
                ' A non-zero actual purchases figure replaces the purchases value in the
                ' comparison; zero leaves the original value in use.
                If actAct <> 0 Then act = CDec(actAct)
                If vrID1 = "" Then
                    itm.SubItems.Add("")
                    itm.SubItems.Add("")
                ElseIf Total > act Then
                    itm.SubItems.Add(FrmtPencAsPnd(CStr(Net)))
                    itm.SubItems.Add("")
                Else
                    itm.SubItems.Add("")
                    itm.SubItems.Add(FrmtPencAsPnd(CStr(Net)))
                End If
                If IsSucc Then SetlviCol(itm, Color.Maroon)
                lstLvItems.Add(itm)
            End While
            dr.Close()
            lv.Items.AddRange(lstLvItems.ToArray)

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one submission into a SubRec. A subID of zero or less, or no matching row, gives a
    ''' record set up by InitNew. An error gives Nothing, so callers must handle both cases.
    ''' </summary>
    Public Function GetSubmission(subID As Long) As SubRec   'to populate subrec for a submission
        Dim dr As OleDbDataReader = Nothing
        Dim subRs As New SubRec

        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If subID > 0 Then
                dr = SubRec(m_con, subID)

                If dr.Read Then
                    subRs.subID = subID
                    Dim t As String = GetTextDec(enc, dr, "")
                    subRs.subID = CLng(GetTextTest(dr, "subID"))
                    subRs.vatRetID = GetTextTest(dr, "vatRetID")
                    subRs.VRN = GetTextTest(dr, "VRN")
                    subRs.vatRegID = GetTextTest(dr, "vatRegID")
                    subRs.sndrID = GetTextTest(dr, "sndrID")
                    subRs.SenderName = GetTextTest(dr, "SenderName")
                    ' The correlation and receipt ids are stored encrypted and are decrypted here.
                    ' The other text fields are read as stored.
                    subRs.CorrID = GetTextDec(enc, dr, "EncCorrID")
                    subRs.RecID = GetTextDec(enc, dr, "EncRecID")
                    subRs.TimeStamp = GetTextTest(dr, "subTimeStamp")
                    subRs.Signature = GetTextTest(dr, "subSignature")
                    subRs.ErrorMsg = GetTextTest(dr, "ErrorMsg")
                    subRs.IsSuccess = GetTextBoolean(dr, "IsSuccess")
                    subRs.IsTest = GetTextBoolean(dr, "IsTest")
                    ' Scheme flags are read as Booleans and kept as the strings "True" or "False"
                    ' by CStr, while IsSuccess and IsTest go through GetTextBoolean.
                    subRs.flatRate = CStr(GetBoolean(dr, "flatRate"))
                    subRs.cashAcc = CStr(GetBoolean(dr, "cashAcc"))
                    subRs.retailSchm = CStr(GetBoolean(dr, "retailSchm"))
                    subRs.marginSchm = CStr(GetBoolean(dr, "marginSchm"))
                    subRs.partialExmpt = CStr(GetBoolean(dr, "partialExmpt"))
                    subRs.goldSpecAccShm = CStr(GetBoolean(dr, "goldSpecAccShm"))
                    subRs.RecFile = GetText(dr, "RecFile")
                    ' SetOrigs runs only after every field is filled, so whatever it records
                    ' reflects the loaded row.
                    subRs.SetOrigs()
                Else : subRs.InitNew()
                End If
                ' The reader is opened only inside this branch, so it is closed here and not on
                ' the InitNew path.
                dr.Close()
            Else : subRs.InitNew()
            End If

            Return subRs

        Catch ex As Exception
            If dr IsNot Nothing Then dr.Close()
            ShowErr(ex)
            ' An error returns Nothing rather than an InitNew record.
            Return Nothing
        End Try
    End Function

End Class
