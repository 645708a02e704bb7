' Editor commands of the main MDI form. Menu and toolbar actions go into EditorActions or
' CutCopyPasteAktion, which act on the active editor window or on whichever SyntaxEdit or TextBox
' has focus. Editor_Toolbar_einstellen and the edit menu handlers keep the enabled states of the
' actions in line with that target. neues_Editorfenster creates editor windows, wires them to this
' form's handlers and registers them with the project, and the IstDieDateiBereitsOffen family
' finds windows by path, ignoring case. Include files are loaded into hidden windows through
' doOpenInclude, so several methods treat visible and hidden children differently.
Option Strict On
Imports System.ComponentModel
Imports System.IO
Imports QWhale
Imports QWhale.Editor
Imports QWhale.Common.Forms
Imports QWhale.Syntax

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    'Actions

    Private Sub AlleBookmarksLoeschen()
        ' Asks once, then clears the bookmarks in each visible editor window; hidden windows keep
        ' theirs.
        If FrageDialog(eFrage.Alle_Bookmarks_Loeschen, "") = DialogResult.Yes Then
            For Each fenster As FEditorFenster In MdiChildren
                If fenster.Visible Then
                    fenster.SyntaxEdit.Source.BookMarks.Clear()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Dispatches editor commands and does nothing when no MDI child is active. It refreshes the
    ''' toolbar at the end so that Undo and Redo follow the change; Find and Replace also refresh it
    ''' right after their dialogs.
    ''' </summary>
    Private Sub EditorActions(ByVal Aktion As eEditorActions)
        If Me.ActiveMdiChild Is Nothing Then Exit Sub

        Dim se As SyntaxEdit = Me.ActiveMdiEditorFenster.SyntaxEdit
        Dim parser As AdwinParser = Me.ActiveMdiEditorFenster.Parser


        Select Case Aktion
            Case eEditorActions.BookmarkToggle
                se.Source.BookMarks.ToggleBookMark(se.Position)
            Case eEditorActions.BookmarkVorSpringen
                NaechstesBookmark(se)
            Case eEditorActions.BookmarkZurueckSpringen
                VorhergehendesBookmark(se)
            Case eEditorActions.BookmarkAlleLoeschen
                AlleBookmarksLoeschen()
            Case eEditorActions.Comment
                ' Comment_Block takes the concrete TextSource type, so the source is cast here,
                ' while the other parser block commands get se.Source directly.
                parser.Comment_Block(CType(se.Source, QWhale.Editor.TextSource.TextSource))
            Case eEditorActions.Uncomment
                parser.UnComment_Block(se.Source)
            Case eEditorActions.Region
                parser.Region_Block(se.Source)
            Case eEditorActions.DeclarationInfo
                se.QuickInfo()
            Case eEditorActions.Codesnippets
                se.CodeSnippets()
            Case eEditorActions.Undo
                parser.Undo()
            Case eEditorActions.Redo
                parser.Redo()
            Case eEditorActions.Find
                ADbasicSearch.Find(Me, ADbasicSearchDialog.eSearchOption.Find)
                Editor_Toolbar_einstellen()
            Case eEditorActions.FindPrevious
                ADbasicSearch.Find(Me, ADbasicSearchDialog.eSearchOption.FindPrevious)
            Case eEditorActions.FindNext
                ADbasicSearch.Find(Me, ADbasicSearchDialog.eSearchOption.FindNext)
            Case eEditorActions.FindNextSelected
                ADbasicSearch.Find(Me, ADbasicSearchDialog.eSearchOption.FindNextSelected)
            Case eEditorActions.FindPreviousSelected
                ADbasicSearch.Find(Me, ADbasicSearchDialog.eSearchOption.FindPreviousSelected)
            Case eEditorActions.Replace
                ADbasicSearch.Replace(Me)
                Editor_Toolbar_einstellen()
            Case eEditorActions.GotoLine
                Try
                    ' The current position is remembered before the dialog opens. The remembered
                    ' position and the new one are entered in the jump list only when the user
                    ' confirms with OK.
                    Sprungliste_Position_merken(Nothing)
                    If se.DisplayGotoLineDialog(Me.oberstes_Fenster) = DialogResult.OK Then
                        Sprungliste_Gemerkte_Position_eintragen(Nothing)
                        Sprungliste_Position_eintragen(Nothing)
                    End If
                Catch ex As Exception
                    ' Errors from the goto dialog are shown to the user instead of leaving the
                    ' command.
                    Fehlermeldung(ex, Me)
                End Try
            Case eEditorActions.MarkControlBlock
                ' The caret's row in the text source is passed as the row to start from.
                parser.Mark_Controlblock(se.Source.Position.Y)
            Case eEditorActions.UnmarkControlBlock
                parser.Unmark_ControlBlock()
            Case eEditorActions.Indent
                se.Selection.Indent()
            Case eEditorActions.Outdent
                se.Selection.UnIndent()
            Case eEditorActions.InsertEditDescription
                FBeschreibung.Bearbeiten(se, parser)
            Case eEditorActions.Outline
                se.Outlining.ToggleOutlining()
            Case eEditorActions.JumpToDeclaration
                JumpToDeclaration()
        End Select
        Editor_Toolbar_einstellen()
    End Sub

    Private Sub FindNextToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextToolStripMenuItem1.Click
        EditorActions(eEditorActions.FindPrevious)
    End Sub

    Private Sub FindNextSelectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextSelectedToolStripMenuItem.Click
        EditorActions(eEditorActions.FindNextSelected)
    End Sub

    Private Sub FindPreviousSelectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindPreviousSelectedToolStripMenuItem.Click
        EditorActions(eEditorActions.FindPreviousSelected)
    End Sub

    ''' <summary>
    ''' Jumps to the declaration of the selected text, or of the word at the caret when the
    ''' selection is blank, and only while the active editor window holds focus. The parser returns
    ''' the declaring file and a line number that is treated here as counting from 1.
    ''' </summary>
    Private Sub JumpToDeclaration()
        Dim sender As FEditorFenster
        Dim SuchText As String
        Dim Zeile As Int32

        If Me.ActiveMdiChild Is Nothing Then Exit Sub

        sender = Me.ActiveMdiEditorFenster

        If sender.ContainsFocus Then


            If sender.SyntaxEdit.Selection.SelectedText.Trim <> "" Then
                SuchText = sender.SyntaxEdit.Selection.SelectedText
            Else
                SuchText = sender.SyntaxEdit.GetTextAtCursor()
            End If
            Dim Dateiname As String = ""
            ' A True result with a line of 0 or less counts as not found.
            If sender.Parser.Suche_Declaration(SuchText, sender.SyntaxEdit.Source.Position.Y, Zeile, Dateiname, FProcessOptions.blnADwinSuper) = True AndAlso Zeile > 0 Then
                ' A declaration in a library file is opened in its source counterpart: Util.lib
                ' becomes Util.Bas in the same folder.
                If Path.GetExtension(Dateiname).ToUpper = ".LIB" Then
                    Dateiname = Path.ChangeExtension(Dateiname, ".Bas")
                End If

                ' Only a different target file is checked for existence, and a missing one ends
                ' the jump before anything is recorded.
                If Dateiname <> sender.DateiInfo.DateiNameMitPfad Then
                    If FileExists(Dateiname) = False Then
                        Exit Sub
                    End If
                End If

                ' Sprung_Eintragen is called once before and once after the caret moves, so it
                ' sees both the origin and the destination.
                Sprung_Eintragen()

                ' If the file is open and visible, the check activates that window. Otherwise the
                ' file opens in a new shown window, and any hidden copy of it is closed first.
                If IstDieDateiBereitsOffenUndSIchtbar(Dateiname) = False Then
                    neues_Editorfenster(Dateiname, True)
                End If

                sender = Me.ActiveMdiEditorFenster
                sender.SyntaxEdit.Position = New Point(0, Zeile - 1)
                Sprung_Eintragen()
            End If
        End If
    End Sub

    Public Sub Editor_Toolbar_einstellen()
        If Me.ActiveMdiChild Is Nothing Then
            ' If ActionToggleBookMark does not exist yet, the method returns without touching any
            ' action.
            If ActionToggleBookMark Is Nothing Then Exit Sub
            ActionToggleBookMark.Enabled = False
            ActionPrevBookMark.Enabled = False
            ActionNextBookMark.Enabled = False
            ActionDeleteAllBookMarks.Enabled = False

            ActionComment.Enabled = False
            ActionUnComment.Enabled = False
            ActionRegion.Enabled = False
            ActionDeclarationInfo.Enabled = False
            ActionCodeSnippets.Enabled = False

            ActionUndo.Enabled = False
            ActionRedo.Enabled = False

            ActionMarkControlblock.Enabled = False
            ActionUnmarkControlBlock.Enabled = False
            ActionOutdent.Enabled = False
            ActionIndent.Enabled = False
            ActionOutline.Enabled = False

            ActionJumpToDeclaration.Enabled = False
        Else
            Dim se As SyntaxEdit = Me.ActiveMdiEditorFenster.SyntaxEdit

            ActionToggleBookMark.Enabled = True
            ActionPrevBookMark.Enabled = True
            ActionNextBookMark.Enabled = True
            ActionDeleteAllBookMarks.Enabled = True

            ActionComment.Enabled = True
            ActionUnComment.Enabled = True
            ActionRegion.Enabled = True
            ActionDeclarationInfo.Enabled = True
            ActionCodeSnippets.Enabled = True

            ' Undo and Redo follow the active text source, which is why EditorActions calls this
            ' method after every command.
            ActionUndo.Enabled = se.Source.CanUndo
            ActionRedo.Enabled = se.Source.CanRedo

            ActionMarkControlblock.Enabled = True
            ActionUnmarkControlBlock.Enabled = True
            ' Manual indent and outdent are offered only while automatic indentation is off in the
            ' settings.
            ActionOutdent.Enabled = Not FSettings.AutoIndent
            ActionIndent.Enabled = Not FSettings.AutoIndent
            ActionOutline.Enabled = True

            ActionJumpToDeclaration.Enabled = True

            ' TSMCreateCFiles is updated only in this branch, so with no active child it keeps its
            ' last visibility.
            TSMCreateCFiles.Visible = FProcessOptions.blnADwinSuper
        End If
    End Sub

    ''' <summary>
    ''' Sets the Edit menu entries from the focused control. A SyntaxEdit gets search and goto plus
    ''' clipboard states from its selection, a TextBox gets clipboard commands only, and any other
    ''' control disables them all.
    ''' </summary>
    Private Sub EditMenu_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenu.DropDownOpened
        Dim activeEditor As Object
        Dim se As SyntaxEdit
        Dim tb As TextBox

        activeEditor = getActiveControl(Me)

        If TypeOf activeEditor Is SyntaxEdit Then
            se = CType(activeEditor, SyntaxEdit)

            ActionFind.Enabled = True
            ActionFindNext.Enabled = True
            ActionReplace.Enabled = True
            ActionGotoLine.Enabled = True

            ActionCut.Enabled = se.Selection.CanCut
            ActionCopy.Enabled = se.Selection.CanCopy
            ActionSelectAll.Enabled = (se.Text <> "")
            ActionPaste.Enabled = se.Selection.CanPaste

        ElseIf TypeOf activeEditor Is TextBox Then
            tb = CType(activeEditor, TextBox)
            ActionSelectAll.Enabled = (tb.Text <> "")

            ActionFind.Enabled = False
            ActionFindNext.Enabled = False
            ActionReplace.Enabled = False
            ActionGotoLine.Enabled = False

            ActionCut.Enabled = (tb.SelectedText <> "")
            ActionCopy.Enabled = (tb.SelectedText <> "")
            ' Paste into a TextBox is always offered, without checking the clipboard.
            ActionPaste.Enabled = True
        Else
            ActionCut.Enabled = False
            ActionCopy.Enabled = False
            ActionPaste.Enabled = False
            ActionSelectAll.Enabled = False

            ActionFind.Enabled = False
            ActionFindNext.Enabled = False
            ActionReplace.Enabled = False
            ActionGotoLine.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Cut, copy and paste are enabled again once the menu closes, so the states set on opening
    ''' apply only while the menu is shown.
    ''' </summary>
    Private Sub EditMenu_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenu.DropDownClosed
        ActionCut.Enabled = True
        ActionCopy.Enabled = True
        ActionPaste.Enabled = True
    End Sub

    ''' <summary>
    ''' The action's Daten carries the eAction value, so one handler serves cut, copy, paste and
    ''' select all.
    ''' </summary>
    Private Sub doActionCutCopyPaste(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        CutCopyPasteAktion(CType(sender.Daten, eAction))
    End Sub

    ''' <summary>
    ''' Routes a clipboard command to the focused control. Nothing happens when no control has focus
    ''' or when it is neither a SyntaxEdit nor a TextBox.
    ''' </summary>
    Private Sub CutCopyPasteAktion(ByVal Aktion As eAction)

        Dim activeEditor As Object = getActiveControl(Me)
        Dim se As SyntaxEdit
        Dim tb As TextBox


        If activeEditor Is Nothing Then Exit Sub


        If TypeOf activeEditor Is SyntaxEdit Then
            se = CType(activeEditor, SyntaxEdit)

            ' In the editor, copy, cut and paste also require the matching ActionEditor action to
            ' be enabled; select all has no such check.
            Select Case Aktion
                Case eAction.copy
                    If ActionEditorCopy.Enabled Then
                        se.Selection.Copy()
                    End If

                Case eAction.cut
                    ' Cut also needs at least one selected item.
                    If se.Selection.SelectedCount > 0 Then
                        If ActionEditorCut.Enabled Then
                            se.Selection.Cut()
                        End If
                    End If


                Case eAction.paste
                    If ActionEditorPaste.Enabled Then
                        se.Selection.Paste()
                    End If
                    ' The editor is repainted after any paste request, even when the action was
                    ' disabled and nothing was pasted.
                    se.Refresh()

                Case eAction.selectAll
                    se.Selection.SelectAll()
            End Select

        ElseIf TypeOf activeEditor Is TextBox Then
            tb = CType(activeEditor, TextBox)
            Select Case Aktion
                Case eAction.copy
                    tb.Copy()

                Case eAction.cut
                    tb.Cut()

                Case eAction.paste
                    tb.Paste()

                Case eAction.selectAll
                    tb.SelectAll()
            End Select
        Else
            Exit Sub
        End If
    End Sub

    Private Sub doExitAktion(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Creates, wires and registers an editor window; an empty Dateiname makes an untitled window.
    ''' It returns Nothing when the file is already open: the existing window is then activated, and
    ''' the user is told if ShowWindow is set. BleibtUnsichtbar keeps the window hidden, as
    ''' doOpenInclude uses it for include files.
    ''' </summary>
    Public Function neues_Editorfenster(ByVal Dateiname As String, ByVal ShowWindow As Boolean, Optional ByVal BleibtUnsichtbar As Boolean = False) As FEditorFenster
        Dim fe As FEditorFenster
        Dim EditorForm As FEditorFenster = Nothing

        Console.WriteLine(Dateiname)

        ' A hidden window for the same path, compared ignoring case, is closed first so the file
        ' can open as a normal window. At most one such window is closed.
        For Each fe In Me.MdiChildren
            If fe.Visible = False Then
                If String.Compare(fe.DateiInfo.DateiNameMitPfad, Dateiname, True) = 0 Then
                    fe.Filewatcher_Zerstoeren()
                    fe.Close()
                    Exit For
                End If
            End If
        Next
        ' The private overload also activates the matching window when it returns True.
        If IstDieDateiBereitsOffen(Dateiname) Then
            If ShowWindow Then
                InfoDialog(eInfo.Die_Datei_ist_bereits_offen)
            End If
            Return Nothing
        Else

            fe = New FEditorFenster(Not BleibtUnsichtbar)

            ' The hint window appears only for named files, and the Finally block closes it
            ' whether loading succeeds or fails.
            If Dateiname <> "" Then
                FHinweis.Anzeigen("opening " + Path.GetFileName(Dateiname) + " ...")
            End If
            Try

                FSettings.setzeEditoreinstellungen(fe.SyntaxEdit, Not BleibtUnsichtbar)


                FCompilerOptions.setzeProzessoreinstellung(fe.SyntaxEdit)


                ' Each window shares the main context menu. Drops onto the window or its editor go
                ' to the main form's drag handlers.
                fe.MdiParent = Me

                fe.SyntaxEdit.ContextMenuStrip = Me.ContextMenuEditor

                AddHandler fe.SyntaxEdit.SourceStateChanged, AddressOf SyntaxEdit_SourceStateChanged
                AddHandler fe.SyntaxEdit.MouseDown, AddressOf SyntaxEdit_MouseDown

                AddHandler fe.DragOver, AddressOf Me.FHauptform_DragOver
                AddHandler fe.DragDrop, AddressOf Me.FHauptform_DragDrop
                AddHandler fe.SyntaxEdit.DragOver, AddressOf Me.FHauptform_DragOver
                AddHandler fe.SyntaxEdit.DragDrop, AddressOf Me.FHauptform_DragDrop


                AddHandler fe.StatusStrip.DoubleClick, AddressOf EditFensterStatusStrip_DoubleClick

                AddHandler fe.eventOpenInclude, AddressOf doOpenInclude


                ' The parser's request for project includes is answered by getProjektIncludes,
                ' which forwards it to FProject.
                AddHandler fe.SyntaxEdit.ADwinParser.getProjektIncludes, AddressOf getProjektIncludes

                If Dateiname = "" Then

                    ' Untitled windows are numbered from a form-wide counter: the first is
                    ' ADbasic1, the next ADbasic2. Each starts with one empty line.
                    m_ChildFormNumber += 1
                    fe.Infos_Setzen("ADbasic" & CStr(m_ChildFormNumber))
                    fe.SyntaxEdit.Source.Lines.Add("")
                Else
                    ToolStripStatusLabel.Text = "opening " & Path.GetFileName(Dateiname)
                    Application.DoEvents()

                    Try

                        ' Searching the folder for the file name returns the entry as the file
                        ' system stores it. With exactly one match, the name is replaced by that
                        ' full path, so MAIN.BAS typed for main.bas takes the stored spelling. Any
                        ' error keeps the name as given.
                        Dim Dateilisteninfo As New DirectoryInfo(Path.GetDirectoryName(Dateiname))
                        Dim Dateiliste As System.IO.FileInfo() = Dateilisteninfo.GetFiles(Path.GetFileName(Dateiname))

                        If Dateiliste IsNot Nothing Then
                            If Dateiliste.GetLength(0) = 1 Then
                                Dateiname = Dateiliste(0).FullName
                            End If
                        End If
                    Catch ex As Exception
                    End Try


                    fe.Datei_Laden(Dateiname, False, BleibtUnsichtbar)

                    ' Only shown windows enter the recent-files list; hidden include windows do
                    ' not.
                    If ShowWindow Then
                        AddRecentFilesEntry(Dateiname)
                    End If

                End If
                ' The closing handlers are attached to every window, hidden ones included.
                AddHandler fe.FormClosing, AddressOf FEditorFenster_FormClosing
                AddHandler fe.FormClosed, AddressOf FEditorFenster_FormClosed

                If ShowWindow Then
                    fe.StartPosition = FormStartPosition.WindowsDefaultLocation
                    fe.Show()
                End If
                EditorForm = fe
                fe.Parser.Anzeige_Aktualisieren()
                fe.SyntaxEdit.AutoCorrection = True
                ToolStripStatusLabel.Text = ""


                ' FEditorFenster_FormClosed undoes this registration with Fenster_austragen.
                FProject.Fenster_eintragen(fe)

            Finally
                If FHinweis.Visible Then FHinweis.Close()
            End Try
        End If
        Return EditorForm

    End Function

    Public Sub getProjektIncludes(ByVal Struktur As ClassStruktur)
        FProject.getProjektIncludes(Struktur)
    End Sub

    Private Sub EditFensterStatusStrip_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ActionOptionsProcess.Execute()
    End Sub

    ''' <summary>
    ''' Handles an editor window's request to open an include file. Includeliste and
    ''' IncludeStrukturListe are passed along to each parser's OpenIncludes. A file already in
    ''' Includeliste, or a parser structure already in IncludeStrukturListe, ends the handling, so
    ''' the same file is not handed to OpenIncludes twice.
    ''' </summary>
    Private Sub doOpenInclude(ByVal Editorfenster As FEditorFenster, ByVal Datei As String, ByVal Includeliste As System.Collections.Generic.List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur), ByVal Prozessor As String)
        Dim InitPfad As String
        Dim Dateiname As String
        Dim ef As FEditorFenster

        Try
            ' GetDirectoryName throws for a malformed path, and such a request is ignored.
            InitPfad = Path.GetDirectoryName(Datei)
        Catch ex As Exception
            Exit Sub
        End Try


        ' A bare file name is joined by plain concatenation with the library folder when its
        ' extension starts with .LI, and with the include folder otherwise. A name with a folder
        ' part is resolved against the requesting window's folder.
        If InitPfad Is Nothing OrElse InitPfad = "" Then
            If Path.GetExtension(Datei).ToUpper.StartsWith(".LI") Then
                Dateiname = FSettings.UCdirLIB.Directory & Datei
            Else
                Dateiname = FSettings.UCdirINC.Directory & Datei
            End If
        Else
            Dateiname = Path.Combine(Editorfenster.DateiInfo.Pfad, _
                                         Datei)
            Try
                Dateiname = Path.GetFullPath(Dateiname)
            Catch ex As Exception
            End Try
        End If


        ' Include files that do not exist are ignored without a message.
        If FileExists(Dateiname) Then

            For Each Includedatei As String In Includeliste
                If Includedatei = Dateiname Then
                    Exit Sub
                End If
            Next

            ' A window already holding the file, hidden or visible, is reused without creating a
            ' new one. Paths are compared as lower-case full paths, so C:\p\inc\..\inc\A.INC
            ' matches c:\p\inc\a.inc.
            For Each editor As FEditorFenster In Me.MdiChildren
                If Path.GetFullPath(editor.DateiInfo.DateiNameMitPfad).ToLower = Path.GetFullPath(Dateiname).ToLower Then
                    ' File ist schon geöffnet in einem Fenster >> Kein neues Editorfenster öffnen,
                    ' sondern nur die Includeliste updaten
                    Includeliste.Add(Dateiname)

                    Dim ADwinParser As AdwinParser
                    Dim ist_schon_in_liste As Boolean
                    ADwinParser = editor.SyntaxEdit.ADwinParser
                    Dim str As String = (ADwinParser.Struktur.Pfad & ADwinParser.Struktur.Filename).ToUpper

                    ist_schon_in_liste = False
                    For Each Struktur As ClassStruktur In IncludeStrukturListe
                        If (Struktur.Pfad & Struktur.Filename).ToUpper = str Then
                            ist_schon_in_liste = True
                            Exit For
                        End If
                    Next

                    If ist_schon_in_liste = True Then
                        Exit Sub
                    End If

                    IncludeStrukturListe.Add(ADwinParser.Struktur)

                    ADwinParser.OpenIncludes(Includeliste, IncludeStrukturListe, Prozessor)

                    ADwinParser = Nothing

                    Exit Sub
                End If
            Next

            ' Otherwise the file loads into a new hidden window that is neither shown nor added to
            ' recent files, and is handled the same way. The result is Nothing if the file proves
            ' to be open already.
            ef = Me.neues_Editorfenster(Dateiname, False, True)
            If ef IsNot Nothing Then
                Includeliste.Add(Dateiname)


                Dim ADwinParser As AdwinParser
                Dim ist_schon_in_liste As Boolean
                ADwinParser = ef.SyntaxEdit.ADwinParser
                Dim str As String = (ADwinParser.Struktur.Pfad & ADwinParser.Struktur.Filename).ToUpper

                ist_schon_in_liste = False
                For Each Struktur As ClassStruktur In IncludeStrukturListe
                    If (Struktur.Pfad & Struktur.Filename).ToUpper = str Then
                        ist_schon_in_liste = True
                        Exit For
                    End If
                Next

                If ist_schon_in_liste = True Then
                    Exit Sub
                End If

                IncludeStrukturListe.Add(ef.SyntaxEdit.ADwinParser.Struktur)

                ef.SyntaxEdit.ADwinParser.OpenIncludes(Includeliste, IncludeStrukturListe, Prozessor)
                ADwinParser = Nothing

            End If

        Else
        End If
    End Sub

    ''' <summary>
    ''' A right click stores the editor's display row under the pointer in SyntaxEditAktuelleZeile.
    ''' </summary>
    Private Sub SyntaxEdit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SyntaxEditAktuelleZeile = CType(sender, SyntaxEdit).ScreenToDisplay(e.X, e.Y).Y
        End If
    End Sub

    ''' <summary>
    ''' Looks through all children, hidden or not, for a window whose folder and file name combine
    ''' to Dateiname, ignoring case, and activates the match. A window whose file info throws is
    ''' skipped.
    ''' </summary>
    Private Function IstDieDateiBereitsOffen(ByVal Dateiname As String) As Boolean
        Dim Editorfenster As FEditorFenster
        Dim EditorfensterDatei As String

        For Each Editorfenster In Me.MdiChildren

            If Editorfenster Is Nothing Then
            Else
                Try
                    EditorfensterDatei = Path.Combine(Editorfenster.DateiInfo.Pfad, _
                                                 Editorfenster.DateiInfo.Dateiname)
                    If EditorfensterDatei.ToUpper = Dateiname.ToUpper Then
                        Editorfenster.Activate()
                        Return True
                    End If

                Catch ex As Exception

                End Try
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same lookup, limited to visible windows. Both sides are also trimmed, so surrounding spaces
    ''' in Dateiname do not block a match.
    ''' </summary>
    Public Function IstDieDateiBereitsOffenUndSIchtbar(ByVal Dateiname As String) As Boolean
        Dim Editorfenster As FEditorFenster
        Dim EditorfensterDatei As String

        For Each Editorfenster In Me.MdiChildren
            If Editorfenster Is Nothing Then
            Else

                If Editorfenster.Visible = False Then
                    Continue For
                End If

                EditorfensterDatei = Path.Combine(Editorfenster.DateiInfo.Pfad, _
                                                 Editorfenster.DateiInfo.Dateiname)

                If EditorfensterDatei.ToUpper.Trim = Dateiname.ToUpper.Trim Then
                    Editorfenster.Activate()
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Visible-only lookup that hands the match back in GefundeneEditorForm instead of activating
    ''' it; the argument keeps its passed value when nothing matches.
    ''' </summary>
    Public Function IstDieDateiBereitsOffenUndSIchtbar(ByVal Dateiname As String, ByRef GefundeneEditorForm As FEditorFenster) As Boolean
        Dim Editorfenster As FEditorFenster
        Dim EditorfensterDatei As String

        For Each Editorfenster In Me.MdiChildren
            If Editorfenster Is Nothing Then
            Else

                If Editorfenster.Visible = False Then
                    Continue For
                End If

                EditorfensterDatei = Path.Combine(Editorfenster.DateiInfo.Pfad, _
                                                 Editorfenster.DateiInfo.Dateiname)
                If EditorfensterDatei.ToUpper = Dateiname.ToUpper Then
                    GefundeneEditorForm = Editorfenster

                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Lookup over all windows, hidden ones included, that returns the match in GefundeneEditorForm
    ''' without activating it.
    ''' </summary>
    Public Function IstDieDateiBereitsOffen(ByVal Dateiname As String, ByRef GefundeneEditorForm As FEditorFenster) As Boolean
        Dim Editorfenster As FEditorFenster
        Dim EditorfensterDatei As String

        For Each Editorfenster In Me.MdiChildren
            If Editorfenster Is Nothing Then
            Else

                EditorfensterDatei = Path.Combine(Editorfenster.DateiInfo.Pfad, _
                                                Editorfenster.DateiInfo.Dateiname)
                If EditorfensterDatei.ToUpper = Dateiname.ToUpper Then
                    GefundeneEditorForm = Editorfenster

                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Asks to save only for visible windows with changes, so hidden include windows close without
    ''' a question. Yes saves and cancels the close if saving fails, No discards the changes, and
    ''' Cancel keeps the window open.
    ''' </summary>
    Private Sub FEditorFenster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim fe As FEditorFenster = CType(sender, FEditorFenster)

        With fe
            If .Visible Then

                If .DateiInfo.Geaendert Then
                    Select Case FrageDialog(eFrage.Speichere_Aenderungen_unter_YNC, .DateiInfo.Dateiname)
                        Case DialogResult.Yes
                            If Speichern(fe) = False Then
                                e.Cancel = True
                            End If
                        Case DialogResult.Cancel
                            e.Cancel = True
                    End Select
                End If
            End If
        End With

        ' After a cancel, the Form's non-public closeReason field is set back to None by
        ' reflection. If the field cannot be found or set, the exception is swallowed and the
        ' close stays cancelled.
        If e.Cancel Then
            Try
                Dim thisForm As Type = GetType(System.Windows.Forms.Form)
                Dim thisFieldInfo As System.Reflection.FieldInfo

                thisFieldInfo = thisForm.GetField("closeReason", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

                thisFieldInfo.SetValue(fe, System.Windows.Forms.CloseReason.None)
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Undoes the window's wiring: detaches the tab's MouseUp handler, removes the window from the
    ''' project and disposes the tab.
    ''' </summary>
    Private Sub FEditorFenster_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Dim fe As FEditorFenster = CType(sender, FEditorFenster)
        RemoveHandler fe.Reiter.MouseUp, AddressOf Child_Wechsel_Click
        FProject.Fenster_austragen(fe)
        fe.Reiter.Dispose()
    End Sub

    ''' <summary>
    ''' True only when the file exists and Bestimme_Dateityp returns 0; a missing file also shows an
    ''' error message.
    ''' </summary>
    Public Function istDatei_Fuer_diesen_Compiler(ByVal Datei As String) As Boolean
        If FileExists(Datei) Then
            If Bestimme_Dateityp(Datei) = 0 Then
            Else
                Return False
            End If
        Else
            Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, Datei)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Recent-file menu entries carry the path in their Tag, and the file is opened according to
    ''' its type.
    ''' </summary>
    Public Sub OpenRecentFile(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim filename As String
        filename = CStr(CType(sender, ToolStripMenuItem).Tag)


        FDatei.Datei_Typabhaengig_Oeffnen(filename)


    End Sub

    ''' <summary>
    ''' For a project, the main form is also moved into the visible screen area and the jump list is
    ''' emptied.
    ''' </summary>
    Public Sub OpenRecentProject(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim filename As String
        filename = CStr(CType(sender, ToolStripMenuItem).Tag)

        FDatei.Datei_Typabhaengig_Oeffnen(filename)

        FormImSichtbarenBereich(Me)
        Sprungliste.Liste_Loeschen()
    End Sub

    ''' <summary>
    ''' Before the save dialog accepts, the name's extension is replaced with the selected filter's.
    ''' Overwriting an existing file then needs confirmation, and No keeps the dialog open.
    ''' </summary>
    Private Sub SaveDialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim spd As SaveFileDialog = CType(sender, SaveFileDialog)


        Dim Extensionen() As String
        Dim extension As String


        Extensionen = spd.Filter.Split("|"c)

        ' The filter alternates descriptions and patterns, and FilterIndex counts from 1. With
        ' "Basic|*.bas|Include|*.inc" and FilterIndex 2, the index is 3, giving "*.inc", and
        ' dropping the first character leaves ".inc".
        extension = Extensionen((spd.FilterIndex - 1) * 2 + 1)
        extension = extension.Remove(0, 1)

        spd.FileName = Path.ChangeExtension(spd.FileName, extension)

        Dim Dateiname As String = spd.FileName
        If FileExists(Dateiname) Then
            If FrageDialog(eFrage.Existierende_Datei_Ueberschreiben, Dateiname) = DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub


End Class
End Namespace
