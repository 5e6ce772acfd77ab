' Stand-in for the Microsoft Jet 4.0 engine that VAT Pro reaches through System.Data.OleDb, which
' Mono does not implement. It declares the OleDb types and members the code calls and runs them on
' SQLite through Mono.Data.Sqlite: the .mdb path is opened as a SQLite file (a missing file fails to
' open, as with Jet), the Access SQL the code sends is put into SQLite's dialect (JetSql.vb), and
' values read back come as Jet gives them (dates as Date, Yes/No as Boolean, Currency as Decimal).
' The database password is not enforced.
Imports System.Globalization
Imports Mono.Data.Sqlite

Namespace System.Data

    Public Enum ConnectionState
        Closed = 0
        Open = 1
    End Enum

End Namespace

Namespace System.Data.OleDb

    ''' <summary>
    ''' The OLE DB types the code gives its parameters, with the provider's own numbers.
    ''' </summary>
    Public Enum OleDbType
        [Integer] = 3
        Currency = 6
        [Date] = 7
        [Boolean] = 11
        VarWChar = 202
        LongVarWChar = 203
    End Enum

    ''' <summary>
    ''' Keyword=value pairs in the order first set; a value holding a separator or quote is quoted.
    ''' </summary>
    Public Class OleDbConnectionStringBuilder
        Private ReadOnly m_Keys As New List(Of String)
        Private ReadOnly m_Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Default Public Property Item(ByVal Keyword As String) As Object
            Get
                Dim V As String = ""
                m_Values.TryGetValue(Keyword, V)
                Return V
            End Get
            Set(ByVal value As Object)
                If Not m_Values.ContainsKey(Keyword) Then m_Keys.Add(Keyword)
                m_Values(Keyword) = CStr(value)
            End Set
        End Property
        Public Property DataSource As String
            Get
                Return Item("Data Source")
            End Get
            Set(ByVal value As String)
                Item("Data Source") = value
            End Set
        End Property
        Public Property Provider As String
            Get
                Return Item("Provider")
            End Get
            Set(ByVal value As String)
                Item("Provider") = value
            End Set
        End Property
        Public Property ConnectionString As String
            Get
                Return String.Join(";", m_Keys.Select(Function(K) K & "=" & Quoted(m_Values(K))))
            End Get
            Set(ByVal value As String)
                m_Keys.Clear()
                m_Values.Clear()
                Dim I As Integer = 0
                While I < value.Length
                    Dim Eq As Integer = value.IndexOf("="c, I)
                    If Eq < 0 Then Exit While
                    Dim Key As String = value.Substring(I, Eq - I).Trim
                    I = Eq + 1
                    While I < value.Length AndAlso value(I) = " "c
                        I += 1
                    End While
                    Dim V As String = ""
                    If I < value.Length AndAlso (value(I) = """"c OrElse value(I) = "'"c) Then
                        ' A quoted value runs to its closing quote; a doubled quote is one quote.
                        Dim Q As Char = value(I)
                        I += 1
                        While I < value.Length
                            If value(I) = Q Then
                                If I + 1 < value.Length AndAlso value(I + 1) = Q Then
                                    I += 1
                                Else
                                    Exit While
                                End If
                            End If
                            V &= value(I)
                            I += 1
                        End While
                        I = value.IndexOf(";"c, I)
                        If I < 0 Then I = value.Length
                    Else
                        Dim Sc As Integer = value.IndexOf(";"c, I)
                        If Sc < 0 Then Sc = value.Length
                        V = value.Substring(I, Sc - I).Trim
                        I = Sc
                    End If
                    I += 1
                    If Key <> "" Then Item(Key) = V
                End While
            End Set
        End Property
        Private Shared Function Quoted(ByVal V As String) As String
            If V.IndexOfAny({";"c, "'"c, """"c, "="c}) < 0 AndAlso V = V.Trim Then Return V
            Return """" & V.Replace("""", """""") & """"
        End Function
    End Class

    Public Class OleDbConnection
        Private m_Db As SqliteConnection
        Public Property ConnectionString As String = ""

        Public Sub New()
        End Sub
        Public Sub New(ByVal ConnectionString As String)
            Me.ConnectionString = ConnectionString
        End Sub
        Public ReadOnly Property State As ConnectionState
            Get
                Return If(m_Db Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property
        ''' <summary>
        ''' Opens the Data Source file, which must exist. The Provider, password and Mode keys are
        ''' not used.
        ''' </summary>
        Public Sub Open()
            Dim Pth As String = New OleDbConnectionStringBuilder With {.ConnectionString = ConnectionString}.DataSource
            If IO.Path.DirectorySeparatorChar = "/"c Then Pth = Pth.Replace("\"c, "/"c)
            If Not IO.File.Exists(Pth) Then Throw New IO.FileNotFoundException("Could not find file '" & Pth & "'.", Pth)
            Dim B As New SqliteConnectionStringBuilder
            B("Data Source") = Pth
            B("FailIfMissing") = True
            m_Db = New SqliteConnection(B.ConnectionString)
            m_Db.Open()
        End Sub
        Public Sub Close()
            If m_Db IsNot Nothing Then
                m_Db.Close()
                m_Db = Nothing
            End If
        End Sub
        Public Function BeginTransaction() As OleDbTransaction
            Return New OleDbTransaction(Sqlite.BeginTransaction())
        End Function
        Friend ReadOnly Property Sqlite As SqliteConnection
            Get
                If m_Db Is Nothing Then Throw New InvalidOperationException("The connection is not open.")
                Return m_Db
            End Get
        End Property
    End Class

    Public Class OleDbTransaction
        Friend ReadOnly Sqlite As SqliteTransaction

        Friend Sub New(ByVal Tran As SqliteTransaction)
            Sqlite = Tran
        End Sub
        Public Sub Commit()
            Sqlite.Commit()
        End Sub
        Public Sub Rollback()
            Sqlite.Rollback()
        End Sub
    End Class

    Public Class OleDbParameter
        Private m_Type As OleDbType = OleDbType.VarWChar
        Private m_TypeSet As Boolean = False
        Public Property ParameterName As String = ""
        Public Property Value As Object
        Public Property Size As Integer
        Public Property OleDbType As OleDbType
            Get
                Return m_Type
            End Get
            Set(ByVal value As OleDbType)
                m_Type = value
                m_TypeSet = True
            End Set
        End Property
        ''' <summary>
        ''' The value as SQLite is to store it: converted to the OleDbType when one was set, as Jet
        ''' converts it, with Yes/No as 1/0 and a date as the text that dates are kept in.
        ''' </summary>
        Friend Function SqliteValue() As Object
            Dim V As Object = Value
            If V Is Nothing OrElse TypeOf V Is DBNull Then Return DBNull.Value
            If m_TypeSet Then
                Select Case m_Type
                    Case OleDbType.Integer
                        V = CLng(V)
                    Case OleDbType.Currency
                        V = CDec(V)
                    Case OleDbType.Boolean
                        V = CBool(V)
                    Case OleDbType.Date
                        V = CDate(V)
                End Select
            End If
            If TypeOf V Is Boolean Then Return If(CBool(V), 1L, 0L)
            If TypeOf V Is Date Then Return JetSql.DateText(CDate(V))
            Return V
        End Function
    End Class

    Public Class OleDbParameterCollection
        Friend ReadOnly List As New List(Of OleDbParameter)

        Public Function Add(ByVal Parameter As OleDbParameter) As OleDbParameter
            List.Add(Parameter)
            Return Parameter
        End Function
        Public Function AddWithValue(ByVal ParameterName As String, ByVal Value As Object) As OleDbParameter
            Return Add(New OleDbParameter With {.ParameterName = ParameterName, .Value = Value})
        End Function
    End Class

    ''' <summary>
    ''' Parameters bind by position, whatever their names, as with Jet.
    ''' </summary>
    Public Class OleDbCommand
        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub
        Public Sub New(ByVal CommandText As String)
            Me.CommandText = CommandText
        End Sub
        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection)
            Me.CommandText = CommandText
            Me.Connection = Connection
        End Sub
        Public Sub New(ByVal CommandText As String, ByVal Connection As OleDbConnection, ByVal Transaction As OleDbTransaction)
            Me.New(CommandText, Connection)
            Me.Transaction = Transaction
        End Sub
        ''' <summary>
        ''' A new parameter, not yet in Parameters.
        ''' </summary>
        Public Function CreateParameter() As OleDbParameter
            Return New OleDbParameter
        End Function
        Public Function ExecuteNonQuery() As Integer
            Dim Cmd As SqliteCommand = SqliteCommand()
            If Cmd Is Nothing Then Return 0
            Return Cmd.ExecuteNonQuery()
        End Function
        Public Function ExecuteReader() As OleDbDataReader
            Return New OleDbDataReader(SqliteCommand().ExecuteReader())
        End Function
        ''' <summary>
        ''' CommandText in SQLite's dialect with its parameters bound, or Nothing where SQLite has
        ''' nothing to do.
        ''' </summary>
        Private Function SqliteCommand() As SqliteCommand
            If Connection Is Nothing Then Throw New InvalidOperationException("The command has no connection.")
            Dim Db As SqliteConnection = Connection.Sqlite
            Dim N As Integer
            Dim Sql As String = JetSql.Translate(CommandText, Function(T) JetSql.Columns(Db, T), N)
            If Sql = "" Then Return Nothing
            If N > Parameters.List.Count Then Throw New InvalidOperationException("No value given for one or more required parameters.")
            Dim Cmd As New SqliteCommand(Sql, Db)
            If Transaction IsNot Nothing Then Cmd.Transaction = Transaction.Sqlite
            For I As Integer = 1 To N
                Dim P As SqliteParameter = Cmd.CreateParameter()
                P.ParameterName = "@p" & I
                P.Value = Parameters.List(I - 1).SqliteValue()
                Cmd.Parameters.Add(P)
            Next
            Return Cmd
        End Function
    End Class

    ''' <summary>
    ''' Columns are found by name ignoring case. Values come back by the column's declared type as
    ''' Jet gives them: Date for DATE, Boolean for BIT, Decimal for CURRENCY, Long for integers and
    ''' String for text; a computed column keeps what SQLite holds, and GetDateTime reads its text.
    ''' </summary>
    Public Class OleDbDataReader
        Private ReadOnly m_Rdr As SqliteDataReader

        Friend Sub New(ByVal Rdr As SqliteDataReader)
            m_Rdr = Rdr
        End Sub
        Public Function Read() As Boolean
            Return m_Rdr.Read()
        End Function
        Public Sub Close()
            m_Rdr.Close()
        End Sub
        Public ReadOnly Property IsClosed As Boolean
            Get
                Return m_Rdr.IsClosed
            End Get
        End Property
        Public Function GetOrdinal(ByVal Name As String) As Integer
            For I As Integer = 0 To m_Rdr.FieldCount - 1
                ' SQLite names a column of a bracketed join whose name another column there repeats
                ' "name:1"; Jet keeps the name.
                If String.Compare(Text.RegularExpressions.Regex.Replace(m_Rdr.GetName(I), ":\d+$", ""), Name, True) = 0 Then Return I
            Next
            Throw New IndexOutOfRangeException(Name)
        End Function
        Public Function IsDBNull(ByVal I As Integer) As Boolean
            Return m_Rdr.IsDBNull(I)
        End Function
        Default Public ReadOnly Property Item(ByVal Name As String) As Object
            Get
                Return GetValue(GetOrdinal(Name))
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal I As Integer) As Object
            Get
                Return GetValue(I)
            End Get
        End Property
        Public Function GetValue(ByVal I As Integer) As Object
            Dim V As Object
            Try
                V = m_Rdr.GetValue(I)
            Catch ex As FormatException
                ' A DATE column holding a date in another text form than SQLite's reader expects.
                V = m_Rdr.GetString(I)
            End Try
            Dim D As Date
            If TypeOf V Is String AndAlso ("" & m_Rdr.GetDataTypeName(I)).ToUpperInvariant.StartsWith("DATE") AndAlso JetSql.ToDate(CStr(V), D) Then Return D
            Return V
        End Function
        Public Function GetDateTime(ByVal I As Integer) As Date
            Dim V As Object = GetValue(I)
            Dim D As Date
            If TypeOf V Is String AndAlso JetSql.ToDate(CStr(V), D) Then Return D
            Return CDate(V)
        End Function
        Public Function GetBoolean(ByVal I As Integer) As Boolean
            Return CBool(GetValue(I))
        End Function
        Public Function GetDecimal(ByVal I As Integer) As Decimal
            Return Convert.ToDecimal(GetValue(I), CultureInfo.InvariantCulture)
        End Function
        Public Function GetInt64(ByVal I As Integer) As Long
            Return Convert.ToInt64(GetValue(I), CultureInfo.InvariantCulture)
        End Function
    End Class

End Namespace
