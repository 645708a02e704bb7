' Paints completion hint text, choosing the font by lexer type and splitting each hint string into
' display text and per-character color data. Strings that start with ChrW(1) carry their own
' colors. Other strings are shortcut text, are formatted by an AlreviaParser lexer, or get False.
' Any exception also returns False.
Imports QWhale.Editor.CodeCompletion
Imports QWhale.Common
Imports System.Drawing
Imports System.Windows
Imports System.Windows.Forms
Imports QWhale.Syntax.Lexer
Imports ADbasic5.AlreVia


Namespace ADbasic5
Public Class MyHintSyntaxPaint
    Inherits HintSyntaxPaint

    Dim FontOriginal As New Font("Microsoft Sans Serif", 8.25)
    Dim FontAlreVia As New Font("Courier New", 10)
    Public AlreviaParser As AlreviaParser

    Public Sub New(ByVal Painter As IPainter, ByVal control As Control)

        MyBase.New(Painter, control)

    End Sub


    Public Overrides Function PrepareData(ByVal state As Integer, _
            ByVal style As FontStyle, ByRef s As String, ByRef colorData As Short()) As Boolean

        Try
            painter.Font = If(TypeOf Lexer Is AlreviaParser, FontAlreVia, FontOriginal)
            If s = String.Empty Then Return False

            If s(0) <> ChrW(1) Then

                If s.IndexOf("Shortcut:") >= 0 Then

                    ' Shortcut lines get all-zero color data and are drawn in the original font.
                    colorData = New Short(0 To s.Length - 1) {}
                    painter.Font = FontOriginal
                    Return True

                ElseIf TypeOf Lexer Is AlreviaParser Then

                    DirectCast(Lexer, AlreviaParser).FormatOutlineHint(s, colorData)
                    Return True

                Else

                    Return False

                End If

            End If

            s = s.Remove(0, 1)
            ' After the marker is removed, the text is followed by two digits per character, so
            ' the text is one third of the string. For example, 9 characters give 3 text
            ' characters, with their colors read at indexes 3–4, 5–6 and 7–8.
            Dim length As Integer = CInt(s.Length / 3)
            colorData = New Short(0 To length - 1) {}
            For i As Integer = 0 To length - 1
                Dim su As String = s.Substring(i * 2 + length, 2)
                ' If a digit pair cannot be parsed, that character's color is 0.
                Short.TryParse(su, colorData(i))
            Next
            s = s.Substring(0, length)

            Return True

        Catch ex As Exception

            Return False

        End Try

    End Function

End Class
End Namespace
