' Part of the main MDI form that declares the action enumerations and handles help menus, toolbar
' and status-bar toggles, diagnostic window lists, line jumps, RTF export and a jump list of
' editor positions. Help menu handlers and HilfeMenues_einstellen both switch on
' FCompilerOptions.ADwinSystem, so the enabled items and the topics opened stay in step for GoldII
' and ProII. Jump helpers read the active editor's caret and file data and hand them to
' Sprungliste, recording before and after a jump so both ends can be revisited. Springe goes the
' other way, finding or reopening the editor for a stored entry and restoring its caret.
' Status-strip labels for debug mode, timing analyser and stack test push their Enabled state into
' the matching actions' Checked flags.
Imports System.IO
Imports IPC_ADbasic
Imports IPC_ADwinHelp
Imports IPC_ADwinHelp.IPC_ADwinHelp
Imports AlreVia.Driver
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Drawing.Printing
Imports QWhale.Editor
Imports QWhale.Editor.CodeCompletion
Imports QWhale.Syntax
Imports QWhale.Common
Imports QWhale.Syntax.Parsers

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

#Region "Action-Enumerationstypen"

    Public Enum eFileAction
        [New]
        Open
        Close
        Save
        SaveAs
        AddToProject
        Print
        PrintSofort
        PrintPreview
        PrinterSetup
    End Enum

    Public Enum eEditorActions
        BookmarkToggle
        BookmarkVorSpringen
        BookmarkZurueckSpringen
        BookmarkAlleLoeschen
        Comment
        Uncomment
        Region
        DeclarationInfo
        Codesnippets
        Undo
        Redo
        Find
        FindNext
        Replace
        GotoLine
        MarkControlBlock
        UnmarkControlBlock
        AddToProject
        Indent
        Outdent
        ShowAllDeclarations
        Outline
        JumpToDeclaration
        FindPrevious
        FindNextSelected
        FindPreviousSelected
        InsertEditDescription
    End Enum

    ''' <summary>
    ''' Values are numbered explicitly from zero, so cut = 0, copy = 1, paste = 2 and selectAll = 3.
    ''' </summary>
    Public Enum eAction
        cut = 0
        copy
        paste
        selectAll
    End Enum

    Public Enum eProjectAction
        [New]
        Open
        Close
        Save
        SaveAs
        SaveAllFilesOfProject
        MakeBinAll
        MakeBinAllSelected
        CompileSelected
        LoadSelected
        Settings
        ProgrammBootloader
        MakeSimulinkDemo 'Sinn dieser Option: nach Projekt mit Thema Simulink anlegen und simulink Viewer anhängen
    End Enum

    ''' <summary>
    ''' Starts at Compile = 0, so MakeBin = 1 up to Reset = 5.
    ''' </summary>
    Public Enum eBuildAction
        Compile = 0
        MakeBin
        MakeLib
        Start
        Stopp
        Reset
    End Enum

    Public Enum eDebugAction
        EnableTimingAnalyser
        ShowTimingAnalyser
        TraceSetup
        ShowTrace
        DebugMode
        CreateCallTreeInfoFile
        ShowCallTree
        StackTest
        StackTestAnalysis
    End Enum

    Public Enum eToolsAction
        Bootloader
        LoadBinFile
        ClearData
        ClearProcess
        CreateCFiles
    End Enum

    Public Enum eOptionsAction
        Compiler
        Process
        Settings
    End Enum

    Public Enum eWindowAction
        Cascade 'Create the Cascade-Event
        TileVertical
        TileHorizontal
        CloseAll
        ArrangeIcons
    End Enum

    Public Enum eExAction
        Boot
        EnableTimer
    End Enum

    Public Enum eT11_T12System
        Gold
        Pro
    End Enum

    Public Enum eTypErstellung
        Compile
        MakeLib
        MakeBin
        Scan
        CreateCallTreeInfoFile
        CompileSimuLink
    End Enum

#End Region

    Public Delegate Sub Open_Example_Delegate(ByVal Text As String, ByVal Parameter As String)

#Region "Eventhandler"

