Imports QWhale.Editor.TextSource

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the command-line arguments in the order given, and each switch acts at once, so a
    ''' switch that changes compiler options only affects switches that come after it. Each argument
    ''' is split by Parameter_Zerlegen into a switch and a value, and the switch is compared exactly
    ''' as returned. Switches not listed are ignored without a message. The first failing switch
    ''' shows an error and returns False, and the remaining arguments are not handled.
    ''' </summary>
    Public Function Simulink_Aufrufparameter_abarbeiten() As Boolean
        Dim params As String = ""
        Dim Value As String = ""
        Try
            For Each P As String In My.Application.CommandLineArgs
                Parameter_Zerlegen(P, params, Value)
                Select Case params
                    Case "/PRN"
                        ' The extension test ignores case because of ToUpper, so "x.abp" passes,
                        ' but the file must also exist.
                        If System.IO.Path.GetExtension(Value).ToUpper = ".ABP" AndAlso FileExists(Value) Then
                            FDatei.Datei_Typabhaengig_Oeffnen(Value)
                        Else
                            MessageBox.Show("Error in Parameter " & P, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Case "/MABF"
                        ActionFileProjectMakeBinAll.Execute()
                        ' Success is judged only by the output window's error flag after the
                        ' action has run.
                        If UcAusgaben.OutputFenster.Fehler_vorhanden Then
                            MessageBox.Show("Error >MakeBinAll<", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Case "/B"
                        ActionBoot.Execute()
                        ' Boot counts as failed when the communication test returns any code other
                        ' than NoError.
                        If clADwinTimer.ADwinDevice.TestCommunication <> AlreVia.Driver.ErrorCodes.NoError Then
                            MessageBox.Show("Error in Parameter " & P, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Case "/LOADALL"
                        LoadSelected(True)
                    Case "/STARTALL"
                        ' Only process slots 1 to 10 are checked. A process is started only when
                        ' its status is Stopped.
                        For i As Integer = 1 To 10
                            If clADwinTimer.ADwinDevice.Processes(i).Info.Status = AlreVia.Driver.ProcessStatus.Stopped Then
                                clADwinTimer.ADwinDevice.Processes(i).Start()
                            End If
                        Next
                    Case "/DTS"
                        ' OFF is the only value accepted, in any case; it clears the debug, timing
                        ' analyser and stack test checks, which Update_HeadStatus later mirrors in
                        ' the status bar.
                        If Value.ToUpper = "OFF" Then
                            ActionDebugDebugMode.Checked = False
                            ActionDebugTimingAnalyser.Checked = False
                            ActionStackTest.Checked = False
                        Else
                            MessageBox.Show("Error in Parameter " & P, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                    Case "/P"
                        ' The value is compared as an exact string, so "121" sets 121, which
                        ' Update_HeadStatus shows as "T12.1" with the CM:/UM: labels, while " 12"
                        ' or "12.0" is rejected.
                        Select Case Value
                            Case "12"           'Work under Processor T12.0
                                FCompilerOptions.intProcessor = 12
                            Case "121"          'Work under Processor T12.1
                                FCompilerOptions.intProcessor = 121
                            Case Else
                                MessageBox.Show("Error in Parameter " & P, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                        End Select
                    Case "/S"
                        ' The value is matched in any case, so "gIII" is accepted; only the three
                        ' names listed are valid.
                        Select Case Value.ToUpper
                            Case "PII"             'Work under ADwin System PII
                                FCompilerOptions.intADwinSystem = 6000
                            Case "X"             'Work under ADwin System X
                                FCompilerOptions.intADwinSystem = 7000
                            Case "GIII"             'Work under ADwin System GIII
                                FCompilerOptions.intADwinSystem = 8000
                            Case Else
                                MessageBox.Show("Error in Parameter " & P, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                Return False
                        End Select
                    Case "/DNO"
                        Dim shtTmp As Short
                        ' TryParse reads a decimal Int16 only, so "336" is accepted while "40000"
                        ' or the hex form "150" with letters such as "1A" fail; 336 later shows as
                        ' "150 Hex" in the status bar.
                        If Not Short.TryParse(Value, shtTmp) Then
                            MessageBox.Show("Error in Parameter " & P, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return False
                        End If
                        ' The device number is stored before Geaenderte_CompilerOptions_setzen is
                        ' called, so that call sees the new value.
                        FCompilerOptions.shtDeviceNo = shtTmp
                        Geaenderte_CompilerOptions_setzen()
                    Case "/EXIT"
                        ' Close does not leave the loop; any later arguments are still handled.
                        Me.Close()
                    Case "/HD"          '/Handler als Datei ausführen
                        'nicht möglich
                End Select
            Next
        Catch e As Exception
            ' Any exception ends the handling with False and shows no message, unlike the failures
            ' above.
            Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' Brings the editor window that owns the given SyntaxEdit to the front when search finds text
    ''' outside the active window. Nothing happens when no MDI child is active, and the ByRef
    ''' argument is never changed. The For Each casts each child to FEditorFenster, so every MDI
    ''' child must be of that type.
    ''' </summary>
    Public Sub FoundText(ByVal Sender As Object, ByRef MySyntaxEdit As QWhale.Editor.SyntaxEdit)
        If Me.ActiveMdiChild Is Nothing Then Return
        Dim F As FEditorFenster = Me.ActiveMdiEditorFenster()
        If Not F.SyntaxEdit Is MySyntaxEdit Then
            For Each FCh As FEditorFenster In MdiChildren
                If FCh.SyntaxEdit Is MySyntaxEdit Then
                    FCh.Activate()
                    Exit For
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns, through the ByRef argument, the editor that search should continue in. Without a
    ''' current editor it is the active window's editor. Otherwise a result is chosen only for the
    ''' AllOpenFiles target; for any other target, or when the current editor is not among the
    ''' children, it stays Nothing.
    ''' </summary>
    Public Sub GetNextSyntaxEdit(ByVal Sender As Object, ByRef NextSyntaxEdit As QWhale.Editor.SyntaxEdit, ByVal ActualSyntaxEdit As QWhale.Editor.SyntaxEdit, ByVal  Target As ADbasicSearchDialog.eSearchTarget, ByVal Rueckwaerts As Boolean)
        'Wird benötigt um die übergebene NextSyntaxEdit zu überschreiben
        NextSyntaxEdit = Nothing
        If ActualSyntaxEdit Is Nothing Then
            If Not Me.ActiveMdiChild Is Nothing Then NextSyntaxEdit = Me.ActiveMdiEditorFenster().SyntaxEdit
        Else
            Dim i As Integer = -1
            Dim Found As Boolean = False
            NextSyntaxEdit = Nothing
            If Target = ADbasicSearchDialog.eSearchTarget.AllOpenFiles Then
                Dim F As FEditorFenster
                Dim n As Integer
                For n = 0 To MdiChildren.Length - 1
                    F = DirectCast(MdiChildren(n), FEditorFenster)
                    If F.SyntaxEdit Is ActualSyntaxEdit Then
                        ' The start index is the neighbour in search direction and may fall
                        ' outside the array; the loop below wraps it. With 3 children and the
                        ' current one at index 2, forward gives 3 and wraps to 0; backward from 0
                        ' gives -1 and wraps to 2.
                        i = n + If(Rueckwaerts, -1, +1)
                        Found = True
                        Exit For
                    End If
                Next
                If Found Then
                    ' At most Length windows are tried, skipping hidden ones; the current window
                    ' is tried last, so if it is the only visible one it comes back as the next
                    ' editor.
                    For n = 0 To MdiChildren.Length - 1  'alle Maybe wurden probiert
                        If i >= MdiChildren.Length Then i = 0
                        If i < 0 Then i = MdiChildren.Length - 1
                        F = DirectCast(MdiChildren(i), FEditorFenster)
                        If F.Visible Then
                            NextSyntaxEdit = F.SyntaxEdit
                            Exit For
                        End If
                        i = i + If(Rueckwaerts, -1, +1)
                    Next
                End If
            End If

        End If
    End Sub


    ''' <summary>
    ''' Opens or activates the file of an error entry, moves to the line and marks it, but only when
    ''' the output info list has entries. Sprung_Eintragen runs before leaving the old position and
    ''' again after reaching the new one.
    ''' </summary>
    Public Sub JumpToErrorLine(ByVal Datei As String, ByVal ZeileNr As Integer)
        If UcAusgaben.OutputFenster.InfoListe.Zeilen.Count > 0 Then
            Sprung_Eintragen()
            For Each x As FEditorFenster In MdiChildren
                ' Old error marks are cleared in every window first, so only the new error stays
                ' marked.
                x.Parser.Unmark_Errors()
            Next
            Dim F As FEditorFenster = Nothing
            If Not Me.ActiveMdiChild Is Nothing Then F = Me.ActiveMdiEditorFenster()
            ' File names are compared without case; a file that does not exist ends the jump
            ' silently, after the marks have already been cleared.
            If F Is Nothing OrElse Datei.ToUpper <> F.DateiInfo.DateiNameMitPfad().ToUpper Then
                If FileExists(Datei) Then
                    If Not IstDieDateiBereitsOffenUndSIchtbar(Datei) Then
                        neues_Editorfenster(Datei, True, False)
                    End If
                Else
                    Return
                End If
            End If
            F = Me.ActiveMdiEditorFenster()
            F.SyntaxEdit.Focus()
            With F.SyntaxEdit
                ' BeginUpdate is paired with EndUpdate in Finally, so the update is ended even if
                ' MoveToLine throws. The NotifyState flag is ORed in, keeping the other State
                ' bits.
                .Source.BeginUpdate()
                Try
                    .Source.State = .Source.State Or CType(262144, NotifyState)
                    If ZeileNr > 0 Then
                        .MoveToLine(ZeileNr - 1)
                    End If
                Finally
                    .Source.EndUpdate()
                End Try
            End With
            If ZeileNr > 0 Then F.MarkError(ZeileNr)
            Sprung_Eintragen()
        End If
    End Sub
    Public Sub JumpToToDo(ByVal Zeile As Integer)
        Sprung_Eintragen()
        If Me.ActiveMdiChild Is Nothing Then Return
        Dim F As FEditorFenster = Me.ActiveMdiEditorFenster()
        F.SyntaxEdit.MoveToLine(Zeile - 1)
        F.SyntaxEdit.Focus()
        Sprung_Eintragen()
    End Sub
    ''' <summary>
    ''' Rebuilds menus, status bar and action captions from FCompilerOptions and the debug action
    ''' checks. Processors 12 and 121 show the stack test items and hide the call-tree items; every
    ''' other value shows the reverse.
    ''' </summary>
    Private Sub Update_HeadStatus()
        Dim EditorFenster_aktiv As Boolean = Me.ActiveMdiChild IsNot Nothing
        Dim F As FEditorFenster = Nothing
        If Not Me.ActiveMdiChild Is Nothing Then F = Me.ActiveMdiEditorFenster()
        FProject.Update_ProzessInfos(F)
        ' Enabled is written only when it differs from the check state.
        If STDebug.Enabled <> ActionDebugDebugMode.Checked Then STDebug.Enabled = ActionDebugDebugMode.Checked
        If STTiming.Enabled <> ActionDebugTimingAnalyser.Checked Then
            STTiming.Enabled = ActionDebugTimingAnalyser.Checked
        End If
        If FCompilerOptions.intProcessor = 12 Or FCompilerOptions.intProcessor = 121 Then
            STStackTest.Visible = True : StackTestToolStripMenuItem.Visible = True
            StackTestAnalysisToolStripMenuItem.Visible = True
            CreateCallTreeInfofileToolStripMenuItem.Visible = False
            ShowCallTreeToolStripMenuItem.Visible = False
            ToolStripMenuItemTrennerDebug.Visible = False
        Else
            CreateCallTreeInfofileToolStripMenuItem.Visible = True
            ShowCallTreeToolStripMenuItem.Visible = True
            ToolStripMenuItemTrennerDebug.Visible = True
            STStackTest.Visible = False
            StackTestToolStripMenuItem.Visible = False
            StackTestAnalysisToolStripMenuItem.Visible = False
        End If
        If STStackTest.Enabled <> ActionStackTest.Checked Then STStackTest.Enabled = ActionStackTest.Checked
        ' Autostart captions are used only when autostart is on and the device is in use; the
        ' numbers are handed unchanged to Neue_Einstellungen.
        If FCompilerOptions.blnAutostart And Not (FCompilerOptions.blnDoNotUseDevice) Then
            ActionBuildCompile.Neue_Einstellungen("Compile and Autostart", "Compile and Autostart", 33)
            ActionCompileFile.Neue_Einstellungen("Compile selected Files and Autostart", "Compile selected Files and Autostart", 33)
            ActionLoadFile.Neue_Einstellungen("Load selected Bin Files into ADwin System and Autostart", "Load selected Bin Files into ADwin System and Autostart", 50)
        Else
            ActionBuildCompile.Neue_Einstellungen("Compile", "Compile", 23)
            ActionCompileFile.Neue_Einstellungen("Compile selected Files", "Compile selected Files", 23)
            ActionLoadFile.Neue_Einstellungen("Load selected Bin Files into ADwin System", "Load selected Bin Files into ADwin System", 49)
        End If
        ' Without a device the timer flag is cleared here, so the check near the end also disables
        ' the delay display and unchecks ActionEnableTimer.
        If FCompilerOptions.blnDoNotUseDevice Then
            ToolStripStatusLabelDeviceNo.Text = ""
            clADwinTimer.Timer_ist_an = False
        Else
            ' Hex prints the device number in hexadecimal, for example 336 gives "150 Hex".
            ToolStripStatusLabelDeviceNo.Text = Hex(FCompilerOptions.shtDeviceNo) & " Hex"
        End If
        If FCompilerOptions.intProcessor = 12 Or FCompilerOptions.intProcessor = 121 Then
            ToolStripStatusLabelPMText.Text = "CM:" : ToolStripStatusLabelDXText.Text = "UM:"
        Else
            ToolStripStatusLabelPMText.Text = "PM:" : ToolStripStatusLabelDXText.Text = "DX:"
        End If
        ' 121 is shown as "T12.1"; any other value is shown as is, for example 11 as "T11".
        ToolStripStatusLabelProzessor.Text = "T" & If(FCompilerOptions.intProcessor = 121, "12.1", FCompilerOptions.intProcessor.ToString())
        ToolStripStatusLabelSystem.Text = FCompilerOptions.ComboBoxSystem.Text
        Dim EM_vorhanden As Boolean = False, DM_vorhanden As Boolean = False
        ' EM appears only for processor 11, DM for every processor except 12 and 121; processor 9,
        ' for example, shows DM but not EM.
        Select Case FCompilerOptions.intProcessor
            Case 11
                EM_vorhanden = True : DM_vorhanden = True
            Case 12, 121
                'nichts
            Case Else
                DM_vorhanden = True
        End Select
        TSSL_EM.Visible = EM_vorhanden : ToolStripStatusLabelEM.Visible = EM_vorhanden
        TSSL_DM.Visible = DM_vorhanden : ToolStripStatusLabelDM.Visible = DM_vorhanden
        If Not clADwinTimer.Timer_ist_an Then Disable_Delayanzeige()
        PrintToolStripButton.Enabled = EditorFenster_aktiv
        PrintPreviewToolStripButton.Enabled = EditorFenster_aktiv
        ' Read after the device check above, so the action reflects a timer flag that may just
        ' have been cleared.
        ActionEnableTimer.Checked = clADwinTimer.Timer_ist_an
    End Sub
    ''' <summary>
    ''' Handles each data set from the device timer. The delay display is shown only when the active
    ''' window is a BAS or ADbasic4 file whose process number is loaded; the GoTo skips that part
    ''' when no window is active, but the load, memory and output windows are still updated.
    ''' </summary>
    Private Sub Neue_ADwin_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        If Me.ActiveMdiChild Is Nothing Then Disable_Delayanzeige() : GoTo a
        Dim F As FEditorFenster = Me.ActiveMdiEditorFenster()
        If F.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Or F.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4 Then
            Dim i As Integer = F.DateiInfo.Processnumber
            If clADwinTimer.ADwinDaten.ProcessLoaded(i) Then
                Enable_Delayanzeige(i, Daten)
            Else
                Disable_Delayanzeige()
            End If
        Else
            Disable_Delayanzeige()
        End If
