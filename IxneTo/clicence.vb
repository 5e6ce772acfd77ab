Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices

''' <summary>
''' Exposed to COM under the three GUID constants below, and disposable so that the storage
''' connection opened in InitFileLic is closed. Every public check runs through the FileLic storage
''' object, which is either a database-backed or a file-backed license store. Callers set AppRef,
''' AppPath and the other properties first, then call CheckLicence, CheckLicenceFile, CheckLicenceDB
''' or IsLicensed, and read ProgramLicensed, LicenseNumber and FailedCheckTests afterwards.
''' </summary>
<ComClass(cLicence.ClassId, cLicence.InterfaceId, cLicence.EventsId)>
Public Class cLicence
    Implements IDisposable

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class And its COM interfaces.
    ' If you change them, existing clients will no longer be able to access the class.
    Public Const ClassId As String = "827EBD29-BA9B-4232-A83E-5844CE7F1D4C"
    Public Const InterfaceId As String = "4C5FBBD1-13FB-40CA-943D-7A18A6A2E1A0"
    Public Const EventsId As String = "CB309579-517A-445A-AA26-743C9C400AA7"
#End Region

    ' A creatable COM class must have a Public Sub New()
    ' With no parameters, otherwise, the class will not be
    ' registered in the COM registry And cannot be created
    ' via CreateObject.
    Private FileLic As LicenseObject
    ''' <summary>
    ''' Set by CheckLicenseInfo on every comparison, raised by CheckLicenceDB on success, and
    ''' overwritten by CheckTest's result when CheckLicenceFile runs an online test.
    ''' </summary>
    Private m_ProgramLicensed As Boolean
    ''' <summary>
    ''' Becomes True only inside CheckTest when the online check form reports failure.
    ''' CheckLicenceFile clears it at the start of each run, but CheckLicenceDB does not.
    ''' </summary>
    Private m_FailedCheckTests As Boolean
    Private m_LicenseNumber As String
    Private m_FullLicenseNumber As String
    Private m_PinNo As String
    ''' <summary>
    ''' Install date as a six-character ddyyMM string, filled by GetLicenceInfoReg and
    ''' ReSetInstallDate and compared against the dates decoded from the serial number.
    ''' </summary>
    Private m_InstDate As String
    Private m_SerialNumber As String
    ''' <summary>
    ''' Symbol table filled by setMask. Pack and UnPack use it as base-18 digits, and
    ''' GenerateRevokeCode uses all 20 entries. It starts as null characters, so setMask must run
    ''' before any packing or unpacking, or every lookup matches nothing.
    ''' </summary>
    Private pRef(19) As Char
    ''' <summary>
    ''' License date in ddyyMM form used as the test date in CheckLicenseInfo. It is persisted
    ''' through RegLicDate by WriteLicenseFile.
    ''' </summary>
    Private m_LD As String
    ''' <summary>
    ''' When non-empty, LicAppRef uses this instead of AppRef.
    ''' </summary>
    Private m_AltAppRef As String
    Private m_SuccessLicAppRef As String
    Private m_AppName As String
    Private m_LicFile As String
    Private m_UserNo As String
    Private m_IsUserNoReq As Boolean
    Private m_BData As String
    Private m_Data As String
    Private m_SerialFileName As String
    Private m_PinName As String
    Private m_AppPath As String
    Private m_Version As String
    Private m_FullVersion As String
    ''' <summary>
    ''' Passed untyped to WebLice.Online_Revoke. Nothing else in this class reads it.
    ''' </summary>
    Private m_MsgTxtBox As Object
    ''' <summary>
    ''' When True, CheckLicenceFile skips the online test even if the next test date is out of
    ''' range.
    ''' </summary>
    Private m_BypassConCheck As Boolean
    ''' <summary>
    ''' File whose text GetPayLoad sends with each online test. DeletePayLoad removes it after a
    ''' successful interactive test.
    ''' </summary>
    Private m_PayloadFilePath As String
    ''' <summary>
    ''' Defaults to True and is forced back to True at the start of CheckLicenceFile.
    ''' </summary>
    Private m_ShowAbout As Boolean = True
    Private disposedValue As Boolean

#Region "Class Properties"

    Public Property ShowAbout As Boolean
        Get
            Return m_ShowAbout
        End Get
        Set(value As Boolean)
            m_ShowAbout = value
        End Set

    End Property

    Public Property FailedCheckTests As Boolean
        Get
            Return m_FailedCheckTests
        End Get
        Set(value As Boolean)
            m_FailedCheckTests = value
        End Set
    End Property

    Public Property ProgramLicensed As Boolean
        Get
            Return m_ProgramLicensed
        End Get
        Set(value As Boolean)
            m_ProgramLicensed = value
        End Set
    End Property

    Public Property LicenseNumber As String
        Get
            Return m_LicenseNumber
        End Get
        Set(value As String)
            m_LicenseNumber = value
        End Set
    End Property

    Public Property FullLicenseNumber As String
        Get
            Return m_FullLicenseNumber
        End Get
        Set(value As String)
            m_FullLicenseNumber = value
        End Set
    End Property

    Public Property PinNo As String
        Get
            Return m_PinNo
        End Get
        Set(value As String)
            m_PinNo = value
        End Set
    End Property

    Public Property InstDate As String
        Get
            Return m_InstDate
        End Get
        Set(value As String)
            m_InstDate = value
        End Set
    End Property

    Public Property SerialNumber As String
        Get
            Return m_SerialNumber
        End Get
        Set(value As String)
            m_SerialNumber = value
        End Set
    End Property

    Public Property LD As String
        Get
            Return m_LD
        End Get
        Set(value As String)
            m_LD = value
        End Set
    End Property

    Public Property AltAppRef As String
        Get
            Return m_AltAppRef
        End Get
        Set(value As String)
            m_AltAppRef = value
        End Set
    End Property

    Public Property SuccessLicAppRef As String
        Get
            Return m_SuccessLicAppRef
        End Get
        Set(value As String)
            m_SuccessLicAppRef = value
        End Set
    End Property

    Public Property AppName As String
        Get
            Return m_AppName
        End Get
        Set(value As String)
            m_AppName = value
        End Set
    End Property

    Public Property LicFile As String
        Get
            Return m_LicFile
        End Get
        Set(value As String)
            m_LicFile = value
        End Set
    End Property

    Public Property UserNo As String
        Get
            Return m_UserNo
        End Get
        Set(value As String)
            m_UserNo = value
        End Set
    End Property

    Public Property IsUserNoReq As Boolean
        Get
            Return m_IsUserNoReq
        End Get
        Set(value As Boolean)
            m_IsUserNoReq = value
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes through to the storage object, not a field. Its value therefore changes
    ''' which Setting entries FirstRunDate, RegLicDate and RegInstallDate address. It throws if
    ''' InitFileLic failed to create FileLic.
    ''' </summary>
    Public Property IsAddIn As Boolean
        Get
            Return FileLic.IsAddIn
        End Get
        Set(value As Boolean)
            FileLic.IsAddIn = value
        End Set
    End Property

    Public Property BData As String
        Get
            Return m_BData
        End Get
        Set(value As String)
            m_BData = value
        End Set
    End Property

    Public Property Data As String
        Get
            Return m_Data
        End Get
        Set(value As String)
            m_Data = value
        End Set
    End Property

    Public Property SerialFileName As String
        Get
            Return m_SerialFileName
        End Get
        Set(value As String)
            m_SerialFileName = value
        End Set
    End Property

    Public Property PinName As String
        Get
            Return m_PinName
        End Get
        Set(value As String)
            m_PinName = value
        End Set
    End Property

    Public Property Version As String
        Get
            Return m_Version
        End Get
        Set(value As String)
            m_Version = value
        End Set
    End Property

    Public Property FullVersion As String
        Get
            Return m_FullVersion
        End Get
        Set(value As String)
            m_FullVersion = value
        End Set
    End Property

    ''' <summary>
    ''' Typed as Object so that COM clients can pass any control. It is forwarded unchanged to the
    ''' revoke call.
    ''' </summary>
    Public Property MsgTxtBox() As Object
        Get
            Return m_MsgTxtBox
        End Get
        Set(ByVal value As Object)
            m_MsgTxtBox = value
        End Set
    End Property

    Public Property BypassConCheck As Boolean
        Get
            Return m_BypassConCheck
        End Get
        Set(value As Boolean)
            m_BypassConCheck = value
        End Set

    End Property

    Public Property PayloadFilePath As String
        Get
            Return m_PayloadFilePath
        End Get
        Set(value As String)
            m_PayloadFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the upper-cased AppRef to a folder name. Several codes share one folder, and any
    ''' unlisted code yields "". CheckLicence passes the result to IsDatabase, where "" makes
    ''' IsDatabase fall back to the name in AppName.txt.
    ''' </summary>
    Protected ReadOnly Property FldrName As String
        Get
            Dim tmp As String = ""
            Select Case UCase(AppRef)
                Case "RTISUB"
                    tmp = "RTI Submission"
                Case "RTIPRO1"
                    tmp = "RTI Submission"
                Case "RTILITE1"
                    tmp = "RTI Submission"
                Case "PRBASIC1"
                    tmp = "RTI Payroll"
                Case "PRBASIC1L"
                    tmp = "RTI Payroll"
                Case "PRBASIC1P"
                    tmp = "RTI Payroll for Pensions"
                Case "VATPRO1"
                    tmp = "VAT Pro"
                Case "CISPRO1"
                    tmp = "CIS Pro"
                Case "P45PRT"
                    tmp = "VELROLIX PAYE Printer"
                Case "RTIEYU1"
                    tmp = "RTI EYU"
                Case "XMLUTIL"
                    tmp = "HSDXMLUtility"
                Case "HSDTRUSTS1"
                    tmp = "Trusts"
                Case "HSDLABELS1"
                    tmp = "VELROLIXLabels"
                Case "HSDFTP"
                    tmp = "HSDFTP"
                Case "HSDDOCS"
                    tmp = "VELROLIXDocArchive"
                Case "PRINTINT"
                    tmp = "VELROLIXPayrollPrint"
                Case "HSDADMIN1"
                    tmp = "VELROLIXAdmin"
                Case "HSDUTIL"
                    ' For this one code, the folder name comes from appName.txt next to the
                    ' executable. The text is used untrimmed, so any trailing newline in the file
                    ' becomes part of the name.
                    Dim PathNm As String = My.Application.Info.DirectoryPath
                    If Not PathNm.EndsWith("\") Then
                        PathNm = PathNm + "\"
                    End If
                    tmp = My.Computer.FileSystem.ReadAllText(PathNm + "appName.txt")
            End Select
            Return tmp
        End Get
    End Property

    Public ReadOnly Property UserSettingsFile As String

        Get
            Dim tmp As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
            If Not tmp.EndsWith("\") Then tmp = tmp & "\"
            tmp = tmp & My.Application.Info.CompanyName
            Select Case UCase(AppRef)
                Case "RTISUB"
                    tmp = tmp + "\RTI Submission"
                Case "RTIPRO1"
                    tmp = tmp + "\RTI Submission"
                Case "RTILITE1"
                    tmp = tmp + "\RTI Submission"
                Case "PRBASIC1"
                    tmp = tmp + "\RTI Payroll"
                Case "PRBASIC1L"
                    tmp = tmp + "\RTI Payroll"
                Case "PRBASIC1P"
                    tmp = tmp + "\RTI Payroll for Pensions"
                Case "VATPRO1"
                    tmp = tmp + "\VAT Pro"
                Case "CISPRO1"
                    tmp = tmp + "\CIS Pro"
                Case "P45PRT"
                    tmp = tmp + "\VELROLIX PAYE Printer"
                Case "RTIEYU1"
                    tmp = tmp + "\RTI EYU"
                Case "XMLUTIL"
                    tmp = tmp + "\HSDXMLUtility"
                Case "HSDTRUSTS1"
                    tmp = tmp + "\Trusts"
                Case "HSDLABELS1"
                    tmp = tmp + "\VELROLIXLabels"
                Case "HSDFTP"
                    tmp = tmp + "\HSDFTP"
                Case "HSDDOCS"
                    tmp = tmp + "\VELROLIXDocArchive"
                Case "PRINTINT"
                    tmp = tmp + "\VELROLIXPayrollPrint"
                Case "HSDADMIN1"
                    tmp = tmp + "\VELROLIXAdmin"
                Case "HSDUTIL"
                    Dim PathNm As String = My.Application.Info.DirectoryPath
                    If Not PathNm.EndsWith("\") Then PathNm = PathNm + "\"
                    ' As in FldrName, the file text is not trimmed before it is appended to the
                    ' path.
                    Dim AppFN As String = "\" + My.Computer.FileSystem.ReadAllText(PathNm + "appName.txt")
                    tmp = tmp + AppFN
                Case Else
                    tmp = My.Application.Info.DirectoryPath
                    If tmp.EndsWith("\") Then tmp = Mid(tmp, 1, Len(tmp) - 1)

            End Select

            Return tmp + "\Settings\xml\usersettings.xml"

        End Get

    End Property

    ''' <summary>
    ''' Stored on FileLic, because the storage layer needs the application code to locate its URL
    ''' settings file.
    ''' </summary>
    Public Property AppRef As String
        Get
            Return FileLic.AppRef
        End Get
        Set(value As String)
            FileLic.AppRef = value
        End Set
    End Property

    Public Property SerialRegPath As String

        Get
            Return FileLic.SerialRegPath
        End Get
        Set(value As String)
            FileLic.SerialRegPath = value
        End Set

    End Property

    ''' <summary>
    ''' Picks AltAppRef, or AppRef when AltAppRef is empty. Only the RTISUB code is refined further,
    ''' by the pin's prefix. Pin "21000" or "92345" gives RTIPRO1, and "41000" or "94000" gives
    ''' RTILITE1. For "92345" the first test fails on "9" but the two-character test matches "92".
    ''' Other pins keep RTISUB.
    ''' </summary>
    Public ReadOnly Property LicAppRef(pinNo As String) As String
        Get
            Dim tmp As String = AltAppRef
            If tmp = "" Then tmp = AppRef
            If tmp = "RTISUB" Then
                If Left(pinNo, 1) = "2" Or Left(pinNo, 2) = "92" Then
                    tmp = "RTIPRO1"
                ElseIf Left(pinNo, 1) = "4" Or Left(pinNo, 2) = "94" Then
                    tmp = "RTILITE1"
                End If
            End If
            Return tmp
        End Get
    End Property

    ''' <summary>
    ''' The setter appends a backslash when one is missing, and the getter checks again. The
    ''' returned path therefore ends in exactly one backslash, and an empty value comes back as "\".
    ''' </summary>
    Public Property AppPath As String
        Get
            Return m_AppPath + IIf(Right(m_AppPath, 1) = "\", "", "\")
        End Get
        Set(ByVal value As String)
            m_AppPath = value + IIf(Right(value, 1) = "\", "", "\")
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Chooses the database or file workflow by reading the IsDB flag from the settings file of the
    ''' folder that FldrName resolves for the current AppRef.
    ''' </summary>
    Public Function CheckLicence() As Boolean

        Dim ChkFg As Boolean
        Dim FldPath As String = ""
        FldPath = FldrName

        If IsDatabase(FldPath) Then
            ChkFg = CheckLicenceDB()
        Else
            ChkFg = CheckLicenceFile()
        End If

        Return ChkFg

    End Function

    ''' <summary>
    ''' Clears all eight outputs and then asks the store for the local license. Only when no license
    ''' number comes back does it load registry-held values, show the license dialog modally with
    ''' this object attached through tmp, and then pull the last license from the store into the
    ''' same variables. LicenseDate stays "" unless GetLicenceInfoReg fills it.
    ''' </summary>
    Private Sub GetDBLic(ByRef LicNo As String, ByRef SerNo As String, ByRef FullLicNo As String, ByRef PinNo As String, ByRef usrNo As String,
                         ByRef expDate As String, ByRef HasExpDate As String, ByRef LicenseDate As String)
        LicNo = ""
        SerNo = ""
        FullLicNo = ""
        PinNo = ""
        usrNo = ""
        expDate = ""
        HasExpDate = ""
        LicenseDate = ""

        FileLic.ReadLocalLicense(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate)
        If LicNo = "" Then

            ' The PinNo argument here is the ByRef parameter, not the property, so the stored pin
            ' goes to the caller's variable. The other values go into this object's properties so
            ' that the dialog can show them.
            GetLicenceInfoReg(InstDate, LicenseDate, LicenseNumber, FullLicenseNumber, PinNo, m_UserNo)

            Dim frm As license = New license
            frm.tmp = Me
            frm.ShowDialog()
            ' Detaches this object from the form once the dialog closes.
            frm.tmp = Nothing

            FileLic.DownLoadLastLicense(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate)

        End If
    End Sub

    ''' <summary>
    ''' Database workflow. It loads the license through GetDBLic and accepts it straight away unless
    ''' the date checks send it to an online test. Every exception, including a CDate failure on a
    ''' malformed expiry date, is swallowed, and the method then returns False.
    ''' </summary>
    Public Function CheckLicenceDB() As Boolean

        ' Must come first because ExtractNTD and the later packing steps rely on pRef.
        setMask()

        Dim ChkFg As Boolean = False

        Dim newData As Boolean
        Dim twmth As Date

        Try
            Dim LicNo As String = ""
            Dim SerNo As String = ""
            Dim FullLicNo As String = ""
            Dim PinNo As String = ""
            Dim usrNo As String = ""
            Dim expDate As String = ""
            Dim HasExpDate As String = ""
            Dim LicenseDate As String = ""
            Dim gtNewData As Boolean

            GetDBLic(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate, LicenseDate)
            If Not LicNo = "" Then
                LicenseNumber = LicNo
                FullLicenseNumber = FullLicNo
                SerialNumber = SerNo
                Me.PinNo = PinNo
                m_UserNo = usrNo

                newData = True
                ' The next test date is derived from the license number, full license number and
                ' serial.
                twmth = ExtractNTD(LicNo, FullLicNo, SerNo)

                ' Forces a retest when the license has an expiry flag and that date has passed,
                ' when the next test date is today or earlier, or when it lies more than two
                ' months ahead. For example, on 10 March a test date of 20 May exceeds 10 May and
                ' triggers the retest.
                If (StoB(HasExpDate) AndAlso CDate(expDate) < Now().Date) OrElse twmth <= Now().Date OrElse twmth > Now().Date.AddMonths(2) Then
                    newData = False

                    ' Passing True sets the form's DeleteLicFile. On failure, gtNewData carries
                    ' the form's ResetLic flag back.
                    If CheckTest(True, gtNewData) Then
                        newData = True
                    Else
                        ' A reset request clears the stored details and reloads through GetDBLic,
                        ' which may show the license dialog again. The date rules are then applied
                        ' once more.
                        If gtNewData Then
                            FileLic.ClearLicenseDetails()
                            GetDBLic(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate, LicenseDate)

                            If Not LicNo = "" Then
                                LicenseNumber = LicNo
                                FullLicenseNumber = FullLicNo
                                SerialNumber = SerNo
                                Me.PinNo = PinNo
                                m_UserNo = usrNo
                                twmth = ExtractNTD(LicNo, FullLicNo, SerNo)

                                If (StoB(HasExpDate) AndAlso CDate(expDate) < Now().Date) OrElse twmth <= Now().Date OrElse twmth > Now().Date.AddMonths(2) Then
                                    newData = False
                                    Dim UserAct As Boolean = False
                                    Dim delLic As Boolean = False
                                    ' The second attempt passes False, so the form is not asked to
                                    ' delete the license this time.
                                    If CheckTest(UserAct, delLic) Then
                                        newData = True
                                    End If
                                End If
                            End If

                        End If
                    End If

                    ' Reached only after a retest has passed. It refreshes the local copy from the
                    ' store and then runs InternalCheckTestNoFeedBack for every stored license
                    ' through the store's callback.
                    If newData Then
                        FileLic.DownLoadLastLicense(LicNo, SerNo, FullLicNo, PinNo, usrNo, expDate, HasExpDate)
                        FileLic.LicTest = AddressOf InternalCheckTestNoFeedBack
                        FileLic.PerformCheckTestForAll()
                    End If
                End If

                ' When no retest was needed, newData is still True from above, so a license that
                ' is in date is accepted without any online call.
                If newData Then
                    ProgramLicensed = True
                    ChkFg = True
                End If

            End If

        Catch ex As Exception
        End Try

        Return ChkFg

    End Function

    ''' <summary>
    ''' File workflow. It validates the stored license against the install date and license date,
    ''' applies the next-test-date window, and otherwise falls back to a seven-day trial. The return
    ''' value reflects only the offline validation or the trial window. An online test changes
    ''' ProgramLicensed but not the result.
    ''' </summary>
    Public Function CheckLicenceFile() As Boolean

        m_ShowAbout = True
        m_FailedCheckTests = False

        FileLic.UpdateLic()

        Dim str As String = ""
        Dim firstDay As Date
        Dim elapsed As Long
        Dim NextTestDate As Date

        Dim installAfterLic As Boolean = False

        setMask()
        ' The serial number must be loaded before CheckLicenseInfo, because serNoInteg decodes it.
        GetSerialNo()
        GetLicenceInfoReg(InstDate, str, LicenseNumber, FullLicenseNumber, PinNo, m_UserNo)

        Dim testDateStr As String

        ' No stored license date means no license has been entered. The dialog is shown and today
        ' is taken as the license date. installAfterLic then tells SetNextTestDate to mark the
        ' copy flag instead of rebuilding the key.
        If str = "" Then
            Dim frm As license = New license
            frm.tmp = Me
            frm.ShowDialog()
            ' Stores the date as text in the current culture. CDate parses it back a few lines
            ' later.
            str = Now.Date
            frm.tmp = Nothing
            installAfterLic = True
        End If

        If LD = "" Then
            ' ddyyMM layout. For example, 5 March 2024 becomes "052403". A non-empty LD takes
            ' precedence over the stored date.
            testDateStr = Format(CDate(str), "ddyyMM")
        Else
            testDateStr = LD
        End If

        If CheckLicenseInfo(InstDate, testDateStr, LicenseNumber) Then

            ' Keeps the validated test date so that WriteLicenseFile persists the same value.
            LD = testDateStr

            ' The user number is written only when one is required and one is known.
            If IsUserNoReq And Not UserNo = "" Then
                FileLic.License("usrNo") = UserNo
            End If

            CheckLicenceFile = True

            ' Without a full license key there is no next test date to check, so the method
            ' returns the True set just above.
            If FullLicenseNumber = "" Then

                Exit Function

            End If

            SetNextTestDate(installAfterLic)
            GetExpiryDate()

            NextTestDate = ExtractNTD(LicenseNumber, FullLicenseNumber, SerialNumber)

            ' Same window as the database workflow, but without the expiry-date condition: a test
            ' date of today or earlier, or one more than two months ahead, triggers the online
            ' test.
            If NextTestDate <= Now.Date OrElse NextTestDate > Now.Date.AddMonths(2) Then
                If LD = "" Then LD = testDateStr
                If Not BypassConCheck Then
                    ProgramLicensed = CheckTest(False)
                End If
            End If

        Else

            If IsUserNoReq And m_UserNo = "" Then
                ' Stores the string "999" as the user number for an unlicensed copy that needs
                ' one.
                m_UserNo = 999
            End If

            ' Trial window: it ends seven days after the first run. If the first run was 1 June
            ' and today is 5 June, firstDay is 8 June, so 3 days remain. On 8 June the result is
            ' still True with 0 days remaining, and from 9 June it is False.
            firstDay = DateAdd("d", 7, FirstRunDate)
            If firstDay >= Date.Now.Date Then
                elapsed = Math.Abs(DateDiff("d", firstDay, Date.Now.Date))
                LicenseNumber = "Unlicensed Product " + vbCr + "(" & elapsed & " Days Remaining)"
                CheckLicenceFile = True
            Else
                LicenseNumber = "Unlicensed Product"
                CheckLicenceFile = False
            End If

        End If

    End Function

    ''' <summary>
    ''' Rebuilds the expected 25-character license number from the pin held in characters 11–15, the
    ''' install date idt and the test date sDt, and compares it exactly with the number passed in.
    ''' That number must therefore be dash-free. The LicenseNumber parameter shadows the property of
    ''' the same name.
    ''' </summary>
    Public Function CheckLicenseInfo(ByRef idt As String, ByRef sDt As String, ByRef LicenseNumber As String) As Boolean

        Dim NewApp As Boolean

        ' The string comparison with "" is True for any non-empty number. And does not
        ' short-circuit, so serNoInteg runs either way, and the serial must decode to these same
        ' two dates.
        If LicenseNumber > "" And serNoInteg(idt, sDt) Then

            Dim strPinNo As String
            Dim strTd As String
            Dim strSD As String
            Dim strId As String
            Dim strPSD As String
            Dim strPId As String
            Dim strSDt As String
            Dim strIDt As String
            Dim strStr As String
            Dim Td As Integer
            Dim TdD As Long
            Dim intPd As Integer
            Dim strNw As String
            Dim strPCalc As String

            strPinNo = Mid(LicenseNumber, 11, 5)
            Td = isDtCalc(idt, sDt)

            ' Ratio of test date to pin, capped at 99. With sDt "052403" and pin "12345", 52403 /
            ' 12345 gives 4, which becomes "004" and then "04".
            TdD = Int(Val(sDt) / Val(strPinNo))
            If TdD > 99 Then TdD = 99

            strTd = Right(Format(TdD, "000"), 2)
            ' Appends the last three digits of the absolute day difference. A difference of 30
            ' gives "0030" and then "030", so the string so far is "04030".
            strTd = strTd & Right(Format(Math.Abs(Td), "0000"), 3)
            ' The division results are equal only for even Td. The even digit 4 or odd digit 5
            ' completes six characters, for example "040304".
            If (Val(Td) / 2) = (Val(Td) \ 2) Then
                strTd = strTd & "4"
            Else
                strTd = strTd & "5"
            End If
            ' The test date is passed through clngS and padded to six digits.
            strSD = Format(clngS(sDt), "000000")

            strPCalc = ""
            For intPd = 1 To 5
                ' Reverses the pin and appends a zero, so "12345" becomes "543210".
                strPCalc = strPCalc & Mid(strPinNo, (6 - intPd), 1)
            Next
            strPCalc = strPCalc & "0"

            ' Distance between the reversed pin value and the install date. With idt "150123", the
            ' value |543210 − 150123| gives "393087".
            strId = Format(Math.Abs(Val(strPCalc) - Val(idt)), "000000")
            strPSD = ""
            For intPd = 1 To 6
                ' The install date's six characters reversed.
                strPSD = strPSD & Mid(idt, (7 - intPd), 1)
            Next
            ' Each six-digit value is below 18^5, so Pack always produces exactly five symbols and
            ' the four results line up column by column.
            strSDt = Pack(strTd)
            strIDt = Pack(strSD)
            strPId = Pack(strId)
            strStr = Pack(strPSD)

            strNw = ""
            ' Interleaves the four five-symbol strings one character at a time, giving 20
            ' characters.
            For intPd = 1 To 5
                strNw = strNw + Mid(strSDt, intPd, 1)
                strNw = strNw + Mid(strIDt, intPd, 1)
                strNw = strNw + Mid(strPId, intPd, 1)
                strNw = strNw + Mid(strStr, intPd, 1)
            Next
            ' Splices the plain pin after the tenth character: 10 + 5 + 10 = 25 characters.
            strNw = Mid(strNw, 1, 10) + Mid(strPinNo, 1, 5) + Mid(strNw, 11, 10)

            If LicenseNumber = strNw Then
                ProgramLicensed = True
                NewApp = True
            Else
                ProgramLicensed = False
                NewApp = False
            End If
        Else
            ProgramLicensed = False
            NewApp = False
        End If

        Return NewApp

    End Function

    ''' <summary>
    ''' Loads the license key, full key, pin and user number from the store, and the license date
    ''' from settings. Callers use only the ByRef outputs, and the function result is never
    ''' assigned. When there is no license key, LicenceDate is left as the caller passed it.
    ''' </summary>
    Private Function GetLicenceInfoReg(ByRef InstDate As String, ByRef LicenceDate As String,
                                       ByRef LicNo As String, ByRef fLicNo As String, ByRef fPinNo As String,
                                       ByRef UserNo As String) As Boolean

        LicNo = Trim(FileLic.License("LicenseKey"))
        fLicNo = Trim(FileLic.License("FullLicenseKey"))

        If Not LicNo = "" Then
            Dim tmpLicenceDate As String = RegLicDate
            If Not tmpLicenceDate = "" Then
                ' The stored ddyyMM text is rearranged for DateSerial. For example, "152403"
                ' becomes 15 March 2024, with the two-digit year following DateSerial's century
                ' rules. The date is then returned as text.
                LicenceDate = DateSerial(Mid(tmpLicenceDate, 3, 2),
                                         Mid(tmpLicenceDate, 5, 2),
                                         Mid(tmpLicenceDate, 1, 2))
            Else
                LicenceDate = ""
            End If
        End If

        ' Recomputed on every call from the log file or the registry, never from a cached value.
        InstDate = Format(GetInstallDateAsDate(), "ddyyMM")
        fPinNo = Trim(FileLic.License("PinNo"))
        If fPinNo = "" And Not LicNo = "" Then
            ' Falls back to characters 11–15 of the dash-free key, the same slice that
            ' CheckLicenseInfo treats as the pin. A key shorter than 15 characters makes Substring
            ' throw.
            fPinNo = LicNo.Replace("-", "").Substring(10, 5)
        End If

        If IsUserNoReq Then
            UserNo = Trim(FileLic.License("usrno"))
        Else
            UserNo = ""
        End If

    End Function

    ''' <summary>
    ''' Days from the install date to the test date, both in ddyyMM form. The formatted text
    ''' converts back to Integer, so leading zeros drop and a negative difference keeps its sign.
    ''' For example, "012403" to "312403" gives 30. Any parse failure returns 0.
    ''' </summary>
    Private Function isDtCalc(ByRef idt As String, ByRef sDt As String) As Integer

        Dim sdate As Date
        Dim fdate As Date

        Try

            sdate = DateSerial(Mid(idt, 3, 2), Mid(idt, 5, 2), Mid(idt, 1, 2))
            fdate = DateSerial(Mid(sDt, 3, 2), Mid(sDt, 5, 2), Mid(sDt, 1, 2))

            isDtCalc = Format((fdate - sdate).Days, "000")

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Checks that the serial number is internally consistent and encodes exactly the given install
    ''' date and test date. Any runtime error jumps to chk0, which sets Errt and resumes at the next
    ''' statement, so a malformed serial ends in False rather than an exception.
    ''' </summary>
    Private Function serNoInteg(ByRef chkI As String, ByRef chkS As String) As Boolean

        On Error GoTo chk0
        Dim SerFd As String
        Dim dat1 As String
        Dim dat2 As String
        Dim dat3 As String
        Dim dat4 As String
        Dim tdt As String
        Dim datI As Date
        Dim [datE] As Date
        Dim tdiff As Integer
        Dim strC As String
        Dim ser1 As String
        Dim datD As String
        Dim tdNum As Double

        Dim Errt As Boolean = False
        dat1 = ""
        dat2 = ""
        dat3 = ""
        dat4 = ""
        SerFd = SerialNumber

        ' Removes every dash before de-interleaving.
        Do While InStr(SerFd, "-") > 0
            strC = Left(SerFd, InStr(SerFd, "-") - 1) & Mid(SerFd, InStr(SerFd, "-") + 1)
            SerFd = strC
        Loop

        ' Splits the first 20 characters into four streams by position. Characters 1, 5, 9, 13 and
        ' 17 go to dat1, the next positions to dat2, and so on, which matches the layout GetDates
        ' reads.
        For tdiff = 1 To 20 Step 4
            dat1 = dat1 & Mid(SerFd, tdiff, 1)
            dat2 = dat2 & Mid(SerFd, tdiff + 1, 1)
            dat3 = dat3 & Mid(SerFd, tdiff + 2, 1)
            dat4 = dat4 & Mid(SerFd, tdiff + 3, 1)
        Next

        tdt = UnPack(dat3)
        ser1 = UnPack(dat4)
        ' The check stream is read right to left, unlike the two date streams.
        datD = UnPack(dat1, True)

        datI = DateSerial(Mid(tdt, 3, 2), Mid(tdt, 5, 2), Mid(tdt, 1, 2))
        [datE] = DateSerial(Mid(ser1, 3, 2), Mid(ser1, 5, 2), Mid(ser1, 1, 2))
        ' tdiff is reused to hold the day count between the two decoded dates.
        tdiff = Format(([datE] - datI).TotalDays, "000")
        ' Characters 3–5 of the check value must equal that day count. Otherwise the serial is
        ' rejected even when its dates match.
        If Not Val(Mid(datD, 3, 3)) = Val(tdiff) Then
            Errt = True
        Else
            tdNum = tdt
        End If

        If Errt Then
            Return False
        Else
            ' Plain string equality, so both inputs must be the six-character ddyyMM forms
            ' produced by UnPack and Format.
            If chkI = tdt And chkS = ser1 Then
                Return True
            Else
                Return False
            End If
        End If

chk0:
        Errt = True
        Resume Next

    End Function

    ''' <summary>
    ''' Fills all 20 entries of pRef. Even indices take an ascending run of characters above code
    ''' 47, odd indices a run above code 64, and index 17 is then replaced. The result is the same
    ''' on every call, so repeated calls are harmless.
    ''' </summary>
    Friend Sub setMask()
        Dim curVal As Integer
        For curVal = 0 To 18 Step 2
            pRef(curVal) = Chr(47 + (curVal + 2) / 2)
            pRef(curVal + 1) = Chr(64 + (curVal + 2) / 2)
        Next
        pRef(17) = "K"
    End Sub

    ''' <summary>
    ''' Cuts SourceStr at the cumulative positions listed in WrapInfo. A plain position drops the
    ''' character there. A negative position keeps it at the start of the next piece and appends "-"
    ''' to the current one. Both ByRef strings are consumed. With "ABCD-EFGH-IJKL" and "5,10", the
    ''' pieces are "ABCD", "EFGH" and "IJKL", and ElementCount is 3.
    ''' </summary>
    Public Sub SplitString(ByRef SourceStr As String,
                           ByRef aryDest() As String,
                           ByRef ElementCount As Integer,
                           ByRef WrapInfo As String)

        ElementCount = 0
        Dim prevPos As Integer = 0
        Dim intPos As Integer = InStr(WrapInfo, ",")
        Dim fLen As Integer

        Do Until intPos = 0
            ElementCount = ElementCount + 1
            ' ReDim n gives n + 1 slots, so the array always keeps one spare element past
            ' ElementCount − 1.
            ReDim Preserve aryDest(ElementCount)
            fLen = Math.Abs(Val(Left(WrapInfo, intPos - 1))) - prevPos
            prevPos = Math.Abs(Val(Left(WrapInfo, intPos - 1)))
            aryDest(ElementCount - 1) = Left(SourceStr, fLen - 1)

            If Left(WrapInfo, 1) = "-" Then
                aryDest(ElementCount - 1) = aryDest(ElementCount - 1) & "-"
                ' For a negative entry, the separator stays in SourceStr and both counters shift
                ' back by one, so the next cumulative position still lines up.
                SourceStr = Mid(SourceStr, fLen)
                fLen = fLen - 1
                prevPos = prevPos - 1
            Else
                SourceStr = Mid(SourceStr, fLen + 1)
            End If

            WrapInfo = Mid(WrapInfo, intPos + 1)
            intPos = InStr(WrapInfo, ",")
        Loop

        ' One more than the element count is added because the last cut produces two pieces: the
        ' segment before the final position and the remainder after it.
        ElementCount = ElementCount + 2
        ReDim Preserve aryDest(ElementCount)

        fLen = Math.Abs(Val(WrapInfo)) - prevPos
        aryDest(ElementCount - 2) = Left(SourceStr & "", fLen - 1)

        If Left(WrapInfo, 1) = "-" Then
            aryDest(ElementCount - 2) = aryDest(ElementCount - 2) & "-"
            aryDest(ElementCount - 1) = Mid(SourceStr, fLen)
        Else
            aryDest(ElementCount - 1) = Mid(SourceStr, fLen + 1)
        End If
    End Sub

    ''' <summary>
    ''' Reads five pRef symbols as a base-18 number with the first character least significant, or
    ''' the last character when rl is True, and returns it as six zero-padded digits. With rl True
    ''' this inverts Pack: symbols for digits 0,0,0,1,1 give 1×18 + 1 = "000019". A symbol not found
    ''' in pRef counts as 0.
    ''' </summary>
    Private Function UnPack(ByRef pd As String, Optional ByRef rl As Boolean = False) As String
        Dim totD As Long = 0

        Dim fnd As Integer
        Dim dgt As Integer
        Dim intPos As Integer

        For intPos = 1 To 5
            fnd = 0
            dgt = 0
            ' Scans indices 0–18 and stops at the first non-zero match. A symbol equal to pRef(0)
            ' leaves fnd at 0 after a full scan, which is the correct digit.
            Do While fnd = 0 And dgt < 19
                If rl Then
                    If pRef(dgt) = Mid(pd, (6 - intPos), 1) Then
                        fnd = dgt
                    End If
                Else
                    If pRef(dgt) = Mid(pd, intPos, 1) Then
                        fnd = dgt
                    End If
                End If
                dgt = dgt + 1
            Loop
            totD = totD + (fnd * 18 ^ (intPos - 1))
        Next

        UnPack = Format(totD, "000000")

    End Function

    ''' <summary>
    ''' Persists the full key, key and pin held in this object, then writes LD to settings as the
    ''' license date.
    ''' </summary>
    Public Sub WriteLicenseFile()

        FileLic.WriteLicenseDetails(FullLicenseNumber, LicenseNumber, "", "", "", "", "", PinNo)
        RegLicDate = LD

    End Sub

    ''' <summary>
    ''' Stores a new full key made of the dash-free license number, the next test date, and the
    ''' company name split into groups of seven. For example, "ABCDEFGHIJ" becomes "ABCDEFG-HIJ".
    ''' Only the license date from the preceding read is used, and it is written back unchanged.
    ''' </summary>
    Private Sub UpdateLicFile(ByRef New_LicNo As String, ByRef NextTestDate As String, ByRef CompName As String)

        Dim InstDate As String = ""
        Dim LicenceDate As String = ""
        Dim LicNo As String = ""
        Dim fLicNo As String = ""

        GetLicenceInfoRegForUpdate(LicenceDate, InstDate, LicNo)
        fLicNo = Replace(New_LicNo, "-", "") & "-" & NextTestDate & "-" & Insert(CompName, 7, "-")

        FileLic.WriteLicenseDetails(fLicNo, Replace(New_LicNo, "-", ""), "", "", "", "", "", "")
        RegLicDate = LicenceDate

    End Sub

    Public Sub WriteSerialNoToINI()
        FileLic.License("serialNo") = SerialNumber
    End Sub

    Public Sub GetSerialNo()
        Dim tmp As String = FileLic.License("serialNo")
        SerialNumber = ""
        SerialNumber = Trim(tmp)
    End Sub

    ''' <summary>
    ''' Asks before overwriting FN. It then writes the serial alone to tmp.ser under AppPath, which
    ''' LoadLicenceFileV2 later reads as the reference serial, and writes six lines to FN. The first
    ''' two lines, serial and license, are the only ones LoadLicenceFileV2 reads back.
    ''' </summary>
    Public Sub WriteSerialFileV2(ByRef FN As String, ByRef serNum As String, ByRef UN As String, ByRef Pin As String,
                               ByRef PR As String, ByRef PV As String, ByRef CN As String)
        Dim NewWrite As Boolean = True
        If Not Dir(FN) = "" Then
            NewWrite = MsgBox("File already exists.  Do you want to overwrite the existing file?",
                              MsgBoxStyle.Question + MsgBoxStyle.Critical +
                              MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "  File Exists") = MsgBoxResult.Yes
        End If

        If NewWrite Then

            Dim PthNm As String = AppPath
            If Right(PthNm, 1) <> "\" Then PthNm = PthNm & "\"

            Dim fil As StreamWriter

            fil = My.Computer.FileSystem.OpenTextFileWriter(PthNm + "tmp.ser", False)
            fil.WriteLine(serNum)
            fil.Close()

            If Right(PthNm, 1) <> "\" Then PthNm = PthNm & "\"

            fil = My.Computer.FileSystem.OpenTextFileWriter(FN, False)
            fil.WriteLine(serNum)
            fil.WriteLine(UN)
            fil.WriteLine(Pin)
            fil.WriteLine(PR)
            fil.WriteLine(PV)
            fil.WriteLine(CN)
            fil.Close()

        End If
    End Sub

    ''' <summary>
    ''' Reads a license file written in the WriteSerialFileV2 layout. The file's serial must match
    ''' the reference serial from tmp.ser, or the dialog's serial box when tmp.ser is absent, or the
    ''' dialog's serial directly. The dates decoded from that serial must also carry today's install
    ''' date. idt and sDt are set only when a serial matches.
    ''' </summary>
    Public Function LoadLicenceFileV2(ByRef licFrm As license, ByRef FN As String, ByRef serNum As String, ByRef LicNum As String,
                                      ByRef usrNum As String, ByRef idt As String, ByRef sDt As String) As Boolean

        Dim fSerNum As String = ""
        Dim ivFound As Boolean = False
        Dim PthNm As String
        Dim fil As StreamReader
        fil = My.Computer.FileSystem.OpenTextFileReader(FN)
        If Not fil.EndOfStream Then
            serNum = fil.ReadLine()
        End If
        If Not fil.EndOfStream Then
            LicNum = fil.ReadLine()
        End If

        fil.Close()
        usrNum = ""
        If IsUserNoReq Then
            ' When user numbers are required, a license line such as "LIC/7" is split into license
            ' "LIC" and user "7". Any further "/" parts are ignored.
            If InStr(1, LicNum, "/") > 0 Then
                Dim strA() As String
                strA = Split(LicNum, "/")
                LicNum = strA(0)
                usrNum = strA(1)
            End If
        End If

        PthNm = AppPath
        If Right(PthNm, 1) <> "\" Then PthNm = PthNm & "\"

        If Dir(PthNm & "tmp.ser") = "" Then
            fSerNum = licFrm.serNo.Text
        Else
            fil = My.Computer.FileSystem.OpenTextFileReader(PthNm & "tmp.ser")
            If Not fil.EndOfStream Then
                fSerNum = fil.ReadLine()
            End If
            fil.Close()
        End If

        If serNum <> "" Then
            If ((fSerNum = serNum)) Or (serNum = licFrm.serNo.Text) Then
                GetDates(serNum, idt, sDt)
                If idt = GetInstallDate() Then
                    ivFound = True
                End If
            End If
        End If

        Return ivFound

    End Function

    Public Sub GetDatesFromSerial(ByRef SN As String, ByRef idt As String, ByRef sDt As String)
        GetDates(SN, idt, sDt)
    End Sub

    ''' <summary>
    ''' De-interleaves the dash-free serial as serNoInteg does. The third and fourth streams unpack,
    ''' in reading order, into the install date and test date as ddyyMM strings. pRef must already
    ''' be filled.
    ''' </summary>
    Private Sub GetDates(ByRef SN As String, ByRef idt As String, ByRef sDt As String)

        Dim serNoSplit As String
        Dim i As Integer
        Dim strU As String = ""
        Dim ser1 As String = ""
        Dim dat1 As String = ""
        Dim tmp As String = ""

        serNoSplit = Join(Split(SN, "-"), "")
        For i = 1 To 20 Step 4
            strU = strU & Mid(serNoSplit, i, 1)
            ser1 = ser1 & Mid(serNoSplit, i + 1, 1)
            dat1 = dat1 & Mid(serNoSplit, i + 2, 1)
            tmp = tmp & Mid(serNoSplit, i + 3, 1)
        Next

        idt = UnPack(dat1)
        sDt = UnPack(tmp)

    End Sub

    Friend Function GetInstallDate() As String
        Dim tmpDate As String = Format(GetInstallDateAsDate(), "ddyyMM")
        Return tmpDate
    End Function

    ''' <summary>
    ''' Writes Val(pd) as five pRef symbols, most significant base-18 digit first. The value must
    ''' lie between 0 and 18^5 − 1. For example, "000019" becomes pRef(0) three times followed by
    ''' pRef(1) twice.
    ''' </summary>
    Public Function Pack(ByRef pd As String) As String
        Dim intPos As Integer
        Dim packed As String = ""
        Dim fnd As Integer
        Dim totD As Long = Val(pd)
        For intPos = 4 To 1 Step -1
            fnd = Int(totD / (18 ^ intPos))
            Dim td As Long = totD - (fnd * 18 ^ intPos)
            packed = packed + pRef(fnd)
            totD = td
        Next
        packed = packed + pRef(totD)
        Return packed
    End Function

    ''' <summary>
    ''' Returns the stored key regrouped into five-character blocks, for example 25 characters as
    ''' five dash-separated groups, and sets the PinNo property as a side effect. A missing key
    ''' returns "".
    ''' </summary>
    Public Function ReadLicenceFile() As String

        Dim LicenceNumber As String = ""
        ReadLicenceFile = ""

        LicenceNumber = Trim(FileLic.License("LicenseKey"))
        LicenceNumber = Replace(LicenceNumber, "-", "")
        LicenceNumber = Insert(LicenceNumber, 5, "-")
        PinNo = Trim(FileLic.License("PinNo"))

        If PinNo = "" And Not LicenceNumber = "" Then
            ' Uses the same characters 11–15 fallback as GetLicenceInfoReg.
            PinNo = Mid(Replace(LicenceNumber, "-", ""), 11, 5)
        End If

        ReadLicenceFile = LicenceNumber

    End Function

    Public Sub KillLicenceFile()

        FileLic.ClearLicenseDetails()
        RegLicDate = ""

    End Sub

    ''' <summary>
    ''' Joins consecutive L-character chunks of s with p. The last chunk may be shorter, and an
    ''' empty s gives "".
    ''' </summary>
    Private Function Insert(ByRef s As String, ByRef L As Long, ByRef p As String) As String
        Dim s2 As String = ""
        Dim x As Long
        Dim LenS As Long = Len(s)
        For x = 1 To LenS Step L
            If Not s2 = "" Then s2 = s2 & p
            s2 = s2 & Mid$(s, x, L)
        Next x
        Insert = s2
    End Function

    Public Function ReadSerialNo() As String
        Return Trim(FileLic.License("serialNo"))
    End Function

    Public Function ReadFullLicKey() As String
        Return Trim(FileLic.License("FullLicenseKey"))
    End Function

    ''' <summary>
    ''' Builds a 30-symbol revoke code in dash-separated groups of six. pdSer is today as yyMMdd
    ''' plus the pin's last five digits, for example 240315 + 12345 = "0252660". Each of the first
    ''' 20 serial characters is shifted through pRef by the pdSer digit at its position (cycling
    ''' every seven) and wrapped modulo 20, then Pack of the pin and of pdSer are appended and the
    ''' result is scrambled by Mix.
    ''' </summary>
    Public Function GenerateRevokeCode(ByRef SN As String, ByRef PN As String) As String
        Dim CalcCode As String = ""
        Dim Code As String = ""
        Dim byte1 As String
        Dim sdate As Date
        Dim SerOut As Long
        Dim iSer As Long
        Dim sSer As Long
        Dim pdSer As String

        sdate = Now.Date

        sSer = Format(sdate, "yyMMdd")
        iSer = CLng(Right(PN, 5))
        pdSer = Format(sSer + iSer, "0000000")
        byte1 = Left$(Replace(SN, "-", ""), 20)
        setMask()

        For SerOut = 0 To 19
            CalcCode = CalcCode + pRef(SerOut)
        Next

        For SerOut = 1 To 20
            Dim Digit As Long
            ' A serial character found at pRef index 3 with a pdSer digit of 8 becomes pRef(11). A
            ' sum of 20 or more wraps back to the start.
            Digit = InStr(1, CalcCode, Mid$(byte1, SerOut, 1)) - 1
            Digit = Digit + Val(Mid$(pdSer, (SerOut - 1) Mod 7 + 1, 1))

            Digit = Digit Mod 20
            Code = Code + pRef(Digit)
        Next

        Code = Code & Pack(Right(PN, 5)) & Pack(pdSer)
        Code = Mix(Code)

        GenerateRevokeCode = Insert(Code, 6, "-")

    End Function

    ''' <summary>
    ''' Interleaves characters from both ends toward the middle: "ABCDEF" becomes "AFBECD", and an
    ''' odd-length "ABCDE" becomes "AEBDC".
    ''' </summary>
    Private Function Mix(ByRef R As String) As String
        Dim Code As String = ""
        Dim i As Long
        Dim L As Long
        L = Len(R)
        If L Mod 2 = 0 Then
            For i = 1 To L / 2
                Code = Code & Mid$(R, i, 1) & Mid$(R, L - i + 1, 1)
            Next i
        Else
            For i = 1 To (L - 1) / 2
                Code = Code & Mid$(R, i, 1) & Mid$(R, L - i + 1, 1)
            Next i
            Code = Code & Mid$(R, (L + 1) / 2, 1)
        End If
        Mix = Code
    End Function

    ''' <summary>
    ''' Resets pRef, builds the revoke code, and hands it with the serial, pin, license and revoke
    ''' server address to the online revoke call.
    ''' </summary>
    Public Function OnlineRevoke(ByRef SN As String, ByRef PN As String) As Boolean

        setMask()

        Dim genCode As String = GenerateRevokeCode(SN, PN)
        Dim revWebAddress As String = RevWebAdd
        Return WebLice.Online_Revoke(MsgTxtBox, SN, PN, LicenseNumber, AppRef, genCode, revWebAddress, Version, UserSettingsFile)

    End Function

    ''' <summary>
    ''' Copies the bundled data file BData from AppPath to Data. If Data already exists, it asks
    ''' first and overwrites only on Yes. Nothing happens unless both names are set.
    ''' </summary>
    Public Sub CheckForDatabase()

        If Not Data = "" And Not BData = "" Then
            Dim Spath As String = AppPath
            If Not Right(Spath, 1) = "\" Then
                Spath = Spath & "\"
            End If
            If Not Dir(Data) = "" Then
                Const msgP1 As String = "There is a data source from a previous installation on this machine."
                Const msgP2 As String = "Do you want to replace this data?" & vbCrLf & "Warning : The data will be unretrievable after overwriting"
                Const msg As String = msgP1 & "  " & msgP2
                If MsgBox(msg, MsgBoxStyle.YesNo + MsgBoxStyle.Question, "   Overwrite existing file?") = MsgBoxResult.Yes Then
                    My.Computer.FileSystem.CopyFile(Spath & BData, Data, True)
                End If
            Else
                My.Computer.FileSystem.CopyFile(Spath & BData, Data, True)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Trial start date from settings in yyyyMMdd form. The first read writes today, so the first
    ''' call to WithInRange or CheckLicenceFile starts the trial.
    ''' </summary>
    Private ReadOnly Property FirstRunDate As Date
        Get
            Dim strK As String = IIf(IsAddIn, "AddIn.", "") & AppRef

            Dim stp As String = FileLic.Setting("", IsAddIn)
            If Not stp = "" Then
                Dim FstDt As Date
                FstDt = DateSerial(Val(Mid(stp, 1, 4)), Val(Mid(stp, 5, 2)), Val(Mid(stp, 7, 2)))
                Return FstDt
            Else
                FileLic.Setting("", IsAddIn) = Format(Now.Date, "yyyyMMdd")
                Return Now.Date
            End If
        End Get
    End Property

    ''' <summary>
    ''' Settings entry "LD" holds the license date in ddyyMM form.
    ''' </summary>
    Private Property RegLicDate As String
        Get
            Return FileLic.Setting("LD", IsAddIn)
        End Get
        Set(value As String)
            FileLic.Setting("LD", IsAddIn) = value
        End Set
    End Property

    ''' <summary>
    ''' nm names the settings folder that IsDatabase checks. The parameterless constructor below is
    ''' the one COM clients use.
    ''' </summary>
    Public Sub New(ByVal IsAPI As Boolean,
                   ByVal nm As String)
        MyBase.New()
        InitFileLic(IsAPI, nm)
    End Sub

    Public Sub New(ByVal IsAPI As Boolean)
        MyBase.New()
        InitFileLic(IsAPI, "")
    End Sub

    Public Sub New()
        MyBase.New()
        InitFileLic(False, "")
    End Sub

    ''' <summary>
    ''' Creates the database or file store according to the IsDB setting, then opens its connection.
    ''' Any failure is shown in a message box and swallowed, which leaves FileLic unset and makes
    ''' later member calls throw.
    ''' </summary>
    Protected Sub InitFileLic(ByVal IsAPI As Boolean,
                              ByVal nm As String)

        Try
            If IsDatabase(nm) Then
                FileLic = New DatabaseLicense()
            Else
                FileLic = New FileLicense()
            End If

            FileLic.OpenCon()
            FileLic.IsAPI = IsAPI
            IsUserNoReq = False

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Silent form of the file check. It shows no dialogs and runs no online test, and accepts
    ''' either a valid license or the trial window. The error label is also reached on normal
    ''' completion, where Err.Number is 0 and no message is shown.
    ''' </summary>
    Public Function IsLicensed() As Boolean

        Dim str As String = ""
        Dim str1 As String = ""
        Dim DaysLeft As Long

        IsLicensed = False
        ProgramLicensed = False

        On Error GoTo errHandle

        setMask()
        GetSerialNo()
        GetLicenceInfoReg(InstDate, str, LicenseNumber, str1, PinNo, m_UserNo)

        If Not str = "" Then

            Dim testDateStr As String

            If LD = "" Then
                testDateStr = Format(CDate(str), "ddyyMM")
            Else
                testDateStr = LD
            End If

            If CheckLicenseInfo(InstDate, testDateStr, LicenseNumber) Then
                If IsUserNoReq Then FileLic.License("usrNo") = UserNo
                IsLicensed = True

            Else
                ' An invalid license still counts as licensed while the trial window is open.
                If WithInRange(DaysLeft) Then IsLicensed = True
            End If

        Else
            If WithInRange(DaysLeft) Then IsLicensed = True
        End If

errHandle:
        If Err.Number > 0 Then MsgBox("-" & Err.Number & "-" + vbCr & "-" & Err.Description & "-" & vbCr _
            & "-" & Err.Source & "-")

    End Function

    ''' <summary>
    ''' Same seven-day window as CheckLicenceFile. DL is set only while the window is open.
    ''' </summary>
    Public Function WithInRange(ByRef DL As Long) As Boolean
        Dim firstDay As Date = DateAdd("d", 7, FirstRunDate)
        If firstDay >= Date.Now.Date Then
            DL = Math.Abs(DateDiff("d", firstDay, Date.Now.Date))
            WithInRange = True
        Else
            WithInRange = False
        End If
    End Function

    ''' <summary>
    ''' Clears the stored license and license date, then shows the license dialog so that a new one
    ''' can be entered.
    ''' </summary>
    Public Sub ResetLicence()

        KillLicenceFile()
        Dim frm As license = New license
        frm.tmp = Me
        frm.ShowDialog()

    End Sub

    ''' <summary>
    ''' Runs the online test only when the next test date is today or earlier. Unlike
    ''' CheckLicenceFile, there is no two-month upper bound.
    ''' </summary>
    Public Function PerformCheckTest() As Boolean

        Dim str As String = ""
        Dim nxRnDt As Date

        setMask()
        GetSerialNo()
        GetLicenceInfoReg(InstDate, str, LicenseNumber, FullLicenseNumber, PinNo, m_UserNo)

        nxRnDt = ExtractNTD(LicenseNumber, FullLicenseNumber, SerialNumber)

        If nxRnDt <= Now.Date Then
            PerformCheckTest = CheckTest(False)
        Else
            PerformCheckTest = True
        End If

    End Function

    ''' <summary>
    ''' Callback for PerformCheckTestForAll. It works on the passed values, not on this object's
    ''' state. The serial becomes four five-character groups plus the packed company name after
    ''' character 20. The full key is rebuilt as license, middle part and company name. For example,
    ''' a dash-free full key of 25 characters, then "xxxxx", then "COMPANY" yields middle "xxxxx".
    ''' Pin is overwritten with the PinNo property.
    ''' </summary>
    Protected Function InternalCheckTestNoFeedBack(ByRef Pin As String,
                   ByRef serNo As String,
                   ByRef LicNo As String,
                   ByRef FullLicNo As String,
                   ByRef ExpDate As String) As Boolean

        Dim Nserial As String = "" '- Serial Number
        Dim Nlicense As String = "" '- License Number
        Dim Nfull As String = "" '- Full Length Of License Number
        Dim err_Msg As String = ""
        Dim errNo As Long = 0
        Dim FullLic As String = ""
        Dim PNm As String = ""
        Dim fmtSerNo As String
        Dim fmtLicNo As String

        InternalCheckTestNoFeedBack = False
        Nserial = Replace(serNo, "-", "")
        Nlicense = Replace(LicNo, "-", "")
        Nfull = Replace(FullLicNo, "-", "")

        PNm = Mid(Nserial, 21)

        fmtSerNo = Mid(Nserial, 1, 5) & "-" & Mid(Nserial, 6, 5) & "-" & Mid(Nserial, 11, 5) & "-" & Mid(Nserial, 16, 5) & "-" & PNm
        Pin = PinNo
        fmtLicNo = Mid(Nlicense, 1, 5) & "-" & Mid(Nlicense, 6, 5) & "-" & Mid(Nlicense, 11, 5) & "-" & Mid(Nlicense, 16, 5) & "-" & Mid(Nlicense, 21, 5)
        Dim ExpFullLic As String = Mid(Nfull, 26)
        Dim FullExtra As String = Mid(ExpFullLic, 1, Len(ExpFullLic) - Len(PNm))
        FullLicNo = LicNo & "-" & FullExtra & "-" & PNm

        ' Lets pending UI messages run before the blocking web call.
        System.Windows.Forms.Application.DoEvents()

        Dim fullVer As String = FullVersion
        If fullVer = "" Then fullVer = Version
        ExpDate = ""

        If WebLice.fOnline_TestNoFeedBack(fmtSerNo, fmtLicNo, FullLicNo, AppRef, Pin,
                                          TestWebAdd, FullLic, err_Msg, errNo, GetPayLoad,
                                          fullVer, ExpDate, UserSettingsFile) Then
            ' Only the in-memory full key is updated. Nothing is persisted here.
            FullLicenseNumber = FullLic
            FullLicNo = FullLic
            InternalCheckTestNoFeedBack = True
        End If

    End Function

    ''' <summary>
    ''' Online test used by the frmProcess dialog. It derives the formatted serial, license, full
    ''' key and packed company name from this object's properties, returns them through the ByRef
    ''' parameters, and shows progress in the form's label.
    ''' </summary>
    Public Function InternalCheckTest(ByRef frm As frmProcess, ByRef Pin As String,
                                      ByRef serNo As String,
                                      ByRef LicNo As String,
                                      ByRef FullLicNo As String,
                                      ByRef ErrMsg As String,
                                      ByRef ErrNo As Long,
                                      ByRef PackedCompName As String) As Boolean

        Dim Nserial As String = "" '- Serial Number
        Dim Nlicense As String = "" '- License Number
        Dim Nfull As String = "" '- Full Length Of License Number
        Dim FullLic As String = ""

        InternalCheckTest = False
        Nserial = Replace(SerialNumber, "-", "")
        Nlicense = Replace(LicenseNumber, "-", "")
        Nfull = Replace(FullLicenseNumber, "-", "")

        PackedCompName = Mid(Nserial, 21)

        serNo = Mid(Nserial, 1, 5) & "-" & Mid(Nserial, 6, 5) & "-" & Mid(Nserial, 11, 5) & "-" & Mid(Nserial, 16, 5) & "-" & PackedCompName
        Pin = PinNo
        LicNo = Mid(Nlicense, 1, 5) & "-" & Mid(Nlicense, 6, 5) & "-" & Mid(Nlicense, 11, 5) & "-" & Mid(Nlicense, 16, 5) & "-" & Mid(Nlicense, 21, 5)
        Dim ExpFullLic As String = Mid(Nfull, 26)
        Dim FullExtra As String = Mid(ExpFullLic, 1, Len(ExpFullLic) - Len(PackedCompName))
        FullLicNo = LicNo & "-" & FullExtra & "-" & PackedCompName

        frm.Label12.Text = "Performing License Validation"
        Application.DoEvents()

        Dim fullVer As String = FullVersion
        If fullVer = "" Then fullVer = Version
        Dim ExpDate As String = ""

        If WebLice.fOnline_Test(frm.Label12, serNo, LicNo, FullLicNo, AppRef, Pin,
                                TestWebAdd, FullLic, ErrMsg, ErrNo, GetPayLoad,
                                fullVer, ExpDate, UserSettingsFile) Then
            ' After a successful test the payload is removed and the new full key is saved.
            DeletePayLoad()
            frm.Label12.Text = "Updating License"
            FullLicenseNumber = FullLic
            ' Reloads LD from settings so that WriteLicenseFile writes the same license date back
            ' rather than an older in-memory value.
            LD = RegLicDate
            WriteLicenseFile()
            frm.Visible = False
            InternalCheckTest = True
            If Not ExpDate = "" Then WriteExpDate(ExpDate)
        Else
            frm.Visible = False
        End If

    End Function

    ''' <summary>
    ''' Asks the server for the expiry date and returns it through ExpDate without storing it. frm
    ''' is late-bound, so any object with a Label12 and a Visible member works.
    ''' </summary>
    Public Function GetExpDate(ByRef frm As Object,
                                      ByRef ErrMsg As String,
                                      ByRef ErrNo As Long,
                                      ByRef ExpDate As String) As Boolean

        Dim Nserial As String = "" '- Serial Number
        Dim Nlicense As String = "" '- License Number
        Dim Nfull As String = "" '- Full Length Of License Number
        Dim FullLic As String = ""
        Dim PdCompName As String = ""

        GetExpDate = False
        Nserial = Replace(SerialNumber, "-", "")
        Nlicense = Replace(LicenseNumber, "-", "")
        Nfull = Replace(FullLicenseNumber, "-", "")

        Dim Pin As String
        Dim LicNo As String
        Dim FullLicNo As String
        Dim serNo As String

        PdCompName = Mid(Nserial, 21)

        serNo = Mid(Nserial, 1, 5) & "-" & Mid(Nserial, 6, 5) & "-" & Mid(Nserial, 11, 5) & "-" & Mid(Nserial, 16, 5) & "-" & PdCompName
        Pin = PinNo
        LicNo = Mid(Nlicense, 1, 5) & "-" & Mid(Nlicense, 6, 5) & "-" & Mid(Nlicense, 11, 5) & "-" & Mid(Nlicense, 16, 5) & "-" & Mid(Nlicense, 21, 5)
        Dim ExpFullLic As String = Mid(Nfull, 26)
        Dim FullExtra As String = Mid(ExpFullLic, 1, Len(ExpFullLic) - Len(PdCompName))
        FullLicNo = LicNo & "-" & FullExtra & "-" & PdCompName


        frm.Label12.text = "Performing License Validation"
        Application.DoEvents()

        Dim fullVer As String = FullVersion
        If fullVer = "" Then fullVer = Version

        If WebLice.Online_ExpDate(frm.Label12, serNo, LicNo, FullLicNo, AppRef, Pin,
                                  TestWebAdd, FullLic, ErrMsg, ErrNo, fullVer, ExpDate, UserSettingsFile) Then
            frm.Visible = False
            GetExpDate = True
        Else
            frm.Visible = False
        End If

    End Function

    Private Sub DeletePayLoad()
        If Not PayloadFilePath = "" Then

            If Not Dir(PayloadFilePath) = "" Then
                Kill(PayloadFilePath)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns the payload file's text, or "" when no path is set or the file is absent.
    ''' </summary>
    Private Function GetPayLoad() As String

        If PayloadFilePath = "" Then
            GetPayLoad = ""
        Else
            If Dir(PayloadFilePath) = "" Then
                GetPayLoad = ""
            Else
                GetPayLoad = ReadFile(PayloadFilePath)
            End If
        End If

    End Function

    Private Function ReadFile(ByRef Pth As String) As String
        Dim fileReader As String = ""
        If My.Computer.FileSystem.FileExists(Pth) Then
            fileReader = My.Computer.FileSystem.ReadAllText(Pth)
        End If
        Return fileReader
    End Function

    ''' <summary>
    ''' Holds the full key in memory as given, then stores it in the normalised form that
    ''' UpdateLicFile builds, with dashes removed and the company name regrouped.
    ''' </summary>
    Public Sub SetupLic(ByRef LN As String, ByRef TD As String, ByRef PCN As String)
        FullLicenseNumber = LN & "-" & TD & "-" & PCN
        UpdateLicFile(LN, TD, PCN)
    End Sub

    ''' <summary>
    ''' Runs the frmProcess check against this object. DL sets the form's DeleteLicFile. On failure
    ''' it records FailedCheckTests and reports the form's ResetLic through delLic, which is cleared
    ''' to False first.
    ''' </summary>
    Private Function CheckTest(ByVal DL As Boolean,
                               Optional ByRef delLic As Boolean = False) As Boolean
        delLic = False
        Dim tmp As Boolean
        Dim frm As frmProcess = New frmProcess
        frm.DeleteLicFile = DL
        tmp = frm.CheckTest(Me)
        If Not tmp Then
            m_FailedCheckTests = True
            delLic = frm.ResetLic
        End If
        frm = Nothing
        Return tmp

    End Function

    ''' <summary>
    ''' Reads the test server address from the URL settings XML. When it is blank, it keeps
    ''' everything up to and including the last "/" of the license server address, appends
    ''' "lictest.aspx", and saves that back into the file. Reading the property can therefore write
    ''' to disk.
    ''' </summary>
    Public ReadOnly Property TestWebAdd As String
        Get
            Dim xd As New XmlDocument
            xd.Load(FileLic.URL_SettingsFile(AppRef))
            Dim tmp As String = ReadNode(xd, FileLic.RtName & "/Servers/LicTest")
            If Trim(tmp) = "" Then
                Dim lpth As String = ReadNode(xd, FileLic.RtName & "/Servers/License")
                Dim fnd As Long = InStrRev(lpth, "/")
                tmp = Left(lpth, fnd) & "lictest.aspx"
                GetNode(xd, FileLic.RtName & "/Servers/LicTest").InnerText = tmp
                xd.Save(FileLic.URL_SettingsFile(AppRef))
            End If
            Return tmp
        End Get
    End Property

    Public ReadOnly Property LicWebAdd As String
        Get
            Dim xd As New XmlDocument
            xd.Load(FileLic.URL_SettingsFile(AppRef))
            Return ReadNode(xd, FileLic.RtName & "/Servers/License")
        End Get
    End Property

    Public ReadOnly Property RevWebAdd As String
        Get
            Dim xd As New XmlDocument
            xd.Load(FileLic.URL_SettingsFile(AppRef))
            Return ReadNode(xd, FileLic.RtName & "/Servers/Revoke")
        End Get
    End Property

    Private Sub GetLicenceInfoRegForUpdate(ByRef LicenceDate As String,
                                           ByRef LicNo As String, ByRef fLicNo As String)

        LicNo = Trim(FileLic.License("LicenseKey"))
        fLicNo = Trim(FileLic.License("FullLicenseKey"))
        LicenceDate = RegLicDate

    End Sub

    ''' <summary>
    ''' Presence of the install log file in AppPath marks a file-based install date.
    ''' </summary>
    Private Function IsFileBasedInstallDate() As Boolean
        If Dir(AppPath & "ST6UNST.LOG") = "" Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Renaming the log makes GetInstallDateAsDate fall through to the registry value from then on.
    ''' </summary>
    Private Sub RemoveFileBasedInstallDate()
        Dim fName As String = AppPath & "ST6UNST.LOG"
        My.Computer.FileSystem.RenameFile(fName, "ST6UNST.OLD")
    End Sub

    ''' <summary>
    ''' The install date is the log file's creation day when that file exists, otherwise the
    ''' registry value.
    ''' </summary>
    Private Function GetInstallDateAsDate() As Date
        Dim fName As String = AppPath & "ST6UNST.LOG"
        If (Dir(fName) = "") Then
            Return GetInstallDateFromRegistry()
        Else
            Return My.Computer.FileSystem.GetFileInfo(fName).CreationTime.Date
        End If
    End Function

    ''' <summary>
    ''' The first read with no stored value records today in yyyyMMdd form, so the install date is
    ''' fixed at first use.
    ''' </summary>
    Private Function GetInstallDateFromRegistry() As Date
        Dim tmpStr As String = RegInstallDate
        If tmpStr = "" Then
            tmpStr = Format(Now.Date, "yyyyMMdd")
            RegInstallDate = tmpStr
        End If
        Dim FstDt As Date
        FstDt = DateSerial(Val(Mid(tmpStr, 1, 4)), Val(Mid(tmpStr, 5, 2)), Val(Mid(tmpStr, 7, 2)))
        Return FstDt
    End Function

    Private Property RegInstallDate As String
        Get
            Dim tmpStr As String = FileLic.Setting("ID", IsAddIn)
            Return tmpStr
        End Get
        Set(value As String)
            FileLic.Setting("ID", IsAddIn) = value
        End Set
    End Property

    ''' <summary>
    ''' Reloads the license state, fetches the expiry date online through frmProcess, and stores it.
    ''' A value that is not a date is stored as "".
    ''' </summary>
    Public Sub RefreshExpiryDate()
        Dim newExpDateWk As String = ""

        GetSerialNo()
        GetLicenceInfoReg(InstDate, newExpDateWk, LicenseNumber, FullLicenseNumber, PinNo, m_UserNo)
        Dim tmp As frmProcess = New frmProcess
        tmp.GetExpDate(Me)
        newExpDateWk = tmp.ExpDate
        WriteExpDate(newExpDateWk)
    End Sub

    ''' <summary>
    ''' A stored expiry counts only in yyyy-MM-dd form with year 2000–9999, month 01–12 and day
    ''' 01–31, and only if IsDate accepts it. "2024-02-30" passes the patterns but fails IsDate.
    ''' Either that test or the HasGotExpDate flag avoids the online fetch.
    ''' </summary>
    Private Sub GetExpiryDate()
        Dim GotExpDate As Boolean = False
        Dim ExpiryDate As String = Trim(FileLic.License("CurrExpDate"))

        GotExpDate = StoB(FileLic.License("HasGotExpDate"))
        If ExpiryDate Like "[2-9][0-9][0-9][0-9]-0[1-9]-0[1-9]" Or
                ExpiryDate Like "[2-9][0-9][0-9][0-9]-1[0-2]-0[1-9]" Or
                ExpiryDate Like "[2-9][0-9][0-9][0-9]-0[1-9]-[1-2][0-9]" Or
                ExpiryDate Like "[2-9][0-9][0-9][0-9]-1[0-2]-[1-2][0-9]" Or
                ExpiryDate Like "[2-9][0-9][0-9][0-9]-0[1-9]-3[01]" Or
                ExpiryDate Like "[2-9][0-9][0-9][0-9]-1[0-2]-3[01]" Then
            If IsDate(ExpiryDate) Then
                GotExpDate = True
            End If
        End If

        If Not GotExpDate Then
            Dim tmp As frmProcess = New frmProcess
            tmp.GetExpDate(Me)
            ExpiryDate = tmp.ExpDate
            WriteExpDate(ExpiryDate)
        End If

    End Sub

    ''' <summary>
    ''' Stored as "1" or "". StoB reads it back.
    ''' </summary>
    Private Property HasCopied As Boolean
        Get
            Return StoB(FileLic.License("HasCopied"))
        End Get
        Set(value As Boolean)
            FileLic.License("HasCopied") = IIf(value, "1", "")
        End Set
    End Property

    ''' <summary>
    ''' Runs once per install until HasCopied is set. Right after a license is entered it only sets
    ''' the flag. Otherwise it packs a new next test date from characters 11–15 of the license and
    ''' today, rebuilds the full key, and saves it.
    ''' </summary>
    Private Sub SetNextTestDate(ByVal WasLic As Boolean)

        If Not HasCopied Then
            If WasLic Then
                HasCopied = True
                Exit Sub
            End If

            Dim Nserial As String = "" '- Serial Number
            Dim Nlicense As String = "" '- License Number
            Dim Nfull As String = "" '- Full Length Of License Number
            Dim PdCompName As String = ""

            Nserial = Replace(SerialNumber, "-", "")
            Nlicense = Replace(LicenseNumber, "-", "")
            Nfull = Replace(FullLicenseNumber, "-", "")

            PdCompName = Mid(Nserial, 21)

            Dim serNo As String
            serNo = Mid(Nserial, 1, 5) & "-" & Mid(Nserial, 6, 5) & "-" & Mid(Nserial, 11, 5) & "-" & Mid(Nserial, 16, 5) & "-" & PdCompName

            Dim InstallDt As String = Mid(Nlicense, 11, 5)
            Dim LicNo As String = Mid(Nlicense, 1, 5) & "-" & Mid(Nlicense, 6, 5) & "-" & Mid(Nlicense, 11, 5) & "-" & Mid(Nlicense, 16, 5) & "-" & Mid(Nlicense, 21, 5)
            Dim ExpFullLic As String = Mid(Nfull, 26)

            Dim tmpStr As String

            tmpStr = mNextTestDate.PackDate(InstallDt, Format(Now.Date, "yyyy-MM-dd"))

            FullLicenseNumber = LicNo & "-" & tmpStr & "-" & PdCompName

            WriteLicenseFile()
            HasCopied = True

        End If

    End Sub

    ''' <summary>
    ''' True when the first non-blank character is 1, T or Y in either case, so "true", "Yes" and
    ''' "1" are True and "" is False.
    ''' </summary>
    Private Function StoB(ByRef s As String) As Boolean
        Dim tmp As String
        tmp = UCase(Left(Trim(s), 1))
        If tmp = "1" Or tmp = "T" Or tmp = "Y" Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Normalises any parseable date to yyyy-MM-dd before storing it with the pin. An unparseable
    ''' value is stored as "".
    ''' </summary>
    Public Sub WriteExpDate(ByRef dt As String)
        Dim tmp As String = ""
        If IsDate(dt) Then
            tmp = Format(CDate(dt), "yyyy-MM-dd")
        End If
        FileLic.WriteLicenseDetails("", "", "", "", tmp, "1", "", PinNo)
    End Sub

    ''' <summary>
    ''' Captures the current install date, retires the log file if one exists, records today in the
    ''' registry, and refreshes InstDate. The returned summary shows the old and new dates in
    ''' yyyy-MM-dd form.
    ''' </summary>
    Public Function ReSetInstallDate() As String
        Dim d1 As Date = GetInstallDateAsDate()
        If IsFileBasedInstallDate() Then
            RemoveFileBasedInstallDate()
        End If
        RegInstallDate = Format(Now.Date, "yyyyMMdd")
        Dim d2 As Date = GetInstallDateAsDate()
        InstDate = Format(d2, "ddyyMM")
        Return " Old Install: " & Format(d1, "yyyy-MM-dd") & ", New: " & Format(d2, "yyyy-MM-dd")
    End Function

    ''' <summary>
    ''' Errors while closing are ignored so that Dispose always completes.
    ''' </summary>
    Protected Sub closeCon()
        Try
            If Not FileLic Is Nothing Then
                FileLic.CloseCon()
            End If
        Catch ex As Exception
        End Try
    End Sub
    Public ReadOnly Property StoredLicenseKey As String
        Get
            Return Trim(FileLic.License("LicenseKey"))
        End Get
    End Property

    Public ReadOnly Property StoredSerNo As String
        Get
            Return Trim(FileLic.License("serialNo"))
        End Get
    End Property

    Public ReadOnly Property StoredUserNo As String
        Get
            Return Trim(FileLic.License("usrNo"))
        End Get
    End Property

    ''' <summary>
    ''' Reads the IsDB flag from usersettings.xml under CommonApplicationData. The folder comes from
    ''' the trimmed AppName.txt beside the executing assembly, or from Nm when Nm is given. A
    ''' missing settings file gives False. Any exception, including a missing AppName.txt, is shown
    ''' in a message box and also gives False.
    ''' </summary>
    Protected ReadOnly Property IsDatabase(ByVal Nm As String) As Boolean
        Get
            Dim Tmp As Boolean = False
            Try
                Dim Path1 As String = IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
                If Not Path1.EndsWith("\") Then
                    Path1 = Path1 + "\"
                End If
                Path1 = Path1 + "AppName.txt"

                Dim AppNm As String = My.Computer.FileSystem.ReadAllText(Path1)
                AppNm = Trim(AppNm)

                Dim dbPath As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
                If Not dbPath.EndsWith("\") Then dbPath = dbPath + "\"
                dbPath = dbPath + "Valvatec Software\"

                Dim settingsPath As String = dbPath + AppNm + "\settings\xml\usersettings.xml"

                If Not Nm = "" Then
                    settingsPath = dbPath + Nm + "\settings\xml\usersettings.xml"

                End If

                If My.Computer.FileSystem.FileExists(settingsPath) Then
                    Dim xd As New XmlDocument
                    xd.Load(settingsPath)
                    Dim ndD As XmlNode = xd.DocumentElement
                    If Not ndD Is Nothing Then
                        Dim RetStr As String = ""
                        RetStr = ReadNode(ndD, "Licensing/IsDB")
                        RetStr = Trim(RetStr)
                        Tmp = StoB(RetStr)
                    End If
                End If
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Return Tmp
        End Get
    End Property

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The connection is closed only for an explicit Dispose and only once. Later calls do
        ' nothing.
        If Not Me.disposedValue Then
            If disposing Then
                closeCon()
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Visual Basic adds code here that you do not observe if you edit
    ' this source code in the code editor.  Just leave it alone.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region
End Class
