' Reformats the spacing of one source line by producing a list of text edits instead of changing
' the string. ZeichenOrganisieren turns the per-character highlighting codes into token classes.
' SmartFormatLine then walks those classes from left to right, counting the whitespace seen before
' each token. The Formatiere_ helpers add edits that leave exactly one space or none around
' commas, brackets, operators and reserved words, and move a trailing comment toward a target
' column. Every edit position refers to the unchanged line, so edits are appended in text order,
' and adjacent duplicates are merged at the end.
Imports QWhale.Syntax
Namespace ADbasic5
Public Class ClassSmartFormat
    ''' <summary>
    ''' Values 2, 4 and 9 come from the incoming per-character codes, and ZeichenOrganisieren
    ''' assigns the others.
    ''' </summary>
    Enum Typ As Short
        Tab = 5000
        [Operator] = 2
        KlammerAuf = 3000
        KlammerZu = 4000
        Komma = 2000
        Sonstiges = 1000
        Leerzeichen = 257
        Kommentar = 4
        Reserviertes_Wort = 9
    End Enum

    Public Function ZeichenOrganisieren(ByVal text As String, ByVal textData() As Short) As Short()
        ' Works on a copy, so the caller's highlighting array stays unchanged.
        Dim data() As Short = CType(textData.Clone, Short())
        Dim Operatoren() As Char = "+-=*/<>^".ToCharArray
        Dim imString As Boolean = False
        For i As Integer = 0 To data.Length - 1
            Dim t As Short = data(i)
            ' A code 0 aborts the scan, and SmartFormatLine then produces no edits for the line.
            If t = 0 Then Return Nothing
            ' Characters marked 2 that are not one of these operator symbols become ordinary text,
            ' unless the Select below reclassifies them.
            If t = 2 AndAlso Array.IndexOf(Of Char)(Operatoren, text.Chars(i)) = -1 Then
                data(i) = 1000
            End If
            ' Characters already marked as comment keep their class and are not checked for quotes
            ' or punctuation.
            If t = 4 Then Continue For
            If text.Chars(i) = """"c Then imString = Not imString
            ' The opening quote, everything inside and the closing quote all become ordinary text,
            ' so commas or brackets inside a string literal are not respaced.
            If imString OrElse text.Chars(i) = """"c Then data(i) = 1000 : Continue For
            Select Case text.Chars(i)
                Case " "c
                    data(i) = 257
                Case ","c
                    data(i) = 2000
                Case "("c, "["c
                    data(i) = 3000
                Case ")"c, "]"c
                    data(i) = 4000
                Case "'"c
                    data(i) = 4
                Case ControlChars.Tab
                    data(i) = 5000
            End Select
        Next
        Return data
    End Function

    Private Sub einLeerzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByRef operations As ITextUndoList)
        ' Ensures exactly one space before pos. With no space, one is inserted, except at column
        ' 0. With n spaces, the first n-1 are deleted; for "a   =" with = at index 4 and n = 3,
        ' two characters starting at index 1 are removed.
        If AnzahlLeerzeichen = 0 And pos > 0 Then
            operations.Add(New TextUndo(pos, 0, " "))
        End If
        If AnzahlLeerzeichen > 1 Then
            operations.Add(New TextUndo(pos - AnzahlLeerzeichen, AnzahlLeerzeichen - 1, ""))
        End If
    End Sub
    Private Sub keinLeerzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByRef operations As ITextUndoList)
        If AnzahlLeerzeichen > 0 Then
            operations.Add(New TextUndo(pos - AnzahlLeerzeichen, AnzahlLeerzeichen, ""))
        End If
    End Sub
    Private Sub einLeerzeichenDanach(ByVal pos As Integer, ByVal Text As String, ByVal textData() As Short, ByRef operations As ITextUndoList)
        Dim len As Integer = Text.Length
        Dim AnzahlLeerzeichen As Integer = 0
        ' Skips the spaces after pos, so pos ends on the last of them and pos+1 is the next token.
        ' Reaching a comment leaves the spacing before it to Formatiere_Kommentar.
        For i As Integer = pos + 1 To len - 1
            If textData(i) = Typ.Leerzeichen Then
                AnzahlLeerzeichen += 1
                pos += 1
            ElseIf Typ.Kommentar = textData(i) Then
                Return
            Else
                Exit For
            End If
        Next
        ' Spaces that run to the end of the line are left untouched.
        If pos + 1 >= len Then Return
        einLeerzeichen(pos + 1, AnzahlLeerzeichen, operations)
    End Sub
    Private Sub keinLeerzeichenDanach(ByVal pos As Integer, ByVal Text As String, ByVal textData() As Short, ByRef operations As ITextUndoList)
        Dim len As Integer = Text.Length
        Dim AnzahlLeerzeichen As Integer = 0
        For i As Integer = pos + 1 To len - 1
            If textData(i) = Typ.Leerzeichen Then
                AnzahlLeerzeichen += 1
                pos += 1
            ElseIf Typ.Kommentar = textData(i) Then
                Return
            Else
                Exit For
            End If
        Next
        ' Unlike einLeerzeichenDanach, this also deletes spaces that run to the end of the line.
        keinLeerzeichen(pos + 1, AnzahlLeerzeichen, operations)
    End Sub

    Private Function istVorzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short) As Boolean
        ' p is the index of the last non-space character before the operator.
        Dim index As Integer = pos - AnzahlLeerzeichen - 1
        Dim p As Integer = pos - AnzahlLeerzeichen - 1
        If p < 0 Then Return True
        Select Case textData(p)
            ' At line start, or after an operator, an opening bracket, a reserved word or a comma,
            ' + or - is a sign, as in "(-1" or "a = -b".
            Case Typ.Operator, Typ.KlammerAuf, Typ.Reserviertes_Wort, Typ.Komma
                Return True
        End Select

        Dim t As String = text.Trim
        ' In "#define NAME -5" the sign follows the macro name. The walk skips the leading spaces,
        ' the directive, the spaces after it, the name and the spaces after that. It reports a
        ' sign only if it lands exactly on pos, and it returns False when it reaches pos at any
        ' earlier stage.
        If t(0) = "#"c AndAlso t.ToUpper.IndexOf("#DEFINE") = 0 Then
            Dim i As Integer = 0
            Do While text(i) = " "c
                i += 1
                If i >= pos Then Return False
            Loop
            i += "#define".Length
            Do While text(i) = " "c
                i += 1
                If i >= pos Then Return False
            Loop
            Do While Not text(i) = " "c
                i += 1
                If i >= pos Then Return False
            Loop
            Do While text(i) = " "c
                i += 1
                If i = pos Then Return True
            Loop
        End If

        Return False
    End Function

    Private Sub Formatiere_Komma(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList)
        keinLeerzeichen(pos, AnzahlLeerzeichen, operations)
        einLeerzeichenDanach(pos, text, textData, operations)
    End Sub
    Private Sub Formatiere_KlammerAuf(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList)
        keinLeerzeichenDanach(pos, text, textData, operations)
    End Sub
    Private Sub Formatiere_KlammerZu(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList)
        keinLeerzeichen(pos, AnzahlLeerzeichen, operations)
    End Sub
    Private Function Formatiere_ReserviertesWort(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList) As Integer
        Dim len As Integer = text.Length
        ' Directly after ( no space is wanted, and after } the existing spacing stays. When only
        ' whitespace precedes the word, the indentation is not touched.
        If pos > 0 AndAlso text(pos - 1) = "(" Then
            keinLeerzeichen(pos, AnzahlLeerzeichen, operations)
        ElseIf pos > 0 AndAlso text(pos - 1) = "}" Then
        ElseIf pos <> AnzahlLeerzeichen Then
            einLeerzeichen(pos, AnzahlLeerzeichen, operations)
        End If
        ' Skips the rest of the word; at the end of the line pos equals the length, so the
        ' caller's loop ends.
        While textData(pos) = Typ.Reserviertes_Wort
            pos += 1
            If pos = len Then Return pos
        End While
        pos -= 1
        ' pos is now the word's last character. The space after it depends on the next character:
        ' none before ) or a comma, unchanged before {, and one space otherwise.
        If text(pos + 1) = ")" Or text(pos + 1) = "," Then
            keinLeerzeichenDanach(pos, text, textData, operations)
        ElseIf text(pos + 1) = "{"c Then

        Else
            einLeerzeichenDanach(pos, text, textData, operations)
        End If
        Return pos
    End Function
    Private Function Formatiere_Operator(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList) As Integer
        Dim len As Integer = text.Length
        ' Each branch returns the index of the operator's last character, so the caller resumes
        ' after it.
        Select Case text(pos)
            Case "="
                einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                einLeerzeichenDanach(pos, text, textData, operations)
                Return pos
            Case "-", "+"
                ' A sign keeps whatever space precedes it but loses the spaces after it, so "a = -
                ' 1" becomes "a = -1".
                If Not istVorzeichen(pos, AnzahlLeerzeichen, text, textData) Then
                    einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                    einLeerzeichenDanach(pos, text, textData, operations)
                Else
                    keinLeerzeichenDanach(pos, text, textData, operations)
                End If
                Return pos
        End Select
        If pos + 1 = len Then Return pos
        Dim o2 As String = text.Substring(pos, 2)
        Select Case o2
            ' These pairs are spaced as one operator, and returning pos+1 keeps the second
            ' character from being formatted again.
            Case ">=", "<=", "<>"
                einLeerzeichen(pos, AnzahlLeerzeichen, operations)
                einLeerzeichenDanach(pos + 1, text, textData, operations)
                Return pos + 1
        End Select
        einLeerzeichen(pos, AnzahlLeerzeichen, operations)
        einLeerzeichenDanach(pos, text, textData, operations)
        Return pos
    End Function


    ''' <summary>
    ''' Two neighbouring tokens can ask for the same edit, for example the space after "," and the
    ''' space before "=" in "a,=". Both start at the same position, and only the first is kept so
    ''' the space is added once. Only adjacent operations are compared. A deletion of surplus
    ''' whitespace after tabs that became spaces shortens that replacement instead.
    ''' </summary>
    Public Sub Doppelte_Operations_Loeschen(ByRef operations As ITextUndoList)
        If operations.Count <= 1 Then Return
        Dim i As Integer = 1
        Dim a As TextUndo = CType(operations(0), TextUndo)
        While i < operations.Count
            ' After a removal, a remains the earlier operation, so a run of operations with the
            ' same start collapses into the first one.
            If a.Start = CType(operations(i), TextUndo).Start Then
                Dim b As TextUndo = CType(operations(i), TextUndo)
                ' Example: tabs turned into three spaces (Len 3, Text of 3 spaces) and a deletion
                ' of 2 at the same start become one replacement of length 3 by a single space.
                If a.Len = a.Text.Length AndAlso b.Text = "" Then a.Text = New String(" "c, Math.Max(a.Len - b.Len, 0)) : a.Len = Math.Max(a.Len, b.Len)
                operations.RemoveAt(i) : Continue While
            End If
            a = CType(operations(i), TextUndo) : i += 1
        End While
    End Sub
    Private Sub Formatiere_Kommentar(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList, ByVal Kommentarspalte As Integer)
        ' A column below 2 turns comment alignment off.
        If Kommentarspalte < 2 Then Return
        ' A comment that is the first token of its line, and one starting with two apostrophes,
        ' keep their position.
        If pos = AnzahlLeerzeichen Then Return
        If text.Length > pos + 1 AndAlso text(pos + 1) = "'"c Then Return
        ' Wo beginnt der Kommentar ?
        Doppelte_Operations_Loeschen(operations)
        ' Shifts the comment position by each pending edit, subtracting the replaced length and
        ' adding the new text length, to find the column the comment will have after formatting.
        ' Edits starting at 0 are not counted.
        Dim newPos As Integer = pos
        For Each o As TextUndo In operations
            If o.Start <= 0 Then Continue For
            newPos -= o.Len : newPos += o.Text.Length
            Continue For
        Next
        If newPos = Kommentarspalte Then
            If AnzahlLeerzeichen < 2 Then ' mindestens 2 Leerzeichen Abstand
                operations.Add(New TextUndo(pos, 0, New String(" "c, 2 - AnzahlLeerzeichen)))
            End If
            Return
        End If
        ' Past the column, surplus spaces are removed, but at least two stay. For example, newPos
        ' 45, column 40 and 3 spaces would delete 5, which is cut to 1.
        If newPos > Kommentarspalte Then
            If AnzahlLeerzeichen < 2 Then ' mindestens 2 Leerzeichen Abstand
                operations.Add(New TextUndo(pos, 0, New String(" "c, 2 - AnzahlLeerzeichen)))
            Else
                Dim AnzahlZuLoeschend As Integer = newPos - Kommentarspalte
                If AnzahlLeerzeichen - AnzahlZuLoeschend < 2 Then AnzahlZuLoeschend = AnzahlLeerzeichen - 2
                operations.Add(New TextUndo(pos - AnzahlLeerzeichen, AnzahlZuLoeschend, ""))
            End If
            Return
        End If
        ' Pads up to the column, keeping at least two spaces. For example, newPos 30 with column 40
        ' inserts 10 spaces.
        operations.Add(New TextUndo(pos, 0, New String(" "c, Math.Max(Kommentarspalte - newPos, 2 - AnzahlLeerzeichen))))
    End Sub
    Private Function Formatiere_Tabs(ByVal pos As Integer, ByRef AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList, ByVal Tabsize As Integer) As Integer
        Dim len As Integer = text.Length
        Dim start As Integer = pos
        Dim AnzahlTabs As Integer = 0
        ' Each tab becomes one space, recorded as a same-length replacement, which is the shape
        ' Doppelte_Operations_Loeschen recognises.
        While textData(pos) = Typ.Tab
            AnzahlTabs += 1
            pos += 1
            If pos = len Then Exit While
        End While
        pos -= 1
        operations.Add(New TextUndo(start, AnzahlTabs, New String(" "c, AnzahlTabs)))
        ' AnzahlLeerzeichen is ByRef, so the following token sees the converted tabs as preceding
        ' whitespace and can keep or remove them.
        AnzahlLeerzeichen += AnzahlTabs
        Return pos
    End Function


    Public Function SmartFormatLine(ByVal index As Integer, ByVal text As String, ByVal textData() As Short, ByRef operations As ITextUndoList, ByVal Kommentarspalte As Integer, ByVal Tabsize As Integer) As Integer
        Dim data() As Short = ZeichenOrganisieren(text, textData)
        If data Is Nothing Then Exit Function
        Dim AnzahlLeerzeichen As Integer = 0
        Dim pos As Integer
        Dim len As Integer = text.Length
        Dim newindex As Integer
        ' AnzahlLeerzeichen counts the whitespace directly before the current token and is reset
        ' after each token. Handlers that consume several characters return the index of the last
        ' one, and the loop's increment moves past it.
        For pos = 0 To len - 1
            Select Case data(pos)
                Case Typ.Leerzeichen
                    AnzahlLeerzeichen += 1
                Case Typ.Operator
                    pos = Formatiere_Operator(pos, AnzahlLeerzeichen, text, data, operations)
                    AnzahlLeerzeichen = 0
                Case Typ.Komma
                    Formatiere_Komma(pos, AnzahlLeerzeichen, text, data, operations)
                    AnzahlLeerzeichen = 0
                Case Typ.KlammerAuf
                    Formatiere_KlammerAuf(pos, AnzahlLeerzeichen, text, data, operations)
                    AnzahlLeerzeichen = 0
                Case Typ.KlammerZu
                    Formatiere_KlammerZu(pos, AnzahlLeerzeichen, text, data, operations)
                    AnzahlLeerzeichen = 0
                Case Typ.Reserviertes_Wort
                    pos = Formatiere_ReserviertesWort(pos, AnzahlLeerzeichen, text, data, operations)
                    AnzahlLeerzeichen = 0
                Case Typ.Kommentar
                    Formatiere_Kommentar(pos, AnzahlLeerzeichen, text, data, operations, Kommentarspalte)
                    ' Nothing after the start of a comment is formatted.
                    Exit For
                Case Typ.Tab
                    pos = Formatiere_Tabs(pos, AnzahlLeerzeichen, text, data, operations, Tabsize)
                Case Else
                    AnzahlLeerzeichen = 0
            End Select
        Next

        ' Merges edits that adjacent tokens requested at the same position.
        Doppelte_Operations_Loeschen(operations)
    End Function

End Class
End Namespace
