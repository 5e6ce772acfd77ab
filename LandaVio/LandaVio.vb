Imports LandaVioClass.EncryptDecrypt
Imports VATProTypes

#Region "VATReg Record"
''' <summary>
''' These are plain public fields. No originals are kept, so this record cannot report which fields
''' changed.
''' </summary>
Public Class VATRegForSub
    ''' <summary>
    ''' ID is a Long and Clear sets it to 0; nothing in this class assigns any other value to it.
    ''' </summary>
    Public ID As Long
    Public CompanyName As String
    Public senderType As String
    Public SenderPassword As String
    Public SenderID As String
    Public ContactTtl As String
    Public ContactFore1 As String
    Public ContactFore2 As String
    Public ContactSur As String
    Public contactTelNo As String
    Public CompanyAddress1 As String
    Public CompanyAddress2 As String
    Public CompanyAddress3 As String
    Public CompanyAddress4 As String
    Public CompanyPostcode As String
    ''' <summary>
    ''' Clear sets this to True as well as InitNew, so a record reset by calling Clear alone is also
    ''' held back until code sets the flag to False.
    ''' </summary>
    Public DoNotSubmit As Boolean
    Public BranchCode As String
    Public BranchPostCode As String
    Public VRN As String
    Public ImpFileLoc As String

    ''' <summary>
    ''' The value is rebuilt on every read from the title, first forename and surname fields, so
    ''' changing any of those fields changes Contact at once; it has no setter of its own.
    ''' </summary>
    Public ReadOnly Property Contact As String
        Get
            ' Starting from "" is what stops the first non-empty part from getting a leading
            ' space.
            Dim myContact As String = ""
            ' A space is added only when both the text so far and the next part are non-empty. So
            ' title "", forename "Ann" and surname "Lee" give "Ann Lee", with no leading or
            ' doubled spaces.
            myContact = myContact & (IIf(myContact <> "" And ContactTtl <> "", " ", "")) & ContactTtl
            ' A field set to Nothing rather than "" gives the same result, because VB's <> and &
            ' both treat a Nothing string as empty.
            myContact = myContact & (IIf(myContact <> "" And ContactFore1 <> "", " ", "")) & ContactFore1
            myContact = myContact & (IIf(myContact <> "" And ContactSur <> "", " ", "")) & ContactSur
            Return myContact
        End Get
    End Property
    ''' <summary>
    ''' Rebuilt on each read from the four address lines only, so it always reflects their current
    ''' values; it has no setter.
    ''' </summary>
    Public ReadOnly Property Address As String
        Get
            Dim myAddress As String = ""

            ' Lines are joined with CR LF, and empty lines are skipped. So address lines "1 High
            ' St", "", "Town" and "" give two lines with no blank line between them.
            myAddress = myAddress & (IIf(myAddress <> "" And CompanyAddress1 <> "", vbCrLf, "")) & CompanyAddress1
            myAddress = myAddress & (IIf(myAddress <> "" And CompanyAddress2 <> "", vbCrLf, "")) & CompanyAddress2
            myAddress = myAddress & (IIf(myAddress <> "" And CompanyAddress3 <> "", vbCrLf, "")) & CompanyAddress3
            myAddress = myAddress & (IIf(myAddress <> "" And CompanyAddress4 <> "", vbCrLf, "")) & CompanyAddress4
            Return myAddress
        End Get
    End Property

    ''' <summary>
    ''' Both constructors end in InitNew, so every new record is cleared and has DoNotSubmit set to
    ''' True.
    ''' </summary>
    Sub New()
        InitNew(False)
    End Sub

    Sub New(TestMode As Boolean)
        InitNew(TestMode)
    End Sub

    Sub InitNew(Optional TestMode As Boolean = False)
        Clear()
        ' A new record starts with DoNotSubmit set to True. It stays excluded from submission
        ' until code sets the flag to False.
        DoNotSubmit = True
    End Sub

    ''' <summary>
    ''' Every text field is set to "" rather than left as Nothing, so code that reads a cleared
    ''' record gets empty strings throughout.
    ''' </summary>
    Sub Clear()
        ID = 0
        CompanyName = ""
        senderType = ""
        SenderPassword = ""
        SenderID = ""
        ContactTtl = ""
        ContactFore1 = ""
        ContactFore2 = ""
        ContactSur = ""
        contactTelNo = ""
        CompanyAddress1 = ""
        CompanyAddress2 = ""
        CompanyAddress3 = ""
        CompanyAddress4 = ""
        CompanyPostcode = ""
        BranchCode = ""
        BranchPostCode = ""
        VRN = ""
        ImpFileLoc = ""
        DoNotSubmit = True
    End Sub
End Class
#End Region
    ''' <summary>
    ''' Each field has a current value (m_), an original value (o_), a read-only Old_ view of the
    ''' original and a Touched_ flag that compares the two. Adding a field needs all four.
    ''' </summary>
    Public Class SenderRec
    ''' <summary>
    ''' Each field is a pair: the m_ member is what the property setter writes, and the o_ member
    ''' changes only inside SetOrigs.
    ''' </summary>
    Protected m_sndrID As Long
    Protected o_sndrID As Long
    Protected m_SenderName As String
    Protected o_SenderName As String
    Protected m_HMRCAuth As String
    Protected o_HMRCAuth As String
    Protected m_encSenderPassword As String
    Protected o_encSenderPassword As String
    Protected m_encSenderID As String
    Protected o_encSenderID As String
    Protected m_SenderType As String
    Protected o_SenderType As String
    Protected m_AccessToken As String
    Protected o_AccessToken As String
    Protected m_RefreshToken As String
    Protected o_RefreshToken As String
    Protected m_ExpDateUTC As String
    Protected o_ExpDateUTC As String
    Protected m_AuthDate As String
    Protected o_AuthDate As String
    Protected m_ExtRef As String
    Protected o_ExtRef As String
    Protected m_ARN As String
    Protected o_ARN As String


    ''' <summary>
    ''' The setter writes only the current value. After SetOrigs, setting 0 to 5 makes
    ''' Touched_sndrID True, and setting it back to 0 makes it False again, since only the two
    ''' values are compared.
    ''' </summary>
    Public Property sndrID As Long
        Get
            Return m_sndrID
        End Get
        Set(value As Long)
            m_sndrID = value
        End Set
    End Property

    ''' <summary>
    ''' Returns the value captured by the most recent SetOrigs call, which Clear and InitNew both
    ''' make.
    ''' </summary>
    Public ReadOnly Property Old_sndrID As Long
        Get
            Return o_sndrID
        End Get
    End Property

    ''' <summary>
    ''' This is a numeric comparison. With original 0 and current 0 it is False, and with original 0
    ''' and current 12 it is True.
    ''' </summary>
    Public ReadOnly Property Touched_sndrID() As Boolean
        Get
            Return (o_sndrID <> m_sndrID)
        End Get
    End Property

    Public Property SenderName As String
        Get
            Return m_SenderName
        End Get
        Set(value As String)
            m_SenderName = value
        End Set
    End Property

    Public ReadOnly Property Old_SenderName As String
        Get
            Return o_SenderName
        End Get
    End Property

    ''' <summary>
    ''' VB string comparison treats Nothing and "" as equal, so changing a field between Nothing and
    ''' "" does not count as touched.
    ''' </summary>
    Public ReadOnly Property Touched_SenderName() As Boolean
        Get
            Return o_SenderName <> m_SenderName
        End Get
    End Property

    Public Property HMRCAuth As String
        Get
            Return m_HMRCAuth
        End Get
        Set(value As String)
            m_HMRCAuth = value
        End Set
    End Property

    Public ReadOnly Property Old_HMRCAuth As String
        Get
            Return o_HMRCAuth
        End Get
    End Property

    Public ReadOnly Property Touched_HMRCAuth() As Boolean
        Get
            Return o_HMRCAuth <> m_HMRCAuth
        End Get
    End Property

    ''' <summary>
    ''' The value is stored and compared exactly as given; no code in this class encrypts or
    ''' decrypts it.
    ''' </summary>
    Public Property encSenderPassword As String
        Get
            Return m_encSenderPassword
        End Get
        Set(value As String)
            m_encSenderPassword = value
        End Set
    End Property

    Public ReadOnly Property Old_encSenderPassword As String
        Get
            Return o_encSenderPassword
        End Get
    End Property

    Public ReadOnly Property Touched_encSenderPassword() As Boolean
        Get
            Return o_encSenderPassword <> m_encSenderPassword
        End Get
    End Property

    Public Property encSenderID As String
        Get
            Return m_encSenderID
        End Get
        Set(value As String)
            m_encSenderID = value
        End Set
    End Property

    Public ReadOnly Property Old_encSenderID As String
        Get
            Return o_encSenderID
        End Get
    End Property

    Public ReadOnly Property Touched_encSenderID() As Boolean
        Get
            Return o_encSenderID <> m_encSenderID
        End Get
    End Property

    Public Property SenderType As String
        Get
            Return m_SenderType
        End Get
        Set(value As String)
            m_SenderType = value
        End Set
    End Property

    Public ReadOnly Property Old_SenderType As String
        Get
            Return o_SenderType
        End Get
    End Property

    Public ReadOnly Property Touched_SenderType() As Boolean
        Get
            Return o_SenderType <> m_SenderType
        End Get
    End Property

    Public Property AccessToken As String
        Get
            Return m_AccessToken
        End Get
        Set(value As String)
            m_AccessToken = value
        End Set
    End Property

    Public ReadOnly Property Old_AccessToken As String
        Get
            Return o_AccessToken
        End Get
    End Property

    Public ReadOnly Property Touched_AccessToken() As Boolean
        Get
            Return o_AccessToken <> m_AccessToken
        End Get
    End Property

    Public Property RefreshToken As String
        Get
            Return m_RefreshToken
        End Get
        Set(value As String)
            m_RefreshToken = value
        End Set
    End Property

    Public ReadOnly Property Old_RefreshToken As String
        Get
            Return o_RefreshToken
        End Get
    End Property

    Public ReadOnly Property Touched_RefreshToken() As Boolean
        Get
            Return o_RefreshToken <> m_RefreshToken
        End Get
    End Property

    ''' <summary>
    ''' Held as text, so Touched_ExpDateUTC compares strings. Two texts that name the same moment in
    ''' different formats count as a change.
    ''' </summary>
    Public Property ExpDateUTC As String
        Get
            Return m_ExpDateUTC
        End Get
        Set(value As String)
            m_ExpDateUTC = value
        End Set
    End Property

    Public ReadOnly Property Old_ExpDateUTC As String
        Get
            Return o_ExpDateUTC
        End Get
    End Property

    Public ReadOnly Property Touched_ExpDateUTC() As Boolean
        Get
            Return o_ExpDateUTC <> m_ExpDateUTC
        End Get
    End Property

    ''' <summary>
    ''' Like ExpDateUTC this is text, so it is only as comparable as the format the caller writes
    ''' into it.
    ''' </summary>
    Public Property AuthDate As String
        Get
            Return m_AuthDate
        End Get
        Set(value As String)
            m_AuthDate = value
        End Set
    End Property

    Public ReadOnly Property Old_AuthDate As String
        Get
            Return o_AuthDate
        End Get
    End Property

    Public ReadOnly Property Touched_AuthDate() As Boolean
        Get
            Return o_AuthDate <> m_AuthDate
        End Get
    End Property

    Public Property ExtRef As String
        Get
            Return m_ExtRef
        End Get
        Set(value As String)
            m_ExtRef = value
        End Set
    End Property

    Public ReadOnly Property Old_ExtRef As String
        Get
            Return o_ExtRef
        End Get
    End Property

    Public ReadOnly Property Touched_ExtRef() As Boolean
        Get
            Return o_ExtRef <> m_ExtRef
        End Get
    End Property

    Public Property ARN As String
        Get
            Return m_ARN
        End Get
        Set(value As String)
            m_ARN = value
        End Set
    End Property

    Public ReadOnly Property Old_ARN As String
        Get
            Return o_ARN
        End Get
    End Property

    ''' <summary>
    ''' The operands are the other way round from most Touched_ properties, but &lt;&gt; gives the
    ''' same result either way.
    ''' </summary>
    Public ReadOnly Property Touched_ARN() As Boolean
        Get
            Return (m_ARN <> o_ARN)
        End Get
    End Property

    ''' <summary>
    ''' A new record is blank, and no Touched_ property is True, until a setter is used.
    ''' </summary>
    Sub New()
        InitNew(False)
    End Sub

    Sub New(TestMode As Boolean)
        InitNew(TestMode)
    End Sub

    ''' <summary>
    ''' Only current values are checked, never the originals. A record that was loaded and then had
    ''' every field set to "" or 0 is blank, even though its Touched_ flags are True.
    ''' </summary>
    Public ReadOnly Property IsBlank(Optional TestMode As Boolean = False) As Boolean
        Get
            ' This count is compared only with zero, so the number of filled fields does not
            ' matter beyond that.
            Dim TestCount As Integer = 0

            IsBlank = True
            ' A positive sender ID alone makes the record non-blank. With an ID of 0 or less, the
            ' record is non-blank only if at least one text field is non-empty. For example, ID -1
            ' with every field "" is blank.
            If m_sndrID > 0 Then
                IsBlank = False

            Else
                If m_sndrID > 0 Then TestCount += 1
                If m_SenderName <> "" Then TestCount += 1
                If m_HMRCAuth <> "" Then TestCount += 1
                If m_encSenderPassword <> "" Then TestCount += 1
                If m_encSenderID <> "" Then TestCount += 1
                If m_SenderType <> "" Then TestCount += 1
                If m_AccessToken <> "" Then TestCount += 1
                If m_RefreshToken <> "" Then TestCount += 1
                If m_ExpDateUTC <> "" Then TestCount += 1
                If m_AuthDate <> "" Then TestCount += 1
                If m_ExtRef <> "" Then TestCount += 1
                If m_ARN <> "" Then TestCount += 1


                If TestCount > 0 Then
                    IsBlank = False
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Once this returns, every current value is at its default, the originals match them, IsBlank
    ''' is True and no Touched_ property reports a change.
    ''' </summary>
    Sub InitNew(Optional TestMode As Boolean = False)
        Clear()
        SetOrigs()
    End Sub

    ''' <summary>
    ''' sndrID goes back to 0, so IsBlank cannot use the ID shortcut and falls back to checking the
    ''' text fields, which are all "" here.
    ''' </summary>
    Sub Clear()
        m_sndrID = 0
        m_SenderName = ""
        m_HMRCAuth = ""
        m_encSenderPassword = ""
        m_encSenderID = ""
        m_SenderType = ""
        m_AccessToken = ""
        m_RefreshToken = ""
        m_ExpDateUTC = ""
        m_AuthDate = ""
        m_ExtRef = ""
        m_ARN = ""

        ' The originals are reset to the cleared values, so right after Clear no Touched_ property
        ' reports a change.
        SetOrigs()
    End Sub

    ''' <summary>
    ''' This copies every current value into its original. Call it after loading or saving a record,
    ''' so that Touched_ reports only edits made since then. Each new field needs a line here, in
    ''' Clear and in IsBlank.
    ''' </summary>
    Sub SetOrigs()
        o_sndrID = m_sndrID
        o_SenderName = m_SenderName
        o_HMRCAuth = m_HMRCAuth
        o_encSenderPassword = m_encSenderPassword
        o_encSenderID = m_encSenderID
        o_SenderType = m_SenderType
        o_AccessToken = m_AccessToken
        o_RefreshToken = m_RefreshToken
        o_ExpDateUTC = m_ExpDateUTC
        o_AuthDate = m_AuthDate
        o_ExtRef = m_ExtRef
        o_ARN = m_ARN
    End Sub
