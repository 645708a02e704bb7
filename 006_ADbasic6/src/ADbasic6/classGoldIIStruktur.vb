' Lazily builds one shared ClassStruktur for the Gold II system. The Struktur getter creates a
' throwaway instance only because its constructor fills the shared field. That constructor names
' the structure, marks it as a system include and registers a single include file.
Namespace ADbasic6
Public Class classGoldIIStruktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                Dim [myclass] As New classGoldIIStruktur

            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur

        _Struktur.Filename = "#ADwin-Gold II"
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        '---------------------- Funktionen hinzufügen -------------------------------
        '---------------------- Includes hinzufügen -------------------------------
        _Struktur.Include_eintragen("ADwinGoldII.inc")

        '----------------------- Done -------------------------------
    End Sub


End Class
End Namespace
