' Builds and runs the OleDb SQL queries behind the application's list screens and fills Windows
' Forms list controls from the results. Each list property starts from a base SELECT, collects
' optional filter conditions into a separate string through AddToWhere, appends that string and an
' ORDER BY, then adds parameter values in the same order as their ? placeholders, because OleDb
' binds parameters by position, not by name. The reader-returning properties and GetReader hand
' back an open OleDbDataReader that the caller must read and close, while the count properties,
' GetValue and the Populate routines close their own readers. GetValue, RunQuery and GetReader are
' general helpers that bind an object array to placeholders in array order, and IDENTITY reads the
' last autonumber generated on a connection.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports VATProTypes

Partial Public Class DataConnection

#Region "Functions"

    ''' <summary>
    ''' Lists VAT returns joined to their registration, sorted by company and then by newest period.
    ''' Empty or unparseable date strings leave their filter out, so passing "" for every date and
    ''' False for every flag returns all returns of all registrations.
    ''' </summary>
    Private ReadOnly Property VATRetsForList(DB As OleDbConnection,
                                             vrID As Long,
                                             DueFrom As String,
                                             dueTo As String,
                                             Unsub As Boolean,
                                             SubToday As Boolean,
                                             DueCurrentMonth As Boolean,
                                             SubFrom As String,
                                             SubTo As String,
                                             ExcInAct As Boolean) As OleDbDataReader
        Get
            ' Collects the filter conditions; it is appended to the query only when at least one
            ' condition was added.
            Dim InvW = ""
            Dim Qry = "SELECT RT.vatRetID, RG.CompanyName, RG.VRN, RT.periodEndDate, RT.returnDueDate, RT.encVATNet, RT.encVATTotal, RT.encVATPurchases, RT.encActVATPurchases " &
                  "FROM VATReturns RT INNER JOIN VatRegs RG " &
                  "ON RT.vatRegistrationID=RG.vrID"
            If vrID > 0 Then AddToWhere(InvW, "RT.vatRegistrationID=?")
            Dim dDT As Date
            ' Each date is parsed here to decide on the condition and parsed again below to add
            ' its parameter; both tests must stay identical or the placeholder count and parameter
            ' count no longer match.
            If Date.TryParse(DueFrom, dDT) Then AddToWhere(InvW, "RT.returnDueDate >= ?")
            If Date.TryParse(dueTo, dDT) Then AddToWhere(InvW, "RT.returnDueDate <= ?")
            If Date.TryParse(SubFrom, dDT) Then AddToWhere(InvW, "RT.submittedDate >= ?")
            If Date.TryParse(SubTo, dDT) Then AddToWhere(InvW, "RT.submittedDate <= ?")
            If Unsub Then AddToWhere(InvW, "(RT.IsSubmitted=False OR RT.IsSubmitted IS NULL)")
            If SubToday Then AddToWhere(InvW, "RT.IsSubmitted = True")
            ' This placeholder comes after the submitted-date range ones, so its parameter is
            ' added last, after SubTo's.
            If SubToday Then AddToWhere(InvW, "RT.submittedDate = ?")
            ' Month and year come from the local clock and are written into the SQL as literal
            ' numbers, so no parameter is added for them below.
            If DueCurrentMonth Then AddToWhere(InvW, "MONTH(RT.returnDueDate) = " & Now.Month)
            If DueCurrentMonth Then AddToWhere(InvW, "YEAR(RT.returnDueDate) = " & Now.Year)
            ' The inactive filter applies only when no single registration is requested, so a
            ' chosen registration's returns are listed even if it is inactive.
            If ExcInAct And vrID <= 0 Then AddToWhere(InvW, "(RG.InActive=False OR RG.InActive IS NULL)")
            If Not InvW = "" Then Qry &= InvW
            Qry &= " ORDER BY RG.CompanyName ASC, RT.periodEndDate DESC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            ' Parameters are added in the same order as the placeholders above: registration, due
            ' from, due to, submitted from, submitted to, submitted today.
            If vrID > 0 Then cmd.Parameters.AddWithValue("[vrID]", vrID)
            If Date.TryParse(DueFrom, dDT) Then cmd.Parameters.AddWithValue("[DueFrom]", FormatXD(dDT))
            If Date.TryParse(dueTo, dDT) Then cmd.Parameters.AddWithValue("[dueTo]", FormatXD(dDT))
            If Date.TryParse(SubFrom, dDT) Then cmd.Parameters.AddWithValue("[SubFrom]", FormatXD(dDT))
            If Date.TryParse(SubTo, dDT) Then cmd.Parameters.AddWithValue("[SubTo]", FormatXD(dDT))
            If SubToday Then cmd.Parameters.AddWithValue("[subDt]", FormatXD(Now.Date))
            Return cmd.ExecuteReader
        End Get
    End Property

    ''' <summary>
    ''' Lists sales lines with their registration details, sorted by company and then by newest
    ''' invoice date.
    ''' </summary>
    Private ReadOnly Property SalesForList(DB As OleDbConnection,
                                           vrID As Long,
                                           DueFrom As String,
                                           dueTo As String,
                                           Unsub As Boolean,
                                           ExcInAct As Boolean,
                                           InvDesc As String,
                                           InvNo As String,
                                           ExcAllocated As Boolean) As OleDbDataReader
        Get
            Dim InvW = ""
            ' The LEFT JOIN to VatReturns keeps sales not yet allocated to a return; for those
            ' rows every RT column is NULL, which the Unsub condition relies on.
            Dim Qry = "SELECT S.salesID, RG.CompanyName, RG.VRN, RG.cashAcc, S.invDate, S.PaytDate, S.encSalesDesc, S.encnetAmt, S.encvatAmt, S.encgrossAmt, S.invoiceNo, S.TxnCode " &
                "FROM (Sales S LEFT JOIN VatReturns RT ON S.vatRetID=RT.vatRetID) INNER JOIN VatRegs RG ON S.vatRegID=RG.vrID"
            If vrID > 0 Then AddToWhere(InvW, "S.vatRegID=?")
            Dim dDT As Date
            If Date.TryParse(DueFrom, dDT) Then AddToWhere(InvW, "S.invDate >= ?")
            If Date.TryParse(dueTo, dDT) Then AddToWhere(InvW, "S.invDate <= ?")
            ' ExcAllocated takes precedence: when it is True the Unsub flag is ignored and only
            ' sales with no return (NULL or 0) are kept.
            If ExcAllocated Then
                AddToWhere(InvW, "(S.vatRetID IS NULL OR S.vatRetID=0)")
            Else
                If Unsub Then
                    AddToWhere(InvW, "(S.vatRetID IS NULL OR RT.IsSubmitted=False OR RT.IsSubmitted IS NULL)")
                End If
            End If
            If InvNo <> "" Then AddToWhere(InvW, "S.InvoiceNo = ?")
            If ExcInAct And vrID <= 0 Then AddToWhere(InvW, "(RG.InActive=False OR RG.InActive IS NULL)")
            If Not InvW = "" Then Qry &= InvW
            Qry &= " ORDER BY RG.CompanyName ASC, S.invDate DESC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            ' Order must follow the placeholders: registration, invoice date from, invoice date
            ' to, invoice number.
            If vrID > 0 Then cmd.Parameters.AddWithValue("[vrID]", vrID)
            If Date.TryParse(DueFrom, dDT) Then cmd.Parameters.AddWithValue("[invFrom]", FormatXD(dDT))
            If Date.TryParse(dueTo, dDT) Then cmd.Parameters.AddWithValue("[invTo]", FormatXD(dDT))
            If InvNo <> "" Then cmd.Parameters.AddWithValue("[InvNo]", InvNo)
            Return cmd.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Same query shape and filter rules as SalesForList, run against Purchases and also returning
    ''' the non-recoverable VAT column.
    ''' </summary>
    Private ReadOnly Property PurchaseForList(DB As OleDbConnection,
                                           vrID As Long,
                                           DueFrom As String,
                                           dueTo As String,
                                           Unsub As Boolean,
                                           ExcInAct As Boolean,
                                           InvDesc As String,
                                           InvNo As String,
                                           ExcAllocated As Boolean) As OleDbDataReader
        Get
            Dim InvW = ""
            Dim Qry = "SELECT P.purchaseID, RG.CompanyName, RG.VRN, RG.cashAcc, P.invDate, P.PaytDate, P.encpurchaseDesc, P.encnetAmt, P.encRecVAT, P.encgrossAmt, P.invoiceNo, P.TxnCode, P.encNonRecVAT " &
                "FROM (Purchases P LEFT JOIN VatReturns RT ON P.vatRetID=RT.vatRetID) INNER JOIN VatRegs RG ON P.vatRegID=RG.vrID"
            If vrID > 0 Then AddToWhere(InvW, "P.vatRegID=?")
            Dim dDT As Date
            If Date.TryParse(DueFrom, dDT) Then AddToWhere(InvW, "P.invDate >= ?")
            If Date.TryParse(dueTo, dDT) Then AddToWhere(InvW, "P.invDate <= ?")
            ' As for sales, ExcAllocated overrides Unsub.
            If ExcAllocated Then
                AddToWhere(InvW, "(P.vatRetID IS NULL OR P.vatRetID=0)")
            Else
                If Unsub Then
                    AddToWhere(InvW, "(P.vatRetID IS NULL OR RT.IsSubmitted=False OR RT.IsSubmitted IS NULL)")
                End If
            End If
            If InvNo <> "" Then AddToWhere(InvW, "P.InvoiceNo = ?")
            If ExcInAct And vrID <= 0 Then AddToWhere(InvW, "(RG.InActive=False OR RG.InActive IS NULL)")
            If Not InvW = "" Then Qry &= InvW
            Qry &= " ORDER BY RG.CompanyName ASC, P.invDate DESC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            If vrID > 0 Then cmd.Parameters.AddWithValue("[vrID]", vrID)
            If Date.TryParse(DueFrom, dDT) Then cmd.Parameters.AddWithValue("[invFrom]", FormatXD(dDT))
            If Date.TryParse(dueTo, dDT) Then cmd.Parameters.AddWithValue("[invTo]", FormatXD(dDT))
            If InvNo <> "" Then cmd.Parameters.AddWithValue("[InvNo]", InvNo)
            Return cmd.ExecuteReader
        End Get
    End Property

    ''' <summary>
    ''' Lists submission records with their registration and return details, newest submission
    ''' first, optionally limited to a number of rows.
    ''' </summary>
    Private ReadOnly Property SubmissionRecs(DB As OleDbConnection, vrID As Long, Stat As StatFlag, BeforeDate As String, AfterDate As String, sndrID As Long, LmtRec As Boolean, lmtNum As Long, ExcTest As Boolean) As OleDbDataReader
        Get
            Dim InvW = ""
            Dim LStr = ""
            ' With LmtRec True and lmtNum 50 the query starts "SELECT TOP 50 RT.vatRetID, ..."; a
            ' zero or negative lmtNum leaves the row count unlimited.
            If LmtRec AndAlso lmtNum > 0 Then LStr = " TOP " & lmtNum
            ' Both joins are LEFT JOINs, so a submission whose registration or return row is
            ' missing is still listed, with those columns NULL.
            Dim Qry = "SELECT" & LStr & " RT.vatRetID, SB.subID, SB.VRN, RG.CompanyName, SB.subTimeStamp, RT.PeriodEndDate, RT.returnDueDate, " &
                "RT.encVATNet, RT.encVATTotal, RT.encVATPurchases, RT.PaymentIndicator, RT.formBundleNumber, RT.chargeRefNumber, RT.PeriodKey, " &
                "RT.Status, SB.IsSuccess, SB.ErrorMsg, RT.encActVATPurchases " &
                 "FROM (submission AS SB LEFT JOIN VatRegs AS RG ON SB.vatRegID = RG.vrID) LEFT JOIN VATReturns AS RT ON SB.vatRetID = RT.vatRetID"
            If vrID > 0 Then AddToWhere(InvW, "SB.vatRegID=?")
            If ExcTest Then AddToWhere(InvW, "(SB.IsTest=False OR SB.IsTest IS NULL)")
            If sndrID > 0 Then AddToWhere(InvW, "SB.sndrID=?")
            ' StatFlag.All adds no condition, so both successful and failed submissions are
            ' returned.
            Select Case Stat
                Case StatFlag.Failed
                    AddToWhere(InvW, "(SB.IsSuccess=False OR SB.IsSuccess IS NULL)")
                Case StatFlag.Success
                    AddToWhere(InvW, "(SB.IsSuccess=True)")
                Case StatFlag.All
            End Select
            Dim dDT As Date
            If Date.TryParse(AfterDate, dDT) Then AddToWhere(InvW, "SB.subTimeStamp >= ?")
            If Date.TryParse(BeforeDate, dDT) Then AddToWhere(InvW, "SB.subTimeStamp < ?")
            If Not InvW = "" Then Qry &= InvW
            Qry &= " ORDER BY SB.subTimeStamp DESC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            If vrID > 0 Then cmd.Parameters.AddWithValue("[vrID]", vrID)
            If sndrID > 0 Then cmd.Parameters.AddWithValue("[sndrID]", sndrID)
            If Date.TryParse(AfterDate, dDT) Then cmd.Parameters.AddWithValue("[AfterDate]", FormatXD(dDT))
            ' One day is added and compared with strict less-than, so a BeforeDate of day D keeps
            ' submissions stamped at any time during D and drops those from D+1 onward.
            If Date.TryParse(BeforeDate, dDT) Then cmd.Parameters.AddWithValue("[BeforeDate]", FormatXD(dDT.AddDays(1)))
            Return cmd.ExecuteReader
        End Get
    End Property

    ''' <summary>
    ''' Counts the sales created by import impID that are already allocated to a VAT return. Any
    ''' error is swallowed and gives 0.
    ''' </summary>
    Private ReadOnly Property NoImportedAlloceSale(DB As OleDbConnection, impID As Long) As Long
        Get
            Dim retVal As Long = 0
            Dim rs As OleDbDataReader = Nothing
            Try
                Dim cmd As New OleDbCommand("SELECT COUNT(*) As NoRec FROM Sales S WHERE (NOT S.vatRetID IS NULL) AND S.vatRetID>0 AND S.ImportID=?;", DB)
                cmd.Parameters.AddWithValue("[impID]", impID)
                rs = cmd.ExecuteReader
                If rs.Read Then
                    ' Concatenating with "" turns the field into a string even when it is DBNull
                    ' before conversion.
                    retVal = cLongS("" & rs("NoRec"))
                End If
                rs.Close()
            Catch ex As Exception
                If rs IsNot Nothing Then rs.Close()
            End Try
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Purchases counterpart of NoImportedAlloceSale; errors likewise give 0.
    ''' </summary>
    Private ReadOnly Property NoImportedAllocePurchases(DB As OleDbConnection, impID As Long) As Long
        Get
            Dim retVal As Long = 0
            Dim rs As OleDbDataReader = Nothing
            Try
                Dim cmd As New OleDbCommand("SELECT COUNT(*) As NoRec FROM Purchases P WHERE (NOT P.vatRetID IS NULL) AND P.vatRetID>0 AND P.ImportID=?;", DB)
                cmd.Parameters.AddWithValue("[impID]", impID)
                rs = cmd.ExecuteReader
                If rs.Read Then
                    retVal = cLongS("" & rs("NoRec"))
                End If
                rs.Close()
            Catch ex As Exception
                If rs IsNot Nothing Then rs.Close()
            End Try
            Return retVal
        End Get
    End Property


    ''' <summary>
    ''' Counts submitted returns from import impID that have a submission row. The inner join counts
    ''' one row per matching submission, so a return submitted twice counts as 2.
    ''' </summary>
    Private ReadOnly Property NoImportedSubmittedVRs(DB As OleDbConnection, impID As Long) As Long
        Get
            Dim retVal As Long = 0
            Dim rs As OleDbDataReader = Nothing
            Try
                Dim cmd As New OleDbCommand("SELECT COUNT(*) As NoRec FROM VATReturns R INNER JOIN submission S ON S.vatRetID = R.vatRetID WHERE R.IsSubmitted=True AND R.ImportID=?;", DB)
                cmd.Parameters.AddWithValue("[impID]", impID)
                rs = cmd.ExecuteReader
                If rs.Read Then
                    retVal = cLongS("" & rs("NoRec"))
                End If
                rs.Close()
            Catch ex As Exception
                If rs IsNot Nothing Then rs.Close()
            End Try
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Lists the sales allocated to one VAT return; the vrID value is compared with S.vatRetID.
    ''' </summary>
    Private ReadOnly Property SalesForVRList(DB As OleDbConnection, vrID As Long, OrderByClause As String) As OleDbDataReader
        Get
            Dim ord As String = "S.invDate DESC"
            ' The caller's sort is used only if it consists of letters, digits, underscores, dots,
            ' square brackets, commas and spaces; "S.InvoiceNo ASC, S.invDate DESC" passes, while
            ' text with a quote, semicolon or parenthesis falls back to the default newest-invoice
            ' order.
            If OrderByClause <> "" AndAlso Regex.IsMatch(OrderByClause, "^[\w\.\[\], ]+$") Then ord = OrderByClause
            Dim Qry = "SELECT S.salesID, S.InvoiceNo, S.invDate, S.PaytDate, S.encSalesDesc, S.encnetAmt, S.encvatAmt, S.encgrossAmt, S.TxnCode " &
                "FROM Sales S WHERE S.vatRetID=? ORDER BY " & ord & ";"
            Dim cmd As New OleDbCommand(Qry, DB)
            cmd.Parameters.AddWithValue("[vrID]", vrID)
            Return cmd.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Lists every import, most recent first.
    ''' </summary>
    Private ReadOnly Property ImportsforList(DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Qry = "SELECT I.impID, I.ImpFileName, I.impDate, I.ImpType " &
                "FROM Import I ORDER BY I.ImpDate DESC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            Return cmd.ExecuteReader
        End Get
    End Property
    ''' <summary>
    ''' Lists transaction codes whose tcPorS equals typ, in ID order.
    ''' </summary>
    Private ReadOnly Property TxnCodesforList(DB As OleDbConnection, typ As String) As OleDbDataReader
        Get
            Dim Qry = "SELECT T.tcID, T.tcRef, T.tcDesc, T.tcAltRef, T.tcPorS, T.tcNotes, T.tcVATRetEntry  " &
                "FROM TxnCodes T WHERE T.tcPorS=? ORDER BY T.tcID ASC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            cmd.Parameters.AddWithValue("[Typ]", typ)
            Return cmd.ExecuteReader
        End Get
    End Property

    ''' <summary>
    ''' Lists every ProcFuncs row, sorted by description.
    ''' </summary>
    Private ReadOnly Property ProcFuncList(DB As OleDbConnection) As OleDbDataReader
        Get
            Dim Qry = "SELECT PF.pfID, PF.pfRef, PF.pfDesc, PF.pfEnabled FROM ProcFuncs PF ORDER BY PF.pfDesc ASC;"
            Dim cmd As New OleDbCommand(Qry, DB)
            Return cmd.ExecuteReader
        End Get
    End Property

    ''' <summary>
    ''' Purchases counterpart of SalesForVRList, with the same rule for the caller's sort text.
    ''' </summary>
    Private ReadOnly Property PurchaseForVRList(DB As OleDbConnection, vrID As Long, OrderByClause As String) As OleDbDataReader
        Get
            Dim ord As String = "P.invDate DESC"
            If OrderByClause <> "" AndAlso Regex.IsMatch(OrderByClause, "^[\w\.\[\], ]+$") Then ord = OrderByClause
            Dim Qry = "SELECT P.purchaseID, P.InvoiceNo, P.invDate, P.PaytDate, P.encpurchaseDesc, P.encnetAmt, P.encNonRecVAT, P.encRecVAT, P.encgrossAmt, P.txnCode " &
                "FROM Purchases P WHERE P.vatRetID=? ORDER BY " & ord & ";"
            Dim cmd As New OleDbCommand(Qry, DB)
            cmd.Parameters.AddWithValue("[vrID]", vrID)
            Return cmd.ExecuteReader
        End Get
    End Property

    ''' <summary>
    ''' Runs Qry and returns field N of the first row as text, or "" when no row comes back. The
    ''' reader is closed on both paths and any error is rethrown to the caller.
    ''' </summary>
    Private Function GetValue(DB As OleDbConnection, Qry As String, P() As Object, N As String) As String
        Dim retStr = ""
        Dim Rst As OleDbDataReader = Nothing
        Try
            Dim cmd As New OleDbCommand(Qry, DB)
            If P IsNot Nothing Then
                For i = 0 To UBound(P)
                    ' The names P1, P2, ... are only labels; values bind to the ? placeholders in
                    ' array order. A Nothing array adds no parameters.
                    cmd.Parameters.AddWithValue("[P" & i + 1 & "]", P(i))
                Next
            End If
            Rst = cmd.ExecuteReader
            If Rst.Read Then
                retStr = GetText(Rst, N)
            End If
            Rst.Close()
        Catch ex As Exception
            If Rst IsNot Nothing Then Rst.Close()
            Throw ex
        End Try
        Return retStr
    End Function
    ''' <summary>
    ''' Runs an insert, update or delete with the values bound to placeholders in argument order, so
    ''' callers can pass them inline.
    ''' </summary>
    Private Sub RunQuery(DB As OleDbConnection, Qry As String, ParamArray P() As Object)
        Try
            Dim cmd As New OleDbCommand(Qry, DB)
            If P IsNot Nothing Then
                For i = 0 To UBound(P)
                    cmd.Parameters.AddWithValue("[P" & i + 1 & "]", P(i))
                Next
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' This overload attaches the command to Tran; OleDb requires that when the connection has a
    ''' pending local transaction.
    ''' </summary>
    Private Sub RunQuery(DB As OleDbConnection, Qry As String, P() As Object, Tran As OleDbTransaction)
        Try
            Dim cmd As New OleDbCommand(Qry, DB, Tran)
            If P IsNot Nothing Then
                For i = 0 To UBound(P)
                    cmd.Parameters.AddWithValue("[P" & i + 1 & "]", P(i))
                Next
            End If
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Returns an open reader over Qry with values bound in array order; the caller owns the reader
    ''' and must close it.
    ''' </summary>
    Private Function GetReader(DB As OleDbConnection, Qry As String, P() As Object) As OleDbDataReader
        Dim Rst As OleDbDataReader = Nothing
        Try
            Dim cmd As New OleDbCommand(Qry, DB)
            If P IsNot Nothing Then
                For i = 0 To UBound(P)
                    cmd.Parameters.AddWithValue("[P" & i + 1 & "]", P(i))
                Next
            End If
            Rst = cmd.ExecuteReader
        Catch ex As Exception
            Throw ex
        End Try
        Return Rst
    End Function
    ''' <summary>
    ''' Returns the last autonumber generated on this connection as text, so it must run on the same
    ''' connection as the insert it follows. Any error is swallowed and gives "".
    ''' </summary>
    Private ReadOnly Property IDENTITY(DB As OleDbConnection) As String
        Get
            Dim retV = ""
            Try
                Dim cmd As New OleDbCommand("SELECT @@IDENTITY AS ID", DB)
                Dim Rst As OleDbDataReader = cmd.ExecuteReader
                If Not Rst.IsClosed Then
                    If Rst.Read Then
                        retV = GetData(Rst, "ID")
                    End If
                    Rst.Close()
                End If
            Catch ex As Exception
            End Try
            Return retV
        End Get
    End Property
#End Region

#Region "Populate ListViews"
    ''' <summary>
    ''' Fills lv with one item per sender, showing the name and storing the ID in both Name and Tag
    ''' so an item can be found by key and its ID read back.
    ''' </summary>
    Public Sub PopulateSendersLV(ByRef lv As ListView)
        Dim rs As OleDbDataReader = Nothing
        ' Cleared before the query, so on an error the list stays empty rather than showing stale
        ' rows.
        lv.Items.Clear()
        Try
            Dim itms As New List(Of ListViewItem)
            rs = Senders(Connection)
            Dim tmpID As String
            While rs.Read
                tmpID = GetTextTest(rs, "sndrID")
                Dim itm As New ListViewItem With {
                    .Name = tmpID,
                    .Tag = tmpID
                }
                itm.Text = GetTextTest(rs, "SenderName")
                itms.Add(itm)
            End While
            rs.Close()
            ' Items are gathered first and added in one AddRange call instead of one call per row.
            lv.Items.AddRange(itms.ToArray)
        Catch ex As Exception
            If rs IsNot Nothing Then rs.Close()
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Fills lv with VAT registrations filtered by name, VRN and the inactive flag, with the ID
    ''' held in Name and Tag.
    ''' </summary>
    Public Sub PopulateVatRegLV(ByRef lv As ListView, fName As String, fVRN As String, ExcInAct As Boolean, Optional VRNFirst As Boolean = False)
        Dim rs As OleDbDataReader = Nothing
        lv.Items.Clear()
        Try
            Dim itms As New List(Of ListViewItem)
            rs = VATRegs(Connection, fName, fVRN, ExcInAct)
            Dim tmpID As String
            While rs.Read
                tmpID = GetTextTest(rs, "vrID")
                Dim itm As New ListViewItem With {
                    .Name = tmpID,
                    .Tag = tmpID
                }
                ' VRNFirst swaps the two columns: the formatted VRN becomes the item text and the
                ' company name the first sub-item.
                If VRNFirst Then
                    itm.Text = FormatVRN(GetTextTest(rs, "VRN"))
                    itm.SubItems.Add(GetTextTest(rs, "CompanyName"))
                Else
                    itm.Text = GetTextTest(rs, "CompanyName")
                    itm.SubItems.Add(FormatVRN(GetTextTest(rs, "VRN")))
                End If

                itms.Add(itm)
            End While
            rs.Close()
            lv.Items.AddRange(itms.ToArray)
        Catch ex As Exception
            If rs IsNot Nothing Then rs.Close()
            ShowErr(ex)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Fills cb with one entry per VAT registration, showing the VRN and holding the ID, then
    ''' selects the entry whose ID equals VRID.
    ''' </summary>
    Public Sub PopulateVATRegCB(ByRef cb As ComboBox, VRID As Long)
        Dim nmVl = 0
        Dim selI = -1
        cb.Items.Clear()
        Dim rs As OleDbDataReader = Nothing
        Try
            rs = VATRegsOnly(Connection)
            Dim tmpID As Long
            While rs.Read
                tmpID = cLongS(GetTextTest(rs, "vrID"))
                ' Each entry is inserted at index nmVl, which equals the current item count, so
                ' rows keep the reader's order and selI matches the entry's index.
                cb.Items.Insert(nmVl, New Lists.ListFld(GetTextTest(rs, "VRN"), CStr(tmpID)))
                If tmpID = VRID Then selI = nmVl
                nmVl = nmVl + 1
            End While
            rs.Close()
        Catch ex As Exception
            If rs IsNot Nothing Then rs.Close()
            ShowErr(ex)
        End Try
        ' If VRID is 0 or not found, a single-entry list is still preselected. For example, three
        ' registrations with the match second give selI 1 and select that entry; with one
        ' registration and VRID 0, index 0 is selected. After an error, rows already loaded stay
        ' and this rule still runs.
        If VRID > 0 And selI > -1 Then
            cb.SelectedIndex = selI
        Else
            If cb.Items.Count = 1 Then cb.SelectedIndex = 0
        End If
    End Sub

End Class
