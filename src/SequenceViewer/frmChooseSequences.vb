' Lets the user pick sequences from the chkChooseSequences checked list, which the caller fills
' before showing the form and reads, with blnOK, after it closes. Load resets blnOK, OK sets it
' true, Cancel sets it false, and All/None tick or clear every entry.
Namespace SequenceViewer
Public Class frmChooseSequences
    ''' <summary>
    ''' Stays False unless OK was clicked, including when the window is closed from its title bar.
    ''' </summary>
    Public blnOK As Boolean
    Private Sub frmChooseSequences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        blnOK = False
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        blnOK = True
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        blnOK = False
        Close()
    End Sub

    Private Sub chkChooseSequences_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkChooseSequences.SelectedIndexChanged

    End Sub

    Private Sub cmdNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNone.Click
        For i As Integer = 0 To chkChooseSequences.Items.Count - 1
            chkChooseSequences.SetItemChecked(i, False)
        Next i
    End Sub

    Private Sub cmdAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAll.Click
        For i As Integer = 0 To chkChooseSequences.Items.Count - 1
            chkChooseSequences.SetItemChecked(i, True)
        Next i
    End Sub
End Class
End Namespace
