Imports VATPro

''' <summary>
''' Setup → Sender Details: the senders form and the links from registrations to a sender.
''' </summary>
Public Class SendersTests

    ' A sender needs a name; its type comes from the drop-down list; registrations
    ' are linked to it one by one or all at once, and a linked sender cannot be deleted.
    <Fact>
    Public Sub Senders_AddLinkRegistrationsAndRefuseDelete()
        Using App As New VATProApp
            Dim V1 As Long = App.AddVATReg("123456782", "Acme Ltd")
            Dim V2 As Long = App.AddVATReg("987654321", "Bolt plc")
            Dim F As New frmSndrs
            F.PrepForm() : F.ShowSenderSelect() : F.Show()
            Assert.Equal({"Agent", "Company", "Individual", "Other", "Partnership"}, F.senderType.Items.Cast(Of String))
            ' Saving with an empty name must raise exactly one message box, which Run records as
            ' title and text and closes with OK.
            Assert.Equal({"   Missing Value: Please enter a sender name"}, Run(Sub() F.SaveBtn.PerformClick(), Press("MessageBoxForm", "OK")))
            F.senderName.Text = "Agent One" : F.senderType.SelectedItem = "Agent" : F.ARN.Text = "AARN1234567"
            F.SaveBtn.PerformClick()
            ' After the save the list holds exactly one sender, so Single finds it, and its Tag
            ' carries the id that GetSenderRec reads back.
            Dim S As LandaVio.SenderRec = Con.GetSenderRec(CLng(F.lvSenders.Items.Cast(Of ListViewItem).Single().Tag))
            Assert.Equal({"Agent One", "Agent", "AARN1234567"}, {S.SenderName, S.SenderType, S.ARN})

            Dim Linked As List(Of String) = Nothing
            ' Button1 opens the link window modally, and Run answers it while the click is still
            ' running.
            Run(Sub() F.Button1.PerformClick(), Answer("setSndrLnks", Sub(D)
                                                                        Dim L As setSndrLnks = D
                                                                        ' SubItems(2) is the name column, so the row is
                                                                        ' found by its name rather than its position.
                                                                        L.lvVR.Items.Cast(Of ListViewItem).First(Function(I) I.SubItems(2).Text = "Bolt plc").Checked = True
                                                                        L.ShowBtn.PerformClick()
                                                                        Linked = Rows(L.lvVR)
                                                                        L.CancelBtn.PerformClick()
                                                                    End Sub))
            ' After Show, only the checked registration is listed, its first cell empty and its
            ' number spaced, e.g. 987654321 becomes "987 6543 21".
            Assert.Equal({"|987 6543 21|Bolt plc"}, Linked)
            ' Even after Cancel, the second registration holds the sender's id while the first
            ' holds none.
            Assert.Equal({"", CStr(S.sndrID)}, {Con.GetVATReg(V1).sndrID, Con.GetVATReg(V2).sndrID})
            Run(Sub() F.Button1.PerformClick(), Answer("setSndrLnks", Sub(D)
                                                                        Click(D, "Link all")
                                                                        D.Close()
                                                                    End Sub), Press("MessageBoxForm", "Yes"))
            Assert.Equal(CStr(S.sndrID), Con.GetVATReg(V1).sndrID)

            ' Delete first asks for confirmation (Yes) and then shows its refusal (OK), so Msgs(1)
            ' is the refusal, given while registrations still link to this sender.
            Dim Msgs As List(Of String) = Run(Sub() F.DeleteBtn.PerformClick(), Press("MessageBoxForm", "Yes"), Press("MessageBoxForm", "OK"))
            Assert.StartsWith("   Delete Sender: Unable to delete this record", Msgs(1))
            F.Close()
        End Using
    End Sub

End Class
