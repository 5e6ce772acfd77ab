''' <summary>
''' The VAT return print template for a period, and the documents folder kept in place after the
''' settings change it.
''' </summary>
Module MoveXSL

    ''' <summary>
    ''' True for a period that ended before 1 April 2021, whose boxes 2, 4, 8 and 9 still speak of
    ''' EC member states. Text that is not a date counts as a later period.
    ''' </summary>
    Public Function IsPreApr2021(ByVal PeriodEnd As String) As Boolean
        Dim D As Date
        If Not Date.TryParse(PeriodEnd, D) Then Return False
        Return D < New Date(2021, 4, 1)
    End Function

    ''' <summary>
    ''' The printer template for a return with this period end: VATRET before April 2021 and
    ''' VATRET2021 from then on.
    ''' </summary>
    Public Function GetVRTmpName(ByVal PeriodEnd As String) As String
        If IsPreApr2021(PeriodEnd) Then Return "VATRET"
        Return "VATRET2021"
    End Function

    ''' <summary>
    ''' Makes the documents folder just chosen, so new documents can be saved there.
    ''' </summary>
    Public Sub MoveVAT()
        Dim F As String = VATFolder
        If F <> "" AndAlso Not My.Computer.FileSystem.DirectoryExists(F) Then My.Computer.FileSystem.CreateDirectory(F)
    End Sub

End Module
