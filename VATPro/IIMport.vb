''' <summary>
''' Implements _IImport; GetResData leaves the given ListView unchanged.
''' </summary>
Friend Class IImport
    Implements _IImport

    Public Sub GetResData(ByRef lv As System.Windows.Forms.ListView) Implements _IImport.GetResData

    End Sub

End Class
