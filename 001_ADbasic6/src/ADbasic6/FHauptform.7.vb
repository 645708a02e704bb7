' Handles saving editor windows, the project window's context commands, docking of the tool
' windows and the main form's start-up in Load and Shown. Speichern falls back to SpeichernAls for
' documents that have never been saved. After a successful Save As, the tabs, the recent-files
' list and the last-used folder are refreshed. Load processes a "/MAKEHELP" switch, then builds
' actions, renderers, docked windows and event wiring. Shown opens command-line files, trims the
' menus and decides whether the form stays open, becomes visible or closes. Load must dock the
' project window through Toolboxfenster_erzeugen before the ADsim actions are attached to its
' buttons.
Imports ADbasic6.ClassUcDockManager
Imports ADbasic6.ClassDateiInfo
Imports System.ComponentModel
Imports System.Globalization
Imports QWhale.Common
Imports QWhale.Editor

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

#Region "Member deklaration"


#Region "Member der Klasse"

#Region "Instanzen von Aktionen"

#End Region

#End Region

#Region "Controls"

#End Region

#End Region


#Region "Speichern und was es sonst noch alles gibt"

    ''' <summary>
    ''' Returns True only when the dialog is confirmed, the library name passes its check and the
    ''' save goes ahead. A Nothing child, a cancelled dialog, a rejected name or a failed save all
    ''' return False, because a Function that ends without Return yields False.
    ''' </summary>
    Private Function SpeichernAls(ByRef Child As FEditorFenster) As Boolean
        Try
            If Child Is Nothing Then Return False

            ' New instance of Save dialog
            Dim SaveFileDialog1 As New SaveFileDialog
            ' With OverwritePrompt off, the dialog does not ask before accepting an existing file;
            ' only the FileOk handler runs at that point.
            AddHandler SaveFileDialog1.FileOk, AddressOf SaveDialog_FileOk
            SaveFileDialog1.OverwritePrompt = False
            ' initialize the dialogs directory and filename
            SaveFileDialog1.InitialDirectory = LetzterPfad
            ' The document name loses its extension: "Test.bas" becomes "Test." and the next line
            ' removes the trailing dot, giving "Test". The length check keeps Remove from failing
            ' on an empty name.
            SaveFileDialog1.FileName = System.IO.Path.ChangeExtension(Child.DateiInfo.Dateiname, ".")
            If SaveFileDialog1.FileName.Length > 0 Then SaveFileDialog1.FileName = SaveFileDialog1.FileName.Remove(SaveFileDialog1.FileName.Length - 1, 1)

            ' The order of these entries gives the FilterIndex values 1 to 4 used below. On T12
            ' the fourth entry, ADbasic4, is not offered.
            If istT12() Then
                SaveFileDialog1.Filter = "Bas-File (*.bas)|*.bas|Inc-File (*.inc)|*.inc|Lib-File (*.bas)|*.bas"
            Else
                SaveFileDialog1.Filter = "Bas-File (*.bas)|*.bas|Inc-File (*.inc)|*.inc|Lib-File (*.bas)|*.bas|ADbasic4 Bas-File (*.bas)|*.bas"
            End If
            ' A document without a path gets its name plus "_Pr" plus its process number, for
            ' example "Main" with process 3 gives "Main_Pr3". A saved document instead starts in
            ' its own folder rather than LetzterPfad.
            If Child.DateiInfo.Pfad = "" Then
                SaveFileDialog1.FileName = Child.DateiInfo.Dateiname & "_Pr" & Child.DateiInfo.Processnumber.ToString
            Else
                SaveFileDialog1.InitialDirectory = Child.DateiInfo.Pfad
            End If

            Select Case Child.DateiInfo.DateiTyp
                Case ClassDateiInfo.eDateityp.BAS
                    SaveFileDialog1.FilterIndex = 1
                Case ClassDateiInfo.eDateityp.INC
                    SaveFileDialog1.FilterIndex = 2
                Case ClassDateiInfo.eDateityp.LIB
                    SaveFileDialog1.FilterIndex = 3
                ' ADbasic4 files preselect the plain BAS entry, so saving again writes the normal
                ' format unless the user picks the fourth entry.
                Case ClassDateiInfo.eDateityp.ADbasic4
                    SaveFileDialog1.FilterIndex = 1
            End Select

            If SaveFileDialog1.ShowDialog(oberstes_Fenster) = Windows.Forms.DialogResult.OK Then


                Dim eTyp As ClassDateiInfo.eDateityp

                ' Maps the filter the user ended on back to a file type, relying on the entry
                ' order of the Filter string above.
                Select Case SaveFileDialog1.FilterIndex
                    Case 1
                        eTyp = ClassDateiInfo.eDateityp.BAS
                    Case 2
                        eTyp = ClassDateiInfo.eDateityp.INC
                    Case 3
                        eTyp = ClassDateiInfo.eDateityp.LIB
                    Case 4
                        eTyp = ClassDateiInfo.eDateityp.ADbasic4
                End Select

                ' A library base name ending in a dot and one digit is rejected with an error and
                ' nothing is written. For example, "Filter.3.bas" gives "Filter.3", which ends
                ' with ".3".
                If eTyp = ClassDateiInfo.eDateityp.LIB Then
                    Dim LibName As String
                    LibName = System.IO.Path.GetFileNameWithoutExtension(SaveFileDialog1.FileName)

                    ' Libnamen ueberpruefen
                    For LibNum As Int32 = 0 To 9
                        If LibName.EndsWith("." & LibNum.ToString) Then
                            Fehlermeldung(eFehlermeldung.UngueltigerLibDateiName, "")
                            Return False
                        End If
                    Next
                End If

                ' No result is checked for the ADbasic4 export, so the follow-up steps always run
                ' for it. For a normal save, a False result leaves the function at once, skipping
                ' the updates below.
                If eTyp = ClassDateiInfo.eDateityp.ADbasic4 Then
                    Child.Datei_SpeichernAlsADbasic4(SaveFileDialog1.FileName)
                Else
                    If Child.Datei_SpeichernAls(SaveFileDialog1.FileName, eTyp, True) = False Then Exit Function
                End If

                ' Rebuilding the tabs shows the new name. Storing the folder makes the next Save
                ' As dialog start there.
                AddRecentFilesEntry(SaveFileDialog1.FileName)
                DateiReiter_Erzeugen()       ' Reiter erneuern
                LetzterPfad = System.IO.Path.GetDirectoryName(SaveFileDialog1.FileName)

                MDIHatGewechselt()

                Return True
            Else
                Return False
            End If


        Catch ex As Exception
            ' After the error is reported the function ends without Return, so the caller receives
            ' False.
            Fehlermeldung(ex, Me)
        End Try

    End Function

    ''' <summary>
    ''' Documents never saved (empty path) go through the Save As dialog. Otherwise the result of
    ''' Datei_Speichern is passed on, and an exception yields False.
    ''' </summary>
    Private Function Speichern(ByRef Child As FEditorFenster) As Boolean
        Try
            If Child Is Nothing Then Return False
            If Child.DateiInfo.Pfad = "" Then
                Return SpeichernAls(Child)
            End If
            Return Child.Datei_Speichern
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        End Try
    End Function

#End Region

#Region "Projektfenster"


    ''' <summary>
    ''' Carries out the command chosen in the project window's context menu.
    ''' </summary>
    Private Sub FProjectContextClick(ByVal Action As FProject.ContextAction)
        Select Case Action
            Case FProject.ContextAction.AddOpenFilesToProject
                ' Only visible editor windows are added. Unsaved ones must first get a path
                ' through Save As; if that dialog is cancelled, the window is skipped.
                For Each FilePlus As FEditorFenster In MdiChildren
                    If FilePlus.Visible = False Then Continue For

                    If FilePlus.DateiInfo.Pfad = "" Then
                        If SpeichernAls(FilePlus) = False Then Continue For
                    End If

                    FProject.Addentry(FilePlus)
                Next
            Case FProject.ContextAction.SaveAllFilesOfProject
                ActionFileSaveAllFilesOfProject.Execute()

            Case FProject.ContextAction.Open
                Dim strTemp As String = FProject.SelectedDateiname

                ' A file that is already open and visible is not opened a second time.
                If IstDieDateiBereitsOffenUndSIchtbar(strTemp) Then Exit Sub
                FDatei.Datei_Typabhaengig_Oeffnen(strTemp)

            Case FProject.ContextAction.SaveProject
                ActionFileSaveProject.Execute()

            ' Selecting or deselecting an RTW entry in the project switches the library-import
            ' action on or off.
            Case FProject.ContextAction.RTW_Selected
                ActionADsimImportLibrary.Enabled = True

            Case FProject.ContextAction.RTW_Unselected
                ActionADsimImportLibrary.Enabled = False

            ' Any change to the project re-evaluates which ADsim controls are shown and enabled.
            Case FProject.ContextAction.Geaendert
                Simulink_Bedienelemente_einstellen()

        End Select
    End Sub

