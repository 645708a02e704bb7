' Builds the form's command actions and runs the window, boot and cyclic-update commands.
' Actions_anlegen creates one ClassAction per command, giving it a caption, a second text, a
' shortcut, a Boolean flag, an image index, a handler and an enum value, and binds it to its menu
' items and toolbar buttons. When an action fires, a small handler casts the action's Daten back
' to its enum and passes it to a worker routine such as WindowAktionen or ExAktionen. Boot_Tico
' and ADwin_ist_fuer_Tico_initialisiert both talk to the device through the shared
' clADwinTimer.ADwin object. They also read the same FCompilerOptions settings to pick or check
' the driver process.
Imports System.Threading
Imports QWhale.Editor
Imports QWhale.Common
Imports System.IO
Imports QWhale.Syntax

Namespace ADbasic5
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Must run before any action's Enabled or Checked state is used elsewhere, since every Action
    ''' field is assigned only here. One ClassAction can drive several controls, so a menu item and
    ''' a toolbar button bound with ADD share one handler and one state.
    ''' </summary>
    Private Sub Actions_anlegen()
        ' Set before any action is built, so that the numeric image index each constructor gets
        ' can refer into ILActions.
        ClassAction.ImageList = ILActions


        ' The four bookmark actions and most editing actions below share doActionEditor; only
        ' their eEditorActions value tells that handler what to do.
        ActionToggleBookMark = New ClassAction("Toggle Bookmark", "Toggle Bookmark", "Ctrl+K K", True, 0, AddressOf doActionEditor, eEditorActions.BookmarkToggle)
        ActionToggleBookMark.ADD(ToolStripButtonSetResetBookmark)
        ActionPrevBookMark = New ClassAction("Previous Bookmark", "Previous Bookmark", "Ctrl+K P", True, 1, AddressOf doActionEditor, eEditorActions.BookmarkZurueckSpringen)
        ActionPrevBookMark.ADD(ToolStripButtonPrevBookmark)
        ActionNextBookMark = New ClassAction("Next Bookmark", "Next Bookmark", "Ctrl+K N", True, 2, AddressOf doActionEditor, eEditorActions.BookmarkVorSpringen)
        ActionNextBookMark.ADD(ToolStripButtonNextBookmark)
        ActionDeleteAllBookMarks = New ClassAction("Delete all Bookmarks", "Delete all Bookmarks", "", True, 3, AddressOf doActionEditor, eEditorActions.BookmarkAlleLoeschen)
        ActionDeleteAllBookMarks.ADD(ToolStripButtonDeleteAllBookmarks)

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

        ' These editor cut, copy and paste actions and the ActionCut, ActionCopy and ActionPaste
        ' set below have the same captions, shortcuts, image indices and eAction values. They are
        ' still separate objects bound to different menu items, so each set has its own Enabled
        ' state.
        ActionEditorCut = New ClassAction("&Cut", "Cut", "Ctrl+X", True, 10, AddressOf doActionCutCopyPaste, eAction.cut)
        ActionEditorCut.ADD(ToolStripMenuItemCut)
        ActionEditorCopy = New ClassAction("C&opy", "Copy", "Ctrl+C", True, 11, AddressOf doActionCutCopyPaste, eAction.copy)
        ActionEditorCopy.ADD(ToolStripMenuItemCopy)
        ActionEditorPaste = New ClassAction("&Paste", "Paste", "Ctrl+V", True, 12, AddressOf doActionCutCopyPaste, eAction.paste)
        ActionEditorPaste.ADD(ToolStripMenuItemPaste)

        ActionCut = New ClassAction("&Cut", "Cut", "Ctrl+X", True, 10, AddressOf doActionCutCopyPaste, eAction.cut)
        ActionCut.ADD(CutToolStripMenuItem)
        ActionCopy = New ClassAction("C&opy", "Copy", "Ctrl+C", True, 11, AddressOf doActionCutCopyPaste, eAction.copy)
        ActionCopy.ADD(CopyToolStripMenuItem)
        ActionPaste = New ClassAction("&Paste", "Paste", "Ctrl+V", True, 12, AddressOf doActionCutCopyPaste, eAction.paste)
        ActionPaste.ADD(PasteToolStripMenuItem)
        ActionSelectAll = New ClassAction("Select &All", "Select All", "Ctrl+A", True, -1, AddressOf doActionCutCopyPaste, eAction.selectAll)
        ActionSelectAll.ADD(SelectAllToolStripMenuItem)

        ' The find, find-next, replace and goto-line actions pass an empty second text, unlike
        ' most other actions.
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

        ' File commands go to doFileAktionen with an eFileAction value. Project commands further
        ' down go to doProjectAktionen, and some of them are also bound to toolbar buttons on the
        ' FProject form.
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

        ActionFileNewProject = New ClassAction("New Project", "New Project", "", True, 20, AddressOf doProjectAktionen, eProjectAction.New)
        ActionFileNewProject.ADD(NewProjectToolStripMenuItem)
        ' Binds to a button on FProject, so FProject's controls must exist when this routine runs.
        ActionFileNewProject.ADD(FProject.TSBNewP)
        ActionFileOpenProject = New ClassAction("Open Project...", "Open Project", "", True, 37, AddressOf doProjectAktionen, eProjectAction.Open)
        ActionFileOpenProject.ADD(OpenProjectToolStripMenuItem)
        ActionFileOpenProject.ADD(FProject.TSBOpenP)
        ActionFileCloseProject = New ClassAction("Close Project", "Close Project", "", True, -1, AddressOf doProjectAktionen, eProjectAction.Close)
        ActionFileCloseProject.ADD(CloseProjectToolStripMenuItem)

        ' Reuses image index 17, the same one as the file Save action.
        ActionFileSaveProject = New ClassAction("Save Project", "Save Project", "", True, 17, AddressOf doProjectAktionen, eProjectAction.Save)
        ActionFileSaveProject.ADD(SaveProjectToolStripMenuItem)
        ActionFileSaveProject.ADD(FProject.TSBSaveP)
        ActionFileSaveProjectAs = New ClassAction("Save Project As...", "Save Project As...", "", True, -1, AddressOf doProjectAktionen, eProjectAction.SaveAs)
        ActionFileSaveProjectAs.ADD(SaveProjectAsToolStripMenuItem)

        ActionFileSaveAllFilesOfProject = New ClassAction("Save All Files of Project", "Save All Files of Project", "", True, 18, AddressOf doProjectAktionen, eProjectAction.SaveAllFilesOfProject)
        ActionFileSaveAllFilesOfProject.ADD(SaveAllFilesOfProjectToolStripMenuItem)
        ActionFileSaveAllFilesOfProject.ADD(FProject.TSBSaveAll)

        ' The menu entry and the toolbar button print through different eFileAction values. Print
        ' goes with the menu item, and PrintSofort goes with the toolbar button.
        ActionFilePrint = New ClassAction("&Print...", "Print", "Ctrl+P", True, 21, AddressOf doFileAktionen, eFileAction.Print)
        ActionFilePrint.ADD(PrintToolStripMenuItem)
        ActionPrint = New ClassAction("&Print...", "Print", "Ctrl+P", True, 21, AddressOf doFileAktionen, eFileAction.PrintSofort)
        ActionPrint.ADD(PrintToolStripButton)

        ActionFilePrintPreview = New ClassAction("Print P&review...", "Print Preview", "", True, 22, AddressOf doFileAktionen, eFileAction.PrintPreview)
        ActionFilePrintPreview.ADD(PrintPreviewToolStripMenuItem)
        ActionFilePrintPreview.ADD(PrintPreviewToolStripButton)

        ActionFilePrinterSetup = New ClassAction("Printer &Setup...", "Printer Setup", "", True, -1, AddressOf doFileAktionen, eFileAction.PrinterSetup)
        ActionFilePrinterSetup.ADD(PrintSetupToolStripMenuItem)

        ' Exit carries Nothing as its data, so doExitAktion cannot rely on Daten.
        ActionFileExit = New ClassAction("&Exit", "Exit", "", True, -1, AddressOf doExitAktion, Nothing)
        ActionFileExit.ADD(ExitToolStripMenuItem)

        ' Compile, bin and lib builds, start, stop and the TiCo reset all go through
        ' doBuildAktionen with an eBuildAction value.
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

        ActionOptionsCompiler = New ClassAction("&Compiler...", "Compiler", "", False, -1, AddressOf doActionOptions, eOptionsAction.Compiler)
        ActionOptionsCompiler.ADD(CompileroptionsToolStripMenuItem)
        ActionOptionsProcess = New ClassAction("&Process...", "Process", "", True, -1, AddressOf doActionOptions, eOptionsAction.Process)
        ActionOptionsProcess.ADD(ProcessoptionsToolStripMenuItem)
        ActionOptionsSettings = New ClassAction("&Settings...", "Settings", "", True, 25, AddressOf doActionOptions, eOptionsAction.Settings)
        ActionOptionsSettings.ADD(SettingsToolStripMenuItem)
        ActionOptionsProjectSettings = New ClassAction("Project Settings...", "Project Settings...", "", True, 47, AddressOf doProjectAktionen, eProjectAction.Settings)
        ActionOptionsProjectSettings.ADD(FProject.TSBPSettings)
        ActionOptionsProjectSettings.ADD(ProjectSettingsToolStripMenuItem)

        ActionToolsBootloader = New ClassAction("&Bootloader...", "Bootloader", "", True, -1, AddressOf doActionTools, eToolsAction.Bootloader)
        ActionToolsBootloader.ADD(BootloaderToolStripMenuItem)
        ActionToolsLoadBinFile = New ClassAction("&Load Bin File...", "Load Bin File", "", True, -1, AddressOf doActionTools, eToolsAction.LoadBinFile)
        ActionToolsLoadBinFile.ADD(LoadBinFileToolStripMenuItem)

        ' Boot and the cyclic-update toggle are the two eExAction commands, handled by ExAktionen
        ' below.
        ActionBoot = New ClassAction("Initialize ADwin/TiCo", "Initialize ADwin/TiCo", "Ctrl+F5", True, 43, AddressOf doActionEx, eExAction.Boot)
        ActionBoot.ADD(ToolStripButtonBoot)
        ActionBoot.ADD(BootToolStripMenuItem)

        ActionTiCoReset = New ClassAction("Reset TiCo", "Reset TiCo", "Ctrl+Shift+F5", True, 45, AddressOf doBuildAktionen, eBuildAction.Reset)
        ActionTiCoReset.ADD(ToolStripResetButton)
        ActionTiCoReset.ADD(ResetTiCoToolStripMenuItem)

        ActionEnableTimer = New ClassAction("Enable cyclic update", "Enable cyclic update", "", True, -1, AddressOf doActionEx, eExAction.EnableTimer)
        ActionEnableTimer.ADD(ToolStripButtonTimer)

        ' The five window actions are enabled and disabled together by WindowEinstellen.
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

    End Sub

    ''' <summary>
    ''' Daten must hold an eWindowAction, the value given when the window actions were created.
    ''' </summary>
    Private Sub doActionWindow(ByVal sender As ClassAction, ByVal e As EventArgs)
        WindowAktionen(CType(sender.Daten, eWindowAction))
    End Sub

    Enum eWindowAction
        Cascade
        TileVertical
        TileHorizontal
        CloseAll
        ArrangeIcons
    End Enum

    ''' <summary>
    ''' Any exception from arranging or closing child windows is caught and passed to FeedBack
    ''' instead of reaching the caller.
    ''' </summary>
    Sub WindowAktionen(ByVal Aktion As eWindowAction)
        Dim frm As Form
        Try
            Select Case Aktion
                Case eWindowAction.Cascade
                    Me.LayoutMdi(MdiLayout.Cascade)
                Case eWindowAction.TileVertical
                    Me.LayoutMdi(MdiLayout.TileVertical)
                Case eWindowAction.TileHorizontal
                    Me.LayoutMdi(MdiLayout.TileHorizontal)
                Case eWindowAction.CloseAll
                    ' MdiChildren returns an array, so closing forms inside the loop does not
                    ' disturb the loop. Children that are not visible are skipped and stay open.
                    For Each frm In MdiChildren
                        If frm.Visible Then
                            frm.Close()
                        End If
                    Next
                Case eWindowAction.ArrangeIcons
                    Me.LayoutMdi(MdiLayout.ArrangeIcons)
            End Select
        Catch ex As Exception
            FeedBack(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enables the five window actions only when an MDI child is active. With no child open, all
    ''' five are disabled.
    ''' </summary>
    Private Sub WindowEinstellen()
        Dim ist_ein_Fenster_offen As Boolean = Me.ActiveMdiChild IsNot Nothing
        ActionWindowCascade.Enabled = ist_ein_Fenster_offen
        ActionWindowTileVertical.Enabled = ist_ein_Fenster_offen
        ActionWindowTileHorizontal.Enabled = ist_ein_Fenster_offen
        ActionWindowCloseAll.Enabled = ist_ein_Fenster_offen
        ActionWindowArrangeIcons.Enabled = ist_ein_Fenster_offen
    End Sub

    ''' <summary>
    ''' Daten must hold an eExAction; the Boot and EnableTimer actions supply one.
    ''' </summary>
    Private Sub doActionEx(ByVal sender As ClassAction, ByVal e As EventArgs)
        ExAktionen(CType(sender.Daten, eExAction))
    End Sub

    ''' <summary>
    ''' Returns False when the configured processor or system selects no driver file, when the
    ''' hardware does not match the configured system, or when the user refuses to replace a wrong
    ''' driver. Otherwise it ends by reading the TiCo info and returns True.
    ''' </summary>
    Function Boot_Tico() As Boolean
        ' Exceptions are turned off for the version test, so an unreachable device gives a result
        ' code instead of an exception. The Finally block turns them back on even if Test_Version
        ' still throws.
        clADwinTimer.ADwin.RaiseException = False
        Dim version As Integer
        Try
            version = clADwinTimer.ADwin.Test_Version
        Finally
            clADwinTimer.ADwin.RaiseException = True
        End Try

        ' A nonzero version result, or a desktop simulation target, triggers a boot. For example,
        ' intProcessor 11 gives "adwin11.btl", which is combined with the BTL directory from
        ' FSettings.
        If version <> 0 OrElse clADwinTimer.ADwin.isADsimDeskBTL Then
            Dim btl_name As String
            btl_name = "adwin" & FCompilerOptions.intProcessor.ToString & ".btl"
            clADwinTimer.ADwin.Boot(Path.Combine(FSettings.UCdirBTL.Directory, btl_name), 0)
        End If

        Dim process_path As String
        process_path = ""
        ' Processor 11 uses the .TBC driver files and processor 12 uses the .TCC files. A GoldII
        ' setting picks the G file and a ProII setting picks the P file, after checking that the
        ' detected system type does not contradict it.
        If FCompilerOptions.intProcessor = 11 Then
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                If clADwinTimer.ADwin.getT11System = ClassADwin.eT11_T12System.Pro Then
                    ' The configured system is GoldII but the hardware reports Pro, so the routine
                    ' stops before loading any driver.
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Gold2_System, "")
                    Return False
                End If
                process_path = "\TicoBasicDrvG.TBC"
            ElseIf FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
                ' The path is assigned before the hardware check, but a Gold result returns False
                ' anyway, so the path is never used in that case.
                process_path = "\TicoBasicDrvP.TBC"
                If clADwinTimer.ADwin.getT11System = ClassADwin.eT11_T12System.Gold Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Pro2_System, "")
                    Return False
                End If
            End If
        End If
        ' Worked example: intProcessor 12, ProII configured and getT12System reporting Gold. That
        ' gives the Kein_ADwin_Pro2_System message and a False result. If it reports Pro instead,
        ' process_path becomes "\TicoBasicDrvP.TCC".
        If FCompilerOptions.intProcessor = 12 Then
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                If clADwinTimer.ADwin.getT12System = ClassADwin.eT11_T12System.Pro Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Gold2_System, "")
                    Return False
                End If
                process_path = "\TicoBasicDrvG.TCC"
            ElseIf FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
                process_path = "\TicoBasicDrvP.TCC"
                If clADwinTimer.ADwin.getT12System = ClassADwin.eT11_T12System.Gold Then
                    Fehlermeldung(eFehlermeldung.Kein_ADwin_Pro2_System, "")
                    Return False
                End If
            End If
        End If
        ' An empty path means the processor setting was neither 11 nor 12, or the system setting
        ' was neither GoldII nor ProII. This returns False without showing a message.
        If process_path = "" Then
            Return False
        End If

        If clADwinTimer.ADwin.Process_Status(13) <> 1 Then 'process is not running
            ' process_path starts with a backslash because it is joined to StartupPath with &
            ' rather than Path.Combine.
            If FileExists(System.Windows.Forms.Application.StartupPath & process_path) Then
                ' The process is started only when Load_Process reports 1. Any other result leaves
                ' it unloaded without a message here.
                If clADwinTimer.ADwin.Load_Process(System.Windows.Forms.Application.StartupPath & process_path) = 1 Then
                    clADwinTimer.ADwin.Start_Process(13)
                End If
            Else
                MessageBox.Show("File not found!" & _
                          vbCrLf & System.Windows.Forms.Application.StartupPath & process_path, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Else
            ' When the process is already running, its driver type is compared with the one the
            ' configured system needs. GoldII needs Gold, and every other setting is treated as
            ' Pro.
            Dim ticotrieber As New ClassTiCo(clADwinTimer.ADwin)
            Dim ziel As ClassTiCo.eTreibertyp
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                ziel = ClassTiCo.eTreibertyp.Gold
            Else
                ziel = ClassTiCo.eTreibertyp.Pro
            End If
            If Not ticotrieber.istRichtigerProzess(ziel) Then
                ' Replacing a running driver needs the user's OK. Any other answer returns False
                ' and leaves the running process as it is.
                If FrageDialog(eFrage.RichtigenTrieberLaden, "") <> Windows.Forms.DialogResult.OK Then Return False
                clADwinTimer.ADwin.Stop_Process(13)
                ' Gives the device 100 ms to stop. The status is then read again, and the new
                ' driver is loaded only if the process no longer reports running.
                Thread.Sleep(100)
                If clADwinTimer.ADwin.Process_Status(13) <> 1 AndAlso FileExists(System.Windows.Forms.Application.StartupPath & process_path) Then
                    If clADwinTimer.ADwin.Load_Process(System.Windows.Forms.Application.StartupPath & process_path) = 1 Then
                        clADwinTimer.ADwin.Start_Process(13)
                    End If
                End If

            End If
        End If

        ' Reached on every path that did not return early, including the branch that only showed
        ' the file-not-found message.
        Lese_TiCo_Info()
        Return True
    End Function

    ''' <summary>
    ''' Checks without changing anything on the device. It returns False with the
    ''' Nicht_Initialisert_fuer_TiCo message when the version test fails or the process is not
    ''' running. When the process runs but its type or driver is wrong, it returns False with the
    ''' Falscher_TiCoTreiber message instead, so only one message is shown.
    ''' </summary>
    Function ADwin_ist_fuer_Tico_initialisiert() As Boolean
        Dim ret As Boolean = True
        Dim falsch As Boolean = False
        clADwinTimer.ADwin.RaiseException = False
        Dim version As Integer
        Try
            ' Unlike Boot_Tico, any nonzero version result counts as not initialized here; there
            ' is no desktop-simulation exception.
            version = clADwinTimer.ADwin.Test_Version
        Finally
            clADwinTimer.ADwin.RaiseException = True
        End Try

        If version <> 0 Then
            ret = False
        Else
            If clADwinTimer.ADwin.Process_Status(13) <> 1 Then ' process is not running
                ret = False
            Else
                Dim ticotrieber As New ClassTiCo(clADwinTimer.ADwin)
                ' The hardware type is checked first, and the driver type only if that check
                ' passed. An ADwinSystem that is neither GoldII nor ProII leaves falsch False, and
                ' the check then passes.
                If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                    If FCompilerOptions.intProcessor = 11 Then
                        If clADwinTimer.ADwin.getT11System = ClassADwin.eT11_T12System.Pro Then
                            falsch = True
                        End If
                    End If
                    If FCompilerOptions.intProcessor = 12 Then
                        If clADwinTimer.ADwin.getT12System = ClassADwin.eT11_T12System.Pro Then
                            falsch = True
                        End If
                    End If
                    If Not falsch Then
                        If Not ticotrieber.istRichtigerProzess(ClassTiCo.eTreibertyp.Gold) Then
                            falsch = True
                        End If
                    End If

                ElseIf FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
                    If FCompilerOptions.intProcessor = 11 Then
                        If clADwinTimer.ADwin.getT11System = ClassADwin.eT11_T12System.Gold Then
                            falsch = True
                        End If
                    End If
                    If FCompilerOptions.intProcessor = 12 Then
                        If clADwinTimer.ADwin.getT12System = ClassADwin.eT11_T12System.Gold Then
                            falsch = True
                        End If
                    End If
                    If Not falsch Then
                        If Not ticotrieber.istRichtigerProzess(ClassTiCo.eTreibertyp.Pro) Then
                            falsch = True
                        End If
                    End If
                End If
                If falsch Then
                    Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
                    Return False
                End If
            End If
        End If

        If Not ret Then
            Fehlermeldung(eFehlermeldung.Nicht_Initialisert_fuer_TiCo, "")
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Builds a fresh ClassTiCo on the shared ADwin object on each call. The module number must be
    ''' set from the compiler options before Tico_Info fills clADwinTimer.ADwinDaten.
    ''' </summary>
    Sub Lese_TiCo_Info()
        Dim ticotrieber As New ClassTiCo(clADwinTimer.ADwin)
        ticotrieber.ModulNr = FCompilerOptions.intModulAddress
        ticotrieber.Tico_Info(clADwinTimer.ADwinDaten)
    End Sub

    Enum eExAction
        Boot
        EnableTimer
    End Enum

    ''' <summary>
    ''' Boot and EnableTimer both keep clADwinTimer.Timer_ist_an equal to the Checked state of
    ''' ActionEnableTimer.
    ''' </summary>
    Sub ExAktionen(ByVal Aktion As eExAction)

        Select Case Aktion
            Case eExAction.Boot
                Try
                    ' Cyclic updates are switched off before booting, so the timer does not use
                    ' the device while the driver is being loaded.
                    clADwinTimer.Timer_ist_an = False
                    ActionEnableTimer.Checked = False
                    ToolStripStatusLabel.Text = "ADwin is initializing"
                    ' Forces the status text to repaint now, because the boot that follows runs on
                    ' the UI thread and would otherwise delay the redraw.
                    StatusStrip.Refresh()
                    If Boot_Tico() Then
                        ToolStripStatusLabel.Text = "ADwin is initialized"
                        ' Updates resume only after a successful boot. A False result or an
                        ' exception leaves them off.
                        clADwinTimer.Timer_ist_an = True
                        ActionEnableTimer.Checked = True
                    Else
                        ToolStripStatusLabel.Text = "ADwin is not initialized"
                    End If
                Catch ex As Exception
                    ToolStripStatusLabel.Text = "ADwin is not booted"
                    Fehlermeldung(ex)
                End Try

            Case eExAction.EnableTimer
                ' Only switching on is checked. If the device is not initialized for TiCo, the
                ' routine exits with the action still unchecked and the timer off. Switching off
                ' skips the check and the info read.
                If Not ActionEnableTimer.Checked Then
                    If Not ADwin_ist_fuer_Tico_initialisiert() Then
                        Exit Sub
                    End If
                    Lese_TiCo_Info()
                End If
                ' Toggles the checkbox, copies the new state into the timer flag, and refreshes
                ' the header status to match.
                ActionEnableTimer.Checked = Not ActionEnableTimer.Checked
                clADwinTimer.Timer_ist_an = ActionEnableTimer.Checked
                Update_HeadStatus()


        End Select
    End Sub


End Class
End Namespace
