' Wraps a local store of senders and VAT returns behind a flat API in which each public call
' reports failure through ByRef ErrCode and ErrDesc strings as well as a Boolean result.
' Initialise must run first: it checks the licence, upgrades the database, opens the shared
' DataCon connection and sets the three state flags that the sender and VAT methods test before
' doing any work. Those methods find an internal sender ID, either from an external reference or
' from the only stored sender, and look up a VAT registration ID. They then hand the work to a
' cVATSub instance and copy its records, or its last error, back to the caller. During a
' submission cVATSub raises SubmitStats, which SubmitStatsHdrsPN turns into XML and posts, and
' Dispose closes the connection.
Imports System.Reflection
Imports LandaVio

''' <summary>
''' The instance holds DataCon from a successful Initialise until Dispose closes it, so one instance
''' spans the whole session of calls rather than one call.
''' </summary>
Public Class cVELROLIXVatPro
    Implements IDisposable


#Region "Member Vars"

    ''' <summary>
    ''' The flags start False, so any sender or VAT call made before Initialise fails its first
    ''' check, the licence one, and reports NON_LICENSED rather than NOT_INIT.
    ''' </summary>
    Public Sub New()
        m_IsUseable = False
        m_IsLicencsed = False
        m_IsInit = False
        m_IsUseable = False
        m_IsLicencsed = False
        m_IsInit = False
        ' The version is read from this class's own assembly, so it follows the built library and
        ' not the host executable.
        Dim myAssemblyName As AssemblyName = GetType(cVELROLIXVatPro).Assembly.GetName
        ProductName = "VAT Pro"
        VersionNo = CStr(myAssemblyName.Version.Major) & "." & CStr(myAssemblyName.Version.Minor) & "." & CStr(myAssemblyName.Version.Build) & "." & CStr(myAssemblyName.Version.Revision)
    End Sub

#End Region

#Region "Routines"

#Region "Member Vars"

    ''' <summary>
    ''' Opened only by Initialise and shared by every later call; it stays Nothing if initialisation
    ''' never reached the open step.
    ''' </summary>
    Protected DataCon As LandaVio.DataConnection
    ''' <summary>
    ''' The sender and VAT methods test these three flags in the order licence, usable, initialised.
    ''' Initialise sets all three True together only when the connection opens.
    ''' </summary>
    Protected m_IsUseable As Boolean = False
    Protected m_IsLicencsed As Boolean = False
    Protected m_IsInit As Boolean = False
    Protected ProductName As String
    Protected VersionNo As String


    ''' <summary>
    ''' Each code is returned together with its matching DESC_ text, so callers can branch on the
    ''' code and show the description.
    ''' </summary>
    Protected Const CODE_PRINT As String = "PRT_ERR"
    Protected Const CODE_PRINT_NORET As String = "PRT_NORET"
    Protected Const DESC_PRINT_NORET As String = "No return found to be printed"
    Protected Const CODE_PRINT_NOKEY As String = "PRT_NOKEY"
    Protected Const DESC_PRINT_NOKEY As String = "No keys were passed over"
    Protected Const CODE_PRINT_INVALID As String = "PRT_INVALID_KEY"
    Protected Const DESC_PRINT_INVALID As String = "1 of the keys passed over was invalid"
    Protected Const CODE_NOTINIT As String = "NOT_INIT"
    Protected Const DESC_NOTINIT As String = "API has not been to Initialised"
    Protected Const CODE_UPG As String = "UPGRADE_DB"
    Protected Const DESC_UPG As String = "Failed to upgrade Database"
    Protected Const CODE_INIT As String = "INIT_FAILED"
    Protected Const DESC_INIT As String = "Failed to Initialise"
    Protected Const CODE_API As String = "API"
    Protected Const DESC_API As String = "There is an issue with the API"
    Protected Const CODE_LIC As String = "NON_LICENSED"
    Protected Const DESC_LIC As String = "There is an issue with the API"
    Protected Const CODE_CREATE As String = "CREATESENDER"
    Protected Const DESC_CREATE As String = "Failed to create sender"
    Protected Const CODE_AUTH As String = "AUTHORISATION_FAILED"
    Protected Const DESC_AUTH As String = "There was a problem authorising the sender.  Please try again!"
    Protected Const CODE_DUPSENDER As String = "DUPLICATE_SENDER"
    Protected Const DESC_DUPSENDER As String = "A sender record with that sender reference already exists"
    Protected Const CODE_NOSNDR As String = "NO_SENDER"
    Protected Const DESC_NOSNDR As String = "No Sender Specified"
    Protected Const CODE_NOMATSNDR As String = "NO_MATCHING_SENDER"
    Protected Const DESC_NOMATSNDR As String = "No Sender record exists with the supplied external sender reference"
    Protected Const CODE_LISTSNDR As String = "LIST_SENDERS"
    Protected Const DESC_LISTSNDR As String = "There was a problem listing the senders"
    Protected Const CODE_DELSNDR As String = "DELETE_SENDERS"
    Protected Const DESC_DELSNDR As String = "There was a problem delete the senders"

    Protected Const CODE_FINAL As String = "NOT_FINALISED"
    Protected Const DESC_FINAL As String = "Finalised parameter must be set to true"
    Protected Const CODE_NOPERIOD As String = "NO_PERIOD"
    Protected Const DESC_NOPERIOD As String = "Please specify either the period key or from and to dates"
    ''' <summary>
    ''' Shares the code string "NO_PERIOD" with CODE_NOPERIOD, so a caller can tell a missing period
    ''' argument from an absent obligation only by the description.
    ''' </summary>
    Protected Const CODE_NOPERIOD2 As String = "NO_PERIOD"
    Protected Const DESC_NOPERIOD2 As String = "There is no VAT obligation for that period"
    Protected Const CODE_CREATERET As String = "CREATERET"
    Protected Const DESC_CREATERET As String = "Failed to create vat return"
    Protected Const CODE_SUBRET As String = "SUB_RETURN"
    Protected Const DESC_SUBRET As String = "There was a problem submitting the return"
    Protected Const CODE_LISTOBLIG As String = "LIST_OBLIGATIONS"
    Protected Const DESC_LISTOBLIG As String = "There was a problem listing the obligations"
    Protected Const CODE_LISTLIAB As String = "LIST_LIABILITIES"
    Protected Const DESC_LISTLIAB As String = "There was a problem listing the liabilities"
    Protected Const CODE_LISTPAYT As String = "LIST_PAYMENTS"
    Protected Const DESC_LISTPAYT As String = "There was a problem listing the payments"
    Protected Const CODE_GETRET As String = "RETRIEVE_RETURNS"
    Protected Const DESC_GETRET As String = "There was a problem retrieving the returns"

    Protected Const CODE_NOVRN As String = "NO_VRN"
    Protected Const DESC_NOVRN As String = "Missing VAT registration number"
    Protected Const CODE_INVFDT As String = "INVALID_FROM_DATE"
    Protected Const DESC_INVFDT As String = "Invalid or missing from date"
    Protected Const CODE_INVTDT As String = "INVALID_TO_DATE"
    Protected Const DESC_INVTDT As String = "Invalid or missing to date"
    Protected Const CODE_NODT As String = "NO_DATES"
    ''' <summary>
    ''' Returned only by RetrieveObligations, where a Status of "O" is the one case that lets both
    ''' dates stay at their default.
    ''' </summary>
    Protected Const DESC_NODT As String = "The From and To dates are mandatory unless the status is 'O'."

