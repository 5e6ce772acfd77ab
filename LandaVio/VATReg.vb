Imports System.Data.OleDb
Imports LandaVioClass

''' <summary>
''' One VAT-registered client record. It keeps current values beside the values captured at load or
''' reset, so callers can see which fields changed. Every construction path leaves DoNotSubmit set
''' to True.
''' </summary>
Public Class VATReg

	''' <summary>
	''' Each m_ field holds the current value, and the matching o_ field holds the value captured by
	''' the last SetOrigs. The Old_ and Touched_ properties read these pairs. A new field needs both
	''' members, a line in Clear and a line in SetOrigs.
	''' </summary>
	Protected m_ID As Int64
	Protected o_ID As Int64
	Protected m_CompanyName As String
	Protected o_CompanyName As String
	Protected m_ContactTtl As String
	Protected o_ContactTtl As String
	Protected m_ContactFore1 As String
	Protected o_ContactFore1 As String
	Protected m_ContactFore2 As String
	Protected o_ContactFore2 As String
	Protected m_ContactSur As String
	Protected o_ContactSur As String
	Protected m_contactTelNo As String
	Protected o_contactTelNo As String
	Protected m_CompanyAddress1 As String
	Protected o_CompanyAddress1 As String
	Protected m_CompanyAddress2 As String
	Protected o_CompanyAddress2 As String
	Protected m_CompanyAddress3 As String
	Protected o_CompanyAddress3 As String
	Protected m_CompanyAddress4 As String
	Protected o_CompanyAddress4 As String
	Protected m_CompanyPostcode As String
	Protected o_CompanyPostcode As String
	Protected m_DoNotSubmit As Boolean
	Protected o_DoNotSubmit As Boolean
	Protected m_BranchCode As String
	Protected o_BranchCode As String
	Protected m_BranchPostCode As String
	Protected o_BranchPostCode As String
	Protected m_VRN As String
	Protected o_VRN As String
	Protected m_ImpFileLoc As String
	Protected o_ImpFileLoc As String
	Protected m_encPrincPlaceOfBus As String
	Protected o_encPrincPlaceOfBus As String
	Protected m_flatRate As String
	Protected o_flatRate As String
	Protected m_cashAcc As String
	Protected o_cashAcc As String
	Protected m_retailSchm As String
	Protected o_retailSchm As String
	Protected m_marginSchm As String
	Protected o_marginSchm As String
	Protected m_partialExmpt As String
	Protected o_partialExmpt As String
	Protected m_goldSpecAccShm As String
	Protected o_goldSpecAccShm As String
	Protected m_sndrID As String
	Protected o_sndrID As String
	Protected m_InActive As String
	Protected o_InActive As String
	Protected m_ReportPeriod As String
	Protected o_ReportPeriod As String
	Protected m_StartMonth As String
	Protected o_StartMonth As String
	Protected m_VatRegDate As String
	Protected o_VatRegDate As String
	Protected m_ClientType As String
	Protected o_ClientType As String
	Protected m_InvID As String
	Protected o_InvID As String

    ''' <summary>
    ''' Unique ID for this record.
    ''' </summary>
    Public Property ID() As Int64
		Get
			Return m_ID
		End Get
		Set(Value As Int64)
			m_ID = Value
		End Set
	End Property

	Public ReadOnly Property Old_ID() As Int64
		Get
			Return o_ID
		End Get
	End Property

	Public ReadOnly Property Touched_ID() As Boolean
		Get
			' Touched is True only while the current ID differs from the ID captured by the last
			' SetOrigs.
			Return Not (o_ID = m_ID)
		End Get
	End Property

	''' <summary>
	''' ...and named 
	''' defined in database as nvarchar(max) NULL
	''' </summary>
	Public Property CompanyName() As String
        Get
            Return m_CompanyName
        End Get
		Set(Value As String)
			m_CompanyName = Value
		End Set
	End Property

	Public ReadOnly Property Old_CompanyName() As String
        Get
            Return o_CompanyName
        End Get
	End Property

	Public ReadOnly Property Touched_CompanyName() As Boolean
		Get
			' The VB = operator treats Nothing and "" as equal. So a field going from Nothing to
			' empty, or back, is not reported as touched. The comparison is against the value
			' captured by the last SetOrigs, not against the database. Setting a field back to
			' that value makes this False again.
			Return Not (o_CompanyName = m_CompanyName)
		End Get
	End Property

	''' <summary>
	''' ...and of
	''' defined in database as char(12) NOT NULL
	''' </summary>
	Public Property ContactTtl() As String
		Get
			Return m_ContactTtl
		End Get
		Set(Value As String)
			m_ContactTtl = Value
		End Set
	End Property

	Public ReadOnly Property Old_ContactTtl() As String
		Get
			Return o_ContactTtl
		End Get
	End Property

	Public ReadOnly Property Touched_ContactTtl() As Boolean
		Get
			Return Not (o_ContactTtl = m_ContactTtl)
		End Get
	End Property

	''' <summary>
	''' ...need 2 from
	''' defined in database as char(16) NOT NULL
	''' </summary>
	Public Property ContactFore1() As String
		Get
			Return m_ContactFore1
		End Get
		Set(Value As String)
			m_ContactFore1 = Value
		End Set
	End Property

	Public ReadOnly Property Old_ContactFore1() As String
		Get
			Return o_ContactFore1
		End Get
	End Property

	Public ReadOnly Property Touched_ContactFore1() As Boolean
		Get
			Return Not (o_ContactFore1 = m_ContactFore1)
		End Get
	End Property

	''' <summary>
	''' defined in database as char(128) NOT NULL
	''' </summary>
	Public Property ContactFore2() As String
		Get
			Return m_ContactFore2
		End Get
		Set(Value As String)
			m_ContactFore2 = Value
		End Set
	End Property

	Public ReadOnly Property Old_ContactFore2() As String
		Get
			Return o_ContactFore2
		End Get
	End Property

	Public ReadOnly Property Touched_ContactFore2() As Boolean
		Get
			Return Not (o_ContactFore2 = m_ContactFore2)
		End Get
	End Property

	''' <summary>
	''' defined in database as char(64) NOT NULL
	''' </summary>
	Public Property ContactSur() As String
		Get
			Return m_ContactSur
		End Get
		Set(Value As String)
			m_ContactSur = Value
		End Set
	End Property

	Public ReadOnly Property Old_ContactSur() As String
		Get
			Return o_ContactSur
		End Get
	End Property

	Public ReadOnly Property Touched_ContactSur() As Boolean
		Get
			Return Not (o_ContactSur = m_ContactSur)
		End Get
	End Property

	''' <summary>
	''' ...finally names
	''' defined in database as char(16) NOT NULL
	''' </summary>
	Public Property contactTelNo() As String
		Get
			Return m_contactTelNo
		End Get
		Set(Value As String)
			m_contactTelNo = Value
		End Set
	End Property

	Public ReadOnly Property Old_contactTelNo() As String
		Get
			Return o_contactTelNo
		End Get
	End Property

	Public ReadOnly Property Touched_contactTelNo() As Boolean
		Get
			Return Not (o_contactTelNo = m_contactTelNo)
		End Get
	End Property

    ''' <summary>
    ''' Built on every read from the current values, so it reflects unsaved edits and has no Old_ or
    ''' Touched_ counterpart.
    ''' </summary>
    Public ReadOnly Property Contact() As String
        Get
            Dim Rtn As String = ""
            ' Title, first forename and surname are joined by single spaces, and empty parts are
            ' skipped so there are no doubled or leading spaces. ContactFore2 is never included.
            ' For example, "Mr", "", "Smith" gives "Mr Smith", and "", "Ann", "" gives "Ann". VB
            ' treats Nothing as equal to "" in these tests, and & turns Nothing into "", so unset
            ' fields act like empty ones.
            Rtn &= IIf(Rtn <> "" And m_ContactTtl <> "", " ", "") & m_ContactTtl
            Rtn &= IIf(Rtn <> "" And m_ContactFore1 <> "", " ", "") & m_ContactFore1
            Rtn &= IIf(Rtn <> "" And m_ContactSur <> "", " ", "") & m_ContactSur
			Return Rtn
        End Get
    End Property

	''' <summary>
	''' Company Address (first line)
	''' defined in database as varchar(50) NULL
	''' NOTE: test this item for Null
	''' </summary>
	Public Property CompanyAddress1() As String
		Get
			Return m_CompanyAddress1
		End Get
		Set(Value As String)
			m_CompanyAddress1 = Value
		End Set
	End Property

	Public ReadOnly Property Old_CompanyAddress1() As String
		Get
			Return o_CompanyAddress1
		End Get
	End Property

	Public ReadOnly Property Touched_CompanyAddress1() As Boolean
		Get
			Return Not (o_CompanyAddress1 = m_CompanyAddress1)
		End Get
	End Property

	''' <summary>
	''' Company Address (second line)
	''' defined in database as varchar(50) NULL
	''' NOTE: test this item for Null
	''' </summary>
	Public Property CompanyAddress2() As String
		Get
			Return m_CompanyAddress2
		End Get
		Set(Value As String)
			m_CompanyAddress2 = Value
		End Set
	End Property

	Public ReadOnly Property Old_CompanyAddress2() As String
		Get
			Return o_CompanyAddress2
		End Get
	End Property

	Public ReadOnly Property Touched_CompanyAddress2() As Boolean
		Get
			Return Not (o_CompanyAddress2 = m_CompanyAddress2)
		End Get
	End Property

	''' <summary>
	''' Company Address (third line)
	''' defined in database as varchar(50) NULL
	''' NOTE: test this item for Null
	''' </summary>
	Public Property CompanyAddress3() As String
		Get
			Return m_CompanyAddress3
		End Get
		Set(Value As String)
			m_CompanyAddress3 = Value
		End Set
	End Property

	Public ReadOnly Property Old_CompanyAddress3() As String
		Get
			Return o_CompanyAddress3
		End Get
	End Property

	Public ReadOnly Property Touched_CompanyAddress3() As Boolean
		Get
			Return Not (o_CompanyAddress3 = m_CompanyAddress3)
		End Get
	End Property

	''' <summary>
	''' Company Address (fourth line, IGNORE IN TheGOV PLACE)
	''' defined in database as varchar(50) NULL
	''' NOTE: test this item for Null
	''' </summary>
	Public Property CompanyAddress4() As String
		Get
			Return m_CompanyAddress4
		End Get
		Set(Value As String)
			m_CompanyAddress4 = Value
		End Set
	End Property

	Public ReadOnly Property Old_CompanyAddress4() As String
		Get
			Return o_CompanyAddress4
		End Get
	End Property

	Public ReadOnly Property Touched_CompanyAddress4() As Boolean
		Get
			Return Not (o_CompanyAddress4 = m_CompanyAddress4)
		End Get
	End Property

	''' <summary>
	''' Company Address (post code)
	''' defined in database as varchar(50) NULL
	''' NOTE: test this item for Null
	''' </summary>
	Public Property CompanyPostcode() As String
		Get
			Return m_CompanyPostcode
		End Get
		Set(Value As String)
			m_CompanyPostcode = Value
		End Set
	End Property

	Public ReadOnly Property Old_CompanyPostcode() As String
		Get
			Return o_CompanyPostcode
		End Get
	End Property

	Public ReadOnly Property Touched_CompanyPostcode() As Boolean
		Get
			Return Not (o_CompanyPostcode = m_CompanyPostcode)
		End Get
	End Property

	''' <summary>
	''' Built on every read from the current values, like Contact, so changes to any of the four
	''' lines show up here at once.
	''' </summary>
	Public ReadOnly Property Address() As String
		Get
			Dim Rtn As String = ""
			Rtn = Rtn & IIf(Rtn <> "" And m_CompanyAddress1 <> "", vbNewLine, "") & m_CompanyAddress1
			Rtn = Rtn & IIf(Rtn <> "" And m_CompanyAddress2 <> "", vbNewLine, "") & m_CompanyAddress2
			Rtn = Rtn & IIf(Rtn <> "" And m_CompanyAddress3 <> "", vbNewLine, "") & m_CompanyAddress3
			Rtn = Rtn & IIf(Rtn <> "" And m_CompanyAddress4 <> "", vbNewLine, "") & m_CompanyAddress4
			Return Rtn
		End Get
	End Property


    ''' <summary>
    ''' This is the master flag to turning the submissions on or off. 
    ''' If turned on a sumission will not be created for this Vat Reg Client by the software.
    ''' </summary>
    ''' <remarks>
    ''' defined in database as binary(1) NOT NULL
    ''' </remarks>
    Public Property DoNotSubmit() As Boolean
        Get
            Return m_DoNotSubmit
        End Get
        Set(Value As Boolean)
            m_DoNotSubmit = Value
        End Set
    End Property


    Public ReadOnly Property Old_DoNotSubmit() As Boolean
        Get
            Return o_DoNotSubmit
        End Get
    End Property

    Public ReadOnly Property Touched_DoNotSubmit() As Boolean
        Get
            ' The flag starts True after Clear or InitNew. So this reads True once a caller turns
            ' submission on, and False again if it is set back to True.
            Return Not (o_DoNotSubmit = m_DoNotSubmit)

        End Get
    End Property
    ''' <summary>
    ''' Used to sign into the Gov transation gateway as Branch Code
    ''' </summary>
    ''' <remarks>
    ''' defined in database as char(16) NOT NULL
    ''' </remarks>
    Public Property BranchCode() As String
        Get
            Return m_BranchCode
        End Get
        Set(Value As String)
            m_BranchCode = Value
        End Set
    End Property

    Public ReadOnly Property Old_BranchCode() As String
        Get
            Return o_BranchCode
        End Get
    End Property

    Public ReadOnly Property Touched_BranchCode() As Boolean
        Get
            Return Not (m_BranchCode = o_BranchCode)
        End Get
    End Property
    ''' <summary>
    ''' Used to identify if a company is successfully subscribed with HMRC.
    ''' </summary>
    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property BranchPostCode() As String
        Get
            Return m_BranchPostCode
        End Get
        Set(Value As String)
            m_BranchPostCode = Value
        End Set
    End Property

    Public ReadOnly Property Old_BranchPostCode() As String
        Get
            Return o_BranchPostCode
        End Get
    End Property

    Public ReadOnly Property Touched_BranchPostCode() As Boolean
        Get
            Return Not (m_BranchPostCode = o_BranchPostCode)
        End Get
    End Property

    ''' <summary>
    ''' Unique Identifier of the VAT Registered client transacted with HMRC.
    ''' </summary>
    ''' <remarks>
    ''' defined in database as char(12) NOT NULL
    ''' </remarks>
    Public Property VRN() As String
        Get
            Return m_VRN
        End Get
        Set(Value As String)
            m_VRN = Value
        End Set
    End Property

    Public ReadOnly Property Old_VRN() As String
        Get
            Return o_VRN
        End Get
    End Property

    Public ReadOnly Property Touched_VRN() As Boolean
        Get
            Return Not (m_VRN = o_VRN)
        End Get
    End Property

    ''' <summary>
    ''' Location of the client's movement data files. used within the Bulk submit USER login software 
    ''' terms "Sales"-outputs "sale" transactions and "Purchases" outputs all other transactions.
    ''' </summary>
    ''' <remarks>
    ''' defined in database as varchar(max) NULL
    ''' </remarks>
    Public Property ImpFileLoc() As String
        Get
            Return m_ImpFileLoc
        End Get
        Set(Value As String)
            m_ImpFileLoc = Value
        End Set
    End Property

    Public ReadOnly Property Old_ImpFileLoc() As String
        Get
            Return o_ImpFileLoc
        End Get
    End Property

    Public ReadOnly Property Touched_ImpFileLoc() As Boolean
        Get
            Return Not (m_ImpFileLoc = o_ImpFileLoc)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property encPrincPlaceOfBus() As String
        Get
            Return m_encPrincPlaceOfBus
        End Get
        Set(Value As String)
            m_encPrincPlaceOfBus = Value
        End Set
    End Property

    Public ReadOnly Property Old_encPrincPlaceOfBus() As String
        Get
            Return o_encPrincPlaceOfBus
        End Get
    End Property

    Public ReadOnly Property Touched_encPrincPlaceOfBus() As Boolean
        Get
            Return Not (m_encPrincPlaceOfBus = o_encPrincPlaceOfBus)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property flatRate() As String
        Get
            Return m_flatRate
        End Get
        Set(Value As String)
            m_flatRate = Value
        End Set
    End Property

    Public ReadOnly Property Old_flatRate() As String
        Get
            Return o_flatRate
        End Get
    End Property

    Public ReadOnly Property Touched_flatRate() As Boolean
        Get
            Return Not (m_flatRate = o_flatRate)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property cashAcc() As String
        Get
            Return m_cashAcc
        End Get
        Set(Value As String)
            m_cashAcc = Value
        End Set
    End Property

    Public ReadOnly Property Old_cashAcc() As String
        Get
            Return o_cashAcc
        End Get
    End Property

    Public ReadOnly Property Touched_cashAcc() As Boolean
        Get
            Return Not (m_cashAcc = o_cashAcc)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property retailSchm() As String
        Get
            Return m_retailSchm
        End Get
        Set(Value As String)
            m_retailSchm = Value
        End Set
    End Property

    Public ReadOnly Property Old_retailSchm() As String
        Get
            Return o_retailSchm
        End Get
    End Property

    Public ReadOnly Property Touched_retailSchm() As Boolean
        Get
            Return Not (m_retailSchm = o_retailSchm)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property marginSchm() As String
        Get
            Return m_marginSchm
        End Get
        Set(Value As String)
            m_marginSchm = Value
        End Set
    End Property

    Public ReadOnly Property Old_marginSchm() As String
        Get
            Return o_marginSchm
        End Get
    End Property

    Public ReadOnly Property Touched_marginSchm() As Boolean
        Get
            Return Not (m_marginSchm = o_marginSchm)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property partialExmpt() As String
        Get
            Return m_partialExmpt
        End Get
        Set(Value As String)
            m_partialExmpt = Value
        End Set
    End Property

    Public ReadOnly Property Old_partialExmpt() As String
        Get
            Return o_partialExmpt
        End Get
    End Property

    Public ReadOnly Property Touched_partialExmpt() As Boolean
        Get
            Return Not (m_partialExmpt = o_partialExmpt)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property goldSpecAccShm() As String
        Get
            Return m_goldSpecAccShm
        End Get
        Set(Value As String)
            m_goldSpecAccShm = Value
        End Set
    End Property

    Public ReadOnly Property Old_goldSpecAccShm() As String
        Get
            Return o_goldSpecAccShm
        End Get
    End Property

    Public ReadOnly Property Touched_goldSpecAccShm() As Boolean
        Get
            Return Not (m_goldSpecAccShm = o_goldSpecAccShm)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property sndrID() As String
        Get
            Return m_sndrID
        End Get
        Set(Value As String)
            m_sndrID = Value
        End Set
    End Property

    Public ReadOnly Property Old_sndrID() As String
        Get
            Return o_sndrID
        End Get
    End Property

    Public ReadOnly Property Touched_sndrID() As Boolean
        Get
            Return Not (m_sndrID = o_sndrID)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property InActive() As String
        Get
            Return m_InActive
        End Get
        Set(Value As String)
            m_InActive = Value
        End Set
    End Property

    Public ReadOnly Property Old_InActive() As String
        Get
            Return o_InActive
        End Get
    End Property

    Public ReadOnly Property Touched_InActive() As Boolean
        Get
            Return Not (m_InActive = o_InActive)
        End Get
    End Property

    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property ReportPeriod() As String
        Get
            Return m_ReportPeriod
        End Get
        Set(Value As String)
            m_ReportPeriod = Value
        End Set
    End Property

    Public ReadOnly Property Old_ReportPeriod() As String
        Get
            Return o_ReportPeriod
        End Get
    End Property

    Public ReadOnly Property Touched_ReportPeriod() As Boolean
        Get
            Return Not (m_ReportPeriod = o_ReportPeriod)
        End Get
    End Property
    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property StartMonth() As String
        Get
            Return m_StartMonth
        End Get
        Set(Value As String)
            m_StartMonth = Value
        End Set
    End Property

    Public ReadOnly Property Old_StartMonth() As String
        Get
            Return o_StartMonth
        End Get
    End Property

    Public ReadOnly Property Touched_StartMonth() As Boolean
        Get
            Return Not (m_StartMonth = o_StartMonth)
        End Get
    End Property
    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property VatRegDate() As String
        Get
            Return m_VatRegDate
        End Get
        Set(Value As String)
            m_VatRegDate = Value
        End Set
    End Property

    Public ReadOnly Property Old_VatRegDate() As String
        Get
            Return o_VatRegDate
        End Get
    End Property

    Public ReadOnly Property Touched_VatRegDate() As Boolean
        Get
            Return Not (m_VatRegDate = o_VatRegDate)
        End Get
    End Property
    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property ClientType() As String
        Get
            Return m_ClientType
        End Get
        Set(Value As String)
            m_ClientType = Value
        End Set
    End Property

    Public ReadOnly Property Old_ClientType() As String
        Get
            Return o_ClientType
        End Get
    End Property

    Public ReadOnly Property Touched_ClientType() As Boolean
        Get
            Return Not (m_ClientType = o_ClientType)
        End Get
    End Property

    ''' <summary>
    ''' this is the record InvID
    ''' </summary>
    ''' <remarks>
    ''' defined in database as char(8) NOT NULL
    ''' </remarks>
    Public Property InvID() As String
        Get
            Return m_InvID
        End Get
        Set(Value As String)
            m_InvID = Value
        End Set
    End Property

    Public ReadOnly Property Old_InvID() As String
        Get
            Return o_InvID
        End Get
    End Property

    Public ReadOnly Property Touched_InvID() As Boolean
        Get
            Return Not (m_InvID = o_InvID)
        End Get
    End Property
    ''' <summary>
    ''' Constructor to _not_ run test mode.
    ''' </summary>
    ''' <remarks>This constructor sets
    ''' "DoNotSubmit" = True to prevent it inadvertantly submitting
    ''' data frames
    ''' </remarks>
    Public Sub New()
        ' A new instance always starts empty, with ID 0, DoNotSubmit True and nothing touched.
        Me.InitNew(False)
    End Sub

    ''' <summary>
    ''' Constructor with a test mode flag.
    ''' </summary>
    ''' <param name="TestMode">Passed on to InitNew().</param>
    Public Sub New(ByVal TestMode As Boolean)
        ' This gives the same starting state as the parameterless constructor, because InitNew
        ' does not branch on the flag.
        Me.InitNew(TestMode)
    End Sub


    ''' <summary>
    ''' Blank means the record has no positive ID and every string field is empty. DoNotSubmit is
    ''' not counted, so a record whose only change is that flag still reads as blank. The count is
    ''' only tested against zero, so one non-empty field is enough to make this False. For example,
    ''' ID 0 with CompanyName "A" and everything else empty gives False.
    ''' </summary>
    Public ReadOnly Property IsBlank(Optional ByVal TestMode As Boolean = False) As Boolean
        Get
            Dim c As Integer = 0
            Dim Rtn As Boolean = True

            ' A positive ID marks the record as blank-free regardless of its fields. An ID of zero
            ' or below falls through to the field count, so a negative ID with empty fields still
            ' reads as blank.
            If m_ID > 0 Then
                Rtn = False
            Else
                If m_ID > 0 Then c = c + 1
                If m_CompanyName <> "" Then c = c + 1
                If m_ContactTtl <> "" Then c = c + 1
                If m_ContactFore1 <> "" Then c = c + 1
                If m_ContactFore2 <> "" Then c = c + 1
                If m_ContactSur <> "" Then c = c + 1
                If m_contactTelNo <> "" Then c = c + 1
                If m_CompanyAddress1 <> "" Then c = c + 1
                If m_CompanyAddress2 <> "" Then c = c + 1
                If m_CompanyAddress3 <> "" Then c = c + 1
                If m_CompanyAddress4 <> "" Then c = c + 1
                If m_CompanyPostcode <> "" Then c = c + 1
                If m_BranchCode <> "" Then c = c + 1
                If m_BranchPostCode <> "" Then c = c + 1
                If m_VRN <> "" Then c = c + 1
                If m_ImpFileLoc <> "" Then c = c + 1
                If m_encPrincPlaceOfBus <> "" Then c = c + 1
                If m_flatRate <> "" Then c = c + 1
                If m_cashAcc <> "" Then c = c + 1
                If m_retailSchm <> "" Then c = c + 1
                If m_marginSchm <> "" Then c = c + 1
                If m_partialExmpt <> "" Then c = c + 1
                If m_goldSpecAccShm <> "" Then c = c + 1
                If m_sndrID <> "" Then c = c + 1
                If m_InActive <> "" Then c = c + 1
                If m_ReportPeriod <> "" Then c = c + 1
                If m_StartMonth <> "" Then c = c + 1
                If m_VatRegDate <> "" Then c = c + 1
                If m_ClientType <> "" Then c = c + 1
                If m_InvID <> "" Then c = c + 1
                If c > 0 Then Rtn = False
            End If

            Return Rtn
        End Get
    End Property


    ''' <summary>
    ''' Public method InitNew, to initialise all members ready for a new record
    ''' and neccassary for a restart (after Save and Submit)
    ''' </summary>
    ''' <param name="TestMode">Not used.</param>
    Public Sub InitNew(Optional ByVal TestMode As Boolean = False)
        ' Clear resets every field and records the blanks as originals. After this call the record
        ' is empty, has ID 0 and reports no field as touched.
        Clear() ' clear down all fields, also does SetOrigs
		' Clear has already set this flag, but it is set again here so that a new record is always
		' blocked even if Clear changes. SetOrigs must follow this assignment. Otherwise
		' Old_DoNotSubmit would differ and the new record would report DoNotSubmit as touched.
		m_DoNotSubmit = True ' for safety reasons
		SetOrigs()
    End Sub

    ''' <summary>
    ''' Public method Clear, to reset all members to their blank values
    ''' </summary>
    Public Sub Clear()
        ' An ID of 0 is what IsBlank and callers see as a record not yet stored. Any positive ID
        ' makes IsBlank return False.
        m_ID = 0
		m_CompanyName = ""
		m_ContactTtl = ""
		m_ContactFore1 = ""
		m_ContactFore2 = ""
		m_ContactSur = ""
		m_contactTelNo = ""
		m_CompanyAddress1 = ""
		m_CompanyAddress2 = ""
		m_CompanyAddress3 = ""
		m_CompanyAddress4 = ""
		m_CompanyPostcode = ""
		m_BranchCode = ""
		m_BranchPostCode = ""
		m_VRN = ""
		m_ImpFileLoc = ""
		' A cleared record is blocked from submission rather than open, so a record reset and then
		' saved cannot be submitted until the flag is turned off deliberately.
		m_DoNotSubmit = True
		m_encPrincPlaceOfBus = ""
		m_flatRate = ""
		m_cashAcc = ""
		m_retailSchm = ""
		m_marginSchm = ""
		m_partialExmpt = ""
		m_goldSpecAccShm = ""
		m_sndrID = ""
		m_InActive = ""
		m_ReportPeriod = ""
		m_StartMonth = ""
		m_VatRegDate = ""
		m_ClientType = ""
		m_InvID = ""
		' Running SetOrigs here makes every Touched property False straight after a clear. Code
		' that then assigns loaded values must call SetOrigs again. Otherwise each loaded field
		' still compares against the cleared blanks and reads as touched.
		Me.SetOrigs() ' set origional variables to be equal to data states
    End Sub

    ''' <summary>
    ''' Write the original Value of each field into the oldname for comparison with subsequent changes
    ''' </summary>
    ''' <remarks>
    ''' The Touched properties return true or false based upon difference
    ''' between old values and new values for each of these public elements
    ''' </remarks>
	Public Sub SetOrigs()
		' Every m_ field needs a line here. A field left out keeps its old original, so its
		' Touched property would compare against a stale value. The order of these assignments
		' does not matter because each pair is independent.
		o_ID = m_ID
		o_CompanyName = m_CompanyName

		o_ContactTtl = m_ContactTtl

		o_ContactFore1 = m_ContactFore1

		o_ContactFore2 = m_ContactFore2

		o_ContactSur = m_ContactSur

		o_contactTelNo = m_contactTelNo

		o_CompanyAddress1 = m_CompanyAddress1

		o_CompanyAddress2 = m_CompanyAddress2

		o_CompanyAddress3 = m_CompanyAddress3

		o_CompanyAddress4 = m_CompanyAddress4

		o_CompanyPostcode = m_CompanyPostcode

		o_DoNotSubmit = m_DoNotSubmit
        o_BranchCode = m_BranchCode
        o_BranchPostCode = m_BranchPostCode
        o_ImpFileLoc = m_ImpFileLoc
        o_VRN = m_VRN
        o_encPrincPlaceOfBus = m_encPrincPlaceOfBus
        o_flatRate = m_flatRate
        o_cashAcc = m_cashAcc
        o_retailSchm = m_retailSchm
        o_marginSchm = m_marginSchm
        o_partialExmpt = m_partialExmpt
        o_goldSpecAccShm = m_goldSpecAccShm
        o_sndrID = m_sndrID
        o_InActive = m_InActive
        o_StartMonth = m_StartMonth
        o_ReportPeriod = m_ReportPeriod
        o_VatRegDate = m_VatRegDate

        o_ClientType = m_ClientType
		o_InvID = m_InvID

    End Sub

End Class
