''' <summary>
''' Progress form that starts a cDataImportV1 import on a worker thread the first time it is shown,
''' passing it four callbacks. Those callbacks (Complete, incPB, AddMsg, initPB) re-enter themselves
''' on the UI thread through Invoke before touching controls. IsProcessing blocks closing while the
''' import runs; Complete clears it and closes the form, and the cancel button aborts the thread
''' after confirmation. Callers set Con before showing the form.
''' </summary>
Public Class frmDateImpV1

    'variables for public use
    Public Con As LandaVio.DataConnection

    'variables for local use
    Protected Importer As cDataImportV1
    Protected WorkerThread As System.Threading.Thread
    ''' <summary>
    ''' Guards Shown so the import starts only once per form instance.
    ''' </summary>
    Protected Proc As Boolean = True
    Protected IsProcessing As Boolean
    ''' <summary>
    ''' When True, the next message replaces the text box contents instead of being appended.
    ''' </summary>
    Protected ClrMB As Boolean


    Private Sub frmAccImp_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If IsProcessing Then
            ' Cancels any close attempt while the import runs, including the title-bar close
            ' button.
            e.Cancel = True
        End If
    End Sub

    Private Sub frmAccImp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    End Sub

    Private Sub frmAccImp_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        If Proc = False Then Exit Sub
        Proc = False

        ProgressBar1.Value = 0
        TextBox1.Text = ""
        ClrMB = True
        IsProcessing = True
        Importer = New cDataImportV1(Con, _
                                     New AddInFunctions.dlgComplete(AddressOf Complete), _
                                     New AddInFunctions.dlgincPB(AddressOf incPB), _
                                     New AddInFunctions.dlgAddMsg(AddressOf AddMsg), _
                                     New AddInFunctions.dlginitPB(AddressOf initPB))
        WorkerThread = New System.Threading.Thread(AddressOf Importer.Proc)
        WorkerThread.Start()

    End Sub

    Public Sub Complete(ByVal IsSucc As Boolean, ByVal NoFile As Long, ByVal msg As String)
        If Me.InvokeRequired Then
            ' Re-enters this method on the UI thread; Invoke blocks the worker until it returns.
            Dim d As New AddInFunctions.dlgComplete(AddressOf Complete)
            Me.Invoke(d, New Object() {IsSucc, NoFile, msg})
        Else
            If IsSucc Then
                Dim txt As String = ""
                ' Chooses singular wording for exactly one file, e.g. 1 gives "1 file has been
                ' imported." and 3 gives "3 files have been imported."
                If NoFile = 1 Then
                    txt = NoFile & " file has been imported."
                Else
                    txt = NoFile & " files have been imported."
                End If
                AddMsg("Process Complete: " & txt)
                MsgBox(txt, MsgBoxStyle.OkOnly, "   Process Complete")
            Else
                ' A failure with an empty message closes the form without any report.
                If msg <> "" Then
                    AddMsg("Error Occurred: " & msg)
                    MsgBox(msg, MsgBoxStyle.Exclamation, "Error Occurred")
                End If
            End If
            IsProcessing = False
            Application.DoEvents()
            Me.Close()
        End If
    End Sub


    Public Sub incPB()
        If Me.InvokeRequired Then
            Dim d As New AddInFunctions.dlgincPB(AddressOf incPB)
            Me.Invoke(d)
        Else
            ' Clamps at Maximum so increments beyond the count passed to initPB do not raise an
            ' out-of-range error.
            If ProgressBar1.Value < ProgressBar1.Maximum Then
                ProgressBar1.Value = ProgressBar1.Value + 1
            End If
            Application.DoEvents()
        End If

    End Sub

    Public Sub initPB(ByVal Max As Long)
        If Me.InvokeRequired Then
            Dim d As New AddInFunctions.dlginitPB(AddressOf initPB)
            Me.Invoke(d, New Object() {Max})
        Else
            ' A zero or negative Max becomes 1, keeping Maximum positive; the Long is then
            ' narrowed with CInt.
            Dim mx As Long = 1
            If Max > 0 Then mx = Max
            ProgressBar1.Minimum = 0
            ProgressBar1.Value = 0
            ProgressBar1.Maximum = CInt(mx)
            Application.DoEvents()
        End If

    End Sub

    Public Sub AddMsg(ByVal msg As String)
        ' Empty messages are dropped before any marshalling.
        If msg <> "" Then
            If Me.InvokeRequired Then
                Dim d As New AddInFunctions.dlgAddMsg(AddressOf AddMsg)
                Me.Invoke(d, New Object() {msg})
            Else
                If ClrMB Then
                    TextBox1.Text = msg
                    ClrMB = False
                Else
                    TextBox1.AppendText(vbNewLine & msg)
                End If
                Application.DoEvents()
            End If
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If IsProcessing AndAlso WorkerThread IsNot Nothing Then
            If MsgBox("Are you sure?", MsgBoxStyle.YesNo Or _
                                                       MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, _
                                                       "   Cancel Process") = MsgBoxResult.Yes Then
                ' Aborts the worker directly; IsProcessing is cleared before Close so the
                ' FormClosing handler lets the form close.
                WorkerThread.Abort()
                IsProcessing = False
                Me.Close()
            End If
        End If
    End Sub
End Class
