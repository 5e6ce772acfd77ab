' Part of the stand-in for the Microsoft Jet 4.0 engine (see OleDb.vb): puts the Access SQL that
' VAT Pro sends into SQLite's dialect, and keeps dates as the text SQLite holds them in.
Imports System.Globalization
Imports System.Text
Imports Mono.Data.Sqlite

Namespace System.Data.OleDb

    Friend Module JetSql

        ''' <summary>
        ''' A word (name, keyword, number or @@IDENTITY), a [bracketed name], a 'quoted' or "quoted"
        ''' text, a #date#, a ? marker, white space or a -- comment, or any other single character.
        ''' </summary>
        Private Enum Kind
            Word
            Bracketed
            Quoted
            DateLit
            Marker
            Space
            Other
        End Enum

        Private Structure Tok
            Public K As Kind
            Public S As String
        End Structure

        Private Function IsWordChar(ByVal C As Char) As Boolean
            Return Char.IsLetterOrDigit(C) OrElse C = "_"c OrElse C = "@"c
        End Function

        Private Function Tokens(ByVal Sql As String) As List(Of Tok)
            Dim L As New List(Of Tok)
            Dim I As Integer = 0
            While I < Sql.Length
                Dim C As Char = Sql(I)
                Dim J As Integer = I + 1
                Dim K As Kind = Kind.Other
                If Char.IsWhiteSpace(C) Then
                    K = Kind.Space
                    While J < Sql.Length AndAlso Char.IsWhiteSpace(Sql(J))
                        J += 1
                    End While
                ElseIf C = "-"c AndAlso J < Sql.Length AndAlso Sql(J) = "-"c Then
                    K = Kind.Space
                    While J < Sql.Length AndAlso Sql(J) <> vbLf
                        J += 1
                    End While
                ElseIf IsWordChar(C) Then
                    K = Kind.Word
                    While J < Sql.Length AndAlso IsWordChar(Sql(J))
                        J += 1
                    End While
                ElseIf C = "'"c OrElse C = """"c Then
                    ' A doubled quote stands for one quote inside the text.
                    K = Kind.Quoted
                    Do
                        While J < Sql.Length AndAlso Sql(J) <> C
                            J += 1
                        End While
                        J += 1
                        If J < Sql.Length AndAlso Sql(J) = C Then J += 1 Else Exit Do
                    Loop
                ElseIf C = "["c OrElse C = "#"c Then
                    K = If(C = "["c, Kind.Bracketed, Kind.DateLit)
                    J = Sql.IndexOf(If(C = "["c, "]"c, "#"c), J) + 1
                    If J = 0 Then J = Sql.Length
                ElseIf C = "?"c Then
                    K = Kind.Marker
                End If
                J = Math.Min(J, Sql.Length)
                L.Add(New Tok With {.K = K, .S = Sql.Substring(I, J - I)})
                I = J
            End While
            Return L
        End Function

        ''' <summary>
        ''' Returns Sql in SQLite's dialect with its parameters written @p1, @p2, … and sets Count to
        ''' how many it takes. Jet binds ? and [?] markers, [@name] and other bracketed names that
        ''' are no column of the table updated, by position; names declared by "PARAMETERS a
        ''' Text(10), …;" bind in the order declared. Returns "" for ALTER COLUMN, which SQLite does
        ''' not need as it keeps any value in any column. Columns gives the column names of a table.
        ''' </summary>
        Friend Function Translate(ByVal Sql As String, ByVal Columns As Func(Of String, List(Of String)), ByRef Count As Integer) As String
            Count = 0
            Dim Declared As New List(Of String)
            If Sql.TrimStart.StartsWith("PARAMETERS ", StringComparison.OrdinalIgnoreCase) AndAlso Sql.Contains(";") Then
                Dim Decl As String = Sql.Substring(0, Sql.IndexOf(";"c)).TrimStart.Substring(11)
                Declared = Decl.Split(","c).Select(Function(D) D.Trim.Split(" "c)(0)).ToList
                Count = Declared.Count
                Sql = Sql.Substring(Sql.IndexOf(";"c) + 1)
            End If
            Dim T As List(Of Tok) = Tokens(Sql)
            Dim Words As List(Of String) = T.Where(Function(X) X.K = Kind.Word).Select(Function(X) X.S.ToUpperInvariant).ToList
            If Words.Count = 0 Then Return Sql
            Dim First As String = Words(0)
            If First = "ALTER" AndAlso Words.Count > 4 AndAlso Words(3) = "ALTER" AndAlso Words(4) = "COLUMN" Then Return ""
            Dim IsDDL As Boolean = (First = "CREATE" OrElse First = "ALTER")
            Dim Cols As List(Of String) = Nothing
            Dim Out As New StringBuilder
            Dim Closers As New Stack(Of String)
            Dim Limit As String = ""
            Dim PrevWord As String = ""
            Dim Prev As String = ""
            Dim InSet As Boolean = False
            Dim Counter As Boolean = False
            Dim I As Integer = 0
            While I < T.Count
                Dim S As String = T(I).S
                Dim U As String = S.ToUpperInvariant
                Dim NextS As String = If(I + 1 < T.Count, T(I + 1).S, "")
                Dim Marker As Boolean = False
                Select Case T(I).K
                    Case Kind.Word
                        Dim Pos As Integer = Declared.FindIndex(Function(D) String.Compare(D, S, True) = 0)
                        If Pos >= 0 AndAlso Prev <> "." Then
                            S = "@p" & (Pos + 1)
                        ElseIf U = "DELETE" AndAlso PrevWord = "" Then
                            ' DELETE * FROM T and DELETE T.* FROM T delete rows of T.
                            While I + 1 < T.Count AndAlso T(I + 1).S.ToUpperInvariant <> "FROM"
                                I += 1
                            End While
                            S = "DELETE "
                        ElseIf U = "TOP" AndAlso PrevWord = "SELECT" Then
                            ' SELECT TOP n … becomes SELECT … LIMIT n.
                            While T(I + 1).K <> Kind.Word
                                I += 1
                            End While
                            I += 1
                            Limit = T(I).S
                            S = ""
                        ElseIf U = "@@IDENTITY" Then
                            S = "last_insert_rowid()"
                        ElseIf (U = "ISNULL" OrElse U = "MONTH" OrElse U = "YEAR") AndAlso NextS = "(" Then
                            S = If(U = "ISNULL", "((", "CAST(strftime('" & If(U = "MONTH", "%m", "%Y") & "', ")
                            Closers.Push(If(U = "ISNULL", ") IS NULL)", ") AS INTEGER)"))
                            I += 1
                        ElseIf IsDDL AndAlso U = "COUNTER" Then
                            S = "INTEGER"
                            Counter = True
                        ElseIf IsDDL AndAlso U = "KEY" AndAlso Counter Then
                            S = "KEY AUTOINCREMENT"
                            Counter = False
                        ElseIf IsDDL AndAlso U = "MEMO" Then
                            S = "TEXT"
                        ElseIf First = "UPDATE" AndAlso (U = "SET" OrElse U = "WHERE") Then
                            InSet = (U = "SET")
                        ElseIf InSet AndAlso NextS = "." AndAlso Not Char.IsDigit(S(0)) Then
                            ' SQLite takes no table name before a column it sets.
                            S = ""
                            I += 1
                        End If
                        PrevWord = U
                    Case Kind.Bracketed
                        Dim Name As String = S.Substring(1, S.Length - 2)
                        If Name = "?" OrElse Name.StartsWith("@") Then
                            Marker = True
                        ElseIf First = "UPDATE" AndAlso Prev <> "." Then
                            If Cols Is Nothing Then Cols = Columns(Words(1))
                            Marker = Not Cols.Contains(Name, StringComparer.OrdinalIgnoreCase)
                        End If
                    Case Kind.Marker
                        Marker = True
                    Case Kind.DateLit
                        ' #m/d/yyyy# is a date in US order.
                        S = "'" & DateText(Date.Parse(S.Trim("#"c), CultureInfo.InvariantCulture)) & "'"
                    Case Kind.Other
                        If S = "(" Then Closers.Push(")")
                        If S = ")" AndAlso Closers.Count > 0 Then S = Closers.Pop()
                End Select
                If Marker Then
                    Count += 1
                    S = "@p" & Count
                End If
                Out.Append(S)
                If T(I).K <> Kind.Space Then Prev = T(I).S
                I += 1
            End While
            If Limit = "" Then Return Out.ToString
            Return Out.ToString.TrimEnd.TrimEnd(";"c) & " LIMIT " & Limit & ";"
        End Function

        ''' <summary>
        ''' The column names of a table.
        ''' </summary>
        Friend Function Columns(ByVal Db As SqliteConnection, ByVal Table As String) As List(Of String)
            Dim L As New List(Of String)
            Using Cmd As New SqliteCommand("PRAGMA table_info(""" & Table.Replace("""", """""") & """)", Db)
                Using R As SqliteDataReader = Cmd.ExecuteReader()
                    While R.Read()
                        L.Add(R.GetString(1))
                    End While
                End Using
            End Using
            Return L
        End Function

        ''' <summary>
        ''' A date as kept in the database: yyyy-MM-dd, with HH:mm:ss when it has a time of day, so
        ''' that it compares with the yyyy-MM-dd text the code sends.
        ''' </summary>
        Friend Function DateText(ByVal D As Date) As String
            If D.TimeOfDay = TimeSpan.Zero Then Return D.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture)
            Return D.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' Reads a date from text in ISO form (a trailing Z keeps its clock time) or, failing that,
        ''' in the current culture's form.
        ''' </summary>
        Friend Function ToDate(ByVal S As String, ByRef D As Date) As Boolean
            Return Date.TryParse(S, CultureInfo.InvariantCulture, DateTimeStyles.AdjustToUniversal, D) OrElse Date.TryParse(S, D)
        End Function

    End Module

End Namespace
