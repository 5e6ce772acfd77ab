' A WebException that also carries a body string, supplied at construction and exposed read-only
' through Body.
Imports System.Net

Public Class WebExcWithReadResponse
    Inherits WebException

    Protected m_Body As String

    Public ReadOnly Property Body As String
        Get
            Return m_Body
        End Get
    End Property

    Public Sub New(msg As String, Body As String)
        MyBase.New(msg)
        m_Body = Body
    End Sub
End Class
