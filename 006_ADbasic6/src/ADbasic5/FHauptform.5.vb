' Main-window logic that connects the editor child windows to the menu and toolbar actions.
' EditorActions takes each action, runs it on the active editor window and its parser, then calls
' Editor_Toolbar_einstellen to refresh which actions are enabled. Bookmark navigation moves on to
' the other open editors when the current one has no further bookmark. neues_Editorfenster
' creates, configures and registers every editor window, including hidden ones. doOpenInclude uses
' hidden windows to resolve include files, and the caller's include and structure lists keep it
' from opening the same file twice or recursing endlessly. The IstDieDatei… lookups compare full
' paths without regard to case.
Namespace ADbasic5
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form



#Region " Dim "

    ' Actions und Toolen


#End Region

#Region " Bookmarks "

#Region " VorherigesBookmark "

    Private Sub NaechstesBookmark(ByVal SE As QWhale.Editor.SyntaxEdit)
        Dim idx_vor_naechster As Integer
        Dim AktSE As QWhale.Editor.SyntaxEdit = SE
        Dim CurrentLine As Integer
        CurrentLine = AktSE.Source.Position.Y
        Do
            With DirectCast(AktSE.Source.BookMarks, QWhale.Editor.TextSource.BookMarks)
                For idx_vor_naechster = 0 To .Count - 1
                    If .Item(idx_vor_naechster).Position.Y > CurrentLine Then
                        AktSE.MoveToLine(.Item(idx_vor_naechster).Position.Y)
                        Exit Sub
                    End If
                Next
            End With

            ' AktSE is passed to GetNextSyntaxEdit so the loop can move on to another open editor.
            ' The last argument chooses the direction: False here, True in the backward search.
            GetNextSyntaxEdit(Nothing, AktSE, AktSE, ADbasicSearchDialog.eSearchTarget.AllOpenFiles, False)


            ' wieder aufs erste Fenster gekommen?
            ' Startposition von vorne
            CurrentLine = -1
            ' The loop ends without moving when it is back at the starting editor and that editor
            ' has no bookmarks. When the start editor does have bookmarks, CurrentLine = -1 makes
            ' its first bookmark match on the next pass.
            If AktSE Is SE And AktSE.Source.BookMarks.Count = 0 Then
                Exit Sub
            End If
            ' Only an editor that has bookmarks is handed to FoundText before the next pass scans
            ' it.
            If AktSE.Source.BookMarks.Count > 0 Then
                FoundText(Nothing, AktSE)
            End If

        Loop
    End Sub

    Private Sub VorhergehendesBookmark(ByVal SE As QWhale.Editor.SyntaxEdit)
        Dim idx_vor_naechster As Integer
        Dim AktSE As QWhale.Editor.SyntaxEdit = SE
        Dim CurrentLine As Integer
        CurrentLine = AktSE.Source.Position.Y
        Do

            With DirectCast(AktSE.Source.BookMarks, QWhale.Editor.TextSource.BookMarks)
                For idx_vor_naechster = .Count - 1 To 0 Step -1
                    If .Item(idx_vor_naechster).Position.Y < CurrentLine Then
                        AktSE.MoveToLine(.Item(idx_vor_naechster).Position.Y)
                        Exit Sub
                    End If
                Next
            End With
            GetNextSyntaxEdit(Nothing, AktSE, AktSE, ADbasicSearchDialog.eSearchTarget.AllOpenFiles, True)
            ' Line count + 1 is above every line, so in the next editor the last bookmark in the
            ' collection matches first.
            CurrentLine = AktSE.Source.Lines.Count + 1

            ' wieder aufs erste Fenster gekommen?
            ' Startposition von vorne
            If AktSE Is SE And AktSE.Source.BookMarks.Count = 0 Then
                Exit Sub
            End If
            If AktSE.Source.BookMarks.Count > 0 Then
                FoundText(Nothing, AktSE)
            End If

        Loop
    End Sub

    ' **********************************************************************
    ' Alle Bookmarks aus dem Text Löschen
    ' **********************************************************************
    Private Sub AlleBookmarksLoeschen()
        ' Clears the bookmarks only after the user confirms, and only in visible editor windows.
        ' Hidden include windows keep theirs.
        If FrageDialog(eFrage.Alle_Bookmarks_Loeschen, "") = DialogResult.Yes Then
            For Each efe As FEditorFenster In MdiChildren
                If efe.Visible Then
                    efe.SyntaxEdit.Source.BookMarks.Clear()
                End If
            Next
        End If
    End Sub

