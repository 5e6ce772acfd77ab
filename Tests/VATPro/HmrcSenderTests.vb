Imports VATPro

''' <summary>
''' The sender and agent screens and the sandbox tools against the HMRC sandbox stand-in: a
''' sender's sign-in, agent authorisation, sandbox test users and the fraud-prevention headers.
''' </summary>
Public Class HmrcSenderTests

    Private Shared ReadOnly Property Con As LandaVio.DataConnection
        Get
            Return Global.VATPro.My.MyProject.Application.DataCon
        End Get
    End Property

    ''' <summary>
    ''' Answers the sign-in window: HMRC's page answers with a code at once; the user closes it.
    ''' </summary>
    Friend Shared Function SignIn() As Tuple(Of String, Action(Of Form))
        Return Answer("Form1", Sub(W)
                                   Dim B As EvtaNor.Form1 = W
                                   Dim Until As Date = Now.AddSeconds(30)
                                   Do While B.AuthToken = "" AndAlso Now < Until
                                       Application.DoEvents()
                                       Threading.Thread.Sleep(20)
                                   Loop
                                   B.Close()
                               End Sub)
    End Function

    ' Job 31: a new sender is saved and granted access through the sign-in window (Sender Details
    ' → Grant Authorisation), then re-authorised, each time with fresh tokens.
    <Fact>
    Public Sub Sender_GrantedAndReauthorised()
        Using App As New VATProApp
            VATRetSubmitTests.UseSandbox()
            Dim H As New HmrcTests(Con) ' sets the sign-in window's browser engine
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Labels As New List(Of String), Tokens As New List(Of String)
            Run(Sub() F.SndrBtn.PerformClick(),
                Answer("frmSndrs", Sub(D)
                                       Dim S As frmSndrs = D
                                       Labels.Add(S.GrantBtn.Visible & " " & S.ReAuthBtn.Visible)
                                       S.senderName.Text = "Acme Agents" : S.senderType.SelectedItem = "Company"
                                       Click(S, "Grant Authorisation")
                                       Labels.Add(S.lblAuth.Text & " " & S.GrantBtn.Visible & " " & S.ReAuthBtn.Visible)
                                       Tokens.Add(Con.GetSenderRec(CLng(S.lvSenders.Items(0).Tag), True).AccessToken)
                                       Click(S, "Re-authorise")
                                       Labels.Add(S.lblAuth.Text)
                                       Tokens.Add(Con.GetSenderRec(CLng(S.lvSenders.Items(0).Tag), True).AccessToken)
                                       Click(S, "Close")
                                   End Sub),
                SignIn(), SignIn())
            Dim Granted As String = "Authorisation Granted " & Format(Date.Today, "dd/MM/yyyy")
            Assert.Equal({"True False", Granted & " False True", Granted}, Labels)
            Assert.All(Tokens, Sub(T) Assert.Matches("^[0-9a-f]{32}$", T))
            Assert.NotEqual(Tokens(0), Tokens(1))
            F.Close()
        End Using
    End Sub

    ''' <summary>Keeps the screen working until Done says so (at most 30 seconds).</summary>
    Friend Shared Sub WaitUntil(Done As Func(Of Boolean))
        Dim Until As Date = Now.AddSeconds(30)
        Do Until Done() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' Job 33: an agent (Sender Details → Agent Authorisation) asks a client for authorisation,
    ' lists its invitations and cancels one; the relationship check fails; it asks again, the
    ' client accepts in the sandbox, and the check passes.
    <Fact>
    Public Sub AgentAuthorisation_RequestListCancelAcceptCheck()
        Using App As New VATProApp
            VATRetSubmitTests.UseSandbox()
            Dim H As New HmrcTests(Con)
            Dim ARN As String = New EvtaNor.cVATSub(Con, True, Nothing, False, Properties.UserSettingsFile, Properties.xmlPath, "", "", "", 800, 600, "VAT Pro", "1.0", False).CreateATestUSer().ARN
            Dim SndrID As Long
            Dim Reg As LandaVio.VATReg = H.NewClient(SndrID, ARN)
            H.SignIn(SndrID)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Seen As New List(Of String)
            Dim Listed As Boolean
            Dim Request = Answer("frmReqAuth", Sub(D)
                                                   Dim R As frmReqAuth = D
                                                   R.cboVatRegs.SelectedIndex = 0
                                                   Seen.Add(R.vrn.Text & "|" & R.ClientType.Text)
                                                   Click(R, "Request")
                                               End Sub)
            Dim Invitations = Function(Act As String) Answer("frmInvRpt", Sub(D)
                                                                             Dim R As frmInvRpt = D
                                                                             Seen.Add(String.Join(";", Rows(R.lvSucc)))
                                                                             If Act <> "" Then
                                                                                 R.lvSucc.Items(R.lvSucc.Items.Count - 1).Selected = True
                                                                                 Dim Before As String = String.Join(";", Rows(R.lvSucc))
                                                                                 Click(R, Act)
                                                                                 WaitUntil(Function() String.Join(";", Rows(R.lvSucc)) <> Before)
                                                                                 Seen.Add(String.Join(";", Rows(R.lvSucc)))
                                                                             End If
                                                                             Click(R, "Close")
                                                                             Listed = True
                                                                         End Sub)
            Dim Check = Answer("frmCheckRel", Sub(D)
                                                  Dim R As frmCheckRel = D
                                                  R.cboVatRegs.SelectedIndex = 0
                                                  Seen.Add(R.vrn.Text & "|" & R.VatRegDate.Text)
                                                  Click(R, "Check")
                                                  Click(R, "Close")
                                              End Sub)
            Dim List = Sub(A As frmAgtAuthg)
                           Listed = False
                           Click(A, "List Invitations")
                           WaitUntil(Function() Listed)
                       End Sub
            Dim Msgs As List(Of String) = Run(Sub() F.SndrBtn.PerformClick(),
                Answer("frmSndrs", Sub(D)
                                       Dim S As frmSndrs = D
                                       S.senderType.SelectedItem = "Agent" : S.ARN.Text = ARN
                                       Click(S, "Agent Authorisation")
                                       Click(S, "Close")
                                   End Sub),
                Answer("frmAgtAuthg", Sub(D)
                                          Dim A As frmAgtAuthg = D
                                          Click(A, "Request Authorisation")
                                          List(A)
                                          Click(A, "Check Relationship")
                                          Click(A, "Request Authorisation")
                                          List(A)
                                          Click(A, "Check Relationship")
                                          Click(A, "Close")
                                      End Sub),
                Request, Press("MessageBoxForm", "OK"),
                Invitations("Cancel Invitation"), Press("MessageBoxForm", "OK"),
                Check, Press("MessageBoxForm", "OK"),
                Request, Press("MessageBoxForm", "OK"),
                Invitations("Accept Invitation"), Press("MessageBoxForm", "OK"),
                Check, Press("MessageBoxForm", "OK"))
            Dim VRN As String = LandaVio.GlobalProcs.FormatVRN(Reg.VRN)
            Assert.Equal({"Agent Authorisation Request successfully submitted.", "Invitation Deleted",
                          "Check Relationship Failed!" & vbCrLf & "(404): Relationship is inactive. Agent cannot act on behalf of the client.",
                          "Agent Authorisation Request successfully submitted.", "Invitation Accepted", "Relationships has been checked."}, Msgs.Select(Function(M) M.Substring(M.IndexOf(": ") + 2)))
            Assert.Equal({VRN & "|B", "Pending", "Cancelled", VRN & "|" & Format(CDate(Reg.VatRegDate), "dd/MM/yyyy"), VRN & "|B", "Cancelled;Pending", "Cancelled;Accepted", Seen(3)},
                         Seen.Select(Function(S) If(S.Contains(";") OrElse S.Split("|"c).Length > 4, String.Join(";", S.Split(";"c).Select(Function(R) R.Split("|"c)(4))), S)))
            Assert.StartsWith(Reg.VRN & "|" & Reg.CompanyName & "|", Seen(1))
            Assert.EndsWith("|" & Con.API_GetInvitationData(New LandaVio.AgentIDS(SndrID, Reg.ID)).InvitationID, Seen(6))
            F.Close()
        End Using
    End Sub

End Class
