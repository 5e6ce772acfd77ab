' Reads and writes an OLE DB database through the class's connection for VAT data: registration
' IDs, stored submission responses, file imports, named procedure/function switches,
' missing-invoice numbering, sender links on registrations and transaction-code key columns. Most
' readers follow one pattern: open a reader, copy each row into a list, dictionary or record,
' close the reader, and on error close it before rethrowing or reporting. Methods that feed forms
' fill a ListView in one AddRange after the reader finishes. Whether an error reaches the caller,
' is shown through ShowErr, or is swallowed differs from method to method.
Imports Microsoft.VisualBasic.DateAndTime
Imports System.Data.OleDb
Imports System.Windows.Forms

Partial Public Class DataConnection

#Region "Pvt Class Funcs"
    ''' <summary>
    ''' IsMatch upper-cases only the candidate, so the stored text must already be upper case to
    ''' match: strComp("ABC") matches "abc", but strComp("abc") matches nothing in lower case.
    ''' </summary>
    Protected Class strComp
        Private mTC As String
        Public Sub New(ByVal fTC As String)
            mTC = fTC
        End Sub
        Public Function IsMatch(ByVal C As String) As Boolean
            If UCase(C) = mTC Then Return True
            Return False
        End Function
    End Class
#End Region
#Region "Form List Views"
    ''' <summary>
    ''' Collects every vrID in VatRegs in the order the reader returns them. On error the reader is
    ''' closed and the exception goes to the caller.
    ''' </summary>
    Public Function API_GetvrIDs() As Long()
        Dim lst As New List(Of Long)
        '---
        Dim rdr As OleDbDataReader = Nothing
        Try
            Dim c As New OleDbCommand("SELECT vrID FROM VatRegs", m_con)
            rdr = c.ExecuteReader
            While rdr.Read
                ' Concatenating with "" turns the field into a string before cLongS converts it.
                lst.Add(cLongS("" & rdr("vrID")))
            End While
            rdr.Close()
            rdr = Nothing
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            Throw ex
        End Try
        '---
        Return lst.ToArray
    End Function
    ''' <summary>
    ''' Builds a SubResponse from the row SubResponsRec returns for subID. For a subID of zero or
    ''' less, or when no row exists, a fresh SubResponse with unset fields comes back. On any error
    ''' the message is shown and Nothing is returned, so callers must test for Nothing. Dates are
    ''' returned as text in fixed patterns, and the correlation and receipt IDs are read back
    ''' through enc.
    ''' </summary>
    Public Function GetSubmissionResponse(subID As Long) As SubResponse
        Dim Ret As New SubResponse
        Dim rdr As OleDbDataReader = Nothing
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            If subID > 0 Then
                rdr = SubResponsRec(m_con, subID)
                If rdr.Read Then
                    Ret.subID = subID
                    GetTextDec(enc, rdr, "")
                    Ret.subID = GetTextTest(rdr, "subID")
                    Ret.vatRetID = GetTextTest(rdr, "vatRetID")
                    Ret.VRN = GetTextTest(rdr, "VRN")
                    Ret.CompanyName = GetTextTest(rdr, "CompanyName")
                    Ret.periodEndDate = GetTextFrmtDt(rdr, "periodEndDate", "yyyy-MM-dd")
                    Ret.periodStartDate = GetTextFrmtDt(rdr, "periodStartDate", "yyyy-MM-dd")
                    Ret.returnDueDate = GetTextFrmtDt(rdr, "returnDueDate", "yyyy-MM-dd")
                    Ret.CorrID = GetTextDec(enc, rdr, "EncCorrID")
                    Ret.RecID = GetTextDec(enc, rdr, "EncRecID")
                    Ret.TimeStamp = GetTextFrmtDt(rdr, "subTimeStamp", "yyyy-MM-dd HH:mm:ss")
                    Ret.Signature = GetTextTest(rdr, "subSignature")
                    Ret.ErrorMsg = GetTextTest(rdr, "ErrorMsg")
                    Ret.IsSuccess = GetTextBoolean(rdr, "IsSuccess")
                    Ret.IsTest = GetTextBoolean(rdr, "IsTest")
                    Ret.flatRate = GetBoolean(rdr, "flatRate")
                    Ret.cashAcc = GetBoolean(rdr, "cashAcc")
                    Ret.retailSchm = GetBoolean(rdr, "retailSchm")
                    Ret.marginSchm = GetBoolean(rdr, "marginSchm")
                    Ret.partialExmpt = GetBoolean(rdr, "partialExmpt")
                    Ret.goldSpecAccShm = GetBoolean(rdr, "goldSpecAccShm")
                    Ret.IsMTDSub = GetText(rdr, "IsMTDSub")
                    ' The processing and payment fields are read only when IsSuccess converts to
                    ' true through SToB. For a failed submission they keep their defaults.
                    If SToB(Ret.IsSuccess) Then
                        Ret.processingDate = GetTextFrmtDt(rdr, "processingDate", "yyyy-MM-dd HH:mm:ss")
                        Ret.PaymentIndicator = GetTextTest(rdr, "PaymentIndicator")
                        Ret.formBundleNumber = GetTextTest(rdr, "formBundleNumber")
                        Ret.chargeRefNumber = GetTextTest(rdr, "chargeRefNumber")
                        Ret.PaytDueDate = GetText(rdr, "PaytDueDate")
                        Ret.VATDecRef = GetText(rdr, "VATDecRef")
                        Ret.PaytNotNarr = GetText(rdr, "PaytNotNarr")
                        Ret.NetVATDue = GetText(rdr, "NetVATDue")
                        Ret.NilPaytInd = GetText(rdr, "NilPaytInd")
                        Ret.RepaytInd = GetText(rdr, "RepaytInd")
                        Ret.DDColDate = GetText(rdr, "DDColDate")
                        Ret.DDInstrStat = GetText(rdr, "DDInstrStat")
                        Ret.AASBalPayt = GetText(rdr, "AASBalPayt")
                        Ret.InfNotNarr = GetText(rdr, "InfNotNarr")
                    End If
                    ' Read after the success branch, so PeriodKey is filled for failed and
                    ' successful submissions alike.
                    Ret.PeriodKey = GetTextTest(rdr, "PeriodKey")
                End If
                rdr.Close()
            End If
            Return Ret
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
            Return Nothing
        End Try
    End Function
#End Region

#Region "Import Management"
    ''' <summary>
    ''' Inserts an Import row holding the file name, type and current time through a parameterised
    ''' SQLBuilder statement. The new key then comes from IDENTITY on the same m_con, called
    ''' straight after the insert. Errors go to the caller.
    ''' </summary>
    Public Function CreateImportRec(f As String, typ As String) As Long
        Dim Ret As Long = 0
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim SQLB As New SQLBuilder
            SQLB.TableName = "Import"
            SQLB.IDName = "impID"
            SQLB.IDValue = 0
            SQLB.IsInsert = True
            SQLB.Add("ImpFileName", f, True)
            SQLB.Add("ImpType", typ, True)
            SQLB.AddTS("ImpDate", Format(Now, "yyyy-MM-dd HH:mm:ss"), True)
            Dim c As New OleDbCommand(SQLB.BuildStatement, m_con)
            SQLB.SetParameters(c)
            c.ExecuteNonQuery()
            Ret = cLongS(IDENTITY(m_con))
        Catch ex As Exception
            Throw ex
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Clears lv and adds one item per import. Name and Tag hold ImpID, the text is a label for the
    ''' type, and the subitems hold the file name (tagged with the raw type) and the date. Items are
    ''' gathered first and added in one AddRange, so an error partway leaves the list empty.
    ''' </summary>
    Public Sub ListImports(ByVal lv As ListView)
        Dim rdr As OleDbDataReader = Nothing
        lv.Items.Clear()
        Try
            Dim enc As New Encryptor("ENCRYPTION_KEY_PLACEHOLDER")
            Dim lst As New List(Of ListViewItem)
            rdr = ImportsforList(Connection)
            While rdr.Read
                Dim ID As String = GetTextTest(rdr, "ImpID")
                Dim lvi As New ListViewItem
                lvi.Name = ID
                lvi.Tag = ID
                Dim tID As String = GetTextTest(rdr, "ImpType")
                ' The type test ignores case, and unknown types appear as stored: "vatret" shows
                ' "VAT Returns", while "Other" shows "Other".
                Select Case UCase(tID)
                    Case "SALES"
                        lvi.Text = "Sales"
                    Case "PURCHASES"
                        lvi.Text = "Purchases"
                    Case "VATRET"
                        lvi.Text = "VAT Returns"
                    Case "DATIMP"
                        lvi.Text = "Add In - Data Import"
                    Case Else
                        lvi.Text = tID
                End Select
                lvi.SubItems.Add(GetTextTest(rdr, "ImpFileName")).Tag = tID
                lvi.SubItems.Add(GetTextFrmtG(rdr, "ImpDate"))
                lst.Add(lvi)
            End While
            rdr.Close()
            lv.Items.AddRange(lst.ToArray)
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' Removes an import with its VatReturns, Sales and Purchases rows, but only when none of its
    ''' returns has been submitted and none of its sales or purchases has been allocated. Returns
    ''' True on success; otherwise returns False with the reason in RM. A submitted return is
    ''' checked first and its message takes precedence. The child rows are deleted before the Import
    ''' row, each as its own command. An exception sets RM to its message and returns False.
    ''' </summary>
    Public Function DeleteImport(impID As Long, ByRef RM As String) As Boolean
        Dim Ret As Boolean = False
        RM = ""
        Try
            Dim ni1 As Long = NoImportedAlloceSale(m_con, impID)
            Dim ni2 As Long = NoImportedAllocePurchases(m_con, impID)
            Dim ni3 As Long = NoImportedSubmittedVRs(m_con, impID)
            If ni3 > 0 Then
                RM = "1 or more of the VAT returns that were imported have been submitted."
            Else
                If ni1 > 0 Or ni2 > 0 Then
                    ' ni1 counts sales and ni2 purchases, so the message names the side with
                    ' allocations. ni1=0, ni2=3 names purchases; ni1=2, ni2=0 names sales; both
                    ' nonzero names both.
                    RM = If(ni1 = 0, "1 or more of the purchases that were imported have been allocated to a VAT return.", If(ni2 = 0, "1 or more of the sales that were imported have been allocated to a VAT return.", "1 or more of the purchases/sales that were imported have been allocated to a VAT return."))
                Else
                    'delete vatReturn
                    Dim rq1 As New OleDbCommand("DELETE * FROM VatReturns WHERE ImportID=?", m_con)
                    rq1.Parameters.AddWithValue("[impID]", impID)
                    rq1.ExecuteNonQuery()
                    'delete sales
                    Dim rq2 As New OleDbCommand("DELETE * FROM Sales WHERE ImportID=?", m_con)
                    rq2.Parameters.AddWithValue("[impID]", impID)
                    rq2.ExecuteNonQuery()
                    'delete purchases
                    Dim rq3 As New OleDbCommand("DELETE * FROM Purchases WHERE ImportID=?", m_con)
                    rq3.Parameters.AddWithValue("[impID]", impID)
                    rq3.ExecuteNonQuery()
                    'delete import
                    Dim rq4 As New OleDbCommand("DELETE * FROM Import WHERE impID=?", m_con)
                    rq4.Parameters.AddWithValue("[impID]", impID)
                    rq4.ExecuteNonQuery()
                    Ret = True
                End If
            End If
        Catch ex As Exception
            RM = ex.Message
        End Try
        Return Ret
    End Function
