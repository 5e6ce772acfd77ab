''' <summary>
''' Shared helpers of the forms: the test-mode flag, text-to-flag conversion, key filtering,
''' list view selection by record ID and the documents folder check.
''' </summary>
Module RTI

    ''' <summary>
    ''' True in an evaluation build: the About box says so and the HMRC sandbox is forced.
    ''' </summary>
    Public TestMode As Boolean = False

    ''' <summary>
    ''' "1", "TRUE", "YES", "T", "Y" and "X" in any case give True; anything else False.
    ''' </summary>
    Public Function SToB(ByVal S As String) As Boolean
        Select Case UCase(Trim(S))
            Case "1", "TRUE", "YES", "T", "Y", "X"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Key filter for whole numbers: control keys and digits pass, any other key becomes 0.
    ''' </summary>
    Public Function fNbrI(ByRef fKey As Short) As Short
        Select Case fKey
            Case &H0 To &H1F, &H30 To &H39
                fNbrI = fKey
            Case Else
                fNbrI = 0
        End Select
        fKey = fNbrI
    End Function

    ''' <summary>
    ''' A disabled box stays readable but cannot be edited or tabbed into.
    ''' </summary>
    Public Sub EnabTB(ByVal TB As TextBox, ByVal Enab As Boolean)
        TB.ReadOnly = Not Enab
        TB.TabStop = Enab
        TB.BackColor = If(Enab, SystemColors.Window, SystemColors.Control)
    End Sub

    ''' <summary>
    ''' The row whose Tag holds the record ID, or Nothing.
    ''' </summary>
    Public Function GetLVIByData(ByVal LV As ListView, ByVal ID As Long) As ListViewItem
        For Each LI As ListViewItem In LV.Items
            If Val(LI.Tag) = ID Then Return LI
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Selects the row whose Tag holds the record ID and scrolls it into view.
    ''' </summary>
    Public Sub setLVByData(ByVal LV As ListView, ByVal ID As Long)
        Dim LI As ListViewItem = GetLVIByData(LV, ID)
        If LI Is Nothing Then Exit Sub
        For Each SI As ListViewItem In LV.SelectedItems
            If SI IsNot LI Then SI.Selected = False
        Next
        LI.Selected = True
        LI.Focused = True
        LI.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Pads S on the right with C up to Ln characters; longer text is kept whole.
    ''' </summary>
    Public Function PadString(ByVal S As String, ByVal Ln As Integer, ByVal C As String) As String
        Return S.PadRight(Ln, CChar(C))
    End Function

    Public Sub Sleep(ByVal ms As Integer)
        Threading.Thread.Sleep(ms)
    End Sub

    ''' <summary>
    ''' True when the folder kept for Typ is set, creating it when it does not exist yet. Otherwise
    ''' the user is told to set it in the Application Settings.
    ''' </summary>
    Public Function ValidateFolder(ByVal Typ As String, ByVal Caption As String) As Boolean
        Dim F As String = Properties.Folder(Typ)
        If F = "" Then
            MsgBox("Please set the documents folder in the Application Settings.", MsgBoxStyle.Exclamation, "   " & Caption)
            Return False
        End If
        Try
            If Not My.Computer.FileSystem.DirectoryExists(F) Then My.Computer.FileSystem.CreateDirectory(F)
        Catch ex As Exception
            MsgBox("The documents folder [" & F & "] could not be created: " & ex.Message, MsgBoxStyle.Exclamation, "   " & Caption)
            Return False
        End Try
        Return True
    End Function

End Module
