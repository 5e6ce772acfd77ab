' Handles persistence for senders, VAT registrations, VAT returns and sales, all over the shared
' OleDb connection m_con. Senders are removed outright, or only flagged IsDeleted when submissions
' still reference them. Returns and sales are read row by row into their objects, which then call
' SetOrigs. On save, SQLBuilder is given each column with its Touched flag. Text and money columns
' are encrypted on save and decrypted on load with the same Encryptor key, and inserts read their
' new key with IDENTITY on m_con straight after executing. Error handling differs per method: a
' message string, a ShowErr dialog, or a rethrow.
Imports System.Data.OleDb
Imports LandaVioClass
Imports VATProTypes

Partial Public Class DataConnection

#Region "Senders"

    ''' <summary>
    ''' Msg comes back empty on success, or holds either a refusal message or the exception text, so
    ''' callers must test Msg rather than catch. A sender referenced by any VAT registration is
    ''' refused. One with submissions is only flagged IsDeleted, and one with neither is physically
    ''' deleted.
    ''' </summary>
    Sub DeleteSenderRec(ByRef VR As SenderRec, ByRef Msg As String)
        Try
            Msg = ""
            ' The registration check runs first, so a sender that has both registrations and
            ' submissions is neither flagged nor deleted.
            If NoVatRegForSender(m_con, VR.sndrID) > 0 Then
                Msg = "Unable to delete this record as it is connected to one or more VAT Registration records." & vbCrLf & vbCrLf & "To delete this record first remove it from the VAT Registration records and then try again."
            Else
                ' Flagging instead of deleting keeps the Senders row, so submission rows that
                ' point at this sndrID still find it.
                If NoSubsForSender(m_con, VR.sndrID) > 0 Then
                    Dim Cmd As New OleDbCommand("UPDATE Senders SET IsDeleted =True WHERE (((Senders.sndrID)=?));", m_con)
                    Cmd.Parameters.AddWithValue("[sndrID]", VR.sndrID)
                    Cmd.ExecuteNonQuery()
                Else
                    Dim Cmd As New OleDbCommand("DELETE * FROM Senders WHERE (((Senders.sndrID)=?));", m_con)
                    Cmd.Parameters.AddWithValue("[sndrID]", VR.sndrID)
                    Cmd.ExecuteNonQuery()
                End If
            End If
        Catch ex As Exception
            Msg = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the row unconditionally, with no check of VatRegs or submissions, so the caller is
    ''' responsible for any rows that still refer to this sndrID. Failures propagate to the caller.
    ''' </summary>
    Sub DeleteSenderRecOnID(SndrID As Long)
        Try
            Dim Cmd As New OleDbCommand("DELETE * FROM Senders WHERE (((Senders.sndrID)=?));", m_con)
            Cmd.Parameters.AddWithValue("[sndrID]", SndrID)
            Cmd.ExecuteNonQuery()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Sub DeleteAllSenders()
        Try
            ' VatRegs are unlinked before the delete. Reversing the two statements would leave
            ' registrations holding sndrID values of rows that no longer exist.
            RunQuery(m_con, "UPDATE VatRegs SET sndrID=NULL", Nothing)
            RunQuery(m_con, "DELETE * FROM Senders", Nothing)
        Catch ex As Exception
            Throw
        End Try
    End Sub


    ''' <summary>
    ''' Only the ID returned by GetSndrIDForExtRef decides between flagging and deleting. Both
    ''' statements then match on ExtRef, so every Senders row with that ExtRef is affected. Unlike
    ''' DeleteSenderRec, linked VAT registrations are not checked here.
    ''' </summary>
    Sub DeleteSenderExtRef(ExtRef As String)
        Try

            Dim ID As Long = GetSndrIDForExtRef(ExtRef)
            If NoSubsForSender(m_con, ID) > 0 Then
                Dim Cmd As New OleDbCommand("UPDATE Senders SET IsDeleted =True WHERE (((Senders.ExtRef)=?));", m_con)
                Cmd.Parameters.AddWithValue("[ExtRef]", ExtRef)
                Cmd.ExecuteNonQuery()
            Else
                Dim Cmd As New OleDbCommand("DELETE * FROM Senders WHERE (((Senders.ExtRef)=?));", m_con)
                Cmd.Parameters.AddWithValue("[ExtRef]", ExtRef)
                Cmd.ExecuteNonQuery()
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub

#End Region

#Region "VATReg"

    ''' <summary>
    ''' Resolves a registration in three steps. First comes an exact VRN and sndrID match, whose
    ''' CompanyName is refreshed when one is given. Next is a row with the same VRN under any
    ''' sender, which is moved to sndrID. Otherwise a new row is inserted. Example: vrn "123",
    ''' sndrID 5, no existing rows gives an insert named "API - 123" and its new vrID. On an
    ''' exception the error and stack trace are shown, and the function returns 0 because GetVRID is
    ''' never assigned.
    ''' </summary>
    Public Function GetVRID(vrn As String, sndrID As Long, CompanyName As String) As Long
        Dim ID As Long = 0
        Try
            ID = cLongS(GetValue(m_con, "SELECT vrID FROM VatRegs WHERE VRN=? AND sndrID=?", New Object() {vrn, sndrID}, "vrID"))
            ' Any result that is not a positive key is treated as no match.
            If ID <= 0 Then
                ID = cLongS(GetValue(m_con, "SELECT vrID FROM VatRegs WHERE VRN=?", New Object() {vrn}, "vrID"))
                If ID > 0 Then
                    ' An empty CompanyName leaves the stored name unchanged rather than blanking
                    ' it.
                    If CompanyName <> "" Then
                        RunQuery(m_con, "UPDATE VatRegs SET CompanyName=? WHERE vrID=?", CompanyName, ID)
                    End If
                    ' Re-pointing sndrID takes the registration away from whichever sender held it
                    ' before.
                    RunQuery(m_con, "UPDATE VatRegs SET sndrID=? WHERE vrID=?", sndrID, ID)
                Else
                    Dim CN As String = CompanyName
                    ' The fallback name is built only for new rows; existing rows keep their
                    ' stored name.
                    If CN = "" Then CN = "API - " & vrn
                    RunQuery(m_con, "INSERT INTO VatRegs(CompanyName, VRN, sndrID) VALUES(?, ?, ?)", CN, vrn, sndrID)
                    ' IDENTITY returns the last ID generated on this connection, so it must
                    ' run straight after the INSERT, before any other insert on m_con.
                    ID = CLng(IDENTITY(m_con))
                End If
                GetVRID = ID
            Else
                If CompanyName <> "" Then
                    RunQuery(m_con, "UPDATE VatRegs SET CompanyName=? WHERE vrID=?", CompanyName, ID)
                End If
                GetVRID = ID
            End If
        Catch ex As Exception
            ShowErr(ex)
            MsgBox(ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when vrID is not positive, when no row is found, or after an error, which is
    ''' reported through ShowErr. The reader is closed on both the normal and the error path.
    ''' </summary>
    Function Get_VRNForReg(vrID As Long) As String
        Get_VRNForReg = ""
        Dim DR As OleDbDataReader = Nothing
        Try
            If vrID > 0 Then
                DR = VatRegRec(m_con, vrID)
                If DR.Read Then
                    Get_VRNForReg = GetTextTest(DR, "VRN")
                End If
                DR.Close()
            End If
        Catch ex As Exception
            If Not DR Is Nothing Then DR.Close()
            ShowErr(ex)
        End Try
    End Function


    ''' <summary>
    ''' Has the same shape as Get_VRNForReg, but fetches its row through VatRegRecForVatRet, so the
    ''' meaning of vrID is set by that query.
    ''' </summary>
    Function Get_VRNForReturn(vrID As Long) As String
        Get_VRNForReturn = ""
        Dim DR As OleDbDataReader = Nothing
        Try
            If vrID > 0 Then
                DR = VatRegRecForVatRet(m_con, vrID)
                If DR.Read Then
                    Get_VRNForReturn = GetTextTest(DR, "VRN")
                End If
                DR.Close()
            End If
        Catch ex As Exception
            If Not DR Is Nothing Then DR.Close()
            ShowErr(ex)
        End Try
    End Function

#End Region

#Region "VAT Return"

    ''' <summary>
    ''' Returns a new object initialised by InitNew when vrID is not positive or no row matches, so
    ''' a missing return looks like a blank one. Nothing is returned only after an error, which has
    ''' already been shown to the user.
    ''' </summary>
    Function GetVatRet(vrID As Long) As VATReturn
        Dim Vrr As New VATReturn
        Dim DR As OleDbDataReader = Nothing
        Try
            If vrID > 0 Then
                DR = VatRetRec(m_con, vrID)
                If DR.Read Then
                    LoadVRRecFromDR(Vrr, DR)
                Else
                    Vrr.InitNew()
                End If
                DR.Close()
            Else
                Vrr.InitNew()
            End If
            GetVatRet = Vrr
        Catch ex As Exception
            If Not DR Is Nothing Then DR.Close()
            ShowErr(ex)
            GetVatRet = Nothing
        End Try
    End Function


    ''' <summary>
    ''' Unlike GetVatRet, this returns Nothing when no row matches. Callers must therefore test for
    ''' Nothing rather than a blank object. The function name doubles as the local result variable.
    ''' </summary>
    Function GetVatRetForDate(vatRegID As Long, Dt As Date) As VATReturn
        GetVatRetForDate = Nothing

        Dim DR As OleDbDataReader = Nothing
        Try
            If vatRegID > 0 Then
                DR = VatRetRecForLinking(m_con, vatRegID, Dt)
                If DR.Read Then
                    GetVatRetForDate = New VATReturn
                    LoadVRRecFromDR(GetVatRetForDate, DR)
                End If
                DR.Close()
            End If

        Catch ex As Exception
            If Not DR Is Nothing Then DR.Close()
            ShowErr(ex)
            GetVatRetForDate = Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds an INSERT when vatRetID is not positive, otherwise an UPDATE keyed on vatRetID. Each
    ''' column is passed with its Touched flag to SQLBuilder. ret is ByRef so an insert can write
    ''' the new vatRetID back into it. Returns False on error, and VerBose False suppresses the
    ''' error dialog, which suits batch callers.
    ''' </summary>
    Function SaveVATRet(ByRef ret As VATReturn, Optional VerBose As Boolean = True) As Boolean
        Try
            Dim Encryptor As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim MyBuilder As New SQLBuilder
            MyBuilder.TableName = "VATREturns"
            MyBuilder.IDName = "vatRetID"
            MyBuilder.IDValue = ret.vatRetID
            MyBuilder.IsInsert = (ret.vatRetID <= 0)

            MyBuilder.Add("vatRegistrationID", ret.vatRegistrationID, ret.Touched_vatRegistrationID)
            MyBuilder.AddD("periodEndDate", ret.periodEndDate, ret.Touched_periodEndDate)
            MyBuilder.AddD("periodStartDate", ret.periodStartDate, ret.Touched_periodStartDate)
            MyBuilder.AddD("returnDueDate", ret.returnDueDate, ret.Touched_returnDueDate)
            ' Every enc-prefixed column written here must be decrypted by LoadVRRecFromDR with the
            ' same key. Changing the key or a column list on one side only makes stored values
            ' unreadable.
            MyBuilder.Add("encnotes", Encrypt(Encryptor, ret.notes), ret.Touched_notes)

            MyBuilder.Add("encVATSales", EncryptDecimal(Encryptor, ret.VATSales), ret.Touched_VATSales)
            MyBuilder.Add("encVATAquisitions", EncryptDecimal(Encryptor, ret.VATAquisitions), ret.Touched_VATAquisitions)
            MyBuilder.Add("encVATTotal", EncryptDecimal(Encryptor, ret.VATTotal), ret.Touched_VATTotal)
            MyBuilder.Add("encVATPurchases", EncryptDecimal(Encryptor, ret.VATPurchases), ret.Touched_VATPurchases)
            MyBuilder.Add("encVATNet", EncryptDecimal(Encryptor, ret.VATNet), ret.Touched_VATNet)
            MyBuilder.Add("enctotalSales", EncryptDecimal(Encryptor, ret.totalSales), ret.Touched_totalSales)
            MyBuilder.Add("enctotalPurchases", EncryptDecimal(Encryptor, ret.totalPurchases), ret.Touched_totalPurchases)
            MyBuilder.Add("enctotalSupplies", EncryptDecimal(Encryptor, ret.totalSupplies), ret.Touched_totalSupplies)
            MyBuilder.Add("enctotalAquisitions", EncryptDecimal(Encryptor, ret.totalAquisitions), ret.Touched_totalAquisitions)
            MyBuilder.Add("encAdjVATSales", EncryptDecimal(Encryptor, ret.AdjVATSales), ret.Touched_AdjVATSales)
            MyBuilder.Add("encAdjVATPurchases", EncryptDecimal(Encryptor, ret.AdjVATPurchases), ret.Touched_AdjVATPurchases)
            MyBuilder.Add("encAdjTotalSales", EncryptDecimal(Encryptor, ret.AdjTotalSales), ret.Touched_AdjTotalSales)
            MyBuilder.Add("encAdjTotalPurchases", EncryptDecimal(Encryptor, ret.AdjTotalPurchases), ret.Touched_AdjTotalPurchases)
            MyBuilder.Add("encActVATSales", EncryptDecimal(Encryptor, ret.ActVATSales), ret.Touched_ActVATSales)
            MyBuilder.Add("encActVATPurchases", EncryptDecimal(Encryptor, ret.ActVATPurchases), ret.Touched_ActVATPurchases)
            MyBuilder.Add("encActTotalSales", EncryptDecimal(Encryptor, ret.ActTotalSales), ret.Touched_ActTotalSales)
            MyBuilder.Add("encActTotalPurchases", EncryptDecimal(Encryptor, ret.ActTotalPurchases), ret.Touched_ActTotalPurchases)

            ' Dates, booleans and numbers go through AddD, AddB and AddN or AddNDec, so the
            ' builder can parameterise them by type.
            MyBuilder.AddD("submittedDate", ret.submittedDate, ret.Touched_submittedDate)
            MyBuilder.AddB("calcVatTots", ret.calcVatTots, ret.Touched_calcVatTots)
            MyBuilder.AddB("IsSubmitted", ret.IsSubmitted, ret.Touched_IsSubmitted)

            MyBuilder.AddD("processingDate", ret.processingDate, ret.Touched_processingDate)
            MyBuilder.Add("PaymentIndicator", ret.PaymentIndicator, ret.Touched_PaymentIndicator)
            MyBuilder.Add("formBundleNumber", ret.formBundleNumber, ret.Touched_formBundleNumber)
            MyBuilder.Add("chargeRefNumber", ret.chargeRefNumber, ret.Touched_chargeRefNumber)
            MyBuilder.Add("PeriodKey", ret.PeriodKey, ret.Touched_PeriodKey)
            MyBuilder.Add("Status", ret.Status, ret.Touched_Status)
            MyBuilder.AddB("IsMTDSub", ret.IsMTDSub, ret.Touched_IsMTDSub)
            MyBuilder.AddD("PaytDueDate", ret.PaytDueDate, ret.Touched_PaytDueDate)
            MyBuilder.Add("VATDecRef", ret.VATDecRef, ret.Touched_VATDecRef)
            MyBuilder.Add("PaytNotNarr", ret.PaytNotNarr, ret.Touched_PaytNotNarr)
            ' NetVATDue and AASBalPayt are stored unencrypted through AddNDec, matching the plain
            ' GetDecimal reads in LoadVRRecFromDR.
            MyBuilder.AddNDec("NetVATDue", ret.NetVATDue, ret.Touched_NetVATDue)
            MyBuilder.AddB("NilPaytInd", ret.NilPaytInd, ret.Touched_NilPaytInd)
            MyBuilder.AddB("RepaytInd", ret.RepaytInd, ret.Touched_RepaytInd)
            MyBuilder.AddD("DDColDate", ret.DDColDate, ret.Touched_DDColDate)
            MyBuilder.Add("DDInstrStat", ret.DDInstrStat, ret.Touched_DDInstrStat)
            MyBuilder.AddNDec("AASBalPayt", ret.AASBalPayt, ret.Touched_AASBalPayt)
            MyBuilder.Add("InfNotNarr", ret.InfNotNarr, ret.Touched_InfNotNarr)

            MyBuilder.AddN("ImportID", ret.ImportID, ret.Touched_ImportID)
            MyBuilder.Add("EncAdjReason", Encrypt(Encryptor, ret.AdjReason), ret.Touched_AdjReason)

            Dim Cmd As New OleDbCommand(MyBuilder.BuildStatement, m_con)
            MyBuilder.SetParameters(Cmd)

            ' An update with a Count of zero skips the database entirely but still reaches
            ' SetOrigs and returns True.
            If MyBuilder.IsInsert OrElse MyBuilder.Count > 0 Then
                Cmd.ExecuteNonQuery()
                If MyBuilder.IsInsert Then
                    ' Read straight after ExecuteNonQuery on m_con, for the same reason given in
                    ' GetVRID.
                    ret.vatRetID = cLongS(IDENTITY(m_con))
                End If
            End If
            ' SetOrigs runs on every successful path, including the skipped update, just as
            ' LoadVRRecFromDR calls it after reading a row.
            ret.SetOrigs()
            SaveVATRet = True
        Catch ex As Exception
            If VerBose Then
                ShowErr(ex)
            End If
            SaveVATRet = False
        End Try
    End Function

    ''' <summary>
    ''' Sales and Purchases rows are unlinked before the return row is deleted, so they survive and
    ''' can be attached to another return. The three statements run without a transaction, so a
    ''' failure partway leaves the earlier ones applied. On error the function returns its default
    ''' False after ShowErr.
    ''' </summary>
    Function DeleteVATRet(ByRef vr As VATReturn) As Boolean
        Try
            Dim Cmd1 As New OleDbCommand("UPDATE Sales SET Sales.vatRetID=NULL WHERE Sales.vatRetID=?;", m_con)
            Cmd1.Parameters.AddWithValue("[vatRetID]", vr.vatRetID)
            Cmd1.ExecuteNonQuery()
            Dim Cmd2 As New OleDbCommand("UPDATE Purchases SET Purchases.vatRetID=NULL WHERE Purchases.vatRetID=?;", m_con)
            Cmd2.Parameters.AddWithValue("[vatRetID]", vr.vatRetID)
            Cmd2.ExecuteNonQuery()
            Dim cmd As New OleDbCommand("DELETE * FROM VATReturns WHERE (((VATReturns.vatRetID)=?));", m_con)
            cmd.Parameters.AddWithValue("[vatRetID]", vr.vatRetID)
            cmd.ExecuteNonQuery()
            DeleteVATRet = True
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Function

    ''' <summary>
    ''' Deletes the Submission rows first and then the return. Unlike DeleteVATRet it does not
    ''' unlink Sales or Purchases, and on error it returns False after ShowErr.
    ''' </summary>
    Function DeleteVATRetForAPI(retID As Long) As Boolean
        Try
            Dim cmd1 As New OleDbCommand("DELETE * FROM Submission WHERE (((Submission.vatRetID)=?));", m_con)
            cmd1.Parameters.AddWithValue("[vatRetID]", retID)
            cmd1.ExecuteNonQuery()
            Dim cmd As New OleDbCommand("DELETE * FROM VATReturns WHERE (((VATReturns.vatRetID)=?));", m_con)
            cmd.Parameters.AddWithValue("[vatRetID]", retID)
            cmd.ExecuteNonQuery()
            DeleteVATRetForAPI = True
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Function