#End Region

#Region "Set Sevice PT security protocol"

    ''' <summary>
    ''' ORs TLS 1.2 into the protocols already enabled instead of replacing them, so any others the
    ''' process allows stay on. Any exception is swallowed, so this step never makes setup fail.
    ''' </summary>
    Protected Sub SetSPEndP()
        Try
            Net.ServicePointManager.SecurityProtocol = Net.ServicePointManager.SecurityProtocol Or Net.SecurityProtocolType.Tls12
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region "Initialise"

    ''' <summary>
    ''' Every exit sets ErrCode and ErrDesc, both empty on success. Calling again after a success
    ''' returns True at once without repeating the licence or database steps, but the protocol
    ''' setting is still reapplied first.
    ''' </summary>
    Public Function Initialise(ByRef ErrCode As String, ByRef ErrDesc As String) As Boolean
        ErrCode = ""
        ErrDesc = ""
        ' Runs before the early return, so the protocol is in place for later network calls even
        ' when Initialise is called again.
        SetSPEndP()
        If m_IsInit Then
            Return True
        End If
        ' The steps run in a fixed order: licence, then database upgrade, then opening the
        ' connection. A failure at any step returns False and leaves m_IsInit False.
        If Not _IsLicensed(True, VersionNo) Then
            ErrCode = CODE_LIC
            ErrDesc = DESC_LIC
            Return False
        End If
        If Not UpgradeDB(True) Then
            ' After a failed upgrade the licence flag is left True while usable and initialised
            ' stay False, so later sender or VAT calls report the API code instead of the licence
            ' code.
            m_IsLicencsed = True
            ErrCode = CODE_UPG
            ErrDesc = DESC_UPG
            Return False
        End If
        Try
            ' SERVSTAT is set before the connection opens and is later converted by SToB for every
            ' cVATSub, so test mode must be settled at this point.
            If TestMode Then
                SERVSTAT = "1"
            End If
            ' Opening can throw; the catch below turns that into INIT_FAILED. The flags are set
            ' only after Open succeeds.
            DataCon = New DataConnection(PayrollsFile, "DATA_PASSWORD_PLACEHOLDER")
            DataCon.TestMode = TestMode
            DataCon.Open()
            m_IsLicencsed = True
            m_IsUseable = True
            m_IsInit = True
            Return True
        Catch ex As Exception
            ErrCode = CODE_INIT
            ErrDesc = DESC_INIT
            m_IsInit = False
            Return False
        End Try
    End Function


#End Region

#Region "Most setting methods are done here"

    ''' <summary>
    ''' Writes the browser emulation setting under the running executable's file name, so a process
    ''' named Host gets the value name "Host.exe". Errors are ignored, so sender setup carries on
    ''' without the setting.
    ''' </summary>
    Private Sub SetReg()
        Try
            Dim fn As String
            fn = Process.GetCurrentProcess().ProcessName + ".exe"
            SetKeyforWebBrowserControl(fn)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The key is opened for writing under the current user and is never created here; if it does
    ''' not exist, nothing is written.
    ''' </summary>
    Private Sub SetKeyforWebBrowserControl(appName As String)
        Dim key As Microsoft.Win32.RegistryKey = Nothing
        Try

            key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\Microsoft\\Internet Explorer\\Main\\FeatureControl\\FEATURE_BROWSER_EMULATION", True)

            If key IsNot Nothing Then
                ' A missing value reads back as the empty default. Only a process with no existing
                ' setting gets one, and any value already there is left alone.
                Dim val = key.GetValue(appName, "").ToString()
                If val = "" Then key.SetValue(appName, &H2AF9, Microsoft.Win32.RegistryValueKind.DWord)
            End If
        Catch ex As Exception

        End Try

        ' Closed after the Try block, so the handle is released whether or not the read or the
        ' write threw.
        If key IsNot Nothing Then key.Close()

    End Sub

#End Region

