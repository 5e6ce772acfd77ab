' Guards the payrolls file against use by two people at once. It keeps an XML lock file next to
' it, named with a "_LOCK" suffix, that records who holds the lock, on which computer, and since
' when. LockPRFile claims or renews the lock when it is free or already this user's, and
' UnlockPRFile clears it, but only after a successful lock has set the shared Locked flag. Both
' open the file exclusively, read it, truncate it, rewrite it and close it.
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Public Module Locking
    ''' <summary>
    ''' Set only by a successful LockPRFile; UnlockPRFile does nothing while it is False.
    ''' </summary>
    Private Locked As Boolean = False
    Public Sub UnlockPRFile(Optional ByVal PRF As String = "")
        If Locked Then
            Dim useThis As String = PRF
            If useThis = "" Then
                useThis = Properties.PayrollsFile
            End If
            Dim LockFile As String = useThis & "_LOCK"
            Dim FS As FileStream = Nothing
            Try
                FS = GetFileStream(LockFile)
                Dim LO As [lock] = GetLockObj(FS)
                ' Only this computer and user's own lock is cleared; someone else's lock is left
                ' as found.
                If LO.CompName = My.Computer.Name And LO.UserName = My.User.Name Then
                    LO.CompName = ""
                    LO.UserName = ""
                    LO.LockTime = DateTime.MinValue
                    ' Truncating also moves the position back to zero after the read, so the new
                    ' XML replaces the old instead of being appended.
                    FS.SetLength(0)
                    SetLockObj(FS, LO)
                End If
                FS.Close()
            Catch ex As LockException
                MsgBox(ex.Message, MsgBoxStyle.Exclamation, "File Lock Error")
            Catch ex As Exception
                If FS IsNot Nothing Then FS.Close()
            End Try
        End If
    End Sub
    Function LockPRFile() As Boolean
        Dim LockFile As String = Properties.PayrollsFile & "_LOCK"
        Dim FS As FileStream = Nothing
        Dim LockedOK As Boolean = False
        Try
            FS = GetFileStream(LockFile)
            Dim LO As [lock] = GetLockObj(FS)
            If LO.CompName = My.Computer.Name And LO.UserName = My.User.Name Then
                LO.LockTime = Date.Now
                FS.SetLength(0)
                SetLockObj(FS, LO)
                LockedOK = True
                Locked = True
            ElseIf LO.CompName <> "" And LO.UserName <> "" Then
                Dim SB As New System.Text.StringBuilder
                SB.AppendFormat("This application is currently being run on {2} by {1}.{0}This application has been running since {3}.", vbCrLf, LO.UserName, LO.CompName, Format(LO.LockTime, "dd/MM/yyyy HH:mm"))
                MsgBox(SB.ToString, MsgBoxStyle.Information, "   Application Locked")
            Else
                LO.CompName = My.Computer.Name
                LO.UserName = My.User.Name
                LO.LockTime = Date.Now
                FS.SetLength(0)
                SetLockObj(FS, LO)
                LockedOK = True
                Locked = True
            End If
            FS.Close()
        Catch ex As LockException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "File Lock Error")
        Catch ex As Exception
            If FS IsNot Nothing Then FS.Close()
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "File Lock Error")
        End Try
        Return LockedOK
    End Function

    ''' <summary>
    ''' An empty or unreadable lock file yields a blank lock instead of an error.
    ''' </summary>
    Private Function GetLockObj(ByVal FS As FileStream) As [lock]
        Dim LO As [lock]
        Try
            Dim LocSer As New XmlSerializer(GetType([lock]))
            LO = LocSer.Deserialize(FS)
        Catch ex As Exception
            LO = New [lock]
        End Try
        Return LO
    End Function
    Private Sub SetLockObj(ByVal FS As FileStream, ByVal LO As [lock])
        Dim LocSer As New XmlSerializer(LO.GetType)
        LocSer.Serialize(FS, LO)
    End Sub
    ''' <summary>
    ''' Retries the exclusive open up to 10 times, 100 ms apart, and throws LockException if every
    ''' try fails.
    ''' </summary>
    Private Function GetFileStream(ByVal P As String) As FileStream
        Dim FS As FileStream = Nothing

        Dim BadFile As Boolean = True
        Dim CNT As Long = 0
        Do
            Try
                FS = New FileStream(P, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.None)
                BadFile = False
            Catch ex As Exception
                RTI.Sleep(100)
                CNT += 1
            End Try
        Loop While BadFile And CNT < 10

        If FS Is Nothing Then Throw New LockException
        Return (FS)
    End Function

    Public Class [lock]
        Public Property UserName As String
        Public Property CompName As String
        Public Property LockTime As DateTime
    End Class

    Private Class LockException
        Inherits Exception
        Public Sub New()
            MyBase.New("Issue With File Lock")
        End Sub
    End Class

End Module
