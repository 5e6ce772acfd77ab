' Stands in for HMRC's sandbox (see HmrcSandbox.vb). This file: the agent authorisation API. An
' agent's invitation to a VAT client is checked against the client's registration date; the
' client accepts or rejects it through the test-support endpoint, and an accepted one is a
' relationship the agent can check. A pending invitation can be cancelled; it expires in 21 days.
Imports Newtonsoft.Json.Linq

Partial Public Class HmrcSandbox

    Private Class Invitation
        Public ID, ARN, VRN, ClientType, Status As String
        Public Created, Updated As DateTime
    End Class

    Private ReadOnly InvitationsByID As New Dictionary(Of String, Invitation)
    Private ReadOnly Relationships As New HashSet(Of String)

    Private Function InvitationJson(I As Invitation) As JObject
        ' The clientActionUrl here is a fixed local address built from the ID, unlike HMRC's,
        ' which links to HMRC's own service for the client to respond.
        Return New JObject From {{"_links", New JObject From {{"self", New JObject From {{"href", "/agents/" & I.ARN & "/invitations/" & I.ID}}}}},
            {"created", IsoStamp(I.Created)}, {"expiresOn", IsoDate(I.Created.AddDays(21))}, {"arn", I.ARN}, {"service", New JArray("MTD-VAT")},
            {"status", I.Status}, {"clientActionUrl", "http://127.0.0.1/invitations/" & I.ID}, {"updated", IsoStamp(I.Updated)}}
    End Function

    Private Sub AgentApi(Ctx As HttpListenerContext, M As String, ARN As String, What As String, ID As String)
        ' This only checks that the ARN belongs to a created agent, not whose token signed the
        ' request, whereas HMRC lets an agent act only on its own ARN.
        If Not Agents.ContainsKey(ARN) Then
            Fail(Ctx, 403, "AGENT_NOT_SUBSCRIBED", "This agent needs to create an agent services account before they can use this service.")
            Return
        End If
        For Each I In InvitationsByID.Values
            If I.Status = "Pending" AndAlso I.Created.AddDays(21) < DateTime.UtcNow Then I.Status = "Expired"
        Next
        Dim Inv As Invitation = Nothing
        If ID <> "" AndAlso Not InvitationsByID.TryGetValue(ID, Inv) Then
            Fail(Ctx, 404, "INVITATION_NOT_FOUND", "The authorisation request cannot be found.")
            Return
        ElseIf Inv IsNot Nothing AndAlso Inv.ARN <> ARN Then
            Fail(Ctx, 403, "NO_PERMISSION_ON_AGENCY", "The user that is signed in cannot access this authorisation request. Their details do not match the agent business that created the authorisation request.")
            Return
        End If
        Select Case What & " " & M & If(ID = "", "", " id")
            Case "invitations POST", "relationships POST"
                Dim B As JObject = ReadJson(Ctx)
                Dim O As Org = Nothing
                If B Is Nothing OrElse B("service") Is Nothing OrElse Not B("service").Values(Of String).SequenceEqual({"MTD-VAT"}) Then
                    Fail(Ctx, 400, "UNSUPPORTED_SERVICE", "The service requested is not supported. Check the API documentation to find which services are supported.")
                ElseIf CStr(B("clientIdType")) <> "vrn" Then
                    Fail(Ctx, 400, "UNSUPPORTED_CLIENT_ID_TYPE", "Client identifier type is not supported. Check the API documentation to find which client identifier types are supported.")
                ElseIf What = "invitations" AndAlso CStr(B("clientType")) <> "business" AndAlso CStr(B("clientType")) <> "personal" Then
                    Fail(Ctx, 400, "UNSUPPORTED_CLIENT_TYPE", "The client type requested is not supported. Check the API documentation to find which client types are supported.")
                ElseIf Not Orgs.TryGetValue(If(CStr(B("clientId")), ""), O) Then
                    Fail(Ctx, 403, "CLIENT_REGISTRATION_NOT_FOUND", "The details provided for this client do not match HMRC's records.")
                ElseIf CStr(B("knownFact")) <> IsoDate(O.RegDate) Then
                    Fail(Ctx, 403, "VAT_REG_DATE_DOES_NOT_MATCH", "The VAT registration date provided does not match HMRC's record for the client.")
                ElseIf What = "relationships" Then
                    If Relationships.Contains(ARN & " " & O.VRN) Then Reply(Ctx, 204, "", Nothing) Else Fail(Ctx, 404, "RELATIONSHIP_NOT_FOUND", "Relationship is inactive. Agent cannot act on behalf of the client.")
                ElseIf Relationships.Contains(ARN & " " & O.VRN) Then
                    Fail(Ctx, 403, "ALREADY_AUTHORISED", "The client has already authorised the agent for this service. The agent does not need ask the client for this authorisation again.")
                ElseIf InvitationsByID.Values.Any(Function(X) X.ARN = ARN AndAlso X.VRN = O.VRN AndAlso X.Status = "Pending") Then
                    Fail(Ctx, 403, "DUPLICATE_AUTHORISATION_REQUEST", "An authorisation request for this service has already been created and is awaiting the client's response.")
                Else
                    Inv = New Invitation With {.ID = "C" & NewID("ABCDEFGHJKLMNPQRSTUVWXYZ0123456789", 12), .ARN = ARN, .VRN = O.VRN, .ClientType = CStr(B("clientType")),
                        .Status = "Pending", .Created = DateTime.UtcNow, .Updated = DateTime.UtcNow}
                    InvitationsByID(Inv.ID) = Inv
                    Ctx.Response.Headers("Location") = "/agents/" & ARN & "/invitations/" & Inv.ID
                    Reply(Ctx, 204, "", Nothing)
                End If
            Case "invitations GET"
                Dim A As New JArray(From I In InvitationsByID.Values Where I.ARN = ARN Order By I.Created Select InvitationJson(I))
                If A.Count = 0 Then Reply(Ctx, 204, "", Nothing) Else Json(Ctx, 200, A)
            Case "invitations GET id"
                Json(Ctx, 200, InvitationJson(Inv))
            Case "invitations DELETE id"
                If Inv.Status <> "Pending" Then
                    Fail(Ctx, 403, "INVALID_INVITATION_STATUS", "This authorisation request cannot be cancelled as the client has already responded to the request, or the request has expired.")
                Else
                    Inv.Status = "Cancelled"
                    Inv.Updated = DateTime.UtcNow
                    Reply(Ctx, 204, "", Nothing)
                End If
            Case Else
                Fail(Ctx, 404, "MATCHING_RESOURCE_NOT_FOUND", "A resource with the name in the request can not be found in the API")
        End Select
    End Sub

    ''' <summary>
    ''' The client's answer to a pending invitation (test support): accepting makes the
    ''' relationship.
    ''' </summary>
    Private Sub ClientResponds(Ctx As HttpListenerContext, ID As String, Accept As Boolean)
        Dim Inv As Invitation = Nothing
        If Not InvitationsByID.TryGetValue(ID, Inv) Then
            Fail(Ctx, 404, "INVITATION_NOT_FOUND", "The authorisation request cannot be found.")
        ElseIf Inv.Status <> "Pending" Then
            Fail(Ctx, 403, "INVALID_INVITATION_STATUS", "The invitation is not pending.")
        Else
            Inv.Status = If(Accept, "Accepted", "Rejected")
            Inv.Updated = DateTime.UtcNow
            If Accept Then Relationships.Add(Inv.ARN & " " & Inv.VRN)
            Reply(Ctx, 204, "", Nothing)
        End If
    End Sub

End Class
