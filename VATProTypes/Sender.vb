''' <summary>
''' One sender (agent) as the API lists it to the calling program: its external reference, name and
''' whether HMRC has authorised it. Set once by the constructor.
''' </summary>
Public Class Sender
    Protected m_ExtRef As String
    Protected m_SenderName As String
    Protected m_HMRCAuth As Boolean

    Public Sub New(ByVal fExtRef As String, ByVal fSenderName As String, ByVal fHMRCAuth As Boolean)
        m_ExtRef = fExtRef
        m_SenderName = fSenderName
        m_HMRCAuth = fHMRCAuth
    End Sub

    Public ReadOnly Property ExtRef As String
        Get
            Return m_ExtRef
        End Get
    End Property

    Public ReadOnly Property SenderName As String
        Get
            Return m_SenderName
        End Get
    End Property

    Public ReadOnly Property HMRCAuth As Boolean
        Get
            Return m_HMRCAuth
        End Get
    End Property
End Class
