' Implements the main form's build actions and editor commands. The build actions load compiled
' binaries of selected project files into the ADwin device, compile selected files, build
' libraries and then binaries for all or selected files, and warn about stale Simulink libraries.
' Project entries come from FProject.ClassProjektEintrag.ProjektEintraege. An entry whose file is
' already open reuses its editor window and leaves it open; any other entry is loaded into a
' temporary FEditorFenster, processed, and closed again. Editor commands arrive through
' ClassAction handlers or menu items and are dispatched by EditorActions to the active MDI
' editor's SyntaxEdit and parser, after which the toolbar enable states are re-synced.
#Region " Imports "

Imports ADbasic6.ModulExtensions
Imports ADbasic6.ModulGlobal
Imports AlreVia.Driver
Imports QWhale.Editor
Imports QWhale.Editor.TextSource
Imports System.Drawing
Imports System.IO
Imports System.Windows.Forms
Imports QWhale.Common.Win32API

#End Region

Namespace ADbasic6
Partial Public Class FHauptform
  Inherits System.Windows.Forms.Form

#Region " Aktionen "


  ''' <summary>
  ''' With Alle_Laden set, every project entry is loaded whatever its list selection. count holds
  ''' the number of binaries actually loaded, and when it stays zero the no-files message is
  ''' written. ADwin driver exceptions are reported through ADwinFehlermeldung, separately from all
  ''' other exceptions.
  ''' </summary>
  Private Sub LoadSelected(Optional ByVal Alle_Laden As Boolean = False)
    Dim count As Integer
    Try
      count = 0
      CompilerOutput_Loeschen()
      UcAusgaben.OutputFenster.NeueZeile("Load Selected Files into the ADwin System: ", True, True)
      Dim chCharacterList() As Char
      ' Assigning the string to a Char array splits it into characters, and the array is indexed
      ' by process number. Index 0 is a space, 1 to 9 give the digits, 10 gives '0', and 11 to 15
      ' give 'A' to 'E'. A process number above 15 throws an index exception, which the general
      ' Catch reports.
      chCharacterList = " 12345" & "67890" & "ABCDE" ' Character-Array
      For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
        ' This condition is true when the entry is selected or Alle_Laden is set.
        If Not (ProjektEintrag.LVI.Selected = False And Alle_Laden = False) Then
          Dim DateiEditor As FEditorFenster
          If ProjektEintrag.EditorFenster IsNot Nothing Then
            ' Open LIB and INC files are skipped without being counted.
            If ProjektEintrag.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB OrElse ProjektEintrag.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then Continue For
            DateiEditor = ProjektEintrag.EditorFenster
          Else
            '### zuerst die Datei mit einem Editor laden
            Dim Datei As String = System.IO.Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
            ' Only existing files with a .BAS extension are considered; the comparison ignores
            ' case because of ToUpper.
            If Path.GetExtension(Datei).ToUpper <> ".BAS" OrElse Not FileExists(Datei) Then Continue For
            ' The temporary editor is needed only to read DateiInfo: file type, process number and
            ' full path. Every path below that leaves this iteration closes it again.
            DateiEditor = New FEditorFenster(False)
            DateiEditor.Datei_Laden(Datei, True, True)
            If DateiEditor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
              DateiEditor.Close()
              Continue For
            End If
          End If
          ' The binary extension is ".T", then the processor code, then the process character. The
          ' processor code is "C1" when intProcessor is 121 and its hex text otherwise. For
          ' example, intProcessor 18 and process number 11 give ".T12A".
          Dim Endung As String = "." & "T" & If(My.Forms.FCompilerOptions.intProcessor = 121, "C1", Hex(My.Forms.FCompilerOptions.intProcessor)) & chCharacterList(DateiEditor.DateiInfo.Processnumber)
          Dim BinDatei As String = System.IO.Path.ChangeExtension(DateiEditor.DateiInfo.DateiNameMitPfad, Endung)
          ' The process is stopped before its binary is replaced. Cancel ends the whole method,
          ' not just this file: binaries already loaded stay loaded and the no-files message is
          ' skipped.
          If My.Forms.FStopAndWaitForStop.StopAndWait(DateiEditor.DateiInfo.Processnumber, clADwinTimer.ADwinDevice) = DialogResult.Cancel Then
            If ProjektEintrag.EditorFenster Is Nothing Then DateiEditor.Close()
            Exit Sub
          End If
          If Not FileExists(BinDatei) Then
            UcAusgaben.OutputFenster.NeueZeile("File '" & BinDatei & "' not found !", False, True)
          Else
            ' A load counts only when the binary file exists. A missing binary is reported and the
            ' loop continues.
            clADwinTimer.ADwinDevice.Processes.Load(BinDatei, 1)
            UcAusgaben.OutputFenster.NeueZeile("Load '" & BinDatei & "'        ( " & System.IO.File.GetLastWriteTime(BinDatei).ToString & " )", False, True)
            count = count + 1
            ' With the autostart option set, each process is started right after its load.
            If My.Forms.FCompilerOptions.blnAutostart Then
              ' Starten
              StartADwinProcess(DateiEditor.DateiInfo.Processnumber)
              UcAusgaben.OutputFenster.NeueZeile("Start '" & BinDatei & "'", False, True)
            End If
          End If
          ' Only temporary editors are closed; windows the user opened stay open.
          If ProjektEintrag.EditorFenster Is Nothing Then DateiEditor.Close()
        End If
      Next
      If count = 0 Then
        UcAusgaben.OutputFenster.NeueZeile(FehlerLoadSelected_NoFiles, True, True)
      End If
    Catch ex As AlreVia.Driver.ADwinSystemException
      ADwinFehlermeldung(ex, "Load", Me)
    Catch ex As System.Exception
      Fehlermeldung(ex, Me)
    End Try
  End Sub


  ''' <summary>
  ''' PreBuild must succeed before anything is compiled. Each selected .BAS entry is compiled in
  ''' list order, and the first failed compile ends the method without PostBuild. Files compiled
  ''' before the failure keep their output.
  ''' </summary>
  Private Sub CompileSelected()
    Dim count As Integer
    Try
      count = 0
      CompilerOutput_Loeschen()
      '### Vorbereiten
      If My.Forms.FProject.PreBuild(UcAusgaben.OutputFenster, "CS") = False Then Exit Sub
      UcAusgaben.OutputFenster.NeueZeile("Compile Selected Files: ", True, True)
      For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
        If ProjektEintrag.LVI.Selected Then
          '########################## EditorFenster vorhanden
          If ProjektEintrag.EditorFenster IsNot Nothing Then
            ' An entry that is already open is compiled from its existing editor window.
            If BinDateiErstellen(ProjektEintrag.EditorFenster, False, eTypErstellung.Compile, False) = False Then Exit Sub
            count = count + 1
          Else
            Dim f As String = System.IO.Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
            If Not FileExists(f) OrElse Path.GetExtension(f).ToUpper <> ".BAS" Then Continue For
            Dim dateieditor As New FEditorFenster(False)
            dateieditor.Datei_Laden(f, False, True)
            ' The result is stored before Close so that the temporary editor is closed on failure
            ' too.
            Dim ok As Boolean = BinDateiErstellen(dateieditor, False, eTypErstellung.Compile, False)
            dateieditor.Close()
            If Not ok Then Exit Sub
            count = count + 1
          End If
        End If
      Next
      If count = 0 Then UcAusgaben.OutputFenster.NeueZeile(FehlerCompileSelected_NoFiles, True, True)
      ' PostBuild runs only when the loop finishes without a failed compile, including when count
      ' is zero.
      My.Forms.FProject.PostBuild(UcAusgaben.OutputFenster, "CS")
    Catch ex As AlreVia.Driver.ADwinSystemException
      ADwinFehlermeldung(ex, "Compile", Me)
    Catch ex As System.Exception
      Fehlermeldung(ex, Me)
    End Try
  End Sub

  ''' <summary>
  ''' Runs only when istT12 is true. For each .RTW entry in OtherEintraege, it warns when the .RTW
  ''' file was written later than the matching .LIC file. Unselected entries are always checked;
  ''' selected ones are checked only when immer is True. A missing .LIC file produces no warning.
  ''' </summary>
  Sub Pruefe_Simulink_RTW_zu_LIC(ByVal immer As Boolean)
    If Not istT12() Then Exit Sub
    For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.OtherEintraege
      If Path.GetExtension(ProjektEintrag.Dateiname).ToUpper = ".RTW" AndAlso (ProjektEintrag.LVI.Selected = False Or immer = True) Then
        Dim RtwDatei As String = System.IO.Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
        Dim RtwDir As String = System.IO.Path.GetFileNameWithoutExtension(RtwDatei)
        ' The .LIC file is expected in a subfolder named after the .RTW file. For example, Pfad
        ' plus model.rtw gives Pfad\model\model.LIC.
        Dim LicDatei As String = System.IO.Path.Combine(ProjektEintrag.Pfad, RtwDir & "\" & RtwDir & ".LIC")
        If System.IO.File.Exists(LicDatei) Then
          Dim DatumRTW As DateTime = System.IO.File.GetLastWriteTime(RtwDatei)
          Dim DatumLIC As DateTime = System.IO.File.GetLastWriteTime(LicDatei)
          If DatumRTW.CompareTo(DatumLIC) > 0 Then
            UcAusgaben.OutputFenster.NeueZeile("-> Warning: Library is older than the Simulink file. Library must be recompiled. File: " & RtwDatei, False, True)
          End If
        End If
      End If
    Next
  End Sub

  Private Const OutputMakeAllBinMeldung As String = "Make All Bin Files ..."
  Private Const OutputMakeAllSelectedBinMeldung As String = "Make Bin Files from selected Files..."

  ''' <summary>
  ''' Before building, previous errors and output are cleared, and changed includes, .BAS project
  ''' files and the project are saved. A failed .BAS save aborts the build. The work then runs in
  ''' two passes, so that every LIB build finishes before any BAS binary build starts. Results of
  ''' BinDateiErstellen are ignored, so one failure does not stop the rest. count counts files of
  ''' type LIB or BAS that were attempted, not successful builds.
  ''' </summary>
  Private Sub MakeBinAll(ByVal NurSelected As Boolean)
    Dim count As Integer = 0
    AlleFehler_Loeschen(True)
    CompilerOutput_Loeschen()
    Geaenderte_Includes_Speichern()
    If Not Geaenderte_BAS_Projektdateien_Speichern() Then Exit Sub
    Geaendertes_Projekt_Speichern()
    '### Vorbereiten
    If My.Forms.FProject.PreBuild(UcAusgaben.OutputFenster, If(NurSelected, "MSB", "MAB")) = False Then Exit Sub
    If NurSelected Then
      UcAusgaben.OutputFenster.NeueZeile(OutputMakeAllSelectedBinMeldung, True, True)
    Else
      UcAusgaben.OutputFenster.NeueZeile(OutputMakeAllBinMeldung, True, True)
    End If
    '##### erst mal alle Libs erzeugen
    For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
      If NurSelected And Not ProjektEintrag.LVI.Selected Then Continue For
      Dim Datei As String = System.IO.Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
      If Not (FileExists(Datei) AndAlso Path.GetExtension(Datei).ToUpper = ".BAS") Then Continue For
      ' Each pass reloads every file from disk into a fresh editor, so each .BAS file is opened
      ' twice. Files of other types, such as INC, are opened and closed without being built or
      ' counted.
      Dim Editor As New FEditorFenster(False)
      Editor.Datei_Laden(Datei, False, True)
      If Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
        count = count + 1
        BinDateiErstellen(Editor, False, eTypErstellung.MakeLib, False)
      End If
      Editor.Close()
    Next
    '##### dann alle anderen BIN Dateien kompilieren
    For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
      If NurSelected And Not ProjektEintrag.LVI.Selected Then Continue For
      Dim Datei As String = System.IO.Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
      If Not (FileExists(Datei) AndAlso Path.GetExtension(Datei).ToUpper = ".BAS") Then Continue For
      Dim Editor As New FEditorFenster(False)
      Editor.Datei_Laden(Datei, False, True)
      If Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
        count = count + 1
        BinDateiErstellen(Editor, False, eTypErstellung.MakeBin, False)
      End If
      Editor.Close()
    Next
    If count = 0 Then UcAusgaben.OutputFenster.NeueZeile(FehlerMakeBinAll_NoFiles, True, True)
    My.Forms.FProject.PostBuild(UcAusgaben.OutputFenster, If(NurSelected, "MSB", "MAB"))
  End Sub

  ''' <summary>
  ''' Opens the file through neues_Editorfenster and silently discards any exception.
  ''' </summary>
  Public Sub LicInfoNeuLaden(ByVal Datei As String)
    Try
      neues_Editorfenster(Datei, False, True)
    Catch ex As Exception
    End Try
  End Sub

  ''' <summary>
  ''' New Project and Open Project are always enabled. The other project actions are enabled only
  ''' while strAktuellesProjekt is non-empty.
  ''' </summary>
  Private Sub ProjectMenusEinstellen()
    Dim ProjektOffen As Boolean = My.Forms.FProject.strAktuellesProjekt <> ""
    ActionFileNewProject.Enabled = True
    ActionFileOpenProject.Enabled = True
    ActionFileCloseProject.Enabled = ProjektOffen
    ActionFileSaveProject.Enabled = ProjektOffen
    ActionOptionsProjectSettings.Enabled = ProjektOffen
    ActionFileSaveProjectAs.Enabled = ProjektOffen
    ActionFileSaveAllFilesOfProject.Enabled = ProjektOffen
  End Sub

  Private Sub doActionEditor(ByVal sender As ClassAction, ByVal e As System.EventArgs)
    ' The action's Daten holds the eEditorActions value to run.
    EditorActions(CType(sender.Daten, eEditorActions))
  End Sub

  ''' <summary>
  ''' Looks in the current file for the first bookmark, in collection order, whose line is below the
  ''' cursor line. If there is none, it moves on to the next open file via GetNextSyntaxEdit and
  ''' searches that file from its top. The loop ends only when a bookmark is found or when it has
  ''' wrapped back to the starting editor and that editor has no bookmarks.
  ''' </summary>
  Private Sub NaechstesBookmark(ByVal SE As SyntaxEdit)
    Dim SE1 As SyntaxEdit = SE
    Dim LineNo As Integer = SE1.Source.Position.Y
    Do
      Dim bookmarks As QWhale.Editor.TextSource.BookMarks = SE1.Source.BookMarks
      Dim i As Integer = 0
      Do While (i <= (bookmarks.Count - 1))
        If (bookmarks(i).Position.Y > LineNo) Then
          SE1.MoveToLine(bookmarks(i).Position.Y)
          Return
        End If
        i += 1
      Loop
      '##### wenn kein Bookmark gefunden springe in die nächste Datei
      GetNextSyntaxEdit(Nothing, SE1, SE1, ADbasicSearchDialog.eSearchTarget.AllOpenFiles, False)
      LineNo = -1
      If SE1 Is SE And SE1.Source.BookMarks.Count = 0 Then Exit Do
      If SE1.Source.BookMarks.Count > 0 Then
        ' A file that has bookmarks is shown through FoundText before its bookmarks are scanned.
        FoundText(Nothing, SE1)
      End If
    Loop
  End Sub

  ''' <summary>
  ''' Mirrors NaechstesBookmark, scanning the collection from its end for a bookmark above the
  ''' cursor and moving to the previous open file when none is found.
  ''' </summary>
  Private Sub VorhergehendesBookmark(ByVal SE As SyntaxEdit)
    Dim SE1 As SyntaxEdit = SE
    Dim LineNo As Integer = SE1.Source.Position.Y
    Do
      Dim bookmarks As QWhale.Editor.TextSource.BookMarks = SE1.Source.BookMarks
      Dim i As Integer = (bookmarks.Count - 1)
      Do While (i >= 0)
        If (bookmarks(i).Position.Y < LineNo) Then
          SE1.MoveToLine(bookmarks(i).Position.Y)
          Return
        End If
        i += -1
      Loop
      '##### wenn kein Bookmark gefunden springe in die nächste Datei
      GetNextSyntaxEdit(Nothing, SE1, SE1, ADbasicSearchDialog.eSearchTarget.AllOpenFiles, True)
      LineNo = SE1.Source.Lines.Count + 1
      If SE1 Is SE And SE1.Source.BookMarks.Count = 0 Then Exit Do
      If SE1.Source.BookMarks.Count > 0 Then
        FoundText(Nothing, SE1)
      End If
    Loop
  End Sub

  Private Sub AlleBookmarksLoeschen()
    ' Bookmarks are cleared only after the user answers Yes, and only in visible MDI children.
    Select Case FrageDialog(eFrage.Alle_Bookmarks_Loeschen, "")
      Case DialogResult.Yes
        For Each Editor As FEditorFenster In MdiChildren
          If Not Editor.Visible Then Continue For
          Editor.SyntaxEdit.Source.BookMarks.Clear()
        Next
    End Select
  End Sub

  ''' <summary>
  ''' Does nothing when no MDI child is active. Every action works on the active editor's SyntaxEdit
  ''' and parser. The toolbar is re-synced after each action so that Undo and Redo follow the new
  ''' edit state.
  ''' </summary>
  Private Sub EditorActions(ByVal Aktion As eEditorActions)
    If Not ActiveMdiChild Is Nothing Then
      Dim SE As SyntaxEdit = ActiveMdiEditorFenster(Me).SyntaxEdit
      Dim Parser As AdwinParser = ActiveMdiEditorFenster(Me).Parser
      Select Case Aktion
        Case eEditorActions.BookmarkToggle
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
          ' The cursor position is remembered before the dialog and written to the jump list,
          ' together with the new position, only when the user confirms with OK. Errors are
          ' reported here, and the toolbar is re-synced afterwards.
          Try
            Sprungliste_Position_merken(Nothing)
            If SE.DisplayGotoLineDialog(oberstes_Fenster) = DialogResult.OK Then
              Sprungliste_Gemerkte_Position_eintragen(Nothing)
              Sprungliste_Position_eintragen(Nothing)
            End If
          Catch ex As Exception
            Fehlermeldung(ex, Me)
          End Try
        Case eEditorActions.MarkControlBlock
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
      Editor_Toolbar_einstellen()
    End If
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
  ''' Works only when the active editor window has focus. The name comes from the selection, or from
  ''' the word at the cursor when the selection is blank. Suche_Declaration returns the declaring
  ''' file and a 1-based line, and a line of 0 is ignored. A .LIB result is redirected to the .Bas
  ''' file with the same name.
  ''' </summary>
  Private Sub JumpToDeclaration()
    If Not Me.ActiveMdiChild Is Nothing Then
      Dim Editor As FEditorFenster = ActiveMdiEditorFenster(Me)
      If Editor.ContainsFocus Then
        Dim varname As String
        If Not Editor.SyntaxEdit.Selection.SelectedText.Trim = "" Then
          varname = Editor.SyntaxEdit.Selection.SelectedText
        Else
          varname = Editor.SyntaxEdit.GetTextAtCursor
        End If
        Dim Datei As String = ""
        Dim Zeile As Integer
        If Editor.Parser.Suche_Declaration(varname, Editor.SyntaxEdit.Source.Position.Y, Zeile, Datei, FProcessOptions.blnADwinSuper) AndAlso Zeile > 0 Then
          If Path.GetExtension(Datei).ToUpper = ".LIB" Then
            Datei = Path.ChangeExtension(Datei, ".Bas")
          End If
          If Datei = Editor.DateiInfo.DateiNameMitPfad OrElse FileExists(Datei) Then
            '### aktuellen Cursorpos speichern
            Sprung_Eintragen()
            If Not IstDieDateiBereitsOffenUndSIchtbar(Datei) Then
              neues_Editorfenster(Datei, True, False)
            End If
            Editor = ActiveMdiEditorFenster(Me)
            ' Converts the 1-based Zeile to the editor's 0-based Y; for example, Zeile 10 gives Y
            ' 9. The move applies to whichever editor is active after the file was opened or
            ' found.
            Editor.SyntaxEdit.Position = New Point(0, Zeile - 1)
            Sprung_Eintragen()
          End If
        End If
      End If
    End If
  End Sub

  ''' <summary>
  ''' When no editor is open, all editor actions are disabled. It returns early when the actions
  ''' have not been created yet. With an editor open, Undo and Redo follow CanUndo and CanRedo,
  ''' Indent and Outdent are disabled while auto-indent is on, and TSMCreateCFiles is hidden.
  ''' </summary>
  Public Sub Editor_Toolbar_einstellen()
    If Me.ActiveMdiChild Is Nothing Then
      If Me.ActionToggleBookMark Is Nothing Then Exit Sub
      '##### es ist keine Editorfenster da
      Me.ActionToggleBookMark.Enabled = False
      Me.ActionPrevBookMark.Enabled = False
      Me.ActionNextBookMark.Enabled = False
      Me.ActionDeleteAllBookMarks.Enabled = False
      Me.ActionComment.Enabled = False
      Me.ActionUnComment.Enabled = False
      Me.ActionRegion.Enabled = False
      Me.ActionDeclarationInfo.Enabled = False
      Me.ActionCodeSnippets.Enabled = False
      Me.ActionUndo.Enabled = False
      Me.ActionRedo.Enabled = False
      Me.ActionMarkControlblock.Enabled = False
      Me.ActionUnmarkControlBlock.Enabled = False
      Me.ActionOutdent.Enabled = False
      Me.ActionIndent.Enabled = False
      Me.ActionOutline.Enabled = False
      Me.ActionJumpToDeclaration.Enabled = False
    Else
      '##### es ist eine Editorfenster da
      Dim SE As SyntaxEdit = ActiveMdiEditorFenster(Me).SyntaxEdit
      Me.ActionToggleBookMark.Enabled = True
      Me.ActionPrevBookMark.Enabled = True
      Me.ActionNextBookMark.Enabled = True
      Me.ActionDeleteAllBookMarks.Enabled = True
      Me.ActionComment.Enabled = True
      Me.ActionUnComment.Enabled = True
      Me.ActionRegion.Enabled = True
      Me.ActionDeclarationInfo.Enabled = True
      Me.ActionCodeSnippets.Enabled = True
      Me.ActionUndo.Enabled = SE.Source.CanUndo
      Me.ActionRedo.Enabled = SE.Source.CanRedo
      Me.ActionMarkControlblock.Enabled = True
      Me.ActionUnmarkControlBlock.Enabled = True
      Me.ActionOutdent.Enabled = Not FSettings.AutoIndent
      Me.ActionIndent.Enabled = Not FSettings.AutoIndent
      Me.ActionOutline.Enabled = True
      Me.ActionJumpToDeclaration.Enabled = True
      Me.TSMCreateCFiles.Visible = False
    End If
  End Sub


  ''' <summary>
  ''' The focused control decides what is enabled. A SyntaxEdit enables the search actions and asks
  ''' its selection what can be cut, copied or pasted. A TextBox disables search and bases Cut and
  ''' Copy on its selected text. Any other control disables everything.
  ''' </summary>
  Private Sub EditMenu_DropDownOpened(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMenu.DropDownOpened
    Dim o As Object = getActiveControl(Me)
    If TypeOf o Is SyntaxEdit Then
      Dim SE As SyntaxEdit = DirectCast(o, SyntaxEdit)
      Me.ActionFind.Enabled = True
      Me.ActionFindNext.Enabled = True
      Me.ActionReplace.Enabled = True
      Me.ActionGotoLine.Enabled = True
      Me.ActionCut.Enabled = SE.Selection.CanCut
      Me.ActionCopy.Enabled = SE.Selection.CanCopy
      Me.ActionSelectAll.Enabled = SE.Text <> ""
      Me.ActionPaste.Enabled = SE.Selection.CanPaste
    ElseIf TypeOf o Is TextBox Then
      Dim tb As TextBox = DirectCast(o, TextBox)
      Me.ActionSelectAll.Enabled = tb.Text <> ""
      Me.ActionFind.Enabled = False
      Me.ActionFindNext.Enabled = False
      Me.ActionReplace.Enabled = False
      Me.ActionGotoLine.Enabled = False
      Me.ActionCut.Enabled = tb.SelectedText <> ""
      Me.ActionCopy.Enabled = tb.SelectedText <> ""
      ' Paste is enabled for a TextBox without checking the clipboard.
      Me.ActionPaste.Enabled = True
    Else
      Me.ActionCut.Enabled = False
      Me.ActionCopy.Enabled = False
      Me.ActionPaste.Enabled = False
      Me.ActionSelectAll.Enabled = False
      Me.ActionFind.Enabled = False
      Me.ActionFindNext.Enabled = False
      Me.ActionReplace.Enabled = False
      Me.ActionGotoLine.Enabled = False
    End If
  End Sub

  ''' <summary>
  ''' Resets Cut, Copy and Paste to enabled, undoing any disabling done when the menu opened.
  ''' </summary>
  Private Sub EditMenu_DropDownClosed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditMenu.DropDownClosed
    ' werden nur über Shortcut aufgerufen, dies soll erlaubt sein:
    Me.ActionCut.Enabled = True
    Me.ActionCopy.Enabled = True
    Me.ActionPaste.Enabled = True
  End Sub

  Private Sub doActionCutCopyPaste(ByVal sender As ClassAction, ByVal e As System.EventArgs)
    CutCopyPasteAktion(CType(sender.Daten, eAction))
  End Sub

  ''' <summary>
  ''' For a SyntaxEdit, the ActionEditorCopy, ActionEditorCut and ActionEditorPaste flags gate each
  ''' step; these are separate from ActionCopy and the others set by the Edit menu. For a TextBox,
  ''' the action is passed straight to the control. With no active control, nothing happens.
  ''' </summary>
  Private Sub CutCopyPasteAktion(ByVal Aktion As eAction)
    Dim control As Object = getActiveControl(Me)
    If control Is Nothing Then Exit Sub
    If TypeOf control Is SyntaxEdit Then
      Dim SE As SyntaxEdit = DirectCast(control, SyntaxEdit)
      Select Case Aktion
        Case eAction.copy
          If Not Me.ActionEditorCopy.Enabled Then Exit Sub
          SE.Selection.Copy()
        Case eAction.cut
          ' Cut also requires at least one selected item.
          If SE.Selection.SelectedCount <= 0 OrElse Not Me.ActionEditorCut.Enabled Then Exit Sub
          SE.Selection.Cut()
        Case eAction.paste
          If Me.ActionEditorPaste.Enabled Then
            SE.Selection.Paste()
          End If
          ' The editor is refreshed after a paste request even when the paste itself is disabled.
          SE.Refresh()
        Case eAction.selectAll
          SE.Selection.SelectAll()
      End Select
    ElseIf TypeOf control Is TextBox Then
      Dim tb As TextBox = DirectCast(control, TextBox)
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
    End If
  End Sub

#End Region

  ''' <summary>
  ''' Closes the main form, which triggers its normal closing handling.
  ''' </summary>
  Private Sub doExitAktion(ByVal sender As ClassAction, ByVal e As System.EventArgs)
    Me.Close()
  End Sub

End Class
End Namespace
