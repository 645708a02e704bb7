''' <summary>
''' A form whose cancel button sets the public Abbruch flag for other code to read.
''' </summary>
Public Class FHilfeInfo
    Public Abbruch As Boolean = False

    Private Sub BAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAbbruch.Click
        Abbruch = True
    End Sub
End Class
