' Sets a public flag when the user presses the cancel button.
Namespace ADbasic6
Public Class FHilfeInfo

    Public Abbruch As Boolean = False

    Private Sub BAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAbbruch.Click
        Abbruch = True
    End Sub

End Class
End Namespace
