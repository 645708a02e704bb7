' Dispatches the main window's menu and toolbar commands (device boot and timer, tools, debug
' mode, options, build, file and project actions) and sets which of those commands are enabled.
' Each do… handler converts the Daten value of the raising ClassAction into the matching enum and
' calls the public …Aktionen method, so menu clicks and code reach the same logic. Timer enabling,
' the tools, compiling with a device and the TiCo reset first call
' ADwin_ist_fuer_Tico_initialisiert, which tests communication and the loaded process before
' anything is sent. State is shared through FCompilerOptions, FProject, clADwinTimer and
' LetzterPfad, and the …Einstellen methods re-read it to refresh enabled states after settings or
' documents change.
Imports AlreVia
Imports AlreVia.Driver
Imports System.ComponentModel
Imports System.IO.File
Imports System.IO
Imports System.IO.Path
Imports Microsoft.VisualBasic
Imports System
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Globalization
Imports System.Windows.Forms

Namespace ADbasic6
Partial Public Class FHauptform ' CodeDokumStart Hauptform (Variablendeklaration), CodeDokumStart globaleVariablen
    Inherits System.Windows.Forms.Form

    'CodeDokumStart ClassParFParScan
    'CodeDokumStart clADwinTimer
    'CodeDokumStart LetzterPfad
    'CodeDokumStart cSprungliste
    'CodeDokumStart Actions
    'CodeDokumStart FileNew
    'CodeDokumStart FileOpen
    'CodeDokumStart FileClose
    'CodeDokumStart FileSave

    'CodeDokumStart FileSaveAs
    'CodeDokumStart FileToProject

    'CodeDokumStart ProjektSchliessenste
    'CodeDokumStart FileSaveProjectAs

    'CodeDokumStart PrintAction
    'CodeDokumStart PrinterPreview
    'CodeDokumStart PrinterSetupAction
    'CodeDokumStart ActionBuildCompile
    'CodeDokumStart ActionBuildMakeBin
    'CodeDokumStart ActionBuildMakeLib
    'CodeDokumStart ActionOptionsCompiler
    'CodeDokumStart ActionOptionsProcess
    'CodeDokumStart ActionOptionsSettings
    'CodeDokumStart ActionToolsBootloader
    'CodeDokumStart ActionToolsLoadBinFile
    'CodeDokumStart ActionOptionsDebug
    'CodeDokumStart  ActionBoot
    'CodeDokumStart ActionTiCoReset
    'CodeDokumStart ActionOptionsTimer
    'CodeDokumStart ActionADbasicStart
    'CodeDokumStart ActionADbasicStopp
    'CodeDokumEnde

    'CodeDokumStart Boot
    Public Function ADwin_ist_fuer_Tico_initialisiert() As Boolean
        ' Returns True only when communication tests OK, process 13 reports neither of the two
        ' not-available states and, on GoldII or ProII systems, ClassTiCo confirms the loaded
        ' process matches that driver type. Callers abort their action on False, so this check
        ' must run before anything talks to the TiCo.
        Dim Status As AlreVia.Driver.CommunicationState
        ' Starts True and is cleared by either of the first two failing checks; it becomes the
        ' result unless the driver check returns early.
        Dim Aufgetreten = True
        Dim TiCoFalsch As Boolean = False
        ' Communication is tested first, and the ElseIf chain means the process table is only read
        ' from a device that answered OK.
        Status = clADwinTimer.ADwinDevice.TestCommunication
        If Status <> AlreVia.Driver.CommunicationState.CommunicationOK Then
            'Kommunikation ist nicht OK
            Aufgetreten = False
 ElseIf clADwinTimer.ADwinDevice.Processes(13).Info.Status = ProcessStatus.Not_AvailableGoldII OrElse clADwinTimer.ADwinDevice.Processes(13).Info.Status = ProcessStatus.Not_Available Then
            'PRozess ist nicht vorhanden
            Aufgetreten = False
        Else
            ' The driver type is only checked once the process exists; for any ADwinSystem other
            ' than GoldII or ProII, TiCoFalsch stays False and the function returns True.
            Dim clTiCo As New ClassTiCo(clADwinTimer.ADwinDevice, Me)
            If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.GoldII Then
                If TiCoFalsch = False Then
                    If clTiCo.istRichtigerProzess(ClassTiCo.eTreibertyp.Gold) = False Then TiCoFalsch = True
                End If
            ElseIf FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
                If TiCoFalsch = False Then
                    If clTiCo.istRichtigerProzess(ClassTiCo.eTreibertyp.Pro) = False Then TiCoFalsch = True
                End If
            End If
            ' A wrong driver returns here, before the Aufgetreten check below, so the user sees
            ' only the Falscher_TiCoTreiber message and not the second one as well.
            If TiCoFalsch = True Then
                Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
                Return False
            End If
        End If
        ' Communication and missing-process failures share this single message, shown once at the
        ' end.
        If Aufgetreten = False Then
            Fehlermeldung(eFehlermeldung.Nicht_Initialisert_fuer_TiCo, "")
        End If
        Return Aufgetreten
    End Function

  ''' <summary>
  ''' Builds a fresh ClassTiCo on the timer's device and reads the TiCo info into
  ''' clADwinTimer.ADwinDaten.
  ''' </summary>
  public Sub Lese_TiCo_Info () ' CodeDokuTeil Hauptform (Sub)
    Dim clTiCo As New ClassTiCo(clADwinTimer.ADwinDevice, Me)
    ' ModulNr is assigned before Tico_Info so the read uses the module address configured in the
    ' compiler options.
    clTiCo.ModulNr = FCompilerOptions.intModulAddress
    clTiCo.Tico_Info(clADwinTimer.ADwinDaten)
  end Sub

  ' **************************************************************************
  ' * Sub ExAktionen
  ' *
  ' **************************************************************************
  'CodeDokumStart ExActionen
  Public Sub ExAktionen(ByVal Aktion As eExAction) ' CodeDokuTeil Hauptform (Sub)
        Dim StringCode As String = ""

        Select Case Aktion
            ' The timer flag and its menu check are cleared before booting, so Timer_ist_an is
            ' False for the whole boot; both are set again only after Boot_Tico succeeds and
            ' stored errors are cleared.
            Case eExAction.Boot
                Try
                    clADwinTimer.Timer_ist_an = False
                    ActionEnableTimer.Checked = False
                    ' Refresh repaints the status strip immediately, because Boot_Tico runs
                    ' synchronously on this thread and the label would otherwise not update until
                    ' the boot ends.
                    ToolStripStatusLabel.Text = "ADwin is initializing"
                    StatusStrip.Refresh()
                    ' A failed boot leaves through Exit Sub with the timer still off and the
                    ' status text showing the failure.
                    If Boot_Tico() = False Then
                        ToolStripStatusLabel.Text = "ADwin is not initialized"
                        Exit Sub
                    End If
                    ToolStripStatusLabel.Text = "ADwin is initialized"
                    clADwinTimer.Fehler_Loeschen()
                    clADwinTimer.Timer_ist_an = True
                    ActionEnableTimer.Checked = True
                Catch ex As ADwinSystemException
                    ' A device exception also turns the network label red and puts the exception
                    ' message in its tooltip. Any other exception only updates the status text and
                    ' is reported through Fehlermeldung. In both cases the timer stays off.
                    ToolStripStatusLabel.Text = "ADwin is not initialized"
                    ADwinFehlermeldung(ex, "Boot " & StringCode, Me)
                    tslNetwork.Text = "Error"
                    tslNetwork.ToolTipText = ex.Message
                    tslNetwork.ForeColor = Color.Red
                Catch ex As Exception
                    ToolStripStatusLabel.Text = "ADwin is not initialized"
                    Fehlermeldung(ex, Me)
                End Try
            ' Toggles the timer. Only the switch from off to on is guarded: the device must pass
            ' the readiness check, and the TiCo info is read before the timer starts. Switching
            ' off needs no device access.
            Case eExAction.EnableTimer
                If ActionEnableTimer.Checked = False Then
                    If ADwin_ist_fuer_Tico_initialisiert() = False Then
                        Exit Sub
                    Else
                        Lese_TiCo_Info()
                    End If
                End If
                ' Timer_ist_an copies the menu check after the toggle, so the flag and the check
                ' always end up equal; the header status is then redrawn.
                ActionEnableTimer.Checked = Not (ActionEnableTimer.Checked)
                clADwinTimer.Timer_ist_an = ActionEnableTimer.Checked
                Update_HeadStatus()
        End Select
    End Sub

    ''' <summary>
    ''' Enables the five device-bound actions exactly when blnDoNotUseDevice is False.
    ''' ActionEnableTimer is among them, so the timer cannot be toggled in device-less mode.
    ''' </summary>
    Private Sub ExActionsEinstellen()
        ActionBoot.Enabled = Not (FCompilerOptions.blnDoNotUseDevice)
        ActionEnableTimer.Enabled = Not (FCompilerOptions.blnDoNotUseDevice)
        ActionToolsBootloader.Enabled = Not (FCompilerOptions.blnDoNotUseDevice)
        ActionToolsLoadBinFile.Enabled = Not (FCompilerOptions.blnDoNotUseDevice)
        ActionTiCoReset.Enabled = Not (FCompilerOptions.blnDoNotUseDevice)
    End Sub
    'CodeDokumStart ExActionsEinstellen


  ' **************************************************************************
  ' * Sub ToolsAktionen
  ' *
  ' **************************************************************************
    'CodeDokumStart ToolsActions
    Private Sub doActionTools(ByVal sender As ClassAction, ByVal e As System.EventArgs) ' CodeDokuTeil Hauptform (Sub)
        ' Daten holds the eToolsAction value as an integer; CInt passes it to ToolsAktionen, which
        ' takes the enum. The other do… handlers below follow the same pattern for their own
        ' enums.
        ToolsAktionen(CInt(sender.Daten))
    End Sub
    'CodeDokumStart ToolsAktionen
    Public Sub ToolsAktionen(ByVal Aktion As eToolsAction) ' CodeDokuTeil Hauptform (Sub)
        Select Case Aktion
            Case eToolsAction.Bootloader
                ' Both tools stop without further action when the device is not ready; the only
                ' feedback is the message from the readiness check.
                If ADwin_ist_fuer_Tico_initialisiert() = False Then Exit Sub
                FBootloader.Execute()
            Case eToolsAction.LoadBinFile
                If ADwin_ist_fuer_Tico_initialisiert() = False Then Exit Sub
                FBootloader.LoadBinFile()
         End Select
    End Sub
    'CodeDokumStart ToolsMenusEinstellen


    Private Sub ToolsMenusEinstellen()


    End Sub
    'CodeDokumStart DebugActions

    Private Sub doActionDebug(ByVal sender As ClassAction, ByVal e As System.EventArgs) ' CodeDokuTeil Hauptform (Sub)
        DebugAktionen(CInt(sender.Daten))
    End Sub
    ''' <summary>
    ''' Keeps the menu check and FCompilerOptions.Debug_Mode in step: the option is read back from
    ''' the check that was just set, then the header status is redrawn.
    ''' </summary>
    Public Sub SetDebugMode(ByVal Aktiv As Boolean)
        ActionDebugDebugMode.Checked = Aktiv
        FCompilerOptions.Debug_Mode = ActionDebugDebugMode.Checked
        Update_HeadStatus()
    End Sub


    Public Sub DebugAktionen(ByVal Aktion As eDebugAction) ' CodeDokuTeil Hauptform (Sub)

        Select Case Aktion
            Case eDebugAction.DebugMode
                ' Debug mode is a compiler option, so after toggling it the open project is
                ' checked for changed settings.
                SetDebugMode(Not (ActionDebugDebugMode.Checked))
                PruefeAufGeaenderteProjektEinstellungen()
       End Select
    End Sub
  'CodeDokumStart DebugMenusEinstellen
    Private Sub DebugMenusEinstellen()
        ' Sets only the menu check from the stored option; unlike SetDebugMode, it does not redraw
        ' the header status.
        ActionDebugDebugMode.Checked = FCompilerOptions.Debug_Mode
    End Sub

  ' **************************************************************************
  ' * Sub OptionsAktionen
  ' *
  ' **************************************************************************
  'CodeDokumStart OptionsActions
    Private Sub doActionOptions(ByVal sender As ClassAction, ByVal e As System.EventArgs) ' CodeDokuTeil Hauptform (Sub)
        OptionsAktionen(CInt(sender.Daten))
    End Sub

    ''' <summary>
    ''' Applies compiler options after the dialog is confirmed, then re-evaluates every menu group
    ''' so enabled states match the new device and system settings.
    ''' </summary>
    Public Sub Geaenderte_CompilerOptions_setzen()
        ' A device number of zero or below leaves the device's current number unchanged.
        If FCompilerOptions.shtDeviceNo > 0 Then clADwinTimer.ADwinDevice.DeviceNumber = FCompilerOptions.shtDeviceNo
        SetzeEditorADwinSystem()
        ' Only visible editors receive the new processor settings, a parser display refresh and a
        ' status bar refresh; hidden children are skipped.
        For Each ChildForm As FEditorFenster In Me.MdiChildren
            If ChildForm.Visible = True Then
                FCompilerOptions.setzeProzessoreinstellung(ChildForm.SyntaxEdit)
                ChildForm.Parser.Anzeige_Aktualisieren()
                Console.WriteLine(ChildForm.DateiInfo.Dateiname)
                ChildForm.DateiInfo.StatusBar_Aktualisieren()
            End If
        Next
        ' TiCo info is re-read only while the timer runs, because Lese_TiCo_Info uses the module
        ' address that may just have been changed.
        If clADwinTimer.Timer_ist_an = True Then Lese_TiCo_Info()
        Update_HeadStatus()
        HilfeMenues_einstellen()
        BuildMenusEinstellen()
            ToolsMenusEinstellen()
            ExActionsEinstellen()
        ProjectMenusEinstellen()
    End Sub

    'CodeDokumStart OptionsActions
    Public Sub OptionsAktionen(ByVal Aktion As eOptionsAction) ' CodeDokuTeil Hauptform (Sub)


        Select Case Aktion
            Case eOptionsAction.Compiler
                ' The current options are recorded before the dialog opens, so a cancelled dialog
                ' can restore them with Einstellungen_Zuruecklesen.
                FCompilerOptions.Einstellungen_merken()
                If FCompilerOptions.ShowDialog(oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                    Geaenderte_CompilerOptions_setzen()
                    PruefeAufGeaenderteProjektEinstellungen()

                Else
                    FCompilerOptions.Einstellungen_Zuruecklesen()
                End If
                ' Simulink controls are adjusted whether the dialog was confirmed or cancelled.
                Simulink_Bedienelemente_einstellen()
            Case eOptionsAction.Process
                ' LIB files open the library options and all other types open the process options;
                ' both receive the active editor. The action is only enabled when a non-INC
                ' document is active (see OptionsMenusEinstellen).
                If ActiveMdiEditorFenster(Me).DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    FLibOptions.Anzeigen(ActiveMdiEditorFenster(Me))

                Else
                    FProcessOptions.Anzeigen(ActiveMdiEditorFenster(Me))
                End If
                Update_HeadStatus()
            Case eOptionsAction.Settings
                ' On OK, the editor settings go to every MDI child, visible or not, and the
                ' external tools menu and toolbar entries are rebuilt.
                If FSettings.ShowDialog(oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                    For Each ChildForm As FEditorFenster In Me.MdiChildren
                        FSettings.setzeEditoreinstellungen(ChildForm.SyntaxEdit, ChildForm.FensterIstSichtbar)
                    Next
                    FSettings.ADTools_einstellen(ToolStripADTools, ToolsToolStripMenuItem, ToolStripSeperatorAdtools)
                End If
        End Select
    End Sub

    ' **************************************************************************
    ' * Sub OptionsMenusEinstellen
    ' *
    ' **************************************************************************
    Private Sub OptionsMenusEinstellen()
        ' Compiler options and settings stay available at all times; process options need an
        ' active document that is not an INC file.
        Dim blnHasDocument As Boolean = (Me.ActiveMdiChild IsNot Nothing)
        ActionOptionsCompiler.Enabled = True
        If blnHasDocument = True Then
            ActionOptionsProcess.Enabled = (ActiveMdiEditorFenster(Me).DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.INC)
        Else
            ActionOptionsProcess.Enabled = False
        End If
        ActionOptionsSettings.Enabled = True
    End Sub
  'CodeDokumStart BuildActions
    Private Sub doBuildAktionen(ByVal sender As ClassAction, ByVal e As System.EventArgs) ' CodeDokuTeil Hauptform (Sub)
        BuildAktionen(CInt(sender.Daten))
    End Sub

    ''' <summary>
    ''' Clears every recorded Par/FPar usage in FPar's grid, in the ParFParScan scanner and in the
    ''' output panel's parameter scan, then repaints the grid so old usage marks disappear.
    ''' </summary>
    Public Sub Alle_Par_FPAr_Benutzungen_Loeschen()
        FPar.Benutzung_loeschen(False)
        ParFParScan.Benutzung_Loeschen()
        UcAusgaben.ParameterScan.Loeschen()
        FPar.DgvParameter.Refresh()
    End Sub

    Public Sub BuildAktionen(ByVal Aktion As eBuildAction) ' CodeDokuTeil Hauptform (Sub)
        Select Case Aktion
            Case eBuildAction.Compile
                ' Usages are cleared before the device check, so they are gone even when the
                ' compile is then aborted.
                Alle_Par_FPAr_Benutzungen_Loeschen()
                ' In device-less mode, OrElse skips the readiness check completely. Files that
                ' belong to the open project are built through TiCoBinDateiErstellen, and all
                ' other files through BinDateiErstellen.
                If FCompilerOptions.blnDoNotUseDevice = True OrElse ADwin_ist_fuer_Tico_initialisiert() = True Then
                    Dim Editor As FEditorFenster = ActiveMdiEditorFenster(Me)
                    If FProject.IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad()) = True Then
                        TiCoBinDateiErstellen(Editor, eTypErstellung.Compile)
                    Else
                        BinDateiErstellen(Editor, True, eTypErstellung.Compile, False)
                    End If
                End If
            Case eBuildAction.MakeBin, eBuildAction.MakeLib

                ' Make Bin and Make Lib need a valid license and an active document; unlike
                ' Compile, no device readiness check is made here.
                If FLizenz.MakeLizensOK() = True Then
                    If ActiveMdiChild IsNot Nothing Then
                        Dim Editor As FEditorFenster = ActiveMdiEditorFenster(Me)
                        ' Make Lib on anything other than a LIB file only shows a hint and builds
                        ' nothing. Make Bin chooses the project or plain build path the same way
                        ' Compile does, and Make Lib always uses BinDateiErstellen.
                        If Aktion = eBuildAction.MakeLib AndAlso Editor.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.LIB Then
                            InfoDialog(eInfo.Make_LIB_Hinweis)
                            Exit Sub
                        End If
                        If Aktion = eBuildAction.MakeBin Then
                            If FProject.IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad()) = True Then
                                TiCoBinDateiErstellen(Editor, eTypErstellung.MakeBin)
                            Else
                                BinDateiErstellen(Editor, True, eTypErstellung.MakeBin, False)
                            End If
                        Else
                            BinDateiErstellen(Editor, True, eTypErstellung.MakeLib, False)
                        End If
                    End If
                End If
            ' Start and Stopp use the process number stored with the active file; their menu
            ' entries are enabled only for BAS files with a device in use.
            Case eBuildAction.Start
                Dim Editor As FEditorFenster = ActiveMdiEditorFenster(Me)
                StartADwinProcess(Editor.DateiInfo.Processnumber)
            Case eBuildAction.Stopp
                Dim Editor As FEditorFenster = ActiveMdiEditorFenster(Me)
                StopADwinProcess(Editor.DateiInfo.Processnumber)
            Case eBuildAction.Reset
                ' After the readiness check, a reset binary from the resources is loaded into the
                ' configured module: TiCoReset1 when TiCoNr is "1", TiCoReset2 for any other
                ' value.
                If ADwin_ist_fuer_Tico_initialisiert() = True Then
                    Dim TiCo As New ClassTiCo(clADwinTimer.ADwinDevice, Me)
                    TiCo.ModulNr = FCompilerOptions.intModulAddress
                    If FCompilerOptions.TiCoNr = "1" Then
                        TiCo.Load_Resource_Bin(My.Resources.TiCoReset1)
                    Else
                        TiCo.Load_Resource_Bin(My.Resources.TiCoReset2)
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Compile, Make Bin, Start and Stopp need a BAS file, and Start and Stopp also need a device
    ''' in use. With no document open, all five build actions are disabled.
    ''' </summary>
    Private Sub BuildMenusEinstellen()
        If ActiveMdiChild IsNot Nothing Then
            Dim Editor As FEditorFenster = ActiveMdiEditorFenster(Me)
            If FCompilerOptions.blnDoNotUseDevice Then
                ActionStart.Enabled = False
                ActionStopp.Enabled = False
            Else
                ActionStart.Enabled = (Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS)
                ActionStopp.Enabled = (Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS)
            End If
            ' Make Lib is enabled for every type except INC; BuildAktionen answers non-LIB files
            ' with a hint.
            ActionBuildCompile.Enabled = (Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS)
                ActionBuildMakeBin.Enabled = (Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS)
                ActionBuildMakeLib.Enabled = (Editor.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.INC)
        Else
            ActionBuildCompile.Enabled = False
            ActionBuildMakeBin.Enabled = False
            ActionBuildMakeLib.Enabled = False
            ActionStart.Enabled = False
            ActionStopp.Enabled = False
        End If
    End Sub
  ' CodeDokumStart FileActions
    Private Sub doFileAktionen(ByVal sender As ClassAction, ByVal e As System.EventArgs) ' CodeDokuTeil Hauptform (Sub)
        FileAktionen(CInt(sender.Daten))
    End Sub
  'CodeDokumStart FileDruckSeitenEinstellungen
    Private Sub DruckSeitenEinstellungen()
        ' Page setup works on PrintEditFenster's editor; after OK, only the four margins are
        ' copied into the printer's default page settings.
        With PrintEditFenster.SyntaxEdit.Printing
            .PrintDialog.UseEXDialog = True
            If .ExecutePageSetupDialog(oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                Dim tempMargin As Margins = .PageSetupDialog.PageSettings.Margins
                ' In metric regions each margin is increased by 0.5 and then multiplied by 2.54
                ' before it is stored, e.g. a left margin of 100 becomes CInt(100.5 * 2.54) =
                ' CInt(255.27) = 255. Other regions store the dialog values unchanged.
                If RegionInfo.CurrentRegion.IsMetric Then
                    tempMargin.Left = CInt((tempMargin.Left + 0.5) * 2.54)
                    tempMargin.Top = CInt((tempMargin.Top + 0.5) * 2.54)
                    tempMargin.Right = CInt((tempMargin.Right + 0.5) * 2.54)
                    tempMargin.Bottom = CInt((tempMargin.Bottom + 0.5) * 2.54)
                End If
                .PrinterSettings.DefaultPageSettings.Margins.Left = tempMargin.Left
                .PrinterSettings.DefaultPageSettings.Margins.Top = tempMargin.Top
                .PrinterSettings.DefaultPageSettings.Margins.Right = tempMargin.Right
                .PrinterSettings.DefaultPageSettings.Margins.Bottom = tempMargin.Bottom
                tempMargin = Nothing
            End If
        End With
    End Sub
    'CodeDokumStart FileActions
    Public Sub FileAktionen(ByVal Aktion As eFileAction) ' CodeDokuTeil Hauptform (Sub)
        Select Case Aktion
            Case eFileAction.New
                neues_Editorfenster("", True, False)
            Case eFileAction.Open
                Dim OFD As New System.Windows.Forms.OpenFileDialog
                OFD.InitialDirectory = LetzterPfad
                Dim ProjectFileEnding As String = ""
                OFD.Filter = "Bas-Files/Inc-Files/Project-File (*.bas;*.inc;*.tbp)|*.bas;*.inc;*.tbp"
                ProjectFileEnding = ".tbp"
                OFD.Multiselect = True
                ' Several files may be chosen; the filter offers bas, inc and tbp files together.
                If OFD.ShowDialog(oberstes_Fenster()) = DialogResult.OK Then
                    ' If any selected file has the .tbp extension (compared in lower case), the
                    ' first such file is opened as a project and the rest of the selection is
                    ' ignored. Otherwise each file is opened according to its type through FDatei.
                    For Each File As String In OFD.FileNames
                        If System.IO.Path.GetExtension(File).ToLower = ProjectFileEnding Then
                            doProjekt_Oeffnen(File)
                            Exit Sub
                        End If
                    Next
                    For Each File As String In OFD.FileNames
                        FDatei.Datei_Typabhaengig_Oeffnen(File)
                    Next
                End If
            Case eFileAction.Close
                If ActiveMdiChild IsNot Nothing Then ActiveMdiChild.Close()
            Case eFileAction.Save
                If Me.ActiveMdiChild Is Nothing Then Exit Sub
                Dim ActiveEditor As FEditorFenster = ActiveMdiEditorFenster(Me)
                ' If the file on disk changed since it was loaded, the user chooses: cancel,
                ' overwrite the disk file with the editor content, or load the disk version back
                ' into the editor without saving.
                If ActiveEditor.DateiInfo.Hat_sich_die_Quelldatei_geaendert() = True Then
                    Dim Rueckgabewert As FDateiGeaendertDialog.eReturnwert
                    Rueckgabewert = FDateiGeaendertDialog.Anzeigen(ActiveEditor.DateiInfo.DateiNameMitPfad)
                    Select Case Rueckgabewert
                        Case FDateiGeaendertDialog.eReturnwert.Abbrechen : Exit Sub
                        Case FDateiGeaendertDialog.eReturnwert.Speichern : Speichern(ActiveEditor)
                        Case FDateiGeaendertDialog.eReturnwert.Laden : ActiveEditor.DateiInfo.Datei_Laden(ActiveEditor.DateiInfo.DateiNameMitPfad, False)
                    End Select
                Else
                    Speichern(ActiveMdiEditorFenster(Me))
                End If
            Case eFileAction.SaveAs
                If ActiveMdiChild IsNot Nothing Then
                    SpeichernAls(ActiveMdiEditorFenster(Me))
                    ActiveMdiChild.Activate
                End If
            Case eFileAction.AddToProject
                ' Needs an open project. A file without a path first goes through SpeichernAls and
                ' is added only when that returns True; OrElse skips the dialog when a path
                ' already exists.
                If FProject.strAktuellesProjekt <> "" Then
                    Dim ActEditor As FEditorFenster = ActiveMdiEditorFenster(Me)
                    If ActEditor IsNot Nothing Then
                        If ActEditor.DateiInfo.Pfad <> "" OrElse SpeichernAls(ActEditor) = True Then
                            FProject.Addentry(ActEditor)
                        End If
                    End If
                End If
            Case eFileAction.Print
                ' The print dialog offers the Selection range only when the active editor has
                ' selected text, while the dialog and printing settings belong to
                ' PrintEditFenster's editor.
                If ActiveMdiEditorFenster(Me).SyntaxEdit.Selection.SelectedText <> "" Then
                    PrintEditFenster.SyntaxEdit.Printing.PrintDialog.AllowSelection = True
                Else
                    PrintEditFenster.SyntaxEdit.Printing.PrintDialog.AllowSelection = False
                End If

                PrintEditFenster.SyntaxEdit.Printing.PrintDialog.ShowHelp = False
                ' Print prints only after the dialog returns OK, PrintSofort prints without any
                ' dialog, and PrintPreview passes True to doPrint.
                If PrintEditFenster.SyntaxEdit.Printing.ExecutePrintDialog(oberstes_Fenster) = DialogResult.OK Then doPrint(False)
            Case eFileAction.PrintSofort
                doPrint(False)
            Case eFileAction.PrintPreview
                doPrint(True)
            Case eFileAction.PrinterSetup

                DruckSeitenEinstellungen()
        End Select
    End Sub

    Public Sub PruefeAufGeaenderteProjektEinstellungen()
        FProject.PruefeAufGeaenderteEinstellungen()
    End Sub
  'CodeDokumStart FileMenusEinstellen
    Private Sub FileMenusEinstellen()
        ' Add To Project needs both an open document and a non-empty project name, which this code
        ' treats as an open project.
        Dim blnHasDocument As Boolean = (Me.ActiveMdiChild IsNot Nothing)
        Dim blnProjektGeoeffnet As Boolean = (FProject.strAktuellesProjekt <> "")
        ActionFileNew.Enabled = True
            ActionFileOpen.Enabled = True
            ActionFileClose.Enabled = blnHasDocument
            ActionFileSave.Enabled = blnHasDocument
        ActionFileSaveAs.Enabled = blnHasDocument
        ActionFileAddToProject.Enabled = blnHasDocument And blnProjektGeoeffnet
        ActionFilePrint.Enabled = blnHasDocument
            ActionFilePrinterSetup.Enabled = True
            ActionFilePrintPreview.Enabled = blnHasDocument
            ActionFilePrinterSetup.Enabled = blnHasDocument
        ProjectMenusEinstellen()
    End Sub


  ' **************************************************************************
  ' * Sub ProjektAktionen
  ' *
  ' **************************************************************************
  'CodeDokumStart ProjectActions
    Private Sub doProjectAktionen(ByVal sender As ClassAction, ByVal e As System.EventArgs) ' CodeDokuTeil Hauptform (Sub)
        ProjectAktionen(CInt(sender.Daten))
    End Sub

    ''' <summary>
    ''' Opens the project, remembers its folder in LetzterPfad as the starting folder for later file
    ''' dialogs, and clears the jump list.
    ''' </summary>
    Public Sub doProjekt_Oeffnen(ByVal File As String)
        OpenProjectFile(File)
        LetzterPfad = System.IO.Path.GetDirectoryName(File)
        Sprungliste.Liste_Loeschen()
    End Sub

    Public Sub ProjectAktionen(ByVal Aktion As eProjectAction) ' CodeDokuTeil Hauptform (Sub)
        Select Case Aktion
            Case eProjectAction.New
                FProject.NewProject()
            Case eProjectAction.Open
                ' Changes to the current project are checked before the dialog. After a file is
                ' chosen, the changed flag is reset before the new project is loaded, and
                ' FormImSichtbarenBereich is then called on the main form.
                FProject.PruefeGeandert()
                Dim OFD As New System.Windows.Forms.OpenFileDialog
                OFD.InitialDirectory = LetzterPfad
                OFD.Filter = "Project-File (*.tbp)|*.tbp"
                If OFD.ShowDialog(oberstes_Fenster()) = DialogResult.OK Then
                    FProject.ProjektWurdeGeaendert = False
                    doProjekt_Oeffnen(OFD.FileName)
                    FormImSichtbarenBereich(Me)
                End If
            Case eProjectAction.Close
                FProject.CloseProject()

            ' An empty project name ends the action; a name of one space goes to Save Project As;
            ' any other name is saved in place. The jump list is cleared after either save path,
            ' but Exit Sub also skips the menu refresh at the end of this method.
            Case eProjectAction.Save
                If FProject.strAktuellesProjekt = "" Then
                    Exit Sub
                ElseIf FProject.strAktuellesProjekt = " " Then
                    ActionFileSaveProjectAs.Execute()
                Else
                    FProject.SpeichereProjekt(Me, FProject.strAktuellesProjekt)
                End If
                Sprungliste.Liste_Loeschen()
            Case eProjectAction.SaveAs
                If FProject.strAktuellesProjekt = "" Then Exit Sub
                Dim SFD As New SaveFileDialog
                ' The built-in overwrite prompt is off, and the FileOk event is handled by
                ' SaveDialog_FileOk.
                SFD.OverwritePrompt = False
                AddHandler SFD.FileOk, AddressOf SaveDialog_FileOk
                SFD.InitialDirectory = LetzterPfad
                SFD.Filter = "Project-File (*.tbp)|*.tbp"
                ' For a blank name, the suggestion is taken from the first Simulink entry or built
                ' from Programmname plus "Project". Otherwise the current name loses its
                ' extension, e.g. demo.tbp becomes demo. through ChangeExtension and then demo
                ' once the trailing dot is cut.
                If FProject.strAktuellesProjekt.Trim = "" Then
                    If FProject.isSimulinkProjekt Then
                        SFD.FileName = FProject.ersterSimulinkName()
                        SFD.InitialDirectory = FProject.ersterSimulinkPfad()
                    Else
                        SFD.FileName = Programmname & "Project"
                    End If
                Else
                    SFD.FileName = ChangeExtension(FProject.strAktuellesProjekt, ".")
                    If SFD.FileName.Length > 0 Then SFD.FileName = SFD.FileName.Remove(SFD.FileName.Length - 1, 1)
                End If
                If SFD.ShowDialog(oberstes_Fenster()) = DialogResult.OK Then
                    Dim ProjektName As String = SFD.FileName
                    ' The recent-projects list and LetzterPfad are updated only when
                    ' SpeichereProjekt reports success.
                    If FProject.SpeichereProjekt(Me, ProjektName) = True Then
                        AddRecentProjectsEntry(ProjektName)
                        LetzterPfad = System.IO.Path.GetDirectoryName(ProjektName)
                    End If
                End If
            Case eProjectAction.SaveAllFilesOfProject
                ' Only visible editors whose file belongs to the project are considered. A file
                ' that changed on disk gets the same three-way dialog as File Save; otherwise an
                ' editor marked as modified is saved.
                For Each Fenster As Form In MdiChildren
                    With CType(Fenster, FEditorFenster)
                        If .Visible = True AndAlso FProject.IstDieDateiImProjekt(.DateiInfo.DateiNameMitPfad()) = True Then
                            If .DateiInfo.Hat_sich_die_Quelldatei_geaendert() = True Then
                                Dim Rueckgabewert As FDateiGeaendertDialog.eReturnwert
                                Rueckgabewert = FDateiGeaendertDialog.Anzeigen(.DateiInfo.DateiNameMitPfad)
                                Select Case Rueckgabewert
                                    ' Exit Select skips only this file, and the loop continues
                                    ' with the next editor.
                                    Case FDateiGeaendertDialog.eReturnwert.Abbrechen : Exit Select
                                    Case FDateiGeaendertDialog.eReturnwert.Speichern : Speichern(CType(Fenster, FEditorFenster))
                                    Case FDateiGeaendertDialog.eReturnwert.Laden : CType(Fenster, FEditorFenster).DateiInfo.Datei_Laden(CType(Fenster, FEditorFenster).DateiInfo.DateiNameMitPfad, False)
                                End Select
                            ElseIf .DateiInfo.Geaendert Then
                                Speichern(CType(Fenster, FEditorFenster))
                            End If
                        End If
                    End With
                Next
                ' After the files, the project file itself is saved through the Save Project
                ' action.
                ActionFileSaveProject.Execute()
            Case eProjectAction.MakeBinAll
                ' Both Make Bin variants need a valid license; the selected variant passes True to
                ' MakeBinAll.
                If FLizenz.MakeLizensOK() = True Then
                    MakeBinAll(False)
                End If
            Case eProjectAction.MakeBinAllSelected
                If FLizenz.MakeLizensOK() = True Then
                    MakeBinAll(True)
                End If
            Case eProjectAction.Settings
                ' The settings are saved only when the dialog returns True; a project whose name
                ' is one space is saved through Save Project As instead of in place.
                If FProjectSettings.Anzeigen(FProject.ProjektEinstellungen) = True Then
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
            Case eProjectAction.MakeSimulinkDemo
        End Select
        ' Every project action that reaches this point refreshes the file and project menus, so
        ' their enabled states follow the new project state.
        FileMenusEinstellen()
        ProjectMenusEinstellen()
    End Sub ' ProjectAktionen

End Class
End Namespace