End Class

''' <summary>
''' This uses the same current and original scheme as SenderRec. Every field except subID is text,
''' including IDs and yes or no flags.
''' </summary>
Public Class SubRec
    ''' <summary>
    ''' subID is the only numeric field. IsBlank counts it only when it is greater than 0.
    ''' </summary>
    Protected m_subID As Long
    Protected o_subID As Long
    Protected m_vatRetID As String
    Protected o_vatRetID As String
    Protected m_VRN As String
    Protected o_VRN As String
    Protected m_vatRegID As String
    Protected o_vatRegID As String

    ''' <summary>
    ''' Here sndrID is text, while in SenderRec it is a Long. Code that moves it between the two
    ''' records converts it implicitly.
    ''' </summary>
    Protected m_sndrID As String
    Protected o_sndrID As String
    Protected m_SenderName As String
    Protected o_SenderName As String
    Protected m_CorrID As String
    Protected o_CorrID As String
    Protected m_RecID As String
    Protected o_RecID As String
    Protected m_TimeStamp As String
    Protected o_TimeStamp As String
    Protected m_Signature As String
    Protected o_Signature As String
    Protected m_ErrorMsg As String
    Protected o_ErrorMsg As String
    Protected m_IsSuccess As String
    Protected o_IsSuccess As String
    Protected m_IsTest As String
    Protected o_IsTest As String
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
    Protected m_RecFile As String
    Protected o_RecFile As String

    ''' <summary>
    ''' The setter changes only the current value. With original 0, setting 3 makes Touched_subID
    ''' True.
    ''' </summary>
    Public Property subID As Long
        Get
            Return m_subID
        End Get
        Set(value As Long)
            m_subID = value
        End Set
    End Property

    Public ReadOnly Property Old_subID As Long
        Get
            Return o_subID
        End Get
    End Property

    Public ReadOnly Property Touched_subID() As Boolean
        Get
            Return (o_subID <> m_subID)
        End Get
    End Property

    ''' <summary>
    ''' Text, so the Long passed to the API constructors ends up here in its string form.
    ''' </summary>
    Public Property vatRetID As String
        Get
            Return m_vatRetID
        End Get
        Set(value As String)
            m_vatRetID = value
        End Set
    End Property

    Public ReadOnly Property Old_vatRetID As String
        Get
            Return o_vatRetID
        End Get
    End Property

    Public ReadOnly Property Touched_vatRetID() As Boolean
        Get
            Return o_vatRetID <> m_vatRetID
        End Get
    End Property

    Public Property VRN As String
        Get
            Return m_VRN
        End Get
        Set(value As String)
            m_VRN = value
        End Set
    End Property

    Public ReadOnly Property Old_VRN As String
        Get
            Return o_VRN
        End Get
    End Property

    Public ReadOnly Property Touched_VRN() As Boolean
        Get
            Return o_VRN <> m_VRN
        End Get
    End Property

    Public Property vatRegID As String
        Get
            Return m_vatRegID
        End Get
        Set(value As String)
            m_vatRegID = value
        End Set
    End Property

    Public ReadOnly Property Old_vatRegID As String
        Get
            Return o_vatRegID
        End Get
    End Property

    Public ReadOnly Property Touched_vatRegID() As Boolean
        Get
            Return o_vatRegID <> m_vatRegID
        End Get
    End Property

    ''' <summary>
    ''' Being text, Touched_sndrID compares characters rather than numbers, so "7" against "07"
    ''' counts as touched even though Val gives 7 for both.
    ''' </summary>
    Public Property sndrID As String
        Get
            Return m_sndrID
        End Get
        Set(value As String)
            m_sndrID = value
        End Set
    End Property

    Public ReadOnly Property Old_sndrID As String
        Get
            Return o_sndrID
        End Get
    End Property

    Public ReadOnly Property Touched_sndrID() As Boolean
        Get
            Return o_sndrID <> m_sndrID
        End Get
    End Property

    Public Property SenderName As String
        Get
            Return m_SenderName
        End Get
        Set(value As String)
            m_SenderName = value
        End Set
    End Property

    Public ReadOnly Property Old_SenderName As String
        Get
            Return o_SenderName
        End Get
    End Property

    Public ReadOnly Property Touched_SenderName() As Boolean
        Get
            Return o_SenderName <> m_SenderName
        End Get
    End Property

    Public Property CorrID As String
        Get
            Return m_CorrID
        End Get
        Set(value As String)
            m_CorrID = value
        End Set
    End Property

    Public ReadOnly Property Old_CorrID As String
        Get
            Return o_CorrID
        End Get
    End Property

    Public ReadOnly Property Touched_CorrID() As Boolean
        Get
            Return o_CorrID <> m_CorrID
        End Get
    End Property

    Public Property RecID As String
        Get
            Return m_RecID
        End Get
        Set(value As String)
            m_RecID = value
        End Set
    End Property

    Public ReadOnly Property Old_RecID As String
        Get
            Return o_RecID
        End Get
    End Property

    Public ReadOnly Property Touched_RecID() As Boolean
        Get
            Return o_RecID <> m_RecID
        End Get
    End Property

    ''' <summary>
    ''' Set only by the API constructors in this class. Once set, a later edit is reported by
    ''' Touched_TimeStamp because the comparison is done as text.
    ''' </summary>
    Public Property TimeStamp As String
        Get
            Return m_TimeStamp
        End Get
        Set(value As String)
            m_TimeStamp = value
        End Set
    End Property

    Public ReadOnly Property Old_TimeStamp As String
        Get
            Return o_TimeStamp
        End Get
    End Property

    Public ReadOnly Property Touched_TimeStamp() As Boolean
        Get
            Return o_TimeStamp <> m_TimeStamp
        End Get
    End Property

    Public Property Signature As String
        Get
            Return m_Signature
        End Get
        Set(value As String)
            m_Signature = value
        End Set
    End Property

    Public ReadOnly Property Old_Signature As String
        Get
            Return o_Signature
        End Get
    End Property

    Public ReadOnly Property Touched_Signature() As Boolean
        Get
            Return o_Signature <> m_Signature
        End Get
    End Property

    Public Property ErrorMsg As String
        Get
            Return m_ErrorMsg
        End Get
        Set(value As String)
            m_ErrorMsg = value
        End Set
    End Property

    Public ReadOnly Property Old_ErrorMsg As String
        Get
            Return o_ErrorMsg
        End Get
    End Property

    Public ReadOnly Property Touched_ErrorMsg() As Boolean
        Get
            Return o_ErrorMsg <> m_ErrorMsg
        End Get
    End Property

    ''' <summary>
    ''' The scheme fields from here to goldSpecAccShm are copied as text by the API_VATRetData
    ''' constructor and are left "" by the API_AuthAgent constructor.
    ''' </summary>
    Public Property flatRate As String
        Get
            Return m_flatRate
        End Get
        Set(value As String)
            m_flatRate = value
        End Set
    End Property

    Public ReadOnly Property Old_flatRate As String
        Get
            Return o_flatRate
        End Get
    End Property

    Public ReadOnly Property Touched_flatRate() As Boolean
        Get
            Return m_flatRate <> o_flatRate
        End Get
    End Property

    Public Property cashAcc As String
        Get
            Return m_cashAcc
        End Get
        Set(value As String)
            m_cashAcc = value
        End Set
    End Property

    Public ReadOnly Property Old_cashAcc As String
        Get
            Return o_cashAcc
        End Get
    End Property

    Public ReadOnly Property Touched_cashAcc() As Boolean
        Get
            Return m_cashAcc <> o_cashAcc
        End Get
    End Property

    Public Property retailSchm As String
        Get
            Return m_retailSchm
        End Get
        Set(value As String)
            m_retailSchm = value
        End Set
    End Property

    Public ReadOnly Property Old_retailSchm As String
        Get
            Return o_retailSchm
        End Get
    End Property

    Public ReadOnly Property Touched_retailSchm() As Boolean
        Get
            Return m_retailSchm <> o_retailSchm
        End Get
    End Property

    Public Property marginSchm As String
        Get
            Return m_marginSchm
        End Get
        Set(value As String)
            m_marginSchm = value
        End Set
    End Property

    Public ReadOnly Property Old_marginSchm As String
        Get
            Return o_marginSchm
        End Get
    End Property

    Public ReadOnly Property Touched_marginSchm() As Boolean
        Get
            Return m_marginSchm <> o_marginSchm
        End Get
    End Property

    Public Property partialExmpt As String
        Get
            Return m_partialExmpt
        End Get
        Set(value As String)
            m_partialExmpt = value
        End Set
    End Property

    Public ReadOnly Property Old_partialExmpt As String
        Get
            Return o_partialExmpt
        End Get
    End Property

    Public ReadOnly Property Touched_partialExmpt() As Boolean
        Get
            Return m_partialExmpt <> o_partialExmpt
        End Get
    End Property

    Public Property goldSpecAccShm As String
        Get
            Return m_goldSpecAccShm
        End Get
        Set(value As String)
            m_goldSpecAccShm = value
        End Set
    End Property

    Public ReadOnly Property Old_goldSpecAccShm As String
        Get
            Return o_goldSpecAccShm
        End Get
    End Property

    Public ReadOnly Property Touched_goldSpecAccShm() As Boolean
        Get
            Return m_goldSpecAccShm <> o_goldSpecAccShm
        End Get
    End Property

    ''' <summary>
    ''' Both API constructors set this to "No". Any other value comes from callers writing through
    ''' this setter.
    ''' </summary>
    Public Property IsSuccess As String
        Get
            Return m_IsSuccess
        End Get
        Set(value As String)
            m_IsSuccess = value
        End Set
    End Property

    Public ReadOnly Property Old_IsSuccess As String
        Get
            Return o_IsSuccess
        End Get
    End Property

    Public ReadOnly Property Touched_IsSuccess() As Boolean
        Get
            Return o_IsSuccess <> m_IsSuccess
        End Get
    End Property

    Public Property IsTest As String
        Get
            Return m_IsTest
        End Get
        Set(value As String)
            m_IsTest = value
        End Set
    End Property

    Public ReadOnly Property Old_IsTest As String
        Get
            Return o_IsTest
        End Get
    End Property

    Public ReadOnly Property Touched_IsTest() As Boolean
        Get
            Return o_IsTest <> m_IsTest
        End Get
    End Property

    ''' <summary>
    ''' RecFile is cleared and tracked like the other fields, but it has no part in IsBlank.
    ''' </summary>
    Public Property RecFile As String
        Get
            Return m_RecFile
        End Get
        Set(value As String)
            m_RecFile = value
        End Set
    End Property

    Public ReadOnly Property Old_RecFile As String
        Get
            Return o_RecFile
        End Get
    End Property

    Public ReadOnly Property Touched_RecFile() As Boolean
        Get
            Return m_RecFile <> o_RecFile
        End Get
    End Property

    ''' <summary>
    ''' Leaves every field at its default with the originals matching, so the record is blank and
    ''' untouched.
    ''' </summary>
    Sub New()
        InitNew()
    End Sub

    ''' <summary>
    ''' InitNew runs first and sets the originals to the empty defaults. Every field assigned
    ''' afterwards therefore shows Touched_ True unless the value it gets is "" (or 0 for subID).
    ''' For example, R.VRN "" leaves Touched_VRN False, while "123" makes it True.
    ''' </summary>
    Sub New(R As API_VATRetData, f_IsTest As Boolean, f_vrID As Long)
        InitNew()

        ' f_vrID is a Long converted to text, so 42 is stored as "42".
        vatRetID = f_vrID
        ' vatRegID is a text property, so whatever R.vrID holds is stored in its string form.
        vatRegID = R.vrID
        VRN = R.VRN
        ' Like vatRegID, sndrID is text here, and IsBlank later reads it with Val.
        sndrID = R.sndrID
        SenderName = R.SndrName

        ' Now is local time. In the format, the T is copied as is and "z" gives the hour offset
        ' with no padding or minutes, so the result ends in "+0" or "+1" rather than "+01:00". The
        ' ":" is the current culture's time separator.
        TimeStamp = Format(Now, "yyyy-MM-ddTHH:mm:ssz")
        ' The Boolean is stored as text, so IsTest holds "True" or "False". IsSuccess starts as
        ' "No", so the two flags use different words for yes and no.
        IsTest = f_IsTest
        ' Every record built from API data starts with IsSuccess as "No" and a non-empty
        ' TimeStamp, so IsBlank is always False for it.
        IsSuccess = "No"

        ' The scheme values are copied straight from R with no checking or mapping, so they keep
        ' whatever text R uses.
        flatRate = R.flatRate
        cashAcc = R.cashAcc
        retailSchm = R.retailSchm
        marginSchm = R.marginSchm
        partialExmpt = R.partialExmpt
        goldSpecAccShm = R.goldSpecAccShm
    End Sub

    ''' <summary>
    ''' This copies only identity, sender, timestamp and test flag. The scheme fields (flatRate to
    ''' goldSpecAccShm) stay "".
    ''' </summary>
    Sub New(R As API_AuthAgent, f_IsTest As Boolean, f_vrID As Long)
        ' Starts from a cleared record, the same as the other API constructor, so only the fields
        ' assigned below differ from the empty originals.
        InitNew()

        vatRetID = f_vrID
        vatRegID = R.vrID
        VRN = R.VRN
        sndrID = R.sndrID
        SenderName = R.SndrName

        ' The same format string as the API_VATRetData constructor, so stamps from both
        ' constructors have the same shape.
        TimeStamp = Format(Now, "yyyy-MM-ddTHH:mm:ssz")
        IsTest = f_IsTest
        IsSuccess = "No"

    End Sub

    ''' <summary>
    ''' RecFile is not counted here, so a record whose only non-empty field is RecFile is blank.
    ''' </summary>
    Public ReadOnly Property IsBlank(Optional TestMode As Boolean = False) As Boolean
        Get
            Dim TestCount As Integer = 0

            IsBlank = True
            ' Val reads only the leading number, so "12A" counts as 12. Empty or non-numeric text
            ' gives 0, and the record then falls through to the field count.
            If Val(m_sndrID) > 0 Then
                IsBlank = False

            Else
                ' This only runs when sndrID has no positive numeric value. For example, subID 4
                ' with sndrID "" gives a count of 1, so the record is non-blank.
                If m_subID > 0 Then TestCount += 1
                If m_vatRetID <> "" Then TestCount += 1
                If m_VRN <> "" Then TestCount += 1
                If m_vatRegID <> "" Then TestCount += 1
                If m_sndrID <> "" Then TestCount += 1
                If m_SenderName <> "" Then TestCount += 1
                If m_CorrID <> "" Then TestCount += 1
                If m_RecID <> "" Then TestCount += 1
                If m_TimeStamp <> "" Then TestCount += 1
                If m_Signature <> "" Then TestCount += 1
                If m_ErrorMsg <> "" Then TestCount += 1
                If m_IsSuccess <> "" Then TestCount += 1
                If m_IsTest <> "" Then TestCount += 1

                If m_flatRate <> "" Then TestCount += 1
                If m_cashAcc <> "" Then TestCount += 1
                If m_retailSchm <> "" Then TestCount += 1
                If m_marginSchm <> "" Then TestCount += 1
                If m_partialExmpt <> "" Then TestCount += 1
                If m_goldSpecAccShm <> "" Then TestCount += 1

                If TestCount > 0 Then
                    IsBlank = False
                End If
            End If
        End Get
    End Property

    ''' <summary>
    ''' Unlike SenderRec.InitNew, this takes no TestMode argument, and the constructors call it with
    ''' no arguments.
    ''' </summary>
    Sub InitNew()
        Clear()
        SetOrigs()
    End Sub

    ''' <summary>
    ''' Every text field goes back to "" and subID to 0. The SetOrigs at the end then makes the
    ''' originals match, so a cleared record reports no Touched_ changes.
    ''' </summary>
    Sub Clear()
        m_subID = 0

        m_vatRetID = ""
        m_VRN = ""
        m_vatRegID = ""

        m_sndrID = ""
        m_SenderName = ""
        m_CorrID = ""
        m_RecID = ""
        m_TimeStamp = ""
        m_Signature = ""
        m_ErrorMsg = ""
        m_IsTest = ""
        m_IsSuccess = ""

        m_flatRate = ""
        m_cashAcc = ""
        m_retailSchm = ""
        m_marginSchm = ""
        m_partialExmpt = ""
        m_goldSpecAccShm = ""

        m_RecFile = ""

        SetOrigs()
    End Sub

    ''' <summary>
    ''' Call this after loading or saving a record, so that Touched_ reports only edits made since
    ''' then. Adding a field needs a line here, in Clear and, unless it should be ignored like
    ''' RecFile, in IsBlank.
    ''' </summary>
    Sub SetOrigs()
        o_subID = m_subID
        o_vatRetID = m_vatRetID
        o_VRN = m_VRN
        o_vatRegID = m_vatRegID
        o_sndrID = m_sndrID
        o_SenderName = m_SenderName
        o_CorrID = m_CorrID
        o_RecID = m_RecID
        o_TimeStamp = m_TimeStamp
        o_Signature = m_Signature
        o_ErrorMsg = m_ErrorMsg
        o_IsSuccess = m_IsSuccess
        o_IsTest = m_IsTest

        o_flatRate = m_flatRate
        o_cashAcc = m_cashAcc
        o_retailSchm = m_retailSchm
        o_marginSchm = m_marginSchm
        o_partialExmpt = m_partialExmpt
        o_goldSpecAccShm = m_goldSpecAccShm
        ' RecFile is copied here like the other fields, so Touched_RecFile works even though
        ' IsBlank does not count it.
        o_RecFile = m_RecFile

    End Sub

End Class

''' <summary>
''' These are plain public fields with no original values or change tracking, unlike SubRec.
''' </summary>
Public Class SubResponse
    ''' <summary>
    ''' subID is the only numeric field. Every other field is text and starts as Nothing, because no
    ''' constructor or Clear sets it.
    ''' </summary>
    Public subID As Long
    Public vatRetID As String
    Public VRN As String

    Public CompanyName As String
    ''' <summary>
    ''' Period and due dates are kept as text with no parsing, so comparing them as dates needs a
    ''' conversion first.
    ''' </summary>
    Public periodEndDate As String
    Public periodStartDate As String
    Public returnDueDate As String

    Public CorrID As String
    Public RecID As String
    Public TimeStamp As String
    Public Signature As String
    Public ErrorMsg As String
    Public IsSuccess As String
    Public IsTest As String

    Public flatRate As String
    Public cashAcc As String
    Public retailSchm As String
    Public marginSchm As String
    Public partialExmpt As String
    Public goldSpecAccShm As String

    ''' <summary>
    ''' Fields from here to the end are not in SubRec, so data copied between the two classes can
    ''' only carry the fields they share.
    ''' </summary>
    Public processingDate As String
    Public PaymentIndicator As String
    Public formBundleNumber As String
    Public chargeRefNumber As String

    Public PeriodKey As String
    Public IsMTDSub As String
    Public PaytDueDate As String
    Public VATDecRef As String
    Public PaytNotNarr As String
    ''' <summary>
    ''' Held as text, so arithmetic on it needs an explicit conversion. A field left unset is
    ''' Nothing, which VB string comparison treats as "".
    ''' </summary>
    Public NetVATDue As String
    Public NilPaytInd As String
    Public RepaytInd As String
    Public DDColDate As String
    Public DDInstrStat As String
    Public AASBalPayt As String
    Public InfNotNarr As String

End Class

''' <summary>
''' A new instance has Ref and Desc as Nothing and Enabled as False, and no member of the class sets
''' defaults.
''' </summary>
Public Class ProcFuncsRec
    Public Ref As String
    Public Desc As String
    Public Enabled As Boolean
End Class
