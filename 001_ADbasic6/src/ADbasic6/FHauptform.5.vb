' Implements the main form's project commands. One dispatcher turns each project action (new,
' open, save, save as, save all, build, load, settings, bootloader, Simulink demo) into calls on
' the project object, dialogs and editor windows, then refreshes the menu states. The build and
' load routines walk the project entries. They reuse an entry's editor window or load the file
' into a temporary hidden one, and they report through the output pane. A full build saves changed
' files first, then compiles libraries, then Simulink models, then programs. Simulink helpers
' patch generated import regions in BAS files and warn about stale libraries, and two routines
' step through bookmarks across all open editors.
Imports System.IO

Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Syntax
Imports QWhale.Editor.EditorHelper

Imports AlreVia.Driver

#If DEBUG Then
#End If

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form


#Region " Methoden "

#Region "Projektaktionen"

    'Laden, Speichern, Schließen von Projekten
    Public Sub ProjectAktionen(ByVal Aktion As eProjectAction)
        ' After the Select, every case falls through to the menu refresh, so the enabled states
        ' follow whatever the action changed, even a cancelled dialog; only the early returns in
        ' Save and SaveAs skip the refresh.
        Select Case Aktion
            Case eProjectAction.[New]
                FProject.NewProject()

            Case eProjectAction.Open
                ' FProject.PruefeGeandert runs before the file dialog. Once a file is chosen, the
                ' changed flag is cleared so that doProjekt_Oeffnen starts from an unmodified
                ' state.
                FProject.PruefeGeandert()
                Dim OpenDialog As New OpenFileDialog
                OpenDialog.InitialDirectory = LetzterPfad
                OpenDialog.Filter = "Project-File (*.abp)|*.abp"
                If OpenDialog.ShowDialog(oberstes_Fenster()) = System.Windows.Forms.DialogResult.OK Then
                    FProject.ProjektWurdeGeaendert = False
                    doProjekt_Oeffnen(OpenDialog.FileName)
                    FormImSichtbarenBereich(Me)
                End If

            Case eProjectAction.Close
                FProject.CloseProject()

            Case eProjectAction.Save
                ' An empty project name returns at once. A name of a single space is routed to
                ' Save As; any other name is written to its current path. The jump list is cleared
                ' after either save path.
                If FProject.strAktuellesProjekt = "" Then Return
                If FProject.strAktuellesProjekt = " " Then
                    ActionFileSaveProjectAs.Execute()
                Else
                    FProject.SpeichereProjekt(Me, FProject.strAktuellesProjekt)
                End If
                Sprungliste.Liste_Loeschen()

            Case eProjectAction.SaveAs
                If FProject.strAktuellesProjekt = "" Then Return
                Dim SaveDialog As New SaveFileDialog
                ' The dialog's own overwrite prompt is turned off, and FileOk is routed to
                ' SaveDialog_FileOk instead.
                SaveDialog.OverwritePrompt = False
                AddHandler SaveDialog.FileOk, AddressOf SaveDialog_FileOk
                SaveDialog.InitialDirectory = LetzterPfad
                SaveDialog.Filter = "Project-File (*.abp)|*.abp"
                ' Default file name: if the project name is only blanks, it is the first Simulink
                ' model name and folder, or the program name plus Project. Otherwise it is the
                ' current path without its extension.
                If FProject.strAktuellesProjekt.Trim = "" Then
                    If FProject.isSimulinkProjekt Then
                        SaveDialog.FileName = FProject.ersterSimulinkName
                        SaveDialog.InitialDirectory = FProject.ersterSimulinkPfad
                    Else
                        SaveDialog.FileName = Programmname & "Project"
                    End If
                Else
                    ' ChangeExtension with "." leaves a trailing dot, which the next line removes.
                    ' For example, C:\P\demo.abp becomes C:\P\demo. and then C:\P\demo.
                    SaveDialog.FileName = Path.ChangeExtension(FProject.strAktuellesProjekt, ".")
                    If SaveDialog.FileName.Length > 0 Then SaveDialog.FileName = SaveDialog.FileName.Remove(SaveDialog.FileName.Length - 1, 1)
                End If
                If SaveDialog.ShowDialog(oberstes_Fenster()) = System.Windows.Forms.DialogResult.OK Then
                    Dim ProjektDatei = SaveDialog.FileName
                    ' The recent-projects list and the remembered folder are updated only when the
                    ' save succeeds.
                    If FProject.SpeichereProjekt(Me, ProjektDatei) Then
                        AddRecentProjectsEntry(ProjektDatei)
                        LetzterPfad = Path.GetDirectoryName(ProjektDatei)
                    End If
                End If

            Case eProjectAction.SaveAllFilesOfProject
                ' Only visible editor windows whose file belongs to the project are considered. If
                ' a file changed on disk, the user chooses to reload or save it; otherwise it is
                ' saved only if modified. The project file itself is saved afterwards through the
                ' Save action.
                For Each ChildForm As FEditorFenster In MdiChildren
                    If ChildForm.Visible = False Then Continue For
                    If FProject.IstDieDateiImProjekt(ChildForm.DateiInfo.DateiNameMitPfad) Then    'Nur die Dateien, die auch im Projekt sind.
                        If ChildForm.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                            Select Case FDateiGeaendertDialog.Anzeigen(ChildForm.DateiInfo.DateiNameMitPfad)
                                Case FDateiGeaendertDialog.eReturnwert.Laden
                                    ChildForm.DateiInfo.Datei_Laden(ChildForm.DateiInfo.DateiNameMitPfad, False)
                                Case FDateiGeaendertDialog.eReturnwert.Speichern    'Speichern
                                    Speichern(ChildForm)
                            End Select
                        Else
                            If ChildForm.DateiInfo.Geaendert Then Speichern(ChildForm)
                        End If
                    End If
                Next
                ActionFileSaveProject.Execute()

            Case eProjectAction.MakeBinAll
                ' Both build variants require FLizenz.MakeLizensOK to be True. The flag chooses
                ' between all entries and only the selected ones.
                If FLizenz.MakeLizensOK Then MakeBinAll(False)

            Case eProjectAction.MakeBinAllSelected
                If FLizenz.MakeLizensOK Then MakeBinAll(True)

            Case eProjectAction.Settings
                ' New settings are persisted only if the settings dialog returns True, using the
                ' same single-space rule as Save.
                If FProjectSettings.Anzeigen(FProject.ProjektEinstellungen) Then
                    If FProject.strAktuellesProjekt = " " Then
                        ActionFileSaveProjectAs.Execute()
                    Else
                        FProject.SpeichereProjekt(Me, FProject.strAktuellesProjekt)
                    End If
                End If

            Case eProjectAction.CompileSelected
                CompileSelected()

            Case eProjectAction.LoadSelected
                LoadSelected(False)

            Case eProjectAction.ProgrammBootloader
                Dim Bo As New FADwinBootloader
                Bo.Anzeigen(clADwinTimer, True)

            Case eProjectAction.MakeSimulinkDemo
                ' Demo generation runs only on T12 targets and only for selected .RTW entries.
                ' Each entry gets a new untitled editor window, getModelDeclarations fills it with
                ' the Demo code, and then the add-to-project action runs on it.
                If istT12() Then
                    For Each ProjektEintrag In FProject.ClassProjektEintrag.OtherEintraege
                        If ProjektEintrag.LVI.Selected = False Then Continue For
                        If Path.GetExtension(ProjektEintrag.Dateiname).ToUpper <> ".RTW" Then Continue For
                        Dim cSL As New cCompileSimulink(UcAusgaben.OutputFenster)
                        UcAusgaben.OutputFenster.ZeilenLoeschen()
                        UcAusgaben.OutputFenster.NeueZeile("Creating ADbasic code file", False, True)
                        Dim FE = neues_Editorfenster("", True, False)
                        FE.Infos_Setzen(Path.GetFileNameWithoutExtension(ProjektEintrag.Dateiname))
                        DateiReiter_Erzeugen()

                        Dim RelativerPfad As String = ProjektEintrag.Relativer_DateiPfad(FProject.AktuellesProjekt)

                        ' Processor 12 selects the T12 variant; any other processor value selects
                        ' T121.
                        cSL.getModelDeclarations(ProjektEintrag, FCompilerOptions.ADwinSystem, If(FCompilerOptions.intProcessor = 12, cCompileSimulink.eProzessor.T12, cCompileSimulink.eProzessor.T121), cCompileSimulink.eBasAction.Demo, FE.SyntaxEdit, RelativerPfad)
                        ActionFileAddToProject.Execute()
                        Dim F = Me.ActiveMdiEditorFenster
                        If F IsNot Nothing Then
                            ' If the active editor still has no path after the add-to-project
                            ' action, it is discarded: its modified flag is cleared and then the
                            ' window is closed.
                            If F.DateiInfo.Pfad = "" Then
                                DirectCast(ActiveMdiChild, FEditorFenster).DateiInfo.Geaendert = False
                                DirectCast(ActiveMdiChild, FEditorFenster).Close()
                            End If
                        End If
                    Next
                End If

        End Select
        FileMenusEinstellen()
        ProjectMenusEinstellen()
    End Sub

    ''' <summary>
    ''' Re-patches every .BAS project file. An already open editor window is reused; otherwise one
    ''' is created with neues_Editorfenster. Windows that are not visible are saved to disk right
    ''' away, while visible ones keep their changes for the user to save.
    ''' </summary>
    Public Sub DoPatchSimulink()
        Dim FE As FEditorFenster = Nothing
        For Each Projektdatei In FProject.ClassProjektEintrag.ProjektEintraege
            If Path.GetExtension(Projektdatei.Dateiname).ToUpper <> ".BAS" Then Continue For    'nur BAS-Dateien
            Dim FP = Path.Combine(Projektdatei.Pfad, Projektdatei.Dateiname)
            If Not IstDieDateiBereitsOffen(FP, FE) Then FE = neues_Editorfenster(FP, False, False)
            Patch_Simulink(FE)
            If Not FE.Visible Then FE.Datei_Speichern()
        Next
    End Sub

    Public Sub Patch_Simulink(FE As FEditorFenster)
        ' The markers are upper-cased because each line is trimmed and upper-cased before
        ' comparison, which makes the match case-insensitive. Two marker pairs are accepted: the
        ' code_generation_import pair and the ADsim_import region pair.
        Dim StartRegion As String = "'#code_generation_import_start#".ToUpper
        Dim EndRegion As String = "'#code_generation_import_end#".ToUpper
        Dim RStart As String = "'<Region> ""ADsim_import".ToUpper
        Dim REnd As String = "'<Endregion>".ToUpper
        Dim StartZeile As Integer = -1
        Dim EndZeile As Integer = -1
        Dim i As Integer = 0
        Dim DateiName As String = ""
        Dim Processor As Integer = FCompilerOptions.intProcessor
        Dim ADwinSystem = FCompilerOptions.ADwinSystem
        ' The scan records the last start marker and the last IMPORT line, and it stops at the
        ' first end marker. An IMPORT line seen before the start marker also counts.
        For i = 0 To FE.SyntaxEdit.Lines.Count - 1
            Dim Zeile As String = FE.SyntaxEdit.Lines(i).Trim.ToUpper
            If Zeile.IndexOf(StartRegion) >= 0 Or Zeile.IndexOf(RStart) >= 0 Then
                StartZeile = i
            ElseIf Zeile.StartsWith("IMPORT ") Then
                DateiName = Zeile
            ElseIf Zeile.IndexOf(EndRegion) >= 0 Or Zeile.IndexOf(REnd) >= 0 Then
                EndZeile = i
                Exit For
            End If
        Next
        ' Patching needs a start marker before the end marker and an IMPORT line. The import is
        ' matched to an .RTW entry by library name: processor 12 expects Model.lic and processor
        ' 121 expects Model.1.lic, compared upper-case against the end of the import line. For
        ' example, Ctrl.rtw on processor 121 matches IMPORT C:\LIB\CTRL.1.LIC.
        If StartZeile > -1 And StartZeile < EndZeile And DateiName <> "" Then
            For Each ProjektEintrag In FProject.ClassProjektEintrag.OtherEintraege
                If Path.GetExtension(ProjektEintrag.Dateiname).ToUpper = ".RTW" Then
                    Dim LicFile As String = ""
                    If Processor = 12 Then LicFile = Path.ChangeExtension(ProjektEintrag.Dateiname, ".lic").ToUpper
                    If Processor = 121 Then LicFile = Path.ChangeExtension(ProjektEintrag.Dateiname, ".1.lic").ToUpper
                    If DateiName.EndsWith(LicFile) Then
                        Dim cSL As New cCompileSimulink(UcAusgaben.OutputFenster)
                        UcAusgaben.OutputFenster.ZeilenLoeschen()
                        UcAusgaben.OutputFenster.NeueZeile("Updating ADbasic code file: " & FE.DateiInfo.Dateiname, False, True)
                        Dim RelativerPfad As String = ProjektEintrag.Relativer_DateiPfad(FProject.AktuellesProjekt)
                        cSL.getModelDeclarations(ProjektEintrag, ADwinSystem, If(Processor = 12, cCompileSimulink.eProzessor.T12, cCompileSimulink.eProzessor.T121), cCompileSimulink.eBasAction.Patchen, FE.SyntaxEdit, RelativerPfad)
                        ' The editor is marked as modified after getModelDeclarations has
                        ' rewritten it in Patchen mode.
                        FE.DateiInfo.Geaendert = True
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the compiled binaries of the selected project entries (or all entries when Alle_Laden
    ''' is True) into the device. Entries with an editor window use that window. Others are loaded
    ''' into a temporary hidden window, which is closed at the end of the iteration or on cancel.
    ''' </summary>
    Private Sub LoadSelected(Optional ByVal Alle_Laden As Boolean = False)
        Try
            Dim Anzahl = 0
            CompilerOutput_Loeschen()
            UcAusgaben.OutputFenster.NeueZeile("Load Selected Files into the ADwin System: ", True, True)
            ' Lookup table for the last character of the binary extension: process number n picks
            ' character n. For example, 1 gives '1', 10 gives '0' and 11 gives 'A'; index 0 is a
            ' space.
            Dim ProNu() As Char = " 1234567890ABCDE".ToCharArray
            For Each ProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                If ProjektEintrag.LVI.Selected = False And Alle_Laden = False Then Continue For
                Dim FE As FEditorFenster
                If ProjektEintrag.EditorFenster IsNot Nothing Then 'getestet 22.09.17
                    If ProjektEintrag.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                        Continue For    'LIB-Dateien überspringen, sind bereits geladen
                    End If
                    If ProjektEintrag.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then
                        Continue For    'INC-Dateien können nicht geladen werden
                    End If
                    FE = ProjektEintrag.EditorFenster
                Else
                    Dim ProjektdateiNameMitPfad = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
                    'Dieser Fall sollte jetzt nie mehr auftreten, da die Editorfenster immer beim ÖFfnen eines Projektes angelegt werden.
                    If Path.GetExtension(ProjektdateiNameMitPfad).ToUpper = ".BAS" Then     'nur BAS-Dateien
                        If FileExists(ProjektdateiNameMitPfad) Then
                            FE = New FEditorFenster(False)
                            FE.Datei_Laden(ProjektdateiNameMitPfad, True, True)
                            If FE.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                                FE.Close()
                                Continue For    'LIB-Dateien überspringen, sind bereits geladen
                            End If

                        Else
                            Continue For
                        End If
                    Else
                        Continue For
                    End If
                End If
                ' The extension is .T, then C1 for processor 121 or the processor number in hex,
                ' then the process character. For example, processor 12 with process 3 gives .TC3,
                ' and processor 121 with process 3 gives .TC13.
                Dim ProNu1 As String = ".T" & If(FCompilerOptions.intProcessor = 121, "C1", Hex(FCompilerOptions.intProcessor)) & ProNu(FE.DateiInfo.Processnumber)

                Dim Datei = Path.ChangeExtension(FE.DateiInfo.DateiNameMitPfad, ProNu1)

                ' The process is stopped before loading. If StopAndWait returns Cancel, the whole
                ' loop ends here: a temporary window is closed first, and the no-files message is
                ' skipped.
                If FStopAndWaitForStop.StopAndWait(CShort(FE.DateiInfo.Processnumber), clADwinTimer.ADwinDevice) = System.Windows.Forms.DialogResult.Cancel Then
                    If ProjektEintrag.EditorFenster Is Nothing Then FE.Close()
                    Return
                End If

                ' A missing binary is reported and not counted. A loaded binary is counted and, if
                ' autostart is set, started right after loading.
                If Not FileExists(Datei) Then
                    UcAusgaben.OutputFenster.NeueZeile("File '" & Datei & "' not found !", False, True)
                Else
                    'Hier nicht prüfen, ob Prozeß schon geladen ist oder nicht
                    clADwinTimer.ADwinDevice.Processes.Load(Datei, 1)
                    ' The timestamp shown is the file's last write time.
                    UcAusgaben.OutputFenster.NeueZeile("Load '" & Datei & "'        ( " & File.GetLastWriteTime(Datei).ToString & " )", False, True)
                    Anzahl += 1
                    If FCompilerOptions.blnAutostart Then
                        StartADwinProcess(FE.DateiInfo.Processnumber)
                        UcAusgaben.OutputFenster.NeueZeile("Start '" & Datei & "'", False, True)
                    End If
                End If

                If ProjektEintrag.EditorFenster Is Nothing Then FE.Close()

            Next 'Next file in project
            ' Anzahl counts only files that were actually loaded, so this message appears when
            ' LIB, INC or missing files were all skipped.
            If Anzahl = 0 Then
                UcAusgaben.OutputFenster.NeueZeile(FehlerLoadSelected_NoFiles, True, True)
            End If
        Catch ex As ADwinSystemException
            ADwinFehlermeldung(ex, "Load", Me)
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Compiles the selected entries between PreBuild and PostBuild for the CS tag. A failing
    ''' PreBuild ends the routine before anything is compiled. The first failing compilation returns
    ''' at once, so PostBuild is not run.
    ''' </summary>
    Private Sub CompileSelected()
        Try
            Dim Anzahl = 0
            CompilerOutput_Loeschen()
            If FProject.PreBuild(UcAusgaben.OutputFenster, "CS") = False Then Exit Sub

            UcAusgaben.OutputFenster.NeueZeile("Compile Selected Files: ", True, True)
            For Each ProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                If ProjektEintrag.LVI.Selected = False Then Continue For
                ' Entries with an editor window are compiled from it, whatever their extension.
                ' Other entries must exist on disk and be .BAS files; each is loaded into a
                ' temporary window, which is closed after compiling, also on failure.
                If ProjektEintrag.EditorFenster IsNot Nothing Then
                    If BinDateiErstellen(ProjektEintrag.EditorFenster, False, FHauptform.eTypErstellung.Compile, False) = False Then Return
                    Anzahl += 1
                Else
                    Dim ProjektdateiNameMitPfad = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
                    If FileExists(ProjektdateiNameMitPfad) = False Then Continue For
                    If Path.GetExtension(ProjektdateiNameMitPfad).ToUpper = ".BAS" Then     'nur BAS-Dateien

                        'Dieser Fall sollte jetzt nie mehr auftreten, da die Editorfenster immer beim ÖFfnen eines Projektes angelegt werden.

                        Dim F = New FEditorFenster(False)
                        F.Datei_Laden(ProjektdateiNameMitPfad, False, True)

                        If BinDateiErstellen(F, False, FHauptform.eTypErstellung.Compile, False) = False Then
                            F.Close()
                            Return
                        End If
                        F.Close()
                        Anzahl += 1
                    End If
                End If
            Next

            If Anzahl = 0 Then
                UcAusgaben.OutputFenster.NeueZeile(FehlerCompileSelected_NoFiles, True, True)
            End If

            FProject.PostBuild(UcAusgaben.OutputFenster, "CS")
        Catch ex As ADwinSystemException
            ADwinFehlermeldung(ex, "Compile", Me)
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' On T12 targets, warns about each .RTW entry whose library file is older than the model.
    ''' Entries are checked when they are not selected, or all of them when immer is True. A missing
    ''' library produces no warning.
    ''' </summary>
    Public Sub Pruefe_Simulink_RTW_zu_LIC(ByVal immer As Boolean)
        If istT12() Then
            For Each ProjektEintrag In FProject.ClassProjektEintrag.OtherEintraege
                If Path.GetExtension(ProjektEintrag.Dateiname).ToUpper = ".RTW" Then
                    If ProjektEintrag.LVI.Selected = False Or immer Then
                        Dim rtwFile = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
                        Dim FilenameOnly = Path.GetFileNameWithoutExtension(rtwFile)
                        ' The library is expected in a subfolder named after the model. For
                        ' example, C:\P\Ctrl.rtw is checked against C:\P\Ctrl\Ctrl.LIC.
                        Dim LicFile = Path.Combine(ProjektEintrag.Pfad, FilenameOnly & "\" & FilenameOnly & ".LIC")
                        If File.Exists(LicFile) Then
                            Dim LastRTWWrite = File.GetLastWriteTime(rtwFile)
                            Dim LastLICWrite = File.GetLastWriteTime(LicFile)
                            ' A CompareTo result above zero means the RTW file was written later
                            ' than the LIC file.
                            If LastRTWWrite.CompareTo(LastLICWrite) > 0 Then UcAusgaben.OutputFenster.NeueZeile("-> Warning: Library is older than the Simulink file. Library must be recompiled. File: " & rtwFile, False, True)

                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each pass loads entries fresh from disk into temporary hidden windows, so changed includes,
    ''' BAS files and the project are saved first. A failed BAS save ends the build before PreBuild
    ''' runs.
    ''' </summary>
    Private Sub MakeBinAll(ByVal NurSelected As Boolean)
        Dim AnzahlLIBs = 0
        AlleFehler_Loeschen(True) 'alte Fehler nicht löschen. Die PreVile Meldungen sollen beim Makebin Alle als erstes angezeigt werden.
        CompilerOutput_Loeschen()

        Geaenderte_Includes_Speichern() 'Speichern aller geänderten Include-Dateien

        If Not Geaenderte_BAS_Projektdateien_Speichern() Then Exit Sub 'Zunächst werden alle Fenster gespeichert, die dann bereits geladen werden können.

        Geaendertes_Projekt_Speichern() 'erst nach den Fenstern, die eventuellen Error-Ausgaben überschreiben könnten.

        ' PreBuild and PostBuild receive MSB for selected entries or MAB for all entries.
        If FProject.PreBuild(UcAusgaben.OutputFenster, If(NurSelected, "MSB", "MAB")) = False Then Exit Sub

        If NurSelected Then
            UcAusgaben.OutputFenster.NeueZeile(OutputMakeAllSelectedBinMeldung, True, True)
        Else
            UcAusgaben.OutputFenster.NeueZeile(OutputMakeAllBinMeldung, True, True)
        End If

        'Erst LIB-Dateien kompilieren.
        For Each ProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
            ' Missing files and non-.BAS entries are skipped. A failed LIB compilation does not
            ' stop the loop.
            If NurSelected And ProjektEintrag.LVI.Selected = False Then Continue For
            Dim ProjektdateiNameMitPfad = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
            If FileExists(ProjektdateiNameMitPfad) = False Then
                Continue For
            End If
            If Path.GetExtension(ProjektdateiNameMitPfad).ToUpper = ".BAS" Then     'nur BAS-Dateien

                Dim FE = New FEditorFenster(False)
                FE.Datei_Laden(ProjektdateiNameMitPfad, False, True)

                If FE.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    AnzahlLIBs += 1
                    If Not (BinDateiErstellen(FE, False, FHauptform.eTypErstellung.MakeLib, False)) Then
                    End If
                End If
                FE.Close()
            End If
        Next
        ' Second pass, on T12 only: cCompileSimulink builds each .RTW entry into a library, and
        ' this form handles its LicInfoNeuLaden and doCompile events. A hint window stays on top
        ' while MakeLib runs. If MakeLib fails, the routine returns at once, skipping the program
        ' pass and PostBuild.
        If istT12() Then
            For Each ProjektEintrag In FProject.ClassProjektEintrag.OtherEintraege
                If NurSelected And ProjektEintrag.LVI.Selected = False Then Continue For
                If Path.GetExtension(ProjektEintrag.Dateiname).ToUpper = ".RTW" Then

                    Debug.WriteLine("RTW")
                    Dim cSL As New cCompileSimulink(UcAusgaben.OutputFenster)
                    AddHandler cSL.LicInfoNeuLaden, AddressOf LicInfoNeuLaden
                    UcAusgaben.OutputFenster.NeueZeile("Make Simulink: " & ProjektEintrag.Dateiname, False, True)
                    AddHandler cSL.doCompile, AddressOf doCompile
                    'Zunächst wird der Start-Dialog angezeigt. Er stellt Informationen zur Verfügung.
                    Dim Hinweis As New FHinweis
                    Hinweis.TopMost = True
                    Hinweis.Anzeigen("Compile Simulink files...")
                    Dim LibOK = cSL.MakeLib(ProjektEintrag, FCompilerOptions.ADwinSystem, (If(FCompilerOptions.intProcessor = 12, "T12", "T121")), 1)
                    Hinweis.Close()
                    If LibOK = False Then
                        'MakeBin Abbrechen
                        Return
                    Else
                        AnzahlLIBs += 1
                        ' The success line appears only if the output pane holds no errors.
                        If Not UcAusgaben.OutputFenster.Fehler_vorhanden Then
                            UcAusgaben.OutputFenster.NeueZeile("Make Simulink successful!", False, True)
                            UcAusgaben.OutputFenster.NeueZeile("", False, True)
                        End If
                    End If
                End If
            Next
        End If


        ' The third pass compiles program files of type BAS or ADbasic4. Because of the pass
        ' order, libraries and Simulink libraries have already been built by this point.
        For Each ProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
            If NurSelected And ProjektEintrag.LVI.Selected = False Then Continue For
            Dim ProjektdateiNameMitPfad = Path.Combine(ProjektEintrag.Pfad, ProjektEintrag.Dateiname)
            If FileExists(ProjektdateiNameMitPfad) = False Then
                Continue For
            End If
            If Path.GetExtension(ProjektdateiNameMitPfad).ToUpper = ".BAS" Then     'nur BAS-Dateien

                Dim FE = New FEditorFenster(False)
                FE.Datei_Laden(ProjektdateiNameMitPfad, False, True)

                If FE.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Or FE.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4 Then
                    AnzahlLIBs += 1
                    If Not (BinDateiErstellen(FE, False, FHauptform.eTypErstellung.MakeBin, False)) Then
                    End If
                End If
                FE.Close()
            End If
        Next

        ' AnzahlLIBs counts LIBs, Simulink libraries and programs together, so this message
        ' appears only if none of the three passes handled a file.
        If AnzahlLIBs = 0 Then
            UcAusgaben.OutputFenster.NeueZeile(FehlerMakeBinAll_NoFiles, True, True)
        End If

        FProject.PostBuild(UcAusgaben.OutputFenster, If(NurSelected, "MSB", "MAB"))

    End Sub

    ''' <summary>
    ''' Event handler for cCompileSimulink.LicInfoNeuLaden: opens the given file in an editor
    ''' window. Any exception is caught here and does not propagate to the raising code.
    ''' </summary>
    Public Sub LicInfoNeuLaden(Datei As String)
        Try
            neues_Editorfenster(Datei, False, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Event handler for cCompileSimulink.doCompile: runs the T12 compiler on the given process and
    ''' returns the result to the raiser through the ByRef OK. Each compiler line is written
    ''' indented by two spaces, and the last argument is True only for the final line.
    ''' </summary>
    Public Sub doCompile(P As System.Diagnostics.Process, Meldung As String, ByRef OK As Boolean)
        Dim KompilierAusgabe = New List(Of String)
        OK = FCompiler.T12_Compiler_Aufrufen_Simulink(P, KompilierAusgabe, Meldung)
        FCompiler.Opacity = 1 'Erst im Editorfenster die Daten anzeigen, das Compilerfenster dann löschen. Sonst wird während des Compiliervorganges ein normales Compilerfenster angezeigt.

        For i = 0 To KompilierAusgabe.Count - 1
            UcAusgaben.OutputFenster.NeueZeile("  " & KompilierAusgabe(i), True, i = KompilierAusgabe.Count - 1)
        Next

        If OK = False Then
            UcAusgaben.OutputFenster.NeueZeile("Error: Compiling  Datei:   ", False, True)
        End If
    End Sub

    ''' <summary>
    ''' A project counts as loaded when its name is not empty. Bootloader programming also needs
    ''' processor 121. Both the bootloader and the load action also need device use to be allowed
    ''' (blnDoNotUseDevice False).
    ''' </summary>
    Private Sub ProjectMenusEinstellen()
        Dim Projekt_Geladen As Boolean = FProject.strAktuellesProjekt <> ""

        ActionFileNewProject.Enabled = True
        ActionFileOpenProject.Enabled = True
        ActionFileCloseProject.Enabled = Projekt_Geladen
        ActionFileSaveProject.Enabled = Projekt_Geladen
        ActionOptionsProjectSettings.Enabled = Projekt_Geladen
        ActionFileSaveProjectAs.Enabled = Projekt_Geladen
        ActionFileSaveAllFilesOfProject.Enabled = Projekt_Geladen
        ActionADsimAddBeginProject.Enabled = Projekt_Geladen
        ActionProjectProgramBootloader.Enabled = Projekt_Geladen And FCompilerOptions.intProcessor = 121 And Not FCompilerOptions.blnDoNotUseDevice
        ActionCompileFile.Enabled = Projekt_Geladen
        ActionMakeFile.Enabled = Projekt_Geladen
        ActionLoadFile.Enabled = Projekt_Geladen And Not FCompilerOptions.blnDoNotUseDevice
        ActionFileProjectMakeBinAll.Enabled = Projekt_Geladen
    End Sub

    ''' <summary>
    ''' The action's Daten carries the eEditorActions value that is passed on to EditorActions.
    ''' </summary>
    Private Sub doActionEditor(sender As ClassAction, e As EventArgs)
        EditorActions(CType(sender.Daten, eEditorActions))
    End Sub

    Private Sub NaechstesBookmark(SE As SyntaxEdit)
        Dim AktSE As SyntaxEdit = SE
        Dim z As Integer
        Dim Startzeile = AktSE.Source.Position.Y
        Do
            With AktSE.Source.BookMarks
                For z = 0 To .Count - 1
                    If .Item(z).Position.Y > Startzeile Then
                        AktSE.MoveToLine(.Item(z).Position.Y)
                        Return
                    End If
                Next
                GetNextSyntaxEdit(Nothing, AktSE, AktSE, ADbasicSearchDialog.eSearchTarget.AllOpenFiles, False)
                Startzeile = -1 'Anfang der Datei. Startzeile = Anfang, damit auch Bookmarks in der Startzeile noch gefunden werden.
                If AktSE Is SE And AktSE.Source.BookMarks.Count = 0 Then Return
                ' FoundText is called for an editor that has bookmarks before that editor is
                ' scanned in the next round.
                If AktSE.Source.BookMarks.Count > 0 Then FoundText(Nothing, AktSE)
            End With
        Loop
    End Sub

    ''' <summary>
    ''' Mirrors NaechstesBookmark: it scans the bookmarks from last to first for one above the
    ''' cursor line and moves backwards through the open editors.
    ''' </summary>
    Private Sub VorhergehendesBookmark(SE As SyntaxEdit)
        Dim AktSE As SyntaxEdit = SE
        Dim z As Integer
        Dim Startzeile = AktSE.Source.Position.Y
        Do
            With AktSE.Source.BookMarks
                For z = .Count - 1 To 0 Step -1
                    If .Item(z).Position.Y < Startzeile Then
                        AktSE.MoveToLine(.Item(z).Position.Y)
                        Return
                    End If
                Next
                GetNextSyntaxEdit(Nothing, AktSE, AktSE, ADbasicSearchDialog.eSearchTarget.AllOpenFiles, True)
                ' Starting past the last line lets a bookmark on the final line of the next editor
                ' be found.
                Startzeile = AktSE.Source.Lines.Count + 1
                If AktSE Is SE And AktSE.Source.BookMarks.Count = 0 Then Return
                If AktSE.Source.BookMarks.Count > 0 Then FoundText(Nothing, AktSE)
            End With
        Loop
    End Sub

#End Region


#End Region

End Class 'FHauptForm
End Namespace
