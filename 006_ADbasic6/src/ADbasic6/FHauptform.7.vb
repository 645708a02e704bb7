' Sets up and drives the ADbasic main window: the Load handler builds menus, renderers, docking
' layout and event wiring, and the Shown handler opens files named on the command line, loads the
' tools, trims menu items and may exit or boot the device. A timer object raises events with
' device data, errors and shutdown, and these update the status strip through Update_HeadStatus
' and Neue_ADwin_Daten. Search, error-list and to-do events move the caret across the MDI editor
' windows, recording positions in a jump list before and after each move.
' Simulink_Aufrufparameter_abarbeiten separately applies "/KEY=value" command-line options in
' their given order.
Option Explicit On
Imports IPC_Hilfe
Imports System.Globalization
Imports AlreVia
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.TextSource
Imports QWhale.Syntax


Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Runs before Shown; the order matters because later steps use objects built by earlier ones,
    ''' such as the actions created by Actions_anlegen and the Sprungliste created from the back and
    ''' forward actions.
    ''' </summary>
    Private Sub FHauptform_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Zaehler As Integer


        '------------------------------------------------------------------------------------------
        'Start des Programms, startet im Hintergrund, dabei das Fenster nicht anzeigen
        If Unsichtbar_Starten = True Then
            ' The form is hidden, made transparent and kept off the taskbar before it is first
            ' shown, so a background start never shows the window.
            Me.Visible = False
            Me.Opacity = 0
            Me.ShowInTaskbar = False
        End If
        '------------------------------------------------------------------------------------------



        '------------------------------------------------------------------------------------------
        'Initialisierung der Hilfesystemverbindung
        IPC_Help = New cIPC(Me)
        '------------------------------------------------------------------------------------------


        '------------------------------------------------------------------------------------------
        'In der Development Umgebung den Report mit den TEX Texten zu einer Datei mit der Liste
        'der Befehle kopieren
        If My.Application.CommandLineArgs.Count > 0 Then
            ' Scans every argument for /MAKEHELP. The option is compared in upper case, so
            ' "/makehelp" also matches.
            For Zaehler = 0 To My.Application.CommandLineArgs.Count - 1
                If My.Application.CommandLineArgs.Item(Zaehler).ToUpper = "/MAKEHELP" Then
                    ' The file path must be the argument right after /MAKEHELP. If /MAKEHELP is
                    ' the last argument, nothing is generated, but the form still closes.
                    If Zaehler < My.Application.CommandLineArgs.Count - 1 Then
                        Try
                            ' Any exception while creating the info file is caught and ignored, so
                            ' the form still reaches Close below.
                            If System.IO.File.Exists(My.Application.CommandLineArgs.Item(Zaehler + 1)) Then
                                Call IPC_Help.IPC_Hilfe_InfoDatei_Erzeugen(My.Application.CommandLineArgs.Item(Zaehler + 1))
                            Else
                                MessageBox.Show("Datei nicht vorhanden!" + vbNewLine + My.Application.CommandLineArgs.Item(Zaehler + 1), "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                        Catch ex As Exception

                        End Try
                    End If

                    ' In /MAKEHELP mode the form closes and Load exits at once, so none of the
                    ' menu, layout or timer setup below runs.
                    Me.Close()
                    Exit Sub
                End If
            Next Zaehler
        End If
        '------------------------------------------------------------------------------------------



        '------------------------------------------------------------------------------------------
        'Aktionen für Menüs und Toolbars anlegen
        Call Actions_anlegen()

        ' The main menu and the editor context menu share one renderer type. The toolbar renderer
        ' gets its overflow image through a shared member of cADwinRendererKopf rather than
        ' through an instance.
        MenuStrip.Renderer = New cADwinRendererMenu
        ContextMenuEditor.Renderer = New cADwinRendererMenu

        ' Images 0 to 2 of ILReiter are read by index, so that image list must hold at least three
        ' images in this order.
        ClassExToolSTripButton.imageEnabled = ILReiter.Images(0)
        ClassExToolSTripButton.imageDisabled = ILReiter.Images(1)
        cADwinRendererKopf.OverFlowButton = ILReiter.Images(2)
        '------------------------------------------------------------------------------------------


        '------------------------------------------------------------------------------------------
        'Toolboxfenster erzeugen
        Call Toolboxfenster_erzeugen()
        '------------------------------------------------------------------------------------------


        '------------------------------------------------------------------------------------------
        'Layout aus Register laden, wenn keins vorhanden ist, Standardlayout nehmen
        If classUcDockManager.LoadLayoutFromRegistry() = False Then
            ' When the registry holds no saved layout, the default-layout menu handler is called
            ' directly with a Nothing sender, so that handler must not rely on its sender.
            Call RestoreDefaultLayoutToolStripMenuItem_Click(Nothing, New EventArgs)
        End If
        '------------------------------------------------------------------------------------------


        '------------------------------------------------------------------------------------------
        'das Hauptfenster so platzieren, daß alle Pixel im sichtbaren Bereich vorhanden sind
        Call FormImSichtbarenBereich(Me)
        '------------------------------------------------------------------------------------------


        ToolStripDateien.Renderer = New cADwinRendererKopf


        FProject.ContextMenuProject.Renderer = New cADwinRendererMenu
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'zuletzt benutzte Dateien in das Menu laden
        Call GetRecentFiles()
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'zuletzt benutzte Projecte in das Menu laden
        Call GetRecentProjects()
        '------------------------------------------------------------------------------------------


        '------------------------------------------------------------------------------------------
        Call Update_HeadStatus()
        '------------------------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'Boarddevice einstellen
        If FCompilerOptions.shtDeviceNo > 0 Then
            ' A device number of 0 or less leaves the driver's current device number unchanged.
            clADwinTimer.ADwinDevice.DeviceNumber = FCompilerOptions.shtDeviceNo
        End If
        '------------------------------------------------------------------------------------------


        AddHandler clADwinTimer.Timer_hat_sich_abgeschaltet, AddressOf Timer_hat_sich_abgeschaltet
        ' Timer_error colours the network label red. Timer_hat_sich_abgeschaltet later resets that
        ' label and refreshes the status strip.
        AddHandler clADwinTimer.Timer_error, AddressOf Timer_error

        'Handler auf den Timer
        AddHandler clADwinTimer.Neue_Daten, AddressOf Neue_ADwin_Daten


        '-------------------------------------------------------------------------------------------------
        'Handler auf die Controls einrichten
        AddHandler UcAusgaben.OutputFenster.MarkErrorLine, AddressOf Me.JumpToErrorLine

        AddHandler UcAusgaben.ToDoFenster.JumpToToDo, AddressOf Me.JumpToToDo

        ' Both the parameter scan and the declarations list jump through the same JumpToLine
        ' handler.
        AddHandler UcAusgaben.ParameterScan.JumpToLine, AddressOf Me.JumpToLine
        AddHandler UcAusgaben.Declarations.JumpToLine, AddressOf Me.JumpToLine
        ' The same handler is attached to the before-jump and after-jump events, so the
        ' project-wide search records the position both before and after it moves.
        AddHandler UcAusgaben.FindDocumentsOfProject.VorEinemSprung, AddressOf Me.SuchSprungEintragen
        AddHandler UcAusgaben.FindDocumentsOfProject.NachEinemSprung, AddressOf Me.SuchSprungEintragen
        '-------------------------------------------------------------------------------------------------


        '--------------------------------------------------------------
        Sprungliste = New cSprungliste(ActionZurueckSpringen, ActionVorSpringen)
        ' The jump list receives the back and forward actions and raises Springe when the user
        ' navigates. Springe then moves the editor.
        AddHandler Sprungliste.Springe, AddressOf Me.Springe
        '--------------------------------------------------------------


        'Menues in die Menueleiste einhängen
        Call DebugMenusEinstellen()
        ' The menu setup calls run after the timer and output handlers are attached, and before
        ' the search dialog's jump-list events are wired below.
        Call HilfeMenues_einstellen()

        Call SetzeEditorADwinSystem()

        Call ToolsMenusEinstellen()

        Call ExActionsEinstellen()

        Call ProjectMenusEinstellen()


        ' Search results report positions through these three events, so a search jump can be
        ' undone with the back action.
        AddHandler ADbasicSearch.Sprungliste_Position_merken, AddressOf Me.Sprungliste_Position_merken
        AddHandler ADbasicSearch.Sprungliste_Gemerkte_Position_eintragen, AddressOf Me.Sprungliste_Gemerkte_Position_eintragen
        AddHandler ADbasicSearch.Sprungliste_Position_eintragen, AddressOf Me.Sprungliste_Position_eintragen
    End Sub
    ''' <summary>
    ''' Called by the timer when communication fails. The message is shown only as the tooltip,
    ''' while the label itself shows just "Error".
    ''' </summary>
    Private Sub Timer_error(ByVal Sender As ClassADwinTimer, ByVal errorMessage As String)
        tslNetwork.Text = "Error"
        tslNetwork.ToolTipText = errorMessage
        tslNetwork.ForeColor = Color.Red
    End Sub
    ''' <summary>
    ''' Hides the ADsim toolbar button on the project window.
    ''' </summary>
    Public Sub Simulink_Bedienelemente_einstellen()
        FProject.TSADsim.Visible = False
    End Sub
    ''' <summary>
    ''' Runs once the window is first shown, after Load has finished. It opens the files named on
    ''' the command line, loads the ADTools and applies the final UI trimming.
    ''' </summary>
    Private Sub FHauptform_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown

        'den Splash schließen
        FSplash = Nothing

        '-----------------------------------------------------------------------------
        'Standarddirectory setzen, wenn vorhanden
        Try
            ' If reading the working directory throws, the error is reported and the last path
            ' falls back to "c:\".
            LetzterPfad = FSettings.UCdirWorking.Directory
        Catch ex As Exception
            Fehlermeldung(ex, Me)
            LetzterPfad = "c:\"
        End Try
        '-----------------------------------------------------------------------------

        '---------------------------------------------------------------------------
        If Unsichtbar_Starten = False Then

            '-----------------------------------------------------------------------------
            'Das ganze CommandLineArgs Array bearbeiten, zum ersten Mal, verantwortlich
            'für das Öffnen von Dateien
            For Each StringTemp As String In My.Application.CommandLineArgs
                ' Each argument that names an existing file is opened according to its type.
                ' Options such as "/B" are not files and are skipped here.
                If FileExists(StringTemp) Then
                    FDatei.Datei_Typabhaengig_Oeffnen(StringTemp)

                    ' In RTF-export mode each file is exported right after it opens. The
                    ' application exits further down.
                    If RTF_Export_und_exit = True Then
                        doRTFExport_mit_gleichem_Dateinamen(True)
                    End If
                End If
            Next
            '-----------------------------------------------------------------------------

            If My.Application.CommandLineArgs.Count > 0 And Me.ActiveMdiChild() Is Nothing And FProject.AktuellesProjekt = "" Then
                ' When arguments were given but no window or project was opened from them, the
                ' program exits. For example, a start with only "/B" and no project ends here.
                ' This check runs only when the program was not started invisibly.
                Application.Exit()
                Exit Sub
            End If
        End If
        '-----------------------------------------------------------------------------

        '-----------------------------------------------------------------------------
        If Me.ActiveMdiChild Is Nothing Then
            ' With no open editor, a new empty file is created if no project is loaded. Otherwise
            ' the MDI-change logic runs so the project view reflects the state with no active
            ' child.
            If FProject.AktuellesProjekt.Trim() = "" Then
                ActionFileNew.Execute()
            Else
                Call MDIHatGewechselt()
            End If
        End If
        '-----------------------------------------------------------------------------

        '------------------------------------------------------------------------------------------
        'ADTools laden
        cADtools = New ClassADTools(ToolsToolStripMenuItem, ToolStripADTools, ILADtools)

        'die ADTools einstellen
        FSettings.ADTools_einstellen(ToolStripADTools, ToolsToolStripMenuItem, ToolStripSeperatorAdtools)
        '------------------------------------------------------------------------------------------



        If FLizenz.Demomode = True Then
            'das Lizenzfenster aufrufen
            FLizenz.ShowDialog()
        End If

        ' The editor library's built-in strings are switched to English whatever the system
        ' culture is.
        StringConsts.Localize(New CultureInfo("en"))

        ' Disposing these items removes them from their menus for good. Later code must not touch
        ' them, because they are disposed objects.
        ClearDataToolStripMenuItem.Dispose()
        ClearProcessToolStripMenuItem.Dispose()
        EnableTimingAnalyserToolStripMenuItem.Dispose()
        ToolStripMenuItemTrennerDebug.Visible = False
        MakeAllBinFilesOfProjectToolStripMenuItem.Dispose()
        ToolStripMenuItemMakeAllTrenner.Dispose()
        EnableTraceToolStripMenuItem.Dispose()
        DisableTraceToolStripMenuItem.Dispose()
        ToolStripSeparator16.Dispose()

        ' The EM label and its caption are hidden, although Neue_ADwin_Daten still writes EM
        ' values into the hidden label.
        STTiming.Visible = False
        ToolStripStatusLabelEM.Visible = False
        TSSL_EM.Visible = False
        ToolStripStatusLabelDeviceNo.ToolTipText = "Device No."
        ToolStripStatusLabelProzessor.ToolTipText = "ADwin CPU"

        CreateCallTreeInfofileToolStripMenuItem.Dispose()
        ShowCallTreeToolStripMenuItem.Dispose()
        StackTestToolStripMenuItem.Dispose()
        StackTestAnalysisToolStripMenuItem.Dispose()

        TSMADsim.Dispose()

        ' The RTF export menu item is removed only when the setting turns it off. It stays for RTF
        ' export mode from the command line.
        If FSettings.ShowRTFExportMenu = False Then
            RTFExportToolStripMenuItem.Dispose()
        End If

        FensterlisteToolStripMenuItem.Dispose()

        ' CompilerPfade_Lesen runs here, after the command-line files were opened.
        Me.Icon = ProgrammIcon

        CompilerPfade_Lesen()

        SearchToolStripMenuItem.Dispose()
        FehlerToolStripMenuItem.Dispose()

        ' These search handlers are attached in Shown, while the jump-list search handlers were
        ' attached in Load. Searching therefore works only after the window has been shown.
        AddHandler ADbasicSearch.FoundText, AddressOf Me.FoundText
        AddHandler ADbasicSearch.GetNextSyntaxEdit, AddressOf Me.GetNextSyntaxEdit
        ' A search over all project documents is handed straight to the output pane's search
        ' component, not to this form.
        AddHandler ADbasicSearch.SearchAllDocumentsOfProject, AddressOf UcAusgaben.FindDocumentsOfProject.SearchAllDocumentsOfProject


        ' A missing code snippets file is only reported. Startup continues without it.
        If FileExists(CodeSnippetsDatei) = False Then
            Fehlermeldung(eFehlermeldung.Codesnippetsdatei_nicht_gefunden, CodeSnippetsDatei)
        End If


        ' A new Font is built from the current one with only the style changed, so family and size
        ' are kept.
        If FSettings.BoldFontForOnlineValues = False Then
            ToolStripStatusLabelBusy.Font = New Font(ToolStripStatusLabelBusy.Font, FontStyle.Regular)
        Else
            ToolStripStatusLabelBusy.Font = New Font(ToolStripStatusLabelBusy.Font, FontStyle.Bold)
        End If


        ' An invisible start performs the full setup and then exits without any user interaction.
        If Unsichtbar_Starten = True Then
            Application.Exit()
        End If

        ' After the RTF exports done in the file loop above, the application exits and the form
        ' closes.
        If RTF_Export_und_exit = True Then
            Application.Exit()
            Me.Close()
        End If

        ' Booting the device is done last, after all menus and handlers are ready.
        If Kommunikation_Starten = True Then
            ActionBoot.Execute()
        End If


        MIADsimToolbar.Visible = False

    End Sub
    ''' <summary>
    ''' Splits one argument at '=' and returns the key in upper case and the value unchanged. For
    ''' example, "/dno=3" gives "/DNO" and "3". With no '=', Part2 stays empty. With two or more '='
    ''' signs, as in "/P=12=x", the split yields three parts, so Part2 also stays empty.
    ''' </summary>
    Public Sub Parameter_Zerlegen(ByVal Parameter As String, ByRef Part1 As String, ByRef Part2 As String)
        Dim Parameterunterteilung() As String

        ' Both outputs are cleared first, so a blank argument returns two empty strings instead of
        ' the previous call's values.
        Part1 = ""
        Part2 = ""

        ' A blank or whitespace-only argument returns before Split runs.
        If Parameter.Trim() = "" Then Exit Sub

        ' Only the key is upper-cased. Callers that need a case-insensitive value upper-case it
        ' themselves, as the "/S" branch does.
        Parameterunterteilung = Parameter.Split(CChar("="))
        Part1 = Parameterunterteilung(0).ToUpper

        ' Exactly two parts are needed for a value. "key=value" counts, while "key" or "a=b=c"
        ' does not.
        If Parameterunterteilung.GetLength(0) = 2 Then
            Part2 = Parameterunterteilung(1)
        End If
    End Sub
    ''' <summary>
    ''' Applies the options in the order they appear on the command line. It returns False at the
    ''' first invalid option or at any exception, and True otherwise. Settings from options handled
    ''' before a failing one stay in effect.
    ''' </summary>
    Public Function Simulink_Aufrufparameter_abarbeiten() As Boolean
        Dim Parameter As String
        Dim Part1 As String = ""
        Dim Part2 As String = ""
        Dim boo As Boolean

        Try
            ' Options not listed below, including "/HD", cause no action. After "/EXIT" requests
            ' Close, the loop still goes on with any remaining options.
            For Each Parameter In My.Application.CommandLineArgs()

                Parameter_Zerlegen(Parameter, Part1, Part2)

                ' Keys are compared in upper case, as Parameter_Zerlegen returns them. A value
                ' such as "/PRN=file.abp" therefore matches "/PRN" whatever its case.
                Select Case Part1
                    Case "/PRN"
                        '----------------------------------------------------------------
                        'kleine Datei laden
                        If System.IO.Path.GetExtension(Part2).ToUpper = ".ABP" AndAlso FileExists(Part2) Then
                            ' The file is opened only if its extension is .ABP in any case and the
                            ' file exists. Otherwise the option is rejected.
                            FDatei.Datei_Typabhaengig_Oeffnen(Part2)
                        Else
                            MessageBox.Show("Error in Parameter " + Parameter, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                        '----------------------------------------------------------------

                    Case "/B"
                        '----------------------------------------------------------------
                        'Boot die ADwin durch
                        ActionBoot.Execute()

                        ' After booting, a communication test must succeed, or the whole option
                        ' list is rejected.
                        If clADwinTimer.ADwinDevice.TestCommunication() <> AlreVia.Driver.CommunicationState.CommunicationOk Then
                            MessageBox.Show("Error in Parameter " + Parameter, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                        '----------------------------------------------------------------

                    Case "/LOADALL"
                        '----------------------------------------------------------------
                        'laden aller angewählten Prozesse auf die ADWin
                        Call LoadSelected(True)
                        '----------------------------------------------------------------

                    Case "/STARTALL"
                        '----------------------------------------------------------------
                        'Starte alle Prozesse
                        For Zaehler As Integer = 1 To 10
                            ' Processes 1 to 10 are checked, and only those already in Loaded
                            ' status are started. This makes "/LOADALL" the option to give before
                            ' "/STARTALL".
                            If clADwinTimer.ADwinDevice.Processes(Zaehler).Info.Status = AlreVia.Driver.ProcessStatus.Loaded Then
                                clADwinTimer.ADwinDevice.Processes(Zaehler).Start()
                            End If
                        Next Zaehler
                    '----------------------------------------------------------------

                    Case "/P"
                        '----------------------------------------------------------------
                        'Setzen des Processortyps
                        Select Case Part2
                            ' Only the exact values "12" and "121" are accepted. For example,
                            ' "/P=121" sets processor 121, which the status bar shows as "T12.1".
                            Case "12"
                                FCompilerOptions.intProcessor = 12
                            Case "121"
                                FCompilerOptions.intProcessor = 121
                            Case Else
                                MessageBox.Show("Error in Parameter " + Parameter, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                        End Select
                        '----------------------------------------------------------------

                    Case "/S"
                        '----------------------------------------------------------------
                        'Setzen des Systems
                        Select Case Part2.ToUpper
                            ' The system value is matched case-insensitively, and "PII" is the
                            ' only value accepted.
                            Case "PII"
                                FCompilerOptions.intADwinSystem = 6000

                            Case Else
                                MessageBox.Show("Error in Parameter " + Parameter, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                        End Select
                        '----------------------------------------------------------------

                    Case "/DNO"
                        '----------------------------------------------------------------
                        'Setzen der Devicenummer
                        Dim intDeviceNo As Short
                        ' The device number must parse as a Short. "abc" or "70000" fails and ends
                        ' processing with False.
                        boo = Short.TryParse(Part2, intDeviceNo)
                        If boo = False Then
                            MessageBox.Show("Error in Parameter " + Parameter, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        Else
                            FCompilerOptions.shtDeviceNo = intDeviceNo

                            ' The new device number is applied through the compiler-options update
                            ' path, not written straight into the driver.
                            Call Geaenderte_CompilerOptions_setzen()
                        End If
                        '----------------------------------------------------------------

                    Case "/EXIT"
                        '----------------------------------------------------------------
                        'Das Programm mit exit beenden
                        Me.Close()

                        '----------------------------------------------------------------
                    Case "/HD"
                        'bedeutet, es wurde eine harddisk image gesaved

                End Select
            Next
        Catch ex As Exception
            ' Any exception while processing options is swallowed and reported to the caller only
            ' as False.
            Return False
        End Try

        ' Reached only when every option was accepted or ignored.
        Return True
    End Function

    '-----------------------------------------------------------------------------------------------------------------------------------------
    Public Sub FoundText(ByVal Sender As Object, ByRef MySyntaxEdit As SyntaxEdit)
        ' Brings the editor window that holds a search hit to the front. If the active window
        ' already holds that editor, nothing changes. Otherwise every MDI child is checked, and
        ' the first one whose editor is the same object is activated.
        Dim MyADbasicEditorFenster As FEditorFenster 'Das Fenster, in den gesucht werden soll, wird mit Hinzunahme der verschiedenen
        'Formulare gesucht

        If Me.ActiveMdiChild Is Nothing Then Exit Sub

        ' Each MDI child is treated as an FEditorFenster, here and in the loop below.
        MyADbasicEditorFenster = Me.ActiveMdiEditorFenster

        'Wenn das aktive Fenster nicht das übereinstimmende Fenster darstellt, müssen alle anderen aktiven Fenster durchsucht werden
        If MyADbasicEditorFenster.SyntaxEdit IsNot MySyntaxEdit Then
            'Schleife über alle Child Fenster die original vom Typ ADbasicEditorFenster sind

            For Each MyMDIChild As Form In MdiChildren

                'in den Fenstertyp casten, der dabei entstandene Member SyntaxEdit kann 
                MyADbasicEditorFenster = CType(MyMDIChild, FEditorFenster)


                'Teste ob die SyntaxEdit Felder einen Text enthalten, der mit den gerade im aktuellen Fenster gesuchten
                ' Text übereinstimmt
                If MyADbasicEditorFenster.SyntaxEdit Is MySyntaxEdit Then
                    'wenn das Fenster gefunden wurde, aktivieren
                    MyADbasicEditorFenster.Activate()
                    ' The search stops at the first window whose editor matches, because each
                    ' editor belongs to one window.
                    Exit Sub
                End If

            Next MyMDIChild
        End If

    End Sub
    ''' <summary>
    ''' Returns through NextSyntaxEdit the editor the search should continue in. With no current
    ''' editor, it returns the active window's editor. With the OpenDocuments target, it returns the
    ''' next visible window's editor in MdiChildren order, wrapping around. In every other case it
    ''' returns Nothing.
    ''' </summary>
    Public Sub GetNextSyntaxEdit(ByVal Sender As Object,
                                 ByRef NextSyntaxEdit As SyntaxEdit,
                                 ByVal ActualSyntaxEdit As SyntaxEdit,
                                 ByVal Target As ADbasicSearchDialog.eSearchTarget,
                                 ByVal Rueckwaerts As Boolean)

        ' The index starts at -1 and is set only if the current editor is found among the
        ' children.
        Dim ChildIndex As Integer = -1
        Dim NeueSuche As Boolean
        Dim LocalMDIChild As FEditorFenster

        NeueSuche = False
        ' Cleared first, so each path that finds nothing hands Nothing back to the caller.
        NextSyntaxEdit = Nothing

        ' A Nothing current editor marks the start of a search. The active window is the starting
        ' point, or Nothing if no window is open.
        If ActualSyntaxEdit Is Nothing Then
            'wenn kein eintrag vorhanden ist dann das aktive Fenster zurückgeben zum Start suchen
            If Me.ActiveMdiChild IsNot Nothing Then NextSyntaxEdit = Me.ActiveMdiEditorFenster.SyntaxEdit

            Exit Sub
        End If

        ' For any other search target the method leaves NextSyntaxEdit as Nothing.
        If Target = ADbasicSearchDialog.eSearchTarget.OpenDocuments Then
            'wenn über alle offenen Fenster gesucht werden soll

            'den Index des aktuellen Fensters bestimmen
            For Zaehler As Integer = 0 To MdiChildren.Length - 1
                LocalMDIChild = CType(MdiChildren(Zaehler), FEditorFenster)

                If LocalMDIChild.SyntaxEdit Is ActualSyntaxEdit Then
                    If Rueckwaerts = False Then
                        ' The neighbour index can fall outside the array and is wrapped inside the
                        ' loop below. For example, with 3 children and the current editor at index
                        ' 2, searching forward gives 3, which becomes 0.
                        ChildIndex = Zaehler + 1
                    Else
                        ChildIndex = Zaehler - 1
                    End If

                    NeueSuche = True
                    Exit For
                End If
            Next Zaehler

            ' If the current editor was not found in any child, no next editor is chosen.
            If NeueSuche = True Then
                'Schleife über alle Child Fenster die original vom Typ ADbasicEditorFenster sind
                For Zaehler As Integer = 0 To MdiChildren.Length - 1
                    'noch eine Sicherung einbauen
                    If ChildIndex >= MdiChildren.Length Then ChildIndex = 0
                    ' Searching backward from index 0 gives -1, which wraps to the last child.
                    If ChildIndex < 0 Then ChildIndex = MdiChildren.Length - 1

                    'in den Fenstertyp casten, der dabei entstandene Member SyntaxEdit kann 
                    LocalMDIChild = CType(MdiChildren(ChildIndex), FEditorFenster)

                    ' Hidden windows are skipped by stepping further in the same direction. The
                    ' loop runs at most MdiChildren.Length times, so if every window is hidden the
                    ' result stays Nothing.
                    If LocalMDIChild.Visible = True Then
                        NextSyntaxEdit = LocalMDIChild.SyntaxEdit
                        Exit Sub
                    Else
                        If Rueckwaerts = False Then
                            ChildIndex += 1
                        Else
                            ChildIndex -= 1
                        End If
                    End If
                Next Zaehler
            End If
        End If
    End Sub


    ''' <summary>
    ''' Shows the line of a selected output-list error. It opens the file if needed, clears old
    ''' error marks in every window, moves the caret and marks the line. ZeileNr is 1-based.
    ''' </summary>
    Public Sub JumpToErrorLine(ByVal Datei As String, ByVal ZeileNr As Integer)
        Dim FensterMitZeile As FEditorFenster
        Dim MyChildWindow As Form

        ' Does nothing while the output list has no entries.
        If UcAusgaben.OutputFenster.InfoListe.Zeilen.Count <= 0 Then Exit Sub

        ' The position is recorded before and after the jump, so the back action returns to where
        ' the user was.
        Sprung_Eintragen()

        'die Markierung des letzten Eintrags löschen
        For Each MyChildWindow In MdiChildren
            ' Error marks are removed from every open window, not just the target, so only one
            ' error is marked at a time.
            CType(MyChildWindow, FEditorFenster).Parser.Unmark_Errors()
        Next

        'paroie des Fensters mit dem aktuellen Eintrag ->Dateiname
        FensterMitZeile = Nothing
        If Me.ActiveMdiChild IsNot Nothing Then
            FensterMitZeile = Me.ActiveMdiEditorFenster
        End If

        ' File names are compared case-insensitively with the active window's full path. When they
        ' match, that window is reused and no file is opened.
        If FensterMitZeile IsNot Nothing _
            AndAlso Datei.ToUpper = FensterMitZeile.DateiInfo.DateiNameMitPfad.ToUpper Then
            'Dann haben wir bereits das Fenster zur Anzeige

        ElseIf FileExists(Datei) Then
            ' A new editor window is created only if the file is not already open and visible.
            If IstDieDateiBereitsOffenUndSIchtbar(Datei) = False Then
                'Neues Fenster erzeugen
                Call neues_Editorfenster(Datei, True, False)
            End If
        Else
            ' When the file does not exist and is not the active one, the jump is abandoned after
            ' the first position was recorded.
            Exit Sub
        End If


        'nun das neue Fenster auf Höhe der Syntaxdatei bringen
        FensterMitZeile = Me.ActiveMdiEditorFenster

        ' The target is taken again as the active window, so the opening step above must leave the
        ' file's window active.
        FensterMitZeile.SyntaxEdit.Focus()

        With FensterMitZeile.SyntaxEdit.Source
            .BeginUpdate()

            ' The update block is closed in Finally, so EndUpdate runs even if moving the caret
            ' throws. The state flag is combined with Or so other notify bits set on the source
            ' are kept.
            Try
                '----------------------------------------------------------------------------------------
                'die Haupt Sprungliste der des ADbasic Hauptprogramms wird bei Änderung des Textes 
                'ungültig, daher immer löschen
                CType(FensterMitZeile.SyntaxEdit.Source, ITextNotify).State = CType(FensterMitZeile.SyntaxEdit.Source, ITextNotify).State Or NotifyState.RefreshSprungliste
                '----------------------------------------------------------------------------------------

                If ZeileNr > 0 Then FensterMitZeile.SyntaxEdit.MoveToLine(ZeileNr - 1)
            Finally
                ' Each BeginUpdate here is matched by exactly one EndUpdate.
                .EndUpdate()
            End Try
        End With

        If ZeileNr > 0 Then FensterMitZeile.MarkError(ZeileNr)

        ' The second entry records the new position as the jump target.
        Sprung_Eintragen()
    End Sub

    Public Sub JumpToToDo(ByVal Zeile As Integer)
        Dim ToDoFenster As FEditorFenster

        ' The position is recorded before the check below, so an entry is made even when no window
        ' is open.
        Sprung_Eintragen()

        If ActiveMdiChild Is Nothing Then Exit Sub

        ToDoFenster = Me.ActiveMdiEditorFenster

        ' The caret moves first and the editor takes focus second. Then the new position is
        ' recorded.
        ToDoFenster.SyntaxEdit.MoveToLine(Zeile - 1)
        ToDoFenster.SyntaxEdit.Focus()
        Sprung_Eintragen()
    End Sub

    ''' <summary>
    ''' Rebuilds the status strip and the command states from the compiler options and the active
    ''' editor. It runs after timer shutdown and at startup.
    ''' </summary>
    Private Sub Update_HeadStatus()
        Dim ADbasicFenster As FEditorFenster
        Dim Editor_vorhanden As Boolean

        ' Decides whether the print and print-preview buttons are enabled.
        Editor_vorhanden = (ActiveMdiChild IsNot Nothing) 'not NO Fenster vorhanden

        ADbasicFenster = Nothing
        If ActiveMdiChild IsNot Nothing Then
            ADbasicFenster = Me.ActiveMdiEditorFenster
        End If

        ' With no active window, Nothing is passed to the project's process info update.
        Call FProject.Update_ProzessInfos(ADbasicFenster)


        '-----------------------------------------------------------------------
        If STDebug.Enabled <> ActionDebugDebugMode.Checked Then
            ' Enabled is written only when it differs from the current value.
            STDebug.Enabled = ActionDebugDebugMode.Checked
        End If

        STStackTest.Visible = False
        '-----------------------------------------------------------------------


        '-----------------------------------------------------------------------
        If FCompilerOptions.blnAutostart = True And FCompilerOptions.blnDoNotUseDevice = False Then
            ' The compile command's caption depends on autostart, and autostart counts only when a
            ' device is in use.
            Call ActionBuildCompile.Neue_Einstellungen("Compile and Autostart", "Compile and Autostart", 33)
        Else
            Call ActionBuildCompile.Neue_Einstellungen("Compile", "Compile", 23)
        End If
        '-----------------------------------------------------------------------

        '-----------------------------------------------------------------------
        If FCompilerOptions.blnDoNotUseDevice Then
            ToolStripStatusLabelDeviceNo.Text = ""

            ' Without a device the timer is switched off here. This also causes the delay display
            ' below to be disabled.
            clADwinTimer.Timer_ist_an = False
        Else
            ' The device number is shown in hexadecimal. For example, 1 gives "1 Hex" and 336
            ' gives "150 Hex".
            ToolStripStatusLabelDeviceNo.Text = Hex(FCompilerOptions.shtDeviceNo) & " Hex"
        End If

        ToolStripStatusLabelPMText.Text = "PM:"
        ToolStripStatusLabelDXText.Text = "DX:"

        ' Processor 121 is shown as "T12.1", and any other number as "T" followed by it, so 12
        ' gives "T12".
        ToolStripStatusLabelProzessor.Text = "T" + If(FCompilerOptions.intProcessor = 121, "12.1", FCompilerOptions.intProcessor.ToString)
        ToolStripStatusLabelSystem.Text = FCompilerOptions.ComboBoxSystem.Text

        ' Only a ProII system adds the TiCo and module selections to the label and gets the longer
        ' tooltip.
        If FCompilerOptions.ADwinSystem = FCompilerOptions.eADwinSystem.ProII Then
            ToolStripStatusLabelSystem.ToolTipText = "System, TiCo and Module Address"

            'Die Auswahl von TICo und Modul nur bei der ProII anzeigen
            ToolStripStatusLabelSystem.Text += "  " + FCompilerOptions.ComboBoxTiCo.Text + "  " + FCompilerOptions.ComboBoxModul.Text
        Else
            ToolStripStatusLabelSystem.ToolTipText = "System"
        End If


        ' With the timer off, the delay display is cleared so no stale values remain.
        If clADwinTimer.Timer_ist_an = False Then
            Call Disable_Delayanzeige()
        End If

        PrintToolStripButton.Enabled = Editor_vorhanden
        PrintPreviewToolStripButton.Enabled = Editor_vorhanden

        ' The timer's on/off state is mirrored into the enable-timer action's check mark.
        ActionEnableTimer.Checked = clADwinTimer.Timer_ist_an
    End Sub
    ''' <summary>
    ''' Handles each data update from the timer. It shows the active process's delay, the CPU load
    ''' and the memory figures, and passes the data on to the debug window.
    ''' </summary>
    Private Sub Neue_ADwin_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        Dim Fenster As FEditorFenster
        Dim ProzessNo As Integer

        If ActiveMdiChild Is Nothing = False Then
            'Delayanzeige, nur ausschalten wenn der Prozess wirklich geladen ist
            Fenster = Me.ActiveMdiEditorFenster


            ' The delay display is shown only for a main code file whose process number is loaded
            ' on the device. All other cases turn it off.
            If Fenster.DateiInfo.DateiTyp = FEditorFenster.ADbasicEditorDateiInfo.enuDateiTyp.Hauptcodefile Then
                ProzessNo = Fenster.DateiInfo.Processnumber

                ' The loaded check reads the timer's own data object, not the Daten passed to this
                ' handler.
                If clADwinTimer.ADwinDaten.ProcessLoaded(ProzessNo) Then
                    Call Enable_Delayanzeige(ProzessNo, Daten)
                Else
                    Call Disable_Delayanzeige()
                End If
            Else
                Call Disable_Delayanzeige()
            End If
        Else
            Call Disable_Delayanzeige()
        End If

        ' A load of -1 shows "-". Other values get a percent sign, so 42 shows "42%".
        ToolStripStatusLabelBusy.Text = If(Daten.Auslastung = -1, "-", Daten.Auslastung.ToString + "%")

        ' Loads below 90 are black and 90 or more are red. The -1 case counts as below 90.
        ToolStripStatusLabelBusy.ForeColor = If(Daten.Auslastung < 90, Color.Black, Color.Red)

        ' Processor numbers above 8 show PM and DX or SX memory. Lower numbers show only
        ' transputer memory in the DX field.
        If FCompilerOptions.intProcessor > 8 Then
            ToolStripStatusLabelPM.Text = Daten.Mem_PM.ToString("#,###,###,##0")

            ' When DX memory is 0 or less, SX memory is shown in its place and the caption
            ' switches to "SX:".
            If Daten.Mem_DX > 0 Then
                ToolStripStatusLabelDX.Text = Daten.Mem_DX.ToString("#,###,###,##0")
                ToolStripStatusLabelDXText.Text = "DX:"
            Else
                ToolStripStatusLabelDX.Text = Daten.Mem_SX.ToString("#,###,###,##0")
                ToolStripStatusLabelDXText.Text = "SX:"
            End If

            ' For T18 and T18U the values get a " kB" suffix and the EM and DM fields are cleared.
            ' The format places a group separator every three digits, so 1234567 shows as
            ' "1,234,567" in an English culture.
            If Daten.Processor_Type = AlreVia.Driver.ProcessorType.T18 Or Daten.Processor_Type = AlreVia.Driver.ProcessorType.T18U Then
                ToolStripStatusLabelPM.Text += " kB"
                ToolStripStatusLabelDX.Text += " kB"

                ToolStripStatusLabelEM.Text = ""
                ToolStripStatusLabelDM.Text = ""
            Else
                ToolStripStatusLabelEM.Text = Daten.Mem_EM.ToString("#,###,###,##0")
                ToolStripStatusLabelDM.Text = Daten.Mem_DM.ToString("#,###,###,##0")
            End If
        Else
            ToolStripStatusLabelPM.Text = ""
            ToolStripStatusLabelEM.Text = ""
            ToolStripStatusLabelDM.Text = ""
            ' On these processors the PM, EM and DM fields are cleared and only transputer memory
            ' is shown.
            ToolStripStatusLabelDX.Text = Daten.Mem_Transputer.ToString("#,###,###,##0")
        End If

        ' The debug window receives every update, whatever the active window is.
        Call UcAusgaben.DebugFenster.DoDebugInfo(Daten)
    End Sub
    ''' <summary>
    ''' Called when the timer stops. It clears the load, memory and network fields and resets the
    ''' network colour set by Timer_error, then rebuilds the rest through Update_HeadStatus.
    ''' </summary>
    Private Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
        ToolStripStatusLabelBusy.Text = ""
        ToolStripStatusLabelPM.Text = ""
        ToolStripStatusLabelEM.Text = ""
        ToolStripStatusLabelDM.Text = ""
        ToolStripStatusLabelDX.Text = ""
        tslNetwork.Text = ""
        tslNetwork.ToolTipText = ""
        tslNetwork.ForeColor = Color.Black

        Call Update_HeadStatus()
    End Sub


    '------------------------------------------------------------------------------------------------------
    Private Sub GetRecentFiles()
        ' Fills the recent-files menu from stored values and makes each entry open its file when
        ' clicked.
        Dim RecentFiles As ClassRecentFiles
        Dim MyItem As ToolStripMenuItem

        ' The "File" key selects which stored list the helper reads. Recent projects are loaded
        ' separately by GetRecentProjects.
        RecentFiles = New ClassRecentFiles(Me.RecentFilesToolStripMenuItem, "File")

        'letzten Files lesen und Eintragen
        RecentFiles.ReadValues()


        'Handler eintragen
        For Each MyItem In Me.RecentFilesToolStripMenuItem.DropDownItems
            ' Every drop-down entry gets the same click handler, which works out from the clicked
            ' item which file to open.
            AddHandler MyItem.Click, AddressOf OpenRecentFile
        Next
    End Sub
    ''' <summary>
    ''' Stores a file name in the recent-files list through WriteValues, then attaches
    ''' OpenRecentFile again to every current drop-down entry.
    ''' </summary>
    Public Sub AddRecentFilesEntry(ByVal Dateiname As String)
        Dim RecentFiles As ClassRecentFiles
        Dim MyItem As ToolStripMenuItem

        ' A new helper is built on each call over the same menu item and key, so it shares no
        ' state with the one used in GetRecentFiles.
        RecentFiles = New ClassRecentFiles(Me.RecentFilesToolStripMenuItem, "File")


        'letzten Files lesen und Eintragen
        RecentFiles.WriteValues(Dateiname)

        'Handler eintragen
        For Each MyItem In Me.RecentFilesToolStripMenuItem.DropDownItems
            ' The handler is attached to every entry present after writing, not only to the new
            ' one.
            AddHandler MyItem.Click, AddressOf OpenRecentFile
        Next
    End Sub


End Class
End Namespace
