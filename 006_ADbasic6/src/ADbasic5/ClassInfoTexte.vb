' Holds the consecutive comment lines that describe one code item, stored without their comment
' marker, together with the editor line of the last one. ADD collects lines one at a time and
' starts a new block whenever a line is not directly below the previous one. The reading methods
' treat a line starting with + as a continuation of the entry above it. They render the entries as
' a one-line summary, as HTML joined with <br>, or as a numbered entry. The block can be written
' back with its marker into a stream or a line array, and registered as a collapsible outline
' range.
Imports QWhale.Syntax
Namespace ADbasic5
Public Class ClassInfoTexte
    Private Texte As New List(Of String)
    ''' <summary>
    ''' -100 marks an empty block, and any negative value lets the next ADD append without clearing.
    ''' </summary>
    Public Zeile As Integer = -100
    Public Function AnzahlZeilen() As Integer
        Return Texte.Count
    End Function

    Public Sub Loeschen()
        Texte.Clear()
        Zeile = -100
    End Sub
    Public Sub ADD(ByVal Text As String, ByVal Zeile As Integer)
        If Me.Zeile >= 0 And Me.Zeile <> Zeile - 1 Then
            Loeschen()
        End If
        Texte.Add(Text)
        Me.Zeile = Zeile
    End Sub
    Public Function Clone() As ClassInfoTexte
        Dim daten As New ClassInfoTexte
        For Each t In Texte
            daten.Texte.Add(t)
        Next
        daten.Zeile = Zeile
        Return daten
    End Function
    Public Sub New()

    End Sub
    Public Sub New(ByVal Text As String)
        ' Splits on CR and drops the LF that follows it at the start of each piece.
        For Each t As String In Text.Split(CChar(vbCr))
            Texte.Add(t.TrimStart(CChar(vbLf)))
        Next
    End Sub
#Region "Lesen"
    Public Function Beschreibung_einzeilig() As String
        Try
            Dim b As String = ""
            If Texte.Count > 0 Then b = Texte(0).Trim
            For i As Integer = 1 To Texte.Count - 1
                Dim a As String = Texte(i)
                ' Only lines whose very first character is + continue the first entry, and the
                ' first other line ends the summary.
                If a.IndexOf("+"c) <> 0 Then Exit For
                b &= " " & a.Substring(1)
            Next
            b = b.Replace("<b>", "")
            b = b.Replace("</b>", "")
            b = b.Replace("<B>", "")
            b = b.Replace("</B>", "")
            b = b.Replace("<i>", "")
            b = b.Replace("</i>", "")
            b = b.Replace("<I>", "")
            b = b.Replace("</I>", "")
            b = b.Replace("<br>", "")

            Return b
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Public Function Beschreibung() As String
        Try
            Dim b As String = ""
            If Texte.Count > 0 Then b = Texte(0).Trim
            For i As Integer = 1 To Texte.Count - 1
                Dim a As String = Texte(i)
                If a.IndexOf("+"c) <> 0 Then Exit For
                b &= "<br>" & a.Substring(1)
            Next
            Return b
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Public Function AlleZeilen() As String
        Try
            Dim b As String = ""
            If Texte.Count > 0 Then b = Texte(0).Trim
            For i As Integer = 1 To Texte.Count - 1
                Dim a As String = Texte(i).Trim
                If a.StartsWith("+") Then a = a.Substring(1)
                b &= "<br>" & a
            Next
            Return b
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
    Public Function Parameter(ByVal nr As Integer) As String
        Try
            If Texte.Count = 0 Then Return ""
            Dim pos As Integer = 0
            Dim Txt As String = ""
            Dim i As Integer = 0
            ' Each entry is a line not starting with + followed by its + lines. With Texte
            ' {"Desc", "+more", "p1"}, nr 0 gives Desc<br>more, nr 1 gives p1, and nr 2 runs past
            ' the end and gives an empty string.
            For p As Integer = 0 To nr
                Txt = Texte(i)
                i += 1
                Do While i < Texte.Count
                    Dim a As String = Texte(i)
                    If a.IndexOf("+"c) <> 0 Then Exit Do
                    Txt &= "<br>" & a.Substring(1)
                    i += 1
                Loop
                If p = nr Then
                    Txt = Txt.Replace(vbLf, "")
                    Txt = Txt.Replace(vbCr, "")
                    Return Txt
                End If
                If i = Texte.Count Then Return ""
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function
#End Region
    Public Sub Outline(ByVal Outlines As List(Of OutlineRange))
        Try
            ' The range spans from column 0 of the block's first line to the end of its last line,
            ' and the +3 covers the three-apostrophe prefix. With an empty block, Texte(-1) throws
            ' and nothing is added.
            Outlines.Add(New OutlineRange(New Point(0, Zeile - Texte.Count + 1), New Point(Texte(Texte.Count - 1).Length + 3, Zeile), 0, " Description "))
        Catch ex As Exception

        End Try
    End Sub
    Public Sub in_File_Schreiben(ByVal SR As IO.StreamWriter)
        For Each t As String In Texte
            SR.WriteLine("'''" & t)
        Next
    End Sub
    Public Sub in_Zeilen_eintragen(ByRef Zeilen() As String, ByVal Pos As Integer)
        For Each t As String In Texte
            ' Pos is ByVal, so the caller's index stays unchanged, and the array needs room for
            ' AnzahlZeilen entries from Pos.
            Zeilen(Pos) = "'''" & t
            Pos += 1
        Next
    End Sub
End Class
End Namespace
