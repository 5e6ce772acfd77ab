''' <summary>
''' Builds a growing array of target column formats and matches source headers to them. Each format
''' has default candidate names and is registered in a Collection under its upper-cased name.
''' GetColID then picks the first unmatched format whose candidates equal a header once spaces,
''' underscores and dots are removed and case is ignored. The same array, counter and Collection
''' must be passed to every Add call, because the counter holds the next free index.
''' </summary>
Module ColMatching
    Public Structure Frmts
        Dim Nm As String
        Dim SrcCol As Integer
        Dim SrcName As String       'Matched Name
        Dim v As String
        Dim PosSrcName() As String
        Dim IsDate As Boolean
        Dim IsCurrency As Boolean
        Dim DefPosSrcName() As String
    End Structure

    ''' <summary>
    ''' Grows the array to DC+1 elements and fills slot DC. A duplicate upper-cased name makes
    ''' Keys.Add throw after the array has grown, so DC stays put and the next call reuses that
    ''' slot. AddDFrmt and AddCFrmt differ only in setting IsDate or IsCurrency.
    ''' </summary>
    Public Sub AddFrmt(ByRef DCols() As Frmts, ByRef DC As Integer, ByRef Keys As Collection, ByRef N As String, ParamArray PN() As String)

        ReDim Preserve DCols(DC)
        DCols(DC).Nm = N
        DCols(DC).SrcCol = -1
        DCols(DC).SrcName = ""
        DCols(DC).PosSrcName = Nothing
        DCols(DC).IsDate = False
        DCols(DC).IsCurrency = False
        DCols(DC).DefPosSrcName = PN
        Keys.Add(DC, UCase(N))
        DC = DC + 1
    End Sub
    Public Sub AddDFrmt(ByRef DCols() As Frmts, ByRef DC As Integer, ByRef Keys As Collection, ByRef N As String, ParamArray PN() As String)

        ReDim Preserve DCols(DC)
        DCols(DC).Nm = N
        DCols(DC).SrcCol = -1
        DCols(DC).SrcName = ""
        DCols(DC).PosSrcName = Nothing
        DCols(DC).IsDate = True
        DCols(DC).IsCurrency = False
        DCols(DC).DefPosSrcName = PN
        Keys.Add(DC, UCase(N))
        DC = DC + 1
    End Sub
    Public Sub AddCFrmt(ByRef DCols() As Frmts, ByRef DC As Integer, ByRef Keys As Collection, ByRef N As String, ByVal ParamArray PN() As String)

        ReDim Preserve DCols(DC)
        DCols(DC).Nm = N
        DCols(DC).SrcCol = -1
        DCols(DC).SrcName = ""
        DCols(DC).PosSrcName = Nothing
        DCols(DC).IsDate = False
        DCols(DC).IsCurrency = True
        DCols(DC).DefPosSrcName = PN
        Keys.Add(DC, UCase(N))
        DC = DC + 1
    End Sub
    ''' <summary>
    ''' Returns -1 when nothing matches. Entries with SrcCol at 0 or more are skipped, so setting
    ''' SrcCol after a match sends a repeated header to the next format. PosSrcName is tried before
    ''' DefPosSrcName, and array order decides ties. For example, "Net_Amount." becomes "NetAmount"
    ''' and matches a candidate "net amount".
    ''' </summary>
    Public Function GetColID(ByVal DCols() As Frmts, ByRef N As String) As Integer
        Dim i, J As Integer
        Dim Srch As String
        Srch = Replace(N, " ", "")
        Srch = Replace(Srch, "_", "")
        Srch = Replace(Srch, ".", "")
        i = -1
        Try
            ' UBound throws on an unassigned array, so J becomes -1 and the loop does not run.
            J = UBound(DCols)
        Catch ex As Exception
            J = -1
        End Try

        For X As Integer = 0 To J
            If DCols(X).SrcCol >= 0 Then Continue For
            If DCols(X).PosSrcName IsNot Nothing AndAlso ExsistsIn(DCols(X).PosSrcName, Srch) Then
                i = X
                Exit For
            ElseIf DCols(X).DefPosSrcName IsNot Nothing AndAlso ExsistsIn(DCols(X).DefPosSrcName, Srch) Then
                i = X
                Exit For
            End If
        Next
        GetColID = i

    End Function
    Private Function ExsistsIn(ByVal T() As String, ByVal S As String) As Boolean
        Dim RV As Boolean = False

        ' Predicate takes a single argument, so the search text travels in the Fndr instance.
        Dim FND As New Fndr(S)
        ExsistsIn = Array.Exists(T, New Predicate(Of String)(AddressOf FND.Match))

    End Function
    Private Class Fndr
        Public SV As String = ""
        Public Sub New(ByVal V As String)
            SV = V
        End Sub
        Public Function Match(ByVal V As String) As Boolean
            ' Candidates lose spaces, underscores and dots, and case is ignored.
            Match = (StrComp(SV, Replace(Replace(Replace(V, " ", ""), "_", ""), ".", ""), CompareMethod.Text) = 0)
        End Function
    End Class

End Module
