''' <summary>
''' The licence dialog cLicence opens when no licence is stored. It shows this computer's serial
''' number and registers the licence number issued for it: typed in, read from the licence file the
''' supplier sends back for the serial number file, or asked for online with the PIN. A licence
''' number is kept only when cLicence.CheckLicenseInfo accepts it for the serial number.
''' </summary>
Public Class license

    ''' <summary>The licence being checked, set by cLicence before ShowDialog.</summary>
    Public tmp As cLicence

    Private Sub license_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        tmp.setMask()
        ' A serial number made before for this install is shown again, so a licence number issued
        ' for it still fits; otherwise a new one is made with today as its licence date.
        Dim Ser As String = tmp.ReadSerialNo()
        Dim idt As String = "", sDt As String = ""
        If Ser <> "" Then tmp.GetDatesFromSerial(Ser, idt, sDt)
        If Ser = "" OrElse idt <> tmp.GetInstallDate() Then
            Ser = MakeSerial(tmp.GetInstallDate(), Format(Now.Date, "ddyyMM"))
            tmp.SerialNumber = Ser
            tmp.WriteSerialNoToINI()
        End If
        serNo.Text = Ser
    End Sub

    ''' <summary>
    ''' Twenty characters packed as cLicence reads them back (GetDates, serNoInteg), taken in turn
    ''' from four groups of five: the days from install to licence date, the time it was made, the
    ''' install date and the licence date; then the packed computer name.
    ''' </summary>
    Private Function MakeSerial(ByVal idt As String, ByVal sDt As String) As String
        Dim Days As Long = (Dt(sDt) - Dt(idt)).Days
        Dim G() As String = {tmp.Pack(Format(Days * 10, "000000")), tmp.Pack(Format(Now, "HHmmss")),
                             StrReverse(tmp.Pack(idt)), StrReverse(tmp.Pack(sDt))}
        Dim S As String = ""
        For i As Integer = 1 To 5
            For Each Grp As String In G
                S &= Mid(Grp, i, 1)
            Next
        Next
        Dim CN As String = ""
        For Each C As Char In UCase(Environment.MachineName)
            If Char.IsLetterOrDigit(C) Then CN &= C
        Next
        Return Mid(S, 1, 5) & "-" & Mid(S, 6, 5) & "-" & Mid(S, 11, 5) & "-" & Mid(S, 16, 5) & "-" & CN
    End Function

    Private Function Dt(ByVal ddyyMM As String) As Date
        Return DateSerial(Mid(ddyyMM, 3, 2), Mid(ddyyMM, 5, 2), Mid(ddyyMM, 1, 2))
    End Function

    ''' <summary>Keeps the licence number when it is valid for the serial number; says so when not.</summary>
    Private Function Register(ByVal Ser As String, ByVal LicNo As String) As Boolean
        Dim idt As String = "", sDt As String = ""
        LicNo = UCase(Replace(Trim(LicNo), "-", ""))
        tmp.GetDatesFromSerial(Ser, idt, sDt)
        tmp.SerialNumber = Ser
        If LicNo = "" OrElse Not tmp.CheckLicenseInfo(idt, sDt, LicNo) Then
            lblMsg.Text = "The license number is not valid for this serial number."
            Return False
        End If
        tmp.LicenseNumber = LicNo
        tmp.PinNo = Mid(LicNo, 11, 5)
        tmp.LD = sDt
        tmp.WriteSerialNoToINI()
        tmp.WriteLicenseFile()
        Close()
        Return True
    End Function

    Private Sub RegBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RegBtn.Click
        Register(serNo.Text, txtLicNo.Text)
    End Sub

    Private Sub OnlineBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OnlineBtn.Click
        Dim FullLic As String = "", ErrMsg As String = "", ExpDate As String = ""
        Dim ErrNo As Long = 0
        Try
            Dim Ver As String = If(tmp.FullVersion = "", tmp.Version, tmp.FullVersion)
            If WebLice.fOnline_Test(lblMsg, serNo.Text, "", "", tmp.AppRef, Trim(txtPin.Text), tmp.LicWebAdd, FullLic,
                                    ErrMsg, ErrNo, "", Ver, ExpDate, tmp.UserSettingsFile) Then
                ' The answer is the full licence number: licence number, next test date, packed computer name.
                Dim N As String = Replace(FullLic, "-", "")
                txtLicNo.Text = Mid(N, 1, 25)
                If Register(serNo.Text, Mid(N, 1, 25)) Then
                    tmp.SetupLic(Mid(N, 1, 25), Mid(N, 26, 7), Mid(N, 33))
                    If Not ExpDate = "" Then tmp.WriteExpDate(ExpDate)
                End If
            End If
        Catch ex As Exception
            lblMsg.Text = ex.Message
        End Try
    End Sub

    Private Sub SaveSerBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveSerBtn.Click
        CDGSave.Filter = "Serial Number File (*.ser)|*.ser"
        CDGSave.DefaultExt = ".ser"
        If CDGSave.ShowDialog() = DialogResult.OK Then
            tmp.WriteSerialFileV2(CDGSave.FileName, serNo.Text, Environment.UserName, Trim(txtPin.Text), tmp.AppRef,
                                  If(tmp.FullVersion = "", tmp.Version, tmp.FullVersion), Environment.MachineName)
            lblMsg.Text = "Please send the serial number file to your supplier for a license file."
        End If
    End Sub

    Private Sub LoadLicBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles LoadLicBtn.Click
        CDGOpen.Filter = "License File (*.lic)|*.lic|All Files (*.*)|*.*"
        If CDGOpen.ShowDialog() = DialogResult.OK Then
            Dim Ser As String = "", LicNo As String = "", usrNo As String = "", idt As String = "", sDt As String = ""
            If tmp.LoadLicenceFileV2(Me, CDGOpen.FileName, Ser, LicNo, usrNo, idt, sDt) Then
                txtLicNo.Text = LicNo
                Register(Ser, LicNo)
            Else
                lblMsg.Text = "The license file is not for this computer's serial number."
            End If
        End If
    End Sub

    Private Sub CloseBtn_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CloseBtn.Click
        Close()
    End Sub

End Class
