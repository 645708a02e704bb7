Namespace ADbasic6
Partial Class FHauptform
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents FindToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindNextToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ReplaceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RestoreDefaultLayoutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BuildMenu As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents CompileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakeBinFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MakeLibFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProcessoptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EnableTimingAnalyserToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DebugModeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearDataToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearProcessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents classUcDockManager As ClassUcDockManager
    Friend WithEvents Splitter As System.Windows.Forms.Splitter
    Friend WithEvents ToolStripDateien As ADbasic6.ToolStripEx
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelBusy As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelPMText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelPM As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSSL_DM As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelDM As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelDXText As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelDX As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSSLPos As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonTimer As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripLabelProcessDelay As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripTextBoxProcessDelay As ToolSTripTextBoxEx
    Friend WithEvents ToolStripButtonStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonStop As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonCompile As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonBoot As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ContextMenuEditor As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CommentBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UncommentBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents IndentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutdentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MarkControlblockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnmarkControlblockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddToProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnableTraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisableTraceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSSL_EM As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabelEM As System.Windows.Forms.ToolStripStatusLabel
End Class
End Namespace
