''' <summary>
''' The three values are set once by the constructor and are read-only to outside callers. They are
''' stored exactly as passed, including Nothing.
''' </summary>
Public Class ImportLocs
    '
    '   Class for import VR ID, Path and VRN Nr.
    '   developed for VAT admin processing
    '
    Protected m_vrID As Long
    Protected m_Path As String
    Protected m_VRN As String

    Public ReadOnly Property vrID As Long
        Get
            Return m_vrID
        End Get
    End Property

    Public ReadOnly Property Path As String
        Get
            Return m_Path
        End Get
    End Property

    Public ReadOnly Property VRN As String
        Get
            Return m_VRN
        End Get
    End Property

    Public Sub New(f_vrID As Long,
                   f_Path As String,
                   f_VRN As String)
        '   set up structure
        m_vrID = f_vrID
        m_Path = f_Path
        m_VRN = f_VRN
    End Sub

End Class
