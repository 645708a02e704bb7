' Main MDI window of the editor: it builds shared helpers, wires tool windows and device-timer
' events on load, and keeps the file tabs, status bar and toolbars in step with whichever editor
' child is active. Saving goes through Speichern, which falls back to SpeichernAls for files with
' no path; SpeichernAls runs a save dialog whose FileOk handler forces the extension of the chosen
' filter. Search and jump requests from the output, to-do and declaration panes land here and are
' routed to the right child. Activating a child rebuilds the tab strip, which in turn refreshes
' the status bar, toolbar and file menus.
Imports System.IO
Imports ADbasic5.AlreVia
Namespace ADbasic5
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    Public Sub New()
        ' Helper objects are created before InitializeComponent. The device timer gets this form
        ' so its events can be raised back to it.
        ParFParScan = New ClassParFParScan
        clADwinTimer = New ClassADwinTimer(Me)
        frmLizenz = New FLizenz
        LastLocation = Location
        LastSize = Size
        _PrintEditFenster = Nothing
        ADbasicSearch = New ADbasicSearchDialog
        m_ChildFormNumber = 0
        InitializeComponent()
        Text = "TiCoBasic"
        ' The window shows in the taskbar only when neither hidden start nor RTF export-and-exit
        ' is requested; in either of those modes it stays invisible and minimized.
        If Not Unsichtbar_Starten And Not RTF_Export_und_exit Then
            ShowInTaskbar = True
        Else
            Me.Visible = False
            WindowState = FormWindowState.Minimized
        End If
    End Sub

    ''' <summary>
    ''' Handler for a closing editor child: it detaches the tab's MouseUp handler, removes the child
    ''' from the project window and disposes its tab, so no tab is left pointing at a closed window.
    ''' </summary>
    Private Sub FEditorFenster_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        Dim Child As FEditorFenster = CType(sender, FEditorFenster)
        RemoveHandler Child.Reiter.MouseUp, AddressOf Child_Wechsel_Click
        FProject.Fenster_austragen(Child)
        Child.Reiter.Dispose()
    End Sub

    ''' <summary>
    ''' Returns True only for an existing file whose detected type is TiCoBasic. A missing file
    ''' shows a not-found message and returns False, while an existing file of another type returns
    ''' False without a message.
    ''' </summary>
    Public Function istDatei_Fuer_diesen_Compiler(ByVal Datei As String) As Boolean
        If FileExists(Datei) Then
            If Bestimme_Dateityp(Datei) <> eDateityp.TiCoBasic Then
                Return False
            End If
        Else
            Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, Datei)
            Return False
        End If
        Return True
    End Function

    Public Sub OpenRecentFile(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The menu item's Tag is read as the full path, and the file is opened by its type.
        Dim Dateiname As String = CType(CType(sender, ToolStripMenuItem).Tag, String)
        FDatei.Datei_Typabhaengig_Oeffnen(Dateiname)
    End Sub

    Public Sub OpenRecentProject(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Dateiname As String = CType(CType(sender, ToolStripMenuItem).Tag, String)
        FDatei.Datei_Typabhaengig_Oeffnen(Dateiname)
        ' After a project opens, the main form is moved back into the visible screen area.
        FormImSichtbarenBereich(Me)
    End Sub

    ''' <summary>
    ''' FileOk handler: the extension is forced to match the chosen filter. The filter string
    ''' alternates description and pattern, so pattern N sits at index 2*N-1. For example,
    ''' FilterIndex 1 gives index 1, "*.bas"; dropping the first character leaves ".bas". Overwrite
    ''' confirmation is done here because the dialog's own prompt is turned off.
    ''' </summary>
    Private Sub SaveDialog_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        Dim std As SaveFileDialog = CType(sender, SaveFileDialog)
        Dim Filter() As String = std.Filter.Split(CChar("|"))
        Dim Endung As String = Filter(std.FilterIndex * 2 - 1)
        Endung = Endung.Remove(0, 1)
        std.FileName = IO.Path.ChangeExtension(std.FileName, Endung)
        If FileExists(std.FileName) Then
            If FrageDialog(eFrage.Existierende_Datei_Ueberschreiben, std.FileName) = Windows.Forms.DialogResult.No Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for a new name and type and saves the child under it. It returns True only on a
    ''' successful save; on cancel it returns False, and after a caught exception it falls through
    ''' with the Boolean default False. A successful save also updates recent files, tabs, the last
    ''' path and the MDI state.
    ''' </summary>
    Private Function SpeichernAls(ByRef Child As FEditorFenster) As Boolean
        If Child Is Nothing Then Return False
        Dim DateityEnum As ClassDateiInfo.eDateityp

        Try
            Dim SaveFileDialog As New SaveFileDialog
            AddHandler SaveFileDialog.FileOk, AddressOf SaveDialog_FileOk
            ' The built-in prompt is off because SaveDialog_FileOk checks for overwriting only
            ' after it has changed the extension.
            SaveFileDialog.OverwritePrompt = False
            SaveFileDialog.InitialDirectory = LetzterPfad
            SaveFileDialog.FileName = Path.ChangeExtension(Child.DateiInfo.Dateiname, ".")       'Das erzwingt:  kein Dateityp  und wahrscheinlich bedingungslosen umkehrschluss im SaveDialog-okPressed-Event
            ' ChangeExtension with "." leaves a trailing dot, for example "prog.bas" becomes
            ' "prog."; removing the last character gives a bare "prog". The length check skips
            ' this when the result is empty.
            If SaveFileDialog.FileName.Length > 0 Then SaveFileDialog.FileName = SaveFileDialog.FileName.Remove(SaveFileDialog.FileName.Length - 1, 1)
            SaveFileDialog.Filter = "Bas-File (*.bas)" & "|*.bas" _
                    & "|Inc-File (*.inc)" & "|*.inc" _
                    & "|Lib-File (*.bas)" & "|*.bas"
            ' A file with no path gets a suggested name built from its name and process number,
            ' for example "Neu" with process 3 becomes "Neu_Pr3". Otherwise the dialog starts in
            ' the file's own folder.
            If Child.DateiInfo.Pfad = "" Then
                SaveFileDialog.FileName = Child.DateiInfo.Dateiname & "_Pr" & Child.DateiInfo.Processnumber.ToString
            Else
                SaveFileDialog.InitialDirectory = Child.DateiInfo.Pfad
            End If
            ' Filter positions 1 to 3 correspond to BAS, INC and LIB. This mapping and the reverse
            ' one below must match the order of the Filter string.
            Select Case Child.DateiInfo.DateiTyp
                Case ClassDateiInfo.eDateityp.BAS
                    SaveFileDialog.FilterIndex = 1
                Case ClassDateiInfo.eDateityp.INC
                    SaveFileDialog.FilterIndex = 2
                Case ClassDateiInfo.eDateityp.LIB
                    SaveFileDialog.FilterIndex = 3
            End Select
            If SaveFileDialog.ShowDialog(oberstes_Fenster()) = DialogResult.OK Then
                Dim Name As String = SaveFileDialog.FileName
                Select Case SaveFileDialog.FilterIndex
                    Case 1
                        DateityEnum = ClassDateiInfo.eDateityp.BAS
                    Case 2
                        DateityEnum = ClassDateiInfo.eDateityp.INC
                    Case 3
                        DateityEnum = ClassDateiInfo.eDateityp.LIB
                End Select
                If Child.Datei_SpeichernAls(SaveFileDialog.FileName, DateityEnum, True) Then
                    AddRecentFilesEntry(SaveFileDialog.FileName)
                    DateiReiter_Erzeugen()
                    LetzterPfad = IO.Path.GetDirectoryName(SaveFileDialog.FileName)
                    MDIHatGewechselt()
                    Return True
                End If
            Else
                Return False
            End If
        Catch ex As Exception
            Fehlermeldung(ex)
        End Try
    End Function

    ''' <summary>
    ''' Saves in place when the child has a path, and otherwise goes through the save-as dialog. A
    ''' Nothing child yields False, because Nothing converts to the Boolean default.
    ''' </summary>
    Private Function Speichern(ByRef Child As FEditorFenster) As Boolean
        Try
            If Child Is Nothing Then Return Nothing
            If Child.DateiInfo.Pfad = "" Then
                Return SpeichernAls(Child)
            Else
                Return Child.Datei_Speichern()
            End If
        Catch ex As Exception
            Fehlermeldung(ex)
        End Try
    End Function

    Private Sub FProjectContextClick(ByVal Action As FProject.ContextAction)
        Select Case Action
            Case FProject.ContextAction.AddOpenFilesToProject
                ' Each visible editor is added to the project. Unsaved files without a path are
                ' first saved under a name, and they are skipped if that save is cancelled or
                ' fails.
                For Each f As FEditorFenster In MdiChildren
                    If f.Visible Then
                        If f.DateiInfo.Pfad = "" Then
                            If Not SpeichernAls(f) Then Continue For
                        End If
                        FProject.Addentry(f)
                    End If
                Next
            Case FProject.ContextAction.SaveAllFilesOfProject
                ActionFileSaveAllFilesOfProject.Execute()
            Case FProject.ContextAction.Open
                Dim Dateiname As String = FProject.SelectedDateiname
                ' The selected project file is opened only when it is not already open and
                ' visible.
                If Not IstDieDateiBereitsOffenUndSIchtbar(Dateiname) Then
                    FDatei.Datei_Typabhaengig_Oeffnen(Dateiname)
                End If
            Case FProject.ContextAction.SaveProject
                ActionFileSaveProject.Execute()
        End Select
    End Sub

    ''' <summary>
    ''' Only PAR-type parameters are written, and only to the module address set in the compiler
    ''' options. A value that CInt cannot convert throws, and the message is shown in a message box.
    ''' </summary>
    Private Sub Parameter_setzen(ByVal Wert As Object, ByVal Index As Int16, ByVal typ As FPar.eParameterTyp)
        Try
            If typ = FPar.eParameterTyp.PAR Then
                Dim TiCoAdwin As New ClassTiCo(Me.clADwinTimer.ADwin)
                TiCoAdwin.ModulNr = FCompilerOptions.intModulAddress
                TiCoAdwin.Set_Par_TiCo(Index, CInt(Wert))
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

    Private Sub FHauptform_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Editor_Toolbar_einstellen()
    End Sub

    Private Sub FHauptform_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        '-- SubClass für die ToolStripMenuItems erzeugen
        Actions_anlegen()
        MenuStrip.Renderer = New cADwinRendererMenu
        ContextMenuEditor.Renderer = New cADwinRendererMenu
        '-- Die Toolbutton für den Einsatz im Reiter klonen
        ClassExToolSTripButton.imageEnabled = ILReiter.Images.Item(0)
        ClassExToolSTripButton.imageDisabled = ILReiter.Images.Item(1)
        cADwinRendererKopf.OverFlowButton = ILReiter.Images.Item(2)

        Toolboxfenster_erzeugen()
        ' When no saved dock layout can be loaded from the registry, the default layout is
        ' applied.
        If classUcDockManager.LoadLayoutFromRegistry = False Then
            RestoreDefaultLayoutToolStripMenuItem_Click(Nothing, New EventArgs)
        End If
        FormImSichtbarenBereich(Me)
        ToolStripDateien.Renderer = New cADwinRendererKopf
        FProject.ContextMenuProject.Renderer = New cADwinRendererMenu
        GetRecentFiles()
        GetRecentProjects()
        Update_HeadStatus()
        ' The device number comes from the compiler options, and the device's own message output
        ' is switched off before timer events are subscribed.
        clADwinTimer.ADwin.DeviceNo = FCompilerOptions.shtDeviceNo
        clADwinTimer.ADwin.ShowMessages = False
        AddHandler Me.clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf Me.Timer_hat_sich_abgeschaltet
        AddHandler Me.clADwinTimer.Neue_Daten, AddressOf Me.Neue_ADwin_Daten
        AddHandler UcAusgaben.OutputFenster.MarkErrorLine, AddressOf JumpToErrorLine
        AddHandler UcAusgaben.ToDoFenster.JumpToToDo, AddressOf JumpToToDo
        AddHandler UcAusgaben.ParameterScan.JumpToLine, AddressOf JumpToLine
        AddHandler UcAusgaben.Declarations.JumpToLine, AddressOf JumpToLine
        HilfeMenues_einstellen()
        SetzeEditorADwinSystem()
        ToolsMenusEinstellen()
        ExActionsEinstellen()
    End Sub

    ''' <summary>
    ''' Called when a search hit lands in an editor: the child that owns that editor is activated,
    ''' unless it is already the active one.
    ''' </summary>
    Public Sub FoundText(ByVal Sender As Object, ByRef MySyntaxEdit As QWhale.Editor.SyntaxEdit)
        If ActiveMdiChild Is Nothing Then Exit Sub
        Dim EditorFenster As FEditorFenster = ActiveMdiEditorFenster()
        If EditorFenster.SyntaxEdit Is MySyntaxEdit Then Exit Sub
        For Each f As FEditorFenster In MdiChildren
            EditorFenster = CType(f, FEditorFenster)
            If EditorFenster.SyntaxEdit Is MySyntaxEdit Then
                EditorFenster.Activate()
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns in NextSyntaxEdit the editor in which the search continues. With no current editor
    ''' it returns the active child's editor. Across all open files, it moves one child forward or
    ''' backward, wrapping around and skipping hidden children. For any other target, or when the
    ''' current editor belongs to no child, it returns Nothing.
    ''' </summary>
    Public Sub GetNextSyntaxEdit(ByVal Sender As Object, ByRef NextSyntaxEdit As QWhale.Editor.SyntaxEdit, ByVal ActualSyntaxEdit As QWhale.Editor.SyntaxEdit, ByVal Target As ADbasicSearchDialog.eSearchTarget, ByVal Rueckwaerts As Boolean)
        Dim NextSEF As FEditorFenster
        Dim Found As Boolean
        Dim I As Int32, NextIndex As Int32 = -1
        NextSyntaxEdit = Nothing
        If ActualSyntaxEdit Is Nothing Then
            If ActiveMdiChild IsNot Nothing Then
                NextSyntaxEdit = ActiveMdiEditorFenster.SyntaxEdit
                Exit Sub
            Else
                Exit Sub
            End If
        Else
            Found = False
            NextSyntaxEdit = Nothing
            If Target = ADbasicSearchDialog.eSearchTarget.AllOpenFiles Then
                For I = 0 To Me.MdiChildren.Length - 1
                    NextSEF = CType(Me.MdiChildren(I), FEditorFenster)
                    If NextSEF.SyntaxEdit Is ActualSyntaxEdit Then
                        If Rueckwaerts Then NextIndex = I - 1 Else NextIndex = I + 1
                        Found = True
                        Exit For
                    End If
                Next
                If Found Then       'Jetzt den nächsten, sichtbaren Child finden
                    ' The loop tries at most MdiChildren.Length positions. For example, with 3
                    ' children and the current editor at index 2 searching forward, NextIndex 3
                    ' wraps to 0; if every child is hidden, NextSyntaxEdit stays Nothing.
                    For I = 0 To MdiChildren.Length - 1
                        If NextIndex >= MdiChildren.Length Then NextIndex = 0
                        If NextIndex < 0 Then NextIndex = MdiChildren.Length - 1
                        NextSEF = CType(MdiChildren(NextIndex), FEditorFenster)
                        If NextSEF.Visible Then
                            NextSyntaxEdit = NextSEF.SyntaxEdit
                            Exit Sub
                        End If
                        NextIndex += If(Rueckwaerts, -1, 1)
                    Next
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens or activates the file named in an output error line and marks that line. ZeileNr is
    ''' 1-based: the editor moves to ZeileNr-1, and a value of 0 or less moves nothing and marks
    ''' nothing.
    ''' </summary>
    Public Sub JumpToErrorLine(ByVal Datei As String, ByVal ZeileNr As Int32)
        If UcAusgaben.OutputFenster.InfoListe.Zeilen.Count <= 0 Then Exit Sub               'Nur wenn eine Zeile als Fehler markiert ist
        'Zunächst das Markerrechteck löschen, sobald das SyntaxEdit ein TextNotify erhält
        Dim EF As FEditorFenster
        For Each f As FEditorFenster In MdiChildren
            EF = CType(f, FEditorFenster)
            EF.Parser.Unmark_Errors()
        Next
        Dim Child As FEditorFenster = Nothing
        If ActiveMdiChild IsNot Nothing Then
            Child = ActiveMdiEditorFenster()
        End If
        If Child Is Nothing OrElse Datei.ToUpper <> Child.DateiInfo.DateiNameMitPfad.ToUpper Then   'Ist das offene Fenster das richtige oder muss die Datei neu geöffnet werden
            If FileExists(Datei) Then
                ' A file that already exists is opened in a new editor unless it is already open
                ' and visible. After this, the active child is taken to be that file.
                If Not IstDieDateiBereitsOffenUndSIchtbar(Datei) Then
                    neues_Editorfenster(Datei, True, False)
                End If
            Else        'Wenn die Datei nicht gefunden wird, auch nicht weitersuchen
                Exit Sub
            End If
        End If
        Child = ActiveMdiEditorFenster()
        Child.SyntaxEdit.Focus()                        'Das Fenster gehört bereits zum aktiven Child, muss aber noch den Fokus bekommen
        Child.SyntaxEdit.Source.BeginUpdate()
        Try
            ' The JumpToLine flag is set inside BeginUpdate/EndUpdate so that the move is reported
            ' as a jump when the update ends.
            Child.SyntaxEdit.Source.State = Child.SyntaxEdit.Source.State Or QWhale.Editor.TextSource.NotifyState.JumpToLine
            If ZeileNr > 0 Then Child.SyntaxEdit.MoveToLine(ZeileNr - 1)
        Finally
            Child.SyntaxEdit.Source.EndUpdate()
        End Try
        If ZeileNr > 0 Then Child.MarkError(ZeileNr)
    End Sub

    Public Sub JumpToToDo(ByVal Zeile As Integer)
        If ActiveMdiChild Is Nothing Then Exit Sub
        Dim Child As FEditorFenster = ActiveMdiEditorFenster()
        ' Zeile is 1-based and the editor line index is 0-based, so Zeile 1 moves to the first
        ' line.
        Child.SyntaxEdit.MoveToLine(Zeile - 1)
        Child.SyntaxEdit.Focus()
    End Sub

    ''' <summary>
    ''' Refreshes the compile action's text, the status labels for device, processor and system, the
    ''' print buttons and the timer check mark from the current compiler options.
    ''' </summary>
    Private Sub Update_HeadStatus()
        Dim ChildOnline As Boolean = Not ActiveMdiChild Is Nothing

        Dim Child As FEditorFenster = Nothing
        If ActiveMdiChild IsNot Nothing Then
            Child = ActiveMdiEditorFenster()
        End If
        If FCompilerOptions.blnAutostart And Not FCompilerOptions.blnDoNotUseDevice Then
            ActionBuildCompile.Neue_Einstellungen("Compile and Autostart", "Compile and Autostart", 33)
        Else
            ActionBuildCompile.Neue_Einstellungen("Compile", "Compile", 23)
        End If
        ' With the device turned off, the device label is cleared and the timer is stopped.
        ' Otherwise the number is shown in hexadecimal, for example 336 is shown as "150 Hex".
        If FCompilerOptions.blnDoNotUseDevice Then
            Me.ToolStripStatusLabelDeviceNo.Text = ""
            clADwinTimer.Timer_ist_an = False
        Else
            Me.ToolStripStatusLabelDeviceNo.Text = Hex(FCompilerOptions.shtDeviceNo) & " Hex"
        End If
        Me.ToolStripStatusLabelProzessor.Text = "T" & FCompilerOptions.intProcessor.ToString
        Me.ToolStripStatusLabelSystem.Text = FCompilerOptions.ComboBoxSystem.Text
        ' Only the ProII system adds the TiCo and module selections to the system label.
        If FCompilerOptions.ADwinSystem = ADbasic5.FCompilerOptions.eADwinSystem.ProII Then
            Me.ToolStripStatusLabelSystem.ToolTipText = "System, TiCo and Module Address"
            Me.ToolStripStatusLabelSystem.Text &= "  " & FCompilerOptions.ComboBoxTiCo.Text
            Me.ToolStripStatusLabelSystem.Text &= "  " & FCompilerOptions.ComboBoxModul.Text
        Else
            Me.ToolStripStatusLabelSystem.ToolTipText = "System"
        End If
        If clADwinTimer.Timer_ist_an = False Then Disable_Delayanzeige()

        PrintToolStripButton.Enabled = ChildOnline
        PrintPreviewToolStripButton.Enabled = ChildOnline

        ActionEnableTimer.Checked = clADwinTimer.Timer_ist_an

    End Sub

    ''' <summary>
    ''' Timer data handler: delay information is shown only for an active BAS file whose process
    ''' number is reported as loaded. Every other case hides it.
    ''' </summary>
    Private Sub Neue_ADwin_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        If ActiveMdiChild Is Nothing = False Then
            Dim Child As FEditorFenster = ActiveMdiEditorFenster()
            If Child.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                Dim PN As Int32 = Child.DateiInfo.Processnumber
                If clADwinTimer.ADwinDaten.ProcessLoaded(PN) Then
                    Enable_Delayanzeige(PN, Daten)
                Else
                    Disable_Delayanzeige()
                End If
            Else
                Disable_Delayanzeige()
            End If
        Else
            Disable_Delayanzeige()
        End If

        ' A load of -1 is shown as "-". Values of 90 or more turn red, for example 89 is black and
        ' 90 is red.
        Me.ToolStripStatusLabelBusy.Text = If(Daten.Auslastung = -1, "-", Daten.Auslastung.ToString & "%")

        Me.ToolStripStatusLabelBusy.ForeColor = If(Daten.Auslastung < 90, Color.Black, Color.Red)
        ' Processors above T8 get separate memory fields. When DX memory is 0, the DX field shows
        ' SX memory and its caption changes to "SX:". Processors up to T8 show only the transputer
        ' memory.
        If FCompilerOptions.intProcessor > CInt(FCompilerOptions.eProzessortyp.T8) Then
            ' The format adds group separators, for example 1234567 becomes "1,234,567" with an
            ' English number format.
            Me.ToolStripStatusLabelPM.Text = Daten.Mem_PM.ToString("#,###,###,##0")
            If Daten.Mem_DX > 0 Then
                Me.ToolStripStatusLabelDX.Text = Daten.Mem_DX.ToString("#,###,###,##0")
                Me.ToolStripStatusLabelDXText.Text = "DX:"
            Else
                Me.ToolStripStatusLabelDX.Text = Daten.Mem_SX.ToString("#,###,###,##0")
                Me.ToolStripStatusLabelDXText.Text = "SX:"
            End If

            If Daten.Processor_Type = 12 Then 'Processor type >11 -> PRO System
                Me.ToolStripStatusLabelPM.Text &= " kB"
                Me.ToolStripStatusLabelDX.Text &= " kB"
                Me.ToolStripStatusLabelEM.Text = ""
                Me.ToolStripStatusLabelDM.Text = ""
            Else
                Me.ToolStripStatusLabelEM.Text = Daten.Mem_EM.ToString("#,###,###,##0")
                Me.ToolStripStatusLabelDM.Text = Daten.Mem_DM.ToString("#,###,###,##0")
            End If
        Else
            Me.ToolStripStatusLabelPM.Text = ""
            Me.ToolStripStatusLabelEM.Text = ""
            Me.ToolStripStatusLabelDM.Text = ""
            Me.ToolStripStatusLabelDX.Text = Daten.Mem_Transputer.ToString("#,###,###,##0")
        End If

    End Sub

    ''' <summary>
    ''' When the timer switches itself off, the load and memory fields are cleared and the head
    ''' status is rebuilt, which also clears the timer check mark.
    ''' </summary>
    Private Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
        Me.ToolStripStatusLabelBusy.Text = ""
        Me.ToolStripStatusLabelPM.Text = ""
        Me.ToolStripStatusLabelEM.Text = ""
        Me.ToolStripStatusLabelDM.Text = ""
        Me.ToolStripStatusLabelDX.Text = ""
        Update_HeadStatus()
    End Sub

    ''' <summary>
    ''' Loads the recent-files list into the submenu and attaches the open handler to every item
    ''' that is present afterwards.
    ''' </summary>
    Private Sub GetRecentFiles()
        Dim RecentFiles As New ClassRecentFiles(RecentFilesToolStripMenuItem, "File")
        Dim MenuItem As ToolStripMenuItem
        RecentFiles.ReadValues()
        For Each MenuItem In RecentFilesToolStripMenuItem.DropDownItems
            AddHandler MenuItem.Click, AddressOf OpenRecentFile
        Next

    End Sub

    ''' <summary>
    ''' Stores the name in the recent-files list through ClassRecentFiles, then attaches the open
    ''' handler to the submenu's items.
    ''' </summary>
    Public Sub AddRecentFilesEntry(ByVal Dateiname As String)
        Dim RecentFiles As New ClassRecentFiles(RecentFilesToolStripMenuItem, "File")
        Dim MenuItem As ToolStripMenuItem
        RecentFiles.WriteValues(Dateiname)
        For Each MenuItem In RecentFilesToolStripMenuItem.DropDownItems
            AddHandler MenuItem.Click, AddressOf OpenRecentFile
        Next
    End Sub

    Private Sub GetRecentProjects()
        Dim RecentProjects As New ClassRecentFiles(RecentProjectsToolStripMenuItem, "Project")
        Dim MenuItem As ToolStripMenuItem
        RecentProjects.ReadValues()
        For Each MenuItem In RecentProjectsToolStripMenuItem.DropDownItems
            AddHandler MenuItem.Click, AddressOf OpenRecentProject
        Next
    End Sub

    Public Sub AddRecentProjectsEntry(ByVal Dateiname As String)
        Dim RecentProjects As New ClassRecentFiles(RecentProjectsToolStripMenuItem, "Project")
        Dim MenuItem As ToolStripMenuItem
        RecentProjects.WriteValues(Dateiname)
        For Each MenuItem In RecentProjectsToolStripMenuItem.DropDownItems
            AddHandler MenuItem.Click, AddressOf OpenRecentProject
        Next
    End Sub

    ''' <summary>
    ''' Synchronises the file tab strip with the MDI children. First, tabs whose window is missing,
    ''' disposing or hidden are removed. Next, a tab is added for each visible child that has none.
    ''' Finally, the checked state and captions are refreshed.
    ''' </summary>
    Private Sub DateiReiter_Erzeugen()
        Dim MdiChild As FEditorFenster
        ' The loop runs backwards because removing an item shifts the indexes of the items that
        ' follow it.
        For I As Int32 = ToolStripDateien.Items.Count - 1 To 0 Step -1
            Dim ExToolStripButton As ClassExToolSTripButton = CType(ToolStripDateien.Items(I), ClassExToolSTripButton)
            If ExToolStripButton.Editorfenster IsNot Nothing Then
                If ExToolStripButton.Editorfenster.Disposing Then
                Else
                    If ExToolStripButton.Editorfenster.Visible Then Continue For
                End If
            End If
            ToolStripDateien.Items.Remove(ExToolStripButton)
            ExToolStripButton.Dispose()
        Next

        For Each MdiChild In Me.MdiChildren
            Try
                If MdiChild.Disposing Then Continue For
                If Not MdiChild.Visible Then Continue For
                Dim Neu As Boolean = True
                For Each ExToolStripButton As ClassExToolSTripButton In ToolStripDateien.Items
                    If ExToolStripButton.Editorfenster Is MdiChild Then             'Gibt es den Button schon?
                        Neu = False
                        Exit For
                    End If
                Next
                If Neu Then
                    Dim Button As New ClassExToolSTripButton(MdiChild)
                    If MdiChild Is ActiveMdiChild Then
                        Button.Checked = True
                    End If
                    AddHandler Button.MouseUp, AddressOf Child_Wechsel_Click
                    ToolStripDateien.Items.Add(Button)
                    ' The project membership flag is set only when the tab is created, using the
                    ' file's full path.
                    MdiChild.imProjekt = FProject.IstDieDateiImProjekt(MdiChild.DateiInfo.DateiNameMitPfad)
                End If
            Catch ex As Exception
            End Try
        Next
        For Each but As ClassExToolSTripButton In ToolStripDateien.Items
            but.Checked = but.Editorfenster Is ActiveMdiChild
            but.Update_ReiterText()
        Next
        For Each but As ClassExToolSTripButton In ToolStripDateien.Items
            If but.Checked Then
                ' A checked tab that sits in the overflow drop-down is moved to position 0 so that
                ' the active file's tab stays visible.
                If but.IsOnDropDown Then  'Wenn nach rechts verschoben, dann den ersten Button als aktiven Button 
                    ToolStripDateien.Items.Remove(but)
                    ToolStripDateien.Items.Insert(0, but)
                End If
                Exit For
            End If
        Next

        ' The status bar, editor toolbar and file menus are refreshed after every tab rebuild,
        ' because they depend on the active child.
        Update_HeadStatus()
        Editor_Toolbar_einstellen()
        FileMenusEinstellen()

    End Sub

    Private Sub Child_Wechsel_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim s As ClassExToolSTripButton = CType(sender, ClassExToolSTripButton)
        ' The tab may still be clicked during disposal; such a click is ignored so that a closing
        ' window is not activated.
        If s.Editorfenster.Disposing Then Exit Sub      'Ausstieg, wenn versehentlich ein disposeter Button angeklickt wurde  
        Me.ActivateMdiChild(CType(s.Editorfenster, Form))
        CType(sender, ClassExToolSTripButton).Editorfenster.Focus()
    End Sub

    ''' <summary>
    ''' Each child activation rebuilds the tabs first, then runs the MDI-change handling.
    ''' </summary>
    Private Sub FHauptform_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        DateiReiter_Erzeugen()
        MDIHatGewechselt()
    End Sub

    Private Sub Statusbar_Einstellen()
        If ActiveMdiChild IsNot Nothing Then
            Dim Child As FEditorFenster = ActiveMdiEditorFenster()
            ' Editor positions are 0-based and the display is 1-based, for example Y=0, X=4 is
            ' shown as " Ln 1, Col 5".
            Me.TSSLPos.Text = " Ln " & (Child.SyntaxEdit.Position.Y + 1).ToString & ", Col " & (Child.SyntaxEdit.Position.X + 1).ToString
        Else
            Me.TSSLPos.Text = ""
        End If
    End Sub

    Private Sub SyntaxEdit_SourceStateChanged(ByVal sender As Object, ByVal e As QWhale.Editor.NotifyEventArgs)
        ' NotifyState is a bit set: a position change updates the line/column label, and history
        ' or selection changes update the editor toolbar. Both can apply to a single event.
        If (e.State And CType(QWhale.Editor.TextSource.NotifyState.Position, QWhale.Editor.TextSource.NotifyState)) > 0 Then Statusbar_Einstellen()
        If (e.State And (QWhale.Editor.TextSource.NotifyState.History Or QWhale.Editor.TextSource.NotifyState.ChangeSelect)) > 0 Then
            Editor_Toolbar_einstellen()
        End If
    End Sub

    Private Sub SetzeEditorADwinSystem()
        Dim Sys As classSystemStruktur.eSystem
        ' The processor type is mapped to a system value; T11 is split by the selected system, so
        ' that GoldII gives Gold_T11 and any other system gives T11.
        Select Case FCompilerOptions.intProcessor
            Case FCompilerOptions.eProzessortyp.T2 : Sys = classSystemStruktur.eSystem.T2
            Case FCompilerOptions.eProzessortyp.T4 : Sys = classSystemStruktur.eSystem.T4
            Case FCompilerOptions.eProzessortyp.T5 : Sys = classSystemStruktur.eSystem.T5
            Case FCompilerOptions.eProzessortyp.T8 : Sys = classSystemStruktur.eSystem.T8
            Case FCompilerOptions.eProzessortyp.T9 : Sys = classSystemStruktur.eSystem.T9
            Case FCompilerOptions.eProzessortyp.T10 : Sys = classSystemStruktur.eSystem.T10
            Case FCompilerOptions.eProzessortyp.T11
                Select Case FCompilerOptions.ADwinSystem
                    Case FCompilerOptions.eADwinSystem.GoldII
                        Sys = classSystemStruktur.eSystem.Gold_T11
                    Case Else
                        Sys = classSystemStruktur.eSystem.T11
                End Select
            Case FCompilerOptions.eProzessortyp.T12 : Sys = classSystemStruktur.eSystem.Pro_T12
        End Select
        ' The parser is set to the TiCo system through the TiCo constants.
        AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.TiCo, classSystemStruktur.eSystem.TiCo)
    End Sub

End Class
End Namespace