#Region "Create Sender"

    ''' <summary>
    ''' On success an empty ExternalSenderRef is replaced with the new sender ID as text (ID 42
    ''' returns "42"). The caller therefore always ends up with a reference it can pass to the other
    ''' methods.
    ''' </summary>
    Public Function CreateSender(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal SenderName As String, Optional ByRef ExternalSenderRef As String = "") As Boolean
        CreateSender = False
        ErrCode = ""
        ErrDesc = ""
        Try

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If
            Dim GoOn As Boolean = True
            ' The duplicate check runs only when a reference is supplied. If cLongS turns the
            ' looked-up sender ID into a value above zero, the reference is already taken.
            If ExternalSenderRef <> "" Then
                Dim SndrID As String = DataCon.GetSndrIDForExtRef(ExternalSenderRef)
                If cLongS(SndrID) > 0 Then
                    ErrCode = CODE_DUPSENDER
                    ErrDesc = DESC_DUPSENDER
                    GoOn = False
                End If
            End If
            If GoOn Then
                ' All tests complete so lets create a record
                Dim Rec As New LandaVio.SenderRec
                Rec.ExtRef = ExternalSenderRef
                Rec.SenderName = SenderName
                ' The new sender ID is read from the record after the save, so the save must run
                ' before NewSndrID is taken.
                DataCon.SaveSenderRec(Rec, False)
                Dim NewSndrID As Long = Rec.sndrID
                Rec = Nothing
                If ExternalSenderRef = "" Then
                    ' Without a caller reference the sender is keyed by its own ID, which is what
                    ' makes the ID text returned below usable as a reference.
                    DataCon.SetExtRefToSndrID(NewSndrID)
                End If
                ' The registry setting is written just before cVATSub is built, ahead of
                ' Authorise.
                SetReg()
                ' No return IDs are passed and width and height are zero, because only
                ' authorisation is needed here.
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), Nothing, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, 0, 0, ProductName, VersionNo, True)
                If VatSubComm.Authorise(NewSndrID, False) Then
                    If ExternalSenderRef = "" Then
                        ExternalSenderRef = CStr(NewSndrID)
                    End If
                    CreateSender = True
                Else
                    ' A sender that fails authorisation is removed, so the store does not keep a
                    ' record that cannot submit.
                    DataCon.DeleteSenderRecOnID(NewSndrID)
                    ErrCode = CODE_AUTH
                    ErrDesc = DESC_AUTH
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_CREATE
            ErrDesc = DESC_CREATE
        End Try
    End Function

#End Region

#Region "Authorise VAT Sender"


    ''' <summary>
    ''' Re-runs authorisation for an existing sender. The reference picks the sender; without one,
    ''' the store must hold exactly one sender.
    ''' </summary>
    Public Function AuthoriseSender(ByRef ErrCode As String, ByRef ErrDesc As String, Optional ExternalSenderRef As String = "") As Boolean
        AuthoriseSender = False
        ErrCode = ""
        ErrDesc = ""
        Try

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If
            Dim SenderID As Long = 0
            If ExternalSenderRef <> "" Then
                SenderID = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
                ' The error is set but the function does not exit. SenderID stays at or below
                ' zero, so the block below is skipped and False is returned.
                If SenderID <= 0 Then
                    ErrCode = CODE_NOMATSNDR
                    ErrDesc = DESC_NOMATSNDR
                End If
            Else
                ' Has to be one record
                Dim NumOfSndr As Long = DataCon.GetNoOfSndrs
                ' Zero senders and two or more senders both give NO_SENDER, because there is no
                ' way to pick one without a reference. SubmitVAT and the retrieve methods use the
                ' same rule.
                If NumOfSndr = 1 Then
                    SenderID = cLongS(DataCon.GetSndrIDFor1stRecord)
                Else
                    ErrCode = CODE_NOSNDR
                    ErrDesc = DESC_NOSNDR
                End If
            End If
            If SenderID > 0 Then
                SetReg()
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), Nothing, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, 0, 0, ProductName, VersionNo, True)
                ' When authorisation fails only the error is set; unlike CreateSender, this method
                ' keeps the sender record.
                If VatSubComm.Authorise(SenderID, False) Then
                    AuthoriseSender = True
                Else
                    ErrCode = CODE_AUTH
                    ErrDesc = DESC_AUTH
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_AUTH
            ErrDesc = DESC_AUTH
        End Try
    End Function


#End Region

#Region "List Senders"


    ''' <summary>
    ''' Recs is set to Nothing first, so on any failure the caller receives Nothing rather than an
    ''' empty array.
    ''' </summary>
    Public Function ListSenders(ByRef ErrCode As String, ByRef ErrDesc As String, ByRef Recs() As VATProTypes.Sender) As Boolean
        Recs = Nothing
        ListSenders = False
        Try

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If
            ' The flag checks above ensure DataCon was opened before GetSenders is called; its
            ' result is copied into an array for the caller.
            Recs = DataCon.GetSenders.ToArray
            Return True
        Catch ex As Exception
            ErrCode = CODE_LISTSNDR
            ErrDesc = DESC_LISTSNDR
        End Try

    End Function

#End Region

#Region "Delete Sender"

    ''' <summary>
    ''' DeleteAllSenders takes priority: when it is True the reference is ignored and all senders
    ''' are removed.
    ''' </summary>
    Public Function DeleteSender(ByRef ErrCode As String, ByRef ErrDesc As String, Optional ByRef ExternalSenderRef As String = "", Optional ByVal DeleteAllSenders As Boolean = False) As Boolean
        DeleteSender = False
        ErrCode = ""
        ErrDesc = ""
        Try

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If

            ' Has to be at least one to delete
            If (ExternalSenderRef = "") And (DeleteAllSenders = False) Then
                ErrCode = CODE_NOSNDR
                ErrDesc = DESC_NOSNDR
                Exit Function
            End If
            ' With neither a reference nor DeleteAllSenders, the call has already failed above
            ' with NO_SENDER before any data access.
            If DeleteAllSenders Then
                DataCon.DeleteAllSenders()
                Return True
            End If
            ' The reference is looked up before deleting, so an unknown reference reports
            ' NO_MATCHING_SENDER rather than silently deleting nothing.
            Dim SenderID As Long = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
            If SenderID <= 0 Then
                ErrCode = CODE_NOMATSNDR
                ErrDesc = DESC_NOMATSNDR
                Exit Function
            End If
            ' The delete is done by reference, not by the ID that was looked up.
            DataCon.DeleteSenderExtRef(ExternalSenderRef)
            Return True
        Catch ex As Exception
            ErrCode = CODE_DELSNDR
            ErrDesc = DESC_DELSNDR
        End Try
    End Function

#End Region

#Region "Submit VAT Sender"

    ''' <summary>
    ''' Checks run in the order state flags, finalised, VRN, sender, then period; each failure sets
    ''' its code and returns False. On success the receipt fields and the return's processing fields
    ''' are filled in from the submission.
    ''' </summary>
    Public Function SubmitVAT(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal Width As Integer, ByVal Height As Integer, ByRef XCorrelationID As String, ByRef XReceiptID As String, ByRef ReceiptTimeStamp As String, ByRef processingDate As String, ByRef PaymentIndicator As String, ByRef formBundleNumber As String, ByRef chargeRefNumber As String, ByVal CompanyName As String, ByVal VRN As String,
                               ByVal vatDueSales As Double, ByVal vatDueAcquisitions As Double, ByVal totalVatDue As Double, ByVal vatReclaimedCurrPeriod As Double, ByVal netVatDue As Double, ByVal totalValueSalesExVAT As Double, ByVal totalValuePurchasesExVAT As Double, ByVal totalValueGoodsSuppliedExVAT As Double, ByVal totalAcquisitionsExVAT As Double, ByVal finalised As Boolean, Optional ByVal ExternalSenderRef As String = "", Optional ByVal FromDate As Date = Nothing, Optional ByVal ToDate As Date = Nothing, Optional ByRef periodKey As String = "") As Boolean
        SubmitVAT = False
        Try

            ' The output fields are cleared inside the Try, so every exit, including an early
            ' failure, leaves them empty unless the submission succeeds.
            ErrCode = ""
            ErrDesc = ""
            XCorrelationID = ""
            XReceiptID = ""
            ReceiptTimeStamp = ""
            processingDate = ""
            PaymentIndicator = ""
            formBundleNumber = ""
            chargeRefNumber = ""

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If
            ' The caller must mark the return as final; False is rejected before anything is
            ' written.
            If finalised = False Then
                ErrCode = CODE_FINAL
                ErrDesc = DESC_FINAL
                Exit Function
            End If
            If VRN = "" Then
                ErrCode = CODE_NOVRN
                ErrDesc = DESC_NOVRN
                Exit Function
            End If
            Dim SenderID As Long = 0
            If ExternalSenderRef <> "" Then
                SenderID = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
                If SenderID <= 0 Then
                    ErrCode = CODE_NOMATSNDR
                    ErrDesc = DESC_NOMATSNDR
                End If
            Else
                ' Has to be one record
                Dim NumOfSndr As Long = DataCon.GetNoOfSndrs
                If NumOfSndr = 1 Then
                    SenderID = cLongS(DataCon.GetSndrIDFor1stRecord)
                Else
                    ErrCode = CODE_NOSNDR
                    ErrDesc = DESC_NOSNDR
                End If
            End If
            ' The period rule is checked only once a sender is found. A period key alone is
            ' enough; otherwise both dates must differ from the Date default, because an omitted
            ' optional date arrives as Nothing.
            If SenderID > 0 Then

                ' Now has to have either a period key or from and to dates

                If periodKey = "" AndAlso (FromDate = Nothing OrElse ToDate = Nothing) Then
                    ErrCode = CODE_NOPERIOD
                    ErrDesc = DESC_NOPERIOD
                    Exit Function
                End If
                ' The VAT registration ID ties the VRN and company name to this sender, and it is
                ' stored on the return as text.
                Dim VAT_ID As Long = DataCon.GetVRID(VRN, SenderID, CompanyName)
                Dim Rec As New LandaVio.VATReturn
                Rec.vatRegistrationID = CStr(VAT_ID)
                Rec.PeriodKey = periodKey
                ' A date above the Date default counts as supplied and is written as
                ' year-month-day text; an omitted date leaves the field unset.
                If FromDate > Nothing Then Rec.periodStartDate = Format(FromDate, "yyyy-MM-dd")
                If ToDate > Nothing Then Rec.periodEndDate = Format(ToDate, "yyyy-MM-dd")
                Rec.VATSales = vatDueSales
                Rec.VATAquisitions = vatDueAcquisitions
                Rec.VATTotal = totalVatDue
                Rec.VATPurchases = vatReclaimedCurrPeriod
                ' The net figure is stored without its sign: a netVatDue of -250.50 is saved as
                ' 250.50.
                Rec.VATNet = Math.Abs(netVatDue)
                Rec.totalSales = totalValueSalesExVAT
                Rec.totalPurchases = totalValuePurchasesExVAT
                Rec.totalSupplies = totalValueGoodsSuppliedExVAT
                Rec.totalAquisitions = totalAcquisitionsExVAT
                ' The return is saved before submission because cVATSub works from the stored
                ' return ID, not from the values passed in.
                If Not DataCon.SaveVATRet(Rec, True) Then
                    ErrCode = CODE_CREATERET
                    ErrDesc = DESC_CREATERET
                    Exit Function
                End If
                Dim VatRetId As Long = Rec.vatRetID
                ' Width and Height are passed on to cVATSub here and in the retrieve methods,
                ' while CreateSender and AuthoriseSender pass zero.
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), New Long() {VatRetId}, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, ProductName, VersionNo, True)
                VatSubComm.IsAPI = True
                ' Any SubmitStats event raised by cVATSub during SubmitReturns is posted through
                ' SubmitStatsHdrsPN.
                AddHandler VatSubComm.SubmitStats, AddressOf SubmitStatsHdrsPN
                If VatSubComm.SubmitReturns() Then
                    ' the submission was successful, now get the details needed
                    Rec = DataCon.GetVatRet(VatRetId)
                    processingDate = Rec.processingDate
                    PaymentIndicator = Rec.PaymentIndicator
                    formBundleNumber = Rec.formBundleNumber
                    chargeRefNumber = Rec.chargeRefNumber
                    ' A caller who submitted by dates gets the period key back from the stored
                    ' return; a key the caller supplied is returned unchanged.
                    If periodKey = "" Then
                        periodKey = Rec.PeriodKey
                    End If
                    XCorrelationID = VatSubComm.CorrID
                    XReceiptID = VatSubComm.RecID
                    ReceiptTimeStamp = VatSubComm.RecTimeStamp
                    Return True
                Else
                    ' A failed submission deletes the saved return, so a retry starts from a new
                    ' record.
                    DataCon.DeleteVATRetForAPI(Rec.vatRetID)
                    ' cVATSub's own NO_PERIOD is mapped to the no-obligation message; any other
                    ' error code and text are passed through unchanged.
                    If VatSubComm.LastErrCode = "NO_PERIOD" Then
                        ErrCode = CODE_NOPERIOD2
                        ErrDesc = DESC_NOPERIOD2
                    Else
                        ErrCode = VatSubComm.LastErrCode
                        ErrDesc = VatSubComm.LastErrDesc
                    End If
                    Return False
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_SUBRET
            ErrDesc = DESC_SUBRET
        End Try
        ' Reached when sender lookup failed or an exception was caught; ErrCode already holds the
        ' reason.
        Return False
    End Function

