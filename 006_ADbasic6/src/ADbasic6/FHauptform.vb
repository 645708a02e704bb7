' Declares the main window's state as fields of a designer-marked partial class. The fields hold
' WithEvents references to menu items, toolbar buttons, separators, status labels, a text box, a
' save dialog, a timer and a user control, plus public ClassAction fields and a few public working
' values. No methods appear here: other parts of the partial class, which the compiler merges into
' one FHauptform deriving from Form, create and connect these objects. Because the control fields
' are WithEvents, handler methods can attach to them with Handles clauses, and those bindings
' follow whatever object the field currently holds.
Imports ADbasicFunctions

Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents fields are visible to the whole assembly. Assigning a new control to one
    ''' detaches Handles-bound handlers from the old instance and attaches them to the new one, so a
    ''' control replaced at run time keeps its handlers but the old control's events go unheard.
    ''' </summary>
    Friend WithEvents ToolStripMenuItemMakeAllTrenner As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MakeAllBinFilesOfProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBToggleOutlining As System.Windows.Forms.ToolStripButton
    Friend WithEvents JumpToDeclarationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSBJumpToDeclaration As System.Windows.Forms.ToolStripButton
    Friend WithEvents BootloaderToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TBParameter As System.Windows.Forms.ToolStripTextBox
    ''' <summary>
    ''' The dialog yields a usable path through FileName only after ShowDialog returns
    ''' DialogResult.OK; after a Cancel, callers must not act on FileName.
    ''' </summary>
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FensterlisteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindNextToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindNextSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FindPreviousSelectedToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LoadBinFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FehlerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem11 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem12 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' VB names are case-insensitive, so this field shares its name with its type. In the As clause
    ''' the name means the type, while an unqualified UcAusgaben in code inside the class means this
    ''' field.
    ''' </summary>
    Friend WithEvents UcAusgaben As UCAusgaben

    Friend WithEvents ToolStripLabelFrequenz As System.Windows.Forms.ToolStripLabel
    Friend WithEvents InsertEditDescrittionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripResetButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResetTiCoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorResetTico As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RTFExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItemTrennerDebug As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateCallTreeInfofileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowCallTreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegionBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonRegion As System.Windows.Forms.ToolStripButton
    Friend WithEvents STStackTest As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents StackTestToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StackTestAnalysisToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSBZurueckSpringen As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBVorSpringen As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBBMs As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripMenuItem

    Friend WithEvents TSMCreateCFiles As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler may touch controls
    ''' directly, but only while Enabled is True. Its Interval defaults to 100 milliseconds, and a
    ''' slow Tick handler delays later ticks rather than overlapping them.
    ''' </summary>
    Friend WithEvents Testtimer As System.Windows.Forms.Timer

    Friend WithEvents MIADsimToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMADsim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeginnAddADsimProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportADsimLibraraAsTemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateProjectFromADsimLibraryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tslLabelNetwork As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslNetwork As System.Windows.Forms.ToolStripStatusLabel

#Region "Lokale Variablen"

    'ADtools 
    Public cADtools As ClassADTools

    'Lizenz Form

    Dim SyntaxEditAktuelleZeile As Integer

    '1.42
    Public LetzterPfad As String

    ''' <summary>
    ''' The only Private field among these, so code outside FHauptform cannot read or replace it and
    ''' must go through members of this class.
    ''' </summary>
    Private _PrintEditFenster As FEditorFenster

    ''' <summary>
    ''' Public and not WithEvents, so any code holding the form may swap this object, and any events
    ''' it raises can only be hooked with AddHandler.
    ''' </summary>
    Public Sprungliste As cSprungliste

#End Region

#Region "QWhale Help"

    ''' <summary>
    ''' The ClassAction fields are plain Public fields without WithEvents. Handles clauses cannot
    ''' target them, so any of their events must be attached with AddHandler. Each holds Nothing
    ''' until some code assigns it.
    ''' </summary>
    Public ActionToggleBookMark As ClassAction
    Public ActionPrevBookMark As ClassAction
    Public ActionNextBookMark As ClassAction
    Public ActionDeleteAllBookMarks As ClassAction
    Public ActionComment As ClassAction
    Public ActionUnComment As ClassAction
    Public ActionRegion As ClassAction
    Public ActionMarkControlblock As ClassAction
    Public ActionUnmarkControlBlock As ClassAction
    Public ActionIndent As ClassAction
    Public ActionOutdent As ClassAction
    Public ActionInsertEditDescription As ClassAction
    Public ActionDeclarationInfo As ClassAction
    Public ActionCodeSnippets As ClassAction

    Public ActionUndo As ClassAction
    Public ActionRedo As ClassAction

    ''' <summary>
    ''' The editor Cut, Copy and Paste fields are distinct from the general ones below, so assigning
    ''' one set leaves the other unchanged.
    ''' </summary>
    Public ActionEditorCut As ClassAction
    Public ActionEditorCopy As ClassAction
    Public ActionEditorPaste As ClassAction

    Public ActionCut As ClassAction
    Public ActionCopy As ClassAction
    Public ActionPaste As ClassAction
    Public ActionSelectAll As ClassAction

    Public ActionFind As ClassAction
    Public ActionFindNext As ClassAction
    Public ActionReplace As ClassAction
    Public ActionGotoLine As ClassAction

    Public ActionOutline As ClassAction
    Public ActionJumpToDeclaration As ClassAction

    'Datei Aktionen
    Public ActionFileNew As ClassAction
    Public ActionFileOpen As ClassAction
    Public ActionFileClose As ClassAction
    Public ActionFileSave As ClassAction
    Public ActionFileSaveAs As ClassAction
    Public ActionFileAddToProject As ClassAction
    Public ActionFileNewProject As ClassAction
    Public ActionFileOpenProject As ClassAction
    Public ActionFileCloseProject As ClassAction
    Public ActionFileSaveProject As ClassAction
    Public ActionFileSaveProjectAs As ClassAction
    Public ActionFileSaveAllFilesOfProject As ClassAction
    Public ActionFilePrint As ClassAction
    Public ActionPrint As ClassAction
    Public ActionFilePrintPreview As ClassAction
    Public ActionFilePrinterSetup As ClassAction
    Public ActionFileExit As ClassAction

    'Build Aktion
    Public ActionBuildCompile As ClassAction
    Public ActionBuildMakeBin As ClassAction
    Public ActionBuildMakeLib As ClassAction
    Public ActionOptionsCompiler As ClassAction
    Public ActionOptionsProcess As ClassAction


    Public ActionOptionsSettings As ClassAction
    Public ActionOptionsProjectSettings As ClassAction

    'Bin Aktionen
    Public ActionToolsBootloader As ClassAction
    Public ActionToolsLoadBinFile As ClassAction

    Public ActionDebugDebugMode As ClassAction

    Public ActionBoot As ClassAction
    Public ActionTiCoReset As ClassAction
    Public ActionEnableTimer As ClassAction

    Public ActionStart As ClassAction
    Public ActionStopp As ClassAction

    'Fensteraktionen
    Public ActionWindowCascade As ClassAction
    Public ActionWindowTileVertical As ClassAction
    Public ActionWindowTileHorizontal As ClassAction
    Public ActionWindowCloseAll As ClassAction
    Public ActionWindowArrangeIcons As ClassAction

    'Sprungliste
    Public ActionZurueckSpringen As ClassAction
    ''' <summary>
    ''' Like every ClassAction field here, reading a member of it before assignment throws a
    ''' NullReferenceException.
    ''' </summary>
    Public ActionVorSpringen As ClassAction

#End Region

    'MakeAll

End Class

End Namespace