#End Region

#Region "Vat Returns"

    ''' <summary>
    ''' Copies the reader's current row into ret. The caller must already have called Read and
    ''' remains responsible for closing DR. Dates arrive as yyyy-MM-dd text through GetTextFrmt, and
    ''' every enc-prefixed column is decrypted. The field list must stay in step with SaveVATRet.
    ''' </summary>
    Private Sub LoadVRRecFromDR(ByRef ret As VATReturn, DR As OleDbDataReader)
        Dim Encryptor As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
        ' vatRetID is taken from the row here, whereas GetSales sets its key from the argument.
        ret.vatRetID = cLongS(GetTextTest(DR, "vatRetID"))
        ret.vatRegistrationID = GetTextTest(DR, "vatRegistrationID")

        ret.periodEndDate = GetTextFrmt(DR, "periodEndDate", "yyyy-MM-dd")
        ret.periodStartDate = GetTextFrmt(DR, "periodStartDate", "yyyy-MM-dd")
        ret.returnDueDate = GetTextFrmt(DR, "returnDueDate", "yyyy-MM-dd")

        ret.notes = Decrypt(Encryptor, GetTextTest(DR, "encnotes"))

        ret.VATSales = GetDecimalDec(Encryptor, DR, "encVATSales")
        ret.VATAquisitions = GetDecimalDec(Encryptor, DR, "encVATAquisitions")
        ret.VATTotal = GetDecimalDec(Encryptor, DR, "encVATTotal")
        ret.VATPurchases = GetDecimalDec(Encryptor, DR, "encVATPurchases")
        ret.VATNet = GetDecimalDec(Encryptor, DR, "encVATNet")
        ret.totalSales = GetDecimalDec(Encryptor, DR, "enctotalSales")
        ret.totalPurchases = GetDecimalDec(Encryptor, DR, "enctotalPurchases")
        ret.totalSupplies = GetDecimalDec(Encryptor, DR, "enctotalSupplies")
        ret.totalAquisitions = GetDecimalDec(Encryptor, DR, "enctotalAquisitions")

        ret.AdjVATSales = GetDecimalDec(Encryptor, DR, "encAdjVATSales")
        ret.AdjVATPurchases = GetDecimalDec(Encryptor, DR, "encAdjVATPurchases")
        ret.AdjTotalSales = GetDecimalDec(Encryptor, DR, "encAdjTotalSales")
        ret.AdjTotalPurchases = GetDecimalDec(Encryptor, DR, "encAdjTotalPurchases")

        ret.ActVATSales = GetDecimalDec(Encryptor, DR, "encActVATSales")
        ret.ActVATPurchases = GetDecimalDec(Encryptor, DR, "encActVATPurchases")
        ret.ActTotalSales = GetDecimalDec(Encryptor, DR, "encActTotalSales")
        ret.ActTotalPurchases = GetDecimalDec(Encryptor, DR, "encActTotalPurchases")

        ret.submittedDate = GetTextFrmt(DR, "submittedDate", "yyyy-MM-dd")
        ret.calcVatTots = GetTextBoolean(DR, "calcVatTots")
        ret.IsSubmitted = GetTextBoolean(DR, "IsSubmitted")

        ret.processingDate = GetTextFrmt(DR, "processingDate", "yyyy-MM-dd")
        ret.PaymentIndicator = GetText(DR, "PaymentIndicator")
        ret.formBundleNumber = GetText(DR, "formBundleNumber")
        ret.chargeRefNumber = GetText(DR, "chargeRefNumber")
        ret.PeriodKey = GetText(DR, "PeriodKey")
        ret.Status = GetText(DR, "Status")
        ret.IsMTDSub = GetTextBoolean(DR, "IsMTDSub")
        ret.PaytDueDate = GetTextFrmt(DR, "PaytDueDate", "yyyy-MM-dd")
        ret.VATDecRef = GetText(DR, "VATDecRef")
        ret.PaytNotNarr = GetText(DR, "PaytNotNarr")
        ' These two amounts are read as plain decimals because SaveVATRet writes them unencrypted.
        ret.NetVATDue = GetDecimal(DR, "NetVATDue")
        ret.NilPaytInd = GetTextBoolean(DR, "NilPaytInd")
        ret.RepaytInd = GetTextBoolean(DR, "RepaytInd")
        ret.DDColDate = GetTextFrmt(DR, "DDColDate", "yyyy-MM-dd")
        ret.DDInstrStat = GetText(DR, "DDInstrStat")
        ret.AASBalPayt = GetDecimal(DR, "AASBalPayt")
        ret.InfNotNarr = GetText(DR, "InfNotNarr")

        ret.ImportID = GetText(DR, "importID")
        ret.AdjReason = Decrypt(Encryptor, GetTextTest(DR, "EncAdjReason"))

        ' Calling SetOrigs last means the values just loaded count as the saved state before the
        ' caller edits anything.
        Call ret.SetOrigs()
    End Sub

#End Region

#Region "Sales & Purchases"

    ''' <summary>
    ''' Follows the GetVatRet pattern: InitNew for a salesID that is not positive or has no matching
    ''' row. Errors are rethrown after closing the reader instead of being shown, so callers must
    ''' handle them.
    ''' </summary>
    Public Function GetSales(salesID As Long) As Sales
        Dim MySales As New Sales
        Dim DR As OleDbDataReader = Nothing
        Try
            Dim Encryptor As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If salesID > 0 Then
                DR = SalesRec(m_con, salesID)

                If DR.Read Then
                    ' The key is copied from the argument rather than read from the row.
                    MySales.salesID = salesID
                    MySales.vatRegID = GetTextTest(DR, "vatRegID")
                    MySales.vatRetID = GetTextTest(DR, "vatRetID")
                    MySales.InvoiceNo = GetTextTest(DR, "InvoiceNo")

                    ' Description, notes and the three amounts are decrypted here. They must match
                    ' the columns that SaveSales encrypts.
                    MySales.salesDesc = GetTextDec(Encryptor, DR, "encsalesDesc")
                    MySales.invDate = GetTextFrmt(DR, "invDate", "yyyy-MM-dd")
                    MySales.netAmt = GetDecimalDec(Encryptor, DR, "encnetAmt")
                    MySales.vatAmt = GetDecimalDec(Encryptor, DR, "encvatAmt")
                    MySales.grossAmt = GetDecimalDec(Encryptor, DR, "encgrossAmt")
                    MySales.vatRate = GetTextTest(DR, "vatRate")
                    MySales.salesNotes = GetTextDec(Encryptor, DR, "encsalesNotes")
                    MySales.toECMbrState = GetTextBoolean(DR, "toECMbrState")
                    MySales.PaytDate = GetTextFrmt(DR, "PaytDate", "yyyy-MM-dd")

                    MySales.ImportID = GetText(DR, "importID")
                    MySales.TxnCode = GetText(DR, "TxnCode")
                    Call MySales.SetOrigs()
                Else
                    MySales.InitNew()
                End If
                DR.Close()
            Else
                MySales.InitNew()
            End If
            GetSales = MySales
        Catch ex As Exception
            If Not DR Is Nothing Then DR.Close()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Mirrors SaveVATRet: INSERT when salesID is not positive, otherwise an UPDATE of the columns
    ''' passed with their Touched flags. Any error is rethrown, so the function either returns True
    ''' or throws; it never returns False.
    ''' </summary>
    Public Function SaveSales(ByRef sales As Sales) As Boolean
        Try
            Dim Encryptor As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim MyBuilder As New SQLBuilder
            MyBuilder.TableName = "Sales"
            MyBuilder.IDName = "salesID"
            MyBuilder.IDValue = sales.salesID
            MyBuilder.IsInsert = (sales.salesID <= 0)

            ' vatRegID, vatRetID, vatRate and ImportID are added as numbers, while SaveVATRet adds
            ' its ImportID the same way.
            MyBuilder.AddN("vatRegID", sales.vatRegID, sales.Touched_vatRegID)
            MyBuilder.AddN("vatRetID", sales.vatRetID, sales.Touched_vatRetID)
            MyBuilder.Add("InvoiceNo", sales.InvoiceNo, sales.Touched_InvoiceNo)

            MyBuilder.Add("encsalesDesc", Encrypt(Encryptor, sales.salesDesc), sales.Touched_salesDesc)
            ' Both dates pass through FormatXD before AddD. SaveVATRet, by contrast, hands its
            ' dates to AddD directly.
            MyBuilder.AddD("invDate", FormatXD(sales.invDate), sales.Touched_invDate)
            MyBuilder.Add("encnetAmt", EncryptDecimal(Encryptor, sales.netAmt), sales.Touched_netAmt)
            MyBuilder.Add("encvatAmt", EncryptDecimal(Encryptor, sales.vatAmt), sales.Touched_vatAmt)
            MyBuilder.Add("encgrossAmt", EncryptDecimal(Encryptor, sales.grossAmt), sales.Touched_grossAmt)
            MyBuilder.AddN("vatRate", sales.vatRate, sales.Touched_vatRate)
            MyBuilder.Add("encsalesNotes", Encrypt(Encryptor, sales.salesNotes), sales.Touched_salesNotes)
            MyBuilder.AddB("toECMbrState", sales.toECMbrState, sales.Touched_toECMbrState)
            MyBuilder.AddD("PaytDate", FormatXD(sales.PaytDate), sales.Touched_PaytDate)

            MyBuilder.AddN("ImportID", sales.ImportID, sales.Touched_ImportID)
            MyBuilder.Add("TxnCode", sales.TxnCode, sales.Touched_TxnCode)

            Dim Cmd As New OleDbCommand(MyBuilder.BuildStatement, m_con)
            MyBuilder.SetParameters(Cmd)

            If MyBuilder.IsInsert OrElse MyBuilder.Count > 0 Then
                Cmd.ExecuteNonQuery()
                If MyBuilder.IsInsert Then
                    ' The new key is read on m_con immediately after the insert and written back
                    ' through the ByRef argument.
                    sales.salesID = cLongS(IDENTITY(m_con))
                End If
            End If
            ' SetOrigs runs even when the update was skipped because nothing was touched.
            Call sales.SetOrigs()
            SaveSales = True
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

End Class
