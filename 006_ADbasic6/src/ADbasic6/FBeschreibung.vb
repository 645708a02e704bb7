' Lets the user edit the triple-apostrophe description block of the global Sub, Function, Dim,
' #Define or #Const whose name is under the editor cursor. Bearbeiten looks the word up in the
' parser's structure table and builds one tab per text part through neuerTab. It then shows the
' form modally. On OK it reads the text boxes back in tab order, deletes the old block above the
' cursor line and inserts the rebuilt one there. The Edits list is the state the two methods
' share; it is emptied together with the tabs, so written lines always follow the current tabs.
Imports QWhale.Editor
Imports QWhale
Imports QWhale.Common

Namespace ADbasic6
Public Class FBeschreibung
    Inherits FMuster

    ''' <summary>
    ''' Text boxes in the order their tabs were created; saving walks this list, so the description
    ''' lines come before the parameter lines.
    ''' </summary>
    Private Edits As New List(Of TextBox)

    ''' <summary>
    ''' Adds a tab holding a multiline text box filled from a stored description whose lines are
    ''' joined by "&lt;br&gt;". The tag is both the prefix stripped here and the prefix put back on
    ''' save, e.g. tag "x: " and text "x: first&lt;br&gt;second" give the lines "first" and
    ''' "second".
    ''' </summary>
    Private Sub neuerTab(ByVal se As SyntaxEdit, ByVal Text As String, ByVal Tag As String, ByVal Beschreibung As String)
        Dim tp As New TabPage(Text)

        TC.TabPages.Add(tp)
        Dim Edit As New TextBox()
        Edit.Parent = tp
        Edit.Multiline = True
        Edit.Dock = DockStyle.Fill

        Edit.Tag = Tag
        Edit.Font = se.Font

        ' entferne Tag an Anfang, da schon vorhanden
        If Tag <> "" Then
            If Beschreibung.StartsWith(Tag) Then
                Beschreibung = Beschreibung.Remove(0, Tag.Length)
            End If
        End If

        ' Splitting with None keeps empty parts, so "a<br><br>b" yields an empty middle line that
        ' is written back as its own line.
        Edit.Lines = Beschreibung.Split( _
            New String() {"<br>"}, _
            StringSplitOptions.None)
        Edits.Add(Edit)
    End Sub


    Public Sub Bearbeiten(ByVal Se As QWhale.Editor.SyntaxEdit, ByVal AP As AdwinParser)
        ' von Cursorzeile aus das Ganze oben Suchen
        Dim intZeile As Integer
        Dim strName As String
        Dim i As Integer
        Dim typ As ClassStruktur.eStrukturEintragTyp = ClassStruktur.eStrukturEintragTyp.Dim

        ' intZeile keeps the original cursor line for the outlining collapse at the end, because
        ' the inserts move the position.
        intZeile = Se.Position.Y
        strName = CType(Se.Lines, QWhale.Editor.TextSource.IWordBreak).GetTextAt(Se.Position)
        i = 0

        Dim offset As Integer = 0

        ' Struktur laden starten
        Dim om As List(Of ClassStruktur.ClassStrukturEintrag) = DirectCast(AP.Struktur.HT(strName.ToLower), List(Of ClassStruktur.ClassStrukturEintrag))
        ' The key is the lower-cased word under the cursor; a name missing from the table leaves
        ' the dialog unshown and the document unchanged.
        If Not om Is Nothing Then
            ' Tabs from an earlier call are disposed from last to first before clearing, and Edits
            ' is emptied with them so no stale text box is written back.
            For iSeite As Integer = TC.TabPages.Count - 1 To 0 Step -1
                TC.TabPages(iSeite).Dispose()
            Next
            TC.TabPages.Clear()
            Edits.Clear()

            For Each Eintrag As ClassStruktur.ClassStrukturEintrag In om

                ' offset and typ are overwritten for every entry visited, so after the loop they
                ' describe the entry that opened the tabs, or the last entry if none matched;
                ' offset is the number of old description lines to delete.
                offset = If(Eintrag.InfoTexte Is Nothing, 0, Eintrag.InfoTexte.AnzahlZeilen)
                typ = Eintrag.EintragTyp

                ' Only entries whose VonZeile is -1 are taken, and the first matching entry ends
                ' the search with Exit For, so later entries of the same name are ignored.
                If Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub Or _
                    Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function Then
                    'in Prozedur Dim Globale Variable
                    If Eintrag.VonZeile = -1 Then
                        Dim beschreibung As String = ""
                        If Not Eintrag.InfoTexte Is Nothing Then _
                            beschreibung = Eintrag.InfoTexte.Beschreibung
                        neuerTab(Se, If(Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub, "Sub " + strName, "Function " + strName), "", beschreibung)

                        i = 1
                        ' Without a parameter list only the description tab exists.
                        If Eintrag.Parameter Is Nothing Then Exit For
                        ' Parameter texts come from InfoTexte.Parameter starting at index 1. The
                        ' tab titles spell the signature across the tabs: parameters a and b give
                        ' "( a ," and "b )", while a single one gives "( a )".
                        For Each Eintrag2 As ClassStruktur.ClassStrukturEintrag In Eintrag.Parameter
                            If Not Eintrag.InfoTexte Is Nothing Then
                                beschreibung = Eintrag.InfoTexte.Parameter(i)
                            End If
                            neuerTab(Se, If(i = 1, "( ", "") + _
                                Eintrag2.Name + If(i < Eintrag.Parameter.Count, " ,", " )"), _
                                Eintrag2.Name + ": ", beschreibung)
                            i += 1
                        Next
                        Exit For
                    End If
                ElseIf Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Dim Or _
                    Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Define Or _
                    Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Const Then

                    If Eintrag.VonZeile = -1 Then
                        Dim beschreibung As String = ""
                        If Not Eintrag.InfoTexte Is Nothing Then _
                            beschreibung = Eintrag.InfoTexte.AlleZeilen
                        Select Case Eintrag.EintragTyp
                            Case ClassStruktur.eStrukturEintragTyp.Dim
                                neuerTab(Se, "Dim " + strName, "", beschreibung)
                            Case ClassStruktur.eStrukturEintragTyp.Define
                                neuerTab(Se, "#Define " + strName, "", beschreibung)
                            Case ClassStruktur.eStrukturEintragTyp.Const
                                neuerTab(Se, "#Const " + strName, "", beschreibung)
                        End Select
                        Exit For
                    End If

                End If


            Next


            ' No tabs means no matching global entry, so the dialog is never shown.
            If Edits.Count > 0 AndAlso ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' erstmal nur die möglichkeit Beschreibungsteile von Funk, Dim und Define alle zuzufügen
                ' und Markiertes bei Sub  und Function. 

                Dim temp As New List(Of String)
                For Each Edit As TextBox In Edits
                    Dim tag As String = CStr(Edit.Tag)
                    Dim cin As Integer = Edit.Lines.GetLength(0)
                    ' A text box with no lines still writes one line holding just its tag, so a
                    ' parameter keeps its marker line.
                    If cin = 0 Then temp.Add("'''" & tag)
                    For idx As Integer = 0 To cin - 1
                        ' Dim, #Define and #Const write every line plainly. For Sub and Function,
                        ' the first line of each tab carries its tag and later lines start with
                        ' "'''+", e.g. "'''a: first" then "'''+second".
                        If typ = ClassStruktur.eStrukturEintragTyp.Dim Or _
                            typ = ClassStruktur.eStrukturEintragTyp.Define Or _
                            typ = ClassStruktur.eStrukturEintragTyp.Const Then
                            temp.Add("'''" & Edit.Lines(idx))
                        Else
                            ' beim ersten mal Titel anhängen
                            If idx = 0 Then
                                temp.Add("'''" & tag & Edit.Lines(idx))
                            Else
                                temp.Add("'''+" & Edit.Lines(idx))
                            End If
                        End If
                    Next
                Next

                ' Source and selection updates open here and close in reverse order below, so the
                ' delete and all inserts form one batch.
                DirectCast(Se.Source, IUpdate).BeginUpdate()
                Se.Selection.BeginUpdate()

                ' VORHANDENEN vorher löschen
                If offset > 0 Then
                    ' The old block is taken to be the offset lines directly above the cursor
                    ' line. From column 0 the selection is extended upward offset times and
                    ' deleted, e.g. offset 3 removes the three lines before the cursor line.
                    Se.Position = New Point(0, Se.Position.Y)
                    For i = 1 To offset
                        Se.Selection.SelectLineUp()
                    Next
                    Se.Selection.Delete()
                End If

                ' remove all selections
                Se.Selection.Clear()

                ' go to beginning of the line of cursor insert at Pos
                Se.Position = New Point(0, Se.Position.Y)
                ' Each line is inserted at column 0 and followed by a new line, so the block lands
                ' above the line that held the cursor.
                For idx As Integer = 0 To temp.Count - 1
                    Se.Selection.InsertString(temp(idx))
                    Se.Selection.NewLine()
                Next

                Se.Selection.EndUpdate()
                DirectCast(Se.Source, IUpdate).EndUpdate()
                Se.Selection.SmartFormatDocument()

                ' Outlining collapse (define, sub ...)
                If offset = 0 Then
                    ' Collapsing happens only when no block existed before; offset is 0 here, so
                    ' the target is the original cursor line.
                    DirectCast(Se.Outlining, ICollapsable).Collapse(intZeile - offset)
                End If

            End If

        End If


    End Sub


End Class
End Namespace