#End Region

#Region "Toolboxfenster erzeugen"

    ''' <summary>
    ''' Docks the project window at the top and the parameter and process windows at the bottom,
    ''' then subscribes them to the ADwin timer. AddHandler stacks, so a second call would make
    ''' every event fire twice.
    ''' </summary>
    Private Sub Toolboxfenster_erzeugen()
        classUcDockManager.Docken(FProject, enuDockTyp.Oben)
        AddHandler FProject.ProjectContextClick, New FProject.ProjectContextClickEventHandler(AddressOf FProjectContextClick)

        classUcDockManager.Docken(FPar, enuDockTyp.Unten)
        AddHandler clADwinTimer.Neue_Daten, AddressOf FPar.Neue_Daten
        AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf FPar.Timer_hat_sich_abgeschaltet
        AddHandler FPar.Parameter_setzen, AddressOf Parameter_setzen
        AddHandler FPar.Processor_type, AddressOf Processor_type
        AddHandler FPar.eventScan, AddressOf Parameter_Scannen
        AddHandler FPar.eventUnscan, AddressOf Parameter_Unscan
        ' Scan requests from the parameter window and from the output pane's parameter scan go to
        ' the same handlers.
        AddHandler UcAusgaben.ParameterScan.eventScanADwinGlobals, AddressOf Parameter_Scannen
        AddHandler UcAusgaben.ParameterScan.eventUnscanADwinGlobals, AddressOf Parameter_Unscan

        classUcDockManager.Docken(FProcess, enuDockTyp.Unten)
        AddHandler clADwinTimer.Neue_Daten, AddressOf FProcess.Neue_ADwin_Daten
        AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf FProcess.Timer_hat_sich_abgeschaltet
        ' Each process control routes its delay, start and stop requests to the main form, which
        ' talks to the device.
        For Each ucProcess As UCProcess In FProcess.UCProcesses
            AddHandler ucProcess.SetProcessDelay, New UCProcess.SetProcessDelayEventHandler(AddressOf SetADwinProcessDelay)
            AddHandler ucProcess.StartPressed, AddressOf StartADwinProcess
            AddHandler ucProcess.StopPressed, AddressOf StopADwinProcess
        Next


        ' The parameter window writes its status texts into the main form's status bar label.
        FPar.StatusLabel = ToolStripStatusLabel

    End Sub


    ''' <summary>
    ''' Answers the parameter window's query by filling the ByRef argument with the connected
    ''' device's processor type.
    ''' </summary>
    Private Sub Processor_type(ByRef Type As AlreVia.Driver.ProcessorType)
        With clADwinTimer.ADwinDevice
            Type = .ProcessorInfo.Type
        End With
    End Sub

    ''' <summary>
    ''' For PAR the value is converted to Integer, so a Double 2.5 becomes 2 through CInt's
    ''' round-to-even. For other types a Double is written through ValueAsDouble and any other value
    ''' as Single. Conversion or device errors only appear in a message box.
    ''' </summary>
    Private Sub Parameter_setzen(ByVal Wert As Object, ByVal Index As Short, ByVal typ As FPar.eParameterTyp)
        Try
            If typ = FPar.eParameterTyp.PAR Then
                clADwinTimer.ADwinDevice.Pars(CInt(Index)).Value = CType(Wert, Integer)
            Else
                If TypeOf Wert Is Double Then
                    clADwinTimer.ADwinDevice.FPars(CInt(Index)).ValueAsDouble = CType(Wert, Double)
                Else
                    clADwinTimer.ADwinDevice.FPars(CInt(Index)).Value = CType(Wert, Single)
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub


