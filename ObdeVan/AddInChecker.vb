Imports LandaVio

''' <summary>
''' Lets an installed add-in take the place of the program's own import.
''' </summary>
Public Module AddInChecker

    ''' <summary>
    ''' When the batch-import add-in is installed and ticked among the processing functions, runs
    ''' it in place of the spreadsheet import and returns True; otherwise returns False.
    ''' </summary>
    Public Function RunAddInInstead(ByVal Con As DataConnection, ByVal Pin As String) As Boolean
        If Not (Con.GetProcFuncEnabled("DATIMP") AndAlso AddInCodes.IsAddInInstalled(Con, "DATIMP", Pin)) Then Return False
        Dim F As New frmDateImpV1
        F.Con = Con
        F.ShowDialog()
        Return True
    End Function

End Module
