' Runs agent-side calls to the HMRC gateway, both in batches and for a single sender: deleting
' invitations, checking agent relationships, listing penalties and fetching financial details.
' Each method follows the same path. It loads a record from m_Con, builds an OAuth2 state with
' GetState, gets a token with GetAccessTokenExcAuth, then sends the request in a loop that retries
' once after ForceRefresh when the reply is 401. m_IsAPI decides where outcomes go: in API mode
' they land in m_LastErrCode and m_LastErrDesc, otherwise they go through AgentAuthErrMSg or
' BaseErrMsg, and batches show an frmPB progress window. Every method ends by raising Finish or
' FinishWithError with its Process value and result.
Imports DotNetOpenAuth
Imports LandaVio
Imports VATProTypes

Partial Public Class cVATSub

    ''' <summary>
    ''' Deletes the invitation for each id in AgntID, with one gateway call per id. The result is
    ''' reset to False at the start of each id, so the value returned and passed to Finish reflects
    ''' only the last id processed. Either a 204 or a 500 for that id makes it True. When AgntID is
    ''' Nothing no call is made and Finish still fires with False.
    ''' </summary>
    Public Function DeleteInvitations() As Boolean
        DeleteInvitations = False
        Dim pb As frmPB = Nothing
        If AgntID IsNot Nothing Then
            ' ub is the last index, and the bar gets two steps per id. For example, three ids give
            ' ub = 2 and (2 + 1) * 2 = 6 steps.
            Dim ub As Integer = UBound(AgntID)
            ' Only the interactive mode resets the Failed and Success lists and shows progress. In
            ' API mode pb stays Nothing, so every pb call below is skipped.
            If m_IsAPI = False Then
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                pb = New frmPB
                pb.Init("Deleting Invitations", (ub + 1) * 2)
                pb.Show()
            End If
            For i As Integer = 0 To ub
                ' The invitation record is loaded outside the Try, so an exception from this call
                ' is not handled per id and propagates out of the method.
                Dim Inv As LandaVio.API_Invitation = m_Con.API_GetInvitationData(AgntID(i))


                Try
                    DeleteInvitations = False
                    ' This is the first of two progress steps for this id. The second is taken on
                    ' either branch of the token check, so each id always advances the bar by two.
                    If pb IsNot Nothing Then pb.IncPB("Checking Access")
                    Dim state As OAuth2.IAuthorizationState = GetState(Inv)
                    ' The request is sent only when a token was obtained. When it was not, nothing
                    ' is reported here and the loop moves on to the next id.
                    If GetAccessTokenExcAuth(state, Inv) = True Then
                        If pb IsNot Nothing Then pb.IncPB("Deleting Invitations")
                        Dim refresh As Boolean = False
                        Dim rs As ResponseStat
                        ' The loop runs at most twice. refresh becomes True only after a first 401
                        ' that ForceRefresh recovers from, and every branch that ends a pass sets
                        ' it back to False.
                        Do
                            rs = DeleteInvitationReq(Inv)
                            Select Case rs.Code
                                ' 204 No Content is the success reply for the delete, and only
                                ' this reply calls DelInvitationSuc.
                                Case 204
                                    DeleteInvitations = True
                                    DelInvitationSuc(Inv)
                                    refresh = False
                                Case 401
                                    ' AndAlso means ForceRefresh is only tried on the first 401.
                                    ' Trace: 401 with refresh False, ForceRefresh returns True,
                                    ' refresh becomes True and the request is resent. A second 401
                                    ' sees refresh True, falls to the report branch, resets
                                    ' refresh and ends the loop.
                                    If refresh = False AndAlso ForceRefresh(state, Inv) Then
                                        refresh = True
                                    Else
                                        If m_IsAPI = True Then
                                            m_LastErrDesc = rs.API_ErrMsg
                                            m_LastErrCode = rs.API_ErrCode
                                            ' A non-empty response body replaces the API error
                                            ' text with the text that GetConErrorFromString parses
                                            ' from it, using the current code.
                                            If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                        Else
                                            Dim msgs() As String = Nothing
                                            If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                            AgentAuthErrMSg(msgs, Inv, rs.ErrMsg, CStr(rs.Code), True)
                                        End If
                                        refresh = False
                                    End If
                                ' A gateway 500 still counts as a completed call for the result
                                ' value, but the error text is reported as well.
                                Case 500
                                    DeleteInvitations = True
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        AgentAuthErrMSg(Nothing, Inv, "The HMRC Gateway encountered an error", "500", True)
                                    End If
                                    refresh = False
                                ' Any other status is reported the same way as a 401 that could
                                ' not be recovered.
                                Case Else
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = rs.API_ErrMsg
                                        m_LastErrCode = rs.API_ErrCode
                                        If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                    Else
                                        Dim msgs() As String = Nothing
                                        If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                        AgentAuthErrMSg(msgs, Inv, rs.ErrMsg, CStr(rs.Code), True)
                                    End If
                                    refresh = False
                            End Select
                        Loop While refresh = True

                    Else
                        If pb IsNot Nothing Then pb.IncPB("Deleting Invitations")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    ' ExitExc is swallowed without any report. Any other exception is turned into
                    ' a message by TestExcMsg and recorded against this id only, so the loop
                    ' carries on with the next id.
                    Dim msg As String = TestExcMsg(ex)
                    If m_IsAPI = False Then
                        AgentAuthErrMSg(New String() {msg}, Inv, "", "", True)
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msg
                    End If
                End Try
                ' Moves the bar to the end of this id's two steps whatever path was taken. For
                ' example, after the second id it shows 4 of 6.
                If pb IsNot Nothing Then pb.SetPB((i + 1) * 2)

            Next
            If pb IsNot Nothing Then pb.Close()
        End If

        ' Finish fires even when AgntID was Nothing, carrying the last per-id result.
        RaiseEvent Finish(Me, Process.DeleteInvitations, DeleteInvitations)
    End Function

    ''' <summary>
    ''' Deletes one invitation, invID, using the base record of the sender. There is no progress
    ''' window and no reset of Failed and Success, and a 204 does not call DelInvitationSuc. A
    ''' sndrID of zero or less skips the call, and Finish is raised with False.
    ''' </summary>
    Public Function DeleteInvitation(sndrID As Long, invID As String) As Boolean
        DeleteInvitation = False

        If sndrID > 0 Then
            Dim state As OAuth2.IAuthorizationState
            ' The record is loaded outside the Try, so a failure here leaves the method before
            ' Finish is raised.
            Dim Inv As LandaVio.API_Base = m_Con.API_GetVATRetDataBaseDataForSender(sndrID)

            Try
                DeleteInvitation = False
                state = GetState(Inv)
                If GetAccessTokenExcAuth(state, Inv) = True Then
                    Dim refresh As Boolean = False
                    Dim rs As ResponseStat
                    Do
                        ' Uses the same one-retry-after-refresh loop as the batch version. The
                        ' invitation id is passed in explicitly rather than taken from the loaded
                        ' record.
                        rs = DeleteInvitationReq(Inv, invID)
                        Select Case rs.Code
                            Case 204
                                DeleteInvitation = True
                                refresh = False
                            Case 401
                                If refresh = False AndAlso ForceRefresh(state, Inv) Then
                                    refresh = True
                                Else
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = rs.API_ErrMsg
                                        m_LastErrCode = rs.API_ErrCode
                                        If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                    Else
                                        Dim msgs() As String = Nothing
                                        If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                        AgentAuthErrMSg(msgs, Inv, rs.ErrMsg, CStr(rs.Code), True)
                                    End If
                                    refresh = False
                                End If
                            Case 500
                                ' As in the batch path, a 500 is reported but the method still
                                ' returns True.
                                DeleteInvitation = True
                                If m_IsAPI = True Then
                                    m_LastErrDesc = "The HMRC Gateway encountered an error"
                                    m_LastErrCode = "500"
                                Else
                                    AgentAuthErrMSg(Nothing, Inv, "The HMRC Gateway encountered an error", "500", True)
                                End If
                                refresh = False
                            Case Else
                                If m_IsAPI = True Then
                                    m_LastErrDesc = rs.API_ErrMsg
                                    m_LastErrCode = rs.API_ErrCode
                                    If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                Else
                                    Dim msgs() As String = Nothing
                                    If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                    AgentAuthErrMSg(msgs, Inv, rs.ErrMsg, CStr(rs.Code), True)
                                End If
                                refresh = False
                        End Select
                    Loop While refresh = True

                End If
            Catch ex As ExitExc
            Catch ex As Exception
                ' ExitExc ends the attempt silently. Other exceptions are reported through the
                ' mode-specific channel and leave the result False.
                Dim msg As String = TestExcMsg(ex)
                If m_IsAPI = False Then
                    AgentAuthErrMSg(New String() {msg}, Inv, "", "", True)
                Else
                    m_LastErrCode = "SUB_ERROR"
                    m_LastErrDesc = msg
                End If
            End Try

        End If

        ' Raises the same Process value as the batch delete.
        RaiseEvent Finish(Me, Process.DeleteInvitations, DeleteInvitation)
    End Function

    ''' <summary>
    ''' Checks the agent relationship for each id in AgntID and mirrors DeleteInvitations. There are
    ''' two progress steps per id and errors are handled per id. The result reflects the last id,
    ''' and both 204 and 500 give True.
    ''' </summary>
    Public Function CheckRelationShip() As Boolean
        CheckRelationShip = False
        Dim pb As frmPB = Nothing

        If AgntID IsNot Nothing Then
            Dim ub As Integer = UBound(AgntID)
            If m_IsAPI = False Then
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                pb = New frmPB
                pb.Init("Checking Relationships", (ub + 1) * 2)
                pb.Show()
            End If
            For i As Integer = 0 To ub
                ' The agent authorisation record is loaded outside the Try, so an exception from
                ' this call is not handled per id.
                Dim AuthAgent As LandaVio.API_AuthAgent = m_Con.API_GetVATAgentAuthData(AgntID(i))

                Try
                    CheckRelationShip = False
                    If pb IsNot Nothing Then pb.IncPB("Checking Access")
                    ' The token check uses the agent record itself, so the credentials come from
                    ' that record.
                    Dim state As OAuth2.IAuthorizationState = GetState(AuthAgent)
                    If GetAccessTokenExcAuth(state, AuthAgent) = True Then
                        If pb IsNot Nothing Then pb.IncPB("Checking Relationships")
                        Dim refresh As Boolean = False
                        Dim rs As ResponseStat
                        Do
                            ' Resends the same request after a forced refresh. The agent record
                            ' carries everything the request needs.
                            rs = CheckRelationshipsReq(AuthAgent)
                            Select Case rs.Code
                                Case 204
                                    CheckRelationShip = True
                                    ' On success ChkRelSuc receives the full stored agent record.
                                    ChkRelSuc(AuthAgent)
                                    refresh = False
                                Case 401
                                    ' Retries only once: a second 401 finds refresh already True
                                    ' and goes to the report branch.
                                    If refresh = False AndAlso ForceRefresh(state, AuthAgent) Then
                                        refresh = True
                                    Else
                                        If m_IsAPI = True Then
                                            m_LastErrDesc = rs.API_ErrMsg
                                            m_LastErrCode = rs.API_ErrCode
                                            If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                        Else
                                            Dim msgs() As String = Nothing
                                            If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                            AgentAuthErrMSg(msgs, AuthAgent, rs.ErrMsg, CStr(rs.Code), True)
                                        End If
                                        refresh = False
                                    End If
                                Case 500
                                    CheckRelationShip = True
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        AgentAuthErrMSg(Nothing, AuthAgent, "The HMRC Gateway encountered an error", "500", True)
                                    End If
                                    refresh = False
                                Case Else
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = rs.API_ErrMsg
                                        m_LastErrCode = rs.API_ErrCode
                                        If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                    Else
                                        Dim msgs() As String = Nothing
                                        If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                        AgentAuthErrMSg(msgs, AuthAgent, rs.ErrMsg, CStr(rs.Code), True)
                                    End If
                                    refresh = False
                            End Select
                        Loop While refresh = True

                    Else
                        ' Keeps the count at two steps per id when no token was obtained.
                        If pb IsNot Nothing Then pb.IncPB("Checking Relationships")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    ' The failure is recorded against this agent record, and the loop moves on to
                    ' the next id.
                    Dim msg As String = TestExcMsg(ex)
                    If m_IsAPI = False Then
                        AgentAuthErrMSg(New String() {msg}, AuthAgent, "", "", True)
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msg
                    End If
                End Try

                ' Moves the bar to the end of this id's two steps even after an exception.
                If pb IsNot Nothing Then pb.SetPB((i + 1) * 2)

            Next
            If pb IsNot Nothing Then pb.Close()


        End If

        ' Raises the relationship process with the result of the last id, or False when AgntID was
        ' Nothing.
        RaiseEvent Finish(Me, Process.CheckRelationships, CheckRelationShip)
    End Function

    ''' <summary>
    ''' Checks one relationship for a sender against a VRN and known fact supplied by the caller
    ''' rather than a stored agent record. In interactive mode it resets Failed and Success but
    ''' shows no progress window. A sndrID of zero or less skips the call.
    ''' </summary>
    Public Function CheckRelationShip(sndrID As Long, vrn As String, vrd As String) As Boolean
        CheckRelationShip = False

        If sndrID > 0 Then
            If m_IsAPI = False Then
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
            End If


            ' The sender's base record supplies the credentials and the ARN, while vrn and vrd
            ' come from the caller.
            Dim AuthAgent As LandaVio.API_Base = m_Con.API_GetVATRetDataBaseDataForSender(sndrID)

            Try
                CheckRelationShip = False
                Dim state As OAuth2.IAuthorizationState = GetState(AuthAgent)
                If GetAccessTokenExcAuth(state, AuthAgent) = True Then
                    Dim refresh As Boolean = False
                    Dim rs As ResponseStat
                    Do
                        rs = CheckRelationshipsReq(AuthAgent, vrn, vrd)
                        Select Case rs.Code
                            Case 204
                                CheckRelationShip = True
                                ' No agent record exists on this path, so one is built from the
                                ' sender's ARN plus the caller's vrn and vrd (as knownFact). This
                                ' gives ChkRelSuc the same fields the batch path provides.
                                ChkRelSuc(New API_AuthAgent With {.ARN = AuthAgent.ARN, .VRN = vrn, .knownFact = vrd})
                                refresh = False
                            Case 401
                                If refresh = False AndAlso ForceRefresh(state, AuthAgent) Then
                                    refresh = True
                                Else
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = rs.API_ErrMsg
                                        m_LastErrCode = rs.API_ErrCode
                                        If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                    Else
                                        Dim msgs() As String = Nothing
                                        If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                        AgentAuthErrMSg(msgs, AuthAgent, rs.ErrMsg, CStr(rs.Code), True)
                                    End If
                                    ' Clearing refresh ends the loop after the error has been
                                    ' reported.
                                    refresh = False
                                End If
                            Case 500
                                ' A 500 is reported but still returns True, as in the batch check.
                                CheckRelationShip = True
                                If m_IsAPI = True Then
                                    m_LastErrDesc = "The HMRC Gateway encountered an error"
                                    m_LastErrCode = "500"
                                Else
                                    AgentAuthErrMSg(Nothing, AuthAgent, "The HMRC Gateway encountered an error", "500", True)
                                End If
                                refresh = False
                            Case Else
                                If m_IsAPI = True Then
                                    m_LastErrDesc = rs.API_ErrMsg
                                    m_LastErrCode = rs.API_ErrCode
                                    If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                Else
                                    Dim msgs() As String = Nothing
                                    If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                    AgentAuthErrMSg(msgs, AuthAgent, rs.ErrMsg, CStr(rs.Code), True)
                                End If
                                refresh = False
                        End Select
                    Loop While refresh = True


                End If
            Catch ex As ExitExc
            Catch ex As Exception
                ' Exceptions other than ExitExc are reported against the sender's base record.
                Dim msg As String = TestExcMsg(ex)
                If m_IsAPI = False Then
                    AgentAuthErrMSg(New String() {msg}, AuthAgent, "", "", True)
                Else
                    m_LastErrCode = "SUB_ERROR"
                    m_LastErrDesc = msg
                End If
            End Try



        End If

        ' Uses the same Process value as the batch check, so an event handler cannot tell the two
        ' apart by that value.
        RaiseEvent Finish(Me, Process.CheckRelationships, CheckRelationShip)
    End Function
    ''' <summary>
    ''' Fetches penalties for each return id in m_VRIDS. In API mode PenaltiesRec is replaced by a
    ''' new Penalties before the loop; in interactive mode the lists and progress bar are set up
    ''' instead. Errors go through BaseErrMsg rather than AgentAuthErrMSg. The result is reset for
    ''' each id, so it reflects only the last one.
    ''' </summary>
    Public Function ListPenalties() As Boolean
        ListPenalties = False
        Dim pb As frmPB = Nothing

        If m_VRIDS IsNot Nothing Then
            Dim ub As Integer = UBound(m_VRIDS)
            If m_IsAPI = True Then
                PenaltiesRec = New Penalties
            Else
                Failed = New List(Of ListViewItem)
                Success = New List(Of ListViewItem)
                pb = New frmPB
                pb.Init("Getting Penalties", (ub + 1) * 2)
                pb.Show()
            End If
            For i As Integer = 0 To ub
                ' Loaded by return id, whereas the agent methods above load by agent or sender id.
                Dim VRC As LandaVio.API_Base = m_Con.API_GetVATRetDataBaseData(m_VRIDS(i))


                Try
                    ListPenalties = False
                    ' Two progress steps per id, as in the agent batches.
                    If pb IsNot Nothing Then pb.IncPB("Checking Access")
                    Dim state As OAuth2.IAuthorizationState = GetState(VRC)

                    If GetAccessTokenExcAuth(state, VRC) = True Then
                        If pb IsNot Nothing Then pb.IncPB("Getting Penalties")
                        Dim refresh As Boolean = False
                        Dim rs As ResponseStat
                        Do
                            rs = PenaltiesForVRN(VRC)
                            Select Case rs.Code
                                Case 200
                                    ListPenalties = True
                                    ' A 200 counts as success even when there are no penalties. An
                                    ' empty body, or ProcessPenalties returning False, shows "No
                                    ' Penalties" in interactive mode and is silent in API mode.
                                    ' OrElse stops ProcessPenalties from being called on an empty
                                    ' body.
                                    If rs.Msg = "" OrElse Not ProcessPenalties(VRC, rs.Msg) Then
                                        If m_IsAPI = False Then
                                            BaseErrMsg(Nothing, VRC, "No Penalties", "")
                                        End If
                                    End If
                                    refresh = False
                                ' A 404 is treated as an empty penalty list rather than an error,
                                ' so the result is True.
                                Case 404
                                    ListPenalties = True
                                    If m_IsAPI = False Then
                                        BaseErrMsg(Nothing, VRC, "No Penalties", "")
                                    End If
                                    refresh = False
                                Case 401
                                    ' Retries only once: a second 401 finds refresh already True
                                    ' and goes to the report branch.
                                    If refresh = False AndAlso ForceRefresh(state, VRC) Then
                                        refresh = True
                                    Else
                                        If m_IsAPI = True Then
                                            m_LastErrDesc = rs.API_ErrMsg
                                            m_LastErrCode = rs.API_ErrCode
                                            If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                        Else
                                            Dim msgs() As String = Nothing
                                            If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                            BaseErrMsg(msgs, VRC, rs.ErrMsg, CStr(rs.Code))
                                        End If
                                        refresh = False
                                    End If
                                Case 500
                                    ' A 500 also leaves the result True.
                                    ListPenalties = True
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = "The HMRC Gateway encountered an error"
                                        m_LastErrCode = "500"
                                    Else
                                        'This shouldnt be classed as an error
                                        BaseErrMsg(Nothing, VRC, "The HMRC Gateway encountered an error", "500")
                                    End If
                                    refresh = False
                                ' Unrecognised statuses are reported with the gateway's code and
                                ' parsed messages.
                                Case Else
                                    If m_IsAPI = True Then
                                        m_LastErrDesc = rs.API_ErrMsg
                                        m_LastErrCode = rs.API_ErrCode
                                        If rs.Msg <> "" Then m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                    Else
                                        Dim msgs() As String = Nothing
                                        If rs.Msg <> "" Then msgs = MiscSub.GetErrorsFromString(rs.Msg)
                                        BaseErrMsg(msgs, VRC, rs.ErrMsg, CStr(rs.Code))
                                    End If
                                    refresh = False
                            End Select
                        Loop While refresh = True

                    Else
                        If pb IsNot Nothing Then pb.IncPB("Getting Penalties")
                    End If
                Catch ex As ExitExc
                Catch ex As Exception
                    ' The failure is recorded for this return id only, and the loop continues with
                    ' the next id.
                    Dim msg As String = TestExcMsg(ex)
                    If m_IsAPI = False Then
                        BaseErrMsg(New String() {msg}, VRC, "", "")
                    Else
                        m_LastErrCode = "SUB_ERROR"
                        m_LastErrDesc = msg
                    End If
                End Try
                ' Moves the bar to the end of this id's two steps whatever happened above.
                If pb IsNot Nothing Then pb.SetPB((i + 1) * 2)

            Next
            If pb IsNot Nothing Then pb.Close()
        End If

        ' Raises Finish with the result of the last return id, or False when m_VRIDS was Nothing.
        RaiseEvent Finish(Me, Process.GetPenaties, ListPenalties)
    End Function


    ''' <summary>
    ''' Fetches financial details for the single return vrID and pcr. Unlike the other methods, it
    ''' reports through m_LastErrCode and m_LastErrDesc in both modes and raises FinishWithError
    ''' with a separate error string. FinancialDet is set to Nothing before anything else. gotDets
    ''' becomes True only when a 200 arrives with a body.
    ''' </summary>
    Public Sub GetFinancialDets()
        Dim gotDets As Boolean = False
        Dim pb As frmPB = Nothing
        FinancialDet = Nothing
        ' finerr is the text passed to FinishWithError. It stays empty on success and when an
        ' exception is caught.
        Dim finerr As String = ""
        ' When vrID is zero or less no call is made, and FinishWithError reports False with an
        ' empty message.
        If vrID > 0 Then

            Dim VRC As LandaVio.API_Base = m_Con.API_GetVATRetDataBaseData(vrID)


            Try
                If m_IsAPI = False Then
                    pb = New frmPB
                    ' There are two steps, one for the token check and one for the request. There
                    ' is no resync, so if no token is obtained the bar closes after one step.
                    pb.Init("Getting Financial Details", 2)
                    pb.Show()
                End If
                If pb IsNot Nothing Then pb.IncPB("Checking Access")
                Dim state As OAuth2.IAuthorizationState = GetState(VRC)

                ' When no token is obtained nothing is recorded here and gotDets stays False.
                If GetAccessTokenExcAuth(state, VRC) = True Then
                    Dim refresh As Boolean = False
                    Dim rs As ResponseStat
                    If pb IsNot Nothing Then pb.IncPB("Getting Financial Details")
                    Do
                        rs = FinancialDetsForVRNAndPCR(VRC, pcr)
                        Select Case rs.Code
                            Case 200
                                ' A 200 with an empty body is reported with the NODETS code, and
                                ' gotDets stays False.
                                If rs.Msg = "" Then

                                    m_LastErrDesc = "No Detail Found"
                                    finerr = m_LastErrDesc
                                    m_LastErrCode = "NODETS"
                                Else
                                    ProcessFinicalDets(VRC, rs.Msg)
                                    gotDets = True
                                End If
                                refresh = False
                            ' Unlike ListPenalties, a 404 here is a failure, and the gateway's own
                            ' error text and code are kept.
                            Case 404
                                m_LastErrDesc = rs.API_ErrMsg
                                finerr = m_LastErrDesc
                                m_LastErrCode = rs.API_ErrCode
                                refresh = False
                            Case 401
                                If refresh = False AndAlso ForceRefresh(state, VRC) Then
                                    refresh = True
                                Else
                                    ' finerr takes the API text before it may be replaced below.
                                    ' So with a non-empty body, m_LastErrDesc holds the parsed
                                    ' text while FinishWithError still receives rs.API_ErrMsg.
                                    m_LastErrDesc = rs.API_ErrMsg
                                    finerr = m_LastErrDesc
                                    m_LastErrCode = rs.API_ErrCode

                                    If rs.Msg <> "" Then
                                        m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                    End If
                                    refresh = False
                                End If
                            Case 500
                                ' The fixed gateway text goes to both m_LastErrDesc and finerr,
                                ' and gotDets stays False.
                                m_LastErrDesc = "The HMRC Gateway encountered an error"
                                finerr = m_LastErrDesc
                                m_LastErrCode = "500"
                                refresh = False
                            Case Else
                                ' Same split as the 401 branch: finerr keeps the API text while
                                ' m_LastErrDesc may be replaced by the parsed body text.
                                m_LastErrDesc = rs.API_ErrMsg
                                finerr = m_LastErrDesc
                                m_LastErrCode = rs.API_ErrCode
                                If rs.Msg <> "" Then
                                    m_LastErrDesc = MiscSub.GetConErrorFromString(rs.Msg, m_LastErrCode)
                                End If
                                refresh = False
                        End Select
                    Loop While refresh = True

                End If
            Catch ex As ExitExc
            Catch ex As Exception
                ' Exceptions set the error fields but leave finerr as it was, so FinishWithError
                ' can report False with an empty message.
                Dim msg As String = TestExcMsg(ex)

                m_LastErrCode = "SUB_ERROR"
                m_LastErrDesc = msg

            End Try
        End If
        ' Closed outside the Try, so the window also goes away after an exception.
        If pb IsNot Nothing Then pb.Close()

        ' Reports the outcome together with finerr, so callers get the error text along with the
        ' flag.
        RaiseEvent FinishWithError(Me, Process.GetFinancialDets, gotDets, finerr)

    End Sub

End Class
