' Lazily builds one shared ClassStruktur for the ADwin-X system. The Struktur getter creates a
' throwaway instance only because its constructor fills the shared field. That constructor names
' the structure, marks it as a system include and registers a single include file.
Namespace ADbasic6
Public Class classXStruktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                Dim [myclass] As New classXStruktur
            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur

        _Struktur.Filename = "#ADwin-X"
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        '---------------------- Funktionen hinzufügen -------------------------------
        '---------------------- Includes hinzufügen -------------------------------
        _Struktur.Include_eintragen("ADwin-X.inc")

        '----------------------- Done -------------------------------
    End Sub


End Class
End Namespace