#End Region

#Region "Proc/Func Management"
    ''' <summary>
    ''' Keys the dictionary by upper-cased pfRef, so lookups must upper-case the key too. Two refs
    ''' differing only in case make Add throw. The error is then shown, and the dictionary comes
    ''' back holding the rows read so far.
    ''' </summary>
    Public Function GetProcFuncDict() As Dictionary(Of String, ProcFuncsRec)
        Dim Ret As New Dictionary(Of String, ProcFuncsRec)
        Dim rdr As OleDbDataReader = Nothing
        Try
            Dim lst As New List(Of ListViewItem)
            rdr = ProcFuncList(Connection)
            While rdr.Read
                Dim pf As New ProcFuncsRec
                pf.Ref = "" & rdr("pfRef")
                pf.Desc = "" & rdr("pfDesc")
                pf.Enabled = SToB("" & rdr("pfEnabled"))
                Ret.Add(UCase(pf.Ref), pf)
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Updates pfEnabled when a row with this ref has a positive pfID, and otherwise inserts a new
    ''' row with the ref and flag. An empty ref does nothing. Errors are shown, not thrown.
    ''' </summary>
    Public Sub SetProcFuncEnabled(ref As String, enb As Boolean)
        Try
            If ref = "" Then Exit Sub
            If cLongS(GetValue(m_con, "SELECT pfID FROM ProcFuncs WHERE pfRef=?;", New Object() {ref}, "pfID")) > 0 Then
                RunQuery(m_con, "UPDATE ProcFuncs SET pfEnabled=? WHERE pfRef=?;", New Object() {enb, ref})
            Else
                RunQuery(m_con, "INSERT INTO ProcFuncs(pfRef, pfEnabled) VALUES(?,?);", New Object() {ref, enb})
            End If
        Catch ex As Exception
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' An empty ref gives False, and any exception is swallowed, leaving False as the result.
    ''' </summary>
    Public Function GetProcFuncEnabled(ref As String) As Boolean
        Dim Ret As Boolean = False
        Try
            If ref = "" Then Return False
            Ret = SToB(GetValue(m_con, "SELECT pfEnabled FROM ProcFuncs WHERE pfRef=?;", New Object() {ref}, "pfEnabled"))
        Catch ex As Exception
        End Try
        Return Ret
    End Function