#End Region

#Region "Obligations"


    ''' <summary>
    ''' The optional dates default to the 1/1/1900 sentinel rather than Nothing, and a date at or
    ''' below that sentinel counts as absent.
    ''' </summary>
    Public Function RetrieveObligations(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal Width As Integer, ByVal Height As Integer, ByRef Recs() As VATProTypes.Obligation, ByVal CompanyName As String, ByVal VRN As String, Optional ByVal FromDate As Date = #1/1/1900#, Optional ByVal ToDate As Date = #1/1/1900#, Optional ByVal ExternalSenderRef As String = "", Optional ByVal Status As String = "") As Boolean
        RetrieveObligations = False
        Recs = Nothing
        ErrCode = ""
        ErrDesc = ""
        Try

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If
            If VRN = "" Then
                ErrCode = CODE_NOVRN
                ErrDesc = DESC_NOVRN
                Exit Function
            End If
            ' Unless Status is exactly "O", both dates must be later than the sentinel. Status ""
            ' with only FromDate given fails with NO_DATES, while Status "O" with both dates
            ' omitted passes.
            If Not Status = "O" And (FromDate <= #1/1/1900# Or ToDate <= #1/1/1900#) Then
                ErrCode = CODE_NODT
                ErrDesc = DESC_NODT
                Exit Function
            End If
            If VRN = "" Then
                ErrCode = CODE_NOVRN
                ErrDesc = DESC_NOVRN
                Exit Function
            End If
            Dim SenderID As Long = 0
            If ExternalSenderRef <> "" Then
                SenderID = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
                If SenderID <= 0 Then
                    ErrCode = CODE_NOMATSNDR
                    ErrDesc = DESC_NOMATSNDR
                End If
            Else
                ' Has to be one record
                Dim NumOfSndr As Long = DataCon.GetNoOfSndrs
                If NumOfSndr = 1 Then
                    SenderID = cLongS(DataCon.GetSndrIDFor1stRecord)
                Else
                    ErrCode = CODE_NOSNDR
                    ErrDesc = DESC_NOSNDR
                End If
            End If

            If SenderID > 0 Then
                Dim VAT_ID As Long = DataCon.GetVRID(VRN, SenderID, CompanyName)
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), New Long() {VAT_ID}, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, ProductName, VersionNo, True)
                VatSubComm.StartDt = FromDate
                ' The Has flags tell cVATSub which bounds to apply. With Status "O" and no dates
                ' both flags are False, and only the status filters the list.
                VatSubComm.HasStartDt = FromDate > #1/1/1900#
                VatSubComm.EndDt = ToDate
                VatSubComm.HasEndDt = ToDate > #1/1/1900#
                VatSubComm.Stat = Status
                VatSubComm.IsAPI = True
                If VatSubComm.ListObligations() Then
                    ' The records are copied into an array for the caller. On failure Recs stays
                    ' Nothing and cVATSub's error is returned.
                    Recs = VatSubComm.ObligationsRec.ToArray
                    Return True
                Else
                    ErrCode = VatSubComm.LastErrCode
                    ErrDesc = VatSubComm.LastErrDesc
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_LISTOBLIG
            ErrDesc = DESC_LISTOBLIG
        End Try
    End Function


