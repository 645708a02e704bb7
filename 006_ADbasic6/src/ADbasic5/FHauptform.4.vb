' Handles the main window's menu and toolbar commands for options, build, file, project and device
' tools, and switches those commands on or off to match the current state. Each command reaches a
' do… handler that forwards the enum held in the action's Daten to a Select Case dispatcher.
' Several pieces of state are shared: FCompilerOptions (device use, device number, processor,
' module address), FProject.strAktuellesProjekt (empty means no project), LetzterPfad for dialogs,
' and clADwinTimer.ADwin as the device link. After that state changes, the …MenusEinstellen
' methods must run again, or the commands keep their old Enabled states. Batch builds and loads
' open project files in windows created with New FEditorFenster(False) and close them afterwards.
#Region "Imports"

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Xml.XPath

Imports QWhale.Editor
Imports QWhale.Syntax
Imports QWhale.Common

#End Region

Namespace ADbasic5

#Region "FHauptform"
    Partial Public Class FHauptform
        Inherits System.Windows.Forms.Form

#Region "Variablendefinition"

#End Region

#Region "Exaktionen-Einstellen"

        ''' <summary>
        ''' Every command that needs a connected device is switched off when the options say not to
        ''' use one, so Boot, timer, bootloader and bin loading cannot be started offline.
        ''' </summary>
        Private Sub ExActionsEinstellen()
            ActionBoot.Enabled = Not FCompilerOptions.blnDoNotUseDevice
            ActionEnableTimer.Enabled = Not FCompilerOptions.blnDoNotUseDevice

            ActionToolsBootloader.Enabled = Not FCompilerOptions.blnDoNotUseDevice
            ActionToolsLoadBinFile.Enabled = Not FCompilerOptions.blnDoNotUseDevice
        End Sub

#End Region

#Region "Toolaktionen Allgemein"

        ''' <summary>
        ''' Every do… handler follows this pattern: the ClassAction carries its enum value in Daten,
        ''' and the handler passes it straight to the matching dispatcher.
        ''' </summary>
        Private Sub doActionTools(ByVal sender As ClassAction, ByVal e As EventArgs)
            ToolsAktionen(sender.Daten)
        End Sub

#Region "Aktion - Öffnen Bootloader-Form [Tools]"

        ''' <summary>
        ''' Both tool commands first check that the device link is ready for the TiCo; if it is not,
        ''' nothing happens and no message is shown here.
        ''' </summary>
        Sub ToolsAktionen(ByVal Aktion As eToolsAction)
            Select Case Aktion
                Case eToolsAction.Bootloader
                    If ADwin_ist_fuer_Tico_initialisiert() Then
                        FBootloader.Execute()
                    End If
                Case eToolsAction.LoadBinFile
                    If ADwin_ist_fuer_Tico_initialisiert() Then
                        FBootloader.LoadBinFile()
                    End If
            End Select
        End Sub

#End Region

        Private Sub ToolsMenusEinstellen()
        End Sub

#End Region

