Imports AlreVia.Driver

''' <summary>
''' Device jobs of the IDE (Build - Boot, the process and Par/FPar windows, Tools - Clear Process /
''' Clear Data, Debug - Stack Test Analysis, the timing analyser, Options - Compiler), run as
''' FHauptform joins them against the device stand-in: the windows show what the device reports.
''' </summary>
<Collection("IDE")>
Public Class DeviceJobTests
    Implements IDisposable

    ''' <summary>
    ''' The test's handle on the running IDE and its device. xUnit makes a new instance of this
    ''' class for each test, so each test gets its own Bedienung over the shared Programmstart, and
    ''' Dispose ends it after that test.
    ''' </summary>
    Private ReadOnly B As Bedienung

    Public Sub New(ByVal P As Programmstart)
        B = New Bedienung(P)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

    ''' <summary>Boots and compiles a source into process slot Nr (autostart).</summary>
    Private Function Laden(ByVal Name As String, ByVal Nr As Integer, ByVal Delay As Integer) As ADbasic6.FEditorFenster
        ' Boot comes first so the compile that follows has a booted device to load into. Oeffnen
        ' then opens the named source with its process number and delay, and only after that does
        ' Compile run through the Build actions.
        B.Booten()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Name, Nr, Delay, Bedienung.Quelle)
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)
        ' The failure text joins all output lines with " | ", so a compile error shows the
        ' compiler's messages in the test report instead of a bare false.
        Assert.False(B.Ausgabe.Fehler_vorhanden(), String.Join(" | ", B.Ausgabezeilen()))
        Return Fenster
    End Function

    Private Function Prozesszeile(ByVal Nr As Integer) As ADbasic6.UCProcess
        ' The process window keeps one UCProcess row per slot, and the process-window test counts
        ' 15 of them. Single throws unless exactly one row has the requested ProzessNr.
        Return B.Standardinstanz(Of ADbasic6.FProcess)("FProcess").UCProcesses.Single(Function(u) u.ProzessNr = Nr)
    End Function

    Private Shared Function Zustand(ByVal Zeile As ADbasic6.UCProcess) As String
        ' A slot's state is the text of its ToolStripLabel2. The tests compare it with "running",
        ' "stopped" and "---" for an empty slot.
        Return CType(Bedienung.Wert(Zeile, "ToolStripLabel2"), ToolStripItem).Text
    End Function

    <Fact>
    Public Sub CompilerOptions_SetTheProcessorThatBootLoadsFromTheBootFolder()
        ' Optionen_waehlen returns the settings it replaces, and the Finally hands them back to
        ' Zuruecksetzen. Choosing T11 sets intProcessor to 11 at once, before any boot.
        Dim Vorher As Object() = B.Optionen_waehlen("ADwin-Gold II", "T11", &H150)
        Try
            Assert.Equal(11, B.Optionen.intProcessor)
            Assert.Equal(&H150, B.Geraet.DeviceNumber)
            ' The device box lists the devices the device settings name.
            Dim Geraete As IEnumerable(Of Integer) = CType(Bedienung.Wert(B.Optionen, "DeviceComboBox1"), ComboBox).Items.Cast(Of Object).Select(Function(i) CInt(Bedienung.Wert(i, "DeviceNumber")))
            ' Device 1 must be in the box as well as &H150, so the list holds more than the device
            ' just chosen.
            Assert.Contains(1, Geraete)
            Assert.Contains(&H150, Geraete)

            ' ProcessorType is checked only after this boot, and the empty Boxen shows that the
            ' boot raised no message.
            B.Booten()

            Assert.Equal(ProcessorType.T11, B.Geraet.ProcessorType)
            Assert.Empty(B.Boxen)
        Finally
            B.Zuruecksetzen(Vorher)
        End Try
        ' After the restore the options name processor 9 again, but a second boot is needed before
        ' the device itself reports T9.
        Assert.Equal(9, B.Optionen.intProcessor)
        B.Booten()
        Assert.Equal(ProcessorType.T9, B.Geraet.ProcessorType)
    End Sub

    <Fact>
    Public Sub Boot_ToADeviceThatDoesNotAnswer_ShowsNotBooted()
        ' Device 5, not in the stand-in's libadwin.conf, set as the command line's /DNO=5 sets it.
        Dim Vorher As Short = B.Optionen.shtDeviceNo
        ' The changed device number is applied by Geaenderte_CompilerOptions_setzen. The Finally
        ' restores the number and calls it again, so later tests go back to the usual device.
        B.Optionen.shtDeviceNo = 5
        B.Haupt.Geaenderte_CompilerOptions_setzen()
        Try
            ' Boot runs through the Ex actions. The failed boot must raise exactly one message and
            ' leave the status bar saying the device is not booted.
            B.Haupt.ExAktionen(ADbasic6.FHauptform.eExAction.Boot)
            Assert.Single(B.Boxen)
            Assert.Equal("ADwin is not booted", CType(Bedienung.Wert(B.Haupt, "ToolStripStatusLabel"), ToolStripItem).Text)
        Finally
            B.Optionen.shtDeviceNo = Vorher
            B.Haupt.Geaenderte_CompilerOptions_setzen()
        End Try
    End Sub

    <Fact>
    Public Sub ProcessWindow_ShowsAndSwitchesTheSlotsAsTheDeviceReports()
        ' Slot 4 is loaded with a delay of 1500. Its row must come to show running and 1500, while
        ' slot 5, which nothing loaded, shows the dashes.
        Laden("Fenster.bas", 4, 1500)
        Dim Zeile As ADbasic6.UCProcess = Prozesszeile(4)
        Assert.True(Bedienung.Warten(Function() Zustand(Zeile) = "running"))
        Assert.Equal("1500", CType(Bedienung.Wert(Zeile, "tstbDelay"), ToolStripItem).Text)
        Assert.Equal("---", Zustand(Prozesszeile(5)))
        Assert.Equal(15, B.Standardinstanz(Of ADbasic6.FProcess)("FProcess").UCProcesses.Count)

        ' Stop is checked on the device at once, but the row's text is polled through Warten,
        ' because the window shows what the device reports rather than what was clicked.
        CType(Bedienung.Wert(Zeile, "ToolStripButtonStop"), ToolStripItem).PerformClick()
        Assert.Equal(ProcessStatus.Stopped, B.Geraet.Processes(4).Info.Status)
        Assert.True(Bedienung.Warten(Function() Zustand(Zeile) = "stopped"))

        CType(Bedienung.Wert(Zeile, "ToolStripButtonStart"), ToolStripItem).PerformClick()
        Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(4).Info.Status)
        Assert.True(Bedienung.Warten(Function() Zustand(Zeile) = "running"))

        ' A new delay typed into the slot goes to the device.
        CType(Bedienung.Wert(Zeile, "tstbDelay"), ToolStripItem).Text = "2500"
        ' After the delay text is set, Delay_Pruefen_und_Setzen is called on the row, and the
        ' device's delay for slot 4 must then read 2500.
        Zeile.Delay_Pruefen_und_Setzen()
        Assert.Equal(2500, B.Geraet.Processes(4).Delay)
        B.Geraet.Processes(4).Stop()
    End Sub

    <Fact>
    Public Sub ClearProcess_AsksForTheNumberAndClearsTheSlot()
        Laden("Weg.bas", 6, 1000)
        ' Antwort sees each form that opens: True marks the form as handled, and False leaves it
        ' unanswered here. The Clear Process form gets 6, and its validation runs before OK. The
        ' question that follows, recognised by a 6 in its text, is answered Yes.
        B.Antwort = Function(F As Form)
                        If TypeOf F Is ADbasic6.FClearProcess Then
                            CType(Bedienung.Wert(F, "TBProcessNo"), TextBox).Text = "6"
                            F.ValidateChildren()
                            ' The OK click is posted with BeginInvoke, so it runs from the message
                            ' queue after this handler has returned, while the form is already
                            ' showing.
                            F.BeginInvoke(New MethodInvoker(AddressOf CType(Bedienung.Wert(F, "ButtonOK"), Button).PerformClick))
                            Return True
                        End If
                        If Bedienung.IstMeldung(F) AndAlso Bedienung.Meldung(F).Contains("6") Then
                            F.DialogResult = DialogResult.Yes
                            Return True
                        End If
                        Return False
                    End Function

        B.Haupt.ToolsAktionen(ADbasic6.FHauptform.eToolsAction.ClearProcess)

        ' No other box may have come. The device slot must read NotLoaded, and the process row
        ' must fall back to the dashes.
        Assert.Empty(B.Boxen)
        Assert.Equal(ProcessStatus.NotLoaded, B.Geraet.Processes(6).Info.Status)
        Assert.True(Bedienung.Warten(Function() Zustand(Prozesszeile(6)) = "---"))
    End Sub

    <Fact>
    Public Sub ClearData_AsksForTheNumberAndClearsTheArray()
        Laden("Daten.bas", 7, 1000)
        ' Data_7 is filled with 1 to 50 first, so the all-zero check after the clear can only pass
        ' if the clear reached the device.
        B.Geraet.Datas(7).SetAsInt32(Enumerable.Range(1, 50).ToArray())
        Dim Gefragt As String = ""
        ' A message box is answered Yes, and its text is kept in Gefragt. Any other form with a
        ' TextBox gets 7 in its first one and closes with OK. A form with neither is left
        ' unhandled.
        B.Antwort = Function(F As Form)
                        If Bedienung.IstMeldung(F) Then
                            Gefragt = Bedienung.Meldung(F)
                            F.DialogResult = DialogResult.Yes
                            Return True
                        End If
                        Dim Eingabe As TextBox = F.Controls.OfType(Of TextBox).FirstOrDefault()
                        If Eingabe Is Nothing Then Return False
                        Eingabe.Text = "7"
                        F.DialogResult = DialogResult.OK
                        Return True
                    End Function

        B.Haupt.ToolsAktionen(ADbasic6.FHauptform.eToolsAction.ClearData)

        Assert.Empty(B.Boxen)
        Assert.Contains("Data No.: 7", Gefragt)
        Assert.All(B.Geraet.Datas(7).GetAsInt32(), Sub(x) Assert.Equal(0, x))
    End Sub

    <Fact>
    Public Sub ParWindow_ShowsTheDevicesValuesAndWritesAnEntry()
        B.Booten()
        Dim FPar As ADbasic6.FPar = B.Standardinstanz(Of ADbasic6.FPar)("FPar")
        Dim Raster As DataGridView = CType(Bedienung.Wert(FPar, "DgvParameter"), DataGridView)
        ' Grid rows are counted from 0, so Par_12 appears in row 11 of column 0 and FPar_3 in row
        ' 2 of column 1. The FPar cell shows six decimals in the current culture, for example
        ' 2.500000.
        B.Geraet.Pars(12).Value = 4711
        B.Geraet.FPars(3).Value = 2.5

        Assert.True(Bedienung.Warten(Function() CStr(Raster(0, 11).Value) = "4711" AndAlso CStr(Raster(1, 2).Value) = (2.5).ToString("f6")),
                    CStr(Raster(0, 11).Value) & " " & CStr(Raster(1, 2).Value))

        ' An entry in the Par column (row 7 is Par_7), ended with Enter, is written to the device
        ' and the cursor stays on the entry.
        Raster.CurrentCell = Raster(0, 6)
        ' BeginEdit(True) opens the cell editor with its text selected. The Enter key is then
        ' handed to the grid's ProcessDataGridViewKey by name, the way the grid itself receives
        ' the key.
        Assert.True(Raster.BeginEdit(True))
        Raster.EditingControl.Text = "-815"
        Bedienung.Aufruf(Raster, "ProcessDataGridViewKey", New KeyEventArgs(Keys.Enter))
        Assert.Equal(-815, B.Geraet.Pars(7).Value)
        ' Row 6 must still be current after Enter, and the cell must come to show -815 once the
        ' value is read back from the device.
        Assert.Equal(6, Raster.CurrentCell.RowIndex)
        Assert.True(Bedienung.Warten(Function() CStr(Raster(0, 6).Value) = "-815"))
        B.Geraet.Pars(7).Value = 0
        B.Geraet.Pars(12).Value = 0
    End Sub

    <Fact>
    Public Sub ParameterScan_MarksTheParsAndDatasTheSourceUses()
        ' The source is only opened here, not booted or compiled.
        B.Oeffnen("Scan.bas", 1, 1000, Bedienung.Quelle)
        Dim FPar As ADbasic6.FPar = B.Standardinstanz(Of ADbasic6.FPar)("FPar")

        FPar.Scanbutton_doClick()

        Assert.Empty(B.Boxen)
        Assert.False(B.Ausgabe.Fehler_vorhanden(), String.Join(" | ", B.Ausgabezeilen()))
        ' Par_3 and FPar_4 must be marked as used in this file, while Par_4 gets eFarbeEnabled
        ' instead.
        Assert.True(ADbasic6.FPar.eBenutzungTyp.eInDiesemFile = FPar.Par_Benutzung(3), String.Join(" | ", B.Ausgabezeilen()))
        Assert.Equal(ADbasic6.FPar.eBenutzungTyp.eInDiesemFile, FPar.FPar_Benutzung(4))
        Assert.Equal(ADbasic6.FPar.eBenutzungTyp.eFarbeEnabled, FPar.Par_Benutzung(4))
        ' The usage list names each use with its line in the editor (the file header left out).
        Dim Liste As ListView = CType(Bedienung.Wert(Bedienung.Wert(Bedienung.Wert(B.Haupt, "UcAusgaben"), "ParameterScan"), "LVDetails"), ListView)
        ' The usage list needs an item with a sub-item "Par_3" and one "5", the editor line given
        ' for that use. The output must also carry a line beginning with "Scan: ".
        Assert.Contains(Liste.Items.Cast(Of ListViewItem), Function(i) i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(t) t.Text = "Par_3") AndAlso i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Any(Function(t) t.Text = "5"))
        Assert.Contains(B.Ausgabezeilen(), Function(z) z.StartsWith("Scan: "))
    End Sub

    <Fact>
    Public Sub StackTestAnalysis_ReportsEachSlotFromTheDevice()
        ' Stack test and its analysis belong to the T12 (ADbasic_C).
        Dim Vorher As Object() = B.Optionen_waehlen("ADwin-Pro II", "T12", &H150)
        ' StackTest flips the option each time it runs. So it is called here only when the option
        ' was off, and in the Finally only when the option differs from this remembered value.
        Dim Test As Boolean = B.Optionen.Stack_Test
        Try
            If Not Test Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.StackTest)
            Laden("Stapel.bas", 1, 1000)
            Assert.Equal(ProcessorType.T12, B.Geraet.ProcessorType)
            ' The compiler's parameter box must carry the /DS switch, and the loaded process must
            ' report stack-size info and be running.
            Assert.Contains("/DS ", CType(Bedienung.Wert(B.Haupt, "TBParameter"), ToolStripItem).Text)
            Assert.True(B.Geraet.Processes(1).Info.HasStackSizeInfo.GetValueOrDefault)
            Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(1).Info.Status)

            Dim Zeilen As New List(Of String)
            B.Antwort = Function(F As Form)
                            ' Only the analysis form is handled. If it shows again, Zeilen is no
                            ' longer empty, and the form is passed as handled without a second
                            ' run.
                            If Not TypeOf F Is ADbasic6.FStackTestAnalysis Then Return False
                            If Zeilen.Count > 0 Then Return True
                            Zeilen.Add("gestartet")
                            ' A request nobody answers shows dots until Cancel.
                            Dim Uhr As New Timer With {.Interval = 5000, .Enabled = True}
                            ' The timer clicks Cancel only if the start click has not returned
                            ' after 5 seconds. The posted code disposes the timer as soon as
                            ' PerformClick on BStart returns.
                            AddHandler Uhr.Tick, Sub() CType(Bedienung.Wert(F, "BAbbruch"), Button).PerformClick()
                            F.BeginInvoke(New MethodInvoker(Sub()
                                                                CType(Bedienung.Wert(F, "BStart"), Button).PerformClick()
                                                                Uhr.Dispose()
                                                                ' After the start, each entry of the form's LInfo
                                                                ' list becomes a line "process: used size", which
                                                                ' the asserts below search. OK then closes the form.
                                                                For Each I As ADbasic6.FStackTestAnalysis.Info In CType(Bedienung.Wert(F, "LInfo"), List(Of ADbasic6.FStackTestAnalysis.Info))
                                                                    Zeilen.Add(I.ProcessNo & ": " & I.UsedStackSize)
                                                                Next
                                                                F.DialogResult = DialogResult.OK
                                                            End Sub))
                            Return True
                        End Function

            B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.StackTestAnalysis)

            ' The source's Event section calls nothing: 8 bytes of its 1000 KiB.
            Assert.Contains(Zeilen, Function(z) z.StartsWith("1: 8 Bytes ") AndAlso z.EndsWith(" % used"))
            ' Slot 2 holds no process, and the analysis must still report it rather than leave it
            ' out.
            Assert.Contains("2: Process not loaded", Zeilen)
        Finally
            ' Antwort is cleared before the options are restored, so the handler cannot act on
            ' forms that the restore opens.
            B.Antwort = Nothing
            If B.Optionen.Stack_Test <> Test Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.StackTest)
            B.Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub StatusBar_ShowsTheFreeCmAndUmOfAT12()
        ' On a T12 the PM and DX fields are named CM and UM and show what the device has free, in
        ' KiB; the process's Data_7 is taken from CM.
        Dim Vorher As Object() = B.Optionen_waehlen("ADwin-Pro II", "T12", &H150)
        Try
            Laden("Speicher.bas", 6, 1000)
            ' Free bytes are divided by 1024 with integer division and grouped with the culture's
            ' separator, the same text the status bar must show. For example, 2097152 bytes reads
            ' 2,048 KiB.
            Dim CM As String = (B.Geraet.GetFreeMemory(MemoryTypes.Type.CM) \ 1024).ToString("#,###,###,##0") & " KiB"
            Dim UM As String = (B.Geraet.GetFreeMemory(MemoryTypes.Type.UM) \ 1024).ToString("#,###,###,##0") & " KiB"
            ' CM and UM must differ, or a status bar with the two fields swapped would still pass.
            Assert.NotEqual(CM, UM)
            Dim Feld As Func(Of String, String) = Function(n) CType(Bedienung.Wert(B.Haupt, n), ToolStripItem).Text
            Assert.True(Bedienung.Warten(Function() Feld("ToolStripStatusLabelPM") = CM AndAlso Feld("ToolStripStatusLabelDX") = UM), Feld("ToolStripStatusLabelPM") & " " & Feld("ToolStripStatusLabelDX"))
            Assert.Equal("CM: UM:", Feld("ToolStripStatusLabelPMText") & " " & Feld("ToolStripStatusLabelDXText"))
        Finally
            If B.Geraet.Processes(6).Info.Status = ProcessStatus.Running Then B.Geraet.Processes(6).Stop()
            B.Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub Bootloader_AsksBeforeItRebootsTheDevice()
        ' Tools - Bootloader is the IDE's own form on a T12.1. The device has no bootloader
        ' process running, so the form asks before it reboots the device to load one; No leaves
        ' the device as it was.
        Dim Vorher As Object() = B.Optionen_waehlen("ADwin-X", "T12.1", &H150)
        Try
            ' The option text T12.1 sets intProcessor to 121.
            Assert.Equal(121, B.Optionen.intProcessor)
            Laden("Laeuft.bas", 3, 1000)
            Assert.Equal(ProcessorType.T12_1, B.Geraet.ProcessorType)
            Dim Frage As String = ""
            ' AndAlso makes this True only for a message box, and only when Beantworten and
            ' Gemerkt both return True. The box is answered No, and its text is kept in Frage for
            ' the check below.
            B.Antwort = Function(F As Form) Bedienung.IstMeldung(F) AndAlso Bedienung.Beantworten(F, DialogResult.No) AndAlso Bedienung.Gemerkt(Frage, Bedienung.Meldung(F))

            B.Haupt.ToolsAktionen(ADbasic6.FHauptform.eToolsAction.Bootloader)

            Assert.Contains("needs to be initialized to access the bootloader", Frage)
            Assert.Empty(B.Boxen)
            ' Process 3 still running shows that answering No kept the device from being
            ' initialized.
            Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(3).Info.Status)
        Finally
            B.Antwort = Nothing
            If B.Geraet.Processes(3).Info.Status = ProcessStatus.Running Then B.Geraet.Processes(3).Stop()
            B.Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub DebugWindow_ListsTheDebugErrorTheDeviceReports()
        Dim Vorher As Object() = B.Optionen_waehlen("ADwin-Gold II", "T11", &H150)
        ' DebugMode toggles the option. So it is switched on here only when off, and the Finally
        ' toggles it again only when it differs from the remembered value.
        Dim Modus As Boolean = B.Optionen.Debug_Mode
        Try
            If Not Modus Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.DebugMode)
            Laden("Fehlerhaft.bas", 2, 1000)
            Assert.True(B.Geraet.Processes(2).Info.HasDebugInfo.GetValueOrDefault)
            Dim Debugfenster As Object = Bedienung.Wert(Bedienung.Wert(B.Haupt, "UcAusgaben"), "DebugFenster")
            Dim Liste As ListView = CType(Bedienung.Wert(Debugfenster, "LV"), ListView)
            Assert.True(Bedienung.Warten(Function() Zustand(Prozesszeile(2)) = "running"))
            ' The list must be empty while the process runs without error, so the item that
            ' follows can only come from the poke.
            Assert.Equal(0, Liste.Items.Count)

            ' What the device does when the process runs into error 7: the debug word of process 2
            ' in its process table (T11: table at 1048576, debug words from 80 + process).
            B.Geraet.Poke(1048576 + 80 + 2, 4, BitConverter.GetBytes(7), 0)

            ' The four bytes of the Int32 7 are written to the device. The debug window must pick
            ' them up by itself and list one item with 2 in its first column and 7 in its second.
            Assert.True(Bedienung.Warten(Function() Liste.Items.Count = 1))
            Assert.Equal("2", Liste.Items(0).Text)
            Assert.Contains("7", Liste.Items(0).SubItems(1).Text)
        Finally
            If B.Geraet.Processes(2).Info.Status = ProcessStatus.Running Then B.Geraet.Processes(2).Stop()
            If B.Optionen.Debug_Mode <> Modus Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.DebugMode)
            B.Zuruecksetzen(Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub TimingWindow_ShowsTheDevicesTimingWords()
        ' EnableTimingAnalyser toggles the option. So the analyser is switched on here only when
        ' it was off, and switched off again in the Finally under the same condition.
        Dim Vorher As Boolean = B.Optionen.Timing_Analyzer
        If Not Vorher Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.EnableTimingAnalyser)
        Try
            Laden("Zeit.bas", 2, 1000)
            ' What the device keeps for the timing analyser in Data_250: the marker of process 2 and
            ' its block at 2 * 15 (word n of Data_250 is Worte(n - 1)); word 3 of the block holds the
            ' bits of the Single average: 12.34 shows as 12.3.
            Dim Worte(164) As Integer
            Worte(1) = 4609 << 16
            ' The block starts at 2 * 15 = 30, which is word 30, Worte(29). So 120 is block word 1
            ' and 80 is word 2, and Worte(31), word 32, gets the bits of 12.34F read as an Int32,
            ' because the array takes only integers.
            Worte(29) = 120 : Worte(30) = 80 : Worte(31) = BitConverter.ToInt32(BitConverter.GetBytes(12.34F), 0)
            B.Geraet.Datas(250).SetAsInt32(Worte)

            Dim Timing As Object = Bedienung.Wert(Bedienung.Wert(B.Haupt, "UcAusgaben"), "TimingFenster")
            Dim Raster As DataGridView = CType(Bedienung.Wert(Timing, "DGV"), DataGridView)
            ' Column 1 holds the block's values in order: row 0 shows 120, row 1 shows 80, and row
            ' 2 shows the average to one decimal in the current culture. Column 0 of row 0 stays
            ' empty.
            Assert.True(Bedienung.Warten(Function() CStr(Raster(1, 0).Value) = "120"), CStr(Raster(1, 0).Value))
            Assert.Equal("80", CStr(Raster(1, 1).Value))
            Assert.Equal((12.3).ToString("0.0"), CStr(Raster(1, 2).Value))
            Assert.Equal("", CStr(Raster(0, 0).Value))
        Finally
            If Not Vorher Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.EnableTimingAnalyser)
            B.Geraet.Processes(2).Stop()
        End Try
    End Sub

End Class
