' Retrieves VAT data for a batch of identifiers from a remote service: returns, liabilities,
' payments, agent authorisation requests and invitations. Every public method follows the same
' path for each identifier. It loads the connection data and gets an authorisation state with
' GetState. It makes sure a token is available with GetAccessTokenExcAuth. It then sends the
' request inside a Do loop that runs again once after ForceRefresh if the reply is 401, and sends
' each status code either to a processing routine or to error reporting. The field m_IsAPI chooses
' between filling result lists plus m_LastErrCode/m_LastErrDesc, or filling the Failed/Success
' lists while a frmPB progress form is shown. Each method ends by raising Finish with its Process
' kind and the same Boolean it returns.
Imports VATProTypes
Imports LandaVio
Imports Newtonsoft.Json
Imports System.Web
Imports DotNetOpenAuth.OAuth2
Imports DotNetOpenAuth.ApplicationBlock
Imports System.Windows.Forms
Imports VELROLIXProxySet
Imports System.Security.Cryptography


Partial Public Class cVATSub

    ''' <summary>
    ''' For each identifier in m_VRIDS, the method first gets a list of period keys. The keys come
    ''' from PKeyForRet when it is set, or otherwise from the obligations between StartDt and EndDt.
    ''' It then fetches the return for each key and passes each 200 body to ReturnsSuc. The Boolean
    ''' returned is the value left by the last identifier, because RetVal is reset at the start of
    ''' each iteration. A 500 reply also sets it to True.
    ''' </summary>
    Public Function GetReturn() As Boolean
        Dim RetVal As Boolean
        Dim Pb As frmPB = Nothing
        Dim msg() As String

        RetVal = False

        ' When m_VRIDS is Nothing, no lists are replaced and no progress form is shown. Finish is
        ' still raised with False.
        If Not (m_VRIDS Is Nothing) Then
            Dim upb As Integer
            ' UBound gives the last index, so upb + 1 is the number of identifiers. For three
            ' identifiers, upb is 2 and the loop runs for i = 0, 1 and 2.
            upb = UBound(m_VRIDS)
            ' API mode collects into a new VatReturnsRec and has no form. UI mode replaces Failed
            ' and Success with empty lists, so entries from an earlier call do not carry over.
            If m_IsAPI Then
                VatReturnsRec = New List(Of VATProTypes.VATReturn)
            Else
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                Pb = New frmPB()
                ' Each identifier is allowed three progress steps: access check, key lookup and
                ' return fetch. With two identifiers the maximum is 6.
                Pb.Init("Retrieving Returns", (upb + 1) * 3)
                Pb.Show()
            End If
            For i = 0 To upb

                ' This is fetched outside the Try, so both Catch blocks can pass auth to the error
                ' reporting. An exception thrown by this call is not caught here and stops the
                ' whole loop.
                Dim auth As API_Base = m_Con.API_GetVATRetDataBaseData(m_VRIDS(i))

                Try
                    ' Because RetVal is reset per identifier, an earlier identifier's success is
                    ' lost if a later one fails.
                    RetVal = False
                    If Not Pb Is Nothing Then Pb.IncPB("Checking Access")
                    Dim state As IAuthorizationState = GetState(auth)
                    ' When no token is obtained, this identifier makes no request. Only the
                    ' progress bar is advanced, at the Else branch below.
                    If GetAccessTokenExcAuth(state, auth) Then
                        Dim lst As List(Of VRDets)
                        lst = Nothing
                        If Not Pb Is Nothing Then Pb.IncPB("Retrieving Returns")
                        Dim ProcessDone As Boolean
                        Dim doagain As Boolean

                        ProcessDone = False
                        doagain = False

                        ' A non-empty PKeyForRet skips the obligations query completely.
                        ' BuildPKLst builds the key list and ProcessDone stays False, so an empty
                        ' or Nothing list still leads to the "No VAT Returns" report.
                        If PKeyForRet <> "" Then
                            lst = BuildPKLst(auth, PKeyForRet)
                        Else
                            Dim ret As ResponseStat

                            ' doagain starts False, so the first 401 may call ForceRefresh. If the
                            ' refresh succeeds, the query runs again with doagain True. A second
                            ' 401 then fails the doagain = False test and goes to the error
                            ' branch, so there is at most one retry.
                            Do
                                ret = ObbligationsForDate(auth, StartDt, True, EndDt, True, "F")

                                Select Case ret.Code
                                    Case 200
                                        ' The period keys are parsed from the obligations body. If
                                        ' this gives Nothing, no returns are fetched.
                                        lst = GetPeriodKeysFromObligations(auth, ret.Msg)
                                        doagain = False
                                    Case 401
                                        If doagain = False AndAlso ForceRefresh(state, auth) Then
                                            doagain = True
                                        Else
                                            ' In API mode the status is kept in the last-error
                                            ' fields, and text taken from the response body
                                            ' replaces API_ErrMsg when a body is present. In UI
                                            ' mode the body is split into messages for BaseErrMsg.
                                            If m_IsAPI Then
                                                m_LastErrDesc = ret.API_ErrMsg
                                                m_LastErrCode = ret.API_ErrCode
                                                If ret.Msg <> "" Then
                                                    m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                                End If
                                            Else
                                                msg = Nothing
                                                If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                                BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                            End If
                                            ' ProcessDone records that an error has already been
                                            ' reported for this identifier, so the "No VAT
                                            ' Returns" message is not added on top of it.
                                            ProcessDone = True
                                            doagain = False
                                        End If
                                    Case 500
                                        ' A 500 sets RetVal True and reports the gateway error. It
                                        ' leaves lst as Nothing and ProcessDone as False, so the
                                        ' "No VAT Returns" message is reported as well.
                                        RetVal = True
                                        If m_IsAPI Then
                                            m_LastErrDesc = "The HMRC Gateway encountered an error"
                                            m_LastErrCode = "500"
                                        Else
                                            BaseErrMsg(Nothing, auth, "The HMRC Gateway encountered an error", "500")
                                        End If
                                        doagain = False
                                    ' A 404 on obligations reports nothing here. lst stays Nothing
                                    ' and ProcessDone stays False, so control falls through to the
                                    ' "No VAT Returns" report below.
                                    Case 404
                                        doagain = False
                                    Case Else
                                        If m_IsAPI Then
                                            m_LastErrDesc = ret.API_ErrMsg
                                            m_LastErrCode = ret.API_ErrCode
                                            If ret.Msg <> "" Then
                                                m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                            End If
                                        Else
                                            msg = Nothing
                                            If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                            BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                        End If
                                        ProcessDone = True
                                        doagain = False
                                End Select
                            Loop While doagain
                        End If

                        Dim anyreturns As Boolean
                        anyreturns = False

                        ' A Nothing list means no period keys were obtained. In that case the
                        ' third progress step is covered only by SetPB at the end of the
                        ' iteration.
                        If lst IsNot Nothing Then
                            If Not Pb Is Nothing Then Pb.IncPB("Retrieving Returns")
                            doagain = False
                            ' Each period key is asked for again after one forced token refresh on
                            ' a 401; a second 401 for the same key is reported.
                            For Each o In lst
                                Do
                                    Dim ret As ResponseStat

                                    ret = RetrieveReturn(auth, o.PKey)

                                    Select Case ret.Code
                                        Case 200
                                            RetVal = True
                                            ' ReturnsSuc receives the key's VRDets entry, the
                                            ' response body and the period key. Setting anyreturns
                                            ' stops the empty-period message for this identifier.
                                            ReturnsSuc(o, ret.Msg, o.PKey)
                                            anyreturns = True
                                            doagain = False
                                        Case 401
                                            If doagain = False AndAlso ForceRefresh(state, auth) Then
                                                doagain = True
                                            Else
                                                If m_IsAPI Then
                                                    m_LastErrCode = ret.API_ErrCode
                                                    m_LastErrDesc = ret.API_ErrMsg
                                                    If ret.Msg <> "" Then
                                                        m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                                    End If
                                                Else
                                                    msg = Nothing
                                                    If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                                    BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                                End If
                                                ' A 401 that has been reported counts as a result
                                                ' seen, so the empty-period message is not added.
                                                anyreturns = True
                                                doagain = False
                                            End If
                                        ' A 404 for one key is skipped without a message and the
                                        ' loop moves on to the next key. If every key returns 404,
                                        ' anyreturns stays False and "No VAT Returns" is reported.
                                        Case 404
                                            doagain = False
                                        Case 500
                                            ' Unlike the 401 and Case Else branches, a 500 does
                                            ' not set anyreturns. If no other key succeeds, the
                                            ' empty-period message is reported after the gateway
                                            ' error.
                                            RetVal = True
                                            If m_IsAPI Then
                                                m_LastErrDesc = "The HMRC Gateway encountered an error"
                                                m_LastErrCode = "500"
                                            Else
                                                BaseErrMsg(Nothing, auth, "The HMRC Gateway encountered an error", "500")
                                            End If
                                            doagain = False
                                        Case Else
                                            If m_IsAPI Then
                                                m_LastErrDesc = ret.API_ErrMsg
                                                m_LastErrCode = ret.API_ErrCode
                                                If ret.Msg <> "" Then
                                                    m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                                End If
                                            Else
                                                msg = Nothing
                                                If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                                BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                            End If
                                            ' Any other status is reported per key, and processing
                                            ' continues with the remaining keys.
                                            anyreturns = True
                                            doagain = False
                                    End Select
                                Loop While doagain
                            Next
                        End If

                        ' This is reached only when no key produced a 200 or a reported error and
                        ' no obligations error set ProcessDone. For example, obligations return
                        ' 200 but every key then returns 404.
                        If (anyreturns = False) AndAlso (ProcessDone = False) Then
                            If m_IsAPI Then
                                m_LastErrDesc = "No VAT Returns for the period"
                                m_LastErrCode = "NO_RETURNS"
                            Else
                                BaseErrMsg(Nothing, auth, "No VAT Returns for the period", "")
                            End If
                        End If
                    Else
                        ' This keeps the step count consistent when token access fails. SetPB
                        ' below then brings the bar to the boundary for this identifier.
                        If Not Pb Is Nothing Then Pb.IncPB("Retrieving Returns")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    Dim msgc As String
                    ' The preceding Catch handles ExitExc without any message. Any other exception
                    ' is turned into text by TestExcMsg and reported for this identifier, and the
                    ' loop continues with the next identifier.
                    msgc = TestExcMsg(ex)
                    If Not m_IsAPI Then
                        BaseErrMsg(New String() {msgc}, auth, "", "")
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msgc
                    End If
                End Try
                ' SetPB sets the bar to this identifier's boundary no matter how many IncPB calls
                ' ran. For example, when i = 1 it is set to 6, which is the maximum for two
                ' identifiers.
                If Not Pb Is Nothing Then Pb.SetPB((i + 1) * 3)
            Next i
            If Not Pb Is Nothing Then Pb.Close()
        End If

        ' Finish is raised on every path, including when m_VRIDS is Nothing, with Process.GetRet
        ' and the value returned.
        RaiseEvent Finish(Me, Process.GetRet, RetVal)
        Return RetVal
    End Function

    ''' <summary>
    ''' For each identifier, one LiablilitiesForDate request is made over StartDt to EndDt, and the
    ''' body is handed to ProcessLiabilities, which fills LiabilitiesRec in API mode. Each
    ''' identifier is allowed two progress steps. A 200, 404 or 500 reply sets RetVal True. A
    ''' reported 401 or any other status leaves it False.
    ''' </summary>
    Public Function ListLiabilities() As Boolean
        Dim RetVal As Boolean
        Dim Pb As frmPB = Nothing
        Dim msg() As String

        RetVal = False

        If Not (m_VRIDS Is Nothing) Then
            Dim upb As Integer
            upb = UBound(m_VRIDS)
            If m_IsAPI Then
                LiabilitiesRec = New List(Of Liability)
            Else
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                Pb = New frmPB()
                ' There are two steps per identifier, access check and request. SetPB at the end
                ' of each iteration uses the same factor of 2.
                Pb.Init("Getting Liabilities", (upb + 1) * 2)
                Pb.Show()
            End If
            For i = 0 To upb

                Dim auth As API_Base = m_Con.API_GetVATRetDataBaseData(m_VRIDS(i))

                Try
                    RetVal = False
                    If Not Pb Is Nothing Then Pb.IncPB("Checking Access")
                    Dim state As IAuthorizationState = GetState(auth)
                    If GetAccessTokenExcAuth(state, auth) Then
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Liabilities")
                        Dim doagain As Boolean
                        Dim ret As ResponseStat

                        doagain = False
                        Do
                            ' The loop runs again at most once: only after the first 401, and only
                            ' if ForceRefresh succeeds.
                            ret = LiablilitiesForDate(auth, StartDt, EndDt)
                            Select Case ret.Code
                                Case 200
                                    RetVal = True
                                    ' An empty 200 body, or ProcessLiabilities returning False, is
                                    ' treated as "no liabilities". This is reported only in UI
                                    ' mode. API mode records no error and returns True with
                                    ' whatever LiabilitiesRec holds.
                                    If ret.Msg = "" OrElse ProcessLiabilities(auth, ret.Msg) = False Then
                                        If Not m_IsAPI Then
                                            BaseErrMsg(Nothing, auth, "No VAT Liabilities for the period", "")
                                        End If
                                    End If
                                    doagain = False
                                ' A 404 is treated as a successful empty result, not as an error.
                                ' RetVal is set True and, in UI mode, the no-liabilities message
                                ' is shown.
                                Case 404
                                    RetVal = True
                                    If Not m_IsAPI Then
                                        BaseErrMsg(Nothing, auth, "No VAT Liabilities for the period", "")
                                    End If
                                    doagain = False
                                Case 401
                                    If doagain = False AndAlso ForceRefresh(state, auth) Then
                                        doagain = True
                                    Else
                                        If m_IsAPI Then
                                            m_LastErrDesc = ret.API_ErrMsg
                                            m_LastErrCode = ret.API_ErrCode
                                            If ret.Msg <> "" Then
                                                m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                            End If
                                        Else
                                            msg = Nothing
                                            If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                            BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                        End If
                                        doagain = False
                                    End If
                                ' A 500 reply still makes the method return True. The gateway
                                ' error is placed in the last-error fields or reported to the
                                ' form.
                                Case 500
                                    RetVal = True
                                    If m_IsAPI Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        BaseErrMsg(Nothing, auth, "The HMRC Gateway encountered an error", "500")
                                    End If
                                    doagain = False
                                Case Else
                                    If m_IsAPI Then
                                        m_LastErrDesc = ret.API_ErrMsg
                                        m_LastErrCode = ret.API_ErrCode
                                        If ret.Msg <> "" Then
                                            m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                        End If
                                    Else
                                        msg = Nothing
                                        If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                        BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                    End If
                                    doagain = False
                            End Select
                        Loop While doagain
                    Else
                        ' When no token is available, the second progress step is ticked so the
                        ' count stays aligned. No request is made.
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Liabilities")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    Dim msgc As String
                    ' ExitExc is swallowed by the earlier Catch. Other exceptions become SUB_ERROR
                    ' in API mode or a form message in UI mode.
                    msgc = TestExcMsg(ex)
                    If Not m_IsAPI Then
                        BaseErrMsg(New String() {msgc}, auth, "", "")
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msgc
                    End If
                End Try
                If Not Pb Is Nothing Then Pb.SetPB((i + 1) * 2)
            Next i
            If Not Pb Is Nothing Then Pb.Close()
        End If

        RaiseEvent Finish(Me, Process.ListLiab, RetVal)
        Return RetVal
    End Function

    ''' <summary>
    ''' Works the same way as ListLiabilities, but uses PaymentsForDate and ProcessPayments and
    ''' fills PaymentsRec in API mode. The status handling is identical, so 200, 404 and 500 replies
    ''' all set RetVal True.
    ''' </summary>
    Public Function ListPayments() As Boolean
        Dim RetVal As Boolean
        Dim Pb As frmPB = Nothing
        Dim msg() As String

        RetVal = False

        If Not (m_VRIDS Is Nothing) Then
            Dim upb As Integer
            upb = UBound(m_VRIDS)
            If m_IsAPI Then
                PaymentsRec = New List(Of Payment)
            Else
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                Pb = New frmPB()
                Pb.Init("Getting Payments", (upb + 1) * 2)
                Pb.Show()
            End If
            For i = 0 To upb

                Dim auth As API_Base = m_Con.API_GetVATRetDataBaseData(m_VRIDS(i))

                Try
                    RetVal = False
                    If Not Pb Is Nothing Then Pb.IncPB("Checking Access")
                    Dim state As IAuthorizationState = GetState(auth)
                    If GetAccessTokenExcAuth(state, auth) Then
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Payments")
                        Dim doagain As Boolean
                        Dim ret As ResponseStat

                        doagain = False
                        Do
                            ret = PaymentsForDate(auth, StartDt, EndDt)
                            Select Case ret.Code
                                Case 200
                                    RetVal = True
                                    ' An empty 200 body, or ProcessPayments returning False, is
                                    ' reported as no payments only in UI mode. API mode returns
                                    ' True with no error recorded.
                                    If ret.Msg = "" OrElse ProcessPayments(auth, ret.Msg) = False Then
                                        If Not m_IsAPI Then
                                            BaseErrMsg(Nothing, auth, "No VAT Payments for the period", "")
                                        End If
                                    End If
                                    doagain = False
                                ' A 404 counts as an empty period, so RetVal is set True.
                                Case 404
                                    RetVal = True
                                    If Not m_IsAPI Then
                                        BaseErrMsg(Nothing, auth, "No VAT Payments for the period", "")
                                    End If
                                    doagain = False
                                Case 401
                                    ' Only the first 401 for an identifier can trigger
                                    ' ForceRefresh and a retry. A repeated 401 is reported as an
                                    ' error.
                                    If doagain = False AndAlso ForceRefresh(state, auth) Then
                                        doagain = True
                                    Else
                                        If m_IsAPI Then
                                            m_LastErrDesc = ret.API_ErrMsg
                                            m_LastErrCode = ret.API_ErrCode
                                            If ret.Msg <> "" Then
                                                m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                            End If
                                        Else
                                            msg = Nothing
                                            If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                            BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                        End If
                                        doagain = False
                                    End If
                                Case 500
                                    RetVal = True
                                    If m_IsAPI Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        BaseErrMsg(Nothing, auth, "The HMRC Gateway encountered an error", "500")
                                    End If
                                    doagain = False
                                Case Else
                                    If m_IsAPI Then
                                        m_LastErrDesc = ret.API_ErrMsg
                                        m_LastErrCode = ret.API_ErrCode
                                        If ret.Msg <> "" Then
                                            m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                        End If
                                    Else
                                        msg = Nothing
                                        If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                        BaseErrMsg(msg, auth, ret.ErrMsg, ret.Code)
                                    End If
                                    doagain = False
                            End Select
                        Loop While doagain
                    Else
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Payments")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    Dim msgc As String
                    msgc = TestExcMsg(ex)
                    If Not m_IsAPI Then
                        BaseErrMsg(New String() {msgc}, auth, "", "")
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msgc
                    End If
                End Try
                If Not Pb Is Nothing Then Pb.SetPB((i + 1) * 2)
            Next i
            If Not Pb Is Nothing Then Pb.Close()
        End If

        RaiseEvent Finish(Me, Process.ListPyts, RetVal)
        Return RetVal
    End Function

    ''' <summary>
    ''' Loads connection data with API_GetVATRetDataBaseDataForSender instead of the per-return
    ''' variant. It calls AuthRequests, which takes no date range, and parses the body with
    ''' ProcessAuthRequest using UseAltLVOrder, filling AuthReqRec in API mode. Errors in UI mode go
    ''' through AgentAuthErrMSg with False as the last argument. Unlike the other methods, UI mode
    ''' also writes the last-error fields.
    ''' </summary>
    Public Function ListAuthRequests() As Boolean
        Dim RetVal As Boolean
        Dim Pb As frmPB = Nothing
        Dim msg() As String

        RetVal = False

        If Not (m_VRIDS Is Nothing) Then
            Dim upb As Integer
            upb = UBound(m_VRIDS)
            If m_IsAPI Then
                AuthReqRec = New List(Of Invitations)
            Else
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                Pb = New frmPB()
                Pb.Init("Getting Invitations", (upb + 1) * 2)
                Pb.Show()
            End If
            For i = 0 To upb

                Dim auth As API_Base = m_Con.API_GetVATRetDataBaseDataForSender(m_VRIDS(i))

                Try
                    RetVal = False
                    If Not Pb Is Nothing Then Pb.IncPB("Checking Access")
                    Dim state As IAuthorizationState = GetState(auth)
                    If GetAccessTokenExcAuth(state, auth) Then
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Invitations")
                        Dim doagain As Boolean
                        Dim ret As ResponseStat

                        doagain = False
                        Do
                            ret = AuthRequests(auth)
                            Select Case ret.Code
                                ' A 204 is handled the same as a 200. An empty body in either case
                                ' leads to the "No Invitations" path.
                                Case 200, 204
                                    RetVal = True
                                    If ret.Msg = "" OrElse ProcessAuthRequest(auth, ret.Msg, UseAltLVOrder) = False Then
                                        If Not m_IsAPI Then
                                            AgentAuthErrMSg(Nothing, auth, "No Invitations", "", False)
                                            ' In UI mode the no-data case also sets m_LastErrDesc,
                                            ' with an empty m_LastErrCode. In API mode both fields
                                            ' are left unchanged.
                                            m_LastErrDesc = "No Invitations"
                                            m_LastErrCode = ""
                                        End If
                                    End If
                                    doagain = False
                                Case 401
                                    If doagain = False AndAlso ForceRefresh(state, auth) Then
                                        doagain = True
                                    Else
                                        If m_IsAPI Then
                                            m_LastErrDesc = ret.API_ErrMsg
                                            m_LastErrCode = ret.API_ErrCode
                                            If ret.Msg <> "" Then
                                                m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                            End If
                                        Else
                                            msg = Nothing
                                            If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                            AgentAuthErrMSg(msg, auth, ret.ErrMsg, ret.Code, False)
                                            ' In UI mode the raw API_ErrMsg and API_ErrCode are
                                            ' copied into the last-error fields. The text from the
                                            ' response body that API mode uses is not applied
                                            ' here.
                                            m_LastErrDesc = ret.API_ErrMsg
                                            m_LastErrCode = ret.API_ErrCode
                                        End If
                                        doagain = False
                                    End If
                                Case 500
                                    RetVal = True
                                    If m_IsAPI Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        AgentAuthErrMSg(Nothing, auth, "The HMRC Gateway encountered an error", "500", False)
                                    End If
                                    doagain = False
                                Case Else
                                    If m_IsAPI Then
                                        m_LastErrDesc = ret.API_ErrMsg
                                        m_LastErrCode = ret.API_ErrCode
                                        If ret.Msg <> "" Then
                                            m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                        End If
                                    Else
                                        msg = Nothing
                                        If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                        AgentAuthErrMSg(msg, auth, ret.ErrMsg, ret.Code, False)
                                        m_LastErrDesc = ret.API_ErrMsg
                                        m_LastErrCode = ret.API_ErrCode
                                    End If
                                    doagain = False
                            End Select
                        Loop While doagain
                    Else
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Invitations")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    Dim msgc As String
                    msgc = TestExcMsg(ex)
                    If Not m_IsAPI Then
                        ' Both modes record SUB_ERROR and the exception text. UI mode also passes
                        ' the text to AgentAuthErrMSg.
                        AgentAuthErrMSg(New String() {msgc}, auth, "", "", False)
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msgc
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msgc
                    End If
                End Try
                If Not Pb Is Nothing Then Pb.SetPB((i + 1) * 2)
            Next i
            If Not Pb Is Nothing Then Pb.Close()
        End If

        RaiseEvent Finish(Me, Process.ListAuthReq, RetVal)
        Return RetVal
    End Function

    ''' <summary>
    ''' Loops over AgntID instead of m_VRIDS and loads API_Invitation data with
    ''' API_GetInvitationData. It calls Invitation for each ID and parses the body with
    ''' ProcessSingleAuthRequest, filling InvitationsRec in API mode. UI reporting goes through
    ''' AgentAuthErrMSg with True as the last argument. Only a 200 is handled as data, so a 204 here
    ''' goes to Case Else.
    ''' </summary>
    Public Function GetInvitations() As Boolean
        Dim RetVal As Boolean
        Dim Pb As frmPB = Nothing
        Dim msg() As String

        RetVal = False

        ' When AgntID is Nothing, no work is done and Finish is raised with False.
        If Not (AgntID Is Nothing) Then
            Dim upb As Integer
            ' upb + 1 is the number of agent IDs, and each one is allowed two progress steps.
            upb = UBound(AgntID)
            If m_IsAPI Then

                InvitationsRec = New List(Of Invitations)
            Else
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                Pb = New frmPB()
                Pb.Init("Getting Invitations", (upb + 1) * 2)
                Pb.Show()
            End If
            For i = 0 To upb

                Dim auth As API_Invitation = m_Con.API_GetInvitationData(AgntID(i))

                Try
                    RetVal = False
                    If Not Pb Is Nothing Then Pb.IncPB("Checking Access")
                    Dim state As IAuthorizationState = GetState(auth)
                    If GetAccessTokenExcAuth(state, auth) Then
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Invitations")
                        Dim doagain As Boolean
                        Dim ret As ResponseStat

                        doagain = False
                        Do
                            ret = Invitation(auth)
                            Select Case ret.Code
                                Case 200
                                    RetVal = True
                                    ' An empty 200 body, or ProcessSingleAuthRequest returning
                                    ' False, gives "No Invitations" in UI mode only. API mode
                                    ' records nothing.
                                    If ret.Msg = "" OrElse ProcessSingleAuthRequest(auth, ret.Msg, UseAltLVOrder) = False Then
                                        If Not m_IsAPI Then
                                            AgentAuthErrMSg(Nothing, auth, "No Invitations", "", True)
                                        End If
                                    End If
                                    doagain = False
                                Case 401
                                    If doagain = False AndAlso ForceRefresh(state, auth) Then
                                        doagain = True
                                    Else
                                        If m_IsAPI Then
                                            m_LastErrDesc = ret.API_ErrMsg
                                            m_LastErrCode = ret.API_ErrCode
                                            If ret.Msg <> "" Then
                                                m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                            End If
                                        Else
                                            msg = Nothing
                                            If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                            ' UI mode only reports through AgentAuthErrMSg. Unlike
                                            ' ListAuthRequests, it leaves m_LastErrCode and
                                            ' m_LastErrDesc unchanged.
                                            AgentAuthErrMSg(msg, auth, ret.ErrMsg, ret.Code, True)
                                        End If
                                        doagain = False
                                    End If
                                Case 500
                                    RetVal = True
                                    If m_IsAPI Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        ' A 500 sets RetVal True in both modes, so callers must
                                        ' check the last-error fields or the form messages to tell
                                        ' it apart from success.
                                        AgentAuthErrMSg(Nothing, auth, "The HMRC Gateway encountered an error", "500", True)
                                    End If
                                    doagain = False
                                Case Else
                                    If m_IsAPI Then
                                        m_LastErrDesc = ret.API_ErrMsg
                                        m_LastErrCode = ret.API_ErrCode
                                        If ret.Msg <> "" Then
                                            m_LastErrDesc = GetConErrorFromString(ret.Msg, m_LastErrCode)
                                        End If
                                    Else
                                        msg = Nothing
                                        If ret.Msg <> "" Then msg = GetErrorsFromString(ret.Msg)
                                        AgentAuthErrMSg(msg, auth, ret.ErrMsg, ret.Code, True)
                                    End If
                                    doagain = False
                            End Select
                        Loop While doagain
                    Else
                        If Not Pb Is Nothing Then Pb.IncPB("Getting Invitations")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    Dim msgc As String
                    msgc = TestExcMsg(ex)
                    If Not m_IsAPI Then
                        AgentAuthErrMSg(New String() {msgc}, auth, "", "", True)
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msgc
                    End If
                End Try
                ' SetPB brings the bar to this ID's step boundary. For the third ID (i = 2) it is
                ' set to 6.
                If Not Pb Is Nothing Then Pb.SetPB((i + 1) * 2)
            Next i
            If Not Pb Is Nothing Then Pb.Close()
        End If

        RaiseEvent Finish(Me, Process.GetInvitations, RetVal)
        Return RetVal
    End Function
End Class
