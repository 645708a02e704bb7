' Builds a shared ClassStruktur for the AlreVia-Pro/Pro II system include on first access and
' returns that same table afterwards. The constructor fills the field that the getter reads.
Imports QWhaleEditor.Framework.Parsers
Imports System.Windows.Forms
Imports ADbasic6.Allgemeines

Namespace ADbasic6.AlreVia

Public Class classProStruktur

    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                ' Kept only for the constructor's side effect of filling _Struktur.
                Dim d As New classProStruktur
            End If
            Return _Struktur
        End Get
    End Property


    ''' <summary>
    ''' This table registers no functions of its own, only the include file AlreViaPro_All.inc.
    ''' </summary>
    Public Sub New()
        _Struktur = New ClassStruktur
        _Struktur.Filename = "#AlreVia-Pro/Pro II"
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        _Struktur.Include_eintragen("AlreViaPro_All.inc")
    End Sub

End Class


End Namespace
