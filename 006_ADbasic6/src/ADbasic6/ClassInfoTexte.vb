' Collects a block of consecutive text lines and reads them back in several forms. Zeile holds the
' number of the block's last line and must grow by one per ADD, or the block starts over. A
' description is the first line plus the lines right after it that begin with "+". A parameter
' entry is any line plus its own "+" lines. Outline uses Zeile and the line count to find the
' block's range. The write methods put "'''" before each line.
Imports System.Drawing.Printing

Namespace ADbasic6
Public Class ClassInfoTexte

    Private Texte As New List(Of String)
    ''' <summary>
    ''' Number of the last line added. -100 means no block yet; ADD then appends without checking,
    ''' and Loeschen sets it back to -100.
    ''' </summary>
    Public Zeile As Integer = -100


    ''' <summary>
    ''' Tests the trimmed line without regard to case but returns it in its own case. Returns ""
    ''' when no line matches.
    ''' </summary>
    Public Function C_Zeile() As String
        For Each Text As String In Me.Texte
            If Text.Trim.ToUpper.StartsWith("#C;") Then
                Return Text.Trim
            End If
        Next
        Return ""
    End Function

#Region "Aufräumen und Loeschen"
    Public Function CloneTexte() As List(Of String)
        Dim neu As New List(Of String)
        For Each l As String In Me.Texte
            neu.Add(l)
        Next
        Return neu
    End Function

    Public Function AnzahlZeilen() As Integer
        Return Me.Texte.Count
    End Function

    Public Sub Loeschen()
        Me.Texte.Clear()
        Me.Zeile = -100
    End Sub

    ''' <summary>
    ''' With Zeile 10, ADD(x, 11) appends, while ADD(x, 13) first clears the block, so the block
    ''' restarts at 13.
    ''' </summary>
    Public Sub ADD(ByVal Text As String, ByVal Zeile As Integer)
        If Me.Zeile >= 0 Then
            If Me.Zeile <> Zeile - 1 Then Me.Loeschen()
        End If
        Me.Texte.Add(Text)
        Me.Zeile = Zeile
    End Sub

#End Region

    Public Function Clone() As ClassInfoTexte
        Dim neu As New ClassInfoTexte

        For Each t As String In Me.Texte
            neu.Texte.Add(t)
        Next

        neu.Zeile = Me.Zeile
        Return neu
    End Function

    Public Sub New()

    End Sub

    Public Sub New(ByVal Text As String)
        ' CRLF is listed ahead of CR, so a CRLF pair gives one break, while a lone LF does not
        ' split. Zeile stays -100.
        Dim Lines() As String = Text.Split(New String() {vbCrLf, vbCr}, StringSplitOptions.None)
        For Each t As String In Lines
            Me.Texte.Add(t)
        Next
    End Sub

    ''' <summary>
    ''' Ergibt die Beschreibung ohne Zeilenumbruch
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Beschreibung_einzeilig() As String
        ' Example: "Sets gain", "+in <b>dB</b>", "Par 1" gives "Sets gain in dB". The "+" must be
        ' the line's first character, and the first line without one ends the description.
        Try
            Dim result As String = ""
            If Texte.Count > 0 Then
                result = Texte(0).Trim
            End If
            For n As Integer = 1 To Texte.Count - 1
                Dim zeileText As String = Texte(n)
                If Not zeileText.IndexOf("+"c) = 0 Then Exit For
                result &= " " & zeileText.Substring(1)
            Next
            result = result.Replace("<b>", "")
            result = result.Replace("</b>", "")
            result = result.Replace("<B>", "")
            result = result.Replace("</B>", "")
            result = result.Replace("<i>", "")
            result = result.Replace("</i>", "")
            result = result.Replace("<I>", "")
            result = result.Replace("</I>", "")
            result = result.Replace("<br>", "")
            Return result
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Joins the same lines as Beschreibung_einzeilig, but with "&lt;br&gt;" between them and with
    ''' the tags kept.
    ''' </summary>
    Public Function Beschreibung() As String
        Try
            Dim result As String = ""
            If Texte.Count > 0 Then
                result = Texte(0).Trim
            End If
            For n As Integer = 1 To Texte.Count - 1
                Dim zeileText As String = Texte(n)
                If Not zeileText.IndexOf("+"c) = 0 Then Exit For
                result &= "<br>" & zeileText.Substring(1)
            Next
            Return result
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Ergibt alle Zeilen...Schnittstelle für csv-Datei
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AlleZeilen() As String
        Try
            Dim result As String = ""
            If Texte.Count > 0 Then
                result = Texte(0).Trim
            End If
            ' Takes every line, not just the continuations. The "+" test uses the trimmed line,
            ' and the text kept is what follows the first "+" of the untrimmed line.
            For n As Integer = 1 To Texte.Count - 1
                Dim zeileText As String = Texte(n).Trim
                If zeileText.StartsWith("+") Then
                    zeileText = Texte(n).Substring(Texte(n).IndexOf("+"c) + 1)
                End If
                result &= "<br>" & zeileText
            Next
            Return result
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' ergibt den nte Parameter...+ Fortsetzung wird in den Parameter übernommen
    ''' </summary>
    ''' <param name="nr">erster Parameter =0</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Parameter(ByVal nr As Integer) As String
        Try
            If Me.Texte.Count = 0 Then Return ""
            Dim teil As String = ""
            Dim zaehler As Integer = 0
            ' Example: "A", "+b", "C" gives "A<br>b" for nr 0 and "C" for nr 1. For nr 2 it gives
            ' "", because the lines run out first. A negative nr skips the loop and also gives "".
            For n As Integer = 0 To nr
                teil = Me.Texte(zaehler)
                zaehler += 1
                Do Until zaehler >= Me.Texte.Count
                    Dim zeileText As String = Me.Texte(zaehler)
                    If Not zeileText.IndexOf("+"c) = 0 Then Exit Do
                    teil &= "<br>" & zeileText.Substring(1)
                    zaehler += 1
                Loop
                If n = nr Then
                    ' A lone LF survives the constructor's split, so CR and LF are removed here.
                    teil = teil.Replace(vbLf, "")
                    teil = teil.Replace(vbCr, "")
                    Return teil
                End If
                If zaehler = Me.Texte.Count Then Return ""
            Next
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' The range runs from row Zeile - count + 1 to row Zeile. The end column adds 3 for the "'''"
    ''' prefix. With no lines the index fails, and the catch leaves Outlines unchanged.
    ''' </summary>
    Public Sub Outline(ByVal Outlines As List(Of QWhale.Syntax.OutlineRange))
        Try
            'Kopfdaten
            Outlines.Add(New QWhale.Syntax.OutlineRange(New Point(0, Zeile - Me.Texte.Count + 1), New Point(Me.Texte(Me.Texte.Count - 1).Length + 3, Zeile), 0, " Description "))
        Catch ex As Exception
        End Try
    End Sub

#Region "In File schreiben"
    Public Sub in_File_Schreiben(ByVal SR As System.IO.StreamWriter)
        For Each Line As String In Me.Texte
            SR.WriteLine("'''" & Line)
        Next
    End Sub

    ''' <summary>
    ''' Pos is ByVal, so the caller's index does not move. Zeilen needs room for AnzahlZeilen
    ''' entries from Pos on.
    ''' </summary>
    Public Sub in_Zeilen_eintragen(ByRef Zeilen() As String, ByVal Pos As Integer)
        For Each Line As String In Me.Texte
            Zeilen(Pos) = "'''" & Line
            Pos += 1
        Next
    End Sub

#End Region

End Class
End Namespace
