Imports System.IO
Imports AlreVia.Driver

''' <summary>
''' Build menu jobs of the IDE, run as FHauptform joins them (BuildAktionen, OptionsAktionen,
''' DebugAktionen) with the compiler stand-in and the device stand-in: what the IDE shows comes
''' from the compiler's messages and files and from the device's state.
''' </summary>
<Collection("IDE")>
Public Class BuildJobTests
    Implements IDisposable

    ''' <summary>
    ''' Per-test harness. As used below, B gives the main form (Haupt), the output window (Ausgabe),
    ''' the device (Geraet), the test folder (Ordner), the message boxes shown (Boxen) and the
    ''' dialog answer hook (Antwort).
    ''' </summary>
    Private ReadOnly B As Bedienung

    ''' <summary>
    ''' xUnit makes a new instance for each test, so each test gets its own Bedienung built over the
    ''' shared Programmstart it is given.
    ''' </summary>
    Public Sub New(ByVal P As Programmstart)
        B = New Bedienung(P)
    End Sub

    ''' <summary>
    ''' xUnit calls Dispose after each test, so B is cleaned up even when an assertion has failed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

    <Fact>
    Public Sub Compile_LoadsAndStartsTheProcessWithTheOptionsOfFileAndDialog()
        ' Booting first gives the compile a device to load and autostart the process on; the error
        ' test below skips it because nothing gets loaded there.
        B.Booten()
        ' Process number 2 and delay 2000 from the file header come back below as /PN2 and
        ' /PD2000, as the device slot and as its delay.
        B.Oeffnen("Zaehler.bas", 2, 2000, Bedienung.Quelle)

        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)

        ' An empty Boxen means the compile raised no message box.
        Assert.Empty(B.Boxen)
        Assert.Contains(B.Ausgabezeilen(), Function(z) z.StartsWith("Compile: ") AndAlso z.EndsWith("Zaehler.bas"))
        Assert.False(B.Ausgabe.Fehler_vorhanden())
        ' The command line is built from the file header and the compiler options.
        Dim Aufruf As String = CType(Bedienung.Wert(B.Haupt, "TBParameter"), ToolStripItem).Text
        ' Each switch is checked with its trailing space, so "/PD2000 " cannot be matched by a
        ' longer value such as "/PD20000 ".
        For Each Schalter As String In {"/M ", "/P9 ", "/PN2 ", "/PH ", "/PD2000 ", "/ET "}
            Assert.Contains(Schalter, Aufruf)
        Next
        ' Autostart: the device runs the process in slot 2 with the delay the compiler wrote.
        Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(2).Info.Status)
        Assert.Equal(2000, B.Geraet.Processes(2).Delay)
        ' After the start, data array 7 has 50 elements on the device.
        Assert.Equal(50, B.Geraet.Datas(7).Length)
        ' The toolbar shows the active file's process delay as the device reports it.
        Dim Delaybox As ToolStripItem = CType(Bedienung.Wert(B.Haupt, "ToolStripTextBoxProcessDelay"), ToolStripItem)
        ' The delay box is filled later, so Warten polls until it reads "2000"; if it never does,
        ' the failure message shows what it held.
        Assert.True(Bedienung.Warten(Function() Delaybox.Text = "2000"), Delaybox.Text)
        ' Stopp, Start and Stopp again check both toolbar jobs on the device; the last Stopp
        ' leaves slot 2 stopped for later tests.
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Stopp)
        Assert.Equal(ProcessStatus.Stopped, B.Geraet.Processes(2).Info.Status)
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Start)
        Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(2).Info.Status)
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Stopp)
    End Sub

    <Fact>
    Public Sub Compile_ListsTheCompilersErrorsAndJumpsToTheLine()
        ' No Booten here: the fourth source line "If (Par_1 > 9)" has no Then, so the build fails
        ' before anything would be loaded.
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("Fehler.bas", 1, 1000,
            "Init:", "  Par_1 = 0", "Event:", "  If (Par_1 > 9)", "    Par_1 = 0", "  EndIf")

        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)

        Assert.True(B.Ausgabe.Fehler_vorhanden())
        ' Single requires exactly one error row; no error or a second error fails the test.
        Dim Zeile As ADbasic6.ClassInfoZeile = B.Ausgabe.InfoListe.Zeilen.Single(Function(z) z.ZeilenTyp = ADbasic6.ClassInfoZeile.eZeilenTyp.Fehler)
        Assert.Contains("'If' needs 'Then'", Zeile.Beschreibung)
        Assert.Equal("Fehler.bas", Zeile.Dateiname)
        Assert.Equal(4, Zeile.Zeilennummer)
        ' Nothing was loaded for the failed build.
        Assert.False(File.Exists(Path.Combine(B.Ordner, "Fehler.T91")))

        ' A double click on the error row puts the caret on that line of the editor.
        Dim Liste As ListView = CType(Bedienung.Wert(B.Ausgabe, "LV"), ListView)
        ' The row is found through its Tag, which is the ClassInfoZeile it displays.
        Dim Eintrag As ListViewItem = Liste.Items.Cast(Of ListViewItem).Single(Function(i) i.Tag Is Zeile)
        Eintrag.Selected = True
        ' The double-click handler is called directly, with the list as sender and the error row
        ' selected.
        Bedienung.Aufruf(B.Ausgabe, "LV_DoubleClick", Liste, EventArgs.Empty)
        Dim Editor As Object = Bedienung.Wert(Fenster, "SyntaxEdit")
        Assert.Equal(3, CInt(Editor.Position.Y))
    End Sub

    <Fact>
    Public Sub Compile_WithoutTheCompiler_FailsAndLeavesTheRunningProcess()
        B.Booten()
        ' Process 7 is compiled and started first, so a process is running that the failed build
        ' must leave alone.
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("P7.bas", 7, 1000, Bedienung.Quelle)
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)
        Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(7).Info.Status)
        ' The compiler path is a shared field of ModulGlobal, reached here through reflection.
        Dim Compiler As Reflection.FieldInfo = GetType(ADbasic6.FHauptform).Assembly.GetType("ADbasic6.ModulGlobal").GetField("ADbasicCompilerExe")
        Dim Vorher As Object = Compiler.GetValue(Nothing)
        ' The path now points at a file that does not exist in the test folder.
        Compiler.SetValue(Nothing, Path.Combine(B.Ordner, "fehlt.exe"))
        Try
            ' BinDateiErstellen reports the failure by returning False; only the start of the box
            ' text is checked.
            Assert.False(B.Haupt.BinDateiErstellen(Fenster, True, ADbasic6.FHauptform.eTypErstellung.Compile))
            Assert.StartsWith("ADbasic: Compiler not found!", B.Boxen.Single())
            Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(7).Info.Status)
        Finally
            ' Finally puts the old path back and stops process 7, so later tests in the collection
            ' get the working compiler and a free slot.
            Compiler.SetValue(Nothing, Vorher)
            B.Geraet.Processes(7).Stop()
        End Try
    End Sub

    <Fact>
    Public Sub MakeBin_WritesTheProcessFileNamedByProcessorAndProcessNumber()
        ' Lizenziert enables Make Bin; without it the job only shows a box (see the next test).
        B.Lizenziert()
        B.Oeffnen("Zehn.bas", 10, 500, Bedienung.Quelle)

        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.MakeBin)

        Assert.Empty(B.Boxen)
        ' Process 10 is ".T90" on a T9 (1..9, 0, A..E).
        Dim Bin As String = Path.Combine(B.Ordner, "Zehn.T90")
        ' If the file is missing, the output lines joined with " | " become the failure message.
        Assert.True(File.Exists(Bin), String.Join(" | ", B.Ausgabezeilen()))
        Dim Inhalt As String = File.ReadAllText(Bin)
        ' The process file names the process number and the delay as text.
        Assert.Contains("process=10", Inhalt)
        Assert.Contains("delay=500", Inhalt)
        Assert.Contains(B.Ausgabezeilen(), Function(z) z.StartsWith("Create Bin File: ") AndAlso z.EndsWith("Zehn.T90"))
    End Sub

    <Fact>
    Public Sub MakeBin_WithoutLicence_WritesNothing()
        ' There is no Lizenziert call, so Make Bin runs unlicensed.
        B.Oeffnen("Demo.bas", 1, 1000, Bedienung.Quelle)

        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.MakeBin)

        Assert.False(File.Exists(Path.Combine(B.Ordner, "Demo.T91")))
        ' Exactly one box, the refusal, and no Demo.T91 file.
        Assert.Single(B.Boxen)
    End Sub

    <Fact>
    Public Sub MakeLib_WritesTheLibraryWithItsSubs()
        B.Lizenziert()
        ' Process number 0 with Lib_Sub lines makes the file a library, as the next assertion
        ' checks.
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("Werkzeug.bas", 0, 1000,
            "Lib_Sub Verdoppeln(ByRef x As Long)", "  x = x * 2", "Lib_EndSub")
        Assert.Equal(ADbasic6.ClassDateiInfo.eDateityp.LIB, Fenster.DateiInfo.DateiTyp)

        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.MakeLib)

        ' A library gets ".LI9", with no process character.
        Dim Bibliothek As String = Path.Combine(B.Ordner, "Werkzeug.LI9")
        Assert.True(File.Exists(Bibliothek), String.Join(" | ", B.Ausgabezeilen()))
        Assert.Contains("export=Verdoppeln", File.ReadAllText(Bibliothek))
    End Sub

    <Fact>
    Public Sub ProcessOptions_SetTheFilesProcessNumberPriorityAndDelayForTheCompile()
        B.Booten()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("Optionen.bas", 1, 1000, Bedienung.Quelle)
        ' Antwort answers dialogs that appear during the job; it returns False for any form that
        ' is not the process options dialog.
        B.Antwort = Function(F As Form)
                        If Not TypeOf F Is ADbasic6.FProcessOptions Then Return False
                        CType(Bedienung.Wert(F, "RBProcess8"), RadioButton).Checked = True
                        CType(Bedienung.Wert(F, "RBPrioLo"), RadioButton).Checked = True
                        CType(Bedienung.Wert(F, "CBPriorityLevel"), ComboBox).Text = "-3"
                        CType(Bedienung.Wert(F, "TBInitialDelay"), TextBox).Text = "4321"
                        ' OK is clicked through BeginInvoke, so the click runs inside the dialog's
                        ' own message loop and not within this callback.
                        F.BeginInvoke(New MethodInvoker(AddressOf CType(Bedienung.Wert(F, "BOK"), Button).PerformClick))
                        Return True
                    End Function

        ' Opens the process options for the active file; the answer above fills them in and
        ' confirms them.
        B.Haupt.OptionsAktionen(ADbasic6.FHauptform.eOptionsAction.Process)

        Assert.Empty(B.Boxen)
        ' Confirming the dialog changes the file's header info at once, before any compile.
        Assert.Equal(8, Fenster.DateiInfo.Processnumber)
        Assert.False(Fenster.DateiInfo.PrioritaetHi)
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)
        Dim Aufruf As String = CType(Bedienung.Wert(B.Haupt, "TBParameter"), ToolStripItem).Text
        Assert.Contains("/PN8 ", Aufruf)
        ' Low priority with level -3 becomes "/PL-3 ", and the typed delay becomes "/PD4321 ".
        Assert.Contains("/PL-3 ", Aufruf)
        Assert.Contains("/PD4321 ", Aufruf)
        Dim Info As ProcessInfo = B.Geraet.Processes(8).Info
        Assert.Equal(ProcessStatus.Running, Info.Status)
        Assert.Equal(ProcessPriority.Low, Info.Priority)
        Assert.Equal(4321, B.Geraet.Processes(8).Delay)
        B.Geraet.Processes(8).Stop()
    End Sub

    <Fact>
    Public Sub ProcessOptions_AVersionOrStackSizeThatIsNoNumber_OrANegativeStackSize_KeepsOKBack()
        ' The stack size box is shown on a T12.
        Dim Prozessor As Integer = B.Optionen.intProcessor
        B.Oeffnen("Falsch.bas", 1, 1000, Bedienung.Quelle)
        ' Gueltig collects one ValidateChildren result for each bad input; Offen makes sure the
        ' inputs are filled only on the dialog's first appearance.
        Dim Gueltig As New List(Of Boolean), Offen As Boolean = False
        B.Antwort = Function(F As Form)
                        ' The boxes are filled after this answer, so that the watch answers each error message.
                        If Not TypeOf F Is ADbasic6.FProcessOptions Then Return False
                        ' Any later appearance of the dialog is claimed without filling it again.
                        If Offen Then Return True
                        Offen = True
                        F.BeginInvoke(New MethodInvoker(
                            Sub()
                                ' Three bad inputs: a version that is no number, a stack size that
                                ' is no number, and a stack size of -5.
                                For Each Eingabe As String() In {({"TBVersion", "abc"}), ({"TBStacksize", "abc"}), ({"TBStacksize", "-5"})}
                                    Dim Feld As TextBox = CType(Bedienung.Wert(F, Eingabe(0)), TextBox)
                                    Feld.Text = Eingabe(1)
                                    Gueltig.Add(F.ValidateChildren())
                                    ' Each box is reset to "1000", so the next ValidateChildren
                                    ' fails only because of the next bad input.
                                    Feld.Text = "1000"
                                Next
                                ' Cancel closes the dialog without taking any value.
                                F.DialogResult = DialogResult.Cancel
                            End Sub))
                        Return True
                    End Function
        ' Set before the job, so the dialog shows the stack size box.
        B.Optionen.intProcessor = 12
        Try
            B.Haupt.OptionsAktionen(ADbasic6.FHauptform.eOptionsAction.Process)
        Finally
            B.Optionen.intProcessor = Prozessor
        End Try

        ' Validation fails, so OK does not take the text (each box shows its error message).
        Assert.Equal({False, False, False}, Gueltig)
        ' Each failed validation shows one message box, three in all.
        Assert.Equal(3, B.Boxen.Count)
    End Sub

    <Fact>
    Public Sub MakeAllBinFiles_BuildsTheProject_AndLoadSelectedPutsItOnTheDevice()
        B.Lizenziert()
        B.Booten()
        ' Standardinstanz gives the FProject form instance that the IDE itself uses.
        Dim Projekt As ADbasic6.FProject = B.Standardinstanz(Of ADbasic6.FProject)("FProject")
        B.Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.[New])
        Try
            ' Adding to the untitled project asks to save it first: not yet.
            B.Antwort = Function(F As Form) Bedienung.IstMeldung(F) AndAlso Bedienung.Meldung(F).Contains("Save changed project?") AndAlso Bedienung.Beantworten(F, DialogResult.No)
            ' Adding an entry asks to save the untitled project; the answer set above says No.
            Projekt.Addentry(B.Oeffnen("Eins.bas", 5, 700, Bedienung.Quelle))
            Projekt.Addentry(B.Oeffnen("Bib.bas", 0, 1000, "Lib_Function Doppelt(x)", "  Doppelt = 2 * x", "Lib_EndFunction"))
            ' What Save Project As does with the name chosen in its dialog.
            Assert.True(Projekt.SpeichereProjekt(B.Haupt, Path.Combine(B.Ordner, "Zwei.abp")))

            ' Builds every entry: the process file for Eins.bas and the library for Bib.bas.
            B.Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.MakeBinAll)

            Assert.Empty(B.Boxen)
            ' Process 5 on a T9 gives ".T95".
            Assert.True(File.Exists(Path.Combine(B.Ordner, "Eins.T95")), String.Join(" | ", B.Ausgabezeilen()))
            Assert.Contains("export=Doppelt", File.ReadAllText(Path.Combine(B.Ordner, "Bib.LI9")))

            ' Only the Eins.bas entry is selected, so LoadSelected loads only that process file.
            For Each Eintrag As ADbasic6.FProject.ClassProjektEintrag In ADbasic6.FProject.ClassProjektEintrag.ProjektEintraege
                Eintrag.LVI.Selected = (Eintrag.Dateiname = "Eins.bas")
            Next
            B.Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.LoadSelected)

            ' TrimStart allows the load line to be indented.
            Assert.Contains(B.Ausgabezeilen(), Function(z) z.TrimStart().StartsWith("Load '") AndAlso z.Contains("Eins.T95"))
            Assert.Equal(ProcessStatus.Running, B.Geraet.Processes(5).Info.Status)
            Assert.Equal(700, B.Geraet.Processes(5).Delay)
        Finally
            ' Stops process 5 only if it runs, so the cleanup holds even when the test failed
            ' before the load.
            If B.Geraet.Processes(5).Info.Status = ProcessStatus.Running Then B.Geraet.Processes(5).Stop()
            ' Clearing the changed flag lets Close go ahead without a save question.
            Projekt.ProjektWurdeGeaendert = False
            B.Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.Close)
        End Try
    End Sub

    <Fact>
    Public Sub Compile_CancelledAtTheChangedOnDiskQuestion_RunsNoPostBuild()
        Dim Projekt As ADbasic6.FProject = B.Standardinstanz(Of ADbasic6.FProject)("FProject")
        B.Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.[New])
        Try
            B.Antwort = Function(F As Form) Bedienung.IstMeldung(F) AndAlso Bedienung.Meldung(F).Contains("Save changed project?") AndAlso Bedienung.Beantworten(F, DialogResult.No)
            Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("Nach.bas", 4, 1000, Bedienung.Quelle)
            Projekt.Addentry(Fenster)
            Assert.True(Projekt.SpeichereProjekt(B.Haupt, Path.Combine(B.Ordner, "Nach.abp")))
            ' Added after saving; if the post-build steps ran, they would create nachher.txt,
            ' whose absence is checked below.
            Projekt.ProjektEinstellungen.PostBuild.Add("/usr/bin/touch nachher.txt")
            ' The file changes on disk; the question whether to save the editor's text is cancelled.
            File.SetLastWriteTimeUtc(Fenster.DateiInfo.DateiNameMitPfad(), Date.UtcNow.AddMinutes(5))
            ' Clears the output so only lines from this compile are checked.
            B.Ausgabe.ZeilenLoeschen()

            ' The changed-on-disk question comes up here, and the compile goes no further, so no
            ' post-build step runs.
            B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)

            Assert.DoesNotContain(B.Ausgabezeilen(), Function(z) z.StartsWith("Postbuild"))
            Assert.False(File.Exists(Path.Combine(B.Ordner, "nachher.txt")))
        Finally
            ' Clearing PostBuild keeps the command out of later tests that use the project.
            Projekt.ProjektEinstellungen.PostBuild.Clear()
            Projekt.ProjektWurdeGeaendert = False
            B.Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.Close)
        End Try
    End Sub

    <Fact>
    Public Sub DebugAndTimingModes_ReachCompilerAndDevice()
        B.Booten()
        B.Oeffnen("Debug.bas", 3, 1000, Bedienung.Quelle)
        ' Both option states are kept so Finally can toggle back each one that differs.
        Dim Vorher As Boolean() = {B.Optionen.Debug_Mode, B.Optionen.Timing_Analyzer}
        Try
            ' The actions toggle. Each option that is already on is switched off first, so the
            ' next two calls leave both on, whatever the start state.
            If B.Optionen.Debug_Mode Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.DebugMode)
            If B.Optionen.Timing_Analyzer Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.EnableTimingAnalyser)
            B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.DebugMode)
            B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.EnableTimingAnalyser)
            Assert.True(B.Optionen.Debug_Mode)
            Assert.True(B.Optionen.Timing_Analyzer)

            B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)

            Dim Aufruf As String = CType(Bedienung.Wert(B.Haupt, "TBParameter"), ToolStripItem).Text
            ' Debug mode adds "/D " and the timing analyser adds "/T ".
            Assert.Contains("/D ", Aufruf)
            Assert.Contains("/T ", Aufruf)
            Dim Info As ProcessInfo = B.Geraet.Processes(3).Info
            ' GetValueOrDefault treats a missing value as False.
            Assert.True(Info.HasDebugInfo.GetValueOrDefault)
            Assert.True(Info.HasTimingInfo.GetValueOrDefault)

            ' Debug is toggled off and the file compiled again: the switch and the device's debug
            ' info go away, while timing stays on.
            B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.DebugMode)
            B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)
            Assert.DoesNotContain("/D ", CType(Bedienung.Wert(B.Haupt, "TBParameter"), ToolStripItem).Text)
            Assert.False(B.Geraet.Processes(3).Info.HasDebugInfo.GetValueOrDefault)
        Finally
            ' Each option is compared with its saved state and toggled only if it differs.
            If B.Optionen.Debug_Mode <> Vorher(0) Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.DebugMode)
            If B.Optionen.Timing_Analyzer <> Vorher(1) Then B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.EnableTimingAnalyser)
            B.Geraet.Processes(3).Stop()
        End Try
    End Sub

End Class