a:
        ToolStripStatusLabelBusy.Text = Daten.Auslastung.ToString() & "%"
        ' Load below 90 percent is shown in black, 90 and above in red.
        ToolStripStatusLabelBusy.ForeColor = If(Daten.Auslastung < 90, Drawing.Color.Black, Drawing.Color.Red)
        ' Processors above 8 show PM and DX memory and mark the network as active; lower ones show
        ' only transputer memory in the DX field and clear the rest.
        If FCompilerOptions.intProcessor > 8 Then
            ' The format adds group separators and still prints "0" for zero, so 1234567 is shown
            ' as "1,234,567" with the culture's separator.
            ToolStripStatusLabelPM.Text = Daten.Mem_PM.ToString("#,###,###,##0")
            ToolStripStatusLabelDX.Text = Daten.Mem_DX.ToString("#,###,###,##0")
            tslNetwork.Text = "Active" : tslNetwork.ToolTipText = "" : tslNetwork.ForeColor = Drawing.Color.Black

            ' For processor types T12 and T12.1, memory is shown in KiB and the EM and DM fields stay
            ' empty.
            If Daten.Processor_Type = AlreVia.Driver.ProcessorType.T12 Or Daten.Processor_Type = AlreVia.Driver.ProcessorType.T12_1 Then

                ToolStripStatusLabelPM.Text += " KiB"
                ToolStripStatusLabelDX.Text += " KiB"

                ToolStripStatusLabelEM.Text = ""
                ToolStripStatusLabelDM.Text = ""

            Else
                ToolStripStatusLabelEM.Text = Daten.Mem_EM.ToString("#,###,###,##0")
                ToolStripStatusLabelDM.Text = Daten.Mem_DM.ToString("#,###,###,##0")
            End If
        Else
            ToolStripStatusLabelPM.Text = "" : ToolStripStatusLabelEM.Text = "" : ToolStripStatusLabelDM.Text = ""
            ToolStripStatusLabelDX.Text = Daten.Mem_Transputer.ToString("#,###,###,##0")
        End If
        ' The same data set is passed on to the timing, lost-events and debug windows on every
        ' tick.
        UcAusgaben.TimingFenster.Daten_Anzeigen(Daten)
        classUcDockManager.ActiveLostEvents_Anzeigen(FProcess.ActiveLostEvents)
        UcAusgaben.DebugFenster.DoDebugInfo(Daten)
    End Sub
    ''' <summary>
    ''' Runs when the device timer stops: clears every device field, then lets Update_HeadStatus
    ''' rebuild the menus, device label and timer check before the debug and timing windows are
    ''' disabled.
    ''' </summary>
    Private Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
        ToolStripStatusLabelBusy.Text = "" : ToolStripStatusLabelPM.Text = "" : ToolStripStatusLabelEM.Text = "" : ToolStripStatusLabelDM.Text = "" : ToolStripStatusLabelDX.Text = ""
        tslNetwork.Text = "" : tslNetwork.ToolTipText = "" : tslNetwork.ForeColor = Drawing.Color.Black
        Update_HeadStatus()
        UcAusgaben.DebugFenster_Disablen()
        UcAusgaben.TimingFenster_Disablen()
    End Sub
    ''' <summary>
    ''' ClassRecentFiles rebuilds the dropdown under the "File" key first; the click handler is then
    ''' attached to each item present afterwards.
    ''' </summary>
    Private Sub GetRecentFiles()
        Dim fm_rF As New ClassRecentFiles(RecentFilesToolStripMenuItem, "File")
        fm_rF.ReadValues()
        For Each TSMI As ToolStripMenuItem In RecentFilesToolStripMenuItem.DropDownItems
            AddHandler TSMI.Click, AddressOf OpenRecentFile
        Next
    End Sub
    ''' <summary>
    ''' Writes the name into the recent-file list and attaches the click handler to each item
    ''' present after the write.
    ''' </summary>
    Public Sub AddRecentFilesEntry(ByVal Dateiname As String)
        Dim fm_rF As New ClassRecentFiles(RecentFilesToolStripMenuItem, "File")
        fm_rF.WriteValues(Dateiname)
        For Each TSMI As ToolStripMenuItem In RecentFilesToolStripMenuItem.DropDownItems
            AddHandler TSMI.Click, AddressOf OpenRecentFile
        Next
    End Sub
    ''' <summary>
    ''' Same as GetRecentFiles, but for the "Project" list and OpenRecentProject.
    ''' </summary>
    Private Sub GetRecentProjects()
        Dim fm_rP As New ClassRecentFiles(RecentProjectsToolStripMenuItem, "Project")
        fm_rP.ReadValues()
        For Each TSMI As ToolStripMenuItem In RecentProjectsToolStripMenuItem.DropDownItems
            AddHandler TSMI.Click, AddressOf OpenRecentProject
        Next
    End Sub
    Public Sub AddRecentProjectsEntry(ByVal Dateiname As String)
        Dim fm_rP As New ClassRecentFiles(RecentProjectsToolStripMenuItem, "Project")
        fm_rP.WriteValues(Dateiname)
        For Each TSMI As ToolStripMenuItem In RecentProjectsToolStripMenuItem.DropDownItems
            AddHandler TSMI.Click, AddressOf OpenRecentProject
        Next
    End Sub
    ''' <summary>
    ''' Brings the tab strip of open files in line with the MDI children: removes tabs of gone or
    ''' hidden windows, adds tabs for new visible ones, marks the active one and keeps it out of the
    ''' overflow menu. Menus and toolbars are refreshed afterwards.
    ''' </summary>
    Private Sub DateiReiter_Erzeugen()
        ' Runs backwards so removing an item does not shift the items not yet visited; every item
        ' must be a ClassExToolSTripButton for the cast.
        For i As Integer = ToolStripDateien.Items.Count - 1 To 0 Step -1
            Dim CR As ClassExToolSTripButton = DirectCast(ToolStripDateien.Items(i), ClassExToolSTripButton)
            If CR.Editorfenster Is Nothing OrElse CR.Editorfenster.Disposing OrElse Not CR.Editorfenster.Visible Then
                ToolStripDateien.Items.Remove(CR)
                CR.Dispose()
            End If
        Next
        For Each FCh As FEditorFenster In MdiChildren
            ' An error with one window is swallowed so the other windows still get their tabs.
            Try
                If FCh.Disposing Then Continue For
                If Not FCh.Visible Then Continue For
                Dim neu As Boolean = True
                Dim cr As ClassExToolSTripButton
                For Each b As ClassExToolSTripButton In ToolStripDateien.Items
                    If b.Editorfenster Is FCh Then
                        neu = False : Exit For
                    End If
                Next
                If neu Then
                    cr = New ClassExToolSTripButton(FCh)
                    If FCh Is Me.ActiveMdiChild Then cr.Checked = True
                    AddHandler cr.MouseUp, AddressOf Child_Wechsel_Click
                    ToolStripDateien.Items.Add(cr)
                    ' Project membership is looked up only when the tab is created.
                    FCh.imProjekt = FProject.IstDieDateiImProjekt(FCh.DateiInfo.DateiNameMitPfad)
                End If
            Catch ex As Exception
            End Try
        Next
        For Each cr As ClassExToolSTripButton In ToolStripDateien.Items
            cr.Checked = (cr.Editorfenster Is Me.ActiveMdiChild)
            cr.Update_ReiterText()
        Next
        For Each Bt As ClassExToolSTripButton In ToolStripDateien.Items
            If Bt.Checked Then
                ' A checked tab that has moved into the overflow dropdown is moved to position 0
                ' so it is visible; the loop exits right after changing the collection it is
                ' enumerating.
                If Bt.IsOnDropDown Then
                    ToolStripDateien.Items.Remove(Bt)
                    ToolStripDateien.Items.Insert(0, Bt)
                End If
                Exit For
            End If
        Next
        Update_HeadStatus()
        Editor_Toolbar_einstellen()
        FileMenusEinstellen()
    End Sub
    ''' <summary>
    ''' Runs when the active MDI child changes: refreshes status, toolbars and menus, recomputes
    ''' parameter usage, closes search dialogs of inactive editors and points search at the active
    ''' editor.
    ''' </summary>
    Private Sub MDIHatGewechselt()
        Update_HeadStatus()
        Statusbar_Einstellen()
        Editor_Toolbar_einstellen()

        BuildMenusEinstellen()
        OptionsMenusEinstellen()
        WindowEinstellen()

        ParFParScan.Benutzung_Berechnen(If(Me.ActiveMdiChild Is Nothing, Nothing, Me.ActiveMdiEditorFenster), FPar, False, UcAusgaben.ParameterScan.LVDetails)
        FPar.Scanbutton_enablen(Not Me.ActiveMdiChild Is Nothing)
        FProject.Select_Eintrag(Me.ActiveMdiEditorFenster)

        Dim F As FEditorFenster
        For Each FCh As FEditorFenster In MdiChildren
            If Not FCh Is Me.ActiveMdiChild Then
                If FCh.SyntaxEdit.SearchDialog.Visible Then FCh.SyntaxEdit.SearchDialog.Close()
            End If
        Next
        If Not Me.ActiveMdiChild Is Nothing Then
            ADbasicSearch.NeuesEditFenster(Me.ActiveMdiEditorFenster.SyntaxEdit)
        Else
            ADbasicSearch.NeuesEditFenster(Nothing)
        End If
        For Each F In MdiChildren
            If Me.ActiveMdiChild Is F Then
                AddHandler F.Parser.NeueToDoListe, AddressOf UcAusgaben.ToDoFenster.NeueToDoListe
            Else
                RemoveHandler F.Parser.NeueToDoListe, AddressOf UcAusgaben.ToDoFenster.NeueToDoListe
            End If
        Next
        If TypeOf Me.ActiveMdiChild Is FEditorFenster Then
            UcAusgaben.ToDoFenster.UpdateListe(Me.ActiveMdiEditorFenster.SyntaxEdit.ADwinParser)
        Else
            UcAusgaben.ToDoFenster.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Handles mouse-up on a file tab; a window that is being disposed is not activated.
    ''' </summary>
    Private Sub Child_Wechsel_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim cr As ClassExToolSTripButton = DirectCast(sender, ClassExToolSTripButton)
        If cr.Editorfenster.Disposing Then Return
        Me.ActivateMdiChild(cr.Editorfenster)
        DirectCast(sender, ClassExToolSTripButton).Editorfenster.Focus()
    End Sub

    ''' <summary>
    ''' Intercepts Ctrl+Tab to show the recent-window switcher; all other keys go to the base
    ''' handler.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = (Keys.Control Or Keys.Tab) Then
            Dim lstS As String = ""
            For Each F As Form In Me.MdiChildren
                lstS &= F.Text & " "
            Next
            ' Enumerates a ToArray copy so that windows which are Nothing, disposing or hidden can
            ' be removed from the list during the loop.
            For Each se As FEditorFenster In recentActivatedMdis.ToArray()
                If se IsNot Nothing AndAlso Not se.Disposing AndAlso se.Visible Then
                Else
                    recentActivatedMdis.Remove(se)
                End If
            Next
            Dim ret As Form = fMdiSwitcher.ShowMe(recentActivatedMdis, Me)
            ' When the switcher returns no form, the key goes to the base handler; otherwise
            ' returning True marks it handled.
            If ret Is Nothing Then Return MyBase.ProcessCmdKey(msg, keyData)
            ret.Activate()
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function

End Class
End Namespace
