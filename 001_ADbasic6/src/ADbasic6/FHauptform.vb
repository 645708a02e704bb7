' Declares the fields of the main application window: the menu items, toolbar buttons, status
' labels, timer and output panel as WithEvents fields, a set of public ClassAction fields for the
' editor, file, build, debug, window and navigation commands, and a few fields holding the current
' editor line, last path and jump list. Because the class is Partial, these declarations merge at
' compile time with every other Partial declaration of FHauptform into one form type. The
' DesignerGenerated attribute marks the class in the way the Windows Forms designer uses for the
' code it maintains. All fields start as Nothing, or 0 for the Integer, until something assigns
' them.
Imports IPC_ADwinHelp

Imports IPC_ADbasic
Imports System.Drawing.Printing
Imports System.Resources
Imports QWhaleEditor
Imports QWhaleEditor.Highlighting
Imports System.Runtime.Remoting
Imports QWhale.Common


Namespace ADbasic6

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' In the Windows Forms designer pattern, this container collects non-visual components such as
    ''' timers so that disposing the form can dispose them as well.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any method with a Handles clause naming one of these fields receive that
    ''' control's events. Assigning a new object to such a field detaches the handlers from the old
    ''' object and attaches them to the new one.
    ''' </summary>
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
    ''' Visual Basic ignores case, so the field and its type share one name. Inside this class the
    ''' simple name UcAusgaben binds to the field.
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
    ''' A Windows Forms Timer raises Tick on the UI thread, so a handler for it can touch the form's
    ''' controls without marshalling.
    ''' </summary>
    Friend WithEvents Testtimer As System.Windows.Forms.Timer
    Friend WithEvents MIADsimToolbar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSMADsim As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeginnAddADsimProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportADsimLibraraAsTemplateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UpdateProjectFromADsimLibraryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tslLabelNetwork As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents tslNetwork As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ZurueckSpringenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VorSpringenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Public, so other classes can reach this object through the form instance. It stays Nothing
    ''' until it is assigned.
    ''' </summary>
    Public cADtools As ClassADTools

    Private FormCallTree As FCallTree

    Private SyntaxEditAktuelleZeile As Integer

    ''' <summary>
    ''' A String field defaults to Nothing, not an empty string. Code that reads it must handle
    ''' Nothing until a path has been stored.
    ''' </summary>
    Public LetzterPfad As String

    Private _PrintEditFenster As FEditorFenster
    Public Sprungliste As cSprungliste

#Region " Menu Actions "

    ''' <summary>
    ''' These are plain Public fields, not WithEvents, so no Handles clause can bind to them. Any
    ''' event wiring for these objects has to use AddHandler, and each field is Nothing until an
    ''' instance is created and assigned.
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
    ''' The Editor cut, copy and paste fields are separate from ActionCut, ActionCopy and
    ''' ActionPaste below. Assigning one of them leaves the other pair unchanged.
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

    ''' <summary>
    ''' The file and project commands follow the same rule as the editor commands above: each field
    ''' is an independent reference, and two of them alias one object only if the same instance is
    ''' assigned to both.
    ''' </summary>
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
    Public ActionFileProjectMakeBinAll As ClassAction

    Public ActionProjectProgramBootloader As ClassAction
    Public ActionFilePrint As ClassAction
    Public ActionPrint As ClassAction
    Public ActionFilePrintPreview As ClassAction
    Public ActionFilePrinterSetup As ClassAction
    Public ActionFileExit As ClassAction

    Public ActionBuildCompile As ClassAction
    Public ActionBuildMakeBin As ClassAction
    Public ActionBuildMakeLib As ClassAction
    Public ActionCompileFile As ClassAction
    Public ActionMakeFile As ClassAction
    Public ActionLoadFile As ClassAction
    Public ActionCreateCFiles As ClassAction

    Public ActionOptionsCompiler As ClassAction
    Public ActionOptionsProcess As ClassAction
    Public ActionOptionsSettings As ClassAction
    Public ActionOptionsProjectSettings As ClassAction

    Public ActionToolsBootloader As ClassAction
    Public ActionDebugTimingAnalyser As ClassAction
    Public ActionStackTest As ClassAction
    Public ActionStackTestAnalysis As ClassAction
    Public ActionCreateCalltreeFile As ClassAction
    Public ActionShowCalltree As ClassAction
    Public ActionToolsClearData As ClassAction
    Public ActionToolsClearProcess As ClassAction
    Public ActionDebugDebugMode As ClassAction


    Public ActionBoot As ClassAction
    Public ActionEnableTimer As ClassAction

    Public ActionStart As ClassAction
    Public ActionStopp As ClassAction

    Public ActionWindowCascade As ClassAction
    Public ActionWindowTileVertical As ClassAction
    Public ActionWindowTileHorizontal As ClassAction
    Public ActionWindowCloseAll As ClassAction
    Public ActionWindowArrangeIcons As ClassAction

    ''' <summary>
    ''' Declared alongside the TSBZurueckSpringen and TSBVorSpringen buttons and the matching menu
    ''' items. The fields themselves carry no link to those controls; any link comes only from code
    ''' that wires them together.
    ''' </summary>
    Public ActionZurueckSpringen As ClassAction
    Public ActionVorSpringen As ClassAction

    Public ActionADsimAddBeginProject As ClassAction
    Public ActionADsimImportLibrary As ClassAction
    Public ActionADsimUpdateProject As ClassAction

#End Region

    ''' <summary>
    ''' Private Const values are fixed at compile time and visible only inside FHauptform. The first
    ''' message covers building every bin file, the second only the selected files.
    ''' </summary>
    Private Const OutputMakeAllBinMeldung As String = "Make All Bin Files ..."
    Private Const OutputMakeAllSelectedBinMeldung As String = "Make Bin Files from selected Files..."

End Class

End Namespace