#End Region

#End Region

#Region " Editor "
    ''' <summary>
    ''' Actions that EditorActions sends to the active editor, its parser or the search dialog.
    ''' </summary>
    Private Enum eEditorActions
        BookmarkToggle
        BookmarkVorSpringen
        BookmarkZurueckSpringen
        BookmarkAlleLoeschen
        Comment
        Uncomment
        Region
        DeclarationInfo
        Codesnippets
        Undo
        Redo
        Find
        FindPrevious
        FindNext
        FindNextSelected
        FindPreviousSelected
        Replace
        GotoLine
        MarkControlBlock
        UnmarkControlBlock
        Indent
        Outdent
        InsertEditDescription
        Outline
        JumpToDeclaration
    End Enum

    ''' <summary>
    ''' Does nothing when no MDI child is active. Otherwise the editor control and its parser both
    ''' come from the active window, so every action applies to that window only.
    ''' </summary>
    Private Sub EditorActions(ByVal Aktion As eEditorActions)
        Dim SE As QWhale.Editor.SyntaxEdit
        Dim Parser As AlreVia.AlreviaParser

        If ActiveMdiChild Is Nothing Then Exit Sub

        SE = ActiveMdiEditorFenster(Me).SyntaxEdit
        Parser = ActiveMdiEditorFenster(Me).Parser

        Select Case Aktion
            Case eEditorActions.BookmarkToggle
                ' Adds a bookmark on the cursor line, or removes the one already there.
                SE.Source.BookMarks.ToggleBookMark(SE.Position, Integer.MaxValue)
            Case eEditorActions.BookmarkVorSpringen
                NaechstesBookmark(SE)
            Case eEditorActions.BookmarkZurueckSpringen
                VorhergehendesBookmark(SE)
            Case eEditorActions.BookmarkAlleLoeschen
                AlleBookmarksLoeschen()
            Case eEditorActions.Comment
                Parser.Comment_Block(SE.Source)
            Case eEditorActions.Uncomment
                Parser.UnComment_Block(SE.Source)
            Case eEditorActions.Region
                Parser.Region_Block(SE.Source)
            Case eEditorActions.DeclarationInfo
                SE.QuickInfo()
            Case eEditorActions.Codesnippets
                SE.CodeSnippets()
            Case eEditorActions.Undo
                Parser.Undo()
            Case eEditorActions.Redo
                Parser.Redo()
            Case eEditorActions.Find
                ' Find and Replace refresh the toolbar right after the dialog call, and again at
                ' the end of the method.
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
                ' Errors from the go-to-line dialog are shown as an error message instead of being
                ' raised to the menu handler.
                Try
                    SE.DisplayGotoLineDialog(oberstes_Fenster())
                Catch ex As Exception
                    Fehlermeldung(ex)
                End Try
            Case eEditorActions.MarkControlBlock
                ' Passes the cursor line to the parser, which marks the control block containing
                ' it.
                Parser.Mark_Controlblock(SE.Source.Position.Y)
            Case eEditorActions.UnmarkControlBlock
                Parser.Unmark_ControlBlock()
            Case eEditorActions.Indent
                SE.Selection.Indent()
            Case eEditorActions.Outdent
                SE.Selection.UnIndent()
            Case eEditorActions.InsertEditDescription
                FBeschreibung.Bearbeiten(SE, Parser)
            Case eEditorActions.Outline
                SE.Outlining.ToggleOutlining()
            Case eEditorActions.JumpToDeclaration
                JumpToDeclaration()
        End Select

        ' Runs after every action so that Undo and Redo reflect the source state after the change.
        Editor_Toolbar_einstellen()
    End Sub

    Private Sub FindNextToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindNextToolStripMenuItem1.Click
        EditorActions(eEditorActions.FindPrevious)
    End Sub

    Private Sub FindNextSelectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindNextSelectedToolStripMenuItem.Click
        EditorActions(eEditorActions.FindNextSelected)
    End Sub

    Private Sub FindPreviousSelectedToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindPreviousSelectedToolStripMenuItem.Click
        EditorActions(eEditorActions.FindPreviousSelected)
    End Sub

    Private Sub JumpToDeclaration()
        Dim Datei, Wort_Nach_Cursor As String
        Dim ImDokZeile As Integer
        Dim ae As FEditorFenster

        If ActiveMdiChild Is Nothing Then
            Exit Sub
        End If
        ae = ActiveMdiEditorFenster(Me)
        If ae.ContainsFocus = False Then
            Exit Sub
        End If

        If ae.SyntaxEdit.Selection.SelectedText.Trim() <> "" Then
            Wort_Nach_Cursor = ae.SyntaxEdit.Selection.SelectedText
        Else
            Wort_Nach_Cursor = ae.SyntaxEdit.GetTextAtCursor()
        End If
        Datei = ""
        If ae.Parser.Suche_Declaration(Wort_Nach_Cursor, ae.SyntaxEdit.Source.Position.Y, ImDokZeile, Datei, FProcessOptions.blnAlreViaSuper) AndAlso ImDokZeile > 0 Then
            ' Declarations found in a .LIB file open the .Bas file of the same name.
            If System.IO.Path.GetExtension(Datei).ToUpper = ".LIB" Then
                Datei = System.IO.Path.ChangeExtension(Datei, ".Bas")

            End If
            ' A different file that no longer exists on disk is skipped. The current file needs no
            ' existence check.
            If Datei <> ae.DateiInfo.DateiNameMitPfad AndAlso FileExists(Datei) = False Then
                Exit Sub
            End If
            ' The lookup activates the matching visible window. Otherwise a new window is opened,
            ' so in both cases the following ActiveMdiEditorFenster call is meant to reach the
            ' target editor.
            If IstDieDateiBereitsOffenUndSIchtbar(Datei) = False Then
                Me.neues_Editorfenster(Datei, True, False)
            End If
            ae = ActiveMdiEditorFenster(Me)
            ae.SyntaxEdit.Position = New Point(0, ImDokZeile - 1)
        End If
    End Sub

    ''' <summary>
    ''' Sets the enabled state of the editor actions. Without an active child all of them are
    ''' disabled. Otherwise most are enabled, Undo and Redo follow the source, and Indent and
    ''' Outdent are available only while automatic indentation is switched off.
    ''' </summary>
    Public Sub Editor_Toolbar_einstellen()
        If ActiveMdiChild Is Nothing Then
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
            Exit Sub
        End If

        With ActiveMdiEditorFenster(Me).SyntaxEdit
            ActionToggleBookMark.Enabled = True
            ActionPrevBookMark.Enabled = True
            ActionNextBookMark.Enabled = True
            ActionDeleteAllBookMarks.Enabled = True
            ActionComment.Enabled = True
            ActionUnComment.Enabled = True
            ActionRegion.Enabled = True
            ActionDeclarationInfo.Enabled = True
            ActionCodeSnippets.Enabled = True

            ActionUndo.Enabled = .Source.CanUndo
            ActionRedo.Enabled = .Source.CanRedo
            ActionMarkControlblock.Enabled = True
            ActionUnmarkControlBlock.Enabled = True

            ActionOutdent.Enabled = Not FSettings.AutoIndent
            ActionIndent.Enabled = Not FSettings.AutoIndent

            ActionOutline.Enabled = True

            ActionJumpToDeclaration.Enabled = True
        End With
    End Sub

