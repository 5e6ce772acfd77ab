''' <summary>
''' Shows the result of a VAT number check handed to LoadAgent and lets the user print it. LoadAgent
''' fills the labels from the result. For a simple result it hides the requester and reference rows
''' and moves the processing date up, and the form height follows the date row. The print handler
''' reads the displayed label text rather than the stored result, and it also needs Dta, so
''' LoadAgent must run first. Printing picks a template key from IsSimple, then calls PrepPrinter,
''' LoadTemplate and PrintVRNCheck in turn, and calls ResetProg afterwards and on error.
''' </summary>
Public Class frmChkVRNRes
    Private Dta As EvtaNor.ValidVRN
    Public Sub LoadAgent(ByVal Res As EvtaNor.ValidVRN)
        Dta = Res
        trgtName.Text = Dta.Target_Name
        trgtNumber.Text = Dta.Target_VATNumber
        trgtAddress.Text = Dta.Target_Address
        trgtPostcode.Text = Dta.Target_Postcode
        trgtCounrty.Text = Dta.Target_CountryCode
        procDate.Text = Dta.Frmt_Processing_Date

        If Dta.IsSimple Then
            'hide unwanted fields
            lbl_requester.Visible = False
            requester.Visible = False
            ' The text is cleared so printing a simple result passes empty requester text.
            requester.Text = ""

            lbl_Reference.Visible = False
            reference.Visible = False
            reference.Text = ""

            ' The date row takes the hidden requester slot so no gap is left.
            lbl_ProcDate.Top = lbl_requester.Top
            procDate.Top = requester.Top
        Else
            lbl_requester.Visible = True
            requester.Visible = True
            requester.Text = Dta.Requester

            lbl_Reference.Visible = True
            reference.Visible = True
            reference.Text = Dta.ConsultationNumber

            'otherwise set up rest of fields
            Dim RDif As Integer = reference.Top - requester.Top
            Dim LDif As Integer = lbl_Reference.Top - lbl_requester.Top

            lbl_ProcDate.Top = lbl_Reference.Top + LDif
            procDate.Top = reference.Top + RDif
        End If

        CancelBtn.Top = procDate.Top
        ' The height tracks the button, leaving 72 pixels beneath it.
        Me.Height = CancelBtn.Top + 72
    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim TxtRTI As HSDRTIPrinting.TemplatePrinter = Nothing

        Try

            'instantiate printing module
            TxtRTI = New HSDRTIPrinting.TemplatePrinter
            TxtRTI.AppDataPathString = Properties.AppDataPath

            Dim TKey As String = "VERVRNCHK"
            If Dta.IsSimple Then
                TKey = "VRNCHK"
            End If

            If TxtRTI.PrepPrinter(True, 1, True) Then
                'try load template
                If TxtRTI.LoadTemplate(TKey, Properties.XOffSet("VRNCHK"), Properties.YOffSet("VRNCHK")) Then
                    'print 
                    Dim FName As String = "VAT Number Check " & trgtNumber.Text
                    TxtRTI.PrintVRNCheck(trgtName.Text, trgtNumber.Text, trgtAddress.Text, trgtPostcode.Text, trgtCounrty.Text, requester.Text, reference.Text, procDate.Text, FName)
                End If
                ' ResetProg runs whether or not the template loaded.
                TxtRTI.ResetProg()
            End If

        Catch ex As Exception
            ' TxtRTI is Nothing if the constructor threw, so ResetProg is skipped.
            If Not TxtRTI Is Nothing Then
                TxtRTI.ResetProg()
            End If
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, ex.Source)
        End Try

    End Sub

    Private Sub frmChkVRNRes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