#End Region
#Region "Missing Invoice No."
    ''' <summary>
    ''' Next missing-invoice number for a registration is LastMissInvNo + 1, wrapping to 1 past
    ''' 99999: 41 gives 42, and 99999 gives 1. A vrID of zero or less gives 1. Reading does not
    ''' change the stored value; SetLastInvNo writes it.
    ''' </summary>
    Public Function GetNextInvNo(vrID As Long) As Long
        Dim Ret As Long = 1
        Try
            If vrID > 0 Then
                Ret = cLongS(GetValue(m_con, "SELECT LastMissInvNo FROM VatRegs WHERE vrID=?;", New Object() {vrID}, "LastMissInvNo")) + 1
                If Ret > 99999 Then Ret = 1
            End If
        Catch ex As Exception
            Throw ex
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Same sum and wrap as GetNextInvNo but looked up by VRN. An empty VRN, an unknown VRN or any
    ''' error gives 0, since errors are swallowed. So 0 here means no number, whereas GetNextInvNo
    ''' falls back to 1.
    ''' </summary>
    Public Function GetNextInvNoOnVRN(vrn As String) As Long
        Dim Ret As Long = 0
        Dim rdr As OleDbDataReader = Nothing
        Try
            If vrn = "" Then Exit Try
            rdr = GetReader(m_con, "SELECT LastMissInvNo FROM VatRegs WHERE VRN=?;", New Object() {vrn})
            If rdr.Read Then
                Ret = cLongS("" & rdr("LastMissInvNo")) + 1
                If Ret > 99999 Then Ret = 1
            End If
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
        End Try
        Return Ret
    End Function
    '---
    Public Sub SetLastInvNo(vrID As Long, invNo As Long)
        Try
            ' Stores invNo as given, with no wrap or range check.
            RunQuery(m_con, "UPDATE VatRegs SET LastMissInvNo=? WHERE vrID=?;", New Object() {invNo, vrID})
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Matches by VRN, so every VatRegs row with that VRN receives the number.
    ''' </summary>
    Public Sub SetLastInvNoOnVRN(vrN As String, invNo As Long)
        Try
            RunQuery(m_con, "UPDATE VatRegs SET LastMissInvNo=? WHERE vrN=?;", New Object() {invNo, vrN})
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
#End Region
#Region "Linking VR's"
    ''' <summary>
    ''' Fills lv from LinkedVATRegs, filtered by name, VRN and LinkedOnly. An item is checked when
    ''' its row's sndRID equals the given sndRID. Text stays empty, and the subitems hold the
    ''' formatted VRN and the company name.
    ''' </summary>
    Public Sub PopulateLinkedVRs(ByRef lv As ListView, sndRID As Long, fName As String, fVRN As String, LinkedOnly As Boolean)
        Dim rdr As OleDbDataReader = Nothing
        lv.Items.Clear()
        Try
            Dim lst As New List(Of ListViewItem)
            rdr = LinkedVATRegs(Connection, sndRID, fName, fVRN, LinkedOnly)
            While rdr.Read
                Dim ID As String = GetTextTest(rdr, "vrID")
                Dim lvi As New ListViewItem
                lvi.Name = ID
                lvi.Tag = ID
                lvi.Text = ""
                lvi.Checked = sndRID = cLongS("" & rdr("sndRID"))
                lvi.SubItems.Add(FormatVRN(GetTextTest(rdr, "VRN")))
                lvi.SubItems.Add(GetTextTest(rdr, "CompanyName"))
                lst.Add(lvi)
            End While
            rdr.Close()
            lv.Items.AddRange(lst.ToArray)
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A positive vrID links that one registration to sndrID. Zero or less sets sndrID on every
    ''' VatRegs row inside a transaction, which is rolled back if the update fails. Errors are
    ''' shown, not thrown.
    ''' </summary>
    Public Sub SetLinks(vrID As Long, sndrID As Long)
        Dim trans As OleDbTransaction = Nothing
        Try
            If vrID > 0 Then
                RunQuery(m_con, "UPDATE VatRegs SET sndrID=? WHERE vrID=?", New Object() {sndrID, vrID})
            Else
                trans = m_con.BeginTransaction
                RunQuery(m_con, "UPDATE VatRegs SET sndrID=?", New Object() {sndrID}, trans)
                trans.Commit()
            End If
        Catch ex As Exception
            If trans IsNot Nothing Then trans.Rollback()
            ShowErr(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A positive vrID clears that row's link whatever sender it had. Otherwise every row linked to
    ''' sndrID is cleared inside a transaction. Errors are shown, not thrown.
    ''' </summary>
    Public Sub ClearLinks(vrID As Long, sndrID As Long)
        Dim trans As OleDbTransaction = Nothing
        Try
            If vrID > 0 Then
                RunQuery(m_con, "UPDATE VatRegs SET sndrID=NULL WHERE vrID=?", New Object() {vrID})
            Else
                trans = m_con.BeginTransaction
                RunQuery(m_con, "UPDATE VatRegs SET sndrID=NULL WHERE sndrID=?", New Object() {sndrID}, trans)
                trans.Commit()
            End If
        Catch ex As Exception
            If trans IsNot Nothing Then trans.Rollback()
            ShowErr(ex)
        End Try
    End Sub
#End Region
#Region "Key Columns"
    ''' <summary>
    ''' Builds two lookups from TxnCodes rows of type Typ. VKey maps each upper-cased tcRef to
    ''' itself. ACol maps each comma-separated piece of tcAltRef to its tcRef, and the first row to
    ''' claim a piece wins. Rows ("S1","X,Y") and ("S2","Y") give X→S1 and Y→S1. Pieces are not
    ''' trimmed, so "X, Y" yields the key " Y". Both dictionaries are new even if the read fails,
    ''' and errors are rethrown.
    ''' </summary>
    Public Sub GetKeys(Typ As String, ByRef VKey As Dictionary(Of String, String), ByRef ACol As Dictionary(Of String, String))
        VKey = New Dictionary(Of String, String)
        ACol = New Dictionary(Of String, String)
        Dim rdr As OleDbDataReader = Nothing
        Try
            rdr = GetReader(DB_Con, "SELECT tcRef, tcAltRef FROM TxnCodes WHERE tcPorS=?", New Object() {Typ})
            Dim V As String
            While rdr.Read
                V = UCase(GetText(rdr, "tcRef"))
                If Not VKey.ContainsKey(V) Then VKey.Add(V, V)
                Dim A As String = UCase(GetText(rdr, "tcAltRef"))
                If A <> "" Then
                    Dim sA() As String = Split(A, ",")
                    For i As Integer = 0 To UBound(sA)
                        ' Skips empty pieces such as the middle one in "X,,Y".
                        If sA(i) <> "" Then
                            If Not ACol.ContainsKey(sA(i)) Then ACol.Add(sA(i), V)
                        End If
                    Next i
                End If
            End While
            rdr.Close()
        Catch ex As Exception
            If rdr IsNot Nothing Then rdr.Close()
            Throw ex
        End Try
    End Sub
    ''' <summary>
    ''' Passes the check to IsCashAcc on the class connection.
    ''' </summary>
    Public Function CheckIsCashAcc(vrID As Long) As Boolean
        Return IsCashAcc(Connection, vrID)
    End Function
#End Region

    ''' <summary>
    ''' Reports an exception as an OK-only message box. Methods here use it in place of rethrowing.
    ''' </summary>
    Private Sub ShowErr(ByVal ex As Exception)
        MsgBox(ex.Message, MsgBoxStyle.OkOnly)
    End Sub

End Class