#Region " Bearbeiten "

    ''' <summary>
    ''' Before the Edit menu shows, its items are set for the control that has focus. A syntax
    ''' editor enables search, and clipboard items follow its selection. A TextBox disables search
    ''' and enables paste. Any other control disables all of these items.
    ''' </summary>
    Private Sub EditMenu_DropDownOpened(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenu.DropDownOpened
        Dim aktiveControl As Object = getActiveControl(Me)
        If TypeOf aktiveControl Is QWhale.Editor.SyntaxEdit Then
            With DirectCast(aktiveControl, QWhale.Editor.SyntaxEdit)
                ActionFind.Enabled = True
                ActionFindNext.Enabled = True
                ActionReplace.Enabled = True
                ActionGotoLine.Enabled = True
                ActionCut.Enabled = .Selection.CanCut
                ActionCopy.Enabled = .Selection.CanCopy
                ActionSelectAll.Enabled = (.Text <> "")
                ActionPaste.Enabled = .Selection.CanPaste

            End With
        ElseIf TypeOf aktiveControl Is TextBox Then
            With DirectCast(aktiveControl, TextBox)
                ActionSelectAll.Enabled = (.Text <> "")
                ActionFind.Enabled = False
                ActionFindNext.Enabled = False
                ActionReplace.Enabled = False
                ActionGotoLine.Enabled = False
                ActionCut.Enabled = (.SelectedText <> "")
                ActionCopy.Enabled = (.SelectedText <> "")
                ActionPaste.Enabled = True
            End With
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
    ''' Re-enables cut, copy and paste when the menu closes, so their state is not left as it was
    ''' computed for the menu.
    ''' </summary>
    Private Sub EditMenu_DropDownClosed(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenu.DropDownClosed
        ActionCut.Enabled = True
        ActionCopy.Enabled = True
        ActionPaste.Enabled = True
    End Sub

#Region " Cut, Copy, Paste usw. "
    ''' <summary>
    ''' Clipboard action kinds. The action's Daten value carries one of them to
    ''' doActionCutCopyPaste.
    ''' </summary>
    Private Enum eAction
        copy
        cut
        paste
        selectAll
    End Enum

    ''' <summary>
    ''' Shared handler for the clipboard actions. The sender's Daten is cast to eAction to choose
    ''' the operation.
    ''' </summary>
    Private Sub doActionCutCopyPaste(ByVal sender As ClassAction, ByVal e As EventArgs)
        CutCopyPasteAktion(CType(sender.Daten, eAction))
    End Sub

    ''' <summary>
    ''' Runs the operation on whichever control has focus. Syntax editors go through the editor's
    ''' own selection API, gated by the ActionEditor… enabled flags. TextBoxes use the standard
    ''' TextBox methods. No focused control, or a focused control of another type, does nothing.
    ''' </summary>
    Private Sub CutCopyPasteAktion(ByVal Aktion As eAction)
        Dim aktiveControl As Object = getActiveControl(Me)
        If aktiveControl Is Nothing Then Exit Sub
        If TypeOf aktiveControl Is QWhale.Editor.SyntaxEdit Then
            With DirectCast(aktiveControl, QWhale.Editor.SyntaxEdit)
                Select Case Aktion
                    Case eAction.copy
                        If ActionEditorCopy.Enabled Then
                            .Selection.Copy()
                        Else
                            Exit Sub
                        End If

                    Case eAction.cut
                        ' Cut with an empty selection is ignored before the enabled flag is
                        ' checked.
                        If .Selection.SelectedCount <= 0 Then Exit Sub
                        If ActionEditorCut.Enabled Then
                            .Selection.Cut()
                        Else
                            Exit Sub
                        End If
                    Case eAction.paste
                        If ActionEditorPaste.Enabled Then
                            .Selection.Paste()
                        End If
                        ' The editor is refreshed after every paste request, even when paste was
                        ' disabled.
                        DirectCast(aktiveControl, Control).Refresh()
                    Case eAction.selectAll
                        .Selection.SelectAll()
                    Case Else
                        Exit Sub
                End Select
            End With

        ElseIf TypeOf aktiveControl Is TextBox Then
            With DirectCast(aktiveControl, TextBox)
                Select Case Aktion
                    Case eAction.copy
                        .Copy()
                    Case eAction.cut
                        .Cut()
                    Case eAction.paste
                        .Paste()
                    Case eAction.selectAll
                        .SelectAll()
                    Case Else
                        Exit Sub
                End Select
            End With
        End If
    End Sub
#End Region

#End Region

#End Region


    ''' <summary>
    ''' Closing the main form closes the application window, which triggers FormClosing on each
    ''' editor child.
    ''' </summary>
    Private Sub doExitAktion(ByVal sender As ClassAction, ByVal e As EventArgs)
        Me.Close()
    End Sub

#Region " Editor oder Codegenerator öffnen "
    ''' <summary>
    ''' Opens a file in a new editor window, or creates an unnamed one when Dateiname is empty.
    ''' Returns Nothing when the file is already open. BleibtUnsichtbar creates a hidden window,
    ''' which doOpenInclude uses to parse includes. ShowWindow decides whether the window is shown
    ''' and recorded in recent files. Exceptions in setup are not caught here, but the hint window
    ''' is still closed.
    ''' </summary>
    Public Function neues_Editorfenster(ByVal Dateiname As String, ByVal ShowWindow As Boolean, Optional ByVal BleibtUnsichtbar As Boolean = False) As FEditorFenster
        Dim ret_val, nEditorfenster As FEditorFenster
        Console.WriteLine(Dateiname)
        ret_val = Nothing

        ' Unsichtbare Fenster entfernen
        For Each fef As FEditorFenster In MdiChildren
            ' A hidden window for the same file, for example one left from include parsing, is
            ' closed first. This lets the file open as a normal window instead of being reported
            ' as already open.
            If fef.Visible = False Then
                If String.Compare(fef.DateiInfo.DateiNameMitPfad, Dateiname, True) = 0 Then
                    fef.Close()
                    Exit For
                End If
            End If
        Next

        ' IstDieDateiBereitsOffen activates the existing window. The info message appears only for
        ' visible opens, so include parsing stays silent.
        If IstDieDateiBereitsOffen(Dateiname) Then
            REM Fehlerbehandlung falls das Fenster mit der Datei bereits geöffnet wurde.
            If ShowWindow Then
                InfoDialog(eInfo.Die_Datei_ist_bereits_offen)
            End If

            Exit Function
        End If

        nEditorfenster = New FEditorFenster(Not BleibtUnsichtbar)

        ' neues Fenster 
        If Dateiname <> "" Then
            FHinweis.Anzeigen("opening " & System.IO.Path.GetFileName(Dateiname) & " ...")
        End If
        Try
            FSettings.setzeEditoreinstellungen(nEditorfenster.SyntaxEdit, Not BleibtUnsichtbar)
            FCompilerOptions.setzeProzessoreinstellung(nEditorfenster.SyntaxEdit)
            nEditorfenster.MdiParent = Me
            nEditorfenster.SyntaxEdit.ContextMenuStrip = ContextMenuEditor
            ' Connects the new editor to the main form's state, drag-and-drop, status strip,
            ' include and project-include handlers before any file is loaded.
            AddHandler nEditorfenster.SyntaxEdit.SourceStateChanged, AddressOf SyntaxEdit_SourceStateChanged
            AddHandler nEditorfenster.SyntaxEdit.MouseDown, AddressOf SyntaxEdit_MouseDown
            AddHandler nEditorfenster.DragOver, AddressOf FHauptform_DragOver
            AddHandler nEditorfenster.DragDrop, AddressOf FHauptform_DragDrop

            AddHandler nEditorfenster.SyntaxEdit.DragOver, AddressOf FHauptform_DragOver
            AddHandler nEditorfenster.SyntaxEdit.DragDrop, AddressOf FHauptform_DragDrop

            AddHandler nEditorfenster.StatusStrip.DoubleClick, AddressOf EditFensterStatusStrip_DoubleClick
            AddHandler nEditorfenster.eventOpenInclude, AddressOf doOpenInclude
            AddHandler nEditorfenster.SyntaxEdit.AlreViaParser.getProjektIncludes, AddressOf getProjektIncludes


            ' Unnamed windows get an increasing number from m_ChildFormNumber and one empty line,
            ' so the source is never empty.
            If Dateiname = "" Then
                m_ChildFormNumber += 1
                nEditorfenster.Infos_Setzen("TiCoBasic" & m_ChildFormNumber)
                nEditorfenster.SyntaxEdit.Source.Lines.Add("")
            Else
                ToolStripStatusLabel.Text = "opening " & System.IO.Path.GetFileName(Dateiname)
                Application.DoEvents()
                Try
                    ' Looks the file up in its directory. When exactly one entry matches, its
                    ' FullName replaces the requested name before loading. Any lookup error is
                    ' ignored and the name is used unchanged.
                    Dim dirInfo As New System.IO.DirectoryInfo(System.IO.Path.GetDirectoryName(Dateiname))
                    Dim afi() As System.IO.FileInfo = dirInfo.GetFiles(System.IO.Path.GetFileName(Dateiname))
                    If afi IsNot Nothing Then
                        If afi.GetLength(0) = 1 Then
                            Dateiname = afi(0).FullName
                        End If
                    End If
                Catch ex As Exception

                End Try
                nEditorfenster.Datei_Laden(Dateiname, False, BleibtUnsichtbar)
                If ShowWindow Then
                    AddRecentFilesEntry(Dateiname)
                End If
            End If


            ' Closing handlers are attached after loading, so they check save state only on a
            ' window that has been fully set up.
            AddHandler nEditorfenster.FormClosing, AddressOf FEditorFenster_FormClosing
            AddHandler nEditorfenster.FormClosed, AddressOf FEditorFenster_FormClosed

            If ShowWindow Then
                nEditorfenster.StartPosition = FormStartPosition.WindowsDefaultLocation
                nEditorfenster.Show()
            End If
            ret_val = nEditorfenster
            ' The parser display is refreshed and the window is registered with the project
            ' whether or not it is shown.
            nEditorfenster.Parser.Anzeige_Aktualisieren()
            nEditorfenster.SyntaxEdit.AutoCorrection = True
            ToolStripStatusLabel.Text = ""

            FProject.Fenster_eintragen(nEditorfenster)

        Finally
            If FHinweis.Visible Then
                FHinweis.Close()
            End If
        End Try

        Return ret_val
    End Function

    ''' <summary>
    ''' Fills one structure with include entries, first from the project and then from the settings.
    ''' The parser raises this through getProjektIncludes.
    ''' </summary>
    Public Sub getProjektIncludes(ByVal Struktur As AlreVia.ClassStruktur)
        FProject.getProjektIncludes(Struktur)
        FSettings.getTiCoIncludes(Struktur)
    End Sub

#End Region


    '--------------------------------------------------------------------
    'Parameter des Aufrufs der Routine verwaltet
    'Routine wird keiner Projektdatei zugeordnet
    ' --------------------------------------------------------------------
    Private Sub EditFensterStatusStrip_DoubleClick(ByVal sender As Object, ByVal e As EventArgs)
        ' A double click on an editor's status strip runs the process options action.
        ActionOptionsProcess.Execute()
    End Sub

#Region " Includes "

    ''' <summary>
    ''' Resolves an include named in Editorfenster's file and parses it recursively. Includeliste
    ''' holds resolved file names, and IncludeStrukturListe holds parser structures already visited.
    ''' Both are shared down the recursion, and each guard returns early, so a file is opened and
    ''' parsed at most once per chain.
    ''' </summary>
    Private Sub doOpenInclude(ByVal Editorfenster As FEditorFenster, ByVal Datei As String, ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of AlreVia.ClassStruktur), ByVal Prozessor As String)
        Dim new_datei As String
        Dim Pfad As String

        ' A file name that GetDirectoryName rejects ends the include silently.
        Try
            Pfad = System.IO.Path.GetDirectoryName(Datei)
        Catch err As Exception
            ' In der include Datei ist ein unzulässiger Dateinamen. Z.B Pfad in der ".bas" Datei der im Pfad angegeben wird.
            Exit Sub
        End Try
        Dim blnUngenauerOert As Boolean
        blnUngenauerOert = True

        If Pfad IsNot Nothing AndAlso Pfad <> "" Then
            blnUngenauerOert = False
        End If

        ' A bare name without a directory is looked up in the library directory when its extension
        ' starts with .TI, and in the include directory otherwise. The name is appended directly
        ' to Directory, so that value must end with a separator.
        If blnUngenauerOert = True Then
            If System.IO.Path.GetExtension(Datei).ToUpper.StartsWith(".TI") Then
                new_datei = FSettings.UCdirLIB.Directory & Datei
            Else
                new_datei = FSettings.UCdirINC.Directory & Datei
            End If
        Else
            ' A name with a directory is taken as relative to the including file, e.g. sub\a.inc
            ' next to proj\main.bas becomes proj\sub\a.inc. It is then made absolute; if that
            ' fails, the combined name is used.
            new_datei = System.IO.Path.Combine(Editorfenster.DateiInfo.Pfad, Datei)
            Try
                new_datei = System.IO.Path.GetFullPath(new_datei)
            Catch ex As Exception

            End Try
        End If

        Dim Suchdatei As String
        Dim Suchstruktur As String
        Dim nEF As FEditorFenster
        Dim Struktur As String
        Dim IncludeStruktur As AlreVia.ClassStruktur

        ' Nothing happens when the resolved file does not exist.
        If FileExists(new_datei) Then


            ' überprüfen ob die Datei schon in der Liste ist
            For Each suchdatei In Includeliste
                ' This is an exact, case-sensitive string match against names already processed in
                ' this chain.
                If suchdatei = new_datei Then
                    Exit Sub
                End If
            Next

            ' Überprüfen ob Datei geöffnet und sichtbar ist.
            For Each nEF In MdiChildren


                ' Open windows, hidden ones included, are matched by lower-cased full path. A
                ' match reuses that window's parser instead of opening the file again.
                Suchdatei = System.IO.Path.GetFullPath(nEF.DateiInfo.Pfad & "\" & nEF.DateiInfo.Dateiname).ToLower()
                If Suchdatei = System.IO.Path.GetFullPath(new_datei).ToLower() Then


                    ' Suchen nach den includes in der aufgerufenen Struktur
                    Includeliste.Add(new_datei)

                    Dim parser = nEF.SyntaxEdit.AlreViaParser()

                    ' Structures are compared by upper-cased path plus file name. A structure
                    ' already in the list stops the recursion here.
                    Struktur = (parser.Struktur.Pfad & parser.Struktur.Filename).ToUpper()
                    For Each IncludeStruktur In IncludeStrukturListe
                        Suchstruktur = (IncludeStruktur.Pfad & IncludeStruktur.Filename).ToUpper
                        If Suchstruktur = Struktur Then
                            Exit Sub
                        End If
                    Next
                    IncludeStrukturListe.Add(parser.Struktur)

                    ' Parses the includes of this file with the same lists, which continues the
                    ' recursion.
                    parser.OpenIncludes(Includeliste, IncludeStrukturListe, Prozessor)
                    Exit Sub

                End If

            Next
            ' Datei ist nicht geöffnet
            nEF = neues_Editorfenster(new_datei, False, True)

            If nEF Is Nothing = False Then

                ' Suchen nach den includes in der aufgerufenen Struktur
                Includeliste.Add(new_datei)


                Struktur = (nEF.SyntaxEdit.AlreViaParser.Struktur.Pfad & nEF.SyntaxEdit.AlreViaParser.Struktur.Filename).ToUpper()
                For Each IncludeStruktur In IncludeStrukturListe
                    Suchstruktur = (IncludeStruktur.Pfad & IncludeStruktur.Filename).ToUpper
                    If Suchstruktur = Struktur Then
                        Exit Sub
                    End If
                Next
                IncludeStrukturListe.Add(nEF.SyntaxEdit.AlreViaParser.Struktur)

                nEF.SyntaxEdit.AlreViaParser.OpenIncludes(Includeliste, IncludeStrukturListe, Prozessor)

                Exit Sub

            End If
        End If

    End Sub

#End Region

#Region " ContextMenue Aktionen "


    ''' <summary>
    ''' On a right click, stores the display row under the pointer in SyntaxEditAktuelleZeile. The
    ''' editor's context menu is assigned in neues_Editorfenster.
    ''' </summary>
    Private Sub SyntaxEdit_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Right Then
            SyntaxEditAktuelleZeile = DirectCast(sender, QWhale.Editor.SyntaxEdit).ScreenToDisplay(e.X, e.Y).Y
        End If
    End Sub

#End Region


#Region " Allgmein "


    ''' <summary>
    ''' Compares Pfad combined with Dateiname against the given name without regard to case, and
    ''' activates the first window that matches. A window whose file info throws is skipped.
    ''' </summary>
    Private Function IstDieDateiBereitsOffen(ByVal Dateiname As String) As Boolean
        Dim nName As String
        For Each nEditor As FEditorFenster In MdiChildren
            Try
                If nEditor Is Nothing Then
                    Continue For
                End If
                nName = System.IO.Path.Combine(nEditor.DateiInfo.Pfad, nEditor.DateiInfo.Dateiname)
                If nName.ToUpper = Dateiname.ToUpper Then
                    nEditor.Activate()
                    Return True
                End If
            Catch ex As Exception

            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same as IstDieDateiBereitsOffen, but it skips hidden windows and ignores surrounding blanks.
    ''' Hidden include windows therefore do not count as open.
    ''' </summary>
    Public Function IstDieDateiBereitsOffenUndSIchtbar(ByVal Dateiname As String) As Boolean
        Dim nName As String
        For Each nEditor As FEditorFenster In MdiChildren
            If nEditor Is Nothing Then
                Continue For
            End If
            If nEditor.Visible = False Then
                Continue For
            End If
            nName = System.IO.Path.Combine(nEditor.DateiInfo.Pfad, nEditor.DateiInfo.Dateiname)
            If nName.ToUpper.Trim = Dateiname.ToUpper.Trim() Then
                nEditor.Activate()
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Visible-only lookup that returns the matching window through GefundeneEditorForm without
    ''' activating it. Unlike the single-argument overload, it does not trim the names.
    ''' </summary>
    Public Function IstDieDateiBereitsOffenUndSIchtbar(ByVal Dateiname As String, ByRef GefundeneEditorForm As FEditorFenster) As Boolean
        Dim nName As String
        For Each nEditor As FEditorFenster In MdiChildren
            If nEditor Is Nothing Then
                Continue For
            End If
            If nEditor.Visible = False Then
                Continue For
            End If
            nName = System.IO.Path.Combine(nEditor.DateiInfo.Pfad, nEditor.DateiInfo.Dateiname)
            If nName.ToUpper = Dateiname.ToUpper Then
                GefundeneEditorForm = nEditor
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Lookup over all windows, hidden ones included, that returns the match without activating it.
    ''' GefundeneEditorForm is left unchanged when nothing matches.
    ''' </summary>
    Public Function IstDieDateiBereitsOffen(ByVal Dateiname As String, ByRef GefundeneEditorForm As FEditorFenster) As Boolean
        Dim nName As String
        For Each nEditor As FEditorFenster In MdiChildren
            If nEditor Is Nothing Then
                Continue For
            End If

            nName = System.IO.Path.Combine(nEditor.DateiInfo.Pfad, nEditor.DateiInfo.Dateiname)
            If nName.ToUpper = Dateiname.ToUpper Then
                GefundeneEditorForm = nEditor
                Return True
            End If
        Next
        Return False
    End Function


    ''' <summary>
    ''' Asks to save only for visible windows with unsaved changes, so hidden include windows close
    ''' without asking. Yes saves and cancels the close if saving fails. Cancel stops the close. No
    ''' closes without saving.
    ''' </summary>
    Private Sub FEditorFenster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim efef As FEditorFenster, ret_val As DialogResult

        efef = DirectCast(sender, FEditorFenster)

        With efef
            If .Visible Then
                If .DateiInfo.Geaendert Then
                    ret_val = FrageDialog(eFrage.Speichere_Aenderungen_unter_YNC, .DateiInfo.Dateiname)
                    Select Case ret_val
                        Case Windows.Forms.DialogResult.Yes
                            If Speichern(efef) = False Then
                                e.Cancel = True
                            End If
                        Case Windows.Forms.DialogResult.Cancel
                            e.Cancel = True
                    End Select
                End If
            End If
        End With
        ' After a cancelled close, the Form's private closeReason field is reset to
        ' CloseReason.None through reflection. Any failure to reach that field is ignored.
        If e.Cancel Then
            Try
                Dim ci As Type = GetType(Form)
                Dim mi As Reflection.FieldInfo = ci.GetField("closeReason", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                mi.SetValue(efef, CloseReason.None)
            Catch ex As Exception

            End Try
        End If
    End Sub


#End Region

End Class
End Namespace