#End Region

#Region "Liabilities"

    ''' <summary>
    ''' Unlike RetrieveObligations, the dates here are required arguments and are passed straight to
    ''' cVATSub without any range check.
    ''' </summary>
    Public Function RetrieveLiabilities(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal Width As Integer, ByVal Height As Integer, ByRef Recs() As VATProTypes.Liability, ByVal CompanyName As String, ByVal VRN As String, ByVal FromDate As Date, ByVal ToDate As Date, Optional ByVal ExternalSenderRef As String = "") As Boolean
        RetrieveLiabilities = False
        Recs = Nothing
        ErrCode = ""
        ErrDesc = ""

        Try
            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If
            If VRN = "" Then
                ErrCode = CODE_NOVRN
                ErrDesc = DESC_NOVRN
                Exit Function
            End If
            Dim SenderID As Long = 0
            If ExternalSenderRef <> "" Then
                SenderID = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
                If SenderID <= 0 Then
                    ErrCode = CODE_NOMATSNDR
                    ErrDesc = DESC_NOMATSNDR
                End If
            Else
                ' Has to be one record
                Dim NumOfSndr As Long = DataCon.GetNoOfSndrs
                If NumOfSndr = 1 Then
                    SenderID = cLongS(DataCon.GetSndrIDFor1stRecord)
                Else
                    ErrCode = CODE_NOSNDR
                    ErrDesc = DESC_NOSNDR
                End If
            End If
            If SenderID > 0 Then
                Dim VAT_ID As Long = DataCon.GetVRID(VRN, SenderID, CompanyName)
                ' The VAT registration ID is the only entry in the ID array given to cVATSub, and
                ' the width and height are passed through.
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), New Long() {VAT_ID}, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, ProductName, VersionNo, True)
                VatSubComm.StartDt = FromDate
                VatSubComm.EndDt = ToDate
                VatSubComm.IsAPI = True
                If VatSubComm.ListLiabilities() Then
                    Recs = VatSubComm.LiabilitiesRec.ToArray
                    Return True
                Else
                    ErrCode = VatSubComm.LastErrCode
                    ErrDesc = VatSubComm.LastErrDesc
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_LISTLIAB
            ErrDesc = DESC_LISTLIAB
        End Try
    End Function


