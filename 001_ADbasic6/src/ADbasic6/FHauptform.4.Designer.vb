Namespace ADbasic6
Partial Class FHauptform
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStrip = New ADbasic6.MenuStripEx()
        Me.FileMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.BuildMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WindowsMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RTFExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.NewProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveProjectAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAllFilesOfProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PrintSetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.RecentFilesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecentProjectsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UndoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RedoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.CutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SelectAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.FindToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindNextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindNextToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindNextSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FindPreviousSelectedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReplaceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GotoLineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.JumpToDeclarationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZurueckSpringenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VorSpringenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemStandardToolbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemEditorToolbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemADtoolsToolbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MIADsimToolbar = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItemStatusBar = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.RestoreDefaultLayoutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakeBinFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MakeLibFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemMakeAllTrenner = New System.Windows.Forms.ToolStripSeparator()
        Me.MakeAllBinFilesOfProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.BootToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StoppToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparatorResetTico = New System.Windows.Forms.ToolStripSeparator()
        Me.ResetTiCoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DebugModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnableTimingAnalyserToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StackTestToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StackTestAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemTrennerDebug = New System.Windows.Forms.ToolStripSeparator()
        Me.CreateCallTreeInfofileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowCallTreeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnableTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisableTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ScanToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CompileroptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProcessoptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProjectSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BootloaderToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearProcessToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LoadBinFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMCreateCFiles = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSMADsim = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeginnAddADsimProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportADsimLibraraAsTemplateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UpdateProjectFromADsimLibraryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeperatorAdtools = New System.Windows.Forms.ToolStripSeparator()
        Me.CascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileVerticalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TileHorizontalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArrangeIconsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CloseAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FensterlisteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.IndexToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SearchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator()
        Me.InstructionAlphabetToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InstructionByTopicToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ModulListToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.FehlerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HotkeysToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItemPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.CommentBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UncommentBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegionBlockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.IndentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OutdentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.MarkControlblockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UnmarkControlblockToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.DeclarationInfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CodesnippetsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertEditDescrittionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddToProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.PrintPreviewToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonCompile = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonBoot = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonStart = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonStop = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripResetButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonTimer = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripLabelProcessDelay = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripTextBoxProcessDelay = New ADbasic6.ToolSTripTextBoxEx()
        Me.ToolStripLabelFrequenz = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.TBParameter = New System.Windows.Forms.ToolStripTextBox()
        Me.ToolStripButtonSetResetBookmark = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonPrevBookmark = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonNextBookmark = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonDeleteAllBookmarks = New System.Windows.Forms.ToolStripButton()
        Me.TSBBMs = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonComment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonUncomment = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRegion = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton4 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonDeclarationInfo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonCodeSnippets = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonUndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBToggleOutlining = New System.Windows.Forms.ToolStripButton()
        Me.TSBJumpToDeclaration = New System.Windows.Forms.ToolStripButton()
        Me.TSBZurueckSpringen = New System.Windows.Forms.ToolStripButton()
        Me.TSBVorSpringen = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.ToolStripMenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.STDebug = New System.Windows.Forms.ToolStripStatusLabel()
        Me.STTiming = New System.Windows.Forms.ToolStripStatusLabel()
        Me.STStackTest = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelDeviceNo = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelSystem = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelProzessor = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslLabelNetwork = New System.Windows.Forms.ToolStripStatusLabel()
        Me.tslNetwork = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelBusy = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelPMText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelPM = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSL_EM = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelEM = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSL_DM = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelDM = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelDXText = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabelDX = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSLPos = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStandard = New ADbasic6.ToolStripEx()
        Me.ToolStripEditor = New ADbasic6.ToolStripEx()
        Me.ToolStripADTools = New ADbasic6.ToolStripEx()
        Me.ToolStripDateien = New ADbasic6.ToolStripEx()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ContextMenuEditor = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ILActions = New System.Windows.Forms.ImageList(Me.components)
        Me.ILReiter = New System.Windows.Forms.ImageList(Me.components)
        Me.ILADtools = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.Testtimer = New System.Windows.Forms.Timer(Me.components)
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.classUcDockManager = New ADbasic6.ClassUcDockManager()
        Me.Splitter = New System.Windows.Forms.Splitter()
        Me.UcAusgaben = New ADbasic6.UCAusgaben()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.MenuStrip.SuspendLayout()
        Me.ToolStripStandard.SuspendLayout()
        Me.ToolStripEditor.SuspendLayout()
        Me.ToolStripADTools.SuspendLayout()
        Me.ToolStripDateien.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.ContextMenuEditor.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileMenu, Me.EditMenu, Me.ViewMenu, Me.BuildMenu, Me.DebugToolStripMenuItem, Me.ToolsMenu, Me.ToolsToolStripMenuItem, Me.WindowsMenu, Me.HelpMenu})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.MdiWindowListItem = Me.WindowsMenu
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Size = New System.Drawing.Size(1024, 24)
        Me.MenuStrip.TabIndex = 0
        Me.MenuStrip.Text = "MenuStrip"
        '
        'FileMenu
        '
        Me.FileMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripMenuItem, Me.OpenToolStripMenuItem, Me.CloseToolStripMenuItem, Me.ToolStripSeparator3, Me.SaveToolStripMenuItem, Me.SaveAsToolStripMenuItem, Me.RTFExportToolStripMenuItem, Me.AddToToolStripMenuItem, Me.ToolStripMenuItem1, Me.NewProjectToolStripMenuItem, Me.OpenProjectToolStripMenuItem, Me.CloseProjectToolStripMenuItem, Me.SaveProjectToolStripMenuItem, Me.SaveProjectAsToolStripMenuItem, Me.SaveAllFilesOfProjectToolStripMenuItem, Me.ToolStripMenuItem2, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.PrintSetupToolStripMenuItem, Me.ToolStripSeparator4, Me.RecentFilesToolStripMenuItem, Me.RecentProjectsToolStripMenuItem, Me.ToolStripSeparator5, Me.ExitToolStripMenuItem})
        Me.FileMenu.Name = "FileMenu"
        Me.FileMenu.Text = "&File"
        Me.FileMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        '
        'NewToolStripMenuItem
        '
        Me.NewToolStripMenuItem.Image = My.Resources.NewDocument
        Me.NewToolStripMenuItem.Name = "NewToolStripMenuItem"
        Me.NewToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.N), System.Windows.Forms.Keys)
        Me.NewToolStripMenuItem.Text = "&New"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Text = "&Open..."
        '
        'CloseToolStripMenuItem
        '
        Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
        Me.CloseToolStripMenuItem.Text = "&Close"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        '
        'SaveToolStripMenuItem
        '
        Me.SaveToolStripMenuItem.Name = "SaveToolStripMenuItem"
        Me.SaveToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveToolStripMenuItem.Text = "&Save"
        '
        'SaveAsToolStripMenuItem
        '
        Me.SaveAsToolStripMenuItem.Name = "SaveAsToolStripMenuItem"
        Me.SaveAsToolStripMenuItem.Text = "Save &As..."
        '
        'RTFExportToolStripMenuItem
        '
        Me.RTFExportToolStripMenuItem.Name = "RTFExportToolStripMenuItem"
        Me.RTFExportToolStripMenuItem.Text = "RTF Export..."
        '
        'AddToToolStripMenuItem
        '
        Me.AddToToolStripMenuItem.Image = My.Resources.AddToProject
        Me.AddToToolStripMenuItem.Name = "AddToToolStripMenuItem"
        Me.AddToToolStripMenuItem.Text = "Add to Project"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        '
        'NewProjectToolStripMenuItem
        '
        Me.NewProjectToolStripMenuItem.Image = My.Resources.NewProject
        Me.NewProjectToolStripMenuItem.Name = "NewProjectToolStripMenuItem"
        Me.NewProjectToolStripMenuItem.Text = "New Project"
        '
        'OpenProjectToolStripMenuItem
        '
        Me.OpenProjectToolStripMenuItem.Name = "OpenProjectToolStripMenuItem"
        Me.OpenProjectToolStripMenuItem.Text = "Open Project..."
        '
        'CloseProjectToolStripMenuItem
        '
        Me.CloseProjectToolStripMenuItem.Name = "CloseProjectToolStripMenuItem"
        Me.CloseProjectToolStripMenuItem.Text = "Close Project"
        '
        'SaveProjectToolStripMenuItem
        '
        Me.SaveProjectToolStripMenuItem.Name = "SaveProjectToolStripMenuItem"
        Me.SaveProjectToolStripMenuItem.Text = "Save Project"
        '
        'SaveProjectAsToolStripMenuItem
        '
        Me.SaveProjectAsToolStripMenuItem.Name = "SaveProjectAsToolStripMenuItem"
        Me.SaveProjectAsToolStripMenuItem.Text = "Save Project As..."
        '
        'SaveAllFilesOfProjectToolStripMenuItem
        '
        Me.SaveAllFilesOfProjectToolStripMenuItem.Image = My.Resources.SaveAllHS
        Me.SaveAllFilesOfProjectToolStripMenuItem.Name = "SaveAllFilesOfProjectToolStripMenuItem"
        Me.SaveAllFilesOfProjectToolStripMenuItem.Text = "Save All Files of Project"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Text = "&Print..."
        '
        'PrintPreviewToolStripMenuItem
        '
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        Me.PrintPreviewToolStripMenuItem.Text = "Print P&review..."
        '
        'PrintSetupToolStripMenuItem
        '
        Me.PrintSetupToolStripMenuItem.Name = "PrintSetupToolStripMenuItem"
        Me.PrintSetupToolStripMenuItem.Text = "Printer &Setup..."
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        '
        'RecentFilesToolStripMenuItem
        '
        Me.RecentFilesToolStripMenuItem.Name = "RecentFilesToolStripMenuItem"
        Me.RecentFilesToolStripMenuItem.Text = "Recent &Files"
        '
        'RecentProjectsToolStripMenuItem
        '
        Me.RecentProjectsToolStripMenuItem.Name = "RecentProjectsToolStripMenuItem"
        Me.RecentProjectsToolStripMenuItem.Text = "Recent Pro&jects"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'EditMenu
        '
        Me.EditMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UndoToolStripMenuItem, Me.RedoToolStripMenuItem, Me.ToolStripSeparator6, Me.CutToolStripMenuItem, Me.CopyToolStripMenuItem, Me.PasteToolStripMenuItem, Me.ToolStripSeparator7, Me.SelectAllToolStripMenuItem, Me.ToolStripMenuItem3, Me.FindToolStripMenuItem, Me.FindNextToolStripMenuItem, Me.FindNextToolStripMenuItem1, Me.FindNextSelectedToolStripMenuItem, Me.FindPreviousSelectedToolStripMenuItem, Me.ReplaceToolStripMenuItem, Me.GotoLineToolStripMenuItem, Me.ToolStripMenuItem4, Me.JumpToDeclarationToolStripMenuItem, Me.ZurueckSpringenToolStripMenuItem, Me.VorSpringenToolStripMenuItem})
        Me.EditMenu.Name = "EditMenu"
        Me.EditMenu.Text = "&Edit"
        '
        'UndoToolStripMenuItem
        '
        Me.UndoToolStripMenuItem.Image = My.Resources.Edit_Undo
        Me.UndoToolStripMenuItem.Name = "UndoToolStripMenuItem"
        Me.UndoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.UndoToolStripMenuItem.Text = "&Undo"
        '
        'RedoToolStripMenuItem
        '
        Me.RedoToolStripMenuItem.Image = My.Resources.Edit_Redo
        Me.RedoToolStripMenuItem.Name = "RedoToolStripMenuItem"
        Me.RedoToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Z), System.Windows.Forms.Keys)
        Me.RedoToolStripMenuItem.Text = "&Redo"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        '
        'CutToolStripMenuItem
        '
        Me.CutToolStripMenuItem.Image = My.Resources.Cut
        Me.CutToolStripMenuItem.Name = "CutToolStripMenuItem"
        Me.CutToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.CutToolStripMenuItem.Text = "Cu&t"
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.Image = My.Resources.Copy
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.CopyToolStripMenuItem.Text = "&Copy"
        '
        'PasteToolStripMenuItem
        '
        Me.PasteToolStripMenuItem.Image = My.Resources.Paste
        Me.PasteToolStripMenuItem.Name = "PasteToolStripMenuItem"
        Me.PasteToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.PasteToolStripMenuItem.Text = "&Paste"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        '
        'SelectAllToolStripMenuItem
        '
        Me.SelectAllToolStripMenuItem.Name = "SelectAllToolStripMenuItem"
        Me.SelectAllToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A), System.Windows.Forms.Keys)
        Me.SelectAllToolStripMenuItem.Text = "Select &All"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        '
        'FindToolStripMenuItem
        '
        Me.FindToolStripMenuItem.Image = My.Resources.Find
        Me.FindToolStripMenuItem.Name = "FindToolStripMenuItem"
        Me.FindToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.FindToolStripMenuItem.Text = "&Find..."
        '
        'FindNextToolStripMenuItem
        '
        Me.FindNextToolStripMenuItem.Name = "FindNextToolStripMenuItem"
        Me.FindNextToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F3
        Me.FindNextToolStripMenuItem.Text = "Find &Next"
        '
        'FindNextToolStripMenuItem1
        '
        Me.FindNextToolStripMenuItem1.Name = "FindNextToolStripMenuItem1"
        Me.FindNextToolStripMenuItem1.ShortcutKeys = CType((System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
        Me.FindNextToolStripMenuItem1.Text = "Find &Previous"
        '
        'FindNextSelectedToolStripMenuItem
        '
        Me.FindNextSelectedToolStripMenuItem.Name = "FindNextSelectedToolStripMenuItem"
        Me.FindNextSelectedToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
        Me.FindNextSelectedToolStripMenuItem.Text = "Find Next Selected"
        '
        'FindPreviousSelectedToolStripMenuItem
        '
        Me.FindPreviousSelectedToolStripMenuItem.Name = "FindPreviousSelectedToolStripMenuItem"
        Me.FindPreviousSelectedToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.F3), System.Windows.Forms.Keys)
        Me.FindPreviousSelectedToolStripMenuItem.Text = "Find Previous Selected"
        '
        'ReplaceToolStripMenuItem
        '
        Me.ReplaceToolStripMenuItem.Name = "ReplaceToolStripMenuItem"
        Me.ReplaceToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.H), System.Windows.Forms.Keys)
        Me.ReplaceToolStripMenuItem.Text = "Replace..."
        '
        'GotoLineToolStripMenuItem
        '
        Me.GotoLineToolStripMenuItem.Name = "GotoLineToolStripMenuItem"
        Me.GotoLineToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.G), System.Windows.Forms.Keys)
        Me.GotoLineToolStripMenuItem.Text = "Goto Line.."
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        '
        'JumpToDeclarationToolStripMenuItem
        '
        Me.JumpToDeclarationToolStripMenuItem.Name = "JumpToDeclarationToolStripMenuItem"
        Me.JumpToDeclarationToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F2), System.Windows.Forms.Keys)
        Me.JumpToDeclarationToolStripMenuItem.Text = "Jump to Declaration"
        '
        'ZurueckSpringenToolStripMenuItem
        '
        Me.ZurueckSpringenToolStripMenuItem.Image = My.Resources.GoToPrevious
        Me.ZurueckSpringenToolStripMenuItem.Name = "ZurueckSpringenToolStripMenuItem"
        Me.ZurueckSpringenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.OemMinus), System.Windows.Forms.Keys)
        Me.ZurueckSpringenToolStripMenuItem.Text = "Jump backward"
        '
        'VorSpringenToolStripMenuItem
        '
        Me.VorSpringenToolStripMenuItem.Image = My.Resources.GoToNext
        Me.VorSpringenToolStripMenuItem.Name = "VorSpringenToolStripMenuItem"
        Me.VorSpringenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.OemMinus), System.Windows.Forms.Keys)
        Me.VorSpringenToolStripMenuItem.Text = "Jump forward"
        '
        'ViewMenu
        '
        Me.ViewMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItemStandardToolbar, Me.MenuItemEditorToolbar, Me.MenuItemADtoolsToolbar, Me.MIADsimToolbar, Me.MenuItemStatusBar, Me.ToolStripSeparator25, Me.RestoreDefaultLayoutToolStripMenuItem})
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.Text = "&View"
        '
        'MenuItemStandardToolbar
        '
        Me.MenuItemStandardToolbar.Name = "MenuItemStandardToolbar"
        Me.MenuItemStandardToolbar.Text = "&Standard Toolbar"
        Me.MenuItemStandardToolbar.Checked = True
        Me.MenuItemStandardToolbar.CheckOnClick = True
        Me.MenuItemStandardToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'MenuItemEditorToolbar
        '
        Me.MenuItemEditorToolbar.Name = "MenuItemEditorToolbar"
        Me.MenuItemEditorToolbar.Text = "&Editor Toolbar"
        Me.MenuItemEditorToolbar.Checked = True
        Me.MenuItemEditorToolbar.CheckOnClick = True
        Me.MenuItemEditorToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'MenuItemADtoolsToolbar
        '
        Me.MenuItemADtoolsToolbar.Name = "MenuItemADtoolsToolbar"
        Me.MenuItemADtoolsToolbar.Text = "&ADtools Toolbar"
        Me.MenuItemADtoolsToolbar.Checked = True
        Me.MenuItemADtoolsToolbar.CheckOnClick = True
        Me.MenuItemADtoolsToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'MIADsimToolbar
        '
        Me.MIADsimToolbar.Name = "MIADsimToolbar"
        Me.MIADsimToolbar.Text = "A&Dsim Toolbar"
        Me.MIADsimToolbar.Checked = True
        Me.MIADsimToolbar.CheckOnClick = True
        Me.MIADsimToolbar.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'MenuItemStatusBar
        '
        Me.MenuItemStatusBar.Name = "MenuItemStatusBar"
        Me.MenuItemStatusBar.Text = "Status &Bar"
        Me.MenuItemStatusBar.Checked = True
        Me.MenuItemStatusBar.CheckOnClick = True
        Me.MenuItemStatusBar.CheckState = System.Windows.Forms.CheckState.Checked
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        '
        'RestoreDefaultLayoutToolStripMenuItem
        '
        Me.RestoreDefaultLayoutToolStripMenuItem.Name = "RestoreDefaultLayoutToolStripMenuItem"
        Me.RestoreDefaultLayoutToolStripMenuItem.Text = "Restore Default Layout"
        '
        'BuildMenu
        '
        Me.BuildMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CompileToolStripMenuItem, Me.MakeBinFileToolStripMenuItem, Me.MakeLibFileToolStripMenuItem, Me.ToolStripMenuItemMakeAllTrenner, Me.MakeAllBinFilesOfProjectToolStripMenuItem, Me.ToolStripMenuItem5, Me.BootToolStripMenuItem, Me.StartToolStripMenuItem, Me.StoppToolStripMenuItem, Me.ToolStripSeparatorResetTico, Me.ResetTiCoToolStripMenuItem})
        Me.BuildMenu.Name = "BuildMenu"
        Me.BuildMenu.Text = "&Build"
        '
        'CompileToolStripMenuItem
        '
        Me.CompileToolStripMenuItem.Name = "CompileToolStripMenuItem"
        Me.CompileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F8
        Me.CompileToolStripMenuItem.Text = "Compile"
        '
        'MakeBinFileToolStripMenuItem
        '
        Me.MakeBinFileToolStripMenuItem.Name = "MakeBinFileToolStripMenuItem"
        Me.MakeBinFileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F7
        Me.MakeBinFileToolStripMenuItem.Text = "Make Bin File"
        '
        'MakeLibFileToolStripMenuItem
        '
        Me.MakeLibFileToolStripMenuItem.Name = "MakeLibFileToolStripMenuItem"
        Me.MakeLibFileToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.MakeLibFileToolStripMenuItem.Text = "Make Lib File"
        '
        'ToolStripMenuItemMakeAllTrenner
        '
        Me.ToolStripMenuItemMakeAllTrenner.Name = "ToolStripMenuItemMakeAllTrenner"
        '
        'MakeAllBinFilesOfProjectToolStripMenuItem
        '
        Me.MakeAllBinFilesOfProjectToolStripMenuItem.Name = "MakeAllBinFilesOfProjectToolStripMenuItem"
        Me.MakeAllBinFilesOfProjectToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F7), System.Windows.Forms.Keys)
        Me.MakeAllBinFilesOfProjectToolStripMenuItem.Text = "Make All Bin Files of Project"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        '
        'BootToolStripMenuItem
        '
        Me.BootToolStripMenuItem.Image = My.Resources.Boot
        Me.BootToolStripMenuItem.Name = "BootToolStripMenuItem"
        Me.BootToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F5), System.Windows.Forms.Keys)
        Me.BootToolStripMenuItem.Text = "Boot ADwin"
        '
        'StartToolStripMenuItem
        '
        Me.StartToolStripMenuItem.Image = My.Resources.Play
        Me.StartToolStripMenuItem.Name = "StartToolStripMenuItem"
        Me.StartToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F8), System.Windows.Forms.Keys)
        Me.StartToolStripMenuItem.Text = "Start"
        '
        'StoppToolStripMenuItem
        '
        Me.StoppToolStripMenuItem.Image = My.Resources.Stop3
        Me.StoppToolStripMenuItem.Name = "StoppToolStripMenuItem"
        Me.StoppToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F9
        Me.StoppToolStripMenuItem.Text = "Stop"
        '
        'ToolStripSeparatorResetTico
        '
        Me.ToolStripSeparatorResetTico.Name = "ToolStripSeparatorResetTico"
        '
        'ResetTiCoToolStripMenuItem
        '
        Me.ResetTiCoToolStripMenuItem.Name = "ResetTiCoToolStripMenuItem"
        Me.ResetTiCoToolStripMenuItem.Text = "Reset TiCo"
        '
        'DebugToolStripMenuItem
        '
        Me.DebugToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DebugModeToolStripMenuItem, Me.EnableTimingAnalyserToolStripMenuItem, Me.StackTestToolStripMenuItem, Me.StackTestAnalysisToolStripMenuItem, Me.ToolStripMenuItemTrennerDebug, Me.CreateCallTreeInfofileToolStripMenuItem, Me.ShowCallTreeToolStripMenuItem, Me.ToolStripSeparator16, Me.EnableTraceToolStripMenuItem, Me.DisableTraceToolStripMenuItem, Me.ToolStripMenuItem9, Me.ScanToolStripMenuItem})
        Me.DebugToolStripMenuItem.Name = "DebugToolStripMenuItem"
        Me.DebugToolStripMenuItem.Text = "&Debug"
        '
        'DebugModeToolStripMenuItem
        '
        Me.DebugModeToolStripMenuItem.Image = My.Resources.Debug
        Me.DebugModeToolStripMenuItem.Name = "DebugModeToolStripMenuItem"
        Me.DebugModeToolStripMenuItem.Text = "&Debug Mode"
        '
        'EnableTimingAnalyserToolStripMenuItem
        '
        Me.EnableTimingAnalyserToolStripMenuItem.Image = My.Resources.Control_Timer
        Me.EnableTimingAnalyserToolStripMenuItem.Name = "EnableTimingAnalyserToolStripMenuItem"
        Me.EnableTimingAnalyserToolStripMenuItem.Text = "&Timing Analyser"
        '
        'StackTestToolStripMenuItem
        '
        Me.StackTestToolStripMenuItem.Image = My.Resources.Control_StackPanel
        Me.StackTestToolStripMenuItem.Name = "StackTestToolStripMenuItem"
        Me.StackTestToolStripMenuItem.Text = "&Stack Test"
        '
        'StackTestAnalysisToolStripMenuItem
        '
        Me.StackTestAnalysisToolStripMenuItem.Name = "StackTestAnalysisToolStripMenuItem"
        Me.StackTestAnalysisToolStripMenuItem.Text = "Stack Test &Analysis..."
        '
        'ToolStripMenuItemTrennerDebug
        '
        Me.ToolStripMenuItemTrennerDebug.Name = "ToolStripMenuItemTrennerDebug"
        '
        'CreateCallTreeInfofileToolStripMenuItem
        '
        Me.CreateCallTreeInfofileToolStripMenuItem.Name = "CreateCallTreeInfofileToolStripMenuItem"
        Me.CreateCallTreeInfofileToolStripMenuItem.Text = "&Create Call tree Info File"
        '
        'ShowCallTreeToolStripMenuItem
        '
        Me.ShowCallTreeToolStripMenuItem.Name = "ShowCallTreeToolStripMenuItem"
        Me.ShowCallTreeToolStripMenuItem.Text = "&Show Call tree"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        '
        'EnableTraceToolStripMenuItem
        '
        Me.EnableTraceToolStripMenuItem.Name = "EnableTraceToolStripMenuItem"
        Me.EnableTraceToolStripMenuItem.Text = "Enable Trace"
        '
        'DisableTraceToolStripMenuItem
        '
        Me.DisableTraceToolStripMenuItem.Name = "DisableTraceToolStripMenuItem"
        Me.DisableTraceToolStripMenuItem.Text = "Disable Trace"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        '
        'ScanToolStripMenuItem
        '
        Me.ScanToolStripMenuItem.Image = My.Resources.search
        Me.ScanToolStripMenuItem.Name = "ScanToolStripMenuItem"
        Me.ScanToolStripMenuItem.Text = "Parameter &Scan"
        '
        'ToolsMenu
        '
        Me.ToolsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CompileroptionsToolStripMenuItem, Me.ProcessoptionsToolStripMenuItem, Me.ProjectSettingsToolStripMenuItem, Me.SettingsToolStripMenuItem})
        Me.ToolsMenu.Name = "ToolsMenu"
        Me.ToolsMenu.Text = "&Options"
        '
        'CompileroptionsToolStripMenuItem
        '
        Me.CompileroptionsToolStripMenuItem.Name = "CompileroptionsToolStripMenuItem"
        Me.CompileroptionsToolStripMenuItem.Text = "&Compiler..."
        '
        'ProcessoptionsToolStripMenuItem
        '
        Me.ProcessoptionsToolStripMenuItem.Name = "ProcessoptionsToolStripMenuItem"
        Me.ProcessoptionsToolStripMenuItem.Text = "&Process..."
        '
        'ProjectSettingsToolStripMenuItem
        '
        Me.ProjectSettingsToolStripMenuItem.Name = "ProjectSettingsToolStripMenuItem"
        Me.ProjectSettingsToolStripMenuItem.Text = "Project Settings..."
        '
        'SettingsToolStripMenuItem
        '
        Me.SettingsToolStripMenuItem.Image = My.Resources.Webcontrol_Propgrideditorpart
        Me.SettingsToolStripMenuItem.Name = "SettingsToolStripMenuItem"
        Me.SettingsToolStripMenuItem.Text = "&Settings..."
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BootloaderToolStripMenuItem, Me.ClearDataToolStripMenuItem, Me.ClearProcessToolStripMenuItem, Me.LoadBinFileToolStripMenuItem, Me.TSMCreateCFiles, Me.TSMADsim, Me.ToolStripSeperatorAdtools})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'BootloaderToolStripMenuItem
        '
        Me.BootloaderToolStripMenuItem.Image = My.Resources.Boot
        Me.BootloaderToolStripMenuItem.Name = "BootloaderToolStripMenuItem"
        Me.BootloaderToolStripMenuItem.Text = "&Bootloader..."
        '
        'ClearDataToolStripMenuItem
        '
        Me.ClearDataToolStripMenuItem.Name = "ClearDataToolStripMenuItem"
        Me.ClearDataToolStripMenuItem.Text = "Clear &Data..."
        '
        'ClearProcessToolStripMenuItem
        '
        Me.ClearProcessToolStripMenuItem.Name = "ClearProcessToolStripMenuItem"
        Me.ClearProcessToolStripMenuItem.Text = "Clear &Process..."
        '
        'LoadBinFileToolStripMenuItem
        '
        Me.LoadBinFileToolStripMenuItem.Name = "LoadBinFileToolStripMenuItem"
        Me.LoadBinFileToolStripMenuItem.Text = "Load Bin File..."
        '
        'TSMCreateCFiles
        '
        Me.TSMCreateCFiles.Name = "TSMCreateCFiles"
        Me.TSMCreateCFiles.Text = "Create C-Files"
        '
        'TSMADsim
        '
        Me.TSMADsim.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BeginnAddADsimProjectToolStripMenuItem, Me.ImportADsimLibraraAsTemplateToolStripMenuItem, Me.UpdateProjectFromADsimLibraryToolStripMenuItem})
        Me.TSMADsim.Name = "TSMADsim"
        Me.TSMADsim.Text = "ADsim"
        '
        'BeginnAddADsimProjectToolStripMenuItem
        '
        Me.BeginnAddADsimProjectToolStripMenuItem.Name = "BeginnAddADsimProjectToolStripMenuItem"
        Me.BeginnAddADsimProjectToolStripMenuItem.Text = "Begin/Add ADsim Project"
        '
        'ImportADsimLibraraAsTemplateToolStripMenuItem
        '
        Me.ImportADsimLibraraAsTemplateToolStripMenuItem.Name = "ImportADsimLibraraAsTemplateToolStripMenuItem"
        Me.ImportADsimLibraraAsTemplateToolStripMenuItem.Text = "Import ADsim Library as Template"
        '
        'UpdateProjectFromADsimLibraryToolStripMenuItem
        '
        Me.UpdateProjectFromADsimLibraryToolStripMenuItem.Name = "UpdateProjectFromADsimLibraryToolStripMenuItem"
        Me.UpdateProjectFromADsimLibraryToolStripMenuItem.Text = "Update Project from ADsim Library"
        '
        'ToolStripSeperatorAdtools
        '
        Me.ToolStripSeperatorAdtools.Name = "ToolStripSeperatorAdtools"
        '
        'WindowsMenu
        '
        Me.WindowsMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CascadeToolStripMenuItem, Me.TileVerticalToolStripMenuItem, Me.TileHorizontalToolStripMenuItem, Me.ArrangeIconsToolStripMenuItem, Me.CloseAllToolStripMenuItem, Me.FensterlisteToolStripMenuItem})
        Me.WindowsMenu.Name = "WindowsMenu"
        Me.WindowsMenu.Text = "&Window"
        '
        'CascadeToolStripMenuItem
        '
        Me.CascadeToolStripMenuItem.Name = "CascadeToolStripMenuItem"
        Me.CascadeToolStripMenuItem.Text = "&Cascade"
        '
        'TileVerticalToolStripMenuItem
        '
        Me.TileVerticalToolStripMenuItem.Name = "TileVerticalToolStripMenuItem"
        Me.TileVerticalToolStripMenuItem.Text = "Tile &Vertical"
        '
        'TileHorizontalToolStripMenuItem
        '
        Me.TileHorizontalToolStripMenuItem.Name = "TileHorizontalToolStripMenuItem"
        Me.TileHorizontalToolStripMenuItem.Text = "Tile &Horizontal"
        '
        'ArrangeIconsToolStripMenuItem
        '
        Me.ArrangeIconsToolStripMenuItem.Name = "ArrangeIconsToolStripMenuItem"
        Me.ArrangeIconsToolStripMenuItem.Text = "&Arrange Icons"
        '
        'CloseAllToolStripMenuItem
        '
        Me.CloseAllToolStripMenuItem.Name = "CloseAllToolStripMenuItem"
        Me.CloseAllToolStripMenuItem.Text = "C&lose All"
        '
        'FensterlisteToolStripMenuItem
        '
        Me.FensterlisteToolStripMenuItem.Name = "FensterlisteToolStripMenuItem"
        Me.FensterlisteToolStripMenuItem.Text = "Window list (debug)"
        '
        'HelpMenu
        '
        Me.HelpMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HelpToolStripMenuItem, Me.ContentsToolStripMenuItem, Me.IndexToolStripMenuItem, Me.SearchToolStripMenuItem, Me.ToolStripMenuItem10, Me.InstructionAlphabetToolStripMenuItem, Me.InstructionByTopicToolStripMenuItem, Me.ModulListToolStripMenuItem, Me.ToolStripSeparator8, Me.FehlerToolStripMenuItem, Me.AboutToolStripMenuItem, Me.HotkeysToolStripMenuItem, Me.HelpToolStripMenuItem1})
        Me.HelpMenu.Name = "HelpMenu"
        Me.HelpMenu.Text = "&Help"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.Image = My.Resources.Help
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'IndexToolStripMenuItem
        '
        Me.IndexToolStripMenuItem.Image = My.Resources.HelpIndex
        Me.IndexToolStripMenuItem.Name = "IndexToolStripMenuItem"
        Me.IndexToolStripMenuItem.Text = "&Index"
        '
        'SearchToolStripMenuItem
        '
        Me.SearchToolStripMenuItem.Image = My.Resources.search
        Me.SearchToolStripMenuItem.Name = "SearchToolStripMenuItem"
        Me.SearchToolStripMenuItem.Text = "&Search"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        '
        'InstructionAlphabetToolStripMenuItem
        '
        Me.InstructionAlphabetToolStripMenuItem.Name = "InstructionAlphabetToolStripMenuItem"
        Me.InstructionAlphabetToolStripMenuItem.Text = "Instructions (alphabetical)"
        '
        'InstructionByTopicToolStripMenuItem
        '
        Me.InstructionByTopicToolStripMenuItem.Name = "InstructionByTopicToolStripMenuItem"
        Me.InstructionByTopicToolStripMenuItem.Text = "Instructions by Topic"
        '
        'ModulListToolStripMenuItem
        '
        Me.ModulListToolStripMenuItem.Name = "ModulListToolStripMenuItem"
        Me.ModulListToolStripMenuItem.Text = "Module List"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        '
        'FehlerToolStripMenuItem
        '
        Me.FehlerToolStripMenuItem.Image = My.Resources.error3232
        Me.FehlerToolStripMenuItem.Name = "FehlerToolStripMenuItem"
        Me.FehlerToolStripMenuItem.Text = "Error report (debug)"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Image = My.Resources.Information
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Text = "&About ..."
        '
        'HotkeysToolStripMenuItem
        '
        Me.HotkeysToolStripMenuItem.Name = "HotkeysToolStripMenuItem"
        Me.HotkeysToolStripMenuItem.Text = "Hotkeys"
        Me.HotkeysToolStripMenuItem.Visible = False
        '
        'HelpToolStripMenuItem1
        '
        Me.HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        Me.HelpToolStripMenuItem1.Text = "Help"
        Me.HelpToolStripMenuItem1.Visible = False
        '
        'ToolStripStandard
        '
        Me.ToolStripStandard.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewToolStripButton, Me.OpenToolStripButton, Me.SaveToolStripButton, Me.ToolStripSeparator1, Me.PrintToolStripButton, Me.PrintPreviewToolStripButton, Me.ToolStripSeparator2, Me.HelpToolStripButton, Me.ToolStripSeparator9, Me.ToolStripButtonCompile, Me.ToolStripButtonBoot, Me.ToolStripButtonStart, Me.ToolStripButtonStop, Me.ToolStripResetButton, Me.ToolStripSeparator10, Me.ToolStripButtonTimer, Me.ToolStripSeparator11, Me.ToolStripLabelProcessDelay, Me.ToolStripTextBoxProcessDelay, Me.ToolStripLabelFrequenz, Me.ToolStripSeparator12, Me.TBParameter})
        Me.ToolStripStandard.Location = New System.Drawing.Point(0, 24)
        Me.ToolStripStandard.Name = "ToolStripStandard"
        Me.ToolStripStandard.Size = New System.Drawing.Size(1024, 25)
        Me.ToolStripStandard.TabIndex = 1
        Me.ToolStripStandard.Text = "Standard"
        '
        'NewToolStripButton
        '
        Me.NewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.NewToolStripButton.Image = My.Resources.NewDocument
        Me.NewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.NewToolStripButton.Name = "NewToolStripButton"
        Me.NewToolStripButton.Text = "&New"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = My.Resources.FolderBrowser
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Text = "&Open"
        '
        'SaveToolStripButton
        '
        Me.SaveToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveToolStripButton.Name = "SaveToolStripButton"
        Me.SaveToolStripButton.Text = "&Save"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Text = "&Print"
        '
        'PrintPreviewToolStripButton
        '
        Me.PrintPreviewToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintPreviewToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintPreviewToolStripButton.Name = "PrintPreviewToolStripButton"
        Me.PrintPreviewToolStripButton.Text = "Print Preview"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = My.Resources.Help
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Text = "He&lp"
        Me.HelpToolStripButton.ToolTipText = "Help Index"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        '
        'ToolStripButtonCompile
        '
        Me.ToolStripButtonCompile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCompile.Image = My.Resources.CheckGrammar
        Me.ToolStripButtonCompile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCompile.Name = "ToolStripButtonCompile"
        Me.ToolStripButtonCompile.Text = "Compile"
        '
        'ToolStripButtonBoot
        '
        Me.ToolStripButtonBoot.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonBoot.Image = My.Resources.Boot
        Me.ToolStripButtonBoot.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonBoot.Name = "ToolStripButtonBoot"
        Me.ToolStripButtonBoot.Text = "Boot ADwin"
        '
        'ToolStripButtonStart
        '
        Me.ToolStripButtonStart.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonStart.Image = My.Resources.Play
        Me.ToolStripButtonStart.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStart.Name = "ToolStripButtonStart"
        Me.ToolStripButtonStart.Text = "Start"
        '
        'ToolStripButtonStop
        '
        Me.ToolStripButtonStop.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonStop.Image = My.Resources.Stop3
        Me.ToolStripButtonStop.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonStop.Name = "ToolStripButtonStop"
        Me.ToolStripButtonStop.Text = "Stop"
        '
        'ToolStripResetButton
        '
        Me.ToolStripResetButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripResetButton.Image = My.Resources.Refresh
        Me.ToolStripResetButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripResetButton.Name = "ToolStripResetButton"
        Me.ToolStripResetButton.Text = "Reset TiCo"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        '
        'ToolStripButtonTimer
        '
        Me.ToolStripButtonTimer.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonTimer.Image = My.Resources.Control_Timer
        Me.ToolStripButtonTimer.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonTimer.Name = "ToolStripButtonTimer"
        Me.ToolStripButtonTimer.Text = "Enable cyclic update"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        '
        'ToolStripLabelProcessDelay
        '
        Me.ToolStripLabelProcessDelay.Enabled = False
        Me.ToolStripLabelProcessDelay.Name = "ToolStripLabelProcessDelay"
        Me.ToolStripLabelProcessDelay.Text = " Process - delay:"
        '
        'ToolStripTextBoxProcessDelay
        '
        Me.ToolStripTextBoxProcessDelay.BackColor = System.Drawing.SystemColors.Control
        Me.ToolStripTextBoxProcessDelay.Enabled = False
        Me.ToolStripTextBoxProcessDelay.Name = "ToolStripTextBoxProcessDelay"
        Me.ToolStripTextBoxProcessDelay.Size = New System.Drawing.Size(70, 25)
        Me.ToolStripTextBoxProcessDelay.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolStripTextBoxProcessDelay.ToolTipText = "Process delay of the active file's process (Enter sets it)"
        '
        'ToolStripLabelFrequenz
        '
        Me.ToolStripLabelFrequenz.Name = "ToolStripLabelFrequenz"
        Me.ToolStripLabelFrequenz.Text = ""
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        '
        'TBParameter
        '
        Me.TBParameter.Name = "TBParameter"
        Me.TBParameter.ReadOnly = True
        Me.TBParameter.Size = New System.Drawing.Size(200, 25)
        Me.TBParameter.ToolTipText = "Compiler parameters"
        Me.TBParameter.Visible = False
        '
        'ToolStripEditor
        '
        Me.ToolStripEditor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonSetResetBookmark, Me.ToolStripButtonPrevBookmark, Me.ToolStripButtonNextBookmark, Me.ToolStripButtonDeleteAllBookmarks, Me.TSBBMs, Me.ToolStripSeparator18, Me.ToolStripButtonComment, Me.ToolStripButtonUncomment, Me.ToolStripButtonRegion, Me.ToolStripSeparator19, Me.ToolStripButton3, Me.ToolStripButton4, Me.ToolStripSeparator20, Me.ToolStripButtonDeclarationInfo, Me.ToolStripButtonCodeSnippets, Me.ToolStripSeparator21, Me.ToolStripButtonUndo, Me.ToolStripButtonRedo, Me.ToolStripSeparator22, Me.TSBToggleOutlining, Me.TSBJumpToDeclaration, Me.TSBZurueckSpringen, Me.TSBVorSpringen, Me.ToolStripDropDownButton1})
        Me.ToolStripEditor.Location = New System.Drawing.Point(0, 49)
        Me.ToolStripEditor.Name = "ToolStripEditor"
        Me.ToolStripEditor.Size = New System.Drawing.Size(1024, 25)
        Me.ToolStripEditor.TabIndex = 2
        Me.ToolStripEditor.Text = "Editor"
        '
        'ToolStripButtonSetResetBookmark
        '
        Me.ToolStripButtonSetResetBookmark.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonSetResetBookmark.Image = My.Resources.Bookmark
        Me.ToolStripButtonSetResetBookmark.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonSetResetBookmark.Name = "ToolStripButtonSetResetBookmark"
        Me.ToolStripButtonSetResetBookmark.Text = "Toggle Bookmark"
        '
        'ToolStripButtonPrevBookmark
        '
        Me.ToolStripButtonPrevBookmark.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonPrevBookmark.Image = My.Resources.PrevBookmark
        Me.ToolStripButtonPrevBookmark.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonPrevBookmark.Name = "ToolStripButtonPrevBookmark"
        Me.ToolStripButtonPrevBookmark.Text = "Previous Bookmark"
        '
        'ToolStripButtonNextBookmark
        '
        Me.ToolStripButtonNextBookmark.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonNextBookmark.Image = My.Resources.NextBookmark
        Me.ToolStripButtonNextBookmark.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonNextBookmark.Name = "ToolStripButtonNextBookmark"
        Me.ToolStripButtonNextBookmark.Text = "Next Bookmark"
        '
        'ToolStripButtonDeleteAllBookmarks
        '
        Me.ToolStripButtonDeleteAllBookmarks.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDeleteAllBookmarks.Image = My.Resources.DeleteBookmark
        Me.ToolStripButtonDeleteAllBookmarks.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDeleteAllBookmarks.Name = "ToolStripButtonDeleteAllBookmarks"
        Me.ToolStripButtonDeleteAllBookmarks.Text = "Delete all Bookmarks"
        '
        'TSBBMs
        '
        Me.TSBBMs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem6, Me.ToolStripMenuItem7})
        Me.TSBBMs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBBMs.Image = My.Resources.Bookmark0
        Me.TSBBMs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBBMs.Name = "TSBBMs"
        Me.TSBBMs.Text = "Bookmarks"
        Me.TSBBMs.Visible = False
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Text = "Bookmark"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Text = "Bookmark"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        '
        'ToolStripButtonComment
        '
        Me.ToolStripButtonComment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonComment.Image = My.Resources.Comment
        Me.ToolStripButtonComment.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonComment.Name = "ToolStripButtonComment"
        Me.ToolStripButtonComment.Text = "Comment Block"
        '
        'ToolStripButtonUncomment
        '
        Me.ToolStripButtonUncomment.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUncomment.Image = My.Resources.Uncomment
        Me.ToolStripButtonUncomment.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUncomment.Name = "ToolStripButtonUncomment"
        Me.ToolStripButtonUncomment.Text = "Uncomment Block"
        '
        'ToolStripButtonRegion
        '
        Me.ToolStripButtonRegion.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRegion.Image = My.Resources.AlignTableCellMiddleLeftJust
        Me.ToolStripButtonRegion.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRegion.Name = "ToolStripButtonRegion"
        Me.ToolStripButtonRegion.Text = "Create Region from Block"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton3.Image = My.Resources.Indent
        Me.ToolStripButton3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton3.Name = "ToolStripButton3"
        Me.ToolStripButton3.Text = "Indent"
        Me.ToolStripButton3.Visible = False
        '
        'ToolStripButton4
        '
        Me.ToolStripButton4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton4.Image = My.Resources.Outdent
        Me.ToolStripButton4.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton4.Name = "ToolStripButton4"
        Me.ToolStripButton4.Text = "Outdent"
        Me.ToolStripButton4.Visible = False
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        '
        'ToolStripButtonDeclarationInfo
        '
        Me.ToolStripButtonDeclarationInfo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonDeclarationInfo.Image = My.Resources.infoBubble
        Me.ToolStripButtonDeclarationInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonDeclarationInfo.Name = "ToolStripButtonDeclarationInfo"
        Me.ToolStripButtonDeclarationInfo.Text = "Declaration Info"
        '
        'ToolStripButtonCodeSnippets
        '
        Me.ToolStripButtonCodeSnippets.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonCodeSnippets.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonCodeSnippets.Name = "ToolStripButtonCodeSnippets"
        Me.ToolStripButtonCodeSnippets.Text = "Codesnippets"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        '
        'ToolStripButtonUndo
        '
        Me.ToolStripButtonUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUndo.Image = My.Resources.Edit_Undo
        Me.ToolStripButtonUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUndo.Name = "ToolStripButtonUndo"
        Me.ToolStripButtonUndo.Text = "Undo"
        '
        'ToolStripButtonRedo
        '
        Me.ToolStripButtonRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRedo.Image = My.Resources.Edit_Redo
        Me.ToolStripButtonRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRedo.Name = "ToolStripButtonRedo"
        Me.ToolStripButtonRedo.Text = "Redo"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        '
        'TSBToggleOutlining
        '
        Me.TSBToggleOutlining.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBToggleOutlining.Image = My.Resources.Plus
        Me.TSBToggleOutlining.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBToggleOutlining.Name = "TSBToggleOutlining"
        Me.TSBToggleOutlining.Text = "Toggle Folding"
        '
        'TSBJumpToDeclaration
        '
        Me.TSBJumpToDeclaration.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBJumpToDeclaration.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBJumpToDeclaration.Name = "TSBJumpToDeclaration"
        Me.TSBJumpToDeclaration.Text = "Jump to Declaration"
        '
        'TSBZurueckSpringen
        '
        Me.TSBZurueckSpringen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBZurueckSpringen.Image = My.Resources.GoToPrevious
        Me.TSBZurueckSpringen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBZurueckSpringen.Name = "TSBZurueckSpringen"
        Me.TSBZurueckSpringen.Text = "Jump backward"
        '
        'TSBVorSpringen
        '
        Me.TSBVorSpringen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBVorSpringen.Image = My.Resources.GoToNext
        Me.TSBVorSpringen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBVorSpringen.Name = "TSBVorSpringen"
        Me.TSBVorSpringen.Text = "Jump forward"
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem8, Me.ToolStripMenuItem11, Me.ToolStripMenuItem12, Me.ToolStripMenuItem13, Me.ToolStripMenuItem14})
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Text = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Visible = False
        '
        'ToolStripMenuItem8
        '
        Me.ToolStripMenuItem8.Name = "ToolStripMenuItem8"
        Me.ToolStripMenuItem8.Text = "ToolStripMenuItem8"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Text = "ToolStripMenuItem11"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Text = "ToolStripMenuItem12"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Text = "ToolStripMenuItem13"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Text = "ToolStripMenuItem14"
        '
        'ToolStripADTools
        '
        Me.ToolStripADTools.Location = New System.Drawing.Point(0, 74)
        Me.ToolStripADTools.Name = "ToolStripADTools"
        Me.ToolStripADTools.Size = New System.Drawing.Size(1024, 25)
        Me.ToolStripADTools.TabIndex = 3
        Me.ToolStripADTools.Text = "ADtools"
        '
        'ToolStripDateien
        '
        Me.ToolStripDateien.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolStripDateien.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripDateien.Location = New System.Drawing.Point(304, 99)
        Me.ToolStripDateien.Name = "ToolStripDateien"
        Me.ToolStripDateien.ShowItemToolTips = True
        Me.ToolStripDateien.Size = New System.Drawing.Size(720, 25)
        Me.ToolStripDateien.TabIndex = 4
        Me.ToolStripDateien.Text = "Files"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel, Me.STDebug, Me.STTiming, Me.STStackTest, Me.ToolStripStatusLabelDeviceNo, Me.ToolStripStatusLabelSystem, Me.ToolStripStatusLabelProzessor, Me.tslLabelNetwork, Me.tslNetwork, Me.ToolStripStatusLabel1, Me.ToolStripStatusLabelBusy, Me.ToolStripStatusLabelPMText, Me.ToolStripStatusLabelPM, Me.TSSL_EM, Me.ToolStripStatusLabelEM, Me.TSSL_DM, Me.ToolStripStatusLabelDM, Me.ToolStripStatusLabelDXText, Me.ToolStripStatusLabelDX, Me.TSSLPos})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 718)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.ShowItemToolTips = True
        Me.StatusStrip.Size = New System.Drawing.Size(1024, 22)
        Me.StatusStrip.TabIndex = 9
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        Me.ToolStripStatusLabel.Text = ""
        Me.ToolStripStatusLabel.Spring = True
        Me.ToolStripStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'STDebug
        '
        Me.STDebug.Name = "STDebug"
        Me.STDebug.Text = "Debug"
        Me.STDebug.Image = My.Resources.Debug
        Me.STDebug.ToolTipText = "Debug mode on"
        '
        'STTiming
        '
        Me.STTiming.Name = "STTiming"
        Me.STTiming.Text = "Timing"
        Me.STTiming.Image = My.Resources.Control_Timer
        Me.STTiming.ToolTipText = "Timing analyser on"
        '
        'STStackTest
        '
        Me.STStackTest.Name = "STStackTest"
        Me.STStackTest.Text = "Stack"
        Me.STStackTest.Image = My.Resources.Control_StackPanel
        Me.STStackTest.ToolTipText = "Stack test on"
        '
        'ToolStripStatusLabelDeviceNo
        '
        Me.ToolStripStatusLabelDeviceNo.Name = "ToolStripStatusLabelDeviceNo"
        Me.ToolStripStatusLabelDeviceNo.Text = ""
        Me.ToolStripStatusLabelDeviceNo.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        '
        'ToolStripStatusLabelSystem
        '
        Me.ToolStripStatusLabelSystem.Name = "ToolStripStatusLabelSystem"
        Me.ToolStripStatusLabelSystem.Text = ""
        Me.ToolStripStatusLabelSystem.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        '
        'ToolStripStatusLabelProzessor
        '
        Me.ToolStripStatusLabelProzessor.Name = "ToolStripStatusLabelProzessor"
        Me.ToolStripStatusLabelProzessor.Text = ""
        Me.ToolStripStatusLabelProzessor.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        '
        'tslLabelNetwork
        '
        Me.tslLabelNetwork.Name = "tslLabelNetwork"
        Me.tslLabelNetwork.Text = "Network:"
        Me.tslLabelNetwork.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        '
        'tslNetwork
        '
        Me.tslNetwork.Name = "tslNetwork"
        Me.tslNetwork.Text = ""
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Text = "Busy:"
        Me.ToolStripStatusLabel1.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        '
        'ToolStripStatusLabelBusy
        '
        Me.ToolStripStatusLabelBusy.Name = "ToolStripStatusLabelBusy"
        Me.ToolStripStatusLabelBusy.Text = ""
        Me.ToolStripStatusLabelBusy.AutoSize = False
        Me.ToolStripStatusLabelBusy.Size = New System.Drawing.Size(40, 17)
        Me.ToolStripStatusLabelBusy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripStatusLabelPMText
        '
        Me.ToolStripStatusLabelPMText.Name = "ToolStripStatusLabelPMText"
        Me.ToolStripStatusLabelPMText.Text = "PM:"
        Me.ToolStripStatusLabelPMText.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        '
        'ToolStripStatusLabelPM
        '
        Me.ToolStripStatusLabelPM.Name = "ToolStripStatusLabelPM"
        Me.ToolStripStatusLabelPM.Text = ""
        Me.ToolStripStatusLabelPM.AutoSize = False
        Me.ToolStripStatusLabelPM.Size = New System.Drawing.Size(80, 17)
        Me.ToolStripStatusLabelPM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSSL_EM
        '
        Me.TSSL_EM.Name = "TSSL_EM"
        Me.TSSL_EM.Text = "EM:"
        '
        'ToolStripStatusLabelEM
        '
        Me.ToolStripStatusLabelEM.Name = "ToolStripStatusLabelEM"
        Me.ToolStripStatusLabelEM.Text = ""
        Me.ToolStripStatusLabelEM.AutoSize = False
        Me.ToolStripStatusLabelEM.Size = New System.Drawing.Size(80, 17)
        Me.ToolStripStatusLabelEM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSSL_DM
        '
        Me.TSSL_DM.Name = "TSSL_DM"
        Me.TSSL_DM.Text = "DM:"
        '
        'ToolStripStatusLabelDM
        '
        Me.ToolStripStatusLabelDM.Name = "ToolStripStatusLabelDM"
        Me.ToolStripStatusLabelDM.Text = ""
        Me.ToolStripStatusLabelDM.AutoSize = False
        Me.ToolStripStatusLabelDM.Size = New System.Drawing.Size(80, 17)
        Me.ToolStripStatusLabelDM.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ToolStripStatusLabelDXText
        '
        Me.ToolStripStatusLabelDXText.Name = "ToolStripStatusLabelDXText"
        Me.ToolStripStatusLabelDXText.Text = "DX:"
        '
        'ToolStripStatusLabelDX
        '
        Me.ToolStripStatusLabelDX.Name = "ToolStripStatusLabelDX"
        Me.ToolStripStatusLabelDX.Text = ""
        Me.ToolStripStatusLabelDX.AutoSize = False
        Me.ToolStripStatusLabelDX.Size = New System.Drawing.Size(80, 17)
        Me.ToolStripStatusLabelDX.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSSLPos
        '
        Me.TSSLPos.Name = "TSSLPos"
        Me.TSSLPos.Text = ""
        Me.TSSLPos.AutoSize = False
        Me.TSSLPos.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Left
        Me.TSSLPos.Size = New System.Drawing.Size(100, 17)
        Me.TSSLPos.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ContextMenuEditor
        '
        Me.ContextMenuEditor.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItemCut, Me.ToolStripMenuItemCopy, Me.ToolStripMenuItemPaste, Me.ToolStripSeparator17, Me.CommentBlockToolStripMenuItem, Me.UncommentBlockToolStripMenuItem, Me.RegionBlockToolStripMenuItem, Me.ToolStripSeparator13, Me.IndentToolStripMenuItem, Me.OutdentToolStripMenuItem, Me.ToolStripSeparator14, Me.MarkControlblockToolStripMenuItem, Me.UnmarkControlblockToolStripMenuItem, Me.ToolStripSeparator15, Me.DeclarationInfoToolStripMenuItem, Me.CodesnippetsToolStripMenuItem, Me.InsertEditDescrittionToolStripMenuItem, Me.AddToProjectToolStripMenuItem})
        Me.ContextMenuEditor.Name = "ContextMenuEditor"
        Me.ContextMenuEditor.Size = New System.Drawing.Size(230, 340)
        '
        'ToolStripMenuItemCut
        '
        Me.ToolStripMenuItemCut.Image = My.Resources.Cut
        Me.ToolStripMenuItemCut.Name = "ToolStripMenuItemCut"
        Me.ToolStripMenuItemCut.Text = "Cu&t"
        '
        'ToolStripMenuItemCopy
        '
        Me.ToolStripMenuItemCopy.Image = My.Resources.Copy
        Me.ToolStripMenuItemCopy.Name = "ToolStripMenuItemCopy"
        Me.ToolStripMenuItemCopy.Text = "&Copy"
        '
        'ToolStripMenuItemPaste
        '
        Me.ToolStripMenuItemPaste.Image = My.Resources.Paste
        Me.ToolStripMenuItemPaste.Name = "ToolStripMenuItemPaste"
        Me.ToolStripMenuItemPaste.Text = "&Paste"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        '
        'CommentBlockToolStripMenuItem
        '
        Me.CommentBlockToolStripMenuItem.Image = My.Resources.Comment
        Me.CommentBlockToolStripMenuItem.Name = "CommentBlockToolStripMenuItem"
        Me.CommentBlockToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.CommentBlockToolStripMenuItem.Text = "&Comment Block"
        '
        'UncommentBlockToolStripMenuItem
        '
        Me.UncommentBlockToolStripMenuItem.Image = My.Resources.Uncomment
        Me.UncommentBlockToolStripMenuItem.Name = "UncommentBlockToolStripMenuItem"
        Me.UncommentBlockToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.B), System.Windows.Forms.Keys)
        Me.UncommentBlockToolStripMenuItem.Text = "&Uncomment Block"
        '
        'RegionBlockToolStripMenuItem
        '
        Me.RegionBlockToolStripMenuItem.Name = "RegionBlockToolStripMenuItem"
        Me.RegionBlockToolStripMenuItem.Text = "&Create Region from Block"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        '
        'IndentToolStripMenuItem
        '
        Me.IndentToolStripMenuItem.Image = My.Resources.Indent
        Me.IndentToolStripMenuItem.Name = "IndentToolStripMenuItem"
        Me.IndentToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.IndentToolStripMenuItem.Text = "Indent"
        '
        'OutdentToolStripMenuItem
        '
        Me.OutdentToolStripMenuItem.Image = My.Resources.Outdent
        Me.OutdentToolStripMenuItem.Name = "OutdentToolStripMenuItem"
        Me.OutdentToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.I), System.Windows.Forms.Keys)
        Me.OutdentToolStripMenuItem.Text = "Outdent"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        '
        'MarkControlblockToolStripMenuItem
        '
        Me.MarkControlblockToolStripMenuItem.Name = "MarkControlblockToolStripMenuItem"
        Me.MarkControlblockToolStripMenuItem.Text = "Mark Controlblock"
        '
        'UnmarkControlblockToolStripMenuItem
        '
        Me.UnmarkControlblockToolStripMenuItem.Name = "UnmarkControlblockToolStripMenuItem"
        Me.UnmarkControlblockToolStripMenuItem.Text = "Unmark Controlblock"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        '
        'DeclarationInfoToolStripMenuItem
        '
        Me.DeclarationInfoToolStripMenuItem.Image = My.Resources.infoBubble
        Me.DeclarationInfoToolStripMenuItem.Name = "DeclarationInfoToolStripMenuItem"
        Me.DeclarationInfoToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.DeclarationInfoToolStripMenuItem.Text = "Declaration &Info"
        '
        'CodesnippetsToolStripMenuItem
        '
        Me.CodesnippetsToolStripMenuItem.Name = "CodesnippetsToolStripMenuItem"
        Me.CodesnippetsToolStripMenuItem.Text = "Code&snippets"
        '
        'InsertEditDescrittionToolStripMenuItem
        '
        Me.InsertEditDescrittionToolStripMenuItem.Name = "InsertEditDescrittionToolStripMenuItem"
        Me.InsertEditDescrittionToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.E), System.Windows.Forms.Keys)
        Me.InsertEditDescrittionToolStripMenuItem.Text = "Insert / Edit Description"
        '
        'AddToProjectToolStripMenuItem
        '
        Me.AddToProjectToolStripMenuItem.Image = My.Resources.AddToProject
        Me.AddToProjectToolStripMenuItem.Name = "AddToProjectToolStripMenuItem"
        Me.AddToProjectToolStripMenuItem.Text = "Add to Project"
        '
        'ILActions
        '
        ' Bildnummern der Actions (ClassAction.ImageList): 0 bis 58; ohne passendes Bild steht Leer.
        Me.ILActions.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ILActions.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILActions.TransparentColor = System.Drawing.Color.Transparent
        Me.ILActions.Images.Add(My.Resources.Bookmark)
        Me.ILActions.Images.Add(My.Resources.PrevBookmark)
        Me.ILActions.Images.Add(My.Resources.NextBookmark)
        Me.ILActions.Images.Add(My.Resources.DeleteBookmark)
        Me.ILActions.Images.Add(My.Resources.Comment)
        Me.ILActions.Images.Add(My.Resources.Uncomment)
        Me.ILActions.Images.Add(My.Resources.infoBubble)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Edit_Undo)
        Me.ILActions.Images.Add(My.Resources.Edit_Redo)
        Me.ILActions.Images.Add(My.Resources.Cut)
        Me.ILActions.Images.Add(My.Resources.Copy)
        Me.ILActions.Images.Add(My.Resources.Paste)
        Me.ILActions.Images.Add(My.Resources.Find)
        Me.ILActions.Images.Add(My.Resources.search)
        Me.ILActions.Images.Add(My.Resources.NewDocument)
        Me.ILActions.Images.Add(My.Resources.FolderBrowser)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.SaveAllHS)
        Me.ILActions.Images.Add(My.Resources.AddToProject)
        Me.ILActions.Images.Add(My.Resources.NewProject)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.CheckGrammar)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Webcontrol_Propgrideditorpart)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Stop3)
        Me.ILActions.Images.Add(My.Resources.Indent)
        Me.ILActions.Images.Add(My.Resources.Outdent)
        Me.ILActions.Images.Add(My.Resources.Run2)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Play)
        Me.ILActions.Images.Add(My.Resources.VSProject_schema)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Plus)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.AlignTableCellMiddleLeftJust)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.GoToPrevious)
        Me.ILActions.Images.Add(My.Resources.GoToNext)
        Me.ILActions.Images.Add(My.Resources.Boot)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        Me.ILActions.Images.Add(My.Resources.Leer)
        '
        'ILReiter
        '
        ' 0: Schließen aktiv, 1: Schließen inaktiv, 2: Überlauf-Knopf der Dateireiter.
        Me.ILReiter.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ILReiter.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILReiter.TransparentColor = System.Drawing.Color.Transparent
        Me.ILReiter.Images.Add(My.Resources.CloseEnabled)
        Me.ILReiter.Images.Add(My.Resources.Leer)
        Me.ILReiter.Images.Add(My.Resources.Leer)
        '
        'ILADtools
        '
        ' 0-12: ADtools, 13: Programm, 14: Ordner, 15: Standard-Symbol der Verknüpfungen.
        Me.ILADtools.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ILADtools.ImageSize = New System.Drawing.Size(16, 16)
        Me.ILADtools.TransparentColor = System.Drawing.Color.Transparent
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        Me.ILADtools.Images.Add(My.Resources.FolderBrowser)
        Me.ILADtools.Images.Add(My.Resources.Leer)
        '
        'Testtimer
        '
        Me.Testtimer.Interval = 1000
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "bas"
        Me.SaveFileDialog1.Filter = "Bas-File (*.bas)|*.bas|Inc-File (*.inc)|*.inc"
        '
        'classUcDockManager
        '
        Me.classUcDockManager.Dock = System.Windows.Forms.DockStyle.Left
        Me.classUcDockManager.Location = New System.Drawing.Point(0, 99)
        Me.classUcDockManager.Name = "classUcDockManager"
        Me.classUcDockManager.Size = New System.Drawing.Size(301, 619)
        Me.classUcDockManager.Splitter = Me.Splitter
        Me.classUcDockManager.TabIndex = 5
        Me.classUcDockManager.Titel = "Toolbox"
        '
        'Splitter
        '
        Me.Splitter.Dock = System.Windows.Forms.DockStyle.Left
        Me.Splitter.Location = New System.Drawing.Point(301, 99)
        Me.Splitter.Name = "Splitter"
        Me.Splitter.Size = New System.Drawing.Size(3, 619)
        Me.Splitter.TabIndex = 6
        Me.Splitter.TabStop = False
        '
        'UcAusgaben
        '
        Me.UcAusgaben.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.UcAusgaben.Location = New System.Drawing.Point(304, 568)
        Me.UcAusgaben.Name = "UcAusgaben"
        Me.UcAusgaben.Size = New System.Drawing.Size(720, 150)
        Me.UcAusgaben.TabIndex = 8
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(304, 565)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(720, 3)
        Me.Splitter1.TabIndex = 7
        Me.Splitter1.TabStop = False
        '
        'FHauptform
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1024, 740)
        Me.Controls.Add(Me.ToolStripDateien)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.UcAusgaben)
        Me.Controls.Add(Me.Splitter)
        Me.Controls.Add(Me.classUcDockManager)
        Me.Controls.Add(Me.ToolStripADTools)
        Me.Controls.Add(Me.ToolStripEditor)
        Me.Controls.Add(Me.ToolStripStandard)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.IsMdiContainer = True
        Me.KeyPreview = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Name = "FHauptform"
        Me.Text = "ADbasic"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ToolStripStandard.ResumeLayout(False)
        Me.ToolStripStandard.PerformLayout()
        Me.ToolStripEditor.ResumeLayout(False)
        Me.ToolStripEditor.PerformLayout()
        Me.ToolStripADTools.ResumeLayout(False)
        Me.ToolStripADTools.PerformLayout()
        Me.ToolStripDateien.ResumeLayout(False)
        Me.ToolStripDateien.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ContextMenuEditor.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
