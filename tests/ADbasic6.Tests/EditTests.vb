Imports System.Drawing
Imports B = ADbasic6.Tests.EditBedienung

''' <summary>
''' The Edit menu's jobs, each run from the started program's menus on a file of the test's own,
''' through the IDE's own classes as FHauptform joins them (EditorActions, CutCopyPasteAktion,
''' ADbasicSearchDialog, AdwinParser, the jump list).
''' </summary>
<Collection("IDE")>
Public Class EditTests

    Private ReadOnly Programm As Programmstart
    Private ReadOnly Haupt As ADbasic6.FHauptform

    ''' <summary>
    ''' Each test works on the one main form of the shared Programmstart. There is no Dispose, so
    ''' each test closes its own editor windows and hides the shared search dialog in its Finally.
    ''' </summary>
    Public Sub New(ByVal Programm As Programmstart)
        Me.Programm = Programm
        Haupt = Programm.Haupt
    End Sub

    <Fact>
    Public Sub AusschneidenEinfuegenRueckgaengig_UeberDasMenue()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            ' "zaehler" in line 1 is selected and cut, then pasted at the end of line 2.
            SE.Selection.SelectionRect = New Rectangle(4, 0, 7, 0)
            B.Klicken(Haupt, "CutToolStripMenuItem")
            Assert.Equal("Dim  As Long", SE.Lines(0))
            Assert.Equal("zaehler", Clipboard.GetText())
            SE.Position = New Point(0, 1)
            B.Klicken(Haupt, "PasteToolStripMenuItem")
            Assert.Equal("zaehler", SE.Lines(1))

            ' Undo goes back in order: the first Undo takes back the paste, and the second takes
            ' back the cut. Redo then repeats only the cut.
            B.Klicken(Haupt, "UndoToolStripMenuItem")
            Assert.Equal("", SE.Lines(1))
            B.Klicken(Haupt, "UndoToolStripMenuItem")
            Assert.Equal("Dim zaehler As Long", SE.Lines(0))
            B.Klicken(Haupt, "RedoToolStripMenuItem")
            Assert.Equal("Dim  As Long", SE.Lines(0))

            B.Klicken(Haupt, "SelectAllToolStripMenuItem")
            B.Klicken(Haupt, "CopyToolStripMenuItem")
            ' Both sides have their line ends made LF and trailing whitespace dropped, so CR LF
            ' against LF, or a missing last line break, does not fail the comparison.
            Assert.Equal(SE.Text.Replace(vbCrLf, vbLf).TrimEnd(), Clipboard.GetText().Replace(vbCrLf, vbLf).TrimEnd())
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub SuchenWeitersuchenErsetzen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        ' The search dialog is a field of the main form and is shared by all tests. Each test
        ' hides it in its Finally and sets back any option it changed.
        Dim Dialog As ADbasic6.ADbasicSearchDialog = CType(B.Feld(Haupt, "ADbasicSearch"), ADbasic6.ADbasicSearchDialog)
        Try
            SE.Position = New Point(0, 0)
            B.Klicken(Haupt, "FindToolStripMenuItem")
            Assert.True(Dialog.Visible)
            CType(B.Feld(Dialog, "cbFindWhat"), ComboBox).Text = "Verdopple"
            CType(B.Feld(Dialog, "btFindNext"), Button).PerformClick()
            Assert.Equal(2, SE.Position.Y)
            B.Klicken(Haupt, "FindNextToolStripMenuItem")
            Assert.Equal(3, SE.Position.Y)
            B.Klicken(Haupt, "FindNextToolStripMenuItem1")   ' Find Previous
            Assert.Equal(2, SE.Position.Y)

            ' Find Next Selected looks for the word at the caret.
            SE.Position = New Point(4, 7)
            B.Klicken(Haupt, "FindNextSelectedToolStripMenuItem")
            Assert.Equal(10, SE.Position.Y)
            Assert.Equal("zaehler", SE.Selection.SelectedText)

            B.Klicken(Haupt, "ReplaceToolStripMenuItem")
            CType(B.Feld(Dialog, "cbFindWhat"), ComboBox).Text = "zaehler"
            CType(B.Feld(Dialog, "cbReplaceWith"), ComboBox).Text = "zahl"
            CType(B.Feld(Dialog, "btReplaceAll"), Button).PerformClick()
            B.Warten(100)
            Assert.DoesNotContain("zaehler", SE.Text)
            Assert.Equal("  zahl = zahl + 1", SE.Lines(10))
        Finally
            Dialog.Hide()
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Suchen_RegulaererAusdruck_MitZeilenendeAmSchluss()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Dim Dialog As ADbasic6.ADbasicSearchDialog = CType(B.Feld(Haupt, "ADbasicSearch"), ADbasic6.ADbasicSearchDialog)
        Try
            ' Boxen is cleared first, so the empty check below sees only what this search raised.
            Programm.Boxen.Clear()
            SE.Position = New Point(0, 0)
            B.Klicken(Haupt, "FindToolStripMenuItem")
            CType(B.Feld(Dialog, "chbUseRegularExpressions"), CheckBox).Checked = True
            ' A pattern ending in \r is valid: the \r is dropped before matching.
            CType(B.Feld(Dialog, "cbFindWhat"), ComboBox).Text = "Verdop+le\r"
            CType(B.Feld(Dialog, "btFindNext"), Button).PerformClick()
            Assert.Empty(Programm.Boxen)
            Assert.Equal(2, SE.Position.Y)
        Finally
            ' Regular expressions are switched off again, because the dialog and its options
            ' outlive this test.
            CType(B.Feld(Dialog, "chbUseRegularExpressions"), CheckBox).Checked = False
            Dialog.Hide()
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub GeheZuZeile_UndZurueckSpringen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            SE.Position = New Point(0, 1)
            ' The menu click runs as the job. The first modal dialog titled Go To Line gets 12 in
            ' its first text box and is accepted, and MitDialog returns whether that dialog came.
            Assert.True(B.MitDialog(Programm, "Go To Line",
                                    Sub(F)
                                        B.Alle(Of TextBox)(F)(0).Text = "12"
                                        F.AcceptButton.PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "GotoLineToolStripMenuItem")))
            Assert.Equal(11, SE.Position.Y)
            ' The jump list took both places: Jump backward returns to line 2.
            B.Klicken(Haupt, "ZurueckSpringenToolStripMenuItem")
            Assert.Equal(1, SE.Position.Y)
            B.Klicken(Haupt, "VorSpringenToolStripMenuItem")
            Assert.Equal(11, SE.Position.Y)
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Kommentarblock_SetzenUndAufheben()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            SE.Selection.SelectionRect = New Rectangle(0, 10, 0, 2)
            B.Klicken(Haupt, "CommentBlockToolStripMenuItem")
            Assert.Equal("  'zaehler = zaehler + 1", SE.Lines(10))
            Assert.Equal("  'If (zaehler > 100) Then", SE.Lines(11))
            ' The block stays selected for Uncomment.
            B.Klicken(Haupt, "UncommentBlockToolStripMenuItem")
            Assert.Equal("  zaehler = zaehler + 1", SE.Lines(10))
            Assert.Equal("  If (zaehler > 100) Then", SE.Lines(11))
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub
    <Fact>
    Public Sub Kontrollblock_MarkierenUndAufheben()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            SE.Position = New Point(4, 11)
            B.Klicken(Haupt, "MarkControlblockToolStripMenuItem")
            Assert.Equal({11, 12, 13}, Markiert(SE))
            B.Klicken(Haupt, "UnmarkControlblockToolStripMenuItem")
            Assert.Empty(Markiert(SE))
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    ''' <summary>The lines that carry a line style.</summary>
    Private Shared Function Markiert(ByVal SE As ADbasic6.MySyntaxEdit) As Integer()
        ' Each line is asked for its line styles, and any line with at least one counts as marked.
        ' The result holds 0-based line numbers in ascending order.
        Dim Zeilen As New List(Of Integer)
        For I As Integer = 0 To SE.Lines.Count - 1
            Dim Stile As New List(Of QWhale.Editor.TextSource.ILineStyle)
            SE.Source.LineStyles.GetLineStyles(I, Stile)
            If Stile.Count > 0 Then Zeilen.Add(I)
        Next
        Return Zeilen.ToArray()
    End Function

    <Fact>
    Public Sub RegionAusBlock_WirdGegliedert()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            ' Lines 11 to 14 are selected as with Shift+Down, to the start of line 15.
            SE.Selection.SelectionRect = New Rectangle(0, 10, 0, 4)
            ' An empty title matches any dialog, because every title starts with an empty string.
            ' So the first modal form that opens gets the region name.
            Assert.True(B.MitDialog(Programm, "",
                                    Sub(F)
                                        B.Alle(Of TextBox)(F)(0).Text = "Zaehlen"
                                        F.AcceptButton.PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "RegionBlockToolStripMenuItem")))
            Assert.Equal("'<Region> ""Zaehlen""", SE.Lines(10).Trim())
            Assert.Equal("  zaehler = zaehler + 1", SE.Lines(11))
            Assert.Equal("'<Endregion>", SE.Lines(15).Trim())
            Assert.Equal("  Par_1 = Verdopple(zaehler)", SE.Lines(16))
            B.Warten(600)
            Dim Bereiche As New List(Of QWhale.Common.IRange)
            SE.Outlining.GetOutlineRanges(Bereiche)
            Assert.Contains(Bereiche, Function(r) r.StartPoint.Y = 10 AndAlso r.EndPoint.Y = 15)
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub SprungZurDeklaration_UndDeklarationsinfo()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            B.Warten(600)
            SE.Position = New Point(12, 14)
            B.Klicken(Haupt, "DeclarationInfoToolStripMenuItem")
            B.Warten(100)
            Assert.True(SE.CodeCompletionHint.Visible)
            Assert.Contains("Verdopple", SE.CodeCompletionHint.Provider.GetDescription(0))

            B.Klicken(Haupt, "JumpToDeclarationToolStripMenuItem")
            Assert.Equal(2, SE.Position.Y)
            B.Klicken(Haupt, "ZurueckSpringenToolStripMenuItem")
            Assert.Equal(14, SE.Position.Y)
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Codesnippet_Einfuegen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            SE.Position = New Point(0, 8)
            B.Klicken(Haupt, "CodesnippetsToolStripMenuItem")
            Dim Liste As ListBox = B.Alle(Of ListBox)(SE).First(Function(l) l.Visible)
            Dim Titel As List(Of String) = Liste.Items.Cast(Of Object).Select(Function(o) o.ToString()).ToList()
            Assert.Contains("For ... Next", Titel)
            ' Selecting the entry and then closing the list with True inserts the snippet.
            ' Close(False), used in the shortcut test, leaves the text as it was.
            Liste.SelectedIndex = Titel.IndexOf("For ... Next")
            SE.CodeCompletionBox.Close(True)
            Assert.Equal("For i = 1 To 10", SE.Lines(8).Trim())
            Assert.Equal("Next i", SE.Lines(10).Trim())
            Assert.Equal("Event:", SE.Lines(11))
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Syntaxfarben_UndGliederung()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            B.Warten(600)
            Dim Parser As ADbasic6.AdwinParser = Fenster.Parser
            ' Each word gets the style of its word class (colour code = style index + 1).
            Dim Farben As Short() = New Short(SE.Lines(9).Length - 1) {}
            Parser.ParseText(0, 9, SE.Lines(9), Farben)
            Assert.Equal("ADbasic Sections", Parser.Scheme.Styles(Farben(0) - 1).Name)
            Farben = New Short(SE.Lines(0).Length - 1) {}
            ' In "Dim zaehler As Long", character 0 is in Dim and character 4 is in zaehler, which
            ' gives a keyword and plain text.
            Parser.ParseText(0, 0, SE.Lines(0), Farben)
            Assert.Equal("Reserved Keywords", Parser.Scheme.Styles(Farben(0) - 1).Name)
            Assert.Equal("Standard Text", Parser.Scheme.Styles(Farben(4) - 1).Name)

            ' The function and the sections fold.
            Dim Bereiche As New List(Of QWhale.Common.IRange)
            SE.Outlining.GetOutlineRanges(Bereiche)
            Assert.Contains(Bereiche, Function(r) r.StartPoint.Y = 2 AndAlso r.EndPoint.Y = 4)
            Assert.Contains(Bereiche, Function(r) r.StartPoint.Y = 9 AndAlso r.EndPoint.Y = 14)
            Assert.Contains(Bereiche, Function(r) r.StartPoint.Y = 11 AndAlso r.EndPoint.Y = 13)

            ' Plain text keeps a visible colour after the settings went through the registry
            ' (Settings: OK saves them, Cancel reads them back, OK hands them to the editors).
            For Each Knopf As String In {"BOK", "BAbbruch", "BOK"}
                ' The Settings dialog is run three times, answered OK, Cancel and OK, each time by
                ' clicking that button on the form.
                Assert.True(B.MitDialog(Programm, "Settings", Sub(F) CType(B.Feld(F, Knopf), Button).PerformClick(),
                                        Sub() B.Klicken(Haupt, "SettingsToolStripMenuItem")))
            Next
            ' An alpha of 255 means the plain-text colour is still fully opaque after the round
            ' trip.
            Assert.Equal(255, CInt(Parser.Scheme.Styles(Farben(4) - 1).ForeColor.A))
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Beschreibung_EinfuegenUndWiederBearbeiten()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            B.Warten(600)
            SE.Position = New Point(12, 2)
            Dim Reiter As New List(Of String)
            Assert.True(B.MitDialog(Programm, "Insert / Edit Description",
                                    Sub(F)
                                        Reiter.AddRange(CType(B.Feld(F, "TC"), TabControl).TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
                                        Dim Felder As List(Of TextBox) = B.Alle(Of TextBox)(F)
                                        Felder(0).Text = "Doubles a value"
                                        Felder(1).Text = "the value"
                                        CType(B.Feld(F, "BOK"), Button).PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "InsertEditDescrittionToolStripMenuItem")))
            Assert.Equal({"Function Verdopple", "( wert )"}, Reiter.ToArray())
            Assert.Equal("'''Doubles a value", SE.Lines(2).Trim())
            Assert.Equal("'''wert: the value", SE.Lines(3).Trim())
            Assert.Equal("Function Verdopple(wert) As Long", SE.Lines(4))

            ' Edited again, the dialog shows the description that the parser read.
            B.Warten(600)
            SE.Position = New Point(12, 4)
            Dim Texte As New List(Of String)
            Assert.True(B.MitDialog(Programm, "Insert / Edit Description",
                                    Sub(F)
                                        Texte.AddRange(B.Alle(Of TextBox)(F).Select(Function(t) t.Text))
                                        CType(B.Feld(F, "BAbbruch"), Button).PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "InsertEditDescrittionToolStripMenuItem")))
            Assert.Equal({"Doubles a value", "the value"}, Texte.ToArray())
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Beschreibung_GleicherNameOhneText_LoeschtKeinenCode()
        ' Two routines of one name: the first has a description, the one at the cursor has none.
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt,
            "'''Erste" & vbCrLf & "Sub Zwei()" & vbCrLf & "EndSub" & vbCrLf &
            "Sub Zwei()" & vbCrLf & "EndSub" & vbCrLf & "Event:" & vbCrLf & "  Par_1 = 1" & vbCrLf)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            B.Warten(600)
            SE.Position = New Point(5, 3)
            Assert.True(B.MitDialog(Programm, "Insert / Edit Description",
                                    Sub(F)
                                        B.Alle(Of TextBox)(F)(0).Text = "Zweite"
                                        CType(B.Feld(F, "BOK"), Button).PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "InsertEditDescrittionToolStripMenuItem")))
            Assert.Equal("EndSub", SE.Lines(2).Trim())
            Assert.Equal("'''Zweite", SE.Lines(3).Trim())
            Assert.Equal("Sub Zwei()", SE.Lines(4).Trim())
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Codevervollstaendigung_BeimTippen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            B.Warten(600)
            ' "Verd" typed in the Init section, then Ctrl+Space: the list offers the program's own
            ' function, and it is taken.
            SE.Position = New Point(0, 8)
            ' "  x = Verd" is 10 characters, so the caret goes to column 10, right after it,
            ' before Ctrl+Space runs the action the editor bound to that key.
            SE.Selection.InsertString("  x = Verd")
            SE.Position = New Point(10, 8)
            SE.KeyList(Keys.Control Or Keys.Space).Invoke()
            B.Warten(300)
            Dim Liste As ListBox = B.Alle(Of ListBox)(SE).FirstOrDefault(Function(l) l.Visible)
            Assert.NotNull(Liste)
            Assert.Contains("Verdopple", Liste.Items.Cast(Of Object).Select(Function(o) o.ToString()))
            ' Closing with True takes the offered entry, which completes the line to "  x =
            ' Verdopple", 15 characters long.
            SE.CodeCompletionBox.Close(True)
            Assert.StartsWith("  x = Verdopple", SE.Lines(8))
            ' Typing "(" shows the parameter info.
            SE.Position = New Point(15, 8)
            ' OnKeyPress is Protected on Control, so it is reached by reflection. The "(" typed at
            ' column 15 must open the hint with the parameter wert.
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(SE, New Object() {New KeyPressEventArgs("("c)})
            B.Warten(200)
            Assert.True(SE.CodeCompletionHint.Visible)
            Assert.Contains("wert", SE.CodeCompletionHint.Provider.GetDescription(0))
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    ''' <summary>A key pressed in the editor: KeyDown, then the typed character unless KeyDown suppressed it.</summary>
    Private Shared Sub Taste(ByVal SE As ADbasic6.MySyntaxEdit, ByVal Taste As Keys)
        Dim Unten As New KeyEventArgs(Taste)
        ' OnKeyDown is reached by reflection as well, since it is also a Protected member of
        ' Control.
        GetType(Control).GetMethod("OnKeyDown", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(SE, New Object() {Unten})
        Dim Zeichen As Keys = Taste And Keys.KeyCode
        ' A character follows only for a plain letter without Control, and only if KeyDown did not
        ' suppress it. A letter's key code is its upper-case character code, so Keys.K becomes
        ' "k".
        If Not Unten.SuppressKeyPress AndAlso (Taste And Keys.Control) = 0 AndAlso Zeichen >= Keys.A AndAlso Zeichen <= Keys.Z Then
            GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(SE, New Object() {New KeyPressEventArgs(Char.ToLower(ChrW(Zeichen)))})
        End If
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub Tastenkuerzel_LesezeichenUndCodesnippets()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Try
            Dim Text As String = SE.Text
            ' Ctrl+K K sets a bookmark on the caret line (as the Edit toolbar shows), typing nothing.
            For Each Zeile As Integer In {3, 11}
                SE.Position = New Point(0, Zeile)
                Taste(SE, Keys.Control Or Keys.K)
                Taste(SE, Keys.K)
            Next
            ' The text must be unchanged. The second K was sent without Control, so it would have
            ' been typed unless the chord's KeyDown suppressed it.
            Assert.Equal(Text, SE.Text)
            Assert.Equal({3, 11}, SE.Source.BookMarks.Select(Function(m) m.Line).ToArray())
            ' Ctrl+K N and Ctrl+K P go from bookmark to bookmark.
            SE.Position = New Point(0, 5)
            Taste(SE, Keys.Control Or Keys.K)
            Taste(SE, Keys.Control Or Keys.N)
            Assert.Equal(11, SE.Position.Y)
            Taste(SE, Keys.Control Or Keys.K)
            Taste(SE, Keys.P)
            Assert.Equal(3, SE.Position.Y)
            ' Ctrl+K X lists the code snippets.
            Taste(SE, Keys.Control Or Keys.K)
            Taste(SE, Keys.X)
            Assert.Contains(B.Alle(Of ListBox)(SE), Function(l) l.Visible AndAlso l.Items.Cast(Of Object).Any(Function(o) o.ToString() = "For ... Next"))
            ' Close(False) leaves the list without inserting anything, so the text must still
            ' equal the saved copy.
            SE.CodeCompletionBox.Close(False)
            Assert.Equal(Text, SE.Text)
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Suchen_InAllenOffenenDokumenten()
        Dim Zweites As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, "Dim einzelstueck As Long" & vbCrLf & "Init:" & vbCrLf & "  einzelstueck = 5" & vbCrLf)
        Dim Erstes As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim Dialog As ADbasic6.ADbasicSearchDialog = CType(B.Feld(Haupt, "ADbasicSearch"), ADbasic6.ADbasicSearchDialog)
        Try
            ' From the first window a word of the second is found there: that window becomes active.
            Erstes.Activate()
            Application.DoEvents()
            B.Klicken(Haupt, "FindToolStripMenuItem")
            CType(B.Feld(Dialog, "rbSearchAllOpen"), RadioButton).Checked = True
            CType(B.Feld(Dialog, "cbFindWhat"), ComboBox).Text = "einzelstueck"
            CType(B.Feld(Dialog, "btFindNext"), Button).PerformClick()
            B.Warten(100)
            ' The word exists only in the second window. So finding it must make that window the
            ' active MDI child and leave the word selected there.
            Assert.Same(Zweites, Haupt.ActiveMdiChild)
            Assert.Equal("einzelstueck", B.Editor(Zweites).Selection.SelectedText)
        Finally
            ' The scope goes back to the current document, because the dialog keeps its settings
            ' for later tests.
            CType(B.Feld(Dialog, "rbSearchCurrent"), RadioButton).Checked = True
            Dialog.Hide()
            B.Schliessen(Erstes)
            B.Schliessen(Zweites)
        End Try
    End Sub

    <Fact>
    Public Sub ErsetzenAlle_InAllenOffenenDokumenten_JedesEinmal()
        Dim Zweites As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, "x = cnt" & vbCrLf)
        Dim Erstes As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, "Dim cnt As Long" & vbCrLf & "cnt = 0" & vbCrLf & "cnt = cnt + 1" & vbCrLf)
        Dim Dialog As ADbasic6.ADbasicSearchDialog = CType(B.Feld(Haupt, "ADbasicSearch"), ADbasic6.ADbasicSearchDialog)
        Try
            Programm.Boxen.Clear()
            B.Klicken(Haupt, "ReplaceToolStripMenuItem")
            CType(B.Feld(Dialog, "rbSearchAllOpen"), RadioButton).Checked = True
            CType(B.Feld(Dialog, "cbFindWhat"), ComboBox).Text = "cnt"
            CType(B.Feld(Dialog, "cbReplaceWith"), ComboBox).Text = "cnt2"
            ' cnt occurs four times in the first document and once in the second, five in all, and
            ' the single message box must report that. Each result reads cnt2, not cnt22, so no
            ' replacement was replaced again.
            CType(B.Feld(Dialog, "btReplaceAll"), Button).PerformClick()
            Assert.Equal("cnt2 = cnt2 + 1", B.Editor(Erstes).Lines(2))
            Assert.Equal("x = cnt2", B.Editor(Zweites).Lines(0))
            Assert.Contains(" 5 ", Programm.Boxen.Single())
        Finally
            CType(B.Feld(Dialog, "rbSearchCurrent"), RadioButton).Checked = True
            Dialog.Hide()
            B.Schliessen(Erstes)
            B.Schliessen(Zweites)
        End Try
    End Sub

    <Fact>
    Public Sub SprungZurDeklaration_InDieIncludeDatei()
        ' The include beside the source, named as sources name it (".\name.inc").
        IO.File.WriteAllText(IO.Path.Combine(B.Ordner(), "halb.inc"), "Function Halb(x) As Long" & vbCrLf & "  Halb = x / 2" & vbCrLf & "EndFunction" & vbCrLf)
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, "#Include .\halb.inc" & vbCrLf & B.Quelltext.Replace("Verdopple(zaehler)", "Halb(zaehler)"))
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        Dim Include As ADbasic6.FEditorFenster = Nothing
        Try
            B.Warten(800)
            SE.Position = New Point(10, 15)
            Assert.Equal("Halb", SE.GetTextAtCursor())
            B.Klicken(Haupt, "JumpToDeclarationToolStripMenuItem")
            Include = CType(Haupt.ActiveMdiChild, ADbasic6.FEditorFenster)
            Assert.Equal("halb.inc", Include.DateiInfo.Dateiname)
            Assert.Equal(0, B.Editor(Include).Position.Y)
            B.Klicken(Haupt, "ZurueckSpringenToolStripMenuItem")
            Assert.Same(Fenster, Haupt.ActiveMdiChild)
            Assert.Equal(15, SE.Position.Y)
        Finally
            ' The include window is closed only if one was opened and it is not the source window
            ' itself.
            If Include IsNot Nothing AndAlso Include IsNot Fenster Then B.Schliessen(Include)
            B.Schliessen(Fenster)
        End Try
    End Sub
End Class
