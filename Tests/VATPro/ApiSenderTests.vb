Imports VATPro

''' <summary>
''' The senders through VAT Pro's API class, as a host calls it behind the licence gate (ApiHost),
''' against the HMRC sandbox stand-in.
''' </summary>
Public Class ApiSenderTests

    ' Jobs: a sender made with an external reference is signed in at HMRC (a second with that
    ' reference refused), one made without is given its id as reference; a sender is signed in
    ' again, the senders listed and one deleted by its reference.
    <Fact>
    Public Sub Senders_CreatedSignedInReauthorisedListedAndDeleted()
        Using App As New VATProApp, Api As New ApiHost
            Dim Con As LandaVio.DataConnection = Api.Con
            Dim E As String = "", D As String = "", Blank As String = ""
            Api.SignIn(Function() Api.CreateSender(E, D, "Agent One", "AG1"))
            Dim ID As Long = CLng(Con.GetSndrIDForExtRef("AG1"))
            Dim Token As String = Con.GetSenderRec(ID, False).AccessToken
            Assert.Matches("^[0-9a-f]{32}$", Token)
            Assert.False(Api.CreateSender(E, D, "Agent Two", "AG1"))
            Assert.Equal("DUPLICATE_SENDER", E)
            Api.SignIn(Function() Api.CreateSender(E, D, "Agent Three", Blank))
            Assert.Equal(Con.GetSndrIDForExtRef(Blank), Blank)

            Api.SignIn(Function() Api.AuthoriseSender(E, D, "AG1"))
            Assert.NotEqual(Token, Con.GetSenderRec(ID, False).AccessToken)
            Assert.False(Api.AuthoriseSender(E, D))
            Assert.Equal("NO_SENDER", E)

            Dim Recs As VATProTypes.Sender() = Nothing
            Assert.True(Api.ListSenders(E, D, Recs))
            Assert.Equal({"AG1|Agent One|True", Blank & "|Agent Three|True"}, Recs.Select(Function(S) S.ExtRef & "|" & S.SenderName & "|" & S.HMRCAuth))
            Assert.True(Api.DeleteSender(E, D, "AG1"))
            Assert.False(Api.DeleteSender(E, D, "AG1"))
            Assert.Equal("NO_MATCHING_SENDER", E)
            Assert.True(Api.ListSenders(E, D, Recs))
            Assert.Equal({Blank}, Recs.Select(Function(S) S.ExtRef))
        End Using
    End Sub
End Class
