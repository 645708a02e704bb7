' Main MDI form of the editor (partial class) declaring its shared state: menu and toolbar items
' bound with WithEvents, helper objects for parameter scanning, timing, tools and licensing, and
' one ClassAction field per command, grouped by menu (edit, file, project, build, options, tools,
' debug, window). Handlers elsewhere in the class assign and use these fields. The HTML Help
' region binds the native HtmlHelpA entry point twice, so a help call can pass its last argument
' either as a number or as a string, selected by one of the HH_ command constants.
Imports System.IO
Imports System.Drawing.Printing

Imports QWhaleEditor
Imports QWhaleEditor.Actions
Imports QWhaleSyntaxTextbox
Imports QWhaleEditor.QWhaleEditorTextbox
Imports QWhaleSyntaxTextbox.ADbasicExtensions
Imports QWhaleSyntax.ADbasic.Parser

Namespace ADbasic5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, any Handles clauses on them follow the field, so
    ''' assigning a new control object to one moves its handlers to that object and the old one
    ''' stops raising into this form.
    ''' </summary>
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
    ''' The field shares its name with its type apart from letter case, and VB names are
    ''' case-insensitive, so inside this class the name resolves to the field instance.
    ''' </summary>
    Friend WithEvents UcAusgaben As UCAusgaben
    Friend WithEvents ToolStripLabelFrequenz As System.Windows.Forms.ToolStripLabel
    Friend WithEvents InsertEditDescrittionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripResetButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ResetTiCoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparatorResetTico As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RTFExportToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CreateCallTreeInfofileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowCallTreeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProjectSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RegionBlockToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonRegion As System.Windows.Forms.ToolStripButton

    '========================
    '  VriablenDeklarationen
    '========================
    Public ParFParScan As ClassParFParScan
    Public clADwinTimer As ClassADwinTimer
    Public cADtools As ClassADTools
    Public frmLizenz As FLizenz
    ''' <summary>
    ''' Holds only a line number; it starts at 0 until code in this class assigns it.
    ''' </summary>
    Private SyntaxEditAktuelleZeile As Integer 'Zeile in die in Syntaxedit gesprigen wurde
    Public LetzterPfad As String
    ''' <summary>
    ''' LastLocation and LastSize are value types, so each keeps its own copy of a form position and
    ''' size rather than a live link to any window.
    ''' </summary>
    Public LastLocation As Point
    Public LastSize As Size

    Private _PrintEditFenster As FEditorFenster

    '----------------------------------------------------------------------------------
    ' Globale Dekl
    '----------------------------------------------------------------------------------
    '----------------------------------------------------------------------------------
    ' Suchen und Ersetzen
    Public ADbasicSearch As ADbasicSearchDialog

    '----------------------------------------------------------------------------------
    ' Kommandoleistennamen für Kommandos aus der Kommandoleiste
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
    ''' The editor clipboard actions are separate objects from the general Cut/Copy/Paste actions
    ''' declared below, so the two groups can be wired and enabled independently.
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

    '------------------------------ Datei -------------------------------------------
    Public ActionFileNew As ClassAction
    Public ActionFileOpen As ClassAction
    Public ActionFileClose As ClassAction
    Public ActionFileSave As ClassAction
    Public ActionFileSaveAs As ClassAction

    ' File Projektmenu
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

    '--------------------------------- Build ----------------------------------
    Public ActionBuildCompile As ClassAction
    Public ActionBuildMakeBin As ClassAction
    Public ActionBuildMakeLib As ClassAction

    '--------------------------------- Options ----------------------------------
    Public ActionOptionsCompiler As ClassAction
    Public ActionOptionsProcess As ClassAction
    Public ActionOptionsSettings As ClassAction
    Public ActionOptionsProjectSettings As ClassAction

    '--------------------------------- Tools ----------------------------------
    Public ActionToolsBootloader As ClassAction
    Public ActionToolsLoadBinFile As ClassAction

    '--------------------------------- Debug ----------------------------------
    Public ActionBoot As ClassAction
    Public ActionTiCoReset As ClassAction
    Public ActionEnableTimer As ClassAction
    Public ActionStart As ClassAction
    Public ActionStopp As ClassAction

    ' --------------------------------- Window ----------------------------------
    Public ActionWindowCascade As ClassAction
    Public ActionWindowTileVertical As ClassAction
    Public ActionWindowTileHorizontal As ClassAction
    Public ActionWindowCloseAll As ClassAction
    Public ActionWindowArrangeIcons As ClassAction


    ''' <summary>
    ''' Fixed status texts; being Const, their values are compiled into every place that uses them.
    ''' </summary>
    Private Const OutputMakeAllBinMeldung As String = "Make All Bin Files ..."
    Private Const OutputMakeAllSelectedBinMeldung As String = "Make Bin Files from selected Files..."

#Region "HTML Hilfe"
    ''' <summary>
    ''' Integer field starting at 0; nothing in this region changes it.
    ''' </summary>
    Private m_ChildFormNumber As Integer
    ''' <summary>
    ''' Declare without Ansi or Unicode defaults to Ansi marshalling, matching the HtmlHelpA entry
    ''' point, so the help file path is passed as an ANSI string; dwData carries numeric arguments
    ''' such as a context ID.
    ''' </summary>
    Public Declare Function HTMLHelp_BaseCall Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As IntPtr, ByVal lpHelpFile As String, ByVal uCommand As Integer, ByVal dwData As Integer) As Integer
    ''' <summary>
    ''' Same native function with the last parameter typed as String, so commands that expect a text
    ''' argument (for example a topic path with HH_DISPLAY_TOPIC) get an ANSI string; Declare
    ''' without a modifier is Public by default, so access matches the line above.
    ''' </summary>
    Declare Function HTMLHelp_BaseCall_String Lib "hhctrl.ocx" Alias "HtmlHelpA" (ByVal hWnd As IntPtr, ByVal lpHelpFile As String, ByVal uCommand As Integer, ByVal p3 As String) As Integer

    ''' <summary>
    ''' Command codes from the HTML Help API, with the S suffix making them Short literals; they
    ''' widen to the Integer uCommand parameter, for example HH_HELP_CONTEXT = &amp;HF arrives as 15
    ''' and tells HtmlHelpA to read dwData as a numeric context ID.
    ''' </summary>
    Public Const HH_DISPLAY_TOPIC As Short = &H0S
    Public Const HH_DISPLAY_TOC As Short = &H1S
    Public Const HH_DISPLAY_INDEX As Short = &H2S
    Public Const HH_DISPLAY_SEARCH As Short = &H3S
    Public Const HH_HELP_CONTEXT As Short = &HFS

#End Region 'Hilfsdateien
End Class
End Namespace
