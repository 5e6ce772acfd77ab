' Reads and writes VAT data in an OLE DB database through the connection m_con. Private reader
' helpers turn nullable, often encrypted, columns into strings, numbers and flags, falling back to
' empty or zero. AllocPurchases and AllocSales stamp Sales and Purchases rows with a return's ID.
' The two box calculators total only rows carrying that ID, so allocation has to run before the
' totals are read. Other methods store encrypted API tokens and invitation IDs, find a
' registration by its invitation, and record submission results on the VATReturns row.
Imports System.Data.OleDb
Imports VATProtypes
Imports System.Drawing.Printing
Imports LandaVioClass.DataStructs

Partial Public Class DataConnection


#Region "Data Readers"
    ''' <summary>
    ''' Returns the date column formatted with frmt, or "" when the value is DBNull; a missing
    ''' column name throws from GetOrdinal.
    ''' </summary>
    Private Function GetTextFrmtDt(DR As OleDbDataReader, N As String, Optional frmt As String = "yyyy-MM-dd") As String
        Dim S As String
        Dim c As Integer
        S = ""
        c = DR.GetOrdinal(N)
        If Not (DR.IsDBNull(c)) Then
            S = Format(DR.GetDateTime(c), frmt)
        End If
        Return S
    End Function


    ''' <summary>
    ''' The stored value is decrypted and then parsed with Date.TryParse under the current culture.
    ''' Null or unparsable values give "".
    ''' </summary>
    Private Function GetTextDtFrmtDec(Enc As Encryptor, DR As OleDbDataReader, N As String, Optional frmt As String = "yyyy-MM-dd") As String
        Dim S As String
        Dim c As Integer
        Dim DVal As String
        Dim Dt As Date
        S = ""
        c = DR.GetOrdinal(N)
        If Not (DR.IsDBNull(c)) Then
            DVal = Decrypt(Enc, DR(c))
            If (Date.TryParse(DVal, Dt)) Then
                S = Format(Dt, frmt)
            End If
        End If
        Return S
    End Function


    ''' <summary>
    ''' The decrypted value is a whole number of hundredths. For example, "123456" becomes 1234.56
    ''' and is formatted as "£1,234.56". Null or non-numeric values give "".
    ''' </summary>
    Private Function GetTextCurrFrmtDec(Enc As Encryptor, DR As OleDbDataReader, N As String, Optional frmt As String = "£#,##0.00") As String
        Dim S As String
        Dim c As Integer
        Dim DVal As String
        Dim N1 As Long
        S = ""
        c = DR.GetOrdinal(N)
        If Not (DR.IsDBNull(c)) Then
            DVal = Decrypt(Enc, DR(c))
            If (Long.TryParse(DVal, N1)) Then
                S = Format(N1 / 100, frmt)
            End If
        End If
        Return S
    End Function


    ''' <summary>
    ''' Always returns the text "True" or "False"; DBNull is reported as "False".
    ''' </summary>
    Private Function GetTextBoolean(DR As OleDbDataReader, N As String) As String
        Dim S As String
        Dim c As Integer
        Dim B As Boolean
        S = ""
        c = DR.GetOrdinal(N)
        B = False
        If Not (DR.IsDBNull(c)) Then
            B = DR.GetBoolean(c)
        End If
        If B Then
            S = "True"
        Else
            S = "False"
        End If
        Return S
    End Function


    ''' <summary>
    ''' Reads through GetText, which swallows column errors, then decrypts and divides by 100, so
    ''' "1999" gives 19.99. An empty value, an unparsable one, or any exception all give 0.
    ''' </summary>
    Private Function GetDecimalDec(Enc As Encryptor, DR As OleDbDataReader, ByRef N As String) As Decimal
        Dim S As String
        Dim V As Long
        Dim Res As Decimal
        Res = 0
        Try
            S = GetText(DR, N)
            If (S <> "") Then
                S = Decrypt(Enc, S)
                V = 0
                Long.TryParse(S, V)
                Res = (V / 100)
            End If
        Catch ex As Exception

        End Try
        Return Res
    End Function


    ''' <summary>
    ''' Decrypts only non-empty text, so a null column stays "" and is never passed to Decrypt.
    ''' Exceptions are swallowed and also give "".
    ''' </summary>
    Private Function GetTextDec(Enc As Encryptor, DR As OleDbDataReader, ByRef N As String) As String
        Dim S As String
        S = ""
        Try
            S = GetText(DR, N)
            If (S <> "") Then
                S = Decrypt(Enc, S)
            End If
        Catch ex As Exception

        End Try
        Return S
    End Function


    ''' <summary>
    ''' Reads a Decimal column with no decryption and converts it to a string. Null, a missing
    ''' column or a type mismatch give "".
    ''' </summary>
    Private Function GetTextDec(DR As OleDbDataReader, ByRef N As String) As String
        Dim S As String
        Dim c As Integer
        S = ""
        Try
            c = DR.GetOrdinal(N)
            If Not (DR.IsDBNull(c)) Then
                S = DR.GetDecimal(c)
            End If
        Catch ex As Exception

        End Try
        Return S
    End Function


    ''' <summary>
    ''' Null gives 0. Unlike GetText, a missing column name is not caught here and throws to the
    ''' caller.
    ''' </summary>
    Private Function GetDecimal(DR As OleDbDataReader, ByRef N As String) As Decimal
        Dim S As Decimal
        Dim c As Integer
        S = 0
        c = DR.GetOrdinal(N)
        If Not (DR.IsDBNull(c)) Then
            S = DR.GetDecimal(c)
        End If
        Return S
    End Function


    ''' <summary>
    ''' Null gives 0. Otherwise the raw value is decrypted and converted by cLongS; Decrypt errors
    ''' are not caught here.
    ''' </summary>
    Private Function GetLong(Enc As Encryptor, DR As OleDbDataReader, ByRef N As String) As Long
        Dim S As Long
        Dim c As Integer
        Dim E As String
        S = 0
        c = DR.GetOrdinal(N)
        If Not (DR.IsDBNull(c)) Then
            E = Decrypt(Enc, DR(c))
            S = cLongS(E)
        End If
        Return S
    End Function


    Private Function GetBoolean(DR As OleDbDataReader, ByRef N As String) As Boolean
        Dim S As Boolean
        Dim c As Integer
        S = False
        c = DR.GetOrdinal(N)
        If Not (DR.IsDBNull(c)) Then
            S = DR.GetBoolean(c)
        End If
        Return S
    End Function


    Private Function GetTextTest(DR As OleDbDataReader, ByRef N As String) As String
        Try
            Return GetText(DR, N)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns DIB whenever the column is empty, null, or raises an error, so callers always get a
    ''' usable default.
    ''' </summary>
    Private Function GetTextTest(DR As OleDbDataReader, ByRef N As String, DIB As String) As String
        Dim S As String
        Try
            S = GetText(DR, N)
            If (S = "") Then
                S = DIB
            End If
            Return S
        Catch ex As Exception
            Return DIB
        End Try
    End Function

    ''' <summary>
    ''' On Error Resume Next keeps the "" assigned first if GetData throws, for example on an
    ''' unknown column name.
    ''' </summary>
    Private Function GetText(DR As OleDbDataReader, ByRef N As String) As String
        On Error Resume Next
        GetText = ""
        GetText = GetData(DR, N)
    End Function

    Private Function GetText(ByRef DR As OleDbDataReader, ByRef N As String, DIB As String) As String
        On Error Resume Next
        GetText = ""
        GetText = GetData(DR, N)
        If (GetText = "") Then
            GetText = DIB
        End If
    End Function

    ''' <summary>
    ''' DBNull becomes "". Any other value is converted to String implicitly, so numbers and dates
    ''' come back in their default text form.
    ''' </summary>
    Private Function GetData(DR As OleDbDataReader, ByVal N As String) As String
        Dim Col As Integer
        Dim S As String
        Col = DR.GetOrdinal(N)
        If (DR.IsDBNull(Col)) Then
            S = ""
        Else
            S = DR.GetValue(Col)
        End If
        Return S
    End Function

#End Region

    ''' <summary>
    ''' Under cash accounting a purchase belongs to the period by PaytDate, otherwise by invDate.
    ''' Only rows with no return yet (null or 0) are claimed, so earlier allocations are never
    ''' overwritten. Rows with a null PaytDate fail the &lt;= test and stay unallocated under cash
    ''' accounting.
    ''' </summary>
    Public Sub AllocPurchases(vrID As Long, EndDate As String, vatRegID As Long)
        Try
            If (IsCashAcc(m_con, vatRegID)) Then
                ' OleDb binds ? placeholders by position and ignores the parameter names, so the
                ' three AddWithValue calls must stay in the same order as the placeholders.
                Dim CmdPur1 As OleDbCommand = New OleDbCommand("UPDATE Purchases SET Purchases.vatRetID = ? WHERE (Purchases.vatRetID Is Null OR Purchases.vatRetID=0) AND Purchases.PaytDate<=? AND Purchases.vatRegID=?;", m_con)
                CmdPur1.Parameters.AddWithValue("[vrID]", vrID)
                CmdPur1.Parameters.AddWithValue("[ped]", FormatXD(EndDate))
                CmdPur1.Parameters.AddWithValue("[vatRegID]", vatRegID)
                CmdPur1.ExecuteNonQuery()
            Else
                Dim CmdPur2 As OleDbCommand = New OleDbCommand("UPDATE Purchases SET Purchases.vatRetID = ? WHERE (Purchases.vatRetID Is Null OR Purchases.vatRetID=0) AND Purchases.invDate<=? AND Purchases.vatRegID=?;", m_con)
                CmdPur2.Parameters.AddWithValue("[vrID]", vrID)
                CmdPur2.Parameters.AddWithValue("[ped]", FormatXD(EndDate))
                CmdPur2.Parameters.AddWithValue("[vatRegID]", vatRegID)
                CmdPur2.ExecuteNonQuery()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors AllocPurchases for Sales: payment date under cash accounting, invoice date
    ''' otherwise. Only unallocated rows up to EndDate for this registration are stamped.
    ''' </summary>
    Public Sub AllocSales(vrID As Long, EndDate As String, vatRegID As Long)
        Try
            If (IsCashAcc(m_con, vatRegID)) Then
                Dim CmdSale1 As OleDbCommand = New OleDbCommand("UPDATE Sales SET Sales.vatRetID = ? WHERE (Sales.vatRetID Is Null OR Sales.vatRetID=0) AND Sales.PaytDate<=? AND Sales.vatRegID=?;", m_con)
                CmdSale1.Parameters.AddWithValue("[vrID]", vrID)
                CmdSale1.Parameters.AddWithValue("[ped]", FormatXD(EndDate))
                CmdSale1.Parameters.AddWithValue("[vatRegID]", vatRegID)
                CmdSale1.ExecuteNonQuery()
            Else

                Dim CmdSale2 As OleDbCommand = New OleDbCommand("UPDATE Sales SET Sales.vatRetID = ? WHERE (Sales.vatRetID Is Null OR Sales.vatRetID=0) AND Sales.invDate<=? AND Sales.vatRegID=?;", m_con)
                CmdSale2.Parameters.AddWithValue("[vrID]", vrID)
                CmdSale2.Parameters.AddWithValue("[ped]", FormatXD(EndDate))
                CmdSale2.Parameters.AddWithValue("[vatRegID]", vatRegID)
                CmdSale2.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw ex

        End Try

    End Sub

    ''' <summary>
    ''' Finds the oldest unallocated transaction date across Purchases and Sales. Under cash
    ''' accounting, a row with no PaytDate falls back to its invDate.
    ''' </summary>
    Public Function GetEarliestDate(vatRegID As Long) As String
        Dim Res As String = ""
        Try
            Dim Dt1 As String = ""
            Dim Dt2 As String = ""
            If (IsCashAcc(m_con, vatRegID)) Then
                Dt1 = GetDateValue(m_con, "SELECT Min(IIf(IsNull([PaytDate]),[invDate],[PaytDate])) AS VATDate FROM Purchases P WHERE P.vatRegID=? AND (P.vatRetID=0 OR P.vatRetID Is Null);", vatRegID)
                Dt2 = GetDateValue(m_con, "SELECT Min(IIf(IsNull([PaytDate]),[invDate],[PaytDate])) AS VATDate FROM Sales S WHERE S.vatRegID=? AND (S.vatRetID=0 OR S.vatRetID Is Null);", vatRegID)
            Else
                Dt1 = GetDateValue(m_con, "SELECT Min(P.invDate) AS VATDate FROM Purchases P WHERE P.vatRegID=? AND (P.vatRetID=0 OR P.vatRetID Is Null);", vatRegID)
                Dt2 = GetDateValue(m_con, "SELECT Min(S.invDate) AS VATDate FROM Sales S WHERE S.vatRegID=? AND (S.vatRetID=0 OR S.vatRetID Is Null);", vatRegID)
            End If
            ' Merges the two minimums. If one side is "" the other is used. When both are set,
            ' CDate compares them, since both come back from GetTextFrmtDt as yyyy-MM-dd. Both
            ' empty returns "".
            Res = Dt1
            If (Res = "") Then
                Res = Dt2
            ElseIf (Dt2 <> "") Then
                If (CDate(Dt2) < CDate(Res)) Then
                    Res = Dt2
                End If
            End If

        Catch ex As Exception
            Throw ex
        End Try
        Return Res

    End Function

    ''' <summary>
    ''' Runs a single-parameter query and reads its VATDate column. Any error closes the reader and
    ''' returns "" instead of propagating.
    ''' </summary>
    Private Function GetDateValue(DB As OleDbConnection, Qry As String, vatRegID As Long) As String
        Dim DR As OleDbDataReader = Nothing
        Dim Res As String = ""

        Try
            Dim CmdLastRet As OleDbCommand = New OleDbCommand(Qry, DB)
            ' The value is the registration ID; the parameter name has no effect because OleDb
            ' binds by position.
            CmdLastRet.Parameters.AddWithValue("[vrID]", vatRegID)
            DR = CmdLastRet.ExecuteReader
            If DR.Read Then
                Res = GetTextFrmtDt(DR, "VATDate")
            End If
            DR.Close()
        Catch ex As Exception
            If DR IsNot Nothing Then
                DR.Close()
            End If
        End Try
        Return Res

    End Function


    ''' <summary>
    ''' Encrypts the access token, refresh token and expiry before storing them, and always sets the
    ''' HMRCAuth flag to True. The optional AuthDate update is a separate statement, so if it fails
    ''' the token update has already been applied.
    ''' </summary>
    Public Sub API_SaveKeys(R As API_Base, SetAuhtDate As Boolean)
        Try
            Dim E As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim Save As OleDbCommand = New OleDbCommand("UPDATE Senders SET EncAccessToken=?, EncRefreshToken=?, EncExpDateUTC=?, HMRCAuth=? WHERE sndrID=?", m_con)
            Save.Parameters.AddWithValue("[AccessToken]", Encrypt(E, R.AccessToken))
            Save.Parameters.AddWithValue("[RefreshToken]", Encrypt(E, R.RefreshToken))
            Save.Parameters.AddWithValue("[ExpDateUTC]", Encrypt(E, R.ExpDateUTC))
            Save.Parameters.AddWithValue("[HMRCAuth]", True)
            Save.Parameters.AddWithValue("[sndrID]", R.sndrID)
            Save.ExecuteNonQuery()
            If SetAuhtDate Then
                Dim SaveD As OleDbCommand = New OleDbCommand("UPDATE Senders SET AuthDate=? WHERE sndrID=?", m_con)
                SaveD.Parameters.AddWithValue("[AuthDate]", FormatXD(Now))
                SaveD.Parameters.AddWithValue("[sndrID]", R.sndrID)
                SaveD.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Stores the encrypted invitation ID on the VatRegs row and also inserts a row linking it to
    ''' the registration and sender. API_GetVRDets later searches that Invitation table.
    ''' </summary>
    Public Sub API_SaveInvitationID(R As API_AuthAgent, InvID As String)
        Try
            Dim E As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim Save As OleDbCommand = New OleDbCommand("UPDATE VatRegs SET EncInvID=? WHERE vrID=?", m_con)
            Save.Parameters.AddWithValue("[InvID]", Encrypt(E, InvID))
            Save.Parameters.AddWithValue("[vrID]", R.vrID)
            Save.ExecuteNonQuery()
            Dim CmdInv As OleDbCommand = New OleDbCommand("INSERT INTO Invitation(vatRegID, SndrID, InvitationID) VALUES(?, ?, ?);", m_con)
            CmdInv.Parameters.AddWithValue("[vatRegID]", R.vrID)
            CmdInv.Parameters.AddWithValue("[SndrID]", R.sndrID)
            CmdInv.Parameters.AddWithValue("[InvID]", Encrypt(E, InvID))
            CmdInv.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Both outputs are cleared first, so a missing invitation or any error leaves VRN and CompName
    ''' as "". Exceptions are swallowed.
    ''' </summary>
    Public Sub API_GetVRDets(InvID As String, ByRef VRN As String, ByRef CompName As String)
        VRN = ""
        CompName = ""
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim E As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")

            Dim CmdLastRet As OleDbCommand = New OleDbCommand("SELECT VatRegs.CompanyName, VatRegs.VRN FROM VatRegs INNER JOIN Invitation ON VatRegs.vrID = Invitation.vatRegID WHERE Invitation.InvitationID=[?];", m_con)
            ' The match is on the stored ciphertext, so a row is found only when Encrypt produces
            ' identical output for the same InvID as when it was saved.
            CmdLastRet.Parameters.AddWithValue("[InvID]", Encrypt(E, InvID))
            DR = CmdLastRet.ExecuteReader
            If DR.Read Then
                CompName = GetText(DR, "CompanyName")
                VRN = GetText(DR, "VRN")
            End If
            DR.Close()
        Catch ex As Exception
            If DR IsNot Nothing Then
                DR.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' True when any element of A satisfies V.IsMatch; FindIndex returns -1 when none does. The
    ''' matching rule itself belongs to strComp.
    ''' </summary>
    Protected Function IsInStr(V As strComp, A As String()) As Boolean
        Dim r As Integer = Array.FindIndex(A, New Predicate(Of String)(AddressOf V.IsMatch))

        Return If(r >= 0, True, False)
    End Function

    ''' <summary>
    ''' Totals the nine VAT boxes from the rows already allocated to return vrID. Every output is
    ''' reset to 0 first, so a vrID of 0 or less returns all zeros. Sums use the integer amounts as
    ''' decrypted.
    ''' </summary>
    Public Sub GetBoxAmtForVR(vrID As Long, ByRef Box1_VATSales As Long, ByRef Box2_VATAquisitions As Long, ByRef Box3_VATTotal As Long,
                              ByRef Box4_VATPurchases As Long, ByRef Box5_VATNet As Long, ByRef Box6_totalSales As Long, ByRef Box7_totalPurchases As Long,
                              ByRef Box8_totalSupplies As Long, ByRef Box9_totalAquisitions As Long, AdjBx1 As Long, AdjBx4 As Long)

        Dim vNet, vvat As Long
        Dim ECAcc As Boolean

        Box1_VATSales = 0
        Box2_VATAquisitions = 0
        Box3_VATTotal = 0
        Box4_VATPurchases = 0
        Box5_VATNet = 0
        Box6_totalSales = 0
        Box7_totalPurchases = 0
        Box8_totalSupplies = 0
        Box9_totalAquisitions = 0
        Dim E As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
        Dim DR As OleDbDataReader = Nothing
        Try
            If (vrID > 0) Then
                Dim CmdSale As OleDbCommand = New OleDbCommand("SELECT Sales.encVatAmt, Sales.encNetAmt, Sales.toECMbrState FROM Sales WHERE Sales.vatRetID=?;", m_con)
                CmdSale.Parameters.AddWithValue("[vrID]", vrID)
                DR = CmdSale.ExecuteReader()
                While (DR.Read)
                    vvat = GetLong(E, DR, "encVatAmt")
                    vNet = GetLong(E, DR, "encNetAmt")
                    ECAcc = GetBoolean(DR, "toECMbrState")
                    ' For example, a sale with VAT 2000 and net 10000 adds 2000 to Box1 and 10000
                    ' to Box6. The net also goes to Box8 when toECMbrState is set.
                    Box1_VATSales = Box1_VATSales + vvat
                    Box6_totalSales = Box6_totalSales + vNet
                    If (ECAcc) Then
                        Box8_totalSupplies = Box8_totalSupplies + vNet
                    End If
                End While
                ' The reader is closed and cleared before the next command, because the connection
                ' serves one open reader at a time. Clearing it also keeps the catch block from
                ' touching a reader that is already closed.
                DR.Close()
                DR = Nothing

                Dim CmdPurch As OleDbCommand = New OleDbCommand("SELECT Purchases.toECMbrState, Purchases.encRecVAT, Purchases.encNetAmt, Purchases.OverSeasServTxn, Purchases.encNonRecVAT FROM Purchases WHERE Purchases.vatRetID=?;", m_con)
                CmdPurch.Parameters.AddWithValue("[vrID]", vrID)
                DR = CmdPurch.ExecuteReader()
                While (DR.Read)
                    vNet = GetLong(E, DR, "encNetAmt")
                    vvat = GetLong(E, DR, "encRecvat")
                    ECAcc = GetBoolean(DR, "toECMbrState")
                    Dim OffAcc As Boolean = GetBoolean(DR, "OverSeasServTxn")
                    Dim uVat As Long = GetLong(E, DR, "encNonRecVAT")
                    Box7_totalPurchases = Box7_totalPurchases + vNet
                    Box4_VATPurchases = Box4_VATPurchases + vvat
                    ' For example, an EC purchase with recoverable VAT 300, non-recoverable VAT
                    ' 100 and net 2000 adds 400 to Box2 and 2000 to Box9, on top of 300 in Box4
                    ' and 2000 in Box7.
                    If (ECAcc) Then
                        Box2_VATAquisitions = Box2_VATAquisitions + (vvat + uVat)
                        Box9_totalAquisitions = Box9_totalAquisitions + vNet
                    End If
                    ' Overseas service purchases also count on the sales side: total VAT into Box1
                    ' and the net into Box6.
                    If (OffAcc) Then
                        Box1_VATSales = Box1_VATSales + (vvat + uVat)
                        Box6_totalSales = Box6_totalSales + vNet
                    End If
                End While
                DR.Close()
                DR = Nothing

                ' Box3 is taken after all rows are summed, with the AdjBx1 adjustment added. Box5
                ' is an absolute value, so Box3 1000 with Box4 1500 and no adjustment gives 500.
                Box3_VATTotal = Box1_VATSales + Box2_VATAquisitions + AdjBx1
                Box5_VATNet = Math.Abs(Box3_VATTotal - Box4_VATPurchases - AdjBx4)

                ' Truncate Amounts
                Box6_totalSales = TrucateLong(Box6_totalSales)
                ' Only Boxes 6 to 9 pass through TrucateLong; Boxes 1 to 5 keep their summed
                ' values.
                Box7_totalPurchases = TrucateLong(Box7_totalPurchases)
                Box8_totalSupplies = TrucateLong(Box8_totalSupplies)
                Box9_totalAquisitions = TrucateLong(Box9_totalAquisitions)
            End If

        Catch ex As Exception
            If DR IsNot Nothing Then
                DR.Close()
            End If

            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Same outputs as GetBoxAmtForVR, but each row's boxes are chosen by its TxnCode, not by the
    ''' EC and overseas flags. A code outside every list contributes nothing.
    ''' </summary>
    Public Sub GetBoxAmtForVRUseTxnCode(vrID As Long, ByRef Box1_VATSales As Long, ByRef Box2_VATAquisitions As Long, ByRef Box3_VATTotal As Long,
                              ByRef Box4_VATPurchases As Long, ByRef Box5_VATNet As Long, ByRef Box6_totalSales As Long, ByRef Box7_totalPurchases As Long,
                              ByRef Box8_totalSupplies As Long, ByRef Box9_totalAquisitions As Long, AdjBx1 As Long, AdjBx4 As Long)

        Dim vNet As Long

        Box1_VATSales = 0
        Box2_VATAquisitions = 0
        Box3_VATTotal = 0
        Box4_VATPurchases = 0
        Box5_VATNet = 0
        Box6_totalSales = 0
        Box7_totalPurchases = 0
        Box8_totalSupplies = 0
        Box9_totalAquisitions = 0
        Dim E As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
        Dim DR As OleDbDataReader = Nothing
        Try
            If (vrID > 0) Then
                Dim CmdSale As OleDbCommand = New OleDbCommand("SELECT Sales.encVatAmt, Sales.encNetAmt, Sales.TxnCode FROM Sales WHERE Sales.vatRetID=?;", m_con)
                CmdSale.Parameters.AddWithValue("[vrID]", vrID)
                DR = CmdSale.ExecuteReader()
                Dim TxnCode As String
                Dim vatAmt As Long
                Dim netAmt As Long
                Dim TxnCodeC As strComp
                While (DR.Read)
                    ' Codes are trimmed and upper-cased before matching, and a blank sales code is
                    ' treated as "SRS".
                    TxnCode = Trim(UCase(GetText(DR, "TxnCode")))
                    If (TxnCode = "") Then
                        TxnCode = "SRS"
                    End If

                    vatAmt = GetLong(E, DR, "encVatAmt")
                    netAmt = GetLong(E, DR, "encNetAmt")
                    TxnCodeC = New strComp(TxnCode)
                    If (IsInStr(TxnCodeC, {"SRS", "LRS"})) Then
                        Box1_VATSales = Box1_VATSales + vatAmt
                    End If

                    If (IsInStr(TxnCodeC, {"ZRS", "SRS", "LRS", "EXS", "EZS", "RCS", "EZG"})) Then
                        Box6_totalSales = Box6_totalSales + netAmt
                    End If
                    ' "EZG" is checked by plain equality. It therefore reaches Box8 here as well
                    ' as Box6 through the list above.
                    If (TxnCode = "EZG") Then
                        Box8_totalSupplies = Box8_totalSupplies + netAmt
                    End If

                End While
                DR.Close()
                DR = Nothing

                Dim CmdPurch As OleDbCommand = New OleDbCommand("SELECT Purchases.encRecVAT, Purchases.encNonRecVAT, Purchases.encNetAmt, Purchases.TxnCode FROM Purchases WHERE Purchases.vatRetID=?;", m_con)
                CmdPurch.Parameters.AddWithValue("[vrID]", vrID)
                DR = CmdPurch.ExecuteReader()
                While (DR.Read)
                    ' A blank purchase code defaults to "SRP", so it lands in Box4 and Box7 only.
                    Dim PurTxnCode As String = Trim(UCase(GetText(DR, "TxnCode")))
                    If (PurTxnCode = "") Then
                        PurTxnCode = "SRP"
                    End If
                    vNet = GetLong(E, DR, "encNetAmt")
                    Dim recVat As Long = GetLong(E, DR, "encRecvat")
                    Dim unRecVAT As Long = GetLong(E, DR, "encNonRecVAT")
                    Dim PurTxnCodeC As strComp = New strComp(PurTxnCode)
                    ' A code can fall into several lists. For example, "RSP" with recoverable 200,
                    ' non-recoverable 0 and net 1000 adds 200 to Box1 and to Box4, and 1000 to
                    ' Box6 and to Box7.
                    If (IsInStr(PurTxnCodeC, {"RCP", "RGP", "RSP"})) Then
                        Box1_VATSales = Box1_VATSales + (recVat + unRecVAT)
                    End If
                    If (PurTxnCode = "ESP") Then
                        Box2_VATAquisitions = Box2_VATAquisitions + (recVat + unRecVAT)
                    End If
                    If (IsInStr(PurTxnCodeC, {"ESP", "SRP", "LRP", "RCP", "RGP", "RSP"})) Then
                        Box4_VATPurchases = Box4_VATPurchases + recVat
                    End If
                    If (IsInStr(PurTxnCodeC, {"RGP", "RSP"})) Then
                        Box6_totalSales = Box6_totalSales + vNet
                    End If
                    If (IsInStr(PurTxnCodeC, {"ZRP", "SRP", "LRP", "EXP", "ESP", "EZP", "RCP", "RGP", "RSP"})) Then
                        Box7_totalPurchases = Box7_totalPurchases + vNet
                    End If
                    If (IsInStr(PurTxnCodeC, {"ESP", "EZP"})) Then
                        Box9_totalAquisitions = Box9_totalAquisitions + vNet
                    End If
                End While
                DR.Close()
                DR = Nothing
                ' The final steps match GetBoxAmtForVR: adjustments are applied, Box5 is taken as
                ' an absolute value, and Boxes 6 to 9 are passed through TrucateLong.
                Box3_VATTotal = Box1_VATSales + Box2_VATAquisitions + AdjBx1
                Box5_VATNet = Math.Abs(Box3_VATTotal - Box4_VATPurchases - AdjBx4)

                ' Truncate Amounts
                Box6_totalSales = TrucateLong(Box6_totalSales)
                Box7_totalPurchases = TrucateLong(Box7_totalPurchases)
                Box8_totalSupplies = TrucateLong(Box8_totalSupplies)
                Box9_totalAquisitions = TrucateLong(Box9_totalAquisitions)
            End If

        Catch ex As Exception
            If DR IsNot Nothing Then
                DR.Close()
            End If

            Throw ex
        End Try


    End Sub

    ''' <summary>
    ''' Marks the return as submitted with today's date. Optional text fields go through AddToCmd,
    ''' so Nothing or "" is stored as NULL, after If(...,"") turns Nothing into "".
    ''' </summary>
    Public Sub API_SaveVATRet(R As API_VATRetData)
        Try
            Dim E As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim Save As OleDbCommand = New OleDbCommand("UPDATE VATReturns SET IsSubmitted=?, SubmittedDate=?, PeriodKey=?, ProcessingDate=?, PaymentIndicator=?, formBundleNumber=?, chargeRefNumber=?, IsMTDSub=? WHERE vatRetID=?", m_con)
            Save.Parameters.AddWithValue("[IsSubmitted]", True)
            Save.Parameters.AddWithValue("[SubmittedDate]", Format(Now(), "yyyy-MM-dd"))
            AddToCmd(Save, "[PeriodKey]", R.PeriodKey)
            AddToCmd(Save, "[ProcessingDate]", R.ProcessingDate)
            AddToCmd(Save, "[PaymentIndiccator]", If(R.PaymentIndicator, ""))
            AddToCmd(Save, "[formBundleNumber]", If(R.formBundleNumber, ""))
            AddToCmd(Save, "[chargeRefNumber]", If(R.chargeRefNumber, ""))
            Save.Parameters.AddWithValue("[IsMTDSub]", True)
            ' The vatRetID parameter is added last to match the final ? in the WHERE clause, since
            ' binding is positional.
            Save.Parameters.AddWithValue("[vatRetID]", R.retID)
            Save.ExecuteNonQuery()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub


    ''' <summary>
    ''' Builds the UPDATE of the VATReturns row with SQLBuilder rather than a fixed statement. The
    ''' command runs only when SB.Count is above zero.
    ''' </summary>
    Public Sub API_SaveVATRetWithExtDate(R As API_VATRetData, Dta As ResData)
        Try
            Dim SB As SQLBuilder = New SQLBuilder()
            SB.TableName = "VATReturns"
            SB.IDName = "vatRetID"
            SB.IDValue = R.retID
            SB.IsInsert = False
            SB.AddB("IsSubmitted", True, True)
            SB.AddD("SubmittedDate", Format(Now(), "yyyy-MM-dd"), True)
            SB.Add("PeriodKey", R.PeriodKey, True)
            SB.AddB("IsMTDSub", False, True)
            SB.AddD("PaytDueDate", Dta.PaymentDueDate, True)
            SB.Add("VATDecRef", Dta.VATDeclarationReference, True)
            SB.Add("PaytNotNarr", Dta.PaymentNotificationNarrative, True)
            SB.AddNDec("NetVATDue", Dta.NetVAT, True)
            SB.AddB("NilPaytInd", Dta.NilPaymentIndicator, True)
            SB.AddB("RepaytInd", Dta.RepaymentIndicator, True)
            SB.AddD("DDColDate", Dta.DirectDebitCollectionDate, True)
            SB.Add("DDInstrStat", Dta.PaymentRequestDirectDebitInstructionStatus, True)
            SB.AddNDec("AASBalPayt", Dta.AASBalancingPayment, True)
            SB.Add("InfNotNarr", Dta.InformationNotificationNarrative, True)
            Dim Save As OleDbCommand = New OleDbCommand(SB.BuildStatement(), m_con)
            SB.SetParameters(Save)
            If (SB.Count > 0) Then
                Save.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' VB treats Nothing as equal to "", so both a null and an empty string are bound as DBNull.
    ''' </summary>
    Private Sub AddToCmd(ByRef Cmd As OleDbCommand, Nm As String, Vl As String)
        If (Vl = "") Then
            Cmd.Parameters.AddWithValue(Nm, DBNull.Value)
        Else
            Cmd.Parameters.AddWithValue(Nm, Vl)
        End If

    End Sub

End Class