#Region "ADTools einstellen [Options]"

        Private Sub doActionOptions(ByVal sender As ClassAction, ByVal e As EventArgs)
            OptionsAktionen(sender.Daten)
        End Sub

        ''' <summary>
        ''' Applies changed compiler options everywhere they matter. It sets the device number,
        ''' updates the editors' device system, refreshes processor settings, parser display and
        ''' status bar of each visible editor window, then re-enables menus, since Start/Stop and
        ''' the device tools depend on blnDoNotUseDevice.
        ''' </summary>
        Public Sub Geaenderte_CompilerOptions_setzen()
            Dim a As FEditorFenster

            clADwinTimer.ADwin.DeviceNo = FCompilerOptions.shtDeviceNo

            SetzeEditorADwinSystem()

            ' Only visible children are updated; hidden windows keep their old processor settings
            ' until they are refreshed some other way.
            For Each a In MdiChildren
                If a.Visible Then
                    FCompilerOptions.setzeProzessoreinstellung(a.SyntaxEdit)

                    a.Parser.Anzeige_Aktualisieren()
                    Console.WriteLine(a.DateiInfo.Dateiname)

                    a.DateiInfo.StatusBar_Aktualisieren()
                End If
            Next

            ' TiCo information is only read while the timer polls the device, because otherwise
            ' there is no active link to read from.
            If clADwinTimer.Timer_ist_an Then
                Lese_TiCo_Info()
            End If

            ' Setting the device number again after Lese_TiCo_Info guarantees that the link uses
            ' the number from the options, whatever that call did to it.
            clADwinTimer.ADwin.DeviceNo = FCompilerOptions.shtDeviceNo

            Update_HeadStatus()

            HilfeMenues_einstellen()
            BuildMenusEinstellen()
            ToolsMenusEinstellen()
            ExActionsEinstellen()
        End Sub

        Sub OptionsAktionen(ByVal Aktion As eOptionsAction)
            Select Case Aktion
                Case eOptionsAction.Compiler
                    ' The current settings are saved before the dialog opens so that Cancel can
                    ' restore them; the dialog may change the option fields while it is open.
                    FCompilerOptions.Einstellungen_merken()

                    Dim e As DialogResult = FCompilerOptions.ShowDialog(oberstes_Fenster)

                    If e = Windows.Forms.DialogResult.OK Then
                        Geaenderte_CompilerOptions_setzen()
                    Else
                        FCompilerOptions.Einstellungen_Zuruecklesen()
                    End If
                Case eOptionsAction.Process
                    ' Library files get their own options dialog; every other file type, including
                    ' INC, gets the process options dialog. OptionsMenusEinstellen disables this
                    ' command for INC files and when no editor is open.
                    If Me.ActiveMdiEditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                        FLibOptions.Anzeigen(Me.ActiveMdiEditorFenster)
                    Else
                        FProcessOptions.Anzeigen(Me.ActiveMdiEditorFenster)
                    End If
                    ' Refreshed after either dialog because process settings such as the process
                    ' number appear in the head status.
                    Update_HeadStatus()
                Case eOptionsAction.Settings
                    Dim DialogErgebniss As System.Windows.Forms.DialogResult = FSettings.ShowDialog(Me.oberstes_Fenster())

                    If DialogErgebniss = Windows.Forms.DialogResult.OK Then
                        Dim a As FEditorFenster

                        ' Editor settings are applied to every MDI child, hidden ones included,
                        ' and FensterIstSichtbar tells the settings code whether the window is
                        ' visible.
                        For Each a In MdiChildren
                            FSettings.setzeEditoreinstellungen(a.SyntaxEdit, a.FensterIstSichtbar)
                        Next

                        ' Rebuilds the external tool entries in the toolbar and the Tools menu
                        ' from the settings just confirmed.
                        FSettings.ADTools_einstellen(Me.ToolStripADTools, Me.ToolsToolStripMenuItem, Me.ToolStripSeperatorAdtools)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' The Compiler and Settings dialogs are always available; Process needs an open editor
        ''' whose file is not an INC.
        ''' </summary>
        Private Sub OptionsMenusEinstellen()
            Dim EditorOffen As Boolean = Not ActiveMdiChild Is Nothing

            ActionOptionsCompiler.Enabled = True
            If EditorOffen Then
                ActionOptionsProcess.Enabled = Me.ActiveMdiEditorFenster.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.INC
            Else
                ActionOptionsProcess.Enabled = False
            End If

            ActionOptionsSettings.Enabled = True
        End Sub

#End Region