#End Region

#Region "Payments"

    ''' <summary>
    ''' Follows the same steps as RetrieveLiabilities, but calls ListPayments and returns the
    ''' payment records.
    ''' </summary>
    Public Function RetrievePayments(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal Width As Integer, ByVal Height As Integer,
                                     ByRef Recs() As VATProTypes.Payment, ByVal CompanyName As String, ByVal VRN As String, ByVal FromDate As Date, ByVal ToDate As Date, Optional ByVal ExternalSenderRef As String = "") As Boolean
        RetrievePayments = False
        Recs = Nothing
        ErrCode = ""
        ErrDesc = ""

        Try
            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If

            If VRN = "" Then
                ErrCode = CODE_NOVRN
                ErrDesc = DESC_NOVRN
                Exit Function
            End If
            Dim SenderID As Long = 0
            If ExternalSenderRef <> "" Then
                SenderID = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
                If SenderID <= 0 Then
                    ErrCode = CODE_NOMATSNDR
                    ErrDesc = DESC_NOMATSNDR
                End If
            Else
                ' Has to be one record
                Dim NumOfSndr As Long = DataCon.GetNoOfSndrs
                If NumOfSndr = 1 Then
                    SenderID = cLongS(DataCon.GetSndrIDFor1stRecord)
                Else
                    ErrCode = CODE_NOSNDR
                    ErrDesc = DESC_NOSNDR
                End If
            End If
            If SenderID > 0 Then
                Dim VAT_ID As Long = DataCon.GetVRID(VRN, SenderID, CompanyName)
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), New Long() {VAT_ID}, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, ProductName, VersionNo, True)
                VatSubComm.StartDt = FromDate
                VatSubComm.EndDt = ToDate
                VatSubComm.IsAPI = True
                If VatSubComm.ListPayments() Then
                    Recs = VatSubComm.PaymentsRec.ToArray
                    Return True
                Else
                    ErrCode = VatSubComm.LastErrCode
                    ErrDesc = VatSubComm.LastErrDesc
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_LISTPAYT
            ErrDesc = DESC_LISTPAYT
        End Try
    End Function

#End Region

#Region "Vat Returns"

    ''' <summary>
    ''' A period key alone is enough to select returns; otherwise both dates are needed, using the
    ''' same check as SubmitVAT.
    ''' </summary>
    Public Function RetrieveVATReturns(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal Width As Integer, ByVal Height As Integer, ByRef VatReturns() As VATProTypes.VATReturn, ByVal CompanyName As String, ByVal VRN As String, Optional ByVal ExternalSenderRef As String = "", Optional ByVal FromDate As Date = Nothing, Optional ByVal ToDate As Date = Nothing, Optional periodKey As String = "") As Boolean
        RetrieveVATReturns = False
        Try


            ErrCode = ""
            ErrDesc = ""

            If Not m_IsLicencsed Then
                ErrCode = CODE_LIC
                ErrDesc = DESC_LIC
                Exit Function
            End If
            If Not m_IsUseable Then
                ErrCode = CODE_API
                ErrDesc = DESC_API
                Exit Function
            End If
            If Not m_IsInit Then
                ErrCode = CODE_NOTINIT
                ErrDesc = DESC_NOTINIT
                Exit Function
            End If

            If VRN = "" Then
                ErrCode = CODE_NOVRN
                ErrDesc = DESC_NOVRN
                Exit Function
            End If

            Dim SenderID As Long = 0
            If ExternalSenderRef <> "" Then
                SenderID = cLongS(DataCon.GetSndrIDForExtRef(ExternalSenderRef))
                If SenderID <= 0 Then
                    ErrCode = CODE_NOMATSNDR
                    ErrDesc = DESC_NOMATSNDR
                End If
            Else
                ' Has to be one record
                Dim NumOfSndr As Long = DataCon.GetNoOfSndrs
                If NumOfSndr = 1 Then
                    SenderID = cLongS(DataCon.GetSndrIDFor1stRecord)
                Else
                    ErrCode = CODE_NOSNDR
                    ErrDesc = DESC_NOSNDR
                End If
            End If

            If SenderID > 0 Then

                ' Now has to have either a period key or from and to dates

                If periodKey = "" AndAlso (FromDate = Nothing Or ToDate = Nothing) Then
                    ErrCode = CODE_NOPERIOD
                    ErrDesc = DESC_NOPERIOD
                    Exit Function
                End If
                Dim VAT_ID As Long = DataCon.GetVRID(VRN, SenderID, CompanyName)
                Dim VatSubComm As New EvtaNor.cVATSub(DataCon, SToB(SERVSTAT), New Long() {VAT_ID}, False, UserSettingsFile, xmlPath, SerNo, PinNo, LicNo, Width, Height, ProductName, VersionNo, True)
                ' Dates are assigned only when supplied, so with a period key alone cVATSub keeps
                ' its own start and end values.
                If FromDate <> Nothing Then VatSubComm.StartDt = FromDate
                If ToDate <> Nothing Then VatSubComm.EndDt = ToDate
                VatSubComm.IsAPI = True
                ' The period key is always passed, and it is empty when the dates drive the
                ' lookup.
                VatSubComm.PKeyForRet = periodKey


                If VatSubComm.GetReturn() Then
                    VatReturns = VatSubComm.VatReturnsRec.ToArray
                    Return True
                Else
                    ' Applies the same NO_PERIOD mapping as SubmitVAT.
                    If VatSubComm.LastErrCode = "NO_PERIOD" Then
                        ErrCode = CODE_NOPERIOD2
                        ErrDesc = DESC_NOPERIOD2
                    Else
                        ErrCode = VatSubComm.LastErrCode
                        ErrDesc = VatSubComm.LastErrDesc
                    End If
                End If
            End If
        Catch ex As Exception
            ErrCode = CODE_GETRET
            ErrDesc = DESC_GETRET
        End Try
    End Function

