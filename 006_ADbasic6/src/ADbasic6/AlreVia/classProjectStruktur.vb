' Lazily creates a shared, initially empty ClassStruktur named '#Project#'. It is the only table
' here marked as not a system include, and it registers neither functions nor includes.
Imports QWhaleEditor.Framework.Parsers
Imports System.Windows.Forms
Imports ADbasic6.Allgemeines

Namespace ADbasic6.AlreVia

Public Class classProjectStruktur

    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                Dim d As New classProjectStruktur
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