#Region "Bauaktionen"

        Private Sub doBuildAktionen(ByVal sender As ClassAction, ByVal e As EventArgs)
            BuildAktionen(sender.Daten)
        End Sub

        ''' <summary>
        ''' Clears the recorded Par/FPar usages in the parameter form, the scanner and the output
        ''' pane, then repaints the grid so no stale usage is shown before a new compile fills them
        ''' again.
        ''' </summary>
        Sub Alle_Par_FPAr_Benutzungen_Loeschen()
            FPar.Benutzung_loeschen(False)
            ParFParScan.Benutzung_Loeschen()
            UcAusgaben.ParameterScan.Loeschen()
            FPar.DgvParameter.Refresh()
        End Sub

        Sub BuildAktionen(ByVal Aktion As eBuildAction)
            Select Case Aktion
                Case eBuildAction.Compile
                    ' Usage data is cleared first so that the compile below rebuilds it from
                    ' scratch instead of adding to old entries.
                    Alle_Par_FPAr_Benutzungen_Loeschen()

                    Dim a As FEditorFenster = Me.ActiveMdiEditorFenster
                    ' Files that belong to the open project go through the TiCo build path; any
                    ' other file is built on its own.
                    If FProject.IstDieDateiImProjekt(a.DateiInfo.DateiNameMitPfad()) Then
                        TiCoBinDateiErstellen(a, eTypErstellung.Compile)
                    Else
                        BinDateiErstellen(a, True, eTypErstellung.Compile)
                    End If

                Case eBuildAction.MakeBin, eBuildAction.MakeLib
                    ' Both Make commands need a valid license and silently do nothing without one.
                    If Not FLizenz.MakeLizensOK Then Return

                    If ActiveMdiChild Is Nothing Then Exit Sub

                    Dim a As FEditorFenster = Me.ActiveMdiEditorFenster

                    ' Make Lib is offered for any file except INC, so a non-LIB file reaches this
                    ' point and the user gets a hint instead of a build.
                    If Aktion = eBuildAction.MakeLib Then
                        If a.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.LIB Then
                            InfoDialog(eInfo.Make_LIB_Hinweis)
                            Exit Sub
                        End If
                    End If

                    If Aktion = eBuildAction.MakeBin Then
                        If FProject.IstDieDateiImProjekt(a.DateiInfo.DateiNameMitPfad()) Then
                            TiCoBinDateiErstellen(a, eTypErstellung.MakeBin)
                        Else
                            BinDateiErstellen(a, True, eTypErstellung.MakeBin)
                        End If
                    Else
                        ' Libraries are always built on their own, even when the file belongs to
                        ' the project.
                        BinDateiErstellen(a, True, eTypErstellung.MakeLib)
                    End If

                Case eBuildAction.Start
                    Dim a As FEditorFenster = Me.ActiveMdiEditorFenster
                    ' Start and Stop act on the process number stored with the active file.
                    StartADwinProcess(a.DateiInfo.Processnumber)

                Case eBuildAction.Stopp
                    Dim a As FEditorFenster = Me.ActiveMdiEditorFenster
                    StopADwinProcess(a.DateiInfo.Processnumber)

                Case eBuildAction.Reset
                    ' Resets the TiCo by loading a reset binary from the resources into the module
                    ' at the configured address; TiCo number "1" picks the first image and every
                    ' other value picks the second.
                    If ADwin_ist_fuer_Tico_initialisiert() Then
                        Dim a As New ClassTiCo(clADwinTimer.ADwin)
                        a.ModulNr = FCompilerOptions.intModulAddress

                        If FCompilerOptions.TiCoNr = "1" Then
                            a.Load_Resource_Bin(My.Resources.TiCoReset1)
                        Else
                            a.Load_Resource_Bin(My.Resources.TiCoReset2)
                        End If
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Compile, Make Bin, Start and Stop are only offered for BAS files, and Start/Stop also
        ''' need device use to be allowed; Make Lib is offered for anything except INC and checks
        ''' the type itself when run.
        ''' </summary>
        Private Sub BuildMenusEinstellen()
            Dim fensteroffen As Boolean = Not ActiveMdiChild Is Nothing

            If fensteroffen Then
                Dim a As FEditorFenster = Me.ActiveMdiEditorFenster

                If FCompilerOptions.blnDoNotUseDevice Then
                    ActionStart.Enabled = False
                    ActionStopp.Enabled = False
                Else
                    ActionStart.Enabled = a.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS
                    ActionStopp.Enabled = a.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS
                End If

                ActionBuildCompile.Enabled = a.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS
                ActionBuildMakeBin.Enabled = a.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS
                ActionBuildMakeLib.Enabled = a.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.INC

            Else
                ActionBuildCompile.Enabled = False
                ActionBuildMakeBin.Enabled = False
                ActionBuildMakeLib.Enabled = False

                ActionStart.Enabled = False
                ActionStopp.Enabled = False
            End If
        End Sub

#End Region