#Region "Für z1 relevante Generelle EventHandler"
    ' Alpabetischer Befehlsindex
    Private Sub InstructionAlphabetToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstructionAlphabetToolStripMenuItem.Click
        ' Only GoldII and ProII open a help topic; for any other system this click does nothing,
        ' which matches HilfeMenues_einstellen disabling the item in that case.
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII 'Gold
                Hilfe_2Fenster("ADbasic_Gold2-Alpha_")
            Case FCompilerOptions.eADwinSystem.ProII 'PRO
                Hilfe_2Fenster("ADbasic_Pro-Alpha_")
        End Select
    End Sub
    ' Befehlsindex nach Themen
    Private Sub InstructionByTopicToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles InstructionByTopicToolStripMenuItem.Click
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII 'Gold
                Hilfe_2Fenster("ADbasic_Gold2-Thema_")
            Case FCompilerOptions.eADwinSystem.ProII 'PRO
                Hilfe_2Fenster("ADbasic_Pro-Thema_")
        End Select
    End Sub

    Private Sub ModulListToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ModulListToolStripMenuItem.Click
        ' The module overview exists only for ProII; for GoldII the item is disabled by
        ' HilfeMenues_einstellen, so this Select has no other branch.
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.ProII
                Hilfe_2Fenster("ADbasic_Pro-ModulUebers_")
        End Select
    End Sub

    ''' <summary>
    ''' Sets the help menu items for the current ADwinSystem; it has to run again whenever that
    ''' setting changes, or the enabled items no longer match what the click handlers can open.
    ''' </summary>
    Public Sub HilfeMenues_einstellen()
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII 'Gold
                Me.InstructionAlphabetToolStripMenuItem.Enabled = True
                Me.InstructionByTopicToolStripMenuItem.Enabled = True
                Me.ModulListToolStripMenuItem.Enabled = False
            Case FCompilerOptions.eADwinSystem.ProII 'PRO
                Me.InstructionAlphabetToolStripMenuItem.Enabled = True
                Me.InstructionByTopicToolStripMenuItem.Enabled = True
                Me.ModulListToolStripMenuItem.Enabled = True
            Case Else
                Me.InstructionAlphabetToolStripMenuItem.Enabled = False
                Me.InstructionByTopicToolStripMenuItem.Enabled = False
                Me.ModulListToolStripMenuItem.Enabled = False
        End Select
    End Sub

    'Views
    Private Sub MenuItemStandardToolbar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemStandardToolbar.CheckedChanged
        ' Each view toggle makes the toolbar's visibility follow the menu item's Checked state, so
        ' the check mark and the bar cannot drift apart.
        Me.ToolStripStandard.Visible = Me.MenuItemStandardToolbar.Checked
    End Sub
    Private Sub MenuItemEditorToolbar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemEditorToolbar.CheckedChanged
        Me.ToolStripEditor.Visible = Me.MenuItemEditorToolbar.Checked
    End Sub
    Private Sub MenuItemStatusBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemStatusBar.CheckedChanged
        Me.StatusStrip.Visible = Me.MenuItemStatusBar.Checked
    End Sub
    Private Sub MenuItemADtoolsToolbar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemADtoolsToolbar.CheckedChanged
        Me.ToolStripADTools.Visible = Me.MenuItemADtoolsToolbar.Checked
    End Sub

    ' Optionsdialog
    Private Sub StatusStrip_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusStrip.MouseDoubleClick
        ' GetItemAt returns Nothing when the double-click lands on empty strip space; the empty
        ' first branch ignores that case.
        Dim Eintrag As Object = StatusStrip.GetItemAt(e.Location)
        If Eintrag Is Nothing Then
        ElseIf Eintrag Is ToolStripStatusLabelDeviceNo OrElse Eintrag Is ToolStripStatusLabelProzessor _
                                                                   OrElse Eintrag Is ToolStripStatusLabelSystem Then
            ' A double-click on any of the three device, processor or system labels opens the
            ' compiler options, where those values are set.
            Me.ActionOptionsCompiler.Execute()
        ElseIf Eintrag Is TSSLPos Then
            Me.ActionGotoLine.Execute()
        ElseIf Eintrag Is STDebug Then
            Me.ActionDebugDebugMode.Execute()
        End If
    End Sub
    Private Sub ScanToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScanToolStripMenuItem.Click
        FPar.Scanbutton_doClick()
    End Sub


#Region "Feedback"
    Sub FeedBack(ByVal ex As Exception)
        FFehler.FehlerReport(ex, Fensterinfos())
    End Sub
    Sub FeedBack(ByVal Text As String)
        FFehler.FehlerReport(Text, Fensterinfos())
    End Sub
