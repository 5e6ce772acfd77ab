' Lets the user pick one record from a filtered list view and hands the choice back to the caller.
' The caller first calls InitForm with a connection. After that, every change to the name or
' reference filter or to the checkbox refills the list through Con.PopulateVatRegLV. OK (or a
' double-click) stores the selected item's Tag as vrID and sets IsOK, and the caller reads IsOK,
' vrID and IncDereg once the form closes.
Option Strict Off
Option Explicit On

Imports LandaVio
Imports LandaVio.GlobalProcs

Friend Class selectVatReg
    Inherits System.Windows.Forms.Form

    Public Con As DataConnection


    ''' <summary>
    ''' Each keystroke in the reference filter is passed through miscCode.fNbrI. A result of 0
    ''' swallows the key; otherwise the returned character replaces the typed one.
    ''' </summary>
    Private Sub Nbr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles findPRef.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = miscCode.fNbrI(KeyAscii)
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Protected m_IsOK As Boolean = False
    Protected m_vrID As Long = 0
    Protected m_IncDereg As Boolean = False
    Public ReadOnly Property IsOK() As Boolean
        Get
            Return m_IsOK
        End Get
    End Property

    Public ReadOnly Property vrID() As Long
        Get
            Return m_vrID
        End Get
    End Property
    Public ReadOnly Property IncDereg() As Boolean
        Get
            Return m_IncDereg
        End Get
    End Property

    Public Sub InitForm(ByVal fCon As DataConnection, ByVal f_IncDereg As Boolean, ByVal IsVis As Boolean)
        ' Con must be assigned before Checked is set, because changing Checked raises
        ' CheckedChanged, which calls PopLV and uses Con.
        Con = fCon
        chkIncDereg.Visible = IsVis
        chkIncDereg.Checked = f_IncDereg
        m_IncDereg = f_IncDereg
        ' Called explicitly because setting Checked to its current value raises no event, so the
        ' list would otherwise stay empty.
        PopLV()

    End Sub
    Private Sub findPName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles findPName.TextChanged, chkIncDereg.CheckedChanged, findPRef.TextChanged
        PopLV()
    End Sub

    Private Sub PopLV()
        Dim Acc_only As Boolean = True
        ' A checked box passes False, which widens the query.
        If chkIncDereg.Checked Then Acc_only = False
        Con.PopulateVatRegLV(lvVR, findPName.Text, findPRef.Text, Acc_only, True)

    End Sub

    Private Sub CancelBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Close()
    End Sub
    Private Sub OkBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkBtn.Click

        If lvVR.SelectedItems.Count = 0 Then
            MsgBox("Please select a company")
            Exit Sub
        End If
        ' IsOK stays False on Cancel or a window close, so callers can tell no choice was made.
        m_vrID = cLongS(lvVR.SelectedItems(0).Tag)
        m_IncDereg = chkIncDereg.Checked
        m_IsOK = True
        Me.Close()

    End Sub
    ''' <summary>
    ''' Last pointer position over the list. DoubleClick carries no coordinates, so the hit test
    ''' relies on these.
    ''' </summary>
    Protected m_CurX As Integer = 0
    Protected m_CurY As Integer = 0

    Private Sub lvPayrolls_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvVR.DoubleClick
        Dim ht As System.Windows.Forms.ListViewHitTestInfo
        ht = lvVR.HitTest(m_CurX, m_CurY)
        If ht IsNot Nothing Then
            If ht.Item IsNot Nothing Then
                ht.Item.Selected = True
                OkBtn_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub lvPayrolls_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvVR.MouseMove
        m_CurX = e.X
        m_CurY = e.Y
    End Sub
    Private Sub lvPayrolls_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvVR.SelectedIndexChanged

    End Sub

    Private Sub ClearBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ClearBtn.Click
        findPName.Text = ""
        findPRef.Text = ""
        chkIncDereg.Checked = False
        ' Ensures one refresh even when the fields were already blank and no change events fired.
        PopLV()
    End Sub
End Class
