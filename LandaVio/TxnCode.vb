''' <summary>
''' One transaction code (table TxnCodes). Each field has a current m_ value and an o_ original;
''' SetOrigs copies current into original, and Touched_ reports a difference since then.
''' </summary>
Public Class TxnCode
    ''' <summary>
    ''' The m_ fields hold the values the properties expose; the o_ fields hold the snapshot taken
    ''' by the last SetOrigs, which the Touched_ properties compare against.
    ''' </summary>
    Protected m_tcID As Long
    Protected o_tcID As Long
    Protected m_tcRef As String
    Protected o_tcRef As String
    Protected m_tcDesc As String
    Protected o_tcDesc As String
    Protected m_tcAltRef As String
    Protected o_tcAltRef As String
    Protected m_tcNotes As String
    Protected o_tcNotes As String
    Protected m_tcVATRetEntry As String
    Protected o_tcVATRetEntry As String

    Public Property tcID As Long
        Get
            Return m_tcID
        End Get
        Set(value As Long)
            m_tcID = value
        End Set
    End Property

    Public Property tcRef As String
        Get
            Return m_tcRef
        End Get
        Set(value As String)
            m_tcRef = value
        End Set
    End Property

    Public ReadOnly Property Touched_tcRef() As Boolean
        Get
            ' Only the end values are compared, so a field changed and then set back to its
            ' snapshot reports untouched; VB string comparison treats Nothing as "", so Nothing
            ' against a snapshot of "" also reports untouched.
            Return o_tcRef <> m_tcRef
        End Get
    End Property

    Public Property tcDesc As String
        Get
            Return m_tcDesc
        End Get
        Set(value As String)
            m_tcDesc = value
        End Set
    End Property

    Public ReadOnly Property Touched_tcDesc() As Boolean
        Get
            Return o_tcDesc <> m_tcDesc
        End Get
    End Property

    Public Property tcAltRef As String
        Get
            Return m_tcAltRef
        End Get
        Set(value As String)
            m_tcAltRef = value
        End Set
    End Property

    Public ReadOnly Property Touched_tcAltRef() As Boolean
        Get
            Return o_tcAltRef <> m_tcAltRef
        End Get
    End Property

    Public Property tcNotes As String
        Get
            Return m_tcNotes
        End Get
        Set(value As String)
            m_tcNotes = value
        End Set
    End Property

    Public ReadOnly Property Touched_tcNotes() As Boolean
        Get
            Return o_tcNotes <> m_tcNotes
        End Get
    End Property

    Public Property tcVATRetEntry As String
        Get
            Return m_tcVATRetEntry
        End Get
        Set(value As String)
            m_tcVATRetEntry = value
        End Set
    End Property

    Public ReadOnly Property Touched_tcVATRetEntry() As Boolean
        Get
            Return o_tcVATRetEntry <> m_tcVATRetEntry
        End Get
    End Property

    ''' <summary>
    ''' A new object starts empty and untouched: Clear and then SetOrigs leave every Touched_
    ''' property False.
    ''' </summary>
    Sub New()
        InitNew()
    End Sub

    ''' <summary>
    ''' The order matters: with SetOrigs run first, the snapshot would keep the old values and each
    ''' field that Clear empties would report touched. Call this to reset a reused object.
    ''' </summary>
    Sub InitNew()
        Clear()
        SetOrigs()
    End Sub

    ''' <summary>
    ''' Only the current values are reset and the snapshot is kept, so after Clear on a loaded
    ''' record each non-empty field reports touched until SetOrigs runs.
    ''' </summary>
    Sub Clear()
        m_tcID = 0
        m_tcRef = ""
        m_tcDesc = ""
        m_tcAltRef = ""
        m_tcNotes = ""
        m_tcVATRetEntry = ""
    End Sub

    ''' <summary>
    ''' Run this once the values match the stored row, so that Touched_ reports only later edits.
    ''' For example, with a snapshot of "Sales", setting tcDesc to "Sales UK" makes Touched_tcDesc
    ''' True.
    ''' </summary>
    Sub SetOrigs()
        o_tcID = m_tcID
        o_tcRef = m_tcRef
        o_tcDesc = m_tcDesc
        o_tcAltRef = m_tcAltRef
        o_tcNotes = m_tcNotes
        o_tcVATRetEntry = m_tcVATRetEntry
    End Sub
End Class
