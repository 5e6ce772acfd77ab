' Declares the callback signatures a background import uses to report messages and progress to a
' form; IsEnabled returns False for every input.
Imports LandaVio

Public Class AddInFunctions
    Delegate Sub dlgAddMsg(ByVal msg As String)
    Delegate Sub dlgincPB()
    Delegate Sub dlginitPB(ByVal Max As Long)
    Delegate Sub dlgComplete(ByVal IsSucc As Boolean, ByVal NoFile As Long, ByVal msg As String)
    Delegate Sub dlgEditMappings()

    Public Shared Function IsEnabled(ByVal m_con As DataConnection, ByVal xmlPth As String, ByVal Ref As String) As Boolean
        Return False
    End Function


End Class
