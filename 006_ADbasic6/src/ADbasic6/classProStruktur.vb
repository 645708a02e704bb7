' Lazily builds one shared ClassStruktur for the Pro/Pro II systems. The Struktur getter creates a
' throwaway instance only because its constructor fills the shared field. That constructor names
' the structure, marks it as a system include and registers one include file.
Namespace ADbasic6
Public Class classProStruktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                Dim [myclass] As New classProStruktur

            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur

        _Struktur.Filename = "#ADwin-Pro/Pro II"
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        '---------------------- Funktionen hinzufügen -------------------------------
        '---------------------- Includes hinzufügen -------------------------------
        _Struktur.Include_eintragen("ADwinPro_All.inc")

        '----------------------- Done -------------------------------
    End Sub


End Class
End Namespace
