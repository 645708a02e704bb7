Namespace ADbasic6
Partial Class FHauptform
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItemCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents DeclarationInfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CodesnippetsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ILReiter As System.Windows.Forms.ImageList
    Friend WithEvents STDebug As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents HotkeysToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BootToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents STTiming As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripMenuItem10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InstructionAlphabetToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InstructionByTopicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModulListToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItemEditorToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripEditor As ToolStripEx
    Friend WithEvents ToolStripButtonSetResetBookmark As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonPrevBookmark As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonNextBookmark As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonDeleteAllBookmarks As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonComment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonUncomment As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton4 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonDeclarationInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCodeSnippets As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents StartToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StoppToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabelDeviceNo As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelProzessor As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelSystem As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ScanToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GotoLineToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ILActions As System.Windows.Forms.ImageList
    Friend WithEvents ILADtools As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripADTools As ToolStripEx
    Friend WithEvents ToolStripSeperatorAdtools As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuItemADtoolsToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemMakeAllTrenner As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MakeAllBinFilesOfProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBToggleOutlining As System.Windows.Forms.ToolStripButton
    Friend WithEvents JumpToDeclarationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSBJumpToDeclaration As System.Windows.Forms.ToolStripButton
    Friend WithEvents BootloaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TBParameter As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
End Class
End Namespace