#Region "File-Aktionen"

        Private Sub doFileAktionen(ByVal sender As ClassAction, ByVal e As EventArgs)
            FileAktionen(sender.Daten)
        End Sub

        Sub FileAktionen(ByVal Aktion As eFileAction)
            Select Case Aktion

                ' Opens an empty editor window; the meaning of the two flags is decided by
                ' neues_Editorfenster.
                Case eFileAction.[New]
                    neues_Editorfenster("", True, False)

                Case eFileAction.Open
                    Dim OpenDialog As New System.Windows.Forms.OpenFileDialog
                    OpenDialog.InitialDirectory = LetzterPfad

                    Dim projectExtension As String = ""
                    OpenDialog.Filter = "Bas-Files/Inc-Files/Project-File (*.bas;*.inc;*.tbp)|*.bas;*.inc;*.tbp"
                    projectExtension = ".tbp"

                    OpenDialog.Multiselect = True

                    Dim Erg As DialogResult = OpenDialog.ShowDialog(oberstes_Fenster)

                    If Erg = Windows.Forms.DialogResult.OK Then
                        Dim file As String

                        ' If any selected file has the .tbp extension (compared in lower case),
                        ' only the first such project is opened and every other selected file is
                        ' ignored. For example, picking a.bas and p.tbp opens only p.tbp.
                        For Each file In OpenDialog.FileNames
                            If System.IO.Path.GetExtension(file).ToLower = projectExtension Then
                                doProjekt_Oeffnen(file)
                                Exit Sub
                            End If
                        Next

                        Dim Dateiname As String

                        ' Each file is opened by its type, so .bas and .inc files can be mixed in
                        ' one selection.
                        For Each Dateiname In OpenDialog.FileNames
                            FDatei.Datei_Typabhaengig_Oeffnen(Dateiname)
                        Next
                    End If


                Case eFileAction.Close
                    If ActiveMdiChild Is Nothing Then Exit Sub

                    ActiveMdiChild.Close()

                Case eFileAction.Save
                    If ActiveMdiChild Is Nothing Then Exit Sub

                    Dim Fenster As FEditorFenster = Me.ActiveMdiEditorFenster

                    ' If the file on disk changed since it was loaded, the user chooses between
                    ' reloading it, which discards the editor contents, and saving over it. Any
                    ' other answer leaves both unchanged.
                    If Fenster.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        Select Case FDateiGeaendertDialog.Anzeigen(Fenster.DateiInfo.DateiNameMitPfad())
                            Case FDateiGeaendertDialog.eReturnwert.Laden
                                Fenster.DateiInfo.Datei_Laden(Fenster.DateiInfo.DateiNameMitPfad, False)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern
                                Speichern(Fenster)
                        End Select
                    Else
                        Speichern(Me.ActiveMdiEditorFenster)
                    End If

                Case eFileAction.SaveAs
                    If ActiveMdiChild Is Nothing Then Exit Sub

                    SpeichernAls(Me.ActiveMdiEditorFenster)
                    ' The active child is activated again after the Save As dialog so that focus
                    ' returns to the editor.
                    ActiveMdiChild.Activate()

                Case eFileAction.AddToProject
                    ' Needs an open project. A window that has never been saved has no path, so it
                    ' must go through Save As first; cancelling that dialog means nothing is
                    ' added.
                    If FProject.strAktuellesProjekt <> "" Then
                        Dim TmpFenster As FEditorFenster = Me.ActiveMdiEditorFenster
                        If Not TmpFenster Is Nothing Then
                            If TmpFenster.DateiInfo.Pfad = "" Then
                                If Not SpeichernAls(TmpFenster) Then
                                    Exit Sub
                                End If
                            End If

                            FProject.Addentry(TmpFenster)
                        End If
                    End If

                Case eFileAction.Print
                    Dim a As FEditorFenster = Me.ActiveMdiEditorFenster
                    ' The print dialog only offers printing the selection when the active editor
                    ' has selected text. Printing itself runs through the shared PrintEditFenster,
                    ' not the active window.
                    If a.SyntaxEdit.Selection.SelectedText <> "" Then
                        PrintEditFenster.SyntaxEdit.Printing.PrintDialog.AllowSelection = True
                    Else
                        PrintEditFenster.SyntaxEdit.Printing.PrintDialog.AllowSelection = False
                    End If
                    a = Nothing

                    PrintEditFenster.SyntaxEdit.Printing.PrintDialog.ShowHelp = False
                    Dim DialogErgebniss As System.Windows.Forms.DialogResult = PrintEditFenster.SyntaxEdit.Printing.ExecutePrintDialog(Me.oberstes_Fenster())
                    If DialogErgebniss = Windows.Forms.DialogResult.OK Then
                        doPrint(False)
                    End If
                Case eFileAction.PrintSofort
                    ' Prints at once without showing a dialog; doPrint(True) shows the preview
                    ' instead.
                    doPrint(False)
                Case eFileAction.PrintPreview
                    doPrint(True)
                Case eFileAction.PrinterSetup
                    PrintEditFenster.SyntaxEdit.Printing.ExecutePageSetupDialog(Me.oberstes_Fenster())

            End Select
        End Sub

        ''' <summary>
        ''' File commands that act on a window need an open editor; Add to Project also needs an
        ''' open project. Project commands are refreshed at the end because they share these menus.
        ''' </summary>
        Private Sub FileMenusEinstellen()
            Dim EditorOffen As Boolean = Not ActiveMdiChild Is Nothing
            Dim ProjektOffen As Boolean = FProject.strAktuellesProjekt <> ""

            ActionFileNew.Enabled = True
            ActionFileOpen.Enabled = True
            ActionFileClose.Enabled = EditorOffen
            ActionFileSave.Enabled = EditorOffen
            ActionFileSaveAs.Enabled = EditorOffen
            ActionFileAddToProject.Enabled = EditorOffen And ProjektOffen

            ActionFilePrint.Enabled = EditorOffen
            ActionFilePrinterSetup.Enabled = True
            ActionFilePrintPreview.Enabled = EditorOffen
            ActionFilePrinterSetup.Enabled = EditorOffen

            ProjectMenusEinstellen()
        End Sub

