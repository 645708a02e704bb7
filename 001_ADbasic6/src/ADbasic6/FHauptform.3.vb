' Creates the main form's command actions and dispatches them when they are triggered, and also
' boots the connected device. Actions_anlegen builds each ClassAction from a caption, a tooltip
' text, a shortcut string, a flag, a number, a handler delegate and a data value, then binds menu
' items and toolbar buttons to it with ADD. Some of those controls sit on the FProject window.
' When an action fires, its handler receives the action itself as sender and reads the stored
' value back from sender.Daten, either an enum member or a string, to choose what to do.
' Actions_anlegen must run before WindowEinstellen, which reads the window action fields directly
' and would fail on unset fields. Boot_ADwinSystem picks a boot file from the compiler options and
' hands its full path to the device.
Imports AlreVia.Driver
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Syntax

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Anlegen aller Actions
    ''' </summary>
    Private Sub Actions_anlegen()
        ' ImageList is assigned on the class, not on an instance, so every action created below
        ' shares it; it is set first, before any action exists.
        ClassAction.ImageList = ILActions

        ' The last constructor argument is the value the handler later reads from sender.Daten, so
        ' it must be of the type that handler casts to; here doActionEditor receives an
        ' eEditorActions member.
        ActionToggleBookMark = New ClassAction("Toggle Bookmark", "Toggle Bookmark", "Ctrl+K K", True, 0, AddressOf doActionEditor, eEditorActions.BookmarkToggle)
        ActionToggleBookMark.ADD(ToolStripButtonSetResetBookmark)

        ActionPrevBookMark = New ClassAction("Previous Bookmark", "Previous Bookmark", "Ctrl+K P", True, 1, AddressOf doActionEditor, eEditorActions.BookmarkZurueckSpringen)
        ActionPrevBookMark.ADD(ToolStripButtonPrevBookmark)

        ActionNextBookMark = New ClassAction("Next Bookmark", "Next Bookmark", "Ctrl+K N", True, 2, AddressOf doActionEditor, eEditorActions.BookmarkVorSpringen)
        ActionNextBookMark.ADD(ToolStripButtonNextBookmark)

        ActionDeleteAllBookMarks = New ClassAction("Delete all Bookmarks", "Delete all Bookmarks", "", True, 3, AddressOf doActionEditor, eEditorActions.BookmarkAlleLoeschen)
        ActionDeleteAllBookMarks.ADD(ToolStripButtonDeleteAllBookmarks)

        ' Comment and Uncomment each bind both a toolbar button and a menu item, so either control
        ' triggers the same action object and the same handler call.
        ActionComment = New ClassAction("&Comment Block", "Comment Block", "Ctrl+B", False, 4, AddressOf doActionEditor, eEditorActions.Comment)
        ActionComment.ADD(ToolStripButtonComment)
        ActionComment.ADD(CommentBlockToolStripMenuItem)
        ActionUnComment = New ClassAction("&Uncomment Block", "Uncomment Block", "Ctrl+Shift+B", False, 5, AddressOf doActionEditor, eEditorActions.Uncomment)
        ActionUnComment.ADD(ToolStripButtonUncomment)
        ActionUnComment.ADD(UncommentBlockToolStripMenuItem)

        ActionRegion = New ClassAction("&Create Region from Block", "Create Region from Block", "", False, 48, AddressOf doActionEditor, eEditorActions.Region)
        ActionRegion.ADD(ToolStripButtonRegion)
        ActionRegion.ADD(RegionBlockToolStripMenuItem)

        ' Mark and Unmark Controlblock each bind only a menu item and pass -1 where most actions
        ' pass a non-negative number.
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

        ' The editor context-menu items for Cut, Copy and Paste get their own action objects here.
        ' Both sets route to doActionCutCopyPaste with an eAction value.
        ActionEditorCut = New ClassAction("&Cut", "Cut", "Ctrl+X", True, 10, AddressOf doActionCutCopyPaste, eAction.cut)
        ActionEditorCut.ADD(ToolStripMenuItemCut)
        ActionEditorCopy = New ClassAction("C&opy", "Copy", "Ctrl+C", True, 11, AddressOf doActionCutCopyPaste, eAction.copy)
        ActionEditorCopy.ADD(ToolStripMenuItemCopy)
        ActionEditorPaste = New ClassAction("&Paste", "Paste", "Ctrl+V", True, 12, AddressOf doActionCutCopyPaste, eAction.paste)
        ActionEditorPaste.ADD(ToolStripMenuItemPaste)

        ' These are separate action objects built with the same arguments as the three above but
        ' bound to the Edit-menu items, so each set can be enabled or disabled on its own.
        ActionCut = New ClassAction("&Cut", "Cut", "Ctrl+X", True, 10, AddressOf doActionCutCopyPaste, eAction.cut)
        ActionCut.ADD(CutToolStripMenuItem)
        ActionCopy = New ClassAction("C&opy", "Copy", "Ctrl+C", True, 11, AddressOf doActionCutCopyPaste, eAction.copy)
        ActionCopy.ADD(CopyToolStripMenuItem)
        ActionPaste = New ClassAction("&Paste", "Paste", "Ctrl+V", True, 12, AddressOf doActionCutCopyPaste, eAction.paste)
        ActionPaste.ADD(PasteToolStripMenuItem)
        ' Select All is routed to the same cut/copy/paste handler with eAction.selectAll, not to
        ' the editor handler.
        ActionSelectAll = New ClassAction("Select &All", "Select All", "Ctrl+A", True, -1, AddressOf doActionCutCopyPaste, eAction.selectAll)
        ActionSelectAll.ADD(SelectAllToolStripMenuItem)

        ' The find and replace actions pass an empty tooltip string, unlike most other actions in
        ' this method.
        ActionFind = New ClassAction("&Find...", "", "Ctrl+F", True, 13, AddressOf doActionEditor, eEditorActions.Find)
        ActionFind.ADD(FindToolStripMenuItem)
        ActionFindNext = New ClassAction("Find &Next", "", "F3", True, 14, AddressOf doActionEditor, eEditorActions.FindNext)
        ActionFindNext.ADD(FindNextToolStripMenuItem)
        ActionReplace = New ClassAction("Replace...", "", "Ctrl+H", True, -1, AddressOf doActionEditor, eEditorActions.Replace)
        ActionReplace.ADD(ReplaceToolStripMenuItem)
        ActionGotoLine = New ClassAction("Goto Line..", "", "Ctrl+G", True, -1, AddressOf doActionEditor, eEditorActions.GotoLine)
        ActionGotoLine.ADD(GotoLineToolStripMenuItem)

        'Outlining

        ActionOutline = New ClassAction("Toggle Folding", "Toggle Folding", "", True, 40, AddressOf doActionEditor, eEditorActions.Outline)
        ' Toggle Folding is bound only to a toolbar button, while Jump to Declaration below binds
        ' both a toolbar button and a menu item.
        ActionOutline.ADD(TSBToggleOutlining)
        ActionJumpToDeclaration = New ClassAction("Jump to Declaration", "Jump to Declaration", "Ctrl+F2", True, 41, AddressOf doActionEditor, eEditorActions.JumpToDeclaration)
        ActionJumpToDeclaration.ADD(TSBJumpToDeclaration)
        ActionJumpToDeclaration.ADD(JumpToDeclarationToolStripMenuItem)

        ' File actions share doFileAktionen and are told apart by their eFileAction value. New,
        ' Open and Save each bind a menu item and a toolbar button.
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
        ' Add to Project binds two different menu items to one action, so both trigger
        ' eFileAction.AddToProject.
        ActionFileAddToProject = New ClassAction("Add to Project", "Add to Project", "", True, 19, AddressOf doFileAktionen, eFileAction.AddToProject)
        ActionFileAddToProject.ADD(AddToToolStripMenuItem)
        ActionFileAddToProject.ADD(AddToProjectToolStripMenuItem)

        ' Project actions bind buttons that live on the FProject window alongside this form's menu
        ' items. A click in either window goes through the same doProjectAktionen call with the
        ' same eProjectAction value.
        ActionFileNewProject = New ClassAction("New Project", "New Project", "", True, 20, AddressOf doProjectAktionen, eProjectAction.New)
        ActionFileNewProject.ADD(NewProjectToolStripMenuItem)
        ActionFileNewProject.ADD(FProject.TSBNewP)
        ActionFileOpenProject = New ClassAction("Open Project...", "Open Project", "", True, 37, AddressOf doProjectAktionen, eProjectAction.Open)
        ActionFileOpenProject.ADD(OpenProjectToolStripMenuItem)
        ActionFileOpenProject.ADD(FProject.TSBOpenP)
        ActionFileCloseProject = New ClassAction("Close Project", "Close Project", "", True, -1, AddressOf doProjectAktionen, eProjectAction.Close)
        ActionFileCloseProject.ADD(CloseProjectToolStripMenuItem)
        ActionFileSaveProject = New ClassAction("Save Project", "Save Project", "", True, 17, AddressOf doProjectAktionen, eProjectAction.Save)
        ActionFileSaveProject.ADD(SaveProjectToolStripMenuItem)
        ActionFileSaveProject.ADD(FProject.TSBSaveP)
        ActionFileSaveProjectAs = New ClassAction("Save Project As...", "Save Project As...", "", True, -1, AddressOf doProjectAktionen, eProjectAction.SaveAs)
        ActionFileSaveProjectAs.ADD(SaveProjectAsToolStripMenuItem)
        ActionFileSaveAllFilesOfProject = New ClassAction("Save All Files of Project", "Save All Files of Project", "", True, 18, AddressOf doProjectAktionen, eProjectAction.SaveAllFilesOfProject)
        ActionFileSaveAllFilesOfProject.ADD(SaveAllFilesOfProjectToolStripMenuItem)
        ActionFileSaveAllFilesOfProject.ADD(FProject.TSBSaveAll)
        ' Make All Bin Files is reachable from the main menu, the project window button and the
        ' Ctrl+F7 shortcut string.
        ActionFileProjectMakeBinAll = New ClassAction("Make All Bin Files of Project", "Make All Bin Files of Project", "Ctrl+F7", True, 38, AddressOf doProjectAktionen, eProjectAction.MakeBinAll)
        ActionFileProjectMakeBinAll.ADD(MakeAllBinFilesOfProjectToolStripMenuItem)
        ActionFileProjectMakeBinAll.ADD(FProject.TSBMakeAll)

        ActionProjectProgramBootloader = New ClassAction("Program selected Files into the Bootloader", "Program selected Files into the Bootloader", "", True, 53, AddressOf doProjectAktionen, eProjectAction.ProgrammBootloader)
        ActionProjectProgramBootloader.ADD(FProject.TSBProgrammBootloader)

        ' Printing uses two actions: the menu item passes eFileAction.Print, while the toolbar
        ' button below passes eFileAction.PrintSofort. Both use the same caption and shortcut
        ' string.
        ActionFilePrint = New ClassAction("&Print...", "Print", "Ctrl+P", True, 21, AddressOf doFileAktionen, eFileAction.Print)

        ActionFilePrint.ADD(PrintToolStripMenuItem)

        ActionPrint = New ClassAction("&Print...", "Print", "Ctrl+P", True, 21, AddressOf doFileAktionen, eFileAction.PrintSofort)
        ActionPrint.ADD(PrintToolStripButton)
        ActionFilePrintPreview = New ClassAction("Print P&review...", "Print Preview", "", True, 22, AddressOf doFileAktionen, eFileAction.PrintPreview)
        ActionFilePrintPreview.ADD(PrintPreviewToolStripMenuItem)
        ActionFilePrintPreview.ADD(PrintPreviewToolStripButton)

        ActionFilePrinterSetup = New ClassAction("Printer &Setup...", "Printer Setup", "", True, -1, AddressOf doFileAktionen, eFileAction.PrinterSetup)
        ActionFilePrinterSetup.ADD(PrintSetupToolStripMenuItem)

        ' Exit passes Nothing as data, so doExitAktion gets no action value from sender.Daten.
        ActionFileExit = New ClassAction("&Exit", "Exit", "", True, -1, AddressOf doExitAktion, Nothing)
        ActionFileExit.ADD(ExitToolStripMenuItem)

        ' Build actions go to doBuildAktionen with an eBuildAction value. Compile, Make Bin and
        ' Make Lib carry the shortcut strings F8, F7 and F6.
        ActionBuildCompile = New ClassAction("Compile", "Compile", "F8", True, 23, AddressOf doBuildAktionen, eBuildAction.Compile)
        ActionBuildCompile.ADD(CompileToolStripMenuItem)
        ActionBuildCompile.ADD(ToolStripButtonCompile)

        ActionBuildMakeBin = New ClassAction("Make Bin File", "Make Bin File", "F7", True, 24, AddressOf doBuildAktionen, eBuildAction.MakeBin)
        ActionBuildMakeBin.ADD(MakeBinFileToolStripMenuItem)

        ActionBuildMakeLib = New ClassAction("Make Lib File", "Make Lib File", "F6", True, -1, AddressOf doBuildAktionen, eBuildAction.MakeLib)
        ActionBuildMakeLib.ADD(MakeLibFileToolStripMenuItem)

        ' Compile, Make and Load for selected files exist only as buttons on the project window
        ' and go through the project handler, not the build handler.
        ActionCompileFile = New ClassAction("Compile selected Files", "Compile selected Files", "", True, 23, AddressOf doProjectAktionen, eProjectAction.CompileSelected)
        ActionCompileFile.ADD(FProject.TSBCompile)

        ActionMakeFile = New ClassAction("Make Bin Files from selected Files", "Make Bin Files from selected Files", "", True, 24, AddressOf doProjectAktionen, eProjectAction.MakeBinAllSelected)
        ActionMakeFile.ADD(FProject.TSBMake)

        ActionLoadFile = New ClassAction("Load selected Bin Files into ADwin System", "Load selected Bin Files into ADwin System", "", True, 49, AddressOf doProjectAktionen, eProjectAction.LoadSelected)
        ActionLoadFile.ADD(FProject.TSBLoad)

        ' Start and Stop each bind a toolbar button and a menu item and dispatch
        ' eBuildAction.Start and eBuildAction.Stopp through doBuildAktionen.
        ActionStart = New ClassAction("Start", "Start the active process", "Ctrl+F8", True, 36, AddressOf doBuildAktionen, eBuildAction.Start)
        ActionStart.ADD(ToolStripButtonStart)
        ActionStart.ADD(StartToolStripMenuItem)

        ActionStopp = New ClassAction("Stop", "Stop the active process", "F9", True, 30, AddressOf doBuildAktionen, eBuildAction.Stopp)
        ActionStopp.ADD(ToolStripButtonStop)
        ActionStopp.ADD(StoppToolStripMenuItem)

        ' The options menu items go to doActionOptions, except Project Settings. That one uses the
        ' project handler and also binds a button on FProject.
        ActionOptionsCompiler = New ClassAction("&Compiler...", "Compiler", "", False, -1, AddressOf doActionOptions, eOptionsAction.Compiler)
        ActionOptionsCompiler.ADD(CompileroptionsToolStripMenuItem)
        ActionOptionsProcess = New ClassAction("&Process...", "Process", "", True, -1, AddressOf doActionOptions, eOptionsAction.Process)
        ActionOptionsProcess.ADD(ProcessoptionsToolStripMenuItem)
        ActionOptionsSettings = New ClassAction("&Settings...", "Settings", "", True, 25, AddressOf doActionOptions, eOptionsAction.Settings)
        ActionOptionsSettings.ADD(SettingsToolStripMenuItem)
        ActionOptionsProjectSettings = New ClassAction("Project Settings...", "Project Settings...", "", True, 47, AddressOf doProjectAktionen, eProjectAction.Settings)
        ActionOptionsProjectSettings.ADD(FProject.TSBPSettings)
        ActionOptionsProjectSettings.ADD(ProjectSettingsToolStripMenuItem)

        ActionToolsBootloader = New ClassAction("&Bootloader...", "Bootloader", "", True, 53, AddressOf doActionTools, eToolsAction.Bootloader)
        ActionToolsBootloader.ADD(BootloaderToolStripMenuItem)

        ' The debug menu entries all go through doActionDebug with an eDebugAction value, and most
        ' pass -1 for the number argument.
        ActionDebugTimingAnalyser = New ClassAction("&Timing Analyser", "Timing Analyser", "", True, -1, AddressOf doActionDebug, eDebugAction.EnableTimingAnalyser)
        ActionDebugTimingAnalyser.ADD(EnableTimingAnalyserToolStripMenuItem)
        ActionStackTest = New ClassAction("&Stack Test", "Stack Test", "", True, -1, AddressOf doActionDebug, eDebugAction.StackTest)
        ActionStackTest.ADD(StackTestToolStripMenuItem)
        ActionStackTestAnalysis = New ClassAction("Stack Test &Analysis...", "Stack Test Analysis", "", True, -1, AddressOf doActionDebug, eDebugAction.StackTestAnalysis)
        ActionStackTestAnalysis.ADD(StackTestAnalysisToolStripMenuItem)

        ActionCreateCalltreeFile = New ClassAction("&Create Call tree Info File", "Create Call tree Info File", "", True, 46, AddressOf doActionDebug, eDebugAction.CreateCallTreeInfoFile)
        ActionCreateCalltreeFile.ADD(CreateCallTreeInfofileToolStripMenuItem)
        ActionShowCalltree = New ClassAction("&Show Call tree", "Show Call tree", "", True, -1, AddressOf doActionDebug, eDebugAction.ShowCallTree)
        ActionShowCalltree.ADD(ShowCallTreeToolStripMenuItem)

        ActionToolsClearData = New ClassAction("Clear &Data...", "Clear Data", "", True, -1, AddressOf doActionTools, eToolsAction.ClearData)
        ActionToolsClearData.ADD(ClearDataToolStripMenuItem)

        ActionToolsClearProcess = New ClassAction("Clear &Process...", "Clear Process", "", True, -1, AddressOf doActionTools, eToolsAction.ClearProcess)
        ActionToolsClearProcess.ADD(ClearProcessToolStripMenuItem)
        ActionCreateCFiles = New ClassAction("Create C-Files", "Create C-Files", "", True, -1, AddressOf doActionTools, eToolsAction.CreateCFiles)
        ActionCreateCFiles.ADD(TSMCreateCFiles)

        ActionDebugDebugMode = New ClassAction("&Debug Mode", "Debug Mode", "", True, -1, AddressOf doActionDebug, eDebugAction.DebugMode)
        ActionDebugDebugMode.ADD(DebugModeToolStripMenuItem)
        ' The reset toolbar button is hidden here and no action is created for it in this method.
        ToolStripResetButton.Visible = False
        ' Boot and Enable cyclic update go to doActionEx, which casts the stored value to
        ' eExAction.
        ActionBoot = New ClassAction("Boot ADwin", "Boot ADwin", "Ctrl+F5", True, -1, AddressOf doActionEx, eExAction.Boot)
        ActionBoot.ADD(ToolStripButtonBoot)
        ActionBoot.ADD(BootToolStripMenuItem)

        ActionEnableTimer = New ClassAction("Enable cyclic update", "Enable cyclic update", "", True, -1, AddressOf doActionEx, eExAction.EnableTimer)
        ActionEnableTimer.ADD(ToolStripButtonTimer)

        ' Window layout actions go through doActionWindow. WindowEinstellen later switches their
        ' Enabled state depending on whether an MDI child is active.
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

        ' Jump backward and Jump forward each bind a toolbar button and a menu item to one action,
        ' with Nothing given for both handler and data.
        ActionZurueckSpringen = New ClassAction("Jump backward", "Jump backward", "Ctrl+Shift+-", True, 51, Nothing, Nothing)
        ActionZurueckSpringen.ADD(TSBZurueckSpringen)
        ActionZurueckSpringen.ADD(ZurueckSpringenToolStripMenuItem)
        ActionVorSpringen = New ClassAction("Jump forward", "Jump forward", "Ctrl+-", True, 52, Nothing, Nothing)
        ActionVorSpringen.ADD(TSBVorSpringen)
        ActionVorSpringen.ADD(VorSpringenToolStripMenuItem)

        ' ADsim actions store plain strings instead of enum values; doActionADsim matches on
        ' "ADD", "IMPORT" and "UPDATE".
        ActionADsimAddBeginProject = New ClassAction("Begin/Add ADsim Project", "Begin/Add ADsim Project", "", True, 56, AddressOf doActionADsim, "ADD")
        ActionADsimAddBeginProject.ADD(BeginnAddADsimProjectToolStripMenuItem)

        ActionADsimImportLibrary = New ClassAction("Import ADsim Library as Template", "Import ADsim Library as Template", "", False, 57, AddressOf doActionADsim, "IMPORT")
        ActionADsimImportLibrary.ADD(ImportADsimLibraraAsTemplateToolStripMenuItem)
        ActionADsimUpdateProject = New ClassAction("Update Project from ADsim Library", "Update Project from ADsim Library", "", True, 58, AddressOf doActionADsim, "UPDATE")
        ActionADsimUpdateProject.ADD(UpdateProjectFromADsimLibraryToolStripMenuItem)

    End Sub

    Private Sub doActionADsim(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ' Daten is converted with CStr and compared case-sensitively against the three strings set
        ' in Actions_anlegen. Any other value, including an empty string, matches no case and does
        ' nothing.
        Select Case CStr(sender.Daten)
            Case "ADD" : FProject.ADDMathWorksSimulinkFile()
            ' Import runs the project action MakeSimulinkDemo on this form, while Add goes to
            ' FProject and Update to DoPatchSimulink.
            Case "IMPORT" : Me.ProjectAktionen(eProjectAction.MakeSimulinkDemo)
            Case "UPDATE" : Me.DoPatchSimulink()
        End Select
    End Sub

    Private Sub doActionWindow(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ' The cast assumes Daten holds an eWindowAction, which holds for every action created with
        ' this handler in Actions_anlegen.
        WindowAktionen(CType(sender.Daten, eWindowAction))
    End Sub

    ''' <summary>
    ''' Public entry point for window commands. Any exception is passed to FeedBack instead of
    ''' reaching the caller, so a failed layout or close does not propagate.
    ''' </summary>
    Public Sub WindowAktionen(ByVal Aktion As eWindowAction)
        Try
            Select Case Aktion
                Case eWindowAction.Cascade : LayoutMdi(MdiLayout.Cascade)
                Case eWindowAction.TileVertical : LayoutMdi(MdiLayout.TileVertical)
                Case eWindowAction.TileHorizontal : LayoutMdi(MdiLayout.TileHorizontal)
                Case eWindowAction.CloseAll
                    ' MdiChildren returns an array copy of the children, so closing forms inside
                    ' the loop does not disturb the enumeration. Only visible children are closed;
                    ' hidden ones stay open.
                    For Each F As Form In MdiChildren
                        If F.Visible Then F.Close()
                    Next

                Case eWindowAction.ArrangeIcons : LayoutMdi(MdiLayout.ArrangeIcons)
            End Select
        Catch ex As Exception
            ' Errors are reported through FeedBack and the method returns normally.
            FeedBack(ex)
        End Try
    End Sub

    Private Sub WindowEinstellen()
        ' All five window actions depend only on whether an MDI child is currently active. With no
        ' active child, all of them are disabled.
        Dim hasChild As Boolean = Me.ActiveMdiChild IsNot Nothing

        ActionWindowCascade.Enabled = hasChild
        ActionWindowTileVertical.Enabled = hasChild
        ActionWindowTileHorizontal.Enabled = hasChild
        ActionWindowCloseAll.Enabled = hasChild
        ActionWindowArrangeIcons.Enabled = hasChild
    End Sub

    Private Sub doActionEx(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ' Same pattern as doActionWindow: the stored value is cast to eExAction and handed to
        ' ExAktionen.
        ExAktionen(CType(sender.Daten, eExAction))
    End Sub

    ''' <summary>
    ''' Bootet den Prozessor
    ''' </summary>
    Public Function Boot_ADwinSystem() As String
        Dim strPathBTL As String = ""
        Dim strFileName As String

        ' For processor 9 the file depends on two more options. If the system combo box text is
        ' exactly "ADwin-Pro", adwins9.btl is used. Otherwise blnLoadStandard chooses between
        ' adwin9.btl (True) and adwins9.btl (False).
        If FCompilerOptions.intProcessor = 9 Then
            If FCompilerOptions.ComboBoxSystem.Text = "ADwin-Pro" Then
                strFileName = "adwins9.btl"
            Else
                If FCompilerOptions.blnLoadStandard Then
                    strFileName = "adwin9.btl"
                Else
                    strFileName = "adwins9.btl"
                End If
            End If
        Else
            ' Any other processor number is inserted into the name as text, for example
            ' intProcessor = 11 gives "adwin11.btl".
            strFileName = "adwin" & FCompilerOptions.intProcessor.ToString & ".btl"
        End If

        Dim Timeout As Integer
        If FCompilerOptions.intProcessor = 2 Then
            Timeout = 10000
        Else
            Timeout = 100000
        End If

        ' The file name is joined to the boot-file directory from the settings form; the file's
        ' existence is not checked here.
        strPathBTL = System.IO.Path.Combine(FSettings.UCdirBTL.Directory, strFileName)
        ' Processor 121 shows an information form for the duration of the boot and skips the
        ' communication test that the other branch performs.
        If FCompilerOptions.intProcessor = 121 Then
            Dim BootInfo As New FBootingHinweis
            BootInfo.Anzeigen(Me)
            Try
                clADwinTimer.ADwinDevice.Boot(strPathBTL)
            Finally
                BootInfo.Close()
            End Try
        Else
            ' For all other processors the device is booted and then asked to test communication
            ' right away.
            clADwinTimer.ADwinDevice.Boot(strPathBTL)
            Dim ADwinState As AlreVia.Driver.CommunicationState = clADwinTimer.ADwinDevice.TestCommunication()
            ' Any state other than the zero value is turned into an ADwinSystemException carrying
            ' the state's name, so the caller sees a failed test as an exception rather than a
            ' return value.
            If ADwinState <> 0 Then Throw New ADwinSystemException(ADwinState.ToString())
        End If
        ' On success the full path of the boot file that was used is returned, for example the
        ' settings directory combined with "adwin11.btl".
        Return strPathBTL
    End Function

End Class
End Namespace