#End Region

#Region "Application Ereignisse"

    ''' <summary>
    ''' Each time the form becomes active, the editor toolbar is brought into line with the current
    ''' state.
    ''' </summary>
    Private Sub FHauptform_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Editor_Toolbar_einstellen()
    End Sub

#Region "Load"

    Private Sub FHauptform_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Visible alone does not keep the form from being shown after Load, so a hidden start
        ' also makes it transparent.
        If Unsichtbar_Starten = True Then
            Me.Visible = False
            Me.Opacity = 0
        End If

        ' Created before the command line is read, because "/MAKEHELP" uses it.
        IPC_Help = New cIPC(Me)
        If My.Application.CommandLineArgs.Count > 0 Then
            For i As Integer = 0 To My.Application.CommandLineArgs.Count - 1
                ' The switch is matched regardless of case; the argument after it names the file.
                If My.Application.CommandLineArgs.Item(i).ToUpper = "/MAKEHELP" Then
                    ' A trailing "/MAKEHELP" with no file after it still closes the form without
                    ' generating anything. Any exception while generating is reported, and the
                    ' form closes anyway.
                    If i < My.Application.CommandLineArgs.Count - 1 Then
                        Try
                            If IO.File.Exists(My.Application.CommandLineArgs.Item(i + 1)) Then
                                IPC_Help.IPC_Hilfe_InfoDatei_Erzeugen(My.Application.CommandLineArgs.Item(i + 1))
                            Else
                                MessageBox.Show("Datei nicht vorhanden!" & vbNewLine & My.Application.CommandLineArgs.Item(i + 1), "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Catch ex As Exception
                            Fehlermeldung(ex, Me)
                        End Try

                    End If
                    Me.Close()
                    Exit Sub
                End If
            Next
        End If

        ' The menu renderers are replaced so the menus use the program's own drawing instead of
        ' the designer's.
        Actions_anlegen()
        '"Designer" Ereignis der Menues verbiegen
        MenuStrip.Renderer = New cADwinRendererMenu
        ContextMenuEditor.Renderer = New cADwinRendererMenu

        ' The first three images of ILReiter serve as the enabled, disabled and overflow-button
        ' images, so their order in the list matters.
        ClassExToolSTripButton.imageEnabled = ILReiter.Images(0)
        ClassExToolSTripButton.imageDisabled = ILReiter.Images(1)
        cADwinRendererKopf.OverFlowButton = ILReiter.Images(2)

        Toolboxfenster_erzeugen()

        ' Each ADsim action drives both a toolbar button and a context menu entry of the project
        ' window docked just above.
        ActionADsimAddBeginProject.ADD(FProject.TSBADsim1)
        ActionADsimAddBeginProject.ADD(FProject.CMADsim1)
        ActionADsimImportLibrary.ADD(FProject.TSBADsim2)
        ActionADsimImportLibrary.ADD(FProject.CMADsim2)
        ActionADsimUpdateProject.ADD(FProject.TSBADsim3)
        ActionADsimUpdateProject.ADD(FProject.CMADsim3)

        ' Without a stored layout, the default layout is applied by calling the menu handler
        ' directly.
        If classUcDockManager.LoadLayoutFromRegistry = False Then RestoreDefaultLayoutToolStripMenuItem_Click(Nothing, New System.EventArgs)

        FormImSichtbarenBereich(Me)
        ToolStripDateien.Renderer = New cADwinRendererKopf
        FProject.ContextMenuProject.Renderer = New cADwinRendererMenu

        GetRecentFiles()
        GetRecentProjects()

        Update_HeadStatus()

        ' Only a positive device number from the compiler options replaces the device's current
        ' number.
        If FCompilerOptions.shtDeviceNo > 0 Then clADwinTimer.ADwinDevice.DeviceNumber = FCompilerOptions.shtDeviceNo
        AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf Timer_hat_sich_abgeschaltet
        AddHandler clADwinTimer.Timer_error, AddressOf Timer_error
        AddHandler clADwinTimer.Neue_Daten, AddressOf Neue_ADwin_Daten
        AddHandler UcAusgaben.OutputFenster.MarkErrorLine, AddressOf JumpToErrorLine
        AddHandler UcAusgaben.ToDoFenster.JumpToToDo, AddressOf JumpToToDo
        AddHandler UcAusgaben.ParameterScan.JumpToLine, AddressOf JumpToLine
        AddHandler UcAusgaben.Declarations.JumpToLine, AddressOf JumpToLine
        AddHandler UcAusgaben.FindDocumentsOfProject.VorEinemSprung, AddressOf SuchSprungEintragen
        AddHandler UcAusgaben.FindDocumentsOfProject.NachEinemSprung, AddressOf SuchSprungEintragen

        ' The jump list is tied to the back and forward actions; its Springe event performs the
        ' actual jump.
        Sprungliste = New cSprungliste(ActionZurueckSpringen, ActionVorSpringen)
        AddHandler Sprungliste.Springe, AddressOf Springe
        DebugMenusEinstellen()
        HilfeMenues_einstellen()
        SetzeEditorADwinSystem()
        ToolsMenusEinstellen()
        ExActionsEinstellen()
        ProjectMenusEinstellen()

        AddHandler ADbasicSearch.Sprungliste_Position_merken, AddressOf Sprungliste_Position_merken
        AddHandler ADbasicSearch.Sprungliste_Gemerkte_Position_eintragen, AddressOf Sprungliste_Gemerkte_Position_eintragen
        AddHandler ADbasicSearch.Sprungliste_Position_eintragen, AddressOf Sprungliste_Position_eintragen

        AddHandler MIADsimToolbar.CheckedChanged, AddressOf MIADsimToolbar_CheckedChanged

        Simulink_Bedienelemente_einstellen()

    End Sub

#End Region

    ''' <summary>
    ''' On a timer error the network status turns red and reads "Error", with the full message in
    ''' the tooltip.
    ''' </summary>
    Private Sub Timer_error(Sender As ClassADwinTimer, ByVal errorMessage As String)
        tslNetwork.Text = "Error"
        tslNetwork.ToolTipText = errorMessage
        tslNetwork.ForeColor = Color.Red
    End Sub

    ''' <summary>
    ''' ADsim controls appear only when the licence matches the processor set in the compiler
    ''' options: 12 needs the T12 licence and 121 the T121 licence. Any other processor hides them;
    ''' for example, 121 with only a T12 licence hides them. The toolbar additionally requires its
    ''' menu item to be checked.
    ''' </summary>
    Public Sub Simulink_Bedienelemente_einstellen()
        Dim kannSimulink As Boolean = FLizenz.Gueltig_fuer_ADsim_T12 Or FLizenz.Gueltig_fuer_ADsim_T121
        Dim kannTSimulink As Boolean = False

        Select Case FCompilerOptions.intProcessor
            Case 12
                If FLizenz.Gueltig_fuer_ADsim_T12 Then kannTSimulink = True
            Case 121
                If FLizenz.Gueltig_fuer_ADsim_T121 Then kannTSimulink = True
        End Select

        ' der Toolstripbutton
        FProject.TSADsim.Visible = kannTSimulink And MIADsimToolbar.Checked
        ' die Menues
        FProject.CMADsim1.Visible = kannTSimulink
        FProject.CMADsim2.Visible = kannTSimulink
        FProject.CMADsim3.Visible = kannTSimulink
        FProject.CMADsimTrenner.Visible = kannTSimulink

        MIADsimToolbar.Visible = kannTSimulink
        TSMADsim.Visible = kannTSimulink

        ' Update is enabled regardless of licence, whenever the project is a Simulink project that
        ' contains a BAS file.
        ActionADsimUpdateProject.Enabled = FProject.isSimulinkProjekt And FProject.BasFileImProjekt

    End Sub

    Private Sub FHauptform_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        FSplash = Nothing

        Try
            ' If the working directory cannot be read, the error is shown and "c:\" is used
            ' instead.
            LetzterPfad = FSettings.UCdirWorking.Directory
        Catch ex As Exception
            Fehlermeldung(ex, Me)
            LetzterPfad = "c:\"
        End Try

        If Unsichtbar_Starten = False Then
            ' Every existing file named on the command line is opened; in RTF export mode each is
            ' exported right after opening.
            For Each DateiName As String In My.Application.CommandLineArgs
                If FileExists(DateiName) Then
                    FDatei.Datei_Typabhaengig_Oeffnen(DateiName)
                    If RTF_Export_und_exit = True Then doRTFExport_mit_gleichem_Dateinamen(True)
                End If
            Next

            ' If arguments were given but no document or project ended up open, for example only a
            ' missing file name, the application ends.
            If My.Application.CommandLineArgs.Count > 0 And ActiveMdiChild Is Nothing And FProject.AktuellesProjekt.Trim = "" Then
                Application.Exit()
                Exit Sub
            End If
        End If

        ' Ensures something is open: a new file when no project is loaded, otherwise the project's
        ' state is applied as after a window change.
        If ActiveMdiChild Is Nothing Then
            If FProject.AktuellesProjekt.Trim = "" Then
                ActionFileNew.Execute()
            Else
                MDIHatGewechselt()
            End If
        End If

        cADtools = New ClassADTools(ToolsToolStripMenuItem, ToolStripADTools, ILADtools)
        FSettings.ADTools_einstellen(ToolStripADTools, ToolsToolStripMenuItem, ToolStripSeperatorAdtools)

        If FLizenz.Demomode = True Then FLizenz.ShowDialog()

        ' The string constants are localized to English whatever the system culture is.
        StringConsts.Localize(New Globalization.CultureInfo("en"))

        FPar.AnzahlStellenDouble = FSettings.DigitsFParDouble


        ToolStripStatusLabelDeviceNo.ToolTipText = "Device No."
        ToolStripStatusLabelProzessor.ToolTipText = "Processor"
        ToolStripStatusLabelSystem.ToolTipText = "System"

        ' These items are disposed at every start, which takes them out of their menus.
        EnableTraceToolStripMenuItem.Dispose()
        DisableTraceToolStripMenuItem.Dispose()
        ToolStripSeparator16.Dispose()
        ResetTiCoToolStripMenuItem.Dispose()
        ToolStripSeparatorResetTico.Dispose()
        LoadBinFileToolStripMenuItem.Dispose()

        If FSettings.ShowRTFExportMenu = False Then
            RTFExportToolStripMenuItem.Dispose()
        End If

        FensterlisteToolStripMenuItem.Dispose()

        Me.Icon = ProgrammIcon
        CompilerPfade_Lesen()
        ADwinSoftwarVersion = Get_SoftwarePackageVersion()


        SearchToolStripMenuItem.Dispose()
        FehlerToolStripMenuItem.Dispose()

        AddHandler ADbasicSearch.FoundText, AddressOf FoundText
        AddHandler ADbasicSearch.GetNextSyntaxEdit, AddressOf GetNextSyntaxEdit
        AddHandler ADbasicSearch.SearchAllDocumentsOfProject, AddressOf UcAusgaben.FindDocumentsOfProject.SearchAllDocumentsOfProject


        If Not FileExists(CodeSnippetsDatei) Then
            Fehlermeldung(eFehlermeldung.Codesnippetsdatei_nicht_gefunden, CodeSnippetsDatei)
        End If

        If FSettings.BoldFontForOnlineValues = False Then
            ' A new Font built from the existing one keeps its family and size and changes only
            ' the style.
            ToolStripStatusLabelBusy.Font = New Drawing.Font(ToolStripStatusLabelBusy.Font, Drawing.FontStyle.Regular)
        Else
            ToolStripStatusLabelBusy.Font = New Drawing.Font(ToolStripStatusLabelBusy.Font, Drawing.FontStyle.Bold)
        End If

        Simulink_Bedienelemente_einstellen()

        ' When the call returns False and the form started hidden, it is made visible, maximized
        ' and shown in the taskbar. When it returns True, the stored start-up messages are read
        ' and a licence warning appears if there are any.
        If Simulink_Aufrufparameter_abarbeiten() = False Then
            'If Unsichtbar_Starten = True Then Fenster sichtbar machen (ist die Datei nicht vorhanden)
            If Unsichtbar_Starten = True Then
                Unsichtbar_Starten = False
                Me.Opacity = 1
                Me.Visible = True
                Me.WindowState = FormWindowState.Maximized
                Me.ShowInTaskbar = True
            End If
        Else
            Load_Registry_StartupMessages()
            If StartUpMessages > 0 Then

                Dim f As New fLicenseWarning
                f.Anzeigen(StartUpMessages)
            End If
        End If


        ' A start that is still hidden at this point closes the form.
        If Unsichtbar_Starten = True Then Me.Close()

        If RTF_Export_und_exit = True Then
            Application.Exit()
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' Splits "name=value" at "=": Part1 is the upper-cased text before the first "=", and Part2 is
    ''' set only when there is exactly one "=". For example, "Device=3" gives "DEVICE" and "3",
    ''' "a=b=c" gives "A" and "", and "flag" gives "FLAG" and "". A blank parameter leaves both
    ''' empty.
    ''' </summary>
    Public Sub Parameter_Zerlegen(ByVal Parameter As String, ByRef Part1 As String, ByRef Part2 As String)
        Part1 = ""
        Part2 = ""
        If Parameter.Trim = "" Then Exit Sub

        Dim strTempArray() As String = Parameter.Split("="c)
        Part1 = strTempArray(0).ToUpper
        If strTempArray.GetLength(0) = 2 Then Part2 = strTempArray(1)

    End Sub


#End Region

#Region "Simulink"


#End Region

End Class
End Namespace
