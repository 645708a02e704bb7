''' <summary>
''' The image lists of the viewer's forms are filled with blank placeholders here (their images are
''' not in the repository, and Mono can't read an image list stream from resources).
''' </summary>
Module Platzhalter
    Public Function Leere_Bilder(ByVal Anzahl As Integer) As System.Drawing.Image()
        Dim Bilder(Anzahl - 1) As System.Drawing.Image
        For i As Integer = 0 To Anzahl - 1
            Bilder(i) = New System.Drawing.Bitmap(16, 16)
        Next
        Return Bilder
    End Function
End Module
