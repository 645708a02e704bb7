' Part of the main MDI form that carries out the device, tools, debug, options, build, file and
' project menu actions, and keeps those menu items enabled or checked to match FCompilerOptions,
' the loaded project and the active editor window. Each toolstrip handler converts the Daten of
' the sending ClassAction into an action value and passes it to a Select Case dispatcher such as
' ToolsAktionen or FileAktionen. The ...MenusEinstellen methods only set Enabled and Checked. Some
' of them set the same menu items, so the one that runs last decides. After the compiler options
' dialog, Geaenderte_CompilerOptions_setzen pushes the new options to the device, the editor
' windows, the head status and the menus.
Imports IPC_ADbasic
Imports System.IO

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Carries out the device actions: booting the device, or switching the timer on or off.
    ''' </summary>
    Sub ExAktionen(ByVal Aktion As eExAction)
        Dim strInfo As String = ""
        Select Case Aktion
            Case eExAction.Boot
                Try
                    ' The timer is switched off before booting and switched back on only after a
                    ' successful boot. If the boot fails, the timer and its menu check stay off
                    ' until the user enables them again.
                    clADwinTimer.Timer_ist_an = False
                    Me.ActionEnableTimer.Checked = False
                    Me.ToolStripStatusLabel.Text = "ADwin is booting"
                    ' The boot call blocks this thread, so the status strip is repainted now to
                    ' show the booting text while the boot runs.
                    Me.StatusStrip.Refresh()

                    ' The catch blocks run when Boot_ADwinSystem throws or when a later step
                    ' fails. strInfo holds the returned text only in the second case, and it is
                    ' appended to the error message.
                    strInfo = Boot_ADwinSystem()
                    Me.ToolStripStatusLabel.Text = "ADwin is booted"
                    ' Errors recorded before the boot are cleared first, so they do not show once
                    ' the timer runs again.
                    clADwinTimer.Fehler_Loeschen()
                    clADwinTimer.Timer_ist_an = True
                    Me.ActionEnableTimer.Checked = True
                Catch ex As AlreVia.Driver.ADwinSystemException
                    Me.ToolStripStatusLabel.Text = "ADwin is not booted"
                    ADwinFehlermeldung(ex, "Boot " & strInfo, Me)

                    Me.tslNetwork.Text = "Error"
                    Me.tslNetwork.ToolTipText = ex.Message
                    Me.tslNetwork.ForeColor = System.Drawing.Color.Red

                Catch ex As Exception
                    Me.ToolStripStatusLabel.Text = "ADwin is not booted"
                    Fehlermeldung(ex, Me)

                End Try
            Case eExAction.EnableTimer
                ' The menu check is the source of truth: it is toggled first and then copied into
                ' the timer flag.
                Me.ActionEnableTimer.Checked = Not Me.ActionEnableTimer.Checked
                Me.clADwinTimer.Timer_ist_an = Me.ActionEnableTimer.Checked
                Me.Update_HeadStatus()
        End Select
    End Sub

    ''' <summary>
    ''' Enables the boot and timer actions only when the device is in use. The bootloader action
    ''' follows one of two rules, which must stay in step with the Bootloader case in ToolsAktionen.
    ''' </summary>
    Private Sub ExActionsEinstellen()
        Me.ActionBoot.Enabled = Not FCompilerOptions.blnDoNotUseDevice
        Me.ActionEnableTimer.Enabled = Not FCompilerOptions.blnDoNotUseDevice

        ' With intProcessor 121 the built-in bootloader form is used, so the action depends only
        ' on device use. For any other value it depends on ADethFlash.exe existing under the
        ' installation directory.
        If FCompilerOptions.intProcessor = 121 Then
            Me.ActionToolsBootloader.Enabled = Not FCompilerOptions.blnDoNotUseDevice
        Else
            Try
                Dim strFile As String = IO.Path.Combine(AlreVia.Driver.ADwinSystem.GetInstallationDirectory, "Tools\Ethernet Interface\ADethFlash.exe")
                Me.ActionToolsBootloader.Enabled = File.Exists(strFile)
            Catch ex As Exception
                Me.ActionToolsBootloader.Enabled = False
            End Try
        End If


    End Sub

    ''' <summary>
    ''' Rufbar vom Toolstrip-Menu
    ''' </summary>
    Private Sub doActionTools(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ' Daten holds the action as a number. CInt plus the implicit conversion to eToolsAction
        ' selects the case in ToolsAktionen.
        ToolsAktionen(CInt(sender.Daten))
    End Sub

    Sub ToolsAktionen(ByVal Aktion As eToolsAction)
        Select Case Aktion
            Case eToolsAction.Bootloader
                ' Same split as in ExActionsEinstellen. For other processors the external flash
                ' tool is started only if it exists, and any failure to start it is ignored.
                If FCompilerOptions.intProcessor = 121 Then
                    ' Neuer Bootloader
                    Dim FBootloader As New FADwinBootloader
                    FBootloader.Anzeigen(Me.clADwinTimer, False)
                Else
                    Try
                        Dim strFile As String = IO.Path.Combine(AlreVia.Driver.ADwinSystem.GetInstallationDirectory, "Tools\Ethernet Interface\ADethFlash.exe")
                        If File.Exists(strFile) Then
                            Process.Start(strFile)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Case eToolsAction.ClearProcess
                Try
                    ' A result greater than 0 means the user picked a process. Clear is called
                    ' only after StopAndWait returns OK; any other result leaves the process
                    ' untouched.
                    Dim Processnummer As Short = FClearProcess.DoClearProcess()
                    If Processnummer > 0 Then
                        If (FStopAndWaitForStop.StopAndWait(Processnummer, Me.clADwinTimer.ADwinDevice) = Windows.Forms.DialogResult.OK) Then
                            Me.clADwinTimer.ADwinDevice.Processes(Processnummer).Clear()
                        End If
                    End If

                Catch ex As Exception
                    Fehlermeldung(ex, Me)
                End Try
            Case eToolsAction.ClearData
                Try
                    ' Asks for the data number (1 to 200). After the question, a FIFO is emptied and
                    ' every element of an array is set to 0 (a string array to "").
                    Dim Datennummer As Short
                    ' Text that does not parse as Short, or a number outside 1..200 such as "0" or
                    ' "201", ends the action silently with no message.
                    If Short.TryParse(InputBox("Data No. (1 ... 200):", "Clear Data"), Datennummer) AndAlso Datennummer > 0 AndAlso Datennummer <= 200 Then
                        If FrageDialog(eFrage.Data_Loeschen, Datennummer.ToString) = Windows.Forms.DialogResult.Yes Then
                            With Me.clADwinTimer.ADwinDevice.Datas(Datennummer)
                                ' The FIFO check comes first, so FIFO data is cleared through the
                                ' Fifos collection, not through the Datas entry.
                                If .IsFifo Then
                                    Me.clADwinTimer.ADwinDevice.Fifos(Datennummer).Clear()
                                ElseIf .DataType = TypeCode.String Then
                                    .SetAsString("")
                                Else
                                    ' New Double(.Length - 1) {} creates .Length elements, all 0.
                                    ' For example, Length 10 gives indices 0..9, and Length 0
                                    ' gives an empty array.
                                    .SetAsDouble(New Double(.Length - 1) {})
                                End If
                            End With
                        End If
                    End If
                Catch ex As Exception
                    Fehlermeldung(ex, Me)
                End Try
            Case eToolsAction.CreateCFiles
                ' An editor window must be open. The generated file is loaded into a new editor
                ' window marked as LIB and then built with MakeLib.
                If Me.ActiveMdiChild IsNot Nothing Then
                    Dim CreateFiles As cCreateCFiles = New cCreateCFiles()
                    Dim DateiName As String
                    DateiName = CreateFiles.CreateFiles()
                    Dim Pfad As String = Path.GetTempPath()
                    Dim neuesfenster As New FEditorFenster(True)
                    neuesfenster.Datei_Laden(DateiName, False, True)
                    neuesfenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB

                    BinDateiErstellen(neuesfenster, True, eTypErstellung.MakeLib, True)

                    ' "/e,/select," opens Explorer with the generated file highlighted; where there
                    ' is no Explorer the files stay where they are, as with the bootloader tool above.
                    Try
                        Process.Start("Explorer.Exe", "/e,/select," & DateiName)
                    Catch ex As Exception
                    End Try

                End If


        End Select
    End Sub

    Private Sub ToolsMenusEinstellen()
        Me.ActionToolsClearData.Enabled = Not FCompilerOptions.blnDoNotUseDevice
        Me.ActionToolsClearProcess.Enabled = Not FCompilerOptions.blnDoNotUseDevice
    End Sub

    ''' <summary>
    ''' Rufbar vom Toolstrip-Menu
    ''' </summary>
    Private Sub doActionDebug(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        DebugAktionen(CInt(sender.Daten))
    End Sub

    ''' <summary>
    ''' Sets the menu check, copies it into FCompilerOptions and refreshes the head status, in that
    ''' order. The option therefore always matches the menu.
    ''' </summary>
    Sub SetDebugMode(ByVal Aktiv As Boolean)
        Me.ActionDebugDebugMode.Checked = Aktiv
        FCompilerOptions.Debug_Mode = Me.ActionDebugDebugMode.Checked
        Me.Update_HeadStatus()

    End Sub

    Sub DebugAktionen(ByVal Aktion As eDebugAction)
        Select Case Aktion
            Case eDebugAction.DebugMode
                SetDebugMode(Not Me.ActionDebugDebugMode.Checked)
                ' After each toggle the project is checked for settings that now differ from the
                ' compiler options.
                PruefeAufGeaenderteProjektEinstellungen()
            Case eDebugAction.EnableTimingAnalyser
                SetTimingAnalyzer(Not Me.ActionDebugTimingAnalyser.Checked)
                PruefeAufGeaenderteProjektEinstellungen()
            Case eDebugAction.StackTest
                SetStackTest(Not Me.ActionStackTest.Checked)
                PruefeAufGeaenderteProjektEinstellungen()
            Case eDebugAction.CreateCallTreeInfoFile
                ' The profiler opens only when the call tree file was created successfully.
                ' ShowCallTree opens it without rebuilding.
                If BinDateiErstellen(Me.ActiveMdiEditorFenster, True, eTypErstellung.CreateCallTreeInfoFile, False) Then
                    ShowProfiler()
                End If
            Case eDebugAction.ShowCallTree
                ShowProfiler()
            Case eDebugAction.StackTestAnalysis
                Dim FStackTestAnalysis As New FStackTestAnalysis

                FStackTestAnalysis.Anzeigen()
        End Select
    End Sub

    Private Sub DebugMenusEinstellen()
        ' Loads the debug checks from FCompilerOptions. The two call tree items are enabled only
        ' for intProcessor above 8, but BuildMenusEinstellen sets them again by file type.
        Me.ActionDebugDebugMode.Checked = FCompilerOptions.Debug_Mode
        Me.ActionDebugTimingAnalyser.Checked = FCompilerOptions.Timing_Analyzer
        Me.ActionStackTest.Checked = FCompilerOptions.Stack_Test

        Me.ActionShowCalltree.Enabled = FCompilerOptions.intProcessor > 8
        Me.ActionCreateCalltreeFile.Enabled = FCompilerOptions.intProcessor > 8
    End Sub

    ''' <summary>
    ''' Derives the call tree file name from the active editor file. For example, processor 9 and
    ''' C:\p\prog.bas give C:\p\prog.T9T.CallTree. Other processor values leave strEnd unset.
    ''' </summary>
    Sub ShowProfiler()
        Dim strFile As String = ""
        Dim strEnd As String = ""
        Select Case FCompilerOptions.intProcessor
            Case 9
                strEnd = ".T9T.CallTree"
            Case 10
                strEnd = ".TAT.CallTree"
            Case 11
                strEnd = ".TBT.CallTree"
        End Select

        strFile = IO.Path.ChangeExtension(Me.ActiveMdiEditorFenster.DateiInfo.DateiNameMitPfad(), strEnd)
        FormCallTree.Anzeigen(Me, strFile, Me.ActiveMdiEditorFenster.Parser)
    End Sub

    Sub SetTimingAnalyzer(ByVal Aktiv As Boolean)
        Me.ActionDebugTimingAnalyser.Checked = Aktiv
        ' The timing status item is enabled only while the timing analyser is checked.
        ' SetStackTest follows the same pattern for STStackTest.
        Me.STTiming.Enabled = Me.ActionDebugTimingAnalyser.Checked
        FCompilerOptions.Timing_Analyzer = Me.ActionDebugTimingAnalyser.Checked
    End Sub

    Sub SetStackTest(ByVal Aktiv As Boolean)
        Me.ActionStackTest.Checked = Aktiv
        Me.STStackTest.Enabled = Me.ActionStackTest.Checked
        FCompilerOptions.Stack_Test = Me.ActionStackTest.Checked
    End Sub

    ''' <summary>
    ''' Rufbar vom Toolstrip-Menu
    ''' </summary>
    Private Sub doActionOptions(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        OptionsAktionen(CInt(sender.Daten))
    End Sub

    ''' <summary>
    ''' Nach Änderung der Compiler-Optionen
    ''' </summary>
    Public Sub Geaenderte_CompilerOptions_setzen()
        ' A device number of 0 or below leaves the device number that is already set.
        If FCompilerOptions.shtDeviceNo > 0 Then
            Me.clADwinTimer.ADwinDevice.DeviceNumber = FCompilerOptions.shtDeviceNo
        End If

        ' Optionen für den Editor setzen
        SetzeEditorADwinSystem()

        ' Alle Child-Fenster Prozessoreinstellung setzen
        For Each Fenster As FEditorFenster In MdiChildren
            If Fenster.Visible Then
                FCompilerOptions.setzeProzessoreinstellung(Fenster.SyntaxEdit)
                Fenster.Parser.Anzeige_Aktualisieren()

                System.Console.WriteLine(Fenster.DateiInfo.Dateiname)
                Fenster.DateiInfo.StatusBar_Aktualisieren()
            End If
        Next
        ' Menus are refreshed after the windows because several of them read the active editor
        ' window's file info.
        Me.Update_HeadStatus()
        Me.HilfeMenues_einstellen()
        Me.BuildMenusEinstellen()
        Me.ToolsMenusEinstellen()
        Me.ExActionsEinstellen()
        Me.ProjectMenusEinstellen()
    End Sub

    Sub OptionsAktionen(ByVal Aktion As eOptionsAction)
        Select Case Aktion
            Case eOptionsAction.Compiler
                ' The current options are stored before the dialog opens, so Cancel can restore
                ' them with Einstellungen_Zuruecklesen. The Simulink controls are refreshed in
                ' either case.
                FCompilerOptions.Einstellungen_merken()

                If FCompilerOptions.ShowDialog(Me.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                    Me.Geaenderte_CompilerOptions_setzen()

                    Me.PruefeAufGeaenderteProjektEinstellungen()

                Else
                    FCompilerOptions.Einstellungen_Zuruecklesen()
                End If

                Me.Simulink_Bedienelemente_einstellen()

            Case eOptionsAction.Process
                ' LIB files get the library options form, and all other types get the process
                ' options form. An active editor window is required, and OptionsMenusEinstellen
                ' enables this action only when one exists and it is not INC.
                If Me.ActiveMdiEditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    FLibOptions.Anzeigen(Me.ActiveMdiEditorFenster)
                Else
                    FProcessOptions.Anzeigen(Me.ActiveMdiEditorFenster)
                End If


                Me.Update_HeadStatus()

            Case eOptionsAction.Settings
                If FSettings.ShowDialog(Me.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                    ' Optionen für den Editor setzen
                    For Each Fenster As FEditorFenster In MdiChildren
                        FSettings.setzeEditoreinstellungen(Fenster.SyntaxEdit, Fenster.FensterIstSichtbar)
                    Next

                    FSettings.ADTools_einstellen(Me.ToolStripADTools, Me.ToolsToolStripMenuItem, Me.ToolStripSeperatorAdtools)

                    FPar.AnzahlStellenDouble = FSettings.DigitsFParDouble

                End If

        End Select
    End Sub

    ''' <summary>
    ''' Compiler options and settings are always available. Process options need an open window
    ''' whose file is not INC.
    ''' </summary>
    Private Sub OptionsMenusEinstellen()
        Dim FensterVorhanden As Boolean = ActiveMdiChild IsNot Nothing

        Me.ActionOptionsCompiler.Enabled = True

        If FensterVorhanden Then
            Me.ActionOptionsProcess.Enabled = Not (Me.ActiveMdiEditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC)
        Else
            Me.ActionOptionsProcess.Enabled = False
        End If

        Me.ActionOptionsSettings.Enabled = True
    End Sub

    ''' <summary>
    ''' Rufbar vom Toolstrip-Menu
    ''' </summary>
    Private Sub doBuildAktionen(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        BuildAktionen(CInt(sender.Daten))
    End Sub

    ''' <summary>
    ''' löscht alle Verweise auf Variablen und Parameter, ohne diese Verweise zu löschen.
    ''' </summary>
    Sub Alle_Par_FPAr_Benutzungen_Loeschen()
        ' Clears the recorded parameter and variable usages in FPar, ParFParScan and the output
        ' parameter scan, then repaints the parameter grid. It is called before each compile so
        ' the usages reflect only that compile.
        FPar.Benutzung_loeschen(False)
        Me.ParFParScan.Benutzung_Loeschen()
        Me.UcAusgaben.ParameterScan.Loeschen()
        FPar.DgvParameter.Refresh()
    End Sub

    Sub BuildAktionen(ByVal Aktion As eBuildAction)
        Select Case Aktion
            Case eBuildAction.Compile
                Me.Alle_Par_FPAr_Benutzungen_Loeschen()
                Me.BinDateiErstellen(Me.ActiveMdiEditorFenster, True, eTypErstellung.Compile, False)
            Case eBuildAction.MakeBin, eBuildAction.MakeLib
                ' The license check comes first and silently stops both MakeBin and MakeLib.
                If Not FLizenz.MakeLizensOK Then Exit Sub
                If Me.ActiveMdiChild Is Nothing Then Exit Sub
                With Me.ActiveMdiEditorFenster

                    ' Make Lib works only on a LIB file. Any other type shows a hint and builds
                    ' nothing, even though BuildMenusEinstellen enables Make Lib for BAS files as
                    ' well.
                    If Aktion = eBuildAction.MakeLib Then
                        ' Make Lib.
                        If Not (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB) Then
                            '' Editorfenster ist nicht LIB-Datei. Hinweis ausgeben.
                            InfoDialog(eInfo.Make_LIB_Hinweis)
                            Exit Sub
                        End If
                    End If

                    If Aktion = eBuildAction.MakeLib Then
                        Call Me.BinDateiErstellen(Me.ActiveMdiEditorFenster, True, eTypErstellung.MakeLib, False)
                    Else
                        Call Me.BinDateiErstellen(Me.ActiveMdiEditorFenster, True, eTypErstellung.MakeBin, False)
                    End If

                End With

            Case eBuildAction.Start
                With Me.ActiveMdiEditorFenster
                    ' Start and Stop use the process number stored in the active file's info. They
                    ' need an active editor window, as BuildMenusEinstellen ensures.
                    Me.StartADwinProcess(.DateiInfo.Processnumber)
                End With
            Case eBuildAction.Stopp
                With Me.ActiveMdiEditorFenster
                    Me.StopADwinProcess(.DateiInfo.Processnumber)
                End With
        End Select
    End Sub

    Private Sub BuildMenusEinstellen()
        ' Menüpunke Build-Menu einstellen
        Dim FensterVorhanden As Boolean = ActiveMdiChild IsNot Nothing
        If FensterVorhanden Then
            With Me.ActiveMdiEditorFenster

                ' Ausführen und Beenden
                If FCompilerOptions.blnDoNotUseDevice Then
                    ActionStart.Enabled = False
                    ActionStopp.Enabled = False
                Else
                    ActionStart.Enabled = (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Or (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4)
                    ActionStopp.Enabled = (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Or (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4)
                End If

                ' Kompilieren und MAke bin
                ActionBuildCompile.Enabled = (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Or (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4)
                ActionBuildMakeBin.Enabled = (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Or (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4)
                ' The call tree items follow Make Bin here, which replaces the processor-based
                ' values set by DebugMenusEinstellen when this method runs later.
                Me.ActionCreateCalltreeFile.Enabled = Me.ActionBuildMakeBin.Enabled
                Me.ActionShowCalltree.Enabled = Me.ActionCreateCalltreeFile.Enabled

                'MAke Lib
                ActionBuildMakeLib.Enabled = ((Not (.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC)) And (FCompilerOptions.intProcessor > 8))
            End With
        Else
            ActionBuildCompile.Enabled = False
            ActionBuildMakeBin.Enabled = False
            ActionBuildMakeLib.Enabled = False
            Me.ActionCreateCalltreeFile.Enabled = False
            Me.ActionShowCalltree.Enabled = False
            ActionStart.Enabled = False
            ActionStopp.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Rufbar vom Toolstrip-Menu
    ''' </summary>
    Private Sub doFileAktionen(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ' Daten holds the file action as a number, converted to eFileAction the same way as the
        ' other handlers.
        FileAktionen(CInt(sender.Daten))
    End Sub


    Private Sub DruckSeitenEinstellungen()
        ' Asks for page setup and, on OK, copies the chosen margins into the default page settings
        ' used for printing.
        Me.PrintEditFenster.SyntaxEdit.Printing.PrintDialog.UseEXDialog = True
        If Me.PrintEditFenster.SyntaxEdit.Printing.ExecutePageSetupDialog(Me.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
            With Me.PrintEditFenster.SyntaxEdit.Printing.PageSetupDialog.PageSettings.Margins()
                If System.Globalization.RegionInfo.CurrentRegion.IsMetric() Then
                    ' Landeinstellung ist metric. Der PrintPageDialog benutzt 0.01 inch als Einheit
                    .Left = CType((.Left + 0.5) * 2.54, Integer)
                    .Top = CType((.Top + 0.5) * 2.54, Integer)
                    .Right = CType((.Right + 0.5) * 2.54, Integer)
                    .Bottom = CType((.Bottom + 0.5) * 2.54, Integer)
                End If

                Me.PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.DefaultPageSettings.Margins.Left = .Left
                Me.PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.DefaultPageSettings.Margins.Top = .Top
                Me.PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.DefaultPageSettings.Margins.Right = .Right
                Me.PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.DefaultPageSettings.Margins.Bottom = .Bottom

            End With
        End If
    End Sub

    Sub FileAktionen(ByVal Aktion As eFileAction)
        Select Case Aktion
            Case eFileAction.[New]
                Me.neues_Editorfenster("", True, False)

            Case eFileAction.Open
                ' Dateiselectiondialog anzeigen
                Dim OpenFileDialog As New OpenFileDialog()
                OpenFileDialog.InitialDirectory = Me.LetzterPfad
                Dim ProjektSuffix As String = ""
                OpenFileDialog.Filter = "Bas-Files/Inc-Files/Project-File (*.bas;*.inc;*.abp)|*.bas;*.inc;*.abp"
                ProjektSuffix = ".abp"
                OpenFileDialog.Multiselect = True
                If OpenFileDialog.ShowDialog(Me.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then

                    For Each strFilename As String In OpenFileDialog.FileNames

                        ' If any selected file has the .abp extension, that project is opened and
                        ' Exit Select leaves the whole action. None of the other selected files
                        ' are then opened.
                        If System.IO.Path.GetExtension(strFilename).ToLower = ProjektSuffix Then
                            ' Projektfile laden, wenn existent

                            doProjekt_Oeffnen(strFilename)
                            Exit Select
                        End If
                    Next

                    ' Reached only when no project file was selected. Each file is opened by
                    ' FDatei according to its type.
                    For Each strFilename As String In OpenFileDialog.FileNames

                        FDatei.Datei_Typabhaengig_Oeffnen(strFilename)

                    Next
                End If

            Case eFileAction.Close

                If Me.ActiveMdiChild Is Nothing Then Exit Sub
                Me.ActiveMdiChild.Close()

            Case eFileAction.Save
                If Me.ActiveMdiChild Is Nothing Then Exit Sub
                Dim EditorFenster As FEditorFenster = Me.ActiveMdiEditorFenster

                With EditorFenster
                    ' When DateiInfo reports that the source file changed, the user chooses
                    ' between reloading and saving. Any other dialog result does nothing.
                    If .DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        ' Dateiinhalt ist geändert.
                        ' Dateiänderungsdialog anzeigen:
                        Select Case FDateiGeaendertDialog.Anzeigen(.DateiInfo.DateiNameMitPfad())
                            Case FDateiGeaendertDialog.eReturnwert.Laden
                                .DateiInfo.Datei_Laden(EditorFenster.DateiInfo.DateiNameMitPfad(), False)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern
                                Me.Speichern(EditorFenster)

                        End Select
                    Else
                        Me.Speichern(Me.ActiveMdiEditorFenster)
                    End If

                End With
            Case eFileAction.SaveAs
                If Me.ActiveMdiChild Is Nothing Then Exit Sub
                Me.SpeichernAls(Me.ActiveMdiEditorFenster)
                ' The child window is activated again after Save As returns, so focus goes back to
                ' the editor.
                Me.ActiveMdiChild.Activate()
            Case eFileAction.AddToProject
                ' Dateiname dem aktuellen Projekt hinzufügen.
                If FProject.strAktuellesProjekt <> "" Then
                    Dim fenster As FEditorFenster = Me.ActiveMdiEditorFenster
                    If fenster IsNot Nothing Then
                        If fenster.DateiInfo.Pfad = "" Then
                            If Not Me.SpeichernAls(fenster) Then Exit Sub
                        End If
                        FProject.Addentry(fenster)
                    End If
                End If
            Case eFileAction.Print
                With Me.ActiveMdiEditorFenster
                    ' Printing only the selection is offered only when text is selected in the
                    ' active editor. Help in the print dialog is always hidden.
                    If (.SyntaxEdit.Selection.SelectedText <> "") Then
                        Me.PrintEditFenster.SyntaxEdit.Printing.PrintDialog.AllowSelection = True
                    Else
                        Me.PrintEditFenster.SyntaxEdit.Printing.PrintDialog.AllowSelection = False
                    End If
                End With

                Me.PrintEditFenster.SyntaxEdit.Printing.PrintDialog.ShowHelp = False
                If Me.PrintEditFenster.SyntaxEdit.Printing.ExecutePrintDialog(Me.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then
                    doPrint(False)
                End If
            Case eFileAction.PrintSofort
                ' PrintSofort prints at once without a dialog. PrintPreview calls the same routine
                ' with True to show a preview.
                doPrint(False)
            Case eFileAction.PrintPreview
                doPrint(True)
            Case eFileAction.PrinterSetup
                Me.DruckSeitenEinstellungen()
        End Select
    End Sub

    Public Sub PruefeAufGeaenderteProjektEinstellungen()
        FProject.PruefeAufGeaenderteEinstellungen()
    End Sub

    Private Sub FileMenusEinstellen()
        ' Menüpunke File-Menu einstellen
        Dim FensterVorhanden As Boolean = ActiveMdiChild IsNot Nothing
        Dim ProjektGeladen As Boolean = (FProject.strAktuellesProjekt <> "")

        Me.ActionFileNew.Enabled = True
        Me.ActionFileOpen.Enabled = True
        Me.ActionFileClose.Enabled = FensterVorhanden
        Me.ActionFileSave.Enabled = FensterVorhanden
        Me.ActionFileSaveAs.Enabled = FensterVorhanden
        ' Add to Project needs both an open window and a loaded project.
        Me.ActionFileAddToProject.Enabled = FensterVorhanden And ProjektGeladen
        Me.ActionFilePrint.Enabled = FensterVorhanden
        Me.ActionFilePrinterSetup.Enabled = True
        Me.ActionFilePrintPreview.Enabled = FensterVorhanden
        ' This assignment replaces the one above, so Printer Setup ends up enabled only while a
        ' child window is open.
        Me.ActionFilePrinterSetup.Enabled = FensterVorhanden

        ' The project menu is refreshed on every call, since its state also depends on the loaded
        ' project.
        Me.ProjectMenusEinstellen()

    End Sub
#Region "Projectmenu"

    ''' <summary>
    ''' Rufbar vom Toolstrip-Menu
    ''' </summary>
    Private Sub doProjectAktionen(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ' Daten holds the project action as a number, converted for ProjectAktionen.
        ProjectAktionen(CInt(sender.Daten))
    End Sub

    Public Sub doProjekt_Oeffnen(ByVal File As String)
        OpenProjectFile(File)
        ' The project's folder becomes the start folder for the next Open dialog, and the jump
        ' list is cleared after the project is opened.
        Me.LetzterPfad = System.IO.Path.GetDirectoryName(File)

        Me.Sprungliste.Liste_Loeschen()
    End Sub



#End Region

End Class
End Namespace
