' Shows the VAT registrations in a list view and lets the user link or unlink each one to a single
' sender by ticking it. The list can be filtered by name and reference, switched between all
' records and linked ones only, and linked or cleared in bulk after a confirmation. InitForm must
' be called first to set the sender id, and filter and button actions rebuild the list through
' PopLV. fgLoading and fgLoaded keep the check handler from writing links while the list is being
' filled or before the form is shown.
Option Strict Off
Option Explicit On
Imports HSDVATControls.RTI
Imports LandaVio.GlobalProcs
Friend Class setSndrLnks
    Inherits System.Windows.Forms.Form
    Protected m_CurX As Integer
    Protected m_CurY As Integer

    Protected LinkedOnly As Boolean = False
    Protected m_sndrID As Long

    ''' <summary>
    ''' fgLoading is True only while PopLV runs, and fgLoaded becomes True on Shown, so ticks made
    ''' while filling the list never reach SetLinks or ClearLinks.
    ''' </summary>
    Protected fgLoading As Boolean = False
    Protected fgLoaded As Boolean = False

    Private Sub Nbr_KeyPress(eventSender As System.Object, eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles findPRef.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        KeyAscii = fNbrI(KeyAscii)
        ' When fNbrI returns 0, the key is marked handled and so never reaches findPRef.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Public Sub InitForm(ByVal sndrID As Long, ByVal Capt As String)
        With Me
            .Text = "VAT Registrations linked to sender - " & Capt
            m_sndrID = sndrID
            PopLV()
        End With
    End Sub

    Private Sub findPName_TextChanged(sender As Object, e As EventArgs) Handles findPName.TextChanged, findPRef.TextChanged
        PopLV()
    End Sub

    Private Sub PopLV()
        fgLoading = True
        ' Passes the sender id, both filter texts and the view flag.
        My.Application.DataCon.PopulateLinkedVRs(lvVR, m_sndrID, findPName.Text, findPRef.Text, LinkedOnly)

        ' The caption names the other view, so after switching to linked-only it reads "Show All".
        If LinkedOnly Then
            ShowBtn.Text = "Show All"
        Else
            ShowBtn.Text = "Show Linked Only"
        End If
        fgLoading = False

    End Sub

    Private Sub CancelBtn_Click(sender As Object, e As EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub

    Private Sub ClearBtn_Click(sender As Object, e As EventArgs) Handles ClearBtn.Click
        ' Each assignment raises TextChanged, which also calls PopLV.
        findPName.Text = ""
        findPRef.Text = ""
        PopLV()
    End Sub

    Private Sub ShowBtn_Click(sender As Object, e As EventArgs) Handles ShowBtn.Click
        LinkedOnly = Not LinkedOnly
        PopLV()
    End Sub

    Private Sub LinkAllBtn_Click(sender As Object, e As EventArgs) Handles LinkAllBtn.Click

        With Me
            If MsgBox("Are yous sure that you want to link all VAT registration records to this sender?  This will remove any existing links to other senders?", vbYesNo + vbQuestion + vbDefaultButton2, "Link All") = vbYes Then
                ' Passes 0 where the check handler passes one registration's id, to act on all
                ' records.
                My.Application.DataCon.SetLinks(0, m_sndrID)
                PopLV()
            End If
        End With
    End Sub

    Private Sub RemoveBtn_Click(sender As Object, e As EventArgs) Handles RemoveBtn.Click
        With Me
            If MsgBox("Are yous sure that you wish to remove all links to this sender?", vbYesNo + vbQuestion + vbDefaultButton2, "Remove All") = vbYes Then
                My.Application.DataCon.ClearLinks(0, m_sndrID)
                PopLV()
            End If
        End With
    End Sub

    Private Sub lvVR_ItemChecked(sender As Object, e As System.Windows.Forms.ItemCheckedEventArgs) Handles lvVR.ItemChecked
        If Not (fgLoading Or Not fgLoaded) Then

            If e.Item.Checked Then
                ' set the link
                My.Application.DataCon.SetLinks(cLongS(e.Item.Tag), m_sndrID)
            Else
                My.Application.DataCon.ClearLinks(cLongS(e.Item.Tag), m_sndrID)
            End If
        End If


    End Sub

    Private Sub setSndrLnks_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        fgLoaded = True
    End Sub
End Class
