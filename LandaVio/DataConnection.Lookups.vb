' Lookup helpers for the DataConnection class that read VAT registration, sender and add-in rows
' through OleDb readers. They either fill WinForms combo and list boxes with Lists.ListFld
' caption/ID pairs, build a dictionary, or return a single value or a filled record. Each method
' opens a reader from a query helper, walks the rows and closes the reader on both the normal and
' the exception path. Error handling differs by method: some report through ShowErr and carry on,
' some rethrow, and some swallow the error and return a default. Methods that read encrypted
' columns build a fresh Encryptor on each call and decrypt field by field.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports LandaVioClass
Imports VATProTypes

Partial Public Class DataConnection

    ''' <summary>
    ''' Loads every VAT registration into the combo as a caption/vrID pair; excDereg is passed
    ''' straight to VATRegs to filter the rows, and both text filters are left empty.
    ''' </summary>
    Public Sub PopulateRegCB(ByRef cb As ComboBox, Optional ByRef AutoSel As Boolean = True, Optional ByVal excDereg As Boolean = False)
        Dim i As Integer = 0
        ' Clearing first means repeated calls replace the items rather than append to them.
        cb.Items.Clear()
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = VATRegs(m_con, "", "", excDereg)
            While rdr.Read
                ' i counts rows read, so inserting at i - 1 always appends and keeps the reader's
                ' order; the third GetTextTest argument is the fallback caption, e.g. "VAT reg 2"
                ' for the second row.
                i += 1
                cb.Items.Insert(i - 1, New Lists.ListFld(GetTextTest(rdr, "CompanyName", "VAT reg " & CStr(i)), cLongS(GetTextTest(rdr, "vrID"))))
            End While
            rdr.Close()
        Catch ex As Exception
            ' On failure the reader is closed and the error shown; any items added before the
            ' failure stay in the combo.
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try

        ' Auto-selection only happens when exactly one item was loaded; with zero or several items
        ' the selection is left alone.
        If AutoSel AndAlso cb.Items.Count = 1 Then
            cb.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Keys are vrID values converted to Integer and values are CompanyName, taken from the same
    ''' VATRegs query with deregistered rows not excluded.
    ''' </summary>
    Public Function BuildSenderDict() As Dictionary(Of Integer, String)
        Dim lst = New Dictionary(Of Integer, String)
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = VATRegs(m_con, "", "", False)
            While rdr.Read
                ' A repeated vrID would make Add throw, which the catch reports, leaving the
                ' dictionary holding only the rows before it.
                lst.Add(cIntS(GetTextTest(rdr, "vrID")), GetTextTest(rdr, "CompanyName"))
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try
        ' The dictionary is returned even after an error, so callers can receive a partial or
        ' empty one.
        Return lst
    End Function

    Public Sub PopulateSendersCB(ByRef cb As ComboBox, Optional ByRef AutoSel As Boolean = True)
        Dim i As Integer = 0
        cb.Items.Clear()
        Dim rdr As OleDbDataReader = Nothing

        Try
            ' Reads through the Connection property rather than m_con; rows and captions follow
            ' the same pattern as PopulateRegCB, with fallback captions like "Sender 3".
            rdr = Senders(Connection)
            While rdr.Read
                i += 1
                cb.Items.Insert(i - 1, New Lists.ListFld(GetTextTest(rdr, "SenderName", "Sender " & CStr(i)), cLongS(GetTextTest(rdr, "sndrID"))))
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try

        If AutoSel AndAlso cb.Items.Count = 1 Then
            cb.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Replaces the list's contents with the vrID of each VatRegs row that belongs to the given
    ''' sender, each as text.
    ''' </summary>
    Public Sub AddvrIDToList(ByRef lst As List(Of String), sndrID As Long)
        lst.Clear()
        Dim rdr As OleDbDataReader = Nothing
        Try
            ' The ? placeholder is bound positionally from the object array, so the sender ID is
            ' passed as a parameter rather than spliced into the SQL.
            rdr = GetReader(m_con, "SELECT vrID FROM VatRegs WHERE VatRegs.sndrID=?", New Object() {sndrID})
            Do While rdr.Read
                lst.Add("" & rdr.Item("vrID"))
            Loop
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same pattern as PopulateSendersCB, using the SendersForSHAll reader.
    ''' </summary>
    Public Sub PopulateSHSendersAll(ByRef cb As ComboBox, Optional ByRef AutoSel As Boolean = True)
        Dim i As Integer = 0
        cb.Items.Clear()
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = SendersForSHAll(Connection)
            While rdr.Read
                i += 1
                cb.Items.Insert(i - 1, New Lists.ListFld(GetTextTest(rdr, "SenderName", "Sender " & CStr(i)), cLongS(GetTextTest(rdr, "sndrID"))))
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try

        If AutoSel AndAlso cb.Items.Count = 1 Then
            cb.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as PopulateSendersCB, using the SendersForSH reader.
    ''' </summary>
    Public Sub PopulateSHSendersCB(ByRef cb As ComboBox, Optional ByRef AutoSel As Boolean = True)
        Dim i As Integer = 0
        cb.Items.Clear()
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = SendersForSH(Connection)
            While rdr.Read
                i += 1
                cb.Items.Insert(i - 1, New Lists.ListFld(GetTextTest(rdr, "SenderName", "Sender " & CStr(i)), cLongS(GetTextTest(rdr, "sndrID"))))
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try

        If AutoSel AndAlso cb.Items.Count = 1 Then
            cb.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' ListBox version of PopulateRegCB that always asks VATRegs for all registrations, with
    ''' excDereg fixed at False.
    ''' </summary>
    Public Sub PopulateRegrLst(ByRef Lst As ListBox, Optional ByRef AutoSel As Boolean = True)
        Dim i As Integer = 0
        Lst.Items.Clear()
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = VATRegs(Connection, "", "", False)
            While rdr.Read
                i += 1
                Lst.Items.Insert(i - 1, New Lists.ListFld(GetTextTest(rdr, "CompanyName", "VAT reg " & CStr(i)), cLongS(GetTextTest(rdr, "vrID"))))
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try

        If AutoSel AndAlso Lst.Items.Count = 1 Then
            Lst.SelectedIndex = 0
        End If
    End Sub

    Public Sub PopulateAddInsLst(ByRef Lst As ListBox, Optional ByRef AutoSel As Boolean = True)
        Dim i As Integer = 0
        Lst.Items.Clear()
        Dim rdr As OleDbDataReader = Nothing

        Try
            rdr = AddIns(Connection)
            While rdr.Read
                i += 1
                ' Unlike the other loaders, no fallback caption is passed for addInRef.
                Lst.Items.Insert(i - 1, New Lists.ListFld(GetTextTest(rdr, "addInRef"), cLongS(GetTextTest(rdr, "aiID"))))
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try

        If AutoSel AndAlso Lst.Items.Count = 1 Then
            Lst.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns the vrID for the VRN, or 0 when vrn is empty or matches no row, and fills the ByRef
    ''' arguments with that registration's contact details.
    ''' </summary>
    Public Function GetvrECDetsforVRN(vrn As String, ByRef BC As String, ByRef PC As String, ByRef Title As String, ByRef F1 As String, ByRef F2 As String, ByRef Surname As String, ByRef PhoneNo As String, ByRef senderTyp As String, ByRef senderPwd As String, ByRef sndrID As String) As Long
        Dim ret As Long = 0
        Dim rdr As OleDbDataReader = Nothing

        ' Only these seven outputs are reset; senderTyp, senderPwd and sndrID keep the caller's
        ' values when no row is found.
        BC = "" : PC = "" : Title = "" : F1 = "" : F2 = "" : Surname = "" : PhoneNo = ""
        Try
            Dim en As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If vrn <> "" Then
                rdr = VatRegECRecForVRN(m_con, vrn)
                ' Only the first matching row is read.
                If rdr.Read Then
                    ret = cLongS("" & rdr.Item("vrID"))
                    BC = Decrypt(en, GetTextTest(rdr, "EncBranchCode"))
                    PC = Decrypt(en, GetTextTest(rdr, "EncBranchPostCode"))
                    Title = Decrypt(en, GetTextTest(rdr, "EncContactTtl"))
                    F1 = Decrypt(en, GetTextTest(rdr, "EncContactFore1"))
                    F2 = Decrypt(en, GetTextTest(rdr, "EncContactFore2"))
                    Surname = Decrypt(en, GetTextTest(rdr, "EncContactSur"))
                    PhoneNo = Decrypt(en, GetTextTest(rdr, "EnccontactTelNo"))
                    ' senderPwd and sndrID are read with GetText and no encryptor, while senderTyp
                    ' goes through GetTextDec with it.
                    senderPwd = GetText(rdr, "EncSenderPassword")
                    sndrID = GetText(rdr, "EncSenderID")
                    senderTyp = GetTextDec(en, rdr, "EncSenderType")
                End If
                rdr.Close()
            End If
            Return ret
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ' The reader is closed before the error is rethrown, so callers must handle failures
            ' themselves.
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 for an empty VRN or when no registration matches; the first matching row supplies
    ''' the vrID.
    ''' </summary>
    Public Function GetvrIDforVRN(vrn As String) As Long
        Dim ret As Long = 0
        Dim rdr As OleDbDataReader = Nothing

        Try
            Dim en As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If vrn <> "" Then
                rdr = VatRegRecForVRN(m_con, vrn)
                If rdr.Read Then
                    ret = cLongS("" & rdr.Item("vrID"))
                End If
                rdr.Close()
            End If
            Return ret
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Any failure returns False, so callers cannot tell an error apart from a cash-accounting flag
    ''' that is off.
    ''' </summary>
    Public Function GetvrCashActFlagforVRN(vrn As String) As Boolean
        Dim ret As Boolean = False
        Dim rdr As OleDbDataReader = Nothing

        Try
            If vrn <> "" Then
                rdr = VatRegRecForVRN(m_con, vrn)
                If rdr.Read Then
                    ret = SToB("" & rdr.Item("CashAcc"))
                End If
                rdr.Close()
            End If
            Return ret
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns "" when vrID is not positive or no row matches; a found sndrID passes through cLongS
    ''' and is then converted to text, e.g. 12 becomes "12".
    ''' </summary>
    Public Function GetSndrIDForVRID(vrID As Long) As String
        Dim ret As String = ""
        Dim rdr As OleDbDataReader = Nothing

        Try
            If vrID > 0 Then
                rdr = GetReader(m_con, "SELECT sndrID FROM VatRegs WHERE vrID=?", New Object() {vrID})
                If rdr.Read Then
                    ret = cLongS("" & rdr.Item("sndrID"))
                End If
                rdr.Close()
            End If
            Return ret
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
            Return ""
        End Try
    End Function

    Public Function GetSndrIDForExtRef(ExtRef As String) As String
        Dim ret As String = ""
        Dim rdr As OleDbDataReader = Nothing

        Try
            If ExtRef <> "" Then
                ' Deleted senders are skipped, with a NULL IsDeleted counted as not deleted; any
                ' error returns "".
                rdr = GetReader(m_con, "SELECT sndrID FROM Senders WHERE ExtRef=? AND (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL)", {ExtRef})
                If rdr.Read Then
                    ret = cLongS("" & rdr.Item("sndrID"))
                End If
                rdr.Close()
            End If
            Return ret
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function GetNoOfSndrs() As Long
        Dim ret As Long = 0
        Try
            ' Counts non-deleted senders using the same IsDeleted rule; a failure leaves the
            ' result at 0.
            ret = cLongS(GetValue(m_con, "SELECT COUNT(*) AS NoRec FROM Senders WHERE (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL)", Nothing, "NoRec"))
        Catch ex As Exception
        End Try
        Return ret
    End Function

    Public Function GetSndrIDFor1stRecord() As String
        Dim ret As String = ""
        Dim rdr As OleDbDataReader = Nothing

        Try
            ' The query has no ORDER BY, so "first" is whichever non-deleted row the provider
            ' returns first.
            rdr = GetReader(m_con, "SELECT sndrID FROM Senders WHERE (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL)", Nothing)
            If rdr.Read Then
                ret = cLongS("" & rdr.Item("sndrID"))
            End If
            rdr.Close()
            Return ret
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Public Function GetSndrIDForSenderName(N As String) As Long
        Dim ret As Long = 0
        Dim rdr As OleDbDataReader = Nothing

        Try
            ' Matches the sender name exactly among non-deleted senders; 0 means no match or an
            ' error.
            rdr = GetReader(m_con, "SELECT sndrID FROM Senders WHERE (Senders.IsDeleted=False OR Senders.IsDeleted IS NULL) AND Senders.SenderName=?", {N})
            If rdr.Read Then
                ret = cLongS("" & rdr.Item("sndrID"))
            End If
            rdr.Close()
            Return ret
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Copies the sender's own ID into its ExtRef column, so GetSndrIDForExtRef can then find that
    ''' sender by its ID text; IDs of 0 or less are skipped and errors are ignored.
    ''' </summary>
    Public Sub SetExtRefToSndrID(SndrID As Long)
        Try
            If SndrID > 0 Then
                RunQuery(m_con, "UPDATE Senders SET ExtRef=SndrID WHERE SndrID=?", New Object() {SndrID})
            End If
        Catch ex As Exception
        End Try
    End Sub

    Public Function SeeIfExistingRet(vrID As Long, PSD As String, PED As String) As Boolean
        Dim ret As Boolean = False
        Dim ERdr As OleDbDataReader = Nothing

        Try
            Dim dtSD, dtED As Date
            ' Both period strings must parse as dates and vrID must be positive; otherwise the
            ' result is False without querying.
            If vrID > 0 AndAlso Date.TryParse(PSD, dtSD) AndAlso Date.TryParse(PED, dtED) Then
                ERdr = VatExistVRID(m_con, vrID, dtSD, dtED)
                ' Any row returned by VatExistVRID for that registration and period counts as an
                ' existing return.
                If ERdr.Read Then ret = True
                ERdr.Close()
            End If
        Catch ex As Exception
            If ERdr IsNot Nothing Then ERdr.Close()
            Throw ex
        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Returns Nothing when vrID is not positive or no row is found; otherwise a VatRetData filled
    ''' from the first row with decrypted address fields.
    ''' </summary>
    Public Function GetVATRetPRintData(vrID As Long) As VatRetData
        Dim ret As VatRetData = Nothing
        Dim rdr As OleDbDataReader = Nothing

        Try
            Dim en As Encryptor = New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If vrID > 0 Then
                rdr = VatRetForPrint(m_con, vrID)
                If rdr.Read Then
                    ret = New VatRetData

                    ret.CompanyName = GetText(rdr, "CompanyName")
                    ret.Add1 = GetTextDec(en, rdr, "EncCompanyAddress1")
                    ret.Add2 = GetTextDec(en, rdr, "EncCompanyAddress2")
                    ret.Add3 = GetTextDec(en, rdr, "EncCompanyAddress3")
                    ret.Add4 = GetTextDec(en, rdr, "EncCompanyAddress4")
                    ret.Postcode = GetTextDec(en, rdr, "EncCompanyPostcode")
                    ret.VRN = GetText(rdr, "VRN")

                    ' Period and due dates are returned as text in yyyy-MM-dd form.
                    ret.FromDate = GetTextFrmt(rdr, "periodStartDate", "yyyy-MM-dd")
                    ret.ToDate = GetTextFrmt(rdr, "periodEndDate", "yyyy-MM-dd")
                    ret.DueDate = GetTextFrmt(rdr, "returnDueDate", "yyyy-MM-dd")

                    ' The printed date is the current local time when the data is built, not a
                    ' stored value.
                    ret.PrintedDate = FormatXD(CStr(Now))

                    'Box 1 - VAT Sales
                    If GetLong(en, rdr, "encAdjVATSales") <> 0 Then
                        ' A non-zero adjustment switches Box 1 to the actual figure instead of the
                        ' original; amounts are stored in hundredths, so 12345 becomes 123.45.
                        ret.Box1_VATSalesandOP = GetLong(en, rdr, "encActVATSales") / 100
                    Else
                        ret.Box1_VATSalesandOP = GetLong(en, rdr, "encVATSales") / 100
                    End If
                    ret.Box2_VATAcqEC = GetLong(en, rdr, "encVATAquisitions") / 100
                    ret.Box3_VATTotal = GetLong(en, rdr, "encVATTotal") / 100

                    'Box 4 - VAT Purchases
                    If GetLong(en, rdr, "encAdjVATPurchases") <> 0 Then
                        ' Box 4 follows the same rule as Box 1, using the purchases adjustment.
                        ret.Box4_VATRec = GetLong(en, rdr, "encActVATPurchases") / 100
                    Else
                        ret.Box4_VATRec = GetLong(en, rdr, "encVATPurchases") / 100
                    End If

                    ret.Box5_VATNet = GetLong(en, rdr, "encVATNet") / 100
                    ret.Box6_NetSalesandOP = GetLong(en, rdr, "enctotalSales") / 100
                    ret.Box7_NetPurchase = GetLong(en, rdr, "enctotalPurchases") / 100
                    ret.Box8_NetSupplies = GetLong(en, rdr, "enctotalSupplies") / 100
                    ret.Box9_NetAcqEC = GetLong(en, rdr, "enctotalAquisitions") / 100
                    ' The balance is always set to 0 here rather than read from the row.
                    ret.Box_BalAmt = 0
                    ret.IsSubmitted = GetBoolean(rdr, "IsSubmitted")
                    ret.SubmittedDate = GetTextFrmt(rdr, "submittedDate", "yyyy-MM-dd")
                End If
                rdr.Close()
            End If
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ' If an error occurs partway through filling the record, the partly filled VatRetData
            ' is still returned after the error is shown.
            ShowErr(ex)
        End Try

        Return ret
    End Function
End Class
