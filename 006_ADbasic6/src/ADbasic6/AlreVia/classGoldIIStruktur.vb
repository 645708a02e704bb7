' Builds a shared ClassStruktur for the AlreVia-Gold II system include on first access. Every
' later caller gets that same table until an explicit New replaces it.
Imports QWhaleEditor.Framework.Parsers
Imports System.Windows.Forms
Imports ADbasic6.Allgemeines

Namespace ADbasic6.AlreVia

Public Class classGoldIIStruktur

    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                ' The instance itself is discarded; only its constructor's side effect of
                ' assigning _Struktur matters.
                Dim d As New classGoldIIStruktur
            End If
            Return _Struktur
        End Get
    End Property

    ''' <summary>
    ''' This table registers no functions of its own, only the include file AlreViaGoldII.inc.
    ''' </summary>
    Public Sub New()
        _Struktur = New ClassStruktur
        _Struktur.Filename = "#AlreVia-Gold II"
        ' The shared flag is switched on before the include is registered.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        _Struktur.Include_eintragen("AlreViaGoldII.inc")
    End Sub

End Class

End Namespace