#End Region

#Region "PrintVatReturns"


    ''' <summary>
    ''' Carries a fixed message so that PrintVATReturns can report a missing return under its own
    ''' code, separately from other failures.
    ''' </summary>
    Protected Class NoDocExc
        Inherits Exception

        Public Overrides ReadOnly Property Message As String
            Get
                Return DESC_PRINT_NORET
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Used as the predicate for Array.FindIndex. A key is valid only when it is non-empty and
    ''' splits on commas into exactly two parts: "A,B" is valid, while "A", "A,B,C" and "" are not.
    ''' </summary>
    Private Function IsInValidKey(s As String) As Boolean
        IsInValidKey = True
        If s <> "" Then
            Dim S1() As String = Split(s, ",")
            If UBound(S1) = 1 Then
                IsInValidKey = False
            End If
        End If
    End Function

    ''' <summary>
    ''' No licence or initialisation check runs here and the connection is used directly. If DataCon
    ''' was never opened, the first lookup throws and is reported as PRT_ERR.
    ''' </summary>
    Public Function PrintVATReturns(ByRef ErrCode As String, ByRef ErrDesc As String, ByVal ReturnKeys() As String) As Boolean
        PrintVATReturns = False
        Dim Prt As HSDRTIPrinting.TemplatePrinter = Nothing
        Try

            ' A Nothing array is rejected here. All keys are then validated before the printer is
            ' created, so a single bad key means nothing is printed.
            If ReturnKeys Is Nothing Then
                ErrCode = CODE_PRINT_NOKEY
                ErrDesc = DESC_PRINT_NOKEY
                Exit Function
            End If
            ' FindIndex returns the index of the first key the predicate flags, or -1 when there
            ' is none, so any one invalid key stops the whole call.
            If Array.FindIndex(ReturnKeys, AddressOf IsInValidKey) >= 0 Then
                ErrCode = CODE_PRINT_INVALID
                ErrDesc = DESC_PRINT_INVALID
                Exit Function
            End If
            Prt = New HSDRTIPrinting.TemplatePrinter
            Prt.AppDataPathString = AppDataPath
            Dim TmpName As String = "VATRET"
            ' UBound is one less than the count, so three keys give a NoOf of 3.
            Dim NoOf = UBound(ReturnKeys) + 1
            Dim i As Integer
            If Prt.PrepPrinter(PRINTRETSINGLEDOC, NoOf, True) Then
                ' The offsets are read once for the base template and reused for every per-return
                ' template loaded below.
                Dim XP As Decimal = XOffSet(TmpName)
                Dim YP As Decimal = YOffSet(TmpName)
                ' True is returned only if this base template loads. Otherwise the printer is
                ' reset and False is returned with ErrCode left unset.
                If Prt.LoadTemplate(TmpName, XP, YP) Then

                    ' Single-document mode applies only when there is more than one key; a single
                    ' key always takes the per-return path.
                    If Prt.SingleDoc And NoOf > 1 Then
                        Prt.SingleDocPrintVRetInit(NoOf, "")
                        For i = 0 To NoOf - 1
                            Dim S1() As String = Split(ReturnKeys(i), ",")
                            ' The first and second comma parts of the key are the two lookup
                            ' values for the return's print data.
                            Dim VatReData As LandaVioClass.VatRetData = DataCon.GetVATRetPRintDataForVRNAndKey(S1(0), S1(1))
                            If VatReData Is Nothing Then
                                ' Thrown rather than returned so that the loop stops at the first
                                ' missing return and the catch below resets the printer.
                                Throw New NoDocExc
                            End If
                            Dim OurTmp As String = TmpName
                            ' The template is chosen from the return's start date and reloaded for
                            ' each return, so returns in one run can use different templates.
                            Prt.LoadTemplate(GetVRTmpName(VatReData.FromDate), XP, YP)
                            Prt.SingleDocPrintVRet(i, VatReData)
                        Next
                        Prt.SingleDocPrintVRetEnd()
                    Else
                        For i = 0 To NoOf - 1
                            Dim S1() As String = Split(ReturnKeys(i), ",")
                            Dim VatReData As LandaVioClass.VatRetData = DataCon.GetVATRetPRintDataForVRNAndKey(S1(0), S1(1))
                            If VatReData Is Nothing Then
                                Throw New NoDocExc
                            End If
                            Prt.LoadTemplate(GetVRTmpName(VatReData.FromDate), XP, YP)
                            Prt.PrintVatRet(VatReData)
                        Next
                    End If

                    PrintVATReturns = True
                End If
                ' The printer is also reset on the normal path, whether after printing or after
                ' the base template failed to load.
                Prt.ResetProg()
            End If

        Catch ex As NoDocExc
            ' This handler must stay before the general one: NoDocExc derives from Exception, so
            ' placed after it this handler could never run, and missing returns would lose the
            ' PRT_NORET code.
            If Prt IsNot Nothing Then
                Prt.ResetProg()
            End If
            ErrCode = CODE_PRINT_NORET
            ' The description holds the exception message and stack trace joined by "->".
            ErrDesc = ex.Message & "->" & ex.StackTrace
        Catch ex As Exception
            If Prt IsNot Nothing Then
                Prt.ResetProg()
            End If
            ErrCode = CODE_PRINT
            ErrDesc = ex.Message & "->" & ex.StackTrace
        End Try
    End Function