#End Region

    ''' <summary>
    ''' Handles both Resize and LocationChanged, so the stored bounds follow both moving and
    ''' resizing.
    ''' </summary>
    Private Sub FHauptform_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize, _
                                                                                                       Me.LocationChanged
        ' Verschieben oder vergrössern
        If Me.WindowState <> FormWindowState.Minimized Then
            ' Minimized state is skipped so LastLocation and LastSize keep the last bounds from a
            ' normal or maximized window, not the minimized placeholder.
            LastLocation = Me.Location
            LastSize = Me.Size
        End If
    End Sub

    Public Function oberstes_Fenster() As Form
        ' Walks OpenForms from the last to the first, so the most recently opened visible form
        ' that is TopMost or modal is returned; with none, the main form is returned. Callers use
        ' it as the owner of message boxes so they appear above open dialogs.
        For i As Integer = My.Application.OpenForms.Count - 1 To 0 Step -1
            Dim Fenster As Form = My.Application.OpenForms(i)
            If Fenster.Visible And (Fenster.TopMost Or Fenster.Modal) Then
                Return Fenster
            End If
        Next
        Return Me
    End Function


    Private Sub ToolsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        ToolsMenusEinstellen()
    End Sub

#End Region

#End Region
#Region "Winlistendarstellung von Fenstern"
    ''' <summary>
    ''' Builds a plain-text report of all MDI children for error reports and the debug menu; the
    ''' active child is marked with " * " and the others get three spaces so the file names line up.
    ''' </summary>
    Function Fensterinfos() As String
        'Winlist mit Fensterliste
        Dim R As String = ">>> MDI-Windows <<<" & vbNewLine
        For Each Kind As FEditorFenster In Me.MdiChildren
            R &= vbNewLine & If(Kind Is Me.ActiveMdiChild, " * ", "   ") 'aktive Form markieren
            R &= "Visible = " & Kind.Visible.ToString & "  "
            R &= Kind.DateiInfo.DateiNameMitPfad & ControlChars.Cr
            ' Each include file found by the editor's parser is listed indented beneath its own
            ' file.
            For Each Eintrag As String In Kind.Parser.ArrayListIncludes
                R &= "      " & Eintrag & ControlChars.CrLf
            Next
        Next
        Return R
    End Function

    Private Sub FensterlisteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FensterlisteToolStripMenuItem.Click
        MessageBox.Show(oberstes_Fenster(), Fensterinfos(), "Debug info Fenster", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Resets the delay controls to a neutral state when no process delay can be shown.
    ''' </summary>
    Private Sub Disable_Delayanzeige()
        Me.ToolStripTextBoxProcessDelay.Enabled = False
        Me.ToolStripTextBoxProcessDelay.Text = ""
        Me.ToolStripLabelProcessDelay.Text = " Process - delay:"
        Me.ToolStripLabelProcessDelay.Enabled = False
        Me.ToolStripLabelFrequenz.Text = ""
    End Sub
    Private Sub Enable_Delayanzeige(ByVal Prozessnr As Integer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        ' While the user has the delay box selected, its text and read-only state are left alone
        ' so a refresh does not overwrite input; only the frequency label is updated.
        If Not Me.ToolStripTextBoxProcessDelay.Selected Then
            Me.ToolStripTextBoxProcessDelay.Enabled = True
            ' An externally triggered process has no delay to edit, so the box shows "Extern" and
            ' is read-only; otherwise the current Globaldelay of that process is shown and can be
            ' edited.
            If Daten.TriggerExtern(Prozessnr) Then
                Me.ToolStripTextBoxProcessDelay.Text = "Extern"
                Me.ToolStripTextBoxProcessDelay.ReadOnly = True
            Else
                Me.ToolStripTextBoxProcessDelay.Text = Daten.Globaldelay(Prozessnr).ToString
                Me.ToolStripTextBoxProcessDelay.ReadOnly = False
            End If
            Me.ToolStripLabelProcessDelay.Text = " Process " & Prozessnr.ToString & " delay:"
            Me.ToolStripLabelProcessDelay.Enabled = True
        End If
        Me.ToolStripLabelFrequenz.Text = Daten.FrequenzText(Prozessnr)
    End Sub

#End Region

#Region "Sprung zu Zeile"

    Private Sub FehlerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FehlerToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' Opens the file if needed and moves to a one-based line, recording the caret in the jump list
    ''' both before leaving and after arriving.
    ''' </summary>
    Sub JumpToLine(ByVal Datei As String, ByVal ZeileNr As Integer)
        'Merken in Sprungliste
        Sprung_Eintragen()
        Dim MyActiveEditor As FEditorFenster = Me.ActiveMdiEditorFenster
        ' Paths are compared case-insensitively; the file is opened only when it is neither the
        ' active editor nor already open and visible. A missing file ends the jump, with only the
        ' pre-jump entry recorded.
        If (MyActiveEditor Is Nothing OrElse Datei.ToUpper <> MyActiveEditor.DateiInfo.DateiNameMitPfad.ToUpper) AndAlso Not IstDieDateiBereitsOffenUndSIchtbar(Datei) Then
            If FileExists(Datei) Then
                neues_Editorfenster(Datei, True, False)
            Else
                Exit Sub
            End If
        End If
        ' Read again because opening a file may have changed the active editor.
        MyActiveEditor = Me.ActiveMdiEditorFenster
        If MyActiveEditor Is Nothing Then
            Exit Sub
        End If
        MyActiveEditor.SyntaxEdit.Focus()
        MyActiveEditor.SyntaxEdit.MoveToLine(ZeileNr - 1)
        'merken nach stoppen
        Sprung_Eintragen()
    End Sub

#End Region
#Region "Export Parameter-Dokument"


    Private Sub doRTFExport()
        ' Any exception from the export is caught and shown to the user in a message box.
        Try
            Me.ActiveMdiEditorFenster.Export_als_RTF()
        Catch ex As Exception
            MessageBox.Show(oberstes_Fenster(), ex.Message, "RTF export", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Exports the active document as RTF under its own file name and can then close the window; if
    ''' no editor is active, the resulting exception is shown in the same message box.
    ''' </summary>
    Private Sub doRTFExport_mit_gleichem_Dateinamen(ByVal Dokument_schliessen As Boolean)
        Try
            Dim Fenster As FEditorFenster = Me.ActiveMdiEditorFenster
            Fenster.Export_als_RTF_mit_gleichem_Dateinamen()
            If Dokument_schliessen Then
                ' Geaendert is cleared before Close so the window is closed as an unchanged
                ' document.
                Fenster.DateiInfo.Geaendert = False
                Fenster.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(oberstes_Fenster(), ex.Message, "RTF export", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub RTFExportToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RTFExportToolStripMenuItem.Click
        doRTFExport()
    End Sub

#End Region

#Region "FindText beim Sprung verwenden"

    Private Sub SuchSprungEintragen(ByVal sender As Object)
        Sprung_Eintragen()
    End Sub

#End Region

#Region "Sprungliste"

    ''' <summary>
    ''' Adds the active editor's file name, path and caret to the jump list; with no active editor
    ''' nothing is recorded.
    ''' </summary>
    Private Sub Sprung_Eintragen()
        Dim MyActiveEditor As FEditorFenster = Me.ActiveMdiEditorFenster
        If MyActiveEditor IsNot Nothing Then
            Dim Pp As Point = MyActiveEditor.SyntaxEdit.Position
            Sprungliste.ADD(MyActiveEditor.DateiInfo.Dateiname, MyActiveEditor.DateiInfo.Pfad, MyActiveEditor.DateiInfo.DateiNameMitPfad, Pp, MyActiveEditor)
        End If
    End Sub
    ''' <summary>
    ''' Unlike Sprung_Eintragen, this passes the position to Sprungliste.Merken instead of ADD;
    ''' Sprungliste_Gemerkte_Position_eintragen later calls Add_Merker.
    ''' </summary>
    Private Sub Sprung_Merken()
        Dim MyActiveEditor As FEditorFenster = Me.ActiveMdiEditorFenster
        If MyActiveEditor IsNot Nothing Then
            Dim Pp As Point = MyActiveEditor.SyntaxEdit.Position
            Sprungliste.Merken(MyActiveEditor.DateiInfo.Dateiname, MyActiveEditor.DateiInfo.Pfad, MyActiveEditor.DateiInfo.DateiNameMitPfad, Pp, MyActiveEditor)
        End If
    End Sub

    ''' <summary>
    ''' Restores a jump list entry: first looks among visible MDI children for the very window
    ''' stored in the entry, and only then falls back to the stored path.
    ''' </summary>
    Sub Springe(ByVal sender As Object, ByVal Ziel As cSprungliste.cSprungquelle)

        Dim EditorFenster As FEditorFenster = Nothing
        For Each Kind As FEditorFenster In Me.MdiChildren
            If Kind.Visible AndAlso Kind Is Ziel.Fenster Then
                EditorFenster = Kind
                Exit For
            End If
        Next
        If EditorFenster Is Nothing Then
            ' An entry without a path cannot be reopened from disk, so the jump is dropped when
            ' its window is gone.
            If Ziel.Pfad = "" Then
                Exit Sub
            End If
            ' If the check for an open, visible copy fails, the file is opened when it exists;
            ' otherwise the jump ends without any change.
            If Not IstDieDateiBereitsOffenUndSIchtbar(Ziel.DateiMitPfad, EditorFenster) Then
                If FileExists(Ziel.DateiMitPfad) Then
                    EditorFenster = neues_Editorfenster(Ziel.DateiMitPfad, True, False)
                Else
                    Exit Sub
                End If
            End If
        End If
        ' Acts only when a window reference was obtained through one of the paths above.
        If EditorFenster IsNot Nothing Then
            EditorFenster.Activate()
            ' Position is set after Activate so the stored caret point, not just the line, is
            ' restored in the window brought to the front.
            EditorFenster.SyntaxEdit.Position = Ziel.Position
            EditorFenster.SyntaxEdit.Focus()
        End If
    End Sub

#End Region
#Region "Sprungliste mit erweitertem Kontextmenu"


    ''' <summary>
    ''' These context-menu callbacks take only the sender and forward to the jump list helpers; the
    ''' remembered position is added as an entry only on a later Add_Merker call.
    ''' </summary>
    Sub Sprungliste_Position_merken(ByVal sender As Object)
        Sprung_Merken()
    End Sub
    Sub Sprungliste_Gemerkte_Position_eintragen(ByVal sender As Object)
        Sprungliste.Add_Merker()
    End Sub
    Sub Sprungliste_Position_eintragen(ByVal sender As Object)
        Sprung_Eintragen()
    End Sub

#End Region

#Region "Tasks"


    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub


#End Region


#Region "Statusleiste"

    ' Die Statusfelder zeigen Debug-Modus, Timing-Analyse und Stack-Test an: ist das Feld aktiv,
    ' ist die Option eingeschaltet. Die Menüpunkte im Debug-Menü folgen dem Feld.
    Private Sub STDebug_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles STDebug.EnabledChanged
        ' Guards against EnabledChanged firing while the action field is still Nothing.
        If ActionDebugDebugMode Is Nothing Then Exit Sub
        ' The label's Enabled state is the source; the Debug menu action's check mark follows it,
        ' and the tooltip text is updated to match.
        ActionDebugDebugMode.Checked = STDebug.Enabled
        STDebug.ToolTipText = If(STDebug.Enabled, "Debug mode on", "Debug mode off")
    End Sub

    Private Sub STTiming_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles STTiming.EnabledChanged
        ' Same pattern as debug mode: the timing label's Enabled state sets the timing analyser
        ' action's check mark and tooltip.
        If ActionDebugTimingAnalyser Is Nothing Then Exit Sub
        ActionDebugTimingAnalyser.Checked = STTiming.Enabled
        STTiming.ToolTipText = If(STTiming.Enabled, "Timing analyser on", "Timing analyser off")
    End Sub

    Private Sub STStackTest_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles STStackTest.EnabledChanged
        ' Same pattern for the stack test label and its action.
        If ActionStackTest Is Nothing Then Exit Sub
        ActionStackTest.Checked = STStackTest.Enabled
        STStackTest.ToolTipText = If(STStackTest.Enabled, "Stack test on", "Stack test off")
    End Sub

#End Region

#Region "Simulink"

    ''' <summary>
    ''' Any change of the Simulink toolbar check re-runs the setup of the Simulink controls instead
    ''' of toggling one bar directly.
    ''' </summary>
    Private Sub MIADsimToolbar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Simulink_Bedienelemente_einstellen()
    End Sub

#End Region

End Class
End Namespace
