Imports VATPro

''' <summary>
''' Setup → VAT Registrations: the registrations form and its spreadsheet import.
''' </summary>
Public Class VATRegsTests

    ' A registration needs a company name and a VAT number; saved ones are found by name,
    ' edited and deleted.
    <Fact>
    Public Sub VATRegistrations_AddRefuseSearchEditDelete()
        ' Each test runs on its own VATProApp, so the registration counts below start from zero on
        ' a blank data file and the user settings are put back when the Using block ends.
        Using App As New VATProApp
            ' The sender is saved before the form is prepared so it is on file to be chosen; after
            ' the edit, the first registration is checked to carry this sender's sndrID.
            Dim S As New LandaVio.SenderRec(False) With {.SenderName = "Agent One"}
            Con.SaveSenderRec(S, False)
            Dim F As New frmVATRegs
            F.PrepForm() : F.ShowSenderSelect() : F.Show()
            ' A typed letter outside the ANSI code page is kept; a backslash is dropped.
            Dim Keys = {"Ł"c, "\"c}.Select(Function(C) New KeyPressEventArgs(C)).ToArray()
            ' Raise calls the protected OnKeyPress directly, so the form's key handling runs
            ' without real keyboard input and leaves its verdict in each argument's KeyChar and
            ' Handled.
            For Each K As KeyPressEventArgs In Keys
                Raise(F.CompName, "OnKeyPress", K)
            Next
            ' The letter comes back unchanged and unhandled, while the backslash is replaced by
            ' ChrW(0) and marked handled, so it never reaches the box.
            Assert.Equal({"Ł False", ChrW(0) & " True"}, Keys.Select(Function(K) K.KeyChar & " " & K.Handled))
            F.VRN.Text = "123456782"
            ' The number is filled first so that only the missing company name is reported; Run
            ' returns the text of each message box, pressing OK on it.
            Assert.Equal({"   Missing Value: Please enter a company name"}, Run(Sub() F.SaveBtn.PerformClick(), Press("MessageBoxForm", "OK")))
            F.CompName.Text = "Acme Ltd" : F.VRN.Text = ""
            Assert.Equal({"   Missing Value: Please enter a VAT registration number"}, Run(Sub() F.SaveBtn.PerformClick(), Press("MessageBoxForm", "OK")))
            ' With both values present the save succeeds; AddNewBtn then clears the form so the
            ' next save inserts a second registration instead of overwriting the first.
            F.VRN.Text = "123456782" : F.SaveBtn.PerformClick()
            F.AddNewBtn.PerformClick()
            F.CompName.Text = "Bolt plc" : F.VRN.Text = "987654321" : F.SaveBtn.PerformClick()
            Assert.Equal(2L, Con.GetNoVatRegRecs())

            ' Typing into the name search loads the matching registration, which the VAT number
            ' now showing proves, so the following save updates it rather than inserting.
            F.findCName.Text = "Acme"
            Assert.Equal("123456782", F.VRN.Text)
            F.CompName.Text = "Acme Trading Ltd" : F.SaveBtn.PerformClick()
            F.ClearBtn.PerformClick()
            ' Field 1 of each joined row is the company name; sorting keeps the check independent
            ' of the list's own order.
            Assert.Equal({"Acme Trading Ltd", "Bolt plc"}, Rows(F.lvSenders).Select(Function(R) R.Split("|"c)(1)).OrderBy(Function(N) N))
            Assert.Equal(S.sndrID, CLng(Con.GetVATReg(Con.GetvrIDforVRN("123456782")).sndrID))

            F.findVRN.Text = "987654321"
            ' Delete asks for confirmation, and answering Yes removes the record; GetvrIDforVRN
            ' then gives 0 for the missing number.
            Run(Sub() F.DeleteBtn.PerformClick(), Press("MessageBoxForm", "Yes"))
            Assert.False(F.Visible)
            Assert.Equal(0L, Con.GetvrIDforVRN("987654321"))
            Assert.Equal(1L, Con.GetNoVatRegRecs())
        End Using
    End Sub

    ' Import Registrations opens the template as a new document; filled in, it imports:
    ' known numbers are updated, new ones inserted, and an unknown sender is created.
    <Fact>
    Public Sub ImportRegistrations_FromTheTemplateFilledIn()
        Using App As New VATProApp
            ' An existing registration with this number makes the import's matching row an update
            ' rather than an insert.
            App.AddVATReg("123456782", "Acme Ltd")
            Dim F As New frmVATRegs
            F.PrepForm() : F.ShowSenderSelect() : F.Show()
            Dim Msgs As List(Of String) = Run(Sub() F.ImpRegsBtn.PerformClick(),
                Answer("OTSnPMenu", Sub(D)
                                        Click(D, "Open Template")
                                        ' Single also checks that Open Template left exactly one
                                        ' REG- copy in the documents folder.
                                        Dim Doc As String = IO.Directory.GetFiles(App.DocsFolder, "REG-*.xls").Single()
                                        Dim WB As Microsoft.Office.Interop.Excel.Workbook = New Microsoft.Office.Interop.Excel.Application().Workbooks.Open(Doc)
                                        Dim WS As Microsoft.Office.Interop.Excel.Worksheet = WB.Worksheets(1)
                                        ' Column 12 holds the VAT number, 5 the contact surname, 1
                                        ' the company name and 23 the sender name; row 2 has no
                                        ' name, so it is matched by number alone.
                                        WS.Cells(2, 12) = "123456782" : WS.Cells(2, 5) = "Smith"
                                        WS.Cells(3, 1) = "Bolt plc" : WS.Cells(3, 12) = "987654321" : WS.Cells(3, 23) = "Agent One"
                                        WB.Save()
                                        Click(D, "Import Data")
                                    End Sub),
                Press("MessageBoxForm", "OK"))
            Assert.Equal({"Import Data: 1 record has been updated, 1 record has been inserted"}, Msgs)
            Assert.Equal("Smith", Con.GetVATReg(Con.GetvrIDforVRN("123456782")).ContactSur)
            ' The form's list is refreshed after the import, and the only sender offered is the
            ' one the import created.
            Assert.Equal(2, F.lvSenders.Items.Count)
            Assert.Equal("Agent One", F.cbosenders.Items.Cast(Of Object).Single().ToString())
            F.Close()
        End Using
    End Sub

End Class
