' Collects a font size from four radio buttons into the public FontSize field, which the caller
' reads once the dialog has closed. Each CheckedChanged handler writes a fixed point size, and OK
' only closes the form.
Namespace SequenceViewer
Public Class frmChooseFont
    ''' <summary>
    ''' Starts at the small size, so closing the dialog without touching any button yields 8.25.
    ''' </summary>
    Public FontSize As Double = 8.25

    Private Sub frmChooseFont_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub radSmall_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radSmall.CheckedChanged
        FontSize = 8.25
    End Sub

    Private Sub radMedium_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radMedium.CheckedChanged
        FontSize = 16.0
    End Sub

    Private Sub radLarge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radLarge.CheckedChanged
        FontSize = 24.0
    End Sub

    Private Sub radExtraLarge_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radExtraLarge.CheckedChanged
        FontSize = 32.0
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Me.Close()
    End Sub
End Class
End Namespace
