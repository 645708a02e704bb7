' Lazily builds the shared ClassStruktur for the project itself. Unlike the system structures, it
' sets isSystemInclude to False and registers no functions or includes, so it starts empty.
Namespace ADbasic6
Public Class classProjectStruktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                Dim [myclass] As New classProjectStruktur

            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur
        _Struktur.Filename = "#Project#"
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = False
    End Sub


End Class
End Namespace
