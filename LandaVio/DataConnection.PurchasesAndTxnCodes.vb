' Holds the sales, purchases, transaction-code and add-in data access for DataConnection, all run
' on the shared connection m_con over OleDb. The three Check functions look for an existing row
' from a different import that matches an incoming record. They build the WHERE clause one column
' at a time through AddToWhereStatement, which either inlines a numeric or #date# literal or adds
' a positional ? with its value queued in matching order. The Get and Save functions load and
' store records, with text and amount columns encrypted. Save writes only the fields whose Touched
' flags are set and reads back the new identity after an insert.
Imports System.Data.OleDb
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports VATProTypes

Partial Public Class DataConnection
    ''' <summary>
    ''' Finds an unpaid, not-yet-returned sale from another import that matches Sales field by
    ''' field. It returns True with ImportDate and ID taken from the first row read. ImportDate and
    ''' ID are reset first, so with no match they come back as "" and 0. TxnCode chooses whether the
    ''' match uses vatRate or TxnCode.
    ''' </summary>
    Public Function CheckUnpaidSales(Sales As Sales, ByRef ImportDate As String, TxnCode As Boolean, ByRef ID As Long, ImportID As Long) As Boolean
        Dim rtn As Boolean = False
        ImportDate = ""
        ID = 0
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim V As String() = Nothing
            Dim A As String() = Nothing
            Dim B As String = "SELECT I.ImpDate, S.salesID FROM Sales AS S LEFT JOIN Import AS I ON S.ImportID = I.impID WHERE "
            Dim W As String
            ' The base condition is never empty, so every AddToWhereStatement call below starts
            ' with " AND ". Rows from the current import (ImportID) are excluded so a file cannot
            ' match itself.
            W = "(S.vatRetID IS NULL OR S.vatRetID =0) AND S.paytDate IS NULL AND S.ImportID<>" & ImportID
            AddToWhereStatement(W, "S.vatRegID", Sales.vatRegID, V, A, True, False)
            AddToWhereStatement(W, "S.InvoiceNo", Sales.InvoiceNo, V, A, False, True)
            ' Encrypted columns are compared as encrypted text, so a row matches only when Encrypt
            ' or EncryptDecimal gives the same string that is stored.
            AddToWhereStatement(W, "S.encsalesDesc", Encrypt(enc, Sales.salesDesc), V, A, False, True)
            ' A blank or unparseable invDate becomes "", and with NullIFBlank set that turns the
            ' condition into "S.invDate IS NULL".
            AddToWhereStatement(W, "S.invDate", toDateStringFrmt(Sales.invDate), V, A, True, False)
            AddToWhereStatement(W, "S.encnetAmt", EncryptDecimal(enc, Sales.netAmt), V, A, False, True)
            AddToWhereStatement(W, "S.encvatAmt", EncryptDecimal(enc, Sales.vatAmt), V, A, False, True)
            AddToWhereStatement(W, "S.encgrossAmt", EncryptDecimal(enc, Sales.grossAmt), V, A, False, True)
            If TxnCode = False Then AddToWhereStatement(W, "S.vatRate", Sales.vatRate, V, A, True, False)
            If TxnCode Then AddToWhereStatement(W, "S.TxnCode", Sales.TxnCode, V, A, False, True)
            ' OleDb binds ? placeholders by position, not by name. The parameters must therefore
            ' be added in the same order AddToWhereStatement appended them to V and A.
            Dim SQLCmd As New OleDbCommand(B & W, m_con)
            Dim N As Long = -1
            ' V stays Nothing when every condition was inlined or turned into IS NULL; then N
            ' stays -1 and the loop adds nothing.
            If (V IsNot Nothing) Then N = UBound(V)
            For i = 0 To N
                SQLCmd.Parameters.AddWithValue("[" & A(i) & "]", V(i))
            Next
            DR = SQLCmd.ExecuteReader
            If DR.Read Then
                rtn = True
                ImportDate = FormatXD("" & DR("ImpDate"))
                ID = cLongS("" & DR("SalesID"))
            End If
            DR.Close()
            DR = Nothing
            SQLCmd = Nothing
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            Throw ex
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Has the same matching as CheckUnpaidSales but drops the unpaid and unreturned filters and
    ''' also matches PaytDate. Any row from another import with identical values counts as a
    ''' duplicate, and only its import date is returned.
    ''' </summary>
    Public Function CheckSalesDuplicate(Sales As Sales, ByRef ImportDate As String, TxnCode As Boolean, ImportID As Long) As Boolean
        Dim rtn As Boolean = False
        ImportDate = ""
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim V As String() = Nothing
            Dim A As String() = Nothing
            Dim B As String = "SELECT I.ImpDate FROM Sales AS S LEFT JOIN Import AS I ON S.ImportID = I.impID WHERE "
            Dim W As String
            W = "S.ImportID<>" & ImportID
            AddToWhereStatement(W, "S.vatRegID", Sales.vatRegID, V, A, True, False)
            AddToWhereStatement(W, "S.InvoiceNo", Sales.InvoiceNo, V, A, False, True)
            AddToWhereStatement(W, "S.encsalesDesc", Encrypt(enc, Sales.salesDesc), V, A, False, True)
            AddToWhereStatement(W, "S.invDate", toDateStringFrmt(Sales.invDate), V, A, True, False)
            AddToWhereStatement(W, "S.encnetAmt", EncryptDecimal(enc, Sales.netAmt), V, A, False, True)
            AddToWhereStatement(W, "S.encvatAmt", EncryptDecimal(enc, Sales.vatAmt), V, A, False, True)
            AddToWhereStatement(W, "S.encgrossAmt", EncryptDecimal(enc, Sales.grossAmt), V, A, False, True)
            If TxnCode = False Then AddToWhereStatement(W, "S.vatRate", Sales.vatRate, V, A, True, False)
            ' A missing payment date becomes "PaytDate IS NULL", so an unpaid incoming sale only
            ' matches rows that are also unpaid.
            AddToWhereStatement(W, "S.PaytDate", toDateStringFrmt(Sales.PaytDate), V, A, True, False)
            If TxnCode Then AddToWhereStatement(W, "S.TxnCode", Sales.TxnCode, V, A, False, True)
            Dim SQLCmd As New OleDbCommand(B & W, m_con)
            Dim N As Long = -1
            If (V IsNot Nothing) Then N = UBound(V)
            For i = 0 To N
                SQLCmd.Parameters.AddWithValue("[" & A(i) & "]", V(i))
            Next
            DR = SQLCmd.ExecuteReader
            If DR.Read Then
                rtn = True
                ImportDate = FormatXD("" & DR("ImpDate"))
            End If
            DR.Close()
            DR = Nothing
            SQLCmd = Nothing
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            Throw ex
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Is the purchase counterpart of CheckSalesDuplicate. It compares the encrypted description
    ''' and amounts, including recoverable and non-recoverable VAT, plus vatRegID, InvoiceNo,
    ''' invDate, PaytDate and either vatRate or TxnCode.
    ''' </summary>
    Public Function CheckPurchasesDuplicate(Purchases As Purchases, ByRef ImportDate As String, TxnCode As Boolean, ByVal ImporTID As Long) As Boolean
        Dim rtn As Boolean = False
        ImportDate = ""
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim V As String() = Nothing
            Dim A As String() = Nothing
            Dim B As String = "SELECT I.ImpDate FROM Purchases AS P LEFT JOIN Import AS I ON P.ImportID = I.impID WHERE "
            Dim W As String
            W = "P.ImportID<>" & ImporTID
            AddToWhereStatement(W, "P.vatRegID", Purchases.vatRegID, V, A, True, False)
            AddToWhereStatement(W, "P.InvoiceNo", Purchases.InvoiceNo, V, A, False, True)
            AddToWhereStatement(W, "P.encpurchaseDesc", Encrypt(enc, Purchases.purchaseDesc), V, A, False, True)
            AddToWhereStatement(W, "P.invDate", toDateStringFrmt(Purchases.invDate), V, A, True, False)
            AddToWhereStatement(W, "P.encnetAmt", EncryptDecimal(enc, Purchases.netAmt), V, A, False, True)
            AddToWhereStatement(W, "P.encgrossAmt", EncryptDecimal(enc, Purchases.grossAmt), V, A, False, True)
            AddToWhereStatement(W, "P.encRecVAT", EncryptDecimal(enc, Purchases.RecVAT), V, A, False, True)
            AddToWhereStatement(W, "P.encNonRecVAT", EncryptDecimal(enc, Purchases.NonRecVAT), V, A, False, True)
            If TxnCode = False Then AddToWhereStatement(W, "P.vatRate", Purchases.vatRate, V, A, True, False)
            AddToWhereStatement(W, "P.PaytDate", toDateStringFrmt(Purchases.PaytDate), V, A, True, False)
            If TxnCode Then AddToWhereStatement(W, "P.TxnCode", Purchases.TxnCode, V, A, False, True)
            Dim SQLCmd As New OleDbCommand(B & W, m_con)
            Dim N As Long = -1
            If (V IsNot Nothing) Then N = UBound(V)
            For i = 0 To N
                SQLCmd.Parameters.AddWithValue("[" & A(i) & "]", V(i))
            Next
            DR = SQLCmd.ExecuteReader
            If DR.Read Then
                rtn = True
                ImportDate = FormatXD("" & DR("ImpDate"))
            End If
            DR.Close()
            DR = Nothing
            SQLCmd = Nothing
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            Throw ex
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Turns any date string DateTime.TryParse accepts under the current culture into a Jet/Access
    ''' literal in #month/day/year# order, whatever that culture is. It returns "" when parsing
    ''' fails.
    ''' </summary>
    Private Function toDateStringFrmt(S As String) As String
        Dim rtn As String
        Dim DT As DateTime
        If DateTime.TryParse(S, DT) Then
            ' The month and day are not zero-padded. This still fits the 1–2 digit pattern
            ' IsLiteralValue accepts, so the date is inlined rather than sent as a parameter.
            rtn = "#" & DT.Month & "/" & DT.Day & "/" & DT.Year & "#"
        Else
            rtn = ""
        End If
        Return rtn
    End Function
    ''' <summary>
    ''' Appends one "Nm = value" condition to Where. Arr and Nms are parallel arrays that grow by
    ''' one for each ? placeholder, and callers must pass them in the same order every time.
    ''' NullIFBlank makes an empty value mean IS NULL. Enclose forces the value to be bound as a
    ''' parameter and makes an empty value match either '' or NULL.
    ''' </summary>
    Private Sub AddToWhereStatement(ByRef Where As String, Nm As String, Vl As String, ByRef Arr As String(), ByRef Nms As String(), NullIFBlank As Boolean, Enclose As Boolean)
        If Where <> "" Then Where = Where & " AND "
        ' The NullIFBlank check comes before the Enclose check, so a call with both flags set
        ' would produce only IS NULL.
        If Vl = "" And NullIFBlank Then
            Where = Where & " " & Nm & " IS NULL"
            Exit Sub
        End If
        If Enclose And Vl = "" Then
            Where = Where & " (" & Nm & " = '' OR " & Nm & " Is NULL)"
            Exit Sub
        End If
        ' Numbers and #date# literals go straight into the SQL text. Everything else, and every
        ' Enclose value, becomes a ? parameter. For example, vatRegID "123" inlines as "= 123",
        ' while "GB123" is bound as a parameter.
        If Enclose OrElse Not IsLiteralValue(Vl) Then
            Where = Where & " " & Nm & " = ?"
            Dim P As Integer = 0
            ' UBound gives the last index, so P is the next free slot. ReDim Preserve keeps the
            ' earlier values in both arrays.
            If Arr IsNot Nothing Then P = UBound(Arr) + 1
            ReDim Preserve Arr(P)
            ReDim Preserve Nms(P)
            Arr(P) = Vl
            Nms(P) = Nm
        Else
            Where = Where & " " & Nm & " = " & Vl
        End If
    End Sub
    ''' <summary>
    ''' Decides whether a value is safe to inline. It accepts any invariant-culture decimal ("12.50"
    ''' passes, "12,50" does not) or a #d/d/d# literal with 1–2, 1–2 and 1–4 digits. Anything else
    ''' must be parameterized.
    ''' </summary>
    Private Function IsLiteralValue(Vl As String) As Boolean
        Dim D As Decimal
        If Decimal.TryParse(Vl, NumberStyles.Float, CultureInfo.InvariantCulture, D) Then Return True
        Return Regex.IsMatch(Vl, "\A#\d{1,2}/\d{1,2}/\d{1,4}#\z")
    End Function
    ''' <summary>
    ''' Deletes a single sale by its salesID. Errors are shown through ShowErr and not rethrown, so
    ''' callers get no failure signal.
    ''' </summary>
    Public Sub DeleteSales(sales As Sales)
        Try
            Dim SQLCmd As New OleDbCommand("DELETE * FROM Sales WHERE (((Sales.SalesID)=?));", m_con)
            SQLCmd.Parameters.AddWithValue("[salesID]", sales.salesID)
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    Public Sub DeleteSalesOnID(salesID As Long)
        Try
            Dim SQLCmd As New OleDbCommand("DELETE * FROM Sales WHERE (((Sales.SalesID)=?));", m_con)
            SQLCmd.Parameters.AddWithValue("[salesID]", salesID)
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Loads one purchase, decrypting the enc* columns. An ID of zero or less, or an ID with no
    ''' row, gives a fresh object from InitNew. A loaded row ends with SetOrigs. On error the reader
    ''' is closed, the error is shown and Nothing is returned, so callers must check for Nothing.
    ''' </summary>
    Public Function GetPurchases(purchaseID As Long) As Purchases
        Dim DR As OleDbDataReader = Nothing
        Dim rtn As New Purchases
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If purchaseID > 0 Then
                DR = PurchasesRec(m_con, purchaseID)
                If DR.Read Then
                    rtn.purchaseID = purchaseID
                    rtn.vatRegID = GetTextTest(DR, "vatRegID")
                    rtn.vatRetID = GetTextTest(DR, "vatRetID")
                    rtn.InvoiceNo = GetTextTest(DR, "InvoiceNo")
                    rtn.purchaseDesc = GetTextDec(enc, DR, "encpurchaseDesc")
                    ' Dates come back as yyyy-MM-dd text, or "" when NULL, through GetTextFrmt's
                    ' default format.
                    rtn.invDate = GetTextFrmt(DR, "invDate")
                    rtn.netAmt = GetDecimalDec(enc, DR, "encnetAmt")
                    rtn.grossAmt = GetDecimalDec(enc, DR, "encgrossAmt")
                    rtn.vatRate = GetTextTest(DR, "vatRate")
                    rtn.purchaseNotes = GetTextDec(enc, DR, "encpurchaseNotes")
                    rtn.toECMbrState = GetTextBoolean(DR, "toECMbrState")
                    rtn.RecVAT = GetDecimalDec(enc, DR, "encRecVAT")
                    rtn.NonRecVAT = GetDecimalDec(enc, DR, "encNonRecVAT")
                    rtn.OverSeasServTxn = GetTextBoolean(DR, "OverSeasServTxn")
                    rtn.PaytDate = GetTextFrmt(DR, "PaytDate")
                    rtn.ImportID = GetText(DR, "importID")
                    rtn.TxnCode = GetText(DR, "TxnCode")
                    rtn.SetOrigs()
                Else
                    rtn.InitNew()
                End If
                DR.Close()
            Else
                rtn.InitNew()
            End If
            Return rtn
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            ShowErr(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Inserts when purchaseID is zero or less and otherwise updates by purchaseID. Each field is
    ''' passed with its Touched flag so SQLBuilder can leave unchanged fields out. Values are
    ''' encrypted here before being handed to the builder. Unlike SaveTxnCode, errors are rethrown
    ''' to the caller.
    ''' </summary>
    Public Function SavePurchase(ByRef Purchase As Purchases) As Boolean
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim SQLBuild As New SQLBuilder
            SQLBuild.TableName = "purchases"
            SQLBuild.IDName = "purchaseID"
            SQLBuild.IDValue = Purchase.purchaseID
            SQLBuild.IsInsert = (Purchase.purchaseID <= 0)
            SQLBuild.AddN("vatRegID", Purchase.vatRegID, Purchase.Touched_vatRegID)
            SQLBuild.AddN("vatRetID", Purchase.vatRetID, Purchase.Touched_vatRetID)
            SQLBuild.Add("InvoiceNo", Purchase.InvoiceNo, Purchase.Touched_InvoiceNo)
            SQLBuild.Add("encpurchaseDesc", Encrypt(enc, Purchase.purchaseDesc), Purchase.Touched_purchaseDesc)
            SQLBuild.AddD("invDate", Purchase.invDate, Purchase.Touched_invDate)
            SQLBuild.Add("encnetAmt", EncryptDecimal(enc, Purchase.netAmt), Purchase.Touched_netAmt)
            SQLBuild.Add("encgrossAmt", EncryptDecimal(enc, Purchase.grossAmt), Purchase.Touched_grossAmt)
            SQLBuild.AddN("vatRate", Purchase.vatRate, Purchase.Touched_vatRate)
            SQLBuild.Add("encpurchaseNotes", Encrypt(enc, Purchase.purchaseNotes), Purchase.Touched_purchaseNotes)
            SQLBuild.AddB("toECMbrState", Purchase.toECMbrState, Purchase.Touched_toECMbrState)
            SQLBuild.Add("encRecVAT", EncryptDecimal(enc, Purchase.RecVAT), Purchase.Touched_RecVAT)
            SQLBuild.Add("encNonRecVAT", EncryptDecimal(enc, Purchase.NonRecVAT), Purchase.Touched_NonRecVAT)
            SQLBuild.AddB("OverSeasServTxn", Purchase.OverSeasServTxn, Purchase.Touched_OverSeasServTxn)
            SQLBuild.AddD("PaytDate", FormatXD(Purchase.PaytDate), Purchase.Touched_PaytDate)
            SQLBuild.AddN("ImportID", Purchase.ImportID, Purchase.Touched_ImportID)
            SQLBuild.Add("TxnCode", Purchase.TxnCode, Purchase.Touched_TxnCode)

            Dim SQLCmd As New OleDbCommand(SQLBuild.BuildStatement, m_con)
            SQLBuild.SetParameters(SQLCmd)
            ' An update in which nothing was touched is skipped. SetOrigs still runs afterwards.
            If SQLBuild.IsInsert OrElse SQLBuild.Count > 0 Then
                SQLCmd.ExecuteNonQuery()
                ' IDENTITY is read on the same connection straight after the insert so the new key
                ' is copied back into the ByRef Purchase.
                If SQLBuild.IsInsert Then Purchase.purchaseID = cLongS(IDENTITY(m_con))
            End If
            Purchase.SetOrigs()
            Return True
        Catch ex As Exception
            Throw ex
        End Try
    End Function
    ''' <summary>
    ''' Deletes one purchase by purchaseID. The single ? is bound by position, so its parameter name
    ''' does not matter to OleDb. Errors are only shown.
    ''' </summary>
    Public Sub DeletePurchases(Purchase As Purchases)
        Try
            Dim SQLCmd As New OleDbCommand("DELETE * FROM Purchases WHERE (((Purchases.PurchaseID)=?));", m_con)
            SQLCmd.Parameters.AddWithValue("[salesID]", Purchase.purchaseID)
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    Public Sub DeletePurchasesOnID(purchaseID As Long)
        Try
            Dim SQLCmd As New OleDbCommand("DELETE * FROM Purchases WHERE (((Purchases.PurchaseID)=?));", m_con)
            SQLCmd.Parameters.AddWithValue("[salesID]", purchaseID)
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Adds an add-in reference row. Any failure, such as a constraint error, is reported through
    ''' ShowErr rather than thrown.
    ''' </summary>
    Public Sub PutAddIn(Ref As String)
        Try
            Dim SQLCmd As New OleDbCommand("INSERT INTO AddIns(addInRef) VALUES(?);", m_con)
            SQLCmd.Parameters.AddWithValue("[addInRef]", Ref)
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    Public Sub DeleteAddIn(Ref As String)
        Try
            Dim SQLCmd As New OleDbCommand("DELETE * FROM AddIns WHERE addInRef=?;", m_con)
            SQLCmd.Parameters.AddWithValue("[addInRef]", Ref)
            SQLCmd.ExecuteNonQuery()
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same load pattern as GetPurchases but for TxnCodes. LoadTXCd fills the object, a
    ''' missing ID gives InitNew, and an error returns Nothing after ShowErr.
    ''' </summary>
    Public Function GetTxnCode(tcID As Long) As TxnCode
        Dim DR As OleDbDataReader = Nothing
        Dim rtn As New TxnCode
        Try
            If tcID > 0 Then
                DR = TxnCodeRec(m_con, tcID)
                If DR.Read Then
                    LoadTXCd(DR, rtn)
                Else
                    rtn.InitNew()
                End If
                DR.Close()
            Else
                rtn.InitNew()
            End If
            Return rtn
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            ShowErr(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds the insert or update through SQLBuilder from the Touched flags and copies the new
    ''' tcID back after an insert. Failures return False after ShowErr instead of throwing.
    ''' </summary>
    Public Function SaveTxnCode(ByRef TCd As TxnCode) As Boolean
        Try
            Dim SQLBuild As New SQLBuilder
            SQLBuild.TableName = "TxnCodes"
            SQLBuild.IDName = "tcID"
            SQLBuild.IDValue = TCd.tcID
            SQLBuild.IsInsert = (TCd.tcID <= 0)
            SQLBuild.Add("tcRef", TCd.tcRef, TCd.Touched_tcRef)
            SQLBuild.Add("tcDesc", TCd.tcDesc, TCd.Touched_tcDesc)
            SQLBuild.Add("tcAltRef", TCd.tcAltRef, TCd.Touched_tcAltRef)
            SQLBuild.Add("tcNotes", TCd.tcNotes, TCd.Touched_tcNotes)
            SQLBuild.Add("tcVATRetEntry", TCd.tcVATRetEntry, TCd.Touched_tcVATRetEntry)
            Dim SQLCmd As New OleDbCommand(SQLBuild.BuildStatement, m_con)
            SQLBuild.SetParameters(SQLCmd)
            If SQLBuild.IsInsert OrElse SQLBuild.Count > 0 Then
                SQLCmd.ExecuteNonQuery()
                If SQLBuild.IsInsert Then TCd.tcID = cLongS(IDENTITY(m_con))
            End If
            TCd.SetOrigs()
            Return True
        Catch ex As Exception
            ShowErr(ex)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Looks up a transaction code by its tcRef instead of its ID. An empty tcRef skips the query
    ''' and returns a new object.
    ''' </summary>
    Public Function GetTxnCodeOnCode(tcRef As String) As TxnCode
        Dim DR As OleDbDataReader = Nothing
        Dim rtn As New TxnCode
        Try
            If tcRef <> "" Then
                DR = TxnCodeRecOnRef(m_con, tcRef)
                If DR.Read Then
                    LoadTXCd(DR, rtn)
                Else
                    rtn.InitNew()
                End If
                DR.Close()
            Else
                rtn.InitNew()
            End If
            Return rtn
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            ShowErr(ex)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Copies one TxnCodes row into TCd and then calls SetOrigs. GetTxnCode and GetTxnCodeOnCode
    ''' both use it, so column changes only need making here.
    ''' </summary>
    Protected Sub LoadTXCd(DR As OleDbDataReader, ByRef TCd As TxnCode)
        TCd.tcID = cLongS(GetTextTest(DR, "tcID"))
        TCd.tcRef = GetTextTest(DR, "tcRef")
        TCd.tcDesc = GetTextTest(DR, "tcDesc")
        TCd.tcAltRef = GetTextTest(DR, "tcAltRef")
        TCd.tcNotes = GetTextTest(DR, "tcNotes")
        TCd.tcVATRetEntry = GetTextTest(DR, "tcVATRetEntry")
        TCd.SetOrigs()
    End Sub
    ''' <summary>
    ''' Fills the ListView with the transaction codes that TxnCodesforList returns for typ. The tcID
    ''' is stored in both Name and Tag for later lookup. The subitem columns are description, notes,
    ''' VAT return entry and alternative reference.
    ''' </summary>
    Public Sub ListTxnCodes(lv As ListView, typ As String)
        Dim DR As OleDbDataReader = Nothing
        ' The list is cleared before the query. Items are collected first and added in one
        ' AddRange at the end, so a failed read leaves the list empty, not half filled.
        lv.Items.Clear()
        Try
            Dim LVIs As New List(Of ListViewItem)
            DR = TxnCodesforList(Connection, typ)
            While DR.Read
                Dim ID As String
                Dim LVI As ListViewItem
                ID = GetText(DR, "tcID")
                LVI = New ListViewItem
                LVI.Name = ID
                LVI.Tag = ID
                LVI.ToolTipText = GetText(DR, "tcNotes")
                LVI.Text = GetText(DR, "tcRef")
                LVI.SubItems.Add(GetText(DR, "tcDesc"))
                LVI.SubItems.Add(GetText(DR, "tcNotes"))
                LVI.SubItems.Add(GetText(DR, "tcVATRetEntry"))
                LVI.SubItems.Add(GetText(DR, "tcAltRef"))
                LVIs.Add(LVI)
            End While
            DR.Close()
            lv.Items.AddRange(LVIs.ToArray)

        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the aiID of the first AddIns row matching Ref as text. It returns "" when there is
    ''' no match or the query fails.
    ''' </summary>
    Public Function GetAddINID(Ref As String) As String
        Dim rtn As String = ""
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim SQLCmd As New OleDbCommand("SELECT * FROM AddIns WHERE addInRef=?;", m_con)
            SQLCmd.Parameters.AddWithValue("[addInRef]", Ref)
            DR = SQLCmd.ExecuteReader
            If DR.Read Then
                rtn = "" & DR("aiID")
            End If
            DR.Close()
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            ShowErr(ex)
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Maps each add-in reference, upper-cased, to its aiID. References that differ only in case
    ''' collapse to one key, and the first row read wins. For example, "abc" then "ABC" keeps only
    ''' the first ID under "ABC". Errors return whatever was read so far.
    ''' </summary>
    Public Function ListtAddIn() As Dictionary(Of String, String)
        Dim rtn As New Dictionary(Of String, String)
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim SQLCmd As New OleDbCommand("SELECT * FROM AddIns;", m_con)
            DR = SQLCmd.ExecuteReader
            While DR.Read
                Dim S As String = UCase("" & DR("addInRef"))
                Dim ID As String = "" & DR("aiID")
                If Not rtn.ContainsKey(S) Then rtn.Add(S, ID)
            End While
            DR.Close()
        Catch ex As Exception
            If DR IsNot Nothing Then DR.Close()
            ShowErr(ex)
        End Try
        Return rtn
    End Function
    ''' <summary>
    ''' Formats a column with the VB Format function using frmt, yyyy-MM-dd by default. It returns
    ''' "" for NULL.
    ''' </summary>
    Private Function GetTextFrmt(DR As OleDbDataReader, N As String, Optional frmt As String = "yyyy-MM-dd") As String
        Dim rtn As String = ""
        Dim I As Integer = DR.GetOrdinal(N)
        If Not DR.IsDBNull(I) Then rtn = Format(DR(I), frmt)
        Return rtn
    End Function
    ''' <summary>
    ''' Formats a date/time column as the current culture's short date followed by 24-hour HH:mm:ss.
    ''' It returns "" for NULL.
    ''' </summary>
    Private Function GetTextFrmtG(DR As OleDbDataReader, N As String) As String
        Dim rtn As String = ""
        Dim I As Integer = DR.GetOrdinal(N)
        If Not DR.IsDBNull(I) Then
            Dim DT As DateTime = DR.GetDateTime(I)
            rtn = Format(DT, "d") & " " & Format(DT, "HH:mm:ss")
        End If
        Return rtn
    End Function
End Class
