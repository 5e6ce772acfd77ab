' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.DriveListBox (the VB6 compatibility
' library is not in Mono): a drop-down list of this machine's drives.
''' <summary>
''' Lists the machine's fixed, removable, network and CD drives by their root ("C:\" on Windows,
''' "/" and other mount points here). Setting Drive to a path selects the drive that holds it,
''' which raises SelectedIndexChanged.
''' </summary>
Public Class DriveListBox
    Inherits ComboBox

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
        For Each D As DriveInfo In DriveInfo.GetDrives()
            Select Case D.DriveType
                Case DriveType.Fixed, DriveType.Removable, DriveType.Network, DriveType.CDRom
                    Items.Add(D.Name)
            End Select
        Next
    End Sub

    ''' <summary>
    ''' The selected drive's root. Set to a path, it selects the drive with the longest root the
    ''' path starts with; a drive letter this machine lacks (the forms ask for "C:") selects the
    ''' first drive, which here is the file system's root.
    ''' </summary>
    Public Property Drive As String
        Get
            Return CStr(SelectedItem)
        End Get
        Set(value As String)
            Dim P As String = DirListBox.ToLocalPath(value)
            Dim Best As Integer = 0, BestLen As Integer = 0
            For i As Integer = 0 To Items.Count - 1
                Dim R As String = CStr(Items(i))
                If R.Length > BestLen AndAlso P.StartsWith(R, StringComparison.OrdinalIgnoreCase) Then
                    Best = i
                    BestLen = R.Length
                End If
            Next
            If Items.Count > 0 Then SelectedIndex = Best
        End Set
    End Property
End Class
