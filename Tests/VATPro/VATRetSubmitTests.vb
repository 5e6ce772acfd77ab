Imports VATPro

''' <summary>
''' Submit VAT Returns on the VAT Returns screen, against the HMRC sandbox stand-in (stubs/Servers).
''' </summary>
Public Class VATRetSubmitTests

    ''' <summary>The program's user settings point it at the sandbox stand-in.</summary>
    Friend Shared Sub UseSandbox()
        ' Writes the sandbox URL into VATPRO/TestSettings/SandboxURL in the user settings file,
        ' then sets SERVSTAT to "1", the value startup also sets in test mode.
        Dim X As New Xml.XmlDocument
        X.Load(Properties.UserSettingsFile)
        ' The two-argument If evaluates its second part only when the first is Nothing. Missing
        ' nodes are therefore created once and reused on later runs, and VATPRO must be the
        ' document's root.
        Dim T As Xml.XmlNode = If(X.SelectSingleNode("VATPRO/TestSettings"), X.DocumentElement.AppendChild(X.CreateElement("TestSettings")))
        Dim U As Xml.XmlNode = If(T.SelectSingleNode("SandboxURL"), T.AppendChild(X.CreateElement("SandboxURL")))
        U.InnerText = HmrcTests.SandboxURL
        X.Save(Properties.UserSettingsFile)
        Properties.SERVSTAT = "1"
    End Sub

    ' Job: two returns for open obligations and one for a period with no obligation are sent
    ' together, behind the submission password and the declaration. The two get HMRC's receipt
    ' (form bundle number, charge reference), are marked submitted and show in Submission History,
    ' where the receipt is viewed; the third is refused with HMRC's message.
    <Fact>
    Public Sub SubmitReturns_TwoForOpenObligationsAndOneRefused()
        Using App As New VATProApp
            UseSandbox()
            Dim H As New HmrcTests(Global.VATPro.My.MyProject.Application.DataCon)
            Dim SndrID As Long
            Dim Reg As LandaVio.VATReg = H.NewClient(SndrID)
            H.SignIn(SndrID)
            Dim Open As VATProTypes.Obligation() = H.Obligations(Reg, "O")
            Dim R1 As Long = H.NewReturn(Reg, Open(0), 1000D, 400D)
            Dim R2 As Long = H.NewReturn(Reg, Open(1), 700D, 200D)
            ' The third return starts one day after its obligation does but keeps the same end
            ' date. No obligation matches its period, so HMRC refuses it, and the refused row
            ' still shows Open(2).End.
            Dim R3 As Long = H.NewReturn(Reg, New VATProTypes.Obligation(Open(2).Start.AddDays(1), Open(2).End, Open(2).Due, "O", "", Nothing), 10D, 0D)
            ' Setting a submission password makes Submit ask for it through CapPwd.
            Global.VATPro.My.MyProject.Application.AdvSetting.SubmissionPassword = "secret"

            Dim F As New lstVATRets
            F.Show()
            Dim S As scrVATRets = F.ScrVATRets1
            ' Selecting every row sends all three returns in one submission.
            For Each I As ListViewItem In S.lvVATRets.Items
                I.Selected = True
            Next
            Dim Sent, Refused As List(Of String)
            ' The report handler sets Done. Until then, the loop pumps messages for up to 60
            ' seconds so results from the background submission can reach the screen.
            Dim Done As Boolean = False
            ' The handlers below are used in order: password dialog, OK on the invalid-password
            ' message, Yes on the declaration, OK on the failure notice, then the report. Run
            ' returns each message box as "caption: text".
            Dim Msgs As List(Of String) = Run(Sub()
                                                  S.SubmitBtn.PerformClick()
                                                  Dim Until As Date = Now.AddSeconds(60)
                                                  Do Until Done OrElse Now > Until
                                                      Application.DoEvents()
                                                      Threading.Thread.Sleep(20)
                                                  Loop
                                              End Sub,
                Answer("CapPwd", Sub(D)
                                     Dim P As CapPwd = D
                                     P.txtPwd.Text = "wrong"
                                     Click(P, "Ok")
                                     P.txtPwd.Text = "secret"
                                     Click(P, "Ok")
                                 End Sub),
                Press("MessageBoxForm", "OK"),
                Press("MessageBoxForm", "Yes"),
                Press("MessageBoxForm", "OK"),
                Answer("frmVATRetRpt", Sub(D)
                                           Dim R As frmVATRetRpt = D
                                           Sent = Rows(R.lvSucc)
                                           Refused = Rows(R.lvFailed)
                                           Click(R, "Close")
                                           Done = True
                                       End Sub))
            Assert.Equal({"   Invalid Password: The password is not correct.",
                          "   Submit VAT Returns: When you submit this VAT information you are making a legal declaration that the information is true and complete. A false declaration can result in prosecution.  Do you wish to continue?",
                          "VAT Returns: Please note that one or more submissions have failed.  Please review the screen for further details."}, Msgs)
            Dim Co As String = Reg.CompanyName & "|" & Reg.VRN & "|"
            ' Sent rows are sorted first because the report's order is not relied on. Reg.VRN
            ' appears here without the grouping spaces the list uses.
            Assert.Equal({Co & Format(Open(0).End, "dd/MM/yyyy"), Co & Format(Open(1).End, "dd/MM/yyyy")}, Sent.OrderBy(Function(X) X))
            Assert.Equal({Co & Format(Open(2).End, "dd/MM/yyyy") & "|No VAT Obligation exists for the period"}, Refused)
            ' Only the refused return is left unsubmitted.
            Assert.Equal({CStr(R3)}, S.lvVATRets.Items.Cast(Of ListViewItem).Select(Function(I) CStr(I.Tag)))
            ' Each accepted return is stored as submitted, with a 12-digit form bundle number and
            ' an XM charge reference.
            For Each ID As Long In {R1, R2}
                Dim R As LandaVio.VATReturn = Global.VATPro.My.MyProject.Application.DataCon.GetVatRet(ID)
                Assert.True(LandaVio.GlobalProcs.SToB(R.IsSubmitted))
                Assert.Matches("^\d{12}$", R.formBundleNumber)
                Assert.Matches("^XM\d+$", R.chargeRefNumber)
            Next
            F.Close()

            ' Init runs before Show. With test submissions included, History lists all three
            ' attempts, the refused one too.
            Dim Hist As New subHistory
            Hist.Init()
            Hist.Show()
            Hist.chkExcTest.Checked = False
            Assert.Equal(3, Hist.lvHist.Items.Count)
            ' Each history row's Tag holds the return ID.
            Dim First As ListViewItem = Hist.lvHist.Items.Cast(Of ListViewItem).Single(Function(I) CLng(I.Tag) = R1)
            First.Selected = True
            Dim Receipt As String = Nothing
            Run(Sub() Hist.ViewRespBtn.PerformClick(),
                Answer("frmSubResp", Sub(D)
                                         Dim R As frmSubResp = D
                                         Receipt = R.formBundleNumber.Text & "|" & R.chargeRefNumber.Text & "|" & R.ErrorMsg.Text
                                         Click(R, "Close")
                                     End Sub))
            Dim Ret1 As LandaVio.VATReturn = Global.VATPro.My.MyProject.Application.DataCon.GetVatRet(R1)
            ' The accepted return has no error text, which leaves the trailing "|".
            Assert.Equal(Ret1.formBundleNumber & "|" & Ret1.chargeRefNumber & "|", Receipt)
            Hist.Close()
        End Using
    End Sub
End Class
