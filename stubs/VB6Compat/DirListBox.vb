' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.DirListBox (the VB6 compatibility
' library is not in Mono): a list of the real folders around the current one.
''' <summary>
''' Shows the folders from the root down to Path, indented, then Path's subfolders. As in VB6,
''' DirList(-1) is Path itself, -2 its parent and so on up, 0 to n-1 its subfolders, and
''' DirListIndex is the highlighted entry in those terms. Setting Path, or double-clicking a
''' folder, moves there and raises Change.
''' </summary>
Public Class DirListBox
    Inherits ListBox

    Public Event Change As EventHandler

    Private m_Chain As New List(Of String)
    Private m_Subs As New List(Of String)

    Public Property Path As String
        Get
            If m_Chain.Count = 0 Then Return ""
            Return m_Chain(m_Chain.Count - 1)
        End Get
        Set(value As String)
            Dim P As String = IO.Path.GetFullPath(ToLocalPath(value))
            If Not Directory.Exists(P) Then Throw New DirectoryNotFoundException("Path not found: " & value)
            Fill(P)
            RaiseEvent Change(Me, EventArgs.Empty)
        End Set
    End Property

    Public ReadOnly Property DirList(ByVal Index As Integer) As String
        Get
            If Index < 0 Then Return m_Chain(m_Chain.Count + Index)
            Return m_Subs(Index)
        End Get
    End Property

    Public Property DirListIndex As Integer
        Get
            If SelectedIndex < 0 Then Return -1
            Return SelectedIndex - m_Chain.Count
        End Get
        Set(value As Integer)
            SelectedIndex = value + m_Chain.Count
        End Set
    End Property

    ''' <summary>
    ''' Backslashes become this system's separator, and where the system has no drive letters a
    ''' leading "C:" is dropped, as MONO_IOMAP=all does for file access.
    ''' </summary>
    Friend Shared Function ToLocalPath(ByVal P As String) As String
        If P Is Nothing Then Return ""
        If IO.Path.DirectorySeparatorChar <> "\"c Then
            P = P.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If P.Length >= 2 AndAlso P(1) = ":"c AndAlso Char.IsLetter(P(0)) Then P = P.Substring(2)
            If P = "" Then P = IO.Path.DirectorySeparatorChar
        End If
        Return P
    End Function

    Private Sub Fill(ByVal P As String)
        m_Chain.Clear()
        Dim D As DirectoryInfo = New DirectoryInfo(P)
        While D IsNot Nothing
            m_Chain.Insert(0, D.FullName)
            D = D.Parent
        End While
        m_Subs.Clear()
        Try
            For Each S As String In Directory.GetDirectories(P)
                If (File.GetAttributes(S) And FileAttributes.Hidden) = 0 Then m_Subs.Add(S)
            Next
        Catch ex As UnauthorizedAccessException
        End Try
        m_Subs.Sort(StringComparer.OrdinalIgnoreCase)
        BeginUpdate()
        Items.Clear()
        For i As Integer = 0 To m_Chain.Count - 1
            Items.Add(New String(" "c, 2 * i) & FolderName(m_Chain(i)))
        Next
        For Each S As String In m_Subs
            Items.Add(New String(" "c, 2 * m_Chain.Count) & FolderName(S))
        Next
        EndUpdate()
        SelectedIndex = m_Chain.Count - 1
    End Sub

    Private Shared Function FolderName(ByVal P As String) As String
        Dim N As String = IO.Path.GetFileName(P.TrimEnd(IO.Path.DirectorySeparatorChar))
        If N = "" Then Return P
        Return N
    End Function

    Protected Overrides Sub OnDoubleClick(e As EventArgs)
        If SelectedIndex >= 0 Then Path = DirList(DirListIndex)
        MyBase.OnDoubleClick(e)
    End Sub
End Class
