' Collects column name/value pairs as parallel string arrays and turns them into a parameterised
' OleDb INSERT or UPDATE. Callers first set TableName, IDName/IDValue and the insert/update mode,
' then call the Add variants. Each Add variant converts its raw value into a normalised string or
' the "<NULL>" marker. BuildStatement or BuildStatement2 then produces the SQL text with one ? per
' named column. SetParameters fills the command's parameters in the same order and appends the key
' value last for updates. OleDb binds ? placeholders by position, so both steps must walk the same
' arrays and skip the same empty names.
Option Explicit On
Option Strict On
Option Infer Off

Imports System.Data.OleDb

Friend Class SQLBuilder

    Private _TableName As String
    Private _IDName As String = ""
    Private _IDValue As String = ""
    ''' <summary>
    ''' The Add methods always resize _Names and _Values together, so an index valid in one is valid
    ''' in the other; Nothing means no pairs have been added yet.
    ''' </summary>
    Private _Names() As String = Nothing
    Private _Values() As String
    ''' <summary>
    ''' This one flag drives both IsInsert and IsUpdate, and it defaults to insert mode.
    ''' </summary>
    Private _IsInsert As Boolean = True
    Public Property TableName As String
        Get
            Return _TableName
        End Get
        Set(value As String)
            _TableName = value
        End Set
    End Property
    Public Property IDName As String
        Get
            Return _IDName
        End Get
        Set(value As String)
            _IDName = value
        End Set
    End Property
    Public Property IDValue As String
        Get
            Return _IDValue
        End Get
        Set(value As String)
            _IDValue = value
        End Set
    End Property
    Public Property IsInsert As Boolean
        Get
            Return _IsInsert
        End Get
        Set(value As Boolean)
            _IsInsert = value
        End Set
    End Property
    Public Property IsUpdate As Boolean
        Get
            Return Not _IsInsert
        End Get
        Set(value As Boolean)
            _IsInsert = Not value
        End Set
    End Property
    ''' <summary>
    ''' An empty or out-of-range lookup returns "" instead of throwing.
    ''' </summary>
    Default Public ReadOnly Property Name(ByVal i As Integer) As Object
        Get
            If _Names Is Nothing Then Return ""
            If i < 0 OrElse i > UBound(_Names) Then Return ""
            Return _Names(i)
        End Get
    End Property
    Public ReadOnly Property Value(ByVal i As Integer) As Object
        Get
            If _Values Is Nothing Then Return ""
            If i < 0 OrElse i > UBound(_Values) Then Return ""
            Return _Values(i)
        End Get
    End Property
    Public ReadOnly Property Count As Integer
        Get
            If _Names Is Nothing Then Return 0
            Return UBound(_Names) + 1
        End Get
    End Property
    ''' <summary>
    ''' The Touched gate reads the mode at call time, so the mode must be set before adding: inserts
    ''' take every column, updates only the changed ones. An empty or Nothing value is stored as the
    ''' "&lt;NULL&gt;" marker, which SetParameters turns into DBNull.
    ''' </summary>
    Public Sub Add(ByVal N As String, ByVal V As String, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            ' The new pair goes at index UBound+1, or at 0 for the first pair.
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            If V = "" Or V Is Nothing Then _Values(C) = "<NULL>" Else _Values(C) = V
        End If
    End Sub
    Public Sub AddB(ByVal N As String, ByVal V As String, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            ' The string is stored as "1" or "0" depending on SToB(V).
            If SToB(V) Then _Values(C) = "1" Else _Values(C) = "0"
        End If
    End Sub
    Public Sub AddB2(ByVal N As String, ByVal V As String, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            ' An empty input stays an empty string rather than "<NULL>", so it is bound as ""
            ' rather than DBNull.
            If V = "" Then
                _Values(C) = ""
            ElseIf SToB(V) Then
                _Values(C) = "Y"
            Else
                _Values(C) = "N"
            End If
        End If
    End Sub
    Public Sub AddB(ByVal N As String, ByVal V As Boolean, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            If V Then _Values(C) = "1" Else _Values(C) = "0"
        End If
    End Sub
    Public Sub AddD(ByVal N As String, ByVal V As String, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            ' Any string IsDate accepts is rewritten as yyyy-MM-dd, which drops any time part;
            ' anything else becomes "<NULL>".
            If IsDate(V) Then
                _Values(C) = Format(CDate(V), "yyyy-MM-dd")
            Else
                _Values(C) = "<NULL>"
            End If
        End If
    End Sub
    Public Sub AddTS(ByVal N As String, ByVal V As String, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            If IsDate(V) Then
                ' This works like AddD but keeps the time, using 24-hour hours, minutes and
                ' seconds.
                _Values(C) = Format(CDate(V), "yyyy-MM-dd HH:mm:ss")
            Else
                _Values(C) = "<NULL>"
            End If
        End If
    End Sub
    Public Sub AddN(ByVal N As String, ByVal V As String, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            ' Numeric text is kept exactly as entered; non-numeric or empty input becomes
            ' "<NULL>".
            If IsNumeric(V) And V <> "" Then _Values(C) = V Else _Values(C) = "<NULL>"
        End If
    End Sub
    Public Sub AddNDec(ByVal N As String, ByVal V As Decimal, ByVal Touched As Boolean)
        If Touched Or IsInsert() Then
            Dim C As Integer = 0
            If Not _Names Is Nothing Then C = UBound(_Names) + 1
            ReDim Preserve _Names(C), _Values(C)
            _Names(C) = N
            _Values(C) = Format(V, "")
        End If
    End Sub
    ''' <summary>
    ''' Returns "" when nothing has been added.
    ''' </summary>
    Public Function BuildStatement() As String
        Dim Ret As String = ""
        If Not _Names Is Nothing Then
            If _IsInsert Then
                'INSERT INTO Table(x,y,z...) VALUES(?,?,...)
                Dim F As String = ""
                Dim V As String = ""
                ' Pairs with an empty name are skipped here and in SetParameters, which keeps
                ' placeholder and parameter order aligned. For names A and B on table T the result
                ' is "INSERT INTO T(A, B) VALUES(?, ?)".
                For I As Integer = 0 To UBound(_Names)
                    If _Names(I) <> "" Then
                        If F <> "" Then F &= ", " : V &= ", "
                        F &= _Names(I)
                        V &= "?"
                    End If
                Next I
                Ret = "INSERT INTO " & _TableName & "(" & F & ") VALUES(" & V & ")"
            Else
                'UPDATE Table SET x=?,y=?,... WHERE id=?
                Dim S As String = ""
                For I As Integer = 0 To UBound(_Names)
                    If _Names(I) <> "" Then
                        If S <> "" Then S &= ", "
                        S &= _Names(I) & "=?"
                    End If
                Next I
                ' The key placeholder comes last, matching the key parameter that SetParameters
                ' appends after the columns. With names A and B and IDName ID this gives "UPDATE T
                ' SET A=?, B=? WHERE ID=?".
                Ret = "UPDATE " & _TableName & " SET " & S & " WHERE " & _IDName & "=?"
            End If
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' This differs from BuildStatement only in wrapping the INSERT column names in square
    ''' brackets; the UPDATE text is built the same way.
    ''' </summary>
    Public Function BuildStatement2() As String
        Dim Ret As String = ""
        If Not _Names Is Nothing Then
            If _IsInsert Then
                'INSERT INTO Table(x,y,z...) VALUES(?,?,...)
                Dim F As String = ""
                Dim V As String = ""
                For I As Integer = 0 To UBound(_Names)
                    If _Names(I) <> "" Then
                        If F <> "" Then F &= ", " : V &= ", "
                        F &= "[" & _Names(I) & "]"
                        V &= "?"
                    End If
                Next I
                Ret = "INSERT INTO " & _TableName & "(" & F & ") VALUES(" & V & ")"
            Else
                'UPDATE Table SET x=?,y=?,... WHERE id=?
                Dim S As String = ""
                For I As Integer = 0 To UBound(_Names)
                    If _Names(I) <> "" Then
                        If S <> "" Then S &= ", "
                        S &= _Names(I) & "=?"
                    End If
                Next I
                Ret = "UPDATE " & _TableName & " SET " & S & " WHERE " & _IDName & "=?"
            End If
        End If
        Return Ret
    End Function
    ''' <summary>
    ''' Parameters are added in array order because OleDb matches them to ? placeholders by
    ''' position, not by name; the bracketed names serve only as labels.
    ''' </summary>
    Public Sub SetParameters(ByRef Cmd As OleDbCommand)
        If Not _Names Is Nothing Then
            For I As Integer = 0 To UBound(_Names)
                ' Values other than the marker are passed as strings, which leaves conversion to
                ' the column type to the provider.
                If _Values(I) = "<NULL>" Then
                    If _Names(I) <> "" Then Cmd.Parameters.AddWithValue("[" & _Names(I) & "]", DBNull.Value)
                Else
                    AddParam(Cmd, _Names(I), _Values(I))
                End If
            Next I
            If Not _IsInsert Then
                'update values will include the key field
                AddParam(Cmd, _IDName, _IDValue)
            End If
        End If
    End Sub
    Private Sub AddParam(ByRef Cmd As OleDbCommand, ByVal N As String, ByVal V As String)
        If N <> "" Then
            Cmd.Parameters.AddWithValue("[" & N & "]", V)
        End If
    End Sub
End Class
