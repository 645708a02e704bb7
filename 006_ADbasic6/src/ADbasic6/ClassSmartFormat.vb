' Works out the whitespace edits for one line of code without applying them. ZeichenOrganisieren
' turns the per-character codes into Typ classes. SmartFormatLine then walks the line, counting
' the spaces before the current character, and hands each class to a rule. The rules append
' TextUndo entries (start, length removed, text inserted) to the shared operations list, with
' starts given as offsets in the unchanged line. Comment alignment needs the earlier edits to find
' its column, so it removes duplicate edits first and sums their size changes. A final pass drops
' edits that share a start.
Namespace ADbasic6
Public Class ClassSmartFormat

#Region "ZeichenOrganisieren"
    ''' <summary>
    ''' Operator, Kommentar and Reserviertes_Wort can arrive in textData. The other members, and
    ''' Kommentar for an apostrophe, are set from the character itself.
    ''' </summary>
    Public Enum Typ As Short

        Tab = 5000
        [Operator] = 2
        KlammerAuf = 3000
        KlammerZu = 4000
        Komma = 2000
        Sonstiges = 1000
        Leerzeichen = 257
        Kommentar = 4
        Reserviertes_Wort = 9
        StringHochkomma = 10
    End Enum

    Public Function ZeichenOrganisieren(ByVal text As String, ByVal textData() As Short) As Short()
        Dim dies() As Short = textData.Clone
        Dim operatoren() As Char = "+-=*/<>^".ToCharArray

        For n As Integer = 0 To dies.Length - 1
            If dies(n) = 0 Then Return Nothing
            If dies(n) = Typ.Operator Then
                If Array.IndexOf(operatoren, text(n)) = -1 Then dies(n) = Typ.Sonstiges
            End If
            Select Case dies(n)
                Case Typ.Kommentar
                Case Else
                    Select Case text(n)
                        Case " "c : dies(n) = Typ.Leerzeichen
                        Case ","c : dies(n) = Typ.Komma
                        Case "("c, "["c : dies(n) = Typ.KlammerAuf
                        Case ")"c, "]"c : dies(n) = Typ.KlammerZu
                        Case "'"c : dies(n) = Typ.Kommentar
                        Case CChar(vbTab) : dies(n) = Typ.Tab
                        Case """"c
                            dies(n) = Typ.StringHochkomma
                    End Select
            End Select
        Next
        Return dies
    End Function
#End Region

#Region "Leerzeichen"

    ''' <summary>
    ''' Leaves exactly one space before pos. With none, a space is inserted, except at column 0.
    ''' With several, the first ones are deleted and the last is kept, so pos 10 after 3 spaces
    ''' deletes 2 at 7.
    ''' </summary>
    Private Sub einLeerzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByRef operations As QWhale.Syntax.ITextUndoList)
        If AnzahlLeerzeichen = 0 And pos > 0 Then _
          operations.Add(New QWhale.Syntax.TextUndo(pos, 0, " "))
        If AnzahlLeerzeichen > 1 Then _
          operations.Add(New QWhale.Syntax.TextUndo(pos - AnzahlLeerzeichen, AnzahlLeerzeichen - 1, ""))
    End Sub

    Private Sub keinLeerzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByRef operations As QWhale.Syntax.ITextUndoList)
        If AnzahlLeerzeichen > 0 Then _
          operations.Add(New QWhale.Syntax.TextUndo(pos - AnzahlLeerzeichen, AnzahlLeerzeichen, ""))
    End Sub

    ''' <summary>
    ''' Stops without an edit when a comment follows, which leaves that spacing to
    ''' Formatiere_Kommentar. If the spaces reach the end of the line, nothing changes. Example:
    ''' "a,b" with pos 1 inserts a space at 2.
    ''' </summary>
    Private Sub einLeerzeichenDanach(ByVal pos As Integer, ByVal Text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList)
        Dim imax As Integer = Text.Length
        Dim AnzahlLeerzeichen As Integer = 0
        For i As Integer = pos + 1 To imax - 1
            If textData(i) = Typ.Leerzeichen Then
                AnzahlLeerzeichen += 1
                pos += 1
            ElseIf textData(i) = Typ.Kommentar Then
                Exit Sub
            Else
                Exit For
            End If
        Next
        If pos + 1 >= imax Then Exit Sub
        einLeerzeichen(pos + 1, AnzahlLeerzeichen, operations)
    End Sub

    ''' <summary>
    ''' Unlike einLeerzeichenDanach, this also deletes spaces that run to the end of the line.
    ''' </summary>
    Private Sub keinLeerzeichenDanach(ByVal pos As Integer, ByVal Text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList)
        Dim imax As Integer = Text.Length
        Dim AnzahlLeerzeichen As Integer = 0
        For i As Integer = pos + 1 To imax - 1
            If textData(i) = Typ.Leerzeichen Then
                AnzahlLeerzeichen += 1
                pos += 1
            ElseIf textData(i) = Typ.Kommentar Then
                Exit Sub
            Else
                Exit For
            End If
        Next
        keinLeerzeichen(pos + 1, AnzahlLeerzeichen, operations)
    End Sub

#End Region

#Region "Smart Format"

    ''' <summary>
    ''' A + or - is a sign when only spaces come before it, or when the last non-space before it is
    ''' an opening bracket, comma, operator or reserved word.
    ''' </summary>
    Private Function istVorzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short) As Boolean
        Dim posVZ As Integer = pos - AnzahlLeerzeichen - 1
        Dim iLast As Integer = pos - AnzahlLeerzeichen - 1
        If iLast < 0 Then Return True
        Select Case textData(iLast)
            Case Typ.KlammerAuf, Typ.Komma, Typ.Operator, Typ.Reserviertes_Wort
                Return True
        End Select
        Dim ztext As String = text.Trim
        ' In "#define X -1" the walk skips the leading spaces, the keyword, the spaces, "X" and
        ' the space after it. It lands on the "-" at 10, so that is a sign. Reaching pos at any
        ' earlier stage means it is not a sign.
        If ztext(0) = "#"c AndAlso ztext.ToUpper.IndexOf("#DEFINE") = 0 Then
            'kein Vorzeichen bei Define werden
            Dim Ind As Integer = 0
            Do While text(Ind) = " "c
                Ind += 1
                If Ind >= pos Then Return False
            Loop
            Ind += "#define".Length
            Do While text(Ind) = " "c
                Ind += 1
                If Ind >= pos Then Return False
            Loop
            Do While text(Ind) <> " "c
                Ind += 1
                If Ind >= pos Then Return False
            Loop
            Do While text(Ind) = " "c
                Ind += 1
                If Ind = pos Then Return True
            Loop
        End If
        Return False
    End Function

    Private Sub Formatiere_Komma(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList)
        keinLeerzeichen(pos, AnzahlLeerzeichen, operations)
        einLeerzeichenDanach(pos, text, textData, operations)
    End Sub

    ''' <summary>
    ''' Removes only the spaces after an opening bracket. The spaces before it are not touched.
    ''' </summary>
    Private Sub Formatiere_KlammerAuf(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList)
        keinLeerzeichenDanach(pos, text, textData, operations)
    End Sub

    Private Sub Formatiere_KlammerZu(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList)
        keinLeerzeichen(pos, AnzahlLeerzeichen, operations)
    End Sub

    ''' <summary>
    ''' Returns the index of the word's last character, or the line length when the word ends the
    ''' line. Before the word it puts one space, except after "(" or "}" or when only whitespace
    ''' comes before. After the word it puts one space unless ")", "," or "{" follows, so "If("
    ''' becomes "If (".
    ''' </summary>
    Private Function Formatiere_ReserviertesWort(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList) As Integer
        Dim imax As Integer = text.Length

        'vor einem reservierten Wort darf kein Leerzeichen stehen
        If pos > 0 AndAlso text(pos - 1) = "("c Then
            keinLeerzeichen(pos, AnzahlLeerzeichen, operations)
        ElseIf (pos > 0 AndAlso text(pos - 1) = "}"c) OrElse pos = AnzahlLeerzeichen Then
            'ausser man setzt Code ein {Code without ID} oder am Anfang einer Zeile
        Else
            einLeerzeichen(pos, AnzahlLeerzeichen, operations)
        End If

        'Ende des reservierten Wortes finden
        Do
            pos += 1
            If pos = imax Then Return pos
        Loop While textData(pos) = Typ.Reserviertes_Wort
        pos -= 1
        If text(pos + 1) = ")"c Or text(pos + 1) = ","c Then
            keinLeerzeichenDanach(pos, text, textData, operations)
        Else
            If text(pos + 1) <> "{"c Then einLeerzeichenDanach(pos, text, textData, operations)
        End If
        Return pos
    End Function

    ''' <summary>
    ''' Returns pos, or pos + 1 for a two-character comparison, so that the caller skips the
    ''' comparison's second character.
    ''' </summary>
    Private Function Formatiere_Operator(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList) As Integer
        Dim imax As Integer = text.Length

        Select Case text(pos)
            Case "="c 'Zuweisung
                einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                einLeerzeichenDanach(pos, text, textData, operations)
                Return pos
            Case "-"c, "+"c 'Vorzeichen
                ' A sign gets no space after it, and its spacing before is left as it is. A binary
                ' + or - gets one space on each side.
                If Not istVorzeichen(pos, AnzahlLeerzeichen, text, textData) Then
                    einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                    einLeerzeichenDanach(pos, text, textData, operations)
                Else
                    keinLeerzeichenDanach(pos, text, textData, operations)
                End If
                Return pos
        End Select

        ' Substring(pos, 2) needs a second character, so a single operator that ends the line is
        ' left as it is.
        If pos + 1 = imax Then Return pos 'wenn letztes Zeichen
        Select Case text.Substring(pos, 2)
            Case ">=", "<=", "<>" 'Vergleichsoperatoren zusammengesetzt
                einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                einLeerzeichenDanach(pos + 1, text, textData, operations)
                Return pos + 1
            Case Else 'sonstige wie  + - * /
                einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                einLeerzeichenDanach(pos, text, textData, operations)
                Return pos
        End Select
    End Function

    ''' <summary>
    ''' Only neighbouring entries are compared, so equal starts must be adjacent. The first of them
    ''' is kept; a deletion after tabs that became spaces shortens that replacement instead.
    ''' </summary>
    Public Sub Doppelte_Operations_Loeschen(ByRef operations As QWhale.Syntax.ITextUndoList)
        If operations.Count <= 1 Then Exit Sub
        Dim ID As Integer = 1
        Dim letzterTextUndo As QWhale.Syntax.TextUndo = DirectCast(operations(0), QWhale.Syntax.TextUndo)
        Do While ID < operations.Count
            Dim thisTextUndo As QWhale.Syntax.TextUndo = DirectCast(operations(ID), QWhale.Syntax.TextUndo)
            ' After a removal ID does not move, so a third entry with the same start is compared
            ' with the same kept entry.
            If letzterTextUndo.Start = thisTextUndo.Start Then
                ' Two tabs before "=", one of them deleted, leave one space.
                If letzterTextUndo.Len = letzterTextUndo.Text.Length AndAlso thisTextUndo.Text = "" Then
                    ' Example: two tabs turned into two spaces (Len 2), plus a deletion of 1 at
                    ' the same start, give Text " " with Len 2. The two tabs then become one
                    ' space.
                    letzterTextUndo.Text = Space(Math.Max(letzterTextUndo.Len - thisTextUndo.Len, 0))
                    letzterTextUndo.Len = Math.Max(letzterTextUndo.Len, thisTextUndo.Len)
                End If
                operations.RemoveAt(ID)
            Else
                letzterTextUndo = thisTextUndo
                ID += 1
            End If
        Loop
    End Sub

    Private Sub Formatiere_Kommentar(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList, ByVal Kommentarspalte As Integer)
        ' Keeps at least two spaces before the comment. A Kommentarspalte below 2 turns alignment
        ' off.
        If Kommentarspalte < 2 Then Exit Sub
        If pos = AnzahlLeerzeichen Then Exit Sub 'kommentar ganz in spalte 0 wird nicht ausgerichtet

        'bei Doc Kommentar nicht verändern
        If text.Length > pos + 1 AndAlso text(pos + 1) = "'"c Then Exit Sub

        Dim endPos As Integer
        'doppelte Operations löschen
        Doppelte_Operations_Loeschen(operations)

        'alle bestehenden Operations noch berücksichtigen
        endPos = pos
        ' endPos is where the comment stands once the edits are done. Each edit with Start > 0
        ' moves it by inserted minus removed length, so pos 20 with one inserted space gives 21.
        For Each op As QWhale.Syntax.TextUndo In operations
            If op.Start > 0 Then
                endPos -= op.Len
                endPos += op.Text.Length
            End If
        Next

        ' Already in the column: only pad to two spaces. Too far right: delete the excess but keep
        ' two, so 5 spaces with endPos 24 and column 20 removes 3, not 4. Too far left: insert the
        ' gap, so endPos 15 gives 5 spaces.
        If endPos = Kommentarspalte Then
            If AnzahlLeerzeichen < 2 Then operations.Add(New QWhale.Syntax.TextUndo(pos, 0, Space(2 - AnzahlLeerzeichen)))
            Exit Sub
        ElseIf endPos > Kommentarspalte Then
            'nach links verschieben
            If AnzahlLeerzeichen < 2 Then operations.Add(New QWhale.Syntax.TextUndo(pos, 0, Space(2 - AnzahlLeerzeichen))) : Exit Sub
            Dim AnzahlVerschieben As Integer = endPos - Kommentarspalte
            If AnzahlLeerzeichen - AnzahlVerschieben < 2 Then AnzahlVerschieben = AnzahlLeerzeichen - 2
            operations.Add(New QWhale.Syntax.TextUndo(pos - AnzahlLeerzeichen, AnzahlVerschieben, ""))
        Else
            'nach rechts verschieben
            operations.Add(New QWhale.Syntax.TextUndo(pos, 0, Space(Math.Max(Kommentarspalte - endPos, 2 - AnzahlLeerzeichen))))
        End If
    End Sub

    ''' <summary>
    ''' Puts one space in place of each tab and adds them to the caller's AnzahlLeerzeichen. With
    ''' two tabs and then "=", the "=" rule deletes one space at 0. Doppelte_Operations_Loeschen
    ''' then merges both edits into a single space.
    ''' </summary>
    Private Function Formatiere_Tabs(ByVal pos As Integer, ByRef AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList, ByVal Tabsize As Integer) As Integer
        Dim imax As Integer = text.Length
        Dim i0 As Integer = pos
        Dim AnzahlTabs As Integer = 0
        Do While textData(pos) = Typ.Tab
            AnzahlTabs += 1
            pos += 1
            If pos = imax Then Exit Do
        Loop
        pos -= 1
        'durch Leerzeichen ersetzen
        operations.Add(New QWhale.Syntax.TextUndo(i0, AnzahlTabs, Space(AnzahlTabs)))
        AnzahlLeerzeichen += AnzahlTabs
        Return pos
    End Function

    ''' <summary>
    ''' Returns the closing quote's index, or Laenge for an unclosed string, so no rule reaches
    ''' inside a string literal.
    ''' </summary>
    Public Function Formatiere_String(ByVal pos As Integer, ByVal textData() As Short, ByVal Laenge As Integer) As Integer
        Dim len As Integer = textData.GetLength(0)
        pos += 1
        Do While pos < Laenge
            If textData(pos) = Typ.StringHochkomma Then Return pos
            pos += 1
        Loop
        Return pos
    End Function

    ''' <summary>
    ''' AnzahlLeerzeichen counts the spaces and converted tabs directly before pos. Every other
    ''' character, Sonstiges included, resets it to zero.
    ''' </summary>
    Public Function SmartFormatLine(ByVal index As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As QWhale.Syntax.ITextUndoList, ByVal Kommentarspalte As Integer, ByVal Tabsize As Integer) As Integer
        Dim newData() As Short = ZeichenOrganisieren(text, textData)
        If newData Is Nothing Then Exit Function
        Dim AnzahlLeerzeichen As Integer = 0
        Dim textLength As Integer = text.Length
        Dim pos As Integer = 0
        Do While pos < textLength
            Select Case newData(pos)
                Case Typ.Leerzeichen
                    pos += 1
                    AnzahlLeerzeichen += 1
                    Continue Do
                Case Typ.Operator
                    pos = Formatiere_Operator(pos, AnzahlLeerzeichen, text, newData, operations)
                Case Typ.Komma
                    Formatiere_Komma(pos, AnzahlLeerzeichen, text, newData, operations)
                Case Typ.KlammerAuf
                    Formatiere_KlammerAuf(pos, AnzahlLeerzeichen, text, newData, operations)
                Case Typ.KlammerZu
                    Formatiere_KlammerZu(pos, AnzahlLeerzeichen, text, newData, operations)
                Case Typ.Reserviertes_Wort
                    pos = Formatiere_ReserviertesWort(pos, AnzahlLeerzeichen, text, newData, operations)

                Case Typ.Kommentar
                    Formatiere_Kommentar(pos, AnzahlLeerzeichen, text, newData, operations, Kommentarspalte)
                    ' The rest of the line is comment, so the scan stops here.
                    Exit Do

                Case Typ.StringHochkomma
                    pos = Formatiere_String(pos, newData, textLength)

                Case Typ.Tab
                    pos = Formatiere_Tabs(pos, AnzahlLeerzeichen, text, newData, operations, Tabsize)
                    pos += 1
                    ' Skips the reset below, so the converted tabs count as spaces for the next
                    ' character.
                    Continue Do


            End Select
            AnzahlLeerzeichen = 0
            pos += 1
        Loop
        ' Two rules can add an edit at the same start, such as the space after a comma and the
        ' space before an operator that directly follows it. Only the first of these is kept, or
        ' a tab replacement takes the deletion of surplus whitespace that follows it.
        Doppelte_Operations_Loeschen(operations)
    End Function

#End Region

End Class
End Namespace