#End Region

#Region "Projekt Aktionen"

        Private Sub doProjectAktionen(ByVal sender As ClassAction, ByVal e As EventArgs)
            ProjectAktionen(sender.Daten)
        End Sub

        ''' <summary>
        ''' Remembers the project's folder so that the next open or save dialog starts there.
        ''' </summary>
        Sub doProjekt_Oeffnen(ByVal File As String)
            OpenProjectFile(File)
            LetzterPfad = System.IO.Path.GetDirectoryName(File)
        End Sub

        Sub ProjectAktionen(ByVal Aktion As eProjectAction)
            Select Case Aktion
                Case eProjectAction.[New]
                    FProject.NewProject()

                Case eProjectAction.Open
                    Dim OpenDialog As New OpenFileDialog
                    OpenDialog.InitialDirectory = LetzterPfad
                    OpenDialog.Filter = "Project-File (*.tbp)|*.tbp"

                    Dim Erg As DialogResult = OpenDialog.ShowDialog(oberstes_Fenster)

                    If Erg = Windows.Forms.DialogResult.OK Then
                        doProjekt_Oeffnen(OpenDialog.FileName)
                        ' Moves the main window back onto a visible screen area in case the
                        ' project restored a position outside it.
                        FormImSichtbarenBereich(Me)
                    End If

                Case eProjectAction.Close
                    FProject.CloseProject()

                Case eProjectAction.Save
                    ' An empty project name means no project is open; a single space is treated as
                    ' a project without a file name, so saving is routed to Save As.
                    If FProject.strAktuellesProjekt = "" Then
                        Exit Sub
                    End If

                    If FProject.strAktuellesProjekt = " " Then
                        ActionFileSaveProjectAs.Execute()
                    Else
                        FProject.SpeichereProjekt(Me, FProject.strAktuellesProjekt)
                    End If

                Case eProjectAction.SaveAs
                    If FProject.strAktuellesProjekt = "" Then
                        Exit Sub
                    End If

                    Dim SaveDialog As New System.Windows.Forms.SaveFileDialog
                    ' OverwritePrompt is off because overwriting is handled in the
                    ' SaveDialog_FileOk handler attached below.
                    SaveDialog.OverwritePrompt = False
                    AddHandler SaveDialog.FileOk, AddressOf SaveDialog_FileOk
                    SaveDialog.InitialDirectory = LetzterPfad

                    SaveDialog.Filter = "Project-File (*.tbp)|*.tbp"

                    ' A blank name (also the single space) gets a default from Programmname &
                    ' "Project". Otherwise the extension is removed: ChangeExtension("C:\p\x.tbp",
                    ' ".") gives "C:\p\x.", and removing the last character leaves "C:\p\x".
                    If FProject.strAktuellesProjekt.Trim = "" Then
                        SaveDialog.FileName = Programmname & "Project"
                    Else
                        SaveDialog.FileName = System.IO.Path.ChangeExtension(FProject.strAktuellesProjekt, ".")
                        If SaveDialog.FileName.Length > 0 Then
                            SaveDialog.FileName = SaveDialog.FileName.Remove(SaveDialog.FileName.Length - 1, 1)
                        End If
                    End If

                    Dim Erg As DialogResult = SaveDialog.ShowDialog(oberstes_Fenster)

                    If Erg = Windows.Forms.DialogResult.OK Then
                        Dim neueDatei As String = SaveDialog.FileName

                        ' The recent list and the last path are only updated when the project was
                        ' actually written.
                        If FProject.SpeichereProjekt(Me, neueDatei) Then
                            AddRecentProjectsEntry(neueDatei)
                            LetzterPfad = System.IO.Path.GetDirectoryName(neueDatei)
                        End If
                    End If
                Case eProjectAction.SaveAllFilesOfProject
                    Dim Fenster As FEditorFenster
                    ' Only visible windows whose file belongs to the project are considered.
                    ' Changes on disk are resolved the same way as in File Save, and otherwise a
                    ' window is saved only when its editor was modified. The project file itself
                    ' is saved last.
                    For Each Fenster In MdiChildren
                        If Fenster.Visible Then
                            If FProject.IstDieDateiImProjekt(Fenster.DateiInfo.DateiNameMitPfad()) Then
                                If Fenster.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                    Select Case FDateiGeaendertDialog.Anzeigen(Fenster.DateiInfo.DateiNameMitPfad())
                                        Case FDateiGeaendertDialog.eReturnwert.Laden
                                            Fenster.DateiInfo.Datei_Laden(Fenster.DateiInfo.DateiNameMitPfad, False)
                                        Case FDateiGeaendertDialog.eReturnwert.Speichern
                                            Speichern(Fenster)
                                    End Select
                                Else
                                    If Fenster.DateiInfo.Geaendert Then
                                        Speichern(Fenster)
                                    End If
                                End If
                            End If
                        End If
                    Next

                    ActionFileSaveProject.Execute()
                Case eProjectAction.MakeBinAll
                    If FLizenz.MakeLizensOK Then MakeBinAll(False)
                Case eProjectAction.MakeBinAllSelected
                    If FLizenz.MakeLizensOK Then MakeBinAll(True)
                Case eProjectAction.Settings
                    FProjectSettings.Anzeigen(FProject.ProjektEinstellungen)
                Case eProjectAction.CompileSelected
                    CompileSelected()
                Case eProjectAction.LoadSelected
                    LoadSelected()
            End Select

            ' Menus are refreshed after every project command, because most of them change whether
            ' a project is open. The early Exit Sub branches above skip this refresh.
            FileMenusEinstellen()
            ProjectMenusEinstellen()
        End Sub

        ''' <summary>
        ''' Loads the compiled binaries of the selected project entries into the device, stopping
        ''' each target process first. LIB and INC files are skipped; a cancelled stop ends the
        ''' whole run. CntGef counts loaded files, so a selection without any existing binary ends
        ''' with the "no files" message.
        ''' </summary>
        Private Sub LoadSelected()
            Dim CntGef As Integer = 0

            CompilerOutput_Loeschen()
            UcAusgaben.OutputFenster.NeueZeile("Load Selected Files into the ADwin System: ", True)

            Dim TmpFenster As FEditorFenster

            Dim commonBin As String
            Dim extension As String

            ' Maps a process number to the last character of the binary's extension: index 1..9
            ' gives '1'..'9', 10 gives '0', 11..15 give 'A'..'E', and 0 gives a space. A number
            ' above 15 is outside the array.
            Dim pNr() As Char = " 1234567890ABCDE".ToCharArray
            For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege

                If Not ProjektEintrag.LVI.Selected Then
                    Continue For
                End If

                ' Entries open in an editor use that window so unsaved state and type come from
                ' it; other entries must be existing .bas files and are loaded into a temporary
                ' hidden window that is closed again below.
                If Not ProjektEintrag.EditorFenster Is Nothing Then
                    If ProjektEintrag.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB _
                    OrElse ProjektEintrag.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then
                        Continue For
                    End If

                    TmpFenster = ProjektEintrag.EditorFenster
                Else
                    Dim BasFilename As String = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)

                    If Path.GetExtension(BasFilename).ToUpper <> ".BAS" Then
                        Continue For
                    End If

                    If Not FileExists(BasFilename) Then
                        Continue For
                    End If

                    TmpFenster = New FEditorFenster(False)
                    TmpFenster.Datei_Laden(BasFilename, True, True)

                    If TmpFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                        TmpFenster.Close()
                        Continue For
                    End If
                End If

                ' Builds the binary name from the processor in hex and the process character. For
                ' example, processor 11 and process 2 give ".TB2", so "C:\p\x.bas" becomes
                ' "C:\p\x.TB2".
                extension = ".T" & Hex(FCompilerOptions.intProcessor) & pNr(TmpFenster.DateiInfo.Processnumber)
                commonBin = Path.ChangeExtension(TmpFenster.DateiInfo.DateiNameMitPfad(), extension)

                ' The process must be stopped before a new binary is loaded into it; on Cancel
                ' only a temporary window is closed, never the user's own editor.
                If FStopAndWaitForStop.StopAndWait(TmpFenster.DateiInfo.Processnumber, clADwinTimer.ADwin) = Windows.Forms.DialogResult.Cancel Then
                    If ProjektEintrag.EditorFenster Is Nothing Then
                        TmpFenster.Close()
                    End If

                    Exit Sub
                End If

                If Not FileExists(commonBin) Then
                    UcAusgaben.OutputFenster.NeueZeile("File '" & commonBin & "' not found !", False)
                Else
                    clADwinTimer.ADwin.Load_Process(commonBin)
                    ' The timestamp shown is the file's last write time.
                    UcAusgaben.OutputFenster.NeueZeile("Load '" & commonBin & "'        ( " & File.GetLastWriteTime(commonBin).ToString & " )", False)
                    CntGef += 1

                    ' With autostart on, each loaded process is started right away and logged.
                    If FCompilerOptions.blnAutostart Then
                        StartADwinProcess(TmpFenster.DateiInfo.Processnumber)
                        UcAusgaben.OutputFenster.NeueZeile("Start '" & commonBin & "'", False)
                    End If

                End If

                ' Only temporary windows are closed; windows the user opened stay open.
                If ProjektEintrag.EditorFenster Is Nothing Then
                    TmpFenster.Close()
                End If
            Next

            If CntGef = 0 Then
                UcAusgaben.OutputFenster.NeueZeile(FehlerLoadSelected_NoFiles, True)
            End If

        End Sub

        ''' <summary>
        ''' Compiles the selected project entries in list order and stops at the first failed
        ''' compile, so later entries are not compiled after an error. Open windows are compiled as
        ''' they are, whatever their type; unopened entries must exist and have the .bas extension.
        ''' </summary>
        Private Sub CompileSelected()
            Dim CntGef As Integer = 0

            CompilerOutput_Loeschen()
            UcAusgaben.OutputFenster.NeueZeile("Compile Selected Files: ", True)

            Dim TmpFenster As FEditorFenster
            Dim Erg As Boolean

            For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                If Not ProjektEintrag.LVI.Selected Then Continue For

                If Not ProjektEintrag.EditorFenster Is Nothing Then
                    If Not BinDateiErstellen(ProjektEintrag.EditorFenster, False, eTypErstellung.Compile) Then
                        Exit Sub
                    End If

                    CntGef += 1
                Else
                    Dim BasFilename As String = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)

                    If Not FileExists(BasFilename) Then
                        Continue For
                    End If

                    If Path.GetExtension(BasFilename).ToUpper <> ".BAS" Then
                        Continue For
                    End If

                    TmpFenster = New FEditorFenster(False)
                    ' The file is loaded into a hidden temporary window, compiled, and closed
                    ' again before the result is checked, so the window is closed even on failure.
                    TmpFenster.Datei_Laden(BasFilename, False, True)
                    Erg = BinDateiErstellen(TmpFenster, False, eTypErstellung.Compile)
                    TmpFenster.Close()

                    If Not Erg Then
                        Exit Sub
                    End If

                    CntGef += 1
                End If
            Next

            If CntGef = 0 Then
                UcAusgaben.OutputFenster.NeueZeile(FehlerCompileSelected_NoFiles, True)
            End If
        End Sub

        ''' <summary>
        ''' Builds the whole project or only the selected entries. Pending changes are saved first,
        ''' and it stops if saving the BAS files fails. Build errors do not stop the run, and CntGef
        ''' counts attempted builds, not successful ones.
        ''' </summary>
        Private Sub MakeBinAll(ByVal NurSelected As Boolean)
            Dim CntGef As Integer = 0

            AlleFehler_Loeschen(True)
            CompilerOutput_Loeschen()

            Geaenderte_Includes_Speichern()
            If Not Geaenderte_BAS_Projektdateien_Speichern() Then Exit Sub
            Geaendertes_Projekt_Speichern()

            If NurSelected Then
                UcAusgaben.OutputFenster.NeueZeile(OutputMakeAllSelectedBinMeldung, True)
            Else
                UcAusgaben.OutputFenster.NeueZeile(OutputMakeAllBinMeldung, True)
            End If

            Dim File As String
            ' First pass: only files detected as LIB are built, so every library of the run is
            ' made before any program in the second pass.
            For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                If NurSelected And Not ProjektEintrag.LVI.Selected Then Continue For
                File = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)

                If Not FileExists(File) Then
                    Continue For
                End If

                If Path.GetExtension(File).ToUpper <> ".BAS" Then
                    Continue For
                End If

                Dim TmpFenster As New FEditorFenster(False)
                TmpFenster.Datei_Laden(File, False, True)

                If TmpFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    CntGef += 1
                    BinDateiErstellen(TmpFenster, False, eTypErstellung.MakeLib)
                End If

                TmpFenster.Close()
            Next

            ' Second pass: the same entries are loaded again, and only files detected as BAS
            ' programs are made into binaries; LIB files found here are skipped because the first
            ' pass already built them.
            For Each ProjektEintrag As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                If NurSelected And Not ProjektEintrag.LVI.Selected Then Continue For
                File = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)

                If Not FileExists(File) Then
                    Continue For
                End If

                If Path.GetExtension(File).ToUpper <> ".BAS" Then
                    Continue For
                End If

                Dim TmpFenster As New FEditorFenster(False)
                TmpFenster.Datei_Laden(File, True, True)

                If TmpFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                    CntGef += 1
                    BinDateiErstellen(TmpFenster, False, eTypErstellung.MakeBin)
                End If

                TmpFenster.Close()
            Next

            If CntGef = 0 Then
                UcAusgaben.OutputFenster.NeueZeile(FehlerMakeBinAll_NoFiles, True)
            End If
        End Sub

        ''' <summary>
        ''' Every project command except New and Open needs an open project, meaning a non-empty
        ''' strAktuellesProjekt (a single space counts as open).
        ''' </summary>
        Private Sub ProjectMenusEinstellen()
            Dim ProjektOffen As Boolean = FProject.strAktuellesProjekt <> ""

            ActionFileNewProject.Enabled = True
            ActionFileOpenProject.Enabled = True
            ActionFileCloseProject.Enabled = ProjektOffen
            ActionFileSaveProject.Enabled = ProjektOffen
            ActionOptionsProjectSettings.Enabled = ProjektOffen
            ActionFileSaveProjectAs.Enabled = ProjektOffen
            ActionFileSaveAllFilesOfProject.Enabled = ProjektOffen
        End Sub

#End Region

#Region "Editor-Aktionen"

        ''' <summary>
        ''' Editor commands are forwarded unchanged to EditorActions, which decides what each enum
        ''' value does.
        ''' </summary>
        Private Sub doActionEditor(ByVal sender As ClassAction, ByVal e As EventArgs)
            EditorActions(sender.Daten)
        End Sub

#End Region

    End Class
#End Region

End Namespace
