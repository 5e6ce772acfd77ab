''' <summary>
''' Keeps the program's licence state in module-wide fields and runs every licence operation on a
''' freshly configured IxneTo.cLicence from GetLic. _IsLicensed runs the check and copies the
''' outcome into ProgramLicensed. On success it also fills PinNo and dash-grouped LicNo and SerNo
''' for other code to read. KillLic and DelLic clear LicNo before resetting or deleting the licence.
''' </summary>
Module Licensing

    Public PinNo As String

    Public LicNo As String

    Public SerNo As String

    Public Const APP_REF = "SOFTWARE\Valvatec Software\VATPro"

    Public Const INS_REF = "SOFTWARE\SettingVELROLIX"

    Public ProgramLicensed As Boolean

    Public Sub RefreshExpDateFromServer()
        Dim Lic As IxneTo.cLicence = GetLic


        Lic.RefreshExpiryDate()


    End Sub

    ''' <summary>
    ''' Returns False unless the check passes and the program is licensed; if the licence object
    ''' throws, the about dialog is shown and isok stays False.
    ''' </summary>
    Public Function _IsLicensed(Optional ByVal IsAPI As Boolean = False,
    Optional ByVal VerNo As String = "") As Boolean
        Dim isok As Boolean
        ' Cleared first so a failed check leaves no stale numbers; PinNo is not cleared and keeps
        ' any earlier value.
        LicNo = ""
        SerNo = ""

        isok = False
        ProgramLicensed = False

        Try

            Dim Lic As IxneTo.cLicence = GetLic(IsAPI, VerNo)

            If Lic.CheckLicence Then

                isok = Lic.ProgramLicensed
                ProgramLicensed = Lic.ProgramLicensed

                If isok Then

                    PinNo = Lic.PinNo
                    LicNo = InsertDashes(Lic.LicenseNumber)
                    SerNo = InsertDashes(Lic.SerialNumber)

                Else


                    LicNo = ""
                    SerNo = ""

                    If Lic.ShowAbout Then


                        aboutVELROLIX.ShowDialog()

                    End If





                End If

            Else

                If Lic.ShowAbout Then


                    aboutVELROLIX.ShowDialog()

                End If

            End If

            Lic = Nothing
        Catch ex As Exception

            aboutVELROLIX.ShowDialog()

        End Try

        Return isok

    End Function

    ''' <summary>
    ''' Groups S into fives joined by dashes, e.g. "ABCDEFGHIJKL" gives "ABCDE-FGHIJ-KL"; an empty
    ''' string skips the loop and returns "".
    ''' </summary>
    Private Function InsertDashes(ByVal S As String) As String
        Dim InsertedDash As String = ""
        Dim SL As Long
        Dim i As Long

        SL = Len(S)

        For i = 1 To SL Step 5

            If InsertedDash <> "" Then

                InsertedDash = InsertedDash & "-"

            End If

            InsertedDash = InsertedDash & Mid(S, i, 5)


        Next

        Return InsertedDash

    End Function

    ''' <summary>
    ''' Each call builds a new object with the same fixed product settings; only IsAPI and the
    ''' version vary.
    ''' </summary>
    Friend Function GetLic(Optional ByVal IsAPI As Boolean = False,
        Optional ByVal VersionNo As String = "") As IxneTo.cLicence
        Dim L As IxneTo.cLicence = New IxneTo.cLicence(IsAPI, "VAT Pro")
        Dim Ver As String

        L.SerialRegPath = APP_REF
        L.AppPath = Application.StartupPath
        L.PinName = "VAT Pro"
        L.AppRef = "VATPRO1"
        L.AppName = "VAT Pro"
        L.Version = "1"
        If VersionNo <> "" Then

            Ver = VersionNo

        Else

            Ver = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision

        End If

        L.FullVersion = Ver
        L.IsUserNoReq = False

        Return L

    End Function

    Public Sub KillLic()
        Dim LS As IxneTo.cLicence = GetLic()

        LicNo = ""

        LS.ResetLicence()

        LS = Nothing


    End Sub

    Public Sub DelLic()
        Dim LS As IxneTo.cLicence = GetLic()

        LicNo = ""

        LS.KillLicenceFile()

        LS = Nothing


    End Sub

    Public Function CheckTest() As Boolean
        Dim isok As Boolean

        isok = True

        Try

            Dim Lic As IxneTo.cLicence = GetLic()

            isok = Lic.PerformCheckTest

            If Not isok Then

                ' Shown only when PerformCheckTest reports False, before that False is returned.
                MsgBox("The License could not be validated.", MsgBoxStyle.Exclamation, "License Validation")

            End If


        Catch ex As Exception

            isok = True

        End Try


        Return isok

    End Function


End Module