#End Region


#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set after the first call, so later Dispose calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ''' <summary>
    ''' Only DataCon is closed, and only when called with disposing True; nothing is released when
    ''' disposing is False.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not disposedValue Then
            If disposing Then
                ' Disposable code is here
                If DataCon IsNot Nothing Then DataCon.Close()
            End If
        End If
        disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Does the VatRegNo. Provided contain anything we can use?"
    ''' <summary>
    ''' Trims the input first, so a VRN of only spaces counts as missing.
    ''' </summary>
    Private Function MissingVRN(s As String) As Boolean
        Dim S1 As String = Trim(s)
        If S1 = "" Then
            Return True
        Else
            Return False
        End If
    End Function
#End Region

#Region "Routine used for SubmitStast"

    ''' <summary>
    ''' Handles SubmitStats from cVATSub. It builds one XML document describing a single submission
    ''' attempt and posts it through SubmitStats.SubmitXML.
    ''' </summary>
    Private Sub SubmitStatsHdrsPN(VRN As String, Success As Boolean, IsTest As Boolean, ErrMsg As String, Hdrs As String)
        Dim XMLDoc As New Xml.XmlDocument
        Dim root As Xml.XmlElement
        Dim TDate, Time As String
        Dim FDate, SubYear, SubMonth As String
        Dim T1 As String = ""
        Dim YearNo As String = ""
        Dim MPRNo As String = ""
        Dim RORCno As String = ""
        Dim AppVers As String = ""
        Dim SRef, SValue As String
        SRef = "SubStat"
        SValue = ""
        ' The root element is created with empty text, and each field below is appended to it in a
        ' fixed order.
        root = AppendRNode(XMLDoc, SRef, SValue)
        SRef = "AppName"
        AppendNode(root, SRef, ProductName)
        SRef = "AppVers"
        AppendNode(root, SRef, VersionNo)
        SRef = "Type"
        SValue = "MTD"
        AppendNode(root, SRef, SValue)
        SRef = "LicNo"
        AppendNode(root, SRef, LicNo)
        SRef = "SerNo"
        AppendNode(root, SRef, SerNo)
        SRef = "PIN"
        AppendNode(root, SRef, PinNo)
        SRef = "AppRef"
        SValue = "VATPRO1"
        AppendNode(root, SRef, SValue)
        SRef = "TaxOffRef" ' Which Tax office is this, (we can just pass the company taxoffice number and code)
        ' The VRN goes into TaxOffRef, while TaxOffNumber carries only a fixed label.
        AppendNode(root, SRef, VRN)
        SRef = "TaxOffNumber"
        SValue = "VAT Reg No."
        AppendNode(root, SRef, SValue)
        SRef = "RecordCount"
        ' The count is fixed at 1 because each event reports one submission.
        SValue = CStr(1)
        AppendNode(root, SRef, SValue)
        SRef = "Success" ' Whether the Sub Stat got created successfully
        SValue = CStr(IIf(Success, "Yes", "No"))
        AppendNode(root, SRef, SValue)
        SRef = "Time"
        ' Uses local time with four digits of fractional seconds and the UTC offset, such as
        ' 14:05:09.1234+01:00 after the date part.
        SValue = Format(DateTime.Now, "yyyy-MM-dd HH:mm:ss.ffffzzz")
        AppendNode(root, SRef, SValue)

        If IsTest Then
            SRef = "TestServer"
            SValue = "Yes"
            AppendNode(root, SRef, SValue)
        Else
            SRef = "TestServer"
            SValue = "No"
            AppendNode(root, SRef, SValue)
        End If

        SRef = "ErrMsg"
        AppendNode(root, SRef, ErrMsg)
        ' The Headers element is left out when no headers are given, so anything reading this XML
        ' must allow it to be absent.
        If Hdrs <> "" Then
            SRef = "Headers"
            AppendNode(root, SRef, Hdrs)
        End If
        ' Neither branch acts on the send result, so a failed post never changes the outcome of
        ' SubmitVAT.
        If (VELROLIXSubStats.SubmitStats.SubmitXML(xmlPath, XMLDoc.OuterXml, False, False, UserSettingsFile)) Then
            ' The XML was successfully sent
        Else
            ' The XML was not successfully sent, but was successfully created (ie no further work needed)
        End If
    End Sub


    ''' <summary>
    ''' Creates the child through the parent's owner document so that it belongs to the same
    ''' document, sets its text, appends it and returns it.
    ''' </summary>
    Private Function AppendNode(ByRef E As Xml.XmlElement, ByRef N As String, ByRef T As String) As Xml.XmlElement
        Dim newE As Xml.XmlElement
        newE = E.OwnerDocument.CreateElement(N)
        newE.InnerText = T
        E.AppendChild(newE)
        Return newE
    End Function

    ''' <summary>
    ''' Creates and appends the document element. An XmlDocument allows only one root element, so
    ''' this is called once per document.
    ''' </summary>
    Private Function AppendRNode(ByRef E As Xml.XmlDocument, ByRef N As String, ByRef T As String) As Xml.XmlElement
        Dim newE As Xml.XmlElement
        newE = E.CreateElement(N)
        E.AppendChild(newE)
        newE.InnerText = T
        Return newE
    End Function


#End Region

End Class
