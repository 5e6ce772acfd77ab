Imports VATPro

''' <summary>
''' The sender and agent screens and the sandbox tools against the HMRC sandbox stand-in: a
''' sender's sign-in, agent authorisation, sandbox test users and the fraud-prevention headers.
''' </summary>
Public Class HmrcSenderTests

    ''' <summary>
    ''' Answers the sign-in window: HMRC's page answers with a code at once; the user closes it.
    ''' </summary>
    Friend Shared Function SignIn() As Tuple(Of String, Action(Of Form))
        ' The step waits for the window's AuthToken to become non-empty and then closes the
        ' window.
        Return Answer("Form1", Sub(W)
                                   Dim B As EvtaNor.Form1 = W
                                   Dim Until As Date = Now.AddSeconds(30)
                                   ' After 30 seconds the loop gives up, and the window is closed
                                   ' anyway, so a missing token shows as a failed assertion later
                                   ' rather than a hang.
                                   Do While B.AuthToken = "" AndAlso Now < Until
                                       Application.DoEvents()
                                       Threading.Thread.Sleep(20)
                                   Loop
                                   B.Close()
                               End Sub)
    End Function

    ' A new sender is saved and granted access through the sign-in window (Sender Details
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
                                       ' Before the sender is saved, Grant is visible and
                                       ' Re-authorise is hidden.
                                       Labels.Add(S.GrantBtn.Visible & " " & S.ReAuthBtn.Visible)
                                       S.senderName.Text = "Acme Agents" : S.senderType.SelectedItem = "Company"
                                       ' Opens the sign-in window, which the first SignIn step
                                       ' answers; the second answers the re-authorisation.
                                       Click(S, "Grant Authorisation")
                                       Labels.Add(S.lblAuth.Text & " " & S.GrantBtn.Visible & " " & S.ReAuthBtn.Visible)
                                       ' The first row's Tag holds the sender ID; the access token
                                       ' is read from the saved sender record.
                                       Tokens.Add(Con.GetSenderRec(CLng(S.lvSenders.Items(0).Tag), True).AccessToken)
                                       Click(S, "Re-authorise")
                                       Labels.Add(S.lblAuth.Text)
                                       Tokens.Add(Con.GetSenderRec(CLng(S.lvSenders.Items(0).Tag), True).AccessToken)
                                       Click(S, "Close")
                                   End Sub),
                SignIn(), SignIn())
            ' The label's date uses the local date, unlike the UTC dates the retrieval tests
            ' compare.
            Dim Granted As String = "Authorisation Granted " & Format(Date.Today, "dd/MM/yyyy")
            Assert.Equal({"True False", Granted & " False True", Granted}, Labels)
            ' Both tokens are 32 lowercase hex characters.
            Assert.All(Tokens, Sub(T) Assert.Matches("^[0-9a-f]{32}$", T))
            ' Re-authorising stores a new token, not the old one.
            Assert.NotEqual(Tokens(0), Tokens(1))
            F.Close()
        End Using
    End Sub

    ''' <summary>Keeps the screen working until Done says so (at most 30 seconds).</summary>
    Friend Shared Sub WaitUntil(Done As Func(Of Boolean))
        ' Returns after 30 seconds even if Done never becomes true; callers then fail on their own
        ' assertions.
        Dim Until As Date = Now.AddSeconds(30)
        Do Until Done() OrElse Now > Until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ' An agent (Sender Details → Agent Authorisation) asks a client for authorisation,
    ' lists its invitations and cancels one; the relationship check fails; it asks again, the
    ' client accepts in the sandbox, and the check passes.
    <Fact>
    Public Sub AgentAuthorisation_RequestListCancelAcceptCheck()
        Using App As New VATProApp
            VATRetSubmitTests.UseSandbox()
            Dim H As New HmrcTests(Con)
            ' A cVATSub with no returns is built only to create a sandbox test agent and take its
            ' ARN.
            Dim ARN As String = New EvtaNor.cVATSub(Con, True, Nothing, False, Properties.UserSettingsFile, Properties.xmlPath, "", "", "", 800, 600, "VAT Pro", "1.0", False).CreateATestUSer().ARN
            Dim SndrID As Long
            ' The client is created with the agent's ARN and then signed in under its own sender.
            Dim Reg As LandaVio.VATReg = H.NewClient(SndrID, ARN)
            H.SignIn(SndrID)
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Seen As New List(Of String)
            Dim Listed As Boolean
            ' The request step always picks the first registration and records its VRN and client
            ' type.
            Dim Request = Answer("frmReqAuth", Sub(D)
                                                   Dim R As frmReqAuth = D
                                                   R.cboVatRegs.SelectedIndex = 0
                                                   Seen.Add(R.vrn.Text & "|" & R.ClientType.Text)
                                                   Click(R, "Request")
                                               End Sub)
            Dim Out As String = Nothing
            ' Builds an invitation-report step for the given button text. It selects the last row,
            ' records the rows, acts, waits for the list to change, records it again, exports it
            ' and closes.
            Dim Invitations = Function(Act As String) Answer("frmInvRpt", Sub(D)
                                                                             Dim R As frmInvRpt = D
                                                                             Seen.Add(String.Join(";", Rows(R.lvSucc)))
                                                                             R.lvSucc.Items(R.lvSucc.Items.Count - 1).Selected = True
                                                                             Dim Before As String = String.Join(";", Rows(R.lvSucc))
                                                                             Click(R, Act)
                                                                             WaitUntil(Function() String.Join(";", Rows(R.lvSucc)) <> Before)
                                                                             Seen.Add(String.Join(";", Rows(R.lvSucc)))
                                                                             Out = SnPListTests.ExportFolder()
                                                                             Click(R, "Export To Excel")
                                                                             Click(R, "Close")
                                                                             ' Set last, so List knows the report has been fully
                                                                             ' handled.
                                                                             Listed = True
                                                                         End Sub)
            Dim Check = Answer("frmCheckRel", Sub(D)
                                                  Dim R As frmCheckRel = D
                                                  R.cboVatRegs.SelectedIndex = 0
                                                  Seen.Add(R.vrn.Text & "|" & R.VatRegDate.Text)
                                                  Click(R, "Check")
                                                  Click(R, "Close")
                                              End Sub)
            ' List resets Listed before opening the report and waits for the step to set it,
            ' because Click returns before the report step has run.
            Dim List = Sub(A As frmAgtAuthg)
                           Listed = False
                           Click(A, "List Invitations")
                           WaitUntil(Function() Listed)
                       End Sub
            Dim Msgs As List(Of String) = Run(Sub() F.SndrBtn.PerformClick(),
                Answer("frmSndrs", Sub(D)
                                       Dim S As frmSndrs = D
                                       ' The sender type must be Agent, with the ARN typed, before
                                       ' Agent Authorisation is clicked.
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
            ' Each message loses its prefix up to the first ": ", leaving the text that was shown.
            ' The relationship check fails after the cancellation and passes after the acceptance.
            Assert.Equal({"Agent Authorisation Request successfully submitted.", "Invitation Deleted",
                          "Check Relationship Failed!" & vbCrLf & "(404): Relationship is inactive. Agent cannot act on behalf of the client.",
                          "Agent Authorisation Request successfully submitted.", "Invitation Accepted", "Relationships has been checked."}, Msgs.Select(Function(M) M.Substring(M.IndexOf(": ") + 2)))
            ' Entries with several rows or more than four fields become the status column of each
            ' row; the others stay whole. The order is request, Pending, Cancelled, check,
            ' request, Cancelled;Pending, Cancelled;Accepted, and the second check equals Seen(3).
            Assert.Equal({VRN & "|B", "Pending", "Cancelled", VRN & "|" & Format(CDate(Reg.VatRegDate), "dd/MM/yyyy"), VRN & "|B", "Cancelled;Pending", "Cancelled;Accepted", Seen(3)},
                         Seen.Select(Function(S) If(S.Contains(";") OrElse S.Split("|"c).Length > 4, String.Join(";", S.Split(";"c).Select(Function(R) R.Split("|"c)(4))), S)))
            ' The raw invitation row starts with the client's unformatted VRN and company name.
            Assert.StartsWith(Reg.VRN & "|" & Reg.CompanyName & "|", Seen(1))
            ' The last export was taken after the acceptance: the header, then the two
            ' invitations.
            Assert.Equal({"Status", "Cancelled", "Accepted"}, SnPListTests.ExportedRows(Out).Select(Function(R) R.Split("|"c)(4)))
            ' The accepted row ends with the invitation ID saved for this agent and registration.
            Assert.EndsWith("|" & Con.API_GetInvitationData(New LandaVio.AgentIDS(SndrID, Reg.ID)).InvitationID, Seen(6))

            ' The agent-authorisation test window (Tools → Test Agent Authorisation) lists the
            ' agent's requests and checks the relationship.
            Dim Harness As New List(Of String)
            ' The item is found by its text, including the access-key &.
            Run(Sub() F.ToolsToolStripMenuItem.DropDownItems.Cast(Of ToolStripItem).Single(Function(I) I.Text = "Test &Agent Authorisation").PerformClick(),
                Answer("Form1", Sub(D)
                                    Dim T As Form1 = D
                                    T.cboVR.SelectedIndex = 0
                                    ' Both actions run on the first registration and read lvSucc
                                    ' once it has rows.
                                    For Each Act As String In {"List Auth Request", "Check Relationship"}
                                        Click(T, Act)
                                        WaitUntil(Function() T.lvSucc.Items.Count > 0)
                                        Harness.Add(String.Join(";", Rows(T.lvSucc)))
                                    Next
                                    T.Close()
                                End Sub))
            ' Column 3 of each listed request gives the same two statuses as the invitation
            ' report.
            Assert.Equal("Cancelled;Accepted", String.Join(";", Harness(0).Split(";"c).Select(Function(R) R.Split("|"c)(3))))
            ' The relationship row is the ARN, the VRN and the registration date as stored.
            Assert.Equal(ARN & "|" & Reg.VRN & "|" & Reg.VatRegDate, Harness(1))
            F.Close()
        End Using
    End Sub

    ' A sandbox test organisation and a test agent made from Advanced Settings; each new
    ' user is shown and saved as a sender (the organisation with its registration).
    <Fact>
    Public Sub AdvancedSettings_TestOrganisationAndAgent()
        Using App As New VATProApp
            VATRetSubmitTests.UseSandbox()
            Dim F As mainMenu = Global.VATPro.My.MyProject.Forms.mainMenu
            F.Show()
            Dim Shown As New List(Of String)
            ' Opening, the window asks the licence server for the expiry date this unlicensed
            ' machine's licence store lacks; the stand-in refuses and the user is told.
            Dim Msgs As List(Of String) = Run(Sub() F.AdvancedSettingsToolStripMenuItem.PerformClick(),
                Press("MessageBoxForm", "OK"),
                Answer("frmAdvSett", Sub(D)
                                         Dim A As frmAdvSett = D
                                         ' Each button opens a frmNewUser window, answered in turn
                                         ' by the two steps below.
                                         Click(A, "Create Test Credentials")
                                         Click(A, "Create Test Agent")
                                         Click(A, "Close")
                                     End Sub),
                Answer("frmNewUser", Sub(D)
                                         ' The window title and its single text box hold the new
                                         ' user's credentials.
                                         Shown.Add(D.Text & "|" & All(Of TextBox)(D).Single().Text)
                                         Click(D, "Ok")
                                     End Sub),
                Answer("frmNewUser", Sub(D)
                                         Shown.Add(D.Text & "|" & All(Of TextBox)(D).Single().Text)
                                         Click(D, "Ok")
                                     End Sub))
            Assert.Equal({LicenceGateTests.ExpiryRefused}, Msgs)
            ' The organisation's VRN is the last line of the first window's text.
            Dim VRN As String = Text.RegularExpressions.Regex.Match(Shown(0), "VAT Registration Number: (\d{9})$").Groups(1).Value
            ' The agent's ARN line is followed by the group identifier line, so a line break ends
            ' the match.
            Dim ARN As String = Text.RegularExpressions.Regex.Match(Shown(1), "ARN: ([A-Z]ARN\d{7})\r?\n").Groups(1).Value
            Assert.Matches("^   New Test User Created\|Sender ID: \d{12}\r?\nSender Password: [a-z]{12}\r?\nVAT Registration Number: \d{9}$", Shown(0))
            Assert.Matches("^New Test Agent Created\|Sender ID: \d{12}\r?\nSender Password: [a-z]{12}\r?\nFull Name: .+\r?\nEmail: .+@.+\r?\nARN: [A-Z]ARN\d{7}\r?\nGroup Identifier: .+$", Shown(1))
            ' Each new user is saved as a sender named "test - " followed by its VRN or ARN.
            Dim User As LandaVio.SenderRec = Con.GetSenderRec(Con.GetSndrIDForSenderName("test - " & VRN))
            Dim Agent As LandaVio.SenderRec = Con.GetSenderRec(Con.GetSndrIDForSenderName("test - " & ARN))
            Assert.Equal({"Agent", ARN}, {Agent.SenderType, Agent.ARN})
            ' Single: the organisation's registration is the only one in the data file.
            Dim Reg As LandaVio.VATReg = Con.GetVATReg(Con.API_GetvrIDs().Single())
            ' The registration is linked to the organisation's sender, and its date is one year
            ' before today in yyyy-MM-dd form.
            Assert.Equal({VRN, "test - " & VRN, CStr(User.sndrID), Format(Date.Today.AddYears(-1), "yyyy-MM-dd")}, {Reg.VRN, Reg.CompanyName, Reg.sndrID, Reg.VatRegDate})
            ' The retrieval menu is enabled once these users exist.
            Assert.True(F.RetrieveDataFromHMRCToolStripMenuItem.Enabled)
            F.Close()
        End Using
    End Sub

    ' The fraud-prevention headers tested (Tools → Test Headers, a hidden item, so its
    ' window is opened as the item would): this request's headers, the feedback on the last VAT API
    ' request, and an API never called refused.
    <Fact>
    Public Sub TestHeaders_ThisRequestAndTheLastVATRequest()
        Using App As New VATProApp
            VATRetSubmitTests.UseSandbox()
            Dim H As New HmrcTests(Con)
            Dim SndrID As Long
            Dim Reg As LandaVio.VATReg = H.NewClient(SndrID)
            H.SignIn(SndrID)
            ' Signing in and reading obligations makes a VAT API request that the second test can
            ' report on.
            H.Obligations(Reg, "O")
            Dim F As New frmCheckHdrs
            F.Init()
            F.Show()
            Dim Results As New List(Of String)
            Dim Msgs As List(Of String) = Run(Sub()
                                                  ' The default option tests the headers of this
                                                  ' request itself.
                                                  Click(F, "Test Headers")
                                                  Results.Add(F.txtRes.Text)
                                                  F.optPrev.Checked = True
                                                  Click(F, "Test Headers")
                                                  ' The selected API's name is prefixed to the
                                                  ' feedback on its last request.
                                                  Results.Add(F.cboAPIS.Text & " " & F.txtRes.Text)
                                                  ' Index 0 is an API this test never called; the
                                                  ' message checked below names it, and no result text
                                                  ' is shown.
                                                  F.cboAPIS.SelectedIndex = 0
                                                  Click(F, "Test Headers")
                                                  Results.Add(F.txtRes.Text)
                                              End Sub, Press("MessageBoxForm", "OK"))
            Assert.Equal({"   Possible Internet Connection Issue: No requests to business-details-mtd have been received"}, Msgs)
            ' Either code is accepted, as long as the response uses version 3.1 of the header
            ' specification.
            Assert.Matches("^\{""specVersion"":""3.1"",""code"":""(VALID_HEADERS|POTENTIALLY_INVALID_HEADERS)""", Results(0))
            Assert.Matches("^VAT \{""specVersion"":""3.1"",""code"":""(VALID_HEADERS|POTENTIALLY_INVALID_HEADERS)""", Results(1))
            Assert.Equal("", Results(2))
            F.Close()
        End Using
    End Sub

End Class
