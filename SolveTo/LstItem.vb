''' <summary>
''' Pairs a display name with either a numeric ID or a text reference, and ToString returns the name
''' so list controls show it. The numeric constructor also stores the ID as text in Ref, while the
''' text constructor leaves ID at 0.
''' </summary>
Public Class LstItem
    Protected m_Name As String
    Protected m_ID As Long
    Protected m_Ref As String
    Public ReadOnly Property Name() As String
        Get
            Return m_Name
        End Get
    End Property
    Public ReadOnly Property ID() As Long
        Get
            Return m_ID
        End Get
    End Property
    Public ReadOnly Property Ref() As String
        Get
            Return m_Ref
        End Get
    End Property

    Public Sub New(ByVal N As String, ByVal I As Long)
        m_Name = N
        m_ID = I
        m_Ref = CStr(I)
    End Sub
    Public Sub New(ByVal N As String, ByVal R As String)
        m_Name = N
        m_Ref = R
        m_ID = 0
    End Sub
    Public Overrides Function ToString() As String
        Return m_Name
    End Function
End Class
