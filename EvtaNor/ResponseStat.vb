''' <summary>
''' Holds the outcome of a request. The constructor sets the message, an integer code, the raw error
''' message and error code, a web-exception flag and a headers string. CorrID, RecID, TimeStamp,
''' Signature, Location and Headers can be set afterwards. ErrMsg puts "(code): " before the error
''' message only when the error code is non-empty. For example, code "E1" with message "bad" gives
''' "(E1): bad", while a Nothing or empty code gives just "bad", because Visual Basic string
''' comparison treats Nothing as "". API_ErrMsg and API_ErrCode return the raw values without that
''' formatting. The fields are Protected, so derived classes can assign them directly.
''' </summary>
Public Class ResponseStat
    Protected m_msg As String
    Protected m_Code As Integer
    Protected m_ErrMsg As String
    Protected m_ErrCode As String
    Protected m_IsWE As Boolean
    Protected m_CorrID As String
    Protected m_RecID As String
    Protected m_TimeStamp As String
    Protected m_Signature As String
    Protected m_Location As String

    Protected m_Hdrs As String

    Public ReadOnly Property WebExcErr As Boolean
        Get
            Return m_IsWE
        End Get
    End Property
    Public ReadOnly Property Msg As String
        Get
            Return m_msg
        End Get
    End Property
    Public ReadOnly Property Code As Integer
        Get
            Return m_Code
        End Get
    End Property

    Public Property CorrID As String
        Get
            Return m_CorrID
        End Get
        Set(ByVal Value As String)
            m_CorrID = Value
        End Set
    End Property
    Public Property RecID As String
        Get
            Return m_RecID
        End Get
        Set(ByVal Value As String)
            m_RecID = Value
        End Set
    End Property

    Public Property TimeStamp As String
        Get
            Return m_TimeStamp
        End Get
        Set(ByVal Value As String)
            m_TimeStamp = Value
        End Set
    End Property
    Public Property Signature As String
        Get
            Return m_Signature
        End Get
        Set(ByVal Value As String)
            m_Signature = Value
        End Set
    End Property
    Public Property Location As String
        Get
            Return m_Location
        End Get
        Set(ByVal Value As String)
            m_Location = Value
        End Set
    End Property

    Public Property Headers As String
        Get
            Return m_Hdrs
        End Get
        Set(ByVal Value As String)
            m_Hdrs = Value
        End Set
    End Property

    Public ReadOnly Property ErrMsg As String
        Get
            Dim Strt As String = ""
            If m_ErrCode <> "" Then Strt = "(" & m_ErrCode & "): "
            Return Strt & m_ErrMsg
        End Get
    End Property
    Public ReadOnly Property API_ErrMsg As String
        Get
            Return m_ErrMsg
        End Get
    End Property
    Public ReadOnly Property API_ErrCode As String
        Get
            Return m_ErrCode
        End Get
    End Property


    Public Sub New(f_msg As String, f_Code As Integer, f_ErrMsg As String, f_ErrCode As String, f_IsWE As Boolean, fHdrs As String)
        m_msg = f_msg
        m_Code = f_Code
        m_ErrMsg = f_ErrMsg
        m_ErrCode = f_ErrCode
        m_IsWE = f_IsWE
        m_Hdrs = fHdrs
    End Sub
End Class
