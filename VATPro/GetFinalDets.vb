' Fetches financial details for a record on a background thread, then shows them in a form.
' GetDets builds a cVATSub, gives it the calling form, record ID and reference, subscribes Finish
' to its FinishWithError event and starts GetFinancialDets on a new thread. Finish uses the form
' to get back onto its UI thread, then shows either an error message or a frmFinDets loaded with
' the result.
Imports EvtaNor
Imports VATPro.RTI

Friend Module GetFinalDets
    Public Sub GetDets(f As Form, vrId As Long, Ref As String)
        Try

            Dim c As New cVATSub(My.Application.DataCon, SToB(SERVSTAT), Nothing, False, UserSettingsFile, xmlPath, SerNo, PINNo, LicNo, f.Width, f.Height, My.Application.Info.ProductName, My.Application.Info.Version.ToString, False)
            c.CF = f
            c.vrID = vrId
            c.pcr = Ref
            ' The handler is attached before the thread starts, so a completion raised right away
            ' is still caught.
            AddHandler c.FinishWithError, AddressOf Finish
            Dim t As New Threading.Thread(AddressOf c.GetFinancialDets)
            t.Start()

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "Error Occurred")
        End Try
    End Sub

    Public Sub Finish(ByVal API As cVATSub, ByVal Proc As cVATSub.Process, ByVal RV As Boolean, ByVal ErrMsg As String)
        ' The event is raised on the worker thread, so Finish calls itself again through the
        ' form's Invoke to touch UI controls safely.
        If API.CF.InvokeRequired Then
            Dim d As New dlg_FinishWEM(AddressOf Finish)
            API.CF.Invoke(d, New Object() {API, Proc, RV, ErrMsg})
        Else
            Select Case Proc
                Case cVATSub.Process.GetFinancialDets
                    If Not RV Then
                        MsgBox(ErrMsg, vbOKOnly + vbExclamation, "Issue Get Financial Details")
                        Exit Select
                    End If
                    Dim f As New frmFinDets
                    f.LoadRec(API.FinancialDet)
                    f.Show()
                    f.BringToFront()
            End Select
        End If
    End Sub

End Module
