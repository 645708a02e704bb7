Namespace ADbasic6
Public Class ClassSmartFormat

    ''' <summary>
    ''' Operator, Kommentar and Reserviertes_Wort have the same values as the codes in the incoming
    ''' textData. The other types, and Kommentar for a ', are assigned in ZeichenOrganisieren from
    ''' the character itself.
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


    Public Function ZeichenOrganisieren(ByVal text As String, ByVal textData As Short()) As Short()
        ' This works on a copy, so the caller's textData is left unchanged.
        Dim td As Short() = CType(textData.Clone, Short())

        'Operatoren
        Dim Operatoren As Char() = "+-=*/<>^".ToCharArray

        Dim i As Integer
        For i = 0 To td.Length - 1
            Select Case td(i)
                ' A code 0 anywhere aborts the whole line, and Nothing makes SmartFormatLine queue
                ' no edits.
                Case 0
                    'nix
                    Return Nothing
                Case 2
                    ' Code 2 marks an operator only for the listed characters; anything else
                    ' tagged 2 is treated as other text.
                    If Array.IndexOf(Operatoren, text(i)) = -1 Then td(i) = Typ.Sonstiges
            End Select
            ' Characters tagged as comment keep that type, so commas, brackets or quotes there are
            ' never formatted.
            If Not td(i) = Typ.Kommentar Then
                Select Case text(i)
                    Case " "c
                        td(i) = Typ.Leerzeichen
                    Case ","c
                        td(i) = Typ.Komma
                    Case "("c, "["c
                        td(i) = Typ.KlammerAuf
                    Case ")"c, "]"c
                        td(i) = Typ.KlammerZu
                    Case "'"c
                        td(i) = Typ.Kommentar
                    Case ControlChars.Tab
                        td(i) = Typ.Tab
                    Case Chr(&H22)
                        td(i) = Typ.StringHochkomma
                End Select
            End If
        Next

        Return td
    End Function

    Private Sub einLeerzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByRef operationen As QWhale.Syntax.ITextUndoList)
        ' überflüssige Leerzeichen löschen 
        If AnzahlLeerzeichen = 0 And pos > 0 Then
            operationen.Add(New QWhale.Syntax.TextUndo(pos, 0, " "))            'wenn nur ein leerzeichen sein soll und davor gar keins ist
        End If

        ' The last space is kept and the rest deleted, so "x   =" with pos 4 and 3 spaces deletes
        ' 2 characters from index 1.
        If AnzahlLeerzeichen > 1 Then operationen.Add(New QWhale.Syntax.TextUndo(pos - AnzahlLeerzeichen, AnzahlLeerzeichen - 1, ""))
        ' wenn pos = anzahlLeerzeichen dann wurde am Anfang formatiert und ein leerzeichen 
        ' sollte nicht entfernt werden
    End Sub

    Private Sub keinLeerzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByRef operationen As QWhale.Syntax.ITextUndoList)
        ' Every space directly before pos is deleted.
        If AnzahlLeerzeichen > 0 Then operationen.Add(New QWhale.Syntax.TextUndo(pos - AnzahlLeerzeichen, AnzahlLeerzeichen, ""))
    End Sub

    Private Sub einLeerzeichenDanach(ByVal pos As Integer, ByVal Text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList)

        ' es muss mindestens ein leerzecihen da sein --> nachsehen ob eins da ist 
        ' überflüssige abschneiden!!
        Dim textlaenge As Integer = Text.Length
        Dim AnzahlLeerzeichen As Integer = 0
        For i As Integer = pos + 1 To textlaenge - 1
            If textData(i) = Typ.Leerzeichen Then
                AnzahlLeerzeichen = AnzahlLeerzeichen + 1
                pos = pos + 1
            ElseIf (textData(i) = Typ.Kommentar) Then
                ' Spaces that run into a comment are left for Formatiere_Kommentar to align.
                Exit Sub
            Else
                Exit For
            End If
        Next
        ' pos now sits on the last space, so pos + 1 is the first character after the run. At the
        ' line end no space is added.
        If pos + 1 >= textlaenge Then Exit Sub
        einLeerzeichen(pos + 1, AnzahlLeerzeichen, operationen)


    End Sub

    Private Sub keinLeerzeichenDanach(ByVal pos As Integer, ByVal Text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList)
        ' überflüssige abschneiden!!
        Dim textlaenge As Integer = Text.Length
        Dim AnzahlLeerzeichen As Integer = 0
        For i As Integer = pos + 1 To textlaenge - 1
            If textData(i) = Typ.Leerzeichen Then
                AnzahlLeerzeichen = AnzahlLeerzeichen + 1
                pos = pos + 1
            ElseIf (textData(i) = Typ.Kommentar) Then
                Exit Sub
            Else
                Exit For
            End If
        Next

        keinLeerzeichen(pos + 1, AnzahlLeerzeichen, operationen)
    End Sub

    Private Function istVorzeichen(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short()) As Boolean

        Dim posvorher As Integer
        ' This is the index just before the spaces that precede the + or -. A sign follows
        ' nothing, an operator, a comma, an opening bracket or a reserved word.
        posvorher = pos - AnzahlLeerzeichen - 1
        If posvorher < 0 Then
            Return True
        End If
        Select Case textData(posvorher)
            Case Typ.[Operator], _
                 Typ.Komma, _
                 Typ.KlammerAuf, _
                 Typ.Reserviertes_Wort

                Return True
        End Select

        Dim Trimtext = text.Trim()
        'Ausnahme: #define
        If Trimtext(0) = "#"c Then
            If Trimtext.ToUpper.IndexOf("#DEFINE") = 0 Then
                Dim i = 0
                While text(i) = " "c
                    i = i + 1
                    If i >= pos Then
                        Return False
                    End If
                End While
                i = i + "#define".Length
                While text(i) = " "c
                    i = i + 1
                    If i >= pos Then
                        Return False
                    End If
                End While
                While text(i) <> " "c
                    i = i + 1
                    If (i >= pos) Then
                        Return False
                    End If
                End While
                While text(i) = " "c
                    i = i + 1
                    If i = pos Then
                        Return True
                    End If
                End While
            End If
        End If


        Return False
    End Function

    Private Sub Formatiere_Komma(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList)
        ' vor dem komma darf kein leerzeichen stehen, dahinter schon
        keinLeerzeichen(pos, AnzahlLeerzeichen, operationen)
        einLeerzeichenDanach(pos, text, textData, operationen)
    End Sub

    Private Sub Formatiere_KlammerAuf(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList)
        ' nach einer öffnenden klammer darf kein leerzeichen stehen!!
        keinLeerzeichenDanach(pos, text, textData, operationen)
    End Sub

    Private Sub Formatiere_KlammerZu(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList)
        ' vor einer schließenden Klammer muss kein leerzeichen stehen
        keinLeerzeichen(pos, AnzahlLeerzeichen, operationen)
    End Sub

    Private Function Formatiere_ReserviertesWort(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList) As Integer
        ' vor dem wort ist mindestens ein Leerzeichen
        Dim textlaenge As Integer = text.Length

        ' Directly after "(" nothing is done before the word, after "}" the spacing is kept, and
        ' when only indentation precedes it the indentation is kept.
        If pos > 0 AndAlso text(pos - 1) = "(" Then
            keinLeerzeichen(pos, AnzahlLeerzeichen, operationen)
        ElseIf Not (pos > 0 AndAlso text(pos - 1) = "}") Then
            If Not pos = AnzahlLeerzeichen Then 'wenn pos = anzahlleerzeichen, dann wurde schon am anfang formatiert --> kein leerzeichen löschen!!!
                einLeerzeichen(pos, AnzahlLeerzeichen, operationen)
            End If
        End If

        ' der text gehört zu dem reservierten, muss also übersprungen werden 
        While textData(pos) = Typ.Reserviertes_Wort
            pos = pos + 1
            ' A word that reaches the end of the line returns the line length, which ends the
            ' caller's loop.
            If pos = textlaenge Then Return pos
        End While
        ' pos now sits on the last character of the word, and text(pos + 1) below is still inside
        ' the line.
        pos = pos - 1


        ' es darf kein leerzeichen nach der klammer stehen!
        If (text(pos + 1) = ")" Or text(pos + 1) = ",") Then
            keinLeerzeichenDanach(pos, text, textData, operationen)
        ElseIf (text(pos + 1) = "{"c) Then
            ' keineZariation für Updasses (x++)
        Else
            einLeerzeichenDanach(pos, text, textData, operationen)
        End If

        Return pos

    End Function

    Private Function Formatiere_Operator(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList) As Integer
        ' nach und vor einem operator ist ein leerzeichen 
        Dim textlaenge As Integer = text.Length

        Select Case text(pos)
            Case "="c
                einLeerzeichen(pos, AnzahlLeerzeichen, operationen)
                einLeerzeichenDanach(pos, text, textData, operationen)
                Return pos
            ' A binary + or - gets one space on each side. A sign loses the spaces after it, while
            ' those before it stay.
            Case "-", "+"
                ' bei + und - muss das zeichen unterscheiden zwishcen operator 1 + 1 und vorzeichen +1 --> es ist höchstens zufällig, dass hier klammer auf mir aufgenommen ist
                ' ist jetzt dazugenommen worden, damit im Parse Text? klammer auf und addsubtraktion nicht vertauscht werden
                If Not (istVorzeichen(pos, AnzahlLeerzeichen, text, textData)) Then
                    einLeerzeichen(pos, AnzahlLeerzeichen, operationen)
                    einLeerzeichenDanach(pos, text, textData, operationen)
                Else
                    keinLeerzeichenDanach(pos, text, textData, operationen)
                End If
                Return pos
        End Select

        ' es muss noch überprüft werden, ob es sich um 2 Zeichen Operatoren wie <= > <> handelt
        If pos + 1 = textlaenge Then Return pos ' --> dann ist es kein 2 zeichen operator und braucht auch nicht behandelt werden  

        ' The check above guarantees Substring(pos, 2) stays in range. The two-character operator
        ' is spaced as one unit and pos + 1 is returned so its second character is not handled
        ' again.
        Select Case text.Substring(pos, 2)
            Case ">=", "<=", "<>"
                einLeerzeichen(pos, AnzahlLeerzeichen, operationen)
                einLeerzeichenDanach(pos + 1, text, textData, operationen)
                Return pos + 1
        End Select

        einLeerzeichen(pos, AnzahlLeerzeichen, operationen)
        einLeerzeichenDanach(pos, text, textData, operationen)

        Return pos
    End Function

    Public Sub Doppelte_Operations_Loeschen(ByRef operations As QWhale.Syntax.ITextUndoList)
        If operations.Count <= 1 Then Exit Sub
        Dim i As Integer = 1
        Dim operationDavor As QWhale.Syntax.TextUndo = CType(operations(0), QWhale.Syntax.TextUndo)
        While i < operations.Count
            ' This compares only with the last kept edit, so only adjacent edits with the same
            ' start are merged. The first of each run stays and the later ones are removed.
            If operationDavor.Start = CType(operations(i), QWhale.Syntax.TextUndo).Start Then
                ' Tabs that became as many spaces and the surplus whitespace deleted from their
                ' start are one edit: two tabs before "=", one of them deleted, leave one space.
                If operationDavor.Len = operationDavor.Text.Length AndAlso CType(operations(i), QWhale.Syntax.TextUndo).Text = "" Then
                    Dim Anzahl As Integer = CType(operations(i), QWhale.Syntax.TextUndo).Len
                    operationDavor.Text = New String(" "c, Math.Max(operationDavor.Len - Anzahl, 0))
                    operationDavor.Len = Math.Max(operationDavor.Len, Anzahl)
                End If
                '<<< gleiche start poition --> löschen, da die löschung von einem neueren ersetzt wird 
                operations.RemoveAt(i)
            Else
                operationDavor = CType(operations(i), QWhale.Syntax.TextUndo)
                i = i + 1
            End If
        End While
    End Sub

    Private Sub Formatiere_Kommentar(ByVal pos As Integer, ByVal AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList, ByVal Kommentarspalte As Integer)

        ' A column below 2 switches comment alignment off.
        If Kommentarspalte < 2 Then Exit Sub
        If pos = AnzahlLeerzeichen Then Exit Sub 'Kommentar ist ganz am Anfang, da fangen sowieso alle 'Spalten zusammen an

        ' A second quote right after the first leaves the comment where it is. The length check
        ' keeps text(pos + 1) in range.
        If text.Length > pos + 1 Then
            If text(pos + 1) = "'"c Then Exit Sub
        End If

        ' erstmal zusätzliche zeichen löschen
        Doppelte_Operations_Loeschen(operationen)

        ' wo stünee der kommentar denn ohne formatierung????
        Dim pos2 As Integer = pos
        ' This works out where the comment will sit once the queued edits are applied. Each edit
        ' shifts it by inserted minus removed characters, so pos 20 with a two-space deletion and
        ' a one-space insertion gives pos2 19. Edits starting at 0 are not counted, and duplicates
        ' were removed just before so none is counted twice.
        For Each x As QWhale.Syntax.TextUndo In operationen
            If x.Start > 0 Then
                pos2 = pos2 - x.Len
                pos2 = pos2 + x.Text.Length
                ' soll nach x def aber vor x ekl stehen, dann ist pos zu groß um 1 tab 
                ' alles vor pos ist aber schon korrekt, das kommt von vorherigen schleifen 
            End If
        Next
        ' At the column only the minimum gap of two spaces is enforced.
        If pos2 = Kommentarspalte Then
            If AnzahlLeerzeichen < 2 Then operationen.Add(New QWhale.Syntax.TextUndo(pos, 0, New String(" "c, 2 - AnzahlLeerzeichen)))
        ElseIf pos2 > Kommentarspalte Then
            If AnzahlLeerzeichen < 2 Then
                operationen.Add(New QWhale.Syntax.TextUndo(pos, 0, New String(" "c, 2 - AnzahlLeerzeichen)))
            Else
                ' Past the column with two or more spaces, the overshoot is removed but at least
                ' two spaces always stay. With pos2 30, column 24 and 5 spaces, d is 6 and is
                ' capped to 3.
                Dim d As Integer = pos2 - Kommentarspalte
                If AnzahlLeerzeichen - d < 2 Then d = AnzahlLeerzeichen - 2
                operationen.Add(New QWhale.Syntax.TextUndo(pos - AnzahlLeerzeichen, d, ""))
            End If
        Else
            ' Before the column the gap is padded so the comment lands exactly on it, but never to
            ' fewer than two spaces.
            operationen.Add(New QWhale.Syntax.TextUndo(pos, 0, New String(" "c, Math.Max(Kommentarspalte - pos2, 2 - AnzahlLeerzeichen))))
        End If

    End Sub

    Private Function Formatiere_Tabs(ByVal pos As Integer, ByRef AnzahlLeerzeichen As Integer, ByVal text As String, ByVal textData As Short(), ByRef operationen As QWhale.Syntax.ITextUndoList, ByVal Tabsize As Integer) As Integer

        Dim textlaenge As Integer = text.Length
        Dim posAnfang As Integer = pos
        Dim AnzahlTab As Integer = 0
        While textData(pos) = Typ.Tab
            AnzahlTab = AnzahlTab + 1
            pos = pos + 1
            If pos = textlaenge Then Exit While
        End While
        pos = pos - 1

        ' Each tab becomes exactly one space, so the replacement has the same length and later
        ' positions, including pos2 in Formatiere_Kommentar, do not shift.
        operationen.Add(New QWhale.Syntax.TextUndo(posAnfang, AnzahlTab, New String(" "c, AnzahlTab)))

        ' AnzahlLeerzeichen is ByRef, so the tabs count as spaces for the next element. The caller
        ' does not reset it after a tab run.
        AnzahlLeerzeichen = AnzahlLeerzeichen + AnzahlTab
        Return pos
    End Function

    Public Function Formatiere_String(ByVal pos As Integer, ByVal textData As Short(), ByVal Laenge As Integer) As Integer

        Dim Textlaenge As Integer = textData.GetLength(0)

        pos = pos + 1
        While pos < Laenge
            If textData(pos) = Typ.StringHochkomma Then
                Return pos
            End If
            pos = pos + 1
        End While
        Return pos
    End Function


    Public Function SmartFormatLine(ByVal index As Integer, ByVal text As String, ByVal textData As Short(), ByRef operations As QWhale.Syntax.ITextUndoList, ByVal Kommentarspalte As Integer, ByVal Tabsize As Integer) As Integer

        Dim td As Short() = ZeichenOrganisieren(text, textData)
        If td Is Nothing Then
        Else

            Dim AnzahlLeerzeichen As Integer = 0
            Dim laenge As Integer = text.Length

            For i As Integer = 0 To laenge - 1
                Select Case td(i)
                    Case Typ.Leerzeichen
                        AnzahlLeerzeichen = AnzahlLeerzeichen + 1
                        ' seltsamerweise passiert es nicht, das nach = immer mehrere leerzeichen auftauchen 
                    Case Typ.[Operator]
                        ' Handlers return the index of the last character they consumed, so Next
                        ' continues after that element.
                        i = Formatiere_Operator(i, AnzahlLeerzeichen, text, td, operations)
                        AnzahlLeerzeichen = 0
                    Case Typ.Komma
                        Formatiere_Komma(i, AnzahlLeerzeichen, text, td, operations)
                        AnzahlLeerzeichen = 0
                    Case Typ.KlammerAuf
                        Formatiere_KlammerAuf(i, AnzahlLeerzeichen, text, td, operations)
                        AnzahlLeerzeichen = 0
                    Case Typ.KlammerZu
                        Formatiere_KlammerZu(i, AnzahlLeerzeichen, text, td, operations)
                        AnzahlLeerzeichen = 0
                    Case Typ.Reserviertes_Wort
                        i = Formatiere_ReserviertesWort(i, AnzahlLeerzeichen, text, td, operations)
                        AnzahlLeerzeichen = 0
                    Case Typ.Kommentar
                        Formatiere_Kommentar(i, AnzahlLeerzeichen, text, td, operations, Kommentarspalte)
                        ' A comment ends the line, so nothing after it is formatted.
                        Exit For
                    Case Typ.StringHochkomma
                        ' An unterminated string returns the line length, which ends the loop.
                        i = Formatiere_String(i, td, laenge)
                        AnzahlLeerzeichen = 0
                    Case Typ.Tab
                        i = Formatiere_Tabs(i, AnzahlLeerzeichen, text, td, operations, Tabsize)
                    Case Else
                        AnzahlLeerzeichen = 0
                End Select
            Next

            ' This removes duplicates for lines without a comment as well.
            Doppelte_Operations_Loeschen(operations)

        End If
    End Function

End Class
End Namespace
