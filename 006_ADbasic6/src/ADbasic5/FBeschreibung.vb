' Edits the "'''" documentation comment lines for the symbol under the caret of a SyntaxEdit,
' using the structure collected by an AlreviaParser. Bearbeiten finds the matching structure
' entry, then calls neuerTab to add one tab with a multiline text box per description part: one
' for a Sub or Function plus one per parameter, or a single one for a Dim, Define or Const. The
' boxes are kept in Edits in tab order. On OK, their text is turned back into comment lines that
' replace the old block above the caret line.
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.TextSource
Imports ADbasic5.AlreVia
Imports ADbasic5.AlreVia.ClassStruktur

Namespace ADbasic5
Public Class FBeschreibung
    Inherits ADbasic5.FMuster

    ''' <summary>
    ''' Holds the text boxes in the order their tabs were created, so the saved comment lines keep
    ''' that order: the main description first, then the parameters.
    ''' </summary>
    Private Edits As New List(Of TextBox)


    Private Sub neuerTab(ByVal se As SyntaxEdit, ByVal Text As String, ByVal Tag As String, ByVal Beschreibung As String)
        Dim Tab As New TabPage(Text)
        TC.TabPages.Add(Tab)
        Dim ed As New TextBox
        ed.Parent = Tab
        ed.Multiline = True
        ed.Dock = DockStyle.Fill
        ed.Tag = Tag
        ed.Font = se.Font
        ' The stored parameter text starts with its tag (such as "x: "), so it is stripped here
        ' for display and added back when saving.
        If Tag <> "" AndAlso Beschreibung.StartsWith(Tag) Then
            Beschreibung = Beschreibung.Remove(0, Tag.Length)
        End If
        ' Stored descriptions mark line breaks with "<br>", so "a<br>b" shows as two lines.
        ed.Lines = Beschreibung.Split(New String() {"<br>"}, StringSplitOptions.None)
        Edits.Add(ed)
    End Sub

    Sub Bearbeiten(ByVal Se As SyntaxEdit, ByVal AP As AlreviaParser)
        Dim akt As eStrukturEintragTyp
        Dim ZD As Point
        ZD = Se.Position
        Dim y As Integer = ZD.Y
        Dim Bez As String = CType(Se.Lines, IWordBreak).GetTextAt(Se.Position)
        Dim zeilen As Integer = 0
        akt = eStrukturEintragTyp.Dim
        ' Symbols are looked up in lower case; an unknown word leaves the dialog unshown and the
        ' document unchanged.
        Dim lst As List(Of ClassStrukturEintrag) = AP.Struktur.HT(Bez.ToLower)
        If (lst Is Nothing) Then Exit Sub
        ' Pages are disposed from last to first, then the collection and the box list are reset so
        ' no old boxes are saved.
        For i As Integer = TC.TabPages.Count - 1 To 0 Step -1
            TC.TabPages(i).Dispose()
        Next
        TC.TabPages.Clear()
        Edits.Clear()
        For Each se1 As ClassStrukturEintrag In lst
            ' After the loop exits, zeilen and akt describe the matched entry, which later decides
            ' how many lines to delete and which line format to write.
            zeilen = If(se1.InfoTexte IsNot Nothing, se1.InfoTexte.AnzahlZeilen, 0)
            akt = se1.EintragTyp
            If se1.EintragTyp = eStrukturEintragTyp.Sub Or se1.EintragTyp = eStrukturEintragTyp.Function Then
                ' Only the Sub or Function declared on the caret line matches.
                If se1.VonZeile <> y Then Continue For
                Dim Beschreibung As String = ""
                If se1.InfoTexte IsNot Nothing Then
                    Beschreibung = se1.InfoTexte.Beschreibung
                End If
                neuerTab(Se, If(se1.EintragTyp = eStrukturEintragTyp.Sub, "Sub " & Bez, "Function " & Bez), "", Beschreibung)
                Dim i As Integer = 1
                If se1.Parameter Is Nothing Then
                    Exit For
                End If
                For Each sp As ClassStrukturEintrag In se1.Parameter
                    If se1.InfoTexte IsNot Nothing Then
                        Beschreibung = se1.InfoTexte.Parameter(i)
                    End If
                    ' Tab titles form a signature, e.g. parameters a, b give "( a ," and "b )",
                    ' and a single one gives "( a )".
                    neuerTab(Se, If(i = 1, "( ", "") & sp.Name & If(i < se1.Parameter.Count, " ,", " )"), sp.Name & ": ", Beschreibung)
                    i += 1
                Next
                Exit For
            ElseIf (se1.EintragTyp = eStrukturEintragTyp.Dim Or se1.EintragTyp = eStrukturEintragTyp.Define Or se1.EintragTyp = eStrukturEintragTyp.const) AndAlso se1.VonZeile = -1 Then
                Dim Beschreibung As String = ""
                If se1.InfoTexte IsNot Nothing Then
                    Beschreibung = se1.InfoTexte.AlleZeilen
                End If
                Select Case se1.EintragTyp
                    Case eStrukturEintragTyp.Dim : neuerTab(Se, "Dim " & Bez, "", Beschreibung)
                    Case eStrukturEintragTyp.Define : neuerTab(Se, "#Define " & Bez, "", Beschreibung)
                    Case eStrukturEintragTyp.const : neuerTab(Se, "#Const " & Bez, "", Beschreibung)
                End Select
                Exit For
            End If
        Next

        If Edits.Count > 0 AndAlso (ShowDialog() = Windows.Forms.DialogResult.OK) Then

            Dim Txt As New List(Of String)
            Dim l As Integer
            Dim max As Integer
            For Each ed As TextBox In Edits
                Dim Tag As String = ed.Tag
                max = ed.Lines.GetLength(0)
                ' An empty box still writes one line so the tag stays.
                If max = 0 Then Txt.Add("'''" & Tag)
                For l = 0 To max - 1
                    ' For variables and constants every line is plain; otherwise the first line
                    ' carries the tag and the rest get "'''+", e.g. lines "foo","bar" for x give
                    ' "'''x: foo" and "'''+bar".
                    If akt = eStrukturEintragTyp.Dim Or akt = eStrukturEintragTyp.Define Or akt = eStrukturEintragTyp.const Then
                        Txt.Add("'''" & ed.Lines(l))
                    Else
                        If l = 0 Then
                            Txt.Add("'''" & Tag & ed.Lines(l))
                        Else
                            Txt.Add("'''+" & ed.Lines(l))
                        End If
                    End If
                Next
            Next

            CType(Se.Source, IUpdate).BeginUpdate()
            Se.Selection.BeginUpdate()
            ' Selects the zeilen lines above the caret line from column 0 and deletes them as the
            ' old comment block.
            If zeilen > 0 Then
                Se.Position = New Point(0, Se.Position.Y)
                For i As Integer = 1 To zeilen
                    Se.Selection.SelectLineUp()
                Next
                Se.Selection.Delete()
            End If
            Se.Selection.Clear()

            ' Each new line is inserted at column 0 followed by a line break, so the block ends up
            ' above the declaration.
            Se.Position = New Point(0, Se.Position.Y)
            For i As Integer = 0 To Txt.Count - 1
                Se.Selection.InsertString(Txt(i))
                Se.Selection.NewLine()
            Next
            Se.Selection.EndUpdate()
            CType(Se.Source, IUpdate).EndUpdate()

            Se.Selection.SmartFormatDocument()

            ' The collapse only happens when no old comment block was present, so zeilen is 0 and
            ' the caret's original line y is collapsed.
            If zeilen = 0 Then
                CType(Se.Outlining, ICollapsable).Collapse(y - zeilen)
            End If
        End If
    End Sub



End Class
End Namespace
