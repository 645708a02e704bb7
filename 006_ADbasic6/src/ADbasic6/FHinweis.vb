' Reusable non-modal notice window. Closing hides it instead of disposing it, except at Windows
' shutdown.
Namespace ADbasic6
Public Class FHinweis

  Public Sub Anzeigen(ByVal Text As String)
    LInfo.Text = Text
    If Not Visible Then Show()
  End Sub

  Private Sub FHinweis_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Me.Hide()
    If e.CloseReason <> Windows.Forms.CloseReason.WindowsShutDown Then
      e.Cancel = True
    End If
  End Sub
End Class
End Namespace
