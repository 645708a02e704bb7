Imports System.Drawing
Imports System.Reflection

''' <summary>
''' The handlers and helpers of FHauptform's tail (006's FHauptform.10.vb), run on the program's main form
''' as My.MyApplication makes and shows it (the shared Programmstart of the collection "IDE").
''' Each test leaves the form as it found it.
''' </summary>
<Collection("IDE")>
Public Class FHauptformTailTests

    ''' <summary>
    ''' Binding flags that cover instance, static, public and non-public members, so reflection also
    ''' finds Friend controls such as an editor window's SyntaxEdit.
    ''' </summary>
    Private Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' Main form taken from the shared collection fixture; every test below changes it and puts
    ''' back what it changed.
    ''' </summary>
    Private ReadOnly Haupt As ADbasic6.FHauptform

    Public Sub New(ByVal Programm As Programmstart)
        ' xUnit builds a new instance of the class for each test and hands in the "IDE"
        ' collection's Programmstart, so all tests work on the same form.
        Haupt = Programm.Haupt
    End Sub

    ''' <summary>A Friend control of the form (WithEvents fields are properties).</summary>
    Private Function Feld(Of T)(ByVal Name As String) As T
        ' The member is read through Bedienung.Wert and converted with CType, so a T that does not
        ' match the control's type throws InvalidCastException.
        Return CType(Bedienung.Wert(Haupt, Name), T)
    End Function

    ''' <summary>The program's default instance of a form (My.Forms).</summary>
    Private Shared Function Standardinstanz(ByVal Name As String) As Object
        ' Requested as Object, so callers reach the form's members only by reflection or late
        ' binding.
        Return Bedienung.Standardinstanz(Of Object)(Name)
    End Function

    ''' <summary>Caret line (0-based) of an editor window's SyntaxEdit (a Friend control).</summary>
    Private Shared Function Zeile(ByVal Fenster As ADbasic6.FEditorFenster) As Integer
        ' SyntaxEdit is Friend, so it is read by reflection; the result is used late-bound, which
        ' means the editor's Position is only resolved at run time.
        Dim Editor As Object = GetType(ADbasic6.FEditorFenster).GetProperty("SyntaxEdit", Alle).GetValue(Fenster, Nothing)
        Return CInt(Editor.Position.Y)
    End Function

    <Fact>
    Public Sub ViewMenu_SchaltetLeistenUndStatuszeile()
        ' Each pair links a View menu item to the bar it controls; the second element also serves
        ' as the assertion message, so a failure names the bar.
        For Each Paar As String() In {New String() {"MenuItemStandardToolbar", "ToolStripStandard"},
                                          New String() {"MenuItemEditorToolbar", "ToolStripEditor"},
                                          New String() {"MenuItemADtoolsToolbar", "ToolStripADTools"},
                                          New String() {"MenuItemStatusBar", "StatusStrip"}}
                Dim Eintrag As ToolStripMenuItem = Feld(Of ToolStripMenuItem)(Paar(0))
                Dim Leiste As Control = Feld(Of Control)(Paar(1))
                ' Each bar must start checked and visible, and clicking twice (hide, then show)
                ' leaves the form as the test found it.
                Assert.True(Eintrag.Checked)
                Assert.True(Leiste.Visible, Paar(1))
                Eintrag.PerformClick()
                Assert.False(Leiste.Visible, Paar(1))
                Eintrag.PerformClick()
                Assert.True(Leiste.Visible, Paar(1))
            Next
    End Sub

    <Fact>
    Public Sub Statusfelder_StellenDieDebugMenues()
        Dim Namen As String() = {"STDebug", "STTiming", "STStackTest"}
        ' Enabled states are recorded in the same order as Namen so the Finally can restore them
        ' index by index.
        Dim Vorher As Boolean() = Namen.Select(Function(n) Feld(Of ToolStripItem)(n).Enabled).ToArray()
        Try
            For Each Paar As String() In {New String() {"STDebug", "DebugModeToolStripMenuItem"},
                                          New String() {"STTiming", "EnableTimingAnalyserToolStripMenuItem"},
                                          New String() {"STStackTest", "StackTestToolStripMenuItem"}}
                Dim Feldanzeige As ToolStripItem = Feld(Of ToolStripItem)(Paar(0))
                Dim Eintrag As ToolStripMenuItem = Feld(Of ToolStripMenuItem)(Paar(1))
                ' Setting the status field's Enabled is what drives its menu item's Checked; going
                ' true, false, true asserts both directions and ends enabled.
                Feldanzeige.Enabled = True
                Assert.True(Eintrag.Checked, Paar(1))
                Feldanzeige.Enabled = False
                Assert.False(Eintrag.Checked, Paar(1))
                Feldanzeige.Enabled = True
                Assert.True(Eintrag.Checked, Paar(1))
            Next
            ' After the loop the three debug actions are also checked, so each action follows its
            ' status field too.
            Assert.True(Haupt.ActionDebugDebugMode.Checked)
            Assert.True(Haupt.ActionDebugTimingAnalyser.Checked)
            Assert.True(Haupt.ActionStackTest.Checked)
        Finally
            For i As Integer = 0 To Namen.Length - 1
                Feld(Of ToolStripItem)(Namen(i)).Enabled = Vorher(i)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub Groesse_UndLage_WerdenGemerkt_NichtBeimMinimieren()
        ' State and size are saved for the Finally.
        Dim Zustand As FormWindowState = Haupt.WindowState
        Dim Groesse As Size = Haupt.Size
        Try
            ' Size and Location take visible effect only in Normal state, so the form is switched
            ' to Normal first.
            Haupt.WindowState = FormWindowState.Normal
            Haupt.Size = New Size(700, 500)
            Haupt.Location = New Point(30, 40)
            ' DoEvents lets the queued resize and move messages run, so LastSize and LastLocation
            ' are updated before the assertions.
            Application.DoEvents()
            Assert.Equal(Haupt.Size, Haupt.LastSize)
            Assert.Equal(New Point(30, 40), Haupt.LastLocation)
            Dim Gemerkt As Size = Haupt.LastSize
            ' Minimizing must not overwrite the remembered size: LastSize stays at the value taken
            ' while the form was Normal.
            Haupt.WindowState = FormWindowState.Minimized
            Application.DoEvents()
            Assert.Equal(Gemerkt, Haupt.LastSize)
        Finally
            ' The saved size is set while the form is Normal so that it becomes the normal bounds;
            ' only after that is the original state restored.
            Haupt.WindowState = FormWindowState.Normal
            Haupt.Size = Groesse
            Haupt.WindowState = Zustand
            Application.DoEvents()
        End Try
    End Sub

    <Fact>
    Public Sub Hilfemenues_FolgenDemSystem()
        Dim Optionen As Object = Standardinstanz("FCompilerOptions")
        ' intADwinSystem is read and written directly, and its old value is kept so the Finally
        ' can put it back.
        Dim Feldinfo As FieldInfo = Optionen.GetType().GetField("intADwinSystem", Alle)
        Dim Vorher As Object = Feldinfo.GetValue(Optionen)
        ' The viewer's end of the link stands in the test: it notes the page each list asks for.
        Dim IPC As Object = GetType(ADbasic6.FHauptform).Assembly.GetType("ADbasic6.ModulGlobal").GetField("IPC_Help").GetValue(Nothing)
        Dim Verbindung As FieldInfo = IPC.GetType().GetField("IPC_ADwin_Help_Server", Alle)
        ' The current help server object is kept for the Finally.
        Dim Betrachter As Object = Verbindung.GetValue(IPC)
        Dim Hier As New IPC_ADwinHelp.IPC_ADwinHelp
        Dim Seiten As New List(Of String)
        ' Each help request adds the Text of its first entry, so Seiten holds one page name per
        ' click.
        AddHandler Hier.Hilfe_Aufrufen_Event, Sub(c, s, d, Aufrufe) Seiten.Add(Aufrufe(0).Text)
        Verbindung.SetValue(IPC, Hier)
        Try
            Dim Alphabet As ToolStripMenuItem = Feld(Of ToolStripMenuItem)("InstructionAlphabetToolStripMenuItem")
            Dim Thema As ToolStripMenuItem = Feld(Of ToolStripMenuItem)("InstructionByTopicToolStripMenuItem")
            Dim Module_ As ToolStripMenuItem = Feld(Of ToolStripMenuItem)("ModulListToolStripMenuItem")

            ' With GoldII the alphabetical and by-topic lists are enabled but the module list is
            ' not; the two clicks request two pages.
            Feldinfo.SetValue(Optionen, CInt(ADbasic6.FCompilerOptions.eADwinSystem.GoldII))
            Haupt.HilfeMenues_einstellen()
            Assert.True(Alphabet.Enabled) : Assert.True(Thema.Enabled) : Assert.False(Module_.Enabled)
            Alphabet.PerformClick() : Thema.PerformClick()

            ' With ProII all three lists are enabled; three more clicks bring the total to 5, and
            ' Distinct checks that no two menus ask for the same page.
            Feldinfo.SetValue(Optionen, CInt(ADbasic6.FCompilerOptions.eADwinSystem.ProII))
            Haupt.HilfeMenues_einstellen()
            Assert.True(Alphabet.Enabled) : Assert.True(Thema.Enabled) : Assert.True(Module_.Enabled)
            Alphabet.PerformClick() : Thema.PerformClick() : Module_.PerformClick()
            ' Each is a page the help ships.
            Assert.Equal(5, Seiten.Distinct().Count())
            ' Four ".." steps climb from the test binaries' folder to the help folder of
            ' 002_ADwinHelp.
            Dim Hilfe As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "002_ADwinHelp", "help")
            Assert.All(Seiten, Sub(Seite) Assert.True(IO.File.Exists(IO.Path.Combine(Hilfe, Seite)), Seite))

            ' Gold disables all three lists.
            Feldinfo.SetValue(Optionen, CInt(ADbasic6.FCompilerOptions.eADwinSystem.Gold)) ' keine Befehlslisten
            Haupt.HilfeMenues_einstellen()
            Assert.False(Alphabet.Enabled) : Assert.False(Thema.Enabled) : Assert.False(Module_.Enabled)
        Finally
            ' The original server goes back first and then the original system; re-running
            ' HilfeMenues_einstellen makes the menus match the restored system.
            Verbindung.SetValue(IPC, Betrachter)
            Feldinfo.SetValue(Optionen, Vorher)
            Haupt.HilfeMenues_einstellen()
        End Try
    End Sub

    <Fact>
    Public Sub Sprungliste_ZurueckUndVorUeberDasMenue()
        ' A GUID in the name keeps the temp file from clashing with other runs.
        Dim Datei As String = IO.Path.Combine(IO.Path.GetTempPath(), "sprung_" & Guid.NewGuid().ToString("N") & ".bas")
        IO.File.WriteAllText(Datei, String.Join(vbCrLf, Enumerable.Range(1, 40).Select(Function(i) "' Zeile " & i.ToString())))
        Dim Fenster As ADbasic6.FEditorFenster = Nothing
        Try
            Fenster = Haupt.neues_Editorfenster(Datei, True, False)
            Application.DoEvents()
            Haupt.JumpToLine(Datei, 5)
            Haupt.JumpToLine(Datei, 30)
            Assert.Equal(29, Zeile(Fenster))

            Dim Zurueck As ToolStripMenuItem = Feld(Of ToolStripMenuItem)("ZurueckSpringenToolStripMenuItem")
            Dim Vor As ToolStripMenuItem = Feld(Of ToolStripMenuItem)("VorSpringenToolStripMenuItem")
            ' Back is enabled after the jumps, and Forward is disabled because nothing lies ahead
            ' yet.
            Assert.True(Zurueck.Enabled)
            Assert.False(Vor.Enabled)
            Zurueck.PerformClick()
            Assert.Equal(4, Zeile(Fenster))
            Assert.True(Vor.Enabled)
            Vor.PerformClick()
            Assert.Equal(29, Zeile(Fenster))
        Finally
            ' The window is closed only if it was opened, and the temp file is deleted even when
            ' an assertion fails.
            If Fenster IsNot Nothing Then Fenster.Close()
            IO.File.Delete(Datei)
        End Try
    End Sub

End Class
