''' <summary>
''' Lets the user run a header test through a newly built EvtaNor.cVATSub object and view or copy
''' the text it returns. Init must be called first: it fills the API list, selects its last entry
''' and sets the option buttons, which decide whether that list is enabled. On each test click the
''' chosen option fixes the source string passed to TestHeaders. An empty string is passed when
''' optHdr is chosen, and the selected entry's Ref when optPrev is chosen. The result goes into
''' txtRes, which CopyBtn then puts on the clipboard.
''' </summary>
Public Class frmCheckHdrs


    ''' <summary>
    ''' Starts with optHdr checked, so the list starts disabled until the user picks optPrev.
    ''' </summary>
    Public Sub Init()
        optHdr.Checked = True
        EnabTB()
        ' Each entry pairs a display caption with the Ref string that the test click passes to
        ' TestHeaders.
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Business Details", "business-details-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Business Income Source Summary", "business-income-source-summary-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Business Source Adjustable Summary", "business-source-adjustable-summary-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("CIS Deductions", "cis-deductions-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individual Calculations", "individual-calculations-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individual Losses", "individual-losses-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals Business End Of Period Statement", "individuals-business-end-of-period-statement-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals Charges", "individuals-charges-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals Disclosures", "individuals-disclosures-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals Expenses", "individuals-expenses-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals Income Received", "individuals-income-received-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals Reliefs", "individuals-reliefs-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Individuals State Benefits", "individuals-state-benefits-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Obligations", "obligations-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Other Deductions", "other-deductions-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Property Business", "property-business-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Self Assessment", "self-assessment-mtd"))
        cboAPIS.Items.Add(New LandaVio.Lists.ListFld("Self Assessment Accounts", "self-assessment-accounts-mtd"))
        ' Items.Add returns the new entry's index, so the entry added here (VAT) becomes the
        ' default selection whatever its position.
        Dim lix = cboAPIS.Items.Add(New LandaVio.Lists.ListFld("VAT", "vat-mtd"))
        cboAPIS.SelectedIndex = lix
    End Sub

    ''' <summary>
    ''' Called from Init and from the shared option-button handler, so the list is usable only while
    ''' optPrev is checked.
    ''' </summary>
    Private Sub EnabTB()
        cboAPIS.Enabled = optPrev.Checked
    End Sub

    Private Sub TestHdrsBtn_Click(sender As Object, e As EventArgs) Handles TestHdrsBtn.Click
        Try
            Dim strSrc As String = ""
            Dim lifSrc As LandaVio.Lists.ListFld = cboAPIS.SelectedItem
            ' With optPrev chosen and nothing selected, the click does nothing at all, and no
            ' message is shown.
            If optPrev.Checked And lifSrc Is Nothing Then
                Exit Sub
            End If
            If optPrev.Checked = True Then
                strSrc = lifSrc.Ref
            End If
            ' The old result is cleared before the test, so a failed or empty test leaves the box
            ' blank rather than showing stale text.
            txtRes.Text = ""
            ' A fresh object is built on every click from application, licensing and settings
            ' values plus the form's current size.
            Dim objCVT As New EvtaNor.cVATSub(My.Application.DataCon, RTI.SToB(Properties.SERVSTAT), Nothing, True, Properties.UserSettingsFile, Properties.xmlPath, Licensing.SerNo, Licensing.PinNo, Licensing.LicNo, Me.Width, Me.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            Dim strRes As String = objCVT.TestHeaders(strSrc)
            If strRes <> "" Then
                txtRes.Text = strRes
            End If
        Catch ex As Exception
            ' Any failure, including one while building the object, is reported in a message box
            ' instead of propagating.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "   Error Occurred")
        End Try
    End Sub

    ''' <summary>
    ''' Handles both option buttons, since checking either one changes the other.
    ''' </summary>
    Private Sub optHdr_CheckedChanged(sender As Object, e As EventArgs) Handles optHdr.CheckedChanged, optPrev.CheckedChanged
        EnabTB()
    End Sub

    Private Sub CopyBtn_Click(sender As Object, e As EventArgs) Handles CopyBtn.Click
        ' Copies only when there is text, so an empty result leaves the clipboard untouched.
        If txtRes.Text <> "" Then
            My.Computer.Clipboard.Clear()
            My.Computer.Clipboard.SetText(txtRes.Text)
        End If
    End Sub
End Class
