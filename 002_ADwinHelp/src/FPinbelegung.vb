' Shows a page in a browser control that is kept alive between uses and refuses to navigate to any
' page whose name, as cut out by Seite_Extrahieren, does not start with "ica".
Imports System.Windows.Forms

Public Class FPinbelegung

    Public Sub Anzeigen(ByVal url As System.Uri, ByVal Owner As System.Windows.Forms.IWin32Window)
        WB1.Navigate(url)

        Me.Show()
        BringToFront()

    End Sub
    Private Sub FPinbelegung_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close only hides the form, so a later Anzeigen call reuses it.
        If (e.CloseReason = CloseReason.UserClosing) Then
            e.Cancel = True
            Me.Hide()
        End If
    End Sub

    Private Sub WB1_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WB1.Navigating
        Dim Datei As String
        Datei = Seite_Extrahieren(e.Url)
        ' An unrecognised URL yields an empty name, so that navigation is cancelled too.
        If Not Datei.StartsWith("ica") Then e.Cancel = True
    End Sub

End Class
