' Displays pin-assignment pages in its own browser window, which refuses to load any page whose
' extracted name lacks the "ica" prefix.
Namespace ADbasic6
Public Class FPinbelegung

    Public Sub Anzeigen(ByVal url As System.Uri, ByVal Owner As System.Windows.Forms.IWin32Window)
        WB1.Navigate(url)
        Me.Show()
        Me.BringToFront()
    End Sub

    Private Sub FHilfe_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = Windows.Forms.CloseReason.UserClosing Then
            ' Cancelling the close and hiding instead keeps this instance alive, so a caller
            ' holding it can show it again.
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub WB1_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WB1.Navigating
        Dim Seite As String = Seite_Extrahieren(e.Url)
        If Not Seite.StartsWith("ica") Then e.Cancel = True
    End Sub
End Class
End Namespace
