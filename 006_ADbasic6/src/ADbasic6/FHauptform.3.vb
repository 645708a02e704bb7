' Builds the form's command actions and runs the window and device-start commands behind some of
' them. Actions_anlegen creates one ClassAction per command, each pairing a handler delegate with
' a data value, and attaches it through ADD to one or more menu items and toolbar buttons.
' Handlers such as doActionWindow and doActionEx read that value back from sender.Daten and pass
' it on to WindowAktionen or ExAktionen. The Action fields filled here are shared form state, so
' Actions_anlegen must run before WindowEinstellen changes their Enabled flags. Boot_Tico boots
' the device when needed, checks that the hardware matches the selected processor and system, and
' loads or replaces the driver file in process slot 13.
Imports System.IO
Imports System.Threading
Imports IPC_ADwinHelp
Imports AlreVia.Driver

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

#Region "Action"
    ''' <summary>
    ''' Every Action field is assigned only here, so this must run once before any other code reads
    ''' them; a second call would build new ClassAction objects for the same controls.
    ''' </summary>
    Private Sub Actions_anlegen()
        ' Set on the class itself, not on an instance, before the first action is constructed, so
        ' the list is already in place for all the actions below, each of which passes a number (0
        ' to 52, or -1) as its fifth argument.
        ClassAction.ImageList = Me.ILActions
        ''Editor
        'bookmark
        ActionToggleBookMark = New ClassAction("Toggle Bookmark", "Toggle Bookmark", "Ctrl+K K", True, 0, AddressOf doActionEditor, eEditorActions.BookmarkToggle)
        ' The last two constructor arguments pair a handler with a value. doActionWindow and
        ' doActionEx below show a handler reading that value back from sender.Daten, so the four
        ' bookmark actions reach doActionEditor carrying their own eEditorActions member.
        ActionToggleBookMark.ADD(ToolStripButtonSetResetBookmark)
        ActionPrevBookMark = New ClassAction("Previous Bookmark", "Previous Bookmark", "Ctrl+K P", True, 1, AddressOf doActionEditor, eEditorActions.BookmarkZurueckSpringen)
        ActionPrevBookMark.ADD(ToolStripButtonPrevBookmark)
        ActionNextBookMark = New ClassAction("Next Bookmark", "Next Bookmark", "Ctrl+K N", True, 2, AddressOf doActionEditor, eEditorActions.BookmarkVorSpringen)
        ActionNextBookMark.ADD(ToolStripButtonNextBookmark)
        ActionDeleteAllBookMarks = New ClassAction("Delete all Bookmarks", "Delete all Bookmarks", "", True, 3, AddressOf doActionEditor, eEditorActions.BookmarkAlleLoeschen)
        ActionDeleteAllBookMarks.ADD(ToolStripButtonDeleteAllBookmarks)

        ' Comment, Uncomment and Region each register both a toolbar button and a menu item, so
        ' one action drives two controls, and both controls reach the same handler with the same
        ' value.
        ActionComment = New ClassAction("&Comment Block", "Comment Block", "Ctrl+B", False, 4, AddressOf doActionEditor, eEditorActions.Comment)
        ActionComment.ADD(ToolStripButtonComment)
        ActionComment.ADD(CommentBlockToolStripMenuItem)

        ActionUnComment = New ClassAction("&Uncomment Block", "Uncomment Block", "Ctrl+Shift+B", False, 5, AddressOf doActionEditor, eEditorActions.Uncomment)
        ActionUnComment.ADD(ToolStripButtonUncomment)
        ActionUnComment.ADD(UncommentBlockToolStripMenuItem)

        ActionRegion = New ClassAction("&Create Region from Block", "Create Region from Block", "", False, 48, AddressOf doActionEditor, eEditorActions.Region)
        ActionRegion.ADD(ToolStripButtonRegion)
        ActionRegion.ADD(RegionBlockToolStripMenuItem)

        ActionMarkControlblock = New ClassAction("Mark Controlblock", "Mark Controlblock", "", True, -1, AddressOf doActionEditor, eEditorActions.MarkControlBlock)
        ActionMarkControlblock.ADD(MarkControlblockToolStripMenuItem)
        ActionUnmarkControlBlock = New ClassAction("Unmark Controlblock", "Unmmark Controlblock", "", True, -1, AddressOf doActionEditor, eEditorActions.UnmarkControlBlock)
        ActionUnmarkControlBlock.ADD(UnmarkControlblockToolStripMenuItem)


        ActionIndent = New ClassAction("Indent", "Indent", "Ctrl+I", False, 31, AddressOf doActionEditor, eEditorActions.Indent)
        ActionIndent.ADD(IndentToolStripMenuItem)
        ActionOutdent = New ClassAction("Outdent", "Outdent", "Ctrl+Shift+I", False, 32, AddressOf doActionEditor, eEditorActions.Outdent)
        ActionOutdent.ADD(OutdentToolStripMenuItem)

        ActionInsertEditDescription = New ClassAction("Insert / Edit Description", "Insert / Edit Description", "Ctrl+E", True, 44, AddressOf doActionEditor, eEditorActions.InsertEditDescription)
        ActionInsertEditDescription.ADD(InsertEditDescrittionToolStripMenuItem)


        ' Declaration Info, Code Snippets, Undo and Redo follow the same pattern: one action per
        ' command, a button plus a menu item, all routed to doActionEditor.
        ActionDeclarationInfo = New ClassAction("Declaration &Info", "Declaration Info", "F2", False, 6, AddressOf doActionEditor, eEditorActions.DeclarationInfo)
        ActionDeclarationInfo.ADD(ToolStripButtonDeclarationInfo)
        ActionDeclarationInfo.ADD(DeclarationInfoToolStripMenuItem)

        ActionCodeSnippets = New ClassAction("Code&snippets", "Codesnippets", "Ctrl+K X", False, 7, AddressOf doActionEditor, eEditorActions.Codesnippets)
        ActionCodeSnippets.ADD(ToolStripButtonCodeSnippets)
        ActionCodeSnippets.ADD(CodesnippetsToolStripMenuItem)

        ActionUndo = New ClassAction("&Undo", "Undo", "Ctrl+Z", False, 8, AddressOf doActionEditor, eEditorActions.Undo)
        ActionUndo.ADD(ToolStripButtonUndo)
        ActionUndo.ADD(UndoToolStripMenuItem)

        ActionRedo = New ClassAction("&Redo", "Redo", "Ctrl+Shift+Z", False, 9, AddressOf doActionEditor, eEditorActions.Redo)
        ActionRedo.ADD(ToolStripButtonRedo)
        ActionRedo.ADD(RedoToolStripMenuItem)

        ' These three editor actions go to doActionCutCopyPaste with eAction values instead of
        ' doActionEditor. The same three commands are built again below with identical arguments
        ' but bound to different menu items.
        ActionEditorCut = New ClassAction("&Cut", "Cut", "Ctrl+X", True, 10, AddressOf doActionCutCopyPaste, eAction.Cut)
        ActionEditorCut.ADD(ToolStripMenuItemCut)

        ActionEditorCopy = New ClassAction("C&opy", "Copy", "Ctrl+C", True, 11, AddressOf doActionCutCopyPaste, eAction.Copy)
        ActionEditorCopy.ADD(ToolStripMenuItemCopy)

        ActionEditorPaste = New ClassAction("&Paste", "Paste", "Ctrl+V", True, 12, AddressOf doActionCutCopyPaste, eAction.Paste)
        ActionEditorPaste.ADD(ToolStripMenuItemPaste)

        'Fehler Bei Actions.Cut.ADD(CutToolStripMenuItem) und Actions.Cut.ADD(ToolStripMenuItemcut)
        'werden bei CutToolStripMenuItem und ToolStripMenuItemcut die Eigenschaften nicht gesetzt (Ansicht ToolStripMen)
        'Workaround zwei neue Actions

        ActionCut = New ClassAction("&Cut", "Cut", "Ctrl+X", True, 10, AddressOf doActionCutCopyPaste, eAction.Cut)
        ActionCut.ADD(CutToolStripMenuItem)
        ActionCopy = New ClassAction("C&opy", "Copy", "Ctrl+C", True, 11, AddressOf doActionCutCopyPaste, eAction.Copy)
        ActionCopy.ADD(CopyToolStripMenuItem)
        ActionPaste = New ClassAction("&Paste", "Paste", "Ctrl+V", True, 12, AddressOf doActionCutCopyPaste, eAction.Paste)
        ActionPaste.ADD(PasteToolStripMenuItem)
        ' Select All uses the same handler as cut, copy and paste and differs from them only by
        ' its eAction value.
        ActionSelectAll = New ClassAction("Select &All", "Select All", "Ctrl+A", True, -1, AddressOf doActionCutCopyPaste, eAction.SelectAll)
        ActionSelectAll.ADD(SelectAllToolStripMenuItem)

        ' Find, Find Next, Replace and Goto Line pass an empty second text, unlike most actions in
        ' this method, which repeat their caption there without the ampersand.
        ActionFind = New ClassAction("&Find...", "", "Ctrl+F", True, 13, AddressOf doActionEditor, eEditorActions.Find)
        ActionFind.ADD(FindToolStripMenuItem)
        ActionFindNext = New ClassAction("Find &Next", "", "F3", True, 14, AddressOf doActionEditor, eEditorActions.FindNext)
        ActionFindNext.ADD(FindNextToolStripMenuItem)
        ActionReplace = New ClassAction("Replace...", "", "Ctrl+H", True, -1, AddressOf doActionEditor, eEditorActions.Replace)
        ActionReplace.ADD(ReplaceToolStripMenuItem)
        ActionGotoLine = New ClassAction("Goto Line..", "", "Ctrl+G", True, -1, AddressOf doActionEditor, eEditorActions.GotoLine)
        ActionGotoLine.ADD(GotoLineToolStripMenuItem)

        ActionOutline = New ClassAction("Toggle Folding", "Toggle Folding", "", True, 40, AddressOf doActionEditor, eEditorActions.Outline)
        ActionOutline.ADD(TSBToggleOutlining)

        ActionJumpToDeclaration = New ClassAction("Jump to Declaration", "Jump to Declaration", "Ctrl+F2", True, 41, AddressOf doActionEditor, eEditorActions.JumpToDeclaration)
        ActionJumpToDeclaration.ADD(TSBJumpToDeclaration)
        ActionJumpToDeclaration.ADD(JumpToDeclarationToolStripMenuItem)
        'Datei
        ActionFileNew = New ClassAction("New", "New File", "Ctrl+N", True, 15, AddressOf doFileAktionen, eFileAction.New)
        ActionFileNew.ADD(NewToolStripMenuItem)
        ActionFileNew.ADD(NewToolStripButton)
        ActionFileOpen = New ClassAction("&Open...", "Open File", "Ctrl+O", True, 16, AddressOf doFileAktionen, eFileAction.Open)
        ActionFileOpen.ADD(OpenToolStripMenuItem)
        ActionFileOpen.ADD(OpenToolStripButton)
        ActionFileClose = New ClassAction("Close", "Close File", "", True, -1, AddressOf doFileAktionen, eFileAction.Close)
        ActionFileClose.ADD(CloseToolStripMenuItem)

        ActionFileSave = New ClassAction("&Save", "Save File", "Ctrl+S", True, 17, AddressOf doFileAktionen, eFileAction.Save)
        ActionFileSave.ADD(SaveToolStripMenuItem)
        ActionFileSave.ADD(SaveToolStripButton)

        ActionFileSaveAs = New ClassAction("Save &As...", "Save As", "", True, -1, AddressOf doFileAktionen, eFileAction.SaveAs)
        ActionFileSaveAs.ADD(SaveAsToolStripMenuItem)

        ActionFileAddToProject = New ClassAction("Add to Project", "Add to Project", "", True, 19, AddressOf doFileAktionen, eFileAction.AddToProject)
        ActionFileAddToProject.ADD(AddToToolStripMenuItem)
        ActionFileAddToProject.ADD(AddToProjectToolStripMenuItem)

        'Project
        ActionFileNewProject = New ClassAction("New Project", "New Project", "", True, 20, AddressOf doProjectAktionen, eProjectAction.New)
        ActionFileNewProject.ADD(NewProjectToolStripMenuItem)
        ' Project actions also attach buttons on FProject (TSBNewP, TSBOpenP, TSBSaveP,
        ' TSBSaveAll, TSBPSettings), so those controls must already exist when this method runs.
        ActionFileNewProject.ADD(FProject.TSBNewP)

        ActionFileOpenProject = New ClassAction("Open Project...", "Open Project", "", True, 37, AddressOf doProjectAktionen, eProjectAction.Open)
        ActionFileOpenProject.ADD(OpenProjectToolStripMenuItem)
        ActionFileOpenProject.ADD(FProject.TSBOpenP)

        ActionFileCloseProject = New ClassAction("Close Project", "Close Project", "", True, -1, AddressOf doProjectAktionen, eProjectAction.Close)
        ActionFileCloseProject.ADD(CloseProjectToolStripMenuItem)

        ' Save Project passes 17 as its number, the same value used for Save File, while its data
        ' is eProjectAction.Save rather than a file action.
        ActionFileSaveProject = New ClassAction("Save Project", "Save Project", "", True, 17, AddressOf doProjectAktionen, eProjectAction.Save)
        ActionFileSaveProject.ADD(SaveProjectToolStripMenuItem)
        ActionFileSaveProject.ADD(FProject.TSBSaveP)

        ActionFileSaveProjectAs = New ClassAction("Save Project As...", "Save Project As...", "", True, -1, AddressOf doProjectAktionen, eProjectAction.SaveAs)
        ActionFileSaveProjectAs.ADD(SaveProjectAsToolStripMenuItem)
        ActionFileSaveAllFilesOfProject = New ClassAction("Save All Files of Project", "Save All Files of Project", "", True, 18, AddressOf doProjectAktionen, eProjectAction.SaveAllFilesOfProject)
        ActionFileSaveAllFilesOfProject.ADD(SaveAllFilesOfProjectToolStripMenuItem)
        ActionFileSaveAllFilesOfProject.ADD(FProject.TSBSaveAll)


        ' Two print actions share caption, shortcut and number but not data: the menu item sends
        ' eFileAction.Print and the toolbar button below sends eFileAction.PrintSofort, so the two
        ' controls can behave differently inside doFileAktionen.
        ActionFilePrint = New ClassAction("&Print...", "Print", "Ctrl+P", True, 21, AddressOf doFileAktionen, eFileAction.Print)
        ActionFilePrint.ADD(PrintToolStripMenuItem)

        ActionPrint = New ClassAction("&Print...", "Print", "Ctrl+P", True, 21, AddressOf doFileAktionen, eFileAction.PrintSofort)
        ActionPrint.ADD(PrintToolStripButton)

        ActionFilePrintPreview = New ClassAction("Print P&review...", "Print Preview", "", True, 22, AddressOf doFileAktionen, eFileAction.PrintPreview)
        ActionFilePrintPreview.ADD(PrintPreviewToolStripMenuItem)
        ActionFilePrintPreview.ADD(PrintPreviewToolStripButton)

        ActionFilePrinterSetup = New ClassAction("Printer &Setup...", "Printer Setup", "", True, -1, AddressOf doFileAktionen, eFileAction.PrinterSetup)
        ActionFilePrinterSetup.ADD(PrintSetupToolStripMenuItem)

        ' Exit passes Nothing as its data, so doExitAktion gets no enum value to branch on.
        ActionFileExit = New ClassAction("&Exit", "Exit", "", True, -1, AddressOf doExitAktion, Nothing)
        ActionFileExit.ADD(ExitToolStripMenuItem)


        'Build
        ActionBuildCompile = New ClassAction("Compile", "Compile", "F8", True, 23, AddressOf doBuildAktionen, eBuildAction.Compile)
        ActionBuildCompile.ADD(CompileToolStripMenuItem)
        ActionBuildCompile.ADD(ToolStripButtonCompile)
        ActionBuildMakeBin = New ClassAction("Make Bin File", "Make Bin File", "F7", True, 24, AddressOf doBuildAktionen, eBuildAction.MakeBin)
        ActionBuildMakeBin.ADD(MakeBinFileToolStripMenuItem)
        ActionBuildMakeLib = New ClassAction("Make Lib File", "Make Lib File", "F6", True, -1, AddressOf doBuildAktionen, eBuildAction.MakeLib)
        ActionBuildMakeLib.ADD(MakeLibFileToolStripMenuItem)
        ActionStart = New ClassAction("Start", "Start the active process", "Ctrl+F8", True, 36, AddressOf doBuildAktionen, eBuildAction.Start)
        ActionStart.ADD(ToolStripButtonStart)
        ActionStart.ADD(StartToolStripMenuItem)
        ActionStopp = New ClassAction("Stop", "Stop the active process", "F9", True, 30, AddressOf doBuildAktionen, eBuildAction.Stopp)
        ActionStopp.ADD(ToolStripButtonStop)
        ActionStopp.ADD(StoppToolStripMenuItem)
        'Options
        ActionOptionsCompiler = New ClassAction("&Compiler...", "Compiler", "", False, -1, AddressOf doActionOptions, eOptionsAction.Compiler)
        ActionOptionsCompiler.ADD(CompileroptionsToolStripMenuItem)
        ActionOptionsProcess = New ClassAction("&Process...", "Process", "", True, -1, AddressOf doActionOptions, eOptionsAction.Process)
        ActionOptionsProcess.ADD(ProcessoptionsToolStripMenuItem)
        ActionOptionsSettings = New ClassAction("&Settings...", "Settings", "", True, 25, AddressOf doActionOptions, eOptionsAction.Settings)
        ActionOptionsSettings.ADD(SettingsToolStripMenuItem)

        ' Although it sits with the option actions, Project Settings is routed to
        ' doProjectAktionen with eProjectAction.Settings, not to doActionOptions.
        ActionOptionsProjectSettings = New ClassAction("Project Settings...", "Project Settings...", "", True, 47, AddressOf doProjectAktionen, eProjectAction.Settings)
        ActionOptionsProjectSettings.ADD(FProject.TSBPSettings)
        ActionOptionsProjectSettings.ADD(ProjectSettingsToolStripMenuItem)
        ''Tools
        'Bootloader
        ActionToolsBootloader = New ClassAction("&Bootloader...", "Bootloader", "", True, -1, AddressOf doActionTools, eToolsAction.Bootloader)
        ActionToolsBootloader.ADD(BootloaderToolStripMenuItem)

        ActionToolsLoadBinFile = New ClassAction("&Load Bin File...", "Load Bin File", "", True, -1, AddressOf doActionTools, eToolsAction.LoadBinFile)
        ActionToolsLoadBinFile.ADD(LoadBinFileToolStripMenuItem)

        ''Debug
        'Debugmode
        ActionDebugDebugMode = New ClassAction("&Debug Mode", "Debug Mode", "", True, -1, AddressOf doActionDebug, eDebugAction.DebugMode)
        ActionDebugDebugMode.ADD(DebugModeToolStripMenuItem)

        ' Boot goes through doActionEx with eExAction.Boot, while Reset TiCo below goes through
        ' doBuildAktionen with eBuildAction.Reset, so these two related device commands take
        ' different handlers.
        ActionBoot = New ClassAction("Initialize ADwin/TiCo", "Initialize ADwin/TiCo", "Ctrl+F5", True, 43, AddressOf doActionEx, eExAction.Boot)
        ActionBoot.ADD(ToolStripButtonBoot)
        ActionBoot.ADD(BootToolStripMenuItem)
        'Reset TiCo ADwin
        ActionTiCoReset = New ClassAction("Reset TiCo", "Reset TiCo", "Ctrl+Shift+F5", True, 45, AddressOf doBuildAktionen, eBuildAction.Reset)
        ActionTiCoReset.ADD(ToolStripResetButton)
        ActionTiCoReset.ADD(ResetTiCoToolStripMenuItem)
        ' Enable cyclic update is attached only to a toolbar button and also goes through
        ' doActionEx.
        ActionEnableTimer = New ClassAction("Enable cyclic update", "Enable cyclic update", "", True, -1, AddressOf doActionEx, eExAction.EnableTimer)
        ActionEnableTimer.ADD(ToolStripButtonTimer)

        'window
        ActionWindowCascade = New ClassAction("Cascade", "Cascade", "", True, 26, AddressOf doActionWindow, eWindowAction.Cascade)
        ActionWindowCascade.ADD(CascadeToolStripMenuItem)
        ActionWindowTileVertical = New ClassAction("Tile Vertical", "Tile Vertical", "", True, 27, AddressOf doActionWindow, eWindowAction.TileVertical)
        ActionWindowTileVertical.ADD(TileVerticalToolStripMenuItem)
        ActionWindowTileHorizontal = New ClassAction("Tile Horizontal", "Tile Horizontal", "", True, 28, AddressOf doActionWindow, eWindowAction.TileHorizontal)
        ActionWindowTileHorizontal.ADD(TileHorizontalToolStripMenuItem)
        ActionWindowCloseAll = New ClassAction("Close All", "Close All", "", True, -1, AddressOf doActionWindow, eWindowAction.CloseAll)
        ActionWindowCloseAll.ADD(CloseAllToolStripMenuItem)
        ActionWindowArrangeIcons = New ClassAction("Arrange Icons", "Arrange Icons", "", True, -1, AddressOf doActionWindow, eWindowAction.ArrangeIcons)
        ActionWindowArrangeIcons.ADD(ArrangeIconsToolStripMenuItem)

        'hilfe

        ActionZurueckSpringen = New ClassAction("Jump backward", "Jump backward", "", True, 51, Nothing, Nothing)
        ActionZurueckSpringen.ADD(TSBZurueckSpringen)

        ActionVorSpringen = New ClassAction("Jump forward", "Jump forward", "", True, 52, Nothing, Nothing)
        ActionVorSpringen.ADD(TSBVorSpringen)
    End Sub

    ''' <summary>
    ''' Shared handler for the five window actions. The ClassAction that fired arrives as sender,
    ''' and its Daten holds the eWindowAction member given when it was created in Actions_anlegen.
    ''' </summary>
    Private Sub doActionWindow(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        WindowAktionen(sender.Daten)
    End Sub

    ''' <summary>
    ''' Every exception from arranging or closing windows is handed to FeedBack and not rethrown, so
    ''' callers never see a failure. A value that matches no case does nothing.
    ''' </summary>
    Public Sub WindowAktionen(ByVal Aktion As eWindowAction)
        Try
            Select Case Aktion
                Case eWindowAction.Cascade : LayoutMdi(MdiLayout.Cascade)
                Case eWindowAction.TileVertical : LayoutMdi(MdiLayout.TileVertical)
                Case eWindowAction.TileHorizontal : LayoutMdi(MdiLayout.TileHorizontal)
                Case eWindowAction.CloseAll
                    ' MdiChildren returns an array, so closing forms inside the loop does not
                    ' change what is being iterated. Hidden children are skipped and stay open.
                    For Each f As Form In MdiChildren
                        If f.Visible Then f.Close()
                    Next
                Case eWindowAction.ArrangeIcons : LayoutMdi(MdiLayout.ArrangeIcons)
            End Select
        Catch ex As Exception
            FeedBack(ex)
        End Try
    End Sub

    ''' <summary>
    ''' All five window actions are enabled or disabled as one: with no active MDI child, for
    ''' example after every child is closed, none of the arrange or close commands is available.
    ''' </summary>
    Private Sub WindowEinstellen()
        Dim _b As Boolean = Not ActiveMdiChild Is Nothing
        ActionWindowCascade.Enabled = _b
        ActionWindowTileVertical.Enabled = _b
        ActionWindowTileHorizontal.Enabled = _b
        ActionWindowCloseAll.Enabled = _b
        ActionWindowArrangeIcons.Enabled = _b
    End Sub

    ''' <summary>
    ''' Same pattern as doActionWindow: the eExAction member stored in the action's Daten is passed
    ''' on to ExAktionen.
    ''' </summary>
    Private Sub doActionEx(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ExAktionen(sender.Daten)
    End Sub

    Enum eT11_T12System
        Gold
        Pro
    End Enum

    ''' <summary>
    ''' Peek fills the one-element buffer _status from the fixed address &amp;HC000240. Any positive
    ''' value counts as Gold; zero or a negative value counts as Pro. Example: a read of 1 gives
    ''' Gold, 0 gives Pro.
    ''' </summary>
    Public Function getT11System() As eT11_T12System
        Dim _status(0) As Integer
        clADwinTimer.ADwinDevice.Peek(&HC000240, 1, _status, 0)
        If _status(0) > 0 Then Return eT11_T12System.Gold
        Return eT11_T12System.Pro
    End Function

    ''' <summary>
    ''' Decides by the value PeekPar returns for 30100, with the sense reversed from getT11System:
    ''' exactly 1 means Pro, and any other value, such as 0 or 2, means Gold.
    ''' </summary>
    Public Function getT12System() As eT11_T12System
        Dim _status(0) As Integer
        If clADwinTimer.ADwinDevice.PeekPar(30100) = 1 Then
            Return eT11_T12System.Pro
        Else : Return eT11_T12System.Gold
        End If

    End Function

    ''' <summary>
    ''' Returns False when the processor and system pair has no driver file, when the hardware type
    ''' does not match the selected system, or when the user declines to replace a running driver.
    ''' Every other path ends in Lese_TiCo_Info and True.
    ''' </summary>
    Public Function Boot_Tico() As Boolean
        Dim _aCommState As CommunicationState = clADwinTimer.ADwinDevice.TestCommunication
        ' The boot file is loaded only when the communication test fails or isADsimDeskBTL is set,
        ' so a device that already answers keeps its running state. The file name embeds the
        ' processor number: intProcessor 11 gives adwin11.btl inside FSettings.UCdirBTL.Directory.
        If _aCommState <> CommunicationState.OK OrElse clADwinTimer.ADwinDevice.isADsimDeskBTL Then
            Dim _file As String = "adwin" & FCompilerOptions.intProcessor.ToString & ".btl"
            clADwinTimer.ADwinDevice.Boot(Path.Combine(FSettings.UCdirBTL.Directory, _file))
        End If
        'Verzeichniss austricksen
        Dim _sourceFolder As String = ""
        ' Processor 11 pairs with .TBC driver files and 12 with .TCC, and the G or P in the name
        ' follows GoldII or ProII. The hardware type is read only after the boot step, and a
        ' mismatch is reported through Fehlermeldung and ends with False before anything is
        ' loaded.
        If FCompilerOptions.intProcessor = 11 Then
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                If getT11System() = eT11_T12System.Pro Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Gold2_System, "")
                    Return False
                End If
                ' The value starts with a backslash because it is appended directly to
                ' Application.StartupPath below.
                _sourceFolder = "\TicoBasicDrvG.TBC"
            ElseIf FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
                _sourceFolder = "\TicoBasicDrvP.TBC"
                If getT11System() = eT11_T12System.Gold Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Pro2_System, "")
                    Return False
                End If
            End If
        End If
        If FCompilerOptions.intProcessor = 12 Then
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                If getT12System() = eT11_T12System.Pro Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Gold2_System, "")
                    Return False
                End If
                _sourceFolder = "\TicoBasicDrvG.TCC"
            ElseIf FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
                _sourceFolder = "\TicoBasicDrvP.TCC"
                If getT12System() = eT11_T12System.Gold Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Pro2_System, "")
                    Return False
                End If
            End If
        End If
        ' Any other processor number, or a system other than GoldII and ProII, leaves the path
        ' empty and ends here without touching slot 13.
        If _sourceFolder = "" Then Return False
        ' Slot 13 is where the driver file is loaded. When it is Idle or Stopped, the file is
        ' loaded at once; otherwise the Else branch checks whether what is running is the expected
        ' type.
        If clADwinTimer.ADwinDevice.Processes(13).Info.Status = ProcessStatus.Idle OrElse _
            clADwinTimer.ADwinDevice.Processes(13).Info.Status = ProcessStatus.Stopped Then
            If FileExists(Application.StartupPath & _sourceFolder) Then
                clADwinTimer.ADwinDevice.Processes(13).Load(Application.StartupPath & _sourceFolder)
                ' Start is skipped when the status still reads Idle after Load, so the slot is
                ' started only when loading changed its status.
                If clADwinTimer.ADwinDevice.Processes(13).Info.Status <> ProcessStatus.Idle Then
                    clADwinTimer.ADwinDevice.Processes(13).Start()
                End If
            Else
                ' A missing driver file only produces this message. The function does not return
                ' here, so it still runs Lese_TiCo_Info and returns True.
                MessageBox.Show("File not found!" & vbCrLf & Application.StartupPath & _sourceFolder, _
                                "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            'TiCoTreibertyp abfragen
            Dim _TiCo As New ClassTiCo(clADwinTimer.ADwinDevice, Me)
            Dim _TiCoTreiberTyp As ClassTiCo.eTreibertyp
            ' Only GoldII maps to the Gold driver type, and everything else is treated as Pro.
            ' Systems other than GoldII and ProII have already returned False above, so in
            ' practice this means ProII.
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                _TiCoTreiberTyp = ClassTiCo.eTreibertyp.Gold
            Else
                _TiCoTreiberTyp = ClassTiCo.eTreibertyp.Pro
            End If
            ' A running slot 13 is left alone when istRichtigerProzess confirms the expected type.
            ' Otherwise the user must answer OK before it is stopped and replaced, and any other
            ' answer returns False.
            If _TiCo.istRichtigerProzess(_TiCoTreiberTyp) = False Then
                Dim _Dialog As DialogResult = FrageDialog(eFrage.RichtigenTrieberLaden, "")
                If _Dialog <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If

                clADwinTimer.ADwinDevice.Processes(13).Stop()
                ' Pauses 100 ms between the stop request and reading the status again. If the slot
                ' is still neither Idle nor Stopped at that point, nothing is loaded and no
                ' message appears, yet the function still returns True.
                Thread.Sleep(100)

                If clADwinTimer.ADwinDevice.Processes(13).Info.Status = ProcessStatus.Idle OrElse _
                    clADwinTimer.ADwinDevice.Processes(13).Info.Status = ProcessStatus.Stopped Then
                    If FileExists(Application.StartupPath & _sourceFolder) Then
                        clADwinTimer.ADwinDevice.Processes(13).Load(Application.StartupPath & _sourceFolder)
                        If clADwinTimer.ADwinDevice.Processes(13).Info.Status <> ProcessStatus.Idle Then
                            clADwinTimer.ADwinDevice.Processes(13).Start()
                        End If
                    End If
                End If
            End If
        End If
        ' Reached on every path that did not return False, including those where no driver file
        ' was loaded.
        Lese_TiCo_Info()
        Return True
    End Function

#End Region

End Class
End Namespace
