' Centres a boot-notice form over the main form, shows it modelessly and repaints it at once.
Namespace ADbasic6
Public Class FBootingHinweis
    Public Sub Anzeigen(ByVal FH As FHauptform)
        Dim Lef As Integer = CInt(((FH.Width - Me.Width) / 2) + FH.Left)
        Dim Tops As Integer = CInt(((FH.Height - Me.Height) / 2) + FH.Top)
        Me.Location = New Point(Lef, Tops)
        Me.Show(FH)
        Me.Refresh()
    End Sub
End Class
End Namespace
