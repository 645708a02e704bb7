Imports System.Reflection
Imports IPC_ADwinHelp.IPC_ADwinHelp
Imports ADwinHelp.ADbasic6

''' <summary>
''' The viewer's jobs on the shipped help content. The viewer looks for its help file beside its own
''' exe; here its index is loaded from the repository's help folder first.
''' </summary>
Public Class HilfeTests

    ''' <summary>
    ''' Builds a help viewer without running its own start: the Load handler is taken off before the
    ''' form is ever shown, so a later Show in the tests does not run it. RemoveEventHandler only
    ''' finds the handler when the delegate has the same target and method, which is why it is built
    ''' from the form instance and FHilfe_Load.
    ''' </summary>
    Private Shared Function Hilfe_Oeffnen() As ADwinHelp.FHilfe
        Dim F As New ADwinHelp.FHilfe
        ' The viewer's start (its IPC server and watchdog) runs in its own process: IpcTests.
        Dim Load As MethodInfo = GetType(ADwinHelp.FHilfe).GetMethod("FHilfe_Load", BindingFlags.Instance Or BindingFlags.NonPublic)
        GetType(Form).GetEvent("Load").RemoveEventHandler(F, [Delegate].CreateDelegate(GetType(EventHandler), F, Load))
        ' Init must report success, so a missing or unreadable index stops each test here rather
        ' than in a later lookup.
        Assert.True(F.Init(Path.Combine(HilfeOrdner(), "ADbasic_eng.chm")))
        ' The controls tested alone below set this same value themselves, since they read the
        ' current help file from it and not from the form.
        Global_Setzen("Aktuelle_Hilfedatei", "ADbasic_eng.chm")
        Return F
    End Function

    <Fact>
    Public Sub Topic_TriesEachCallInOrder_ShowsFirstFoundAndSelectsContents()
        Dim F As ADwinHelp.FHilfe = Hilfe_Oeffnen()
        Try
            ' The three calls are tried in order: name "G2_Par", then name "Par", then an ID. The
            ' shown page is par.htm and the label reads "Name: Par", so the first name found
            ' nothing and the second was the first hit.
            F.Hilfe_Aufrufen(eADwinCompiler.ADbasic6, eADwinSystem.GoldII, "C:\ADwin\ADbasic_eng.chm", _
                New cAufr() {New cAufr(cAufr.etyp.S, "G2_Par"), New cAufr(cAufr.etyp.S, "Par"), New cAufr(131203)})
            Dim Browser As ADwinHelp.ucBrowser = CType(Feld(F, "UcBrowser1"), ADwinHelp.ucBrowser)
            Assert.EndsWith("ADbasic_eng.chm::/par.htm", Browser.Letzte_URL)
            Assert.Equal("Name: Par", CType(Feld(Browser, "TSLAufruf"), ToolStripItem).Text)
            ' The request also switches to the first tab and selects the shown page in the
            ' contents tree.
            Assert.Equal(0, CType(Feld(F, "TC"), TabControl).SelectedIndex)
            Assert.Equal("Par", CType(Feld(Feld(F, "UcInhalt1"), "TV"), TreeView).SelectedNode.Text)
            Assert.True(F.Visible)

            ' By ID: the IDE's find-results window, and an unknown ID falls back to the "not found" page.
            F.Hilfe_Aufrufen(eADwinCompiler.ADbasic6, eADwinSystem.GoldII, "ADbasic_eng.chm", _
                New cAufr() {New cAufr(IPC_ADbasic.ClassIPCADBasic.eHilfebefehl.FindResults), New cAufr(&H5E800)})
            ' The request's first entry is an enum value used as an ID and gives find_results.htm;
            ' the next call keeps the same second entry but starts with an unknown ID, and then
            ' the not-found page is shown.
            Assert.EndsWith("::/find_results.htm", Browser.Letzte_URL)
            F.Hilfe_Aufrufen(eADwinCompiler.ADbasic6, eADwinSystem.GoldII, "ADbasic_eng.chm", _
                New cAufr() {New cAufr(4711), New cAufr(&H5E800)})
            Assert.EndsWith("::/topic_not_found.htm", Browser.Letzte_URL)

            ' By page (the IDE's two-window help), and the IDE's tab request.
            F.Hilfe_Aufrufen(eADwinCompiler.TiCobasic, eADwinSystem.ProI, "ADbasic_eng.chm", _
                New cAufr() {New cAufr(cAufr.etyp.Seite, "dialog_find.htm"), New cAufr(&H5E800)})
            ' A page entry is shown as it is, here with another compiler and system than the calls
            ' above.
            Assert.EndsWith("::/dialog_find.htm", Browser.Letzte_URL)
            ' The tab request selects the second tab, at index 1.
            F.Hilfe_Reiter_Aufrufen("ADbasic_eng.chm", eReiter.Index)
            Assert.Equal(1, CType(Feld(F, "TC"), TabControl).SelectedIndex)
        Finally
            ' Hilfe_Beenden runs before Dispose, so the viewer is ended the way the IDE ends it.
            F.Hilfe_Beenden()
            F.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Topic_HelpFileFailsToLoad_OneErrorBoxPerRequest()
        Dim F As ADwinHelp.FHilfe = Hilfe_Oeffnen()
        Dim Boxen As New List(Of Form)
        ' Every 200 ms the timer looks for modal forms and closes each one with OK. It counts each
        ' form only once, because a box can still be open at the next tick. The ticks come through
        ' the box's own message loop while Hilfe_Aufrufen waits on it.
        Dim Wache As New Timer With {.Interval = 200}
        AddHandler Wache.Tick, Sub()
                                   For Each B As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal AndAlso Not Boxen.Contains(x)).ToList()
                                       Boxen.Add(B)
                                       B.DialogResult = DialogResult.OK
                                   Next
                               End Sub
        Wache.Start()
        Try
            ' No ADbasic_ger.chmi stands beside the runner, the viewer's exe here.
            F.Hilfe_Aufrufen(eADwinCompiler.ADbasic6, eADwinSystem.GoldII, "ADbasic_ger.chm", _
                New cAufr() {New cAufr(cAufr.etyp.S, "G2_Par"), New cAufr(cAufr.etyp.S, "Par"), New cAufr(131203)})
            ' There are three calls in the request but only one box, so the failed load is
            ' reported once for the whole request and not once for each call.
            Assert.Equal(1, Boxen.Count)
        Finally
            ' Disposing the timer stops it, so it cannot close boxes of a later test.
            Wache.Dispose()
            F.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Tabs_ClosingTheSelectedTab_SelectsTheTabToItsRight_NotThePlusButton()
        Dim F As ADwinHelp.FHilfe = Hilfe_Oeffnen()
        Try
            F.Show()
            Dim Browser As ADwinHelp.ucBrowser = CType(Feld(F, "UcBrowser1"), ADwinHelp.ucBrowser)
            Dim Items As ToolStripItemCollection = CType(Feld(Browser, "TSBrowser"), ToolStrip).Items
            ' At the start "+" is the first item; its position is what the loop below watches.
            Dim Plus As ToolStripItem = Items(0)
            ' "+" until the new tab falls into the overflow and is put at position 0, left of "+".
            For i As Integer = 1 To 30
                ' The loop stops at the first click that puts the new tab in front of "+". The
                ' limit of 30 only keeps the loop from running forever if that never happens.
                If Items(0) IsNot Plus Then Exit For
                Plus.PerformClick()
            Next
            ' Now the new tab is at 0 and "+" at 1, so the first tab to the right that is not "+"
            ' is at 2.
            Assert.Same(Plus, Items(1))
            Dim Rechts As ToolStripItem = Items(2)
            ' Closing the current tab must move the selection past "+" to Rechts.
            Browser.doClose(Browser.aktueller_Button)
            Assert.Same(Rechts, Browser.aktueller_Button)
        Finally
            F.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub StandAlone_UserClose_EndsTheViewer()
        ' Started in-process the viewer has no IPC server, as with /R.
        Dim F As ADwinHelp.FHilfe = Hilfe_Oeffnen()
        Try
            F.Show()
            ' Without an IPC server, the user's close ends the viewer: the form is disposed, not
            ' only hidden.
            F.Close()
            Assert.True(F.IsDisposed)
        Finally
            F.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub History_KeepsTheLast20Calls()
        Dim F As ADwinHelp.FHilfe = Hilfe_Oeffnen()
        Try
            ' This makes 21 ID calls, 1001 to 1021; each returns False here, yet each one is still
            ' written to the history.
            For i As Integer = 1 To 21
                Assert.False(F.Hilfe_Aufrufen("ADbasic_eng.chm", 1000 + i))
            Next
            Dim Verlauf As List(Of String) = CType(Feld(F, "History"), List(Of String))
            ' The history holds at most 20 entries and drops the oldest, so 1001 is gone: 1002 is
            ' first and 1021 last. The label shows the latest call.
            Assert.Equal(20, Verlauf.Count)
            Assert.Equal("ID: 1002", Verlauf(0))
            Assert.Equal("ID: 1021", Verlauf(19))
            Assert.Equal("ID: 1021", CType(Feld(Feld(F, "UcBrowser1"), "TSLAufruf"), ToolStripItem).Text)
        Finally
            F.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Index_FindsByPrefixAndFollowsSeeAlso()
        Dim U As New ucIndex
        Dim Fenster As New Form
        U.Parent = Fenster
        ' The control sits on a shown form, so its list and text box exist as windows before the
        ' text and the selection are set.
        Fenster.Show()
        Try
            Global_Setzen("Aktuelle_Hilfedatei", "ADbasic_eng.chm")
            Dim Ziele As New List(Of String)
            ' Each navigation is recorded; Ziele.Last is always the latest one.
            AddHandler U.doNavigate, Sub(Url As String) Ziele.Add(Url)
            U.Init(Infos_Laden().Infos)
            Dim LB As ListBox = CType(Feld(U, "LB"), ListBox)
            Assert.Equal(17, LB.Items.Count)

            ' Typing searches by prefix and ignores case: "PROCESSD" selects "Processdelay" and
            ' navigates to its page.
            CType(Feld(U, "TBSuche"), TextBox).Text = "PROCESSD"
            Assert.Equal("Processdelay", LB.SelectedItem.ToString)
            Assert.EndsWith("::/processdelay.htm", Ziele.Last)

            ' A "See Also" entry names another entry, which is selected and shown.
            LB.SelectedItem = LB.Items.Cast(Of Object).First(Function(x) x.ToString = "Digital output")
            Assert.Equal("Digout (Gold II)", LB.SelectedItem.ToString)
            Assert.EndsWith("::/g2_digout.htm", Ziele.Last)

            ' No entry starts with it: the selection stays.
            CType(Feld(U, "TBSuche"), TextBox).Text = "xyz"
            Assert.Equal("Digout (Gold II)", LB.SelectedItem.ToString)
        Finally
            Fenster.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Search_NeedsAllWords_WholeWordsOnlyWhenChecked()
        Dim U As New ucSuche
        U.Init(Infos_Laden().Infos)
        Dim LB As ListBox = CType(Feld(U, "LBSuche"), ListBox)
        Dim Treffer = Function() LB.Items.Cast(Of classHilfeInfo.cInfos.cSuchInfo).Select(Function(s) s.HTMLDatei).ToList()

        ' The two spaces and the mixed case do not matter. A page needs both words: p_digout.htm
        ' lacks "gold", and par.htm has neither word.
        U.Suchen("digout  GOLD")
        Assert.Contains("g2_digout.htm", Treffer())
        Assert.Contains("ADbasic_Gold2-Alpha_eng.htm", Treffer())
        Assert.DoesNotContain("p_digout.htm", Treffer())
        Assert.DoesNotContain("par.htm", Treffer())

        ' Without whole words, "Dig" matches as part of "digout". With the box checked, "Dig"
        ' gives nothing and "digout" finds p_digout.htm.
        U.Suchen("Dig")
        Assert.Contains("g2_digout.htm", Treffer())
        CType(Feld(U, "CBGanzeWoerter"), CheckBox).Checked = True
        U.Suchen("Dig")
        Assert.Empty(Treffer())
        U.Suchen("digout")
        Assert.Contains("p_digout.htm", Treffer())

        ' Clearing empties the list of hits.
        U.Suchergebnisse_Loeschen()
        Assert.Empty(Treffer())
    End Sub

    <Fact>
    Public Sub Contents_BuildsTheTreeByLevel_AndSyncsToAPage()
        Dim U As New ucInhalt
        Dim Fenster As New Form
        U.Parent = Fenster
        Fenster.Show()
        Dim Ziele As New List(Of String)
        AddHandler U.doNavigate, Sub(Url As String) Ziele.Add(Url)
        U.Init(Infos_Laden().Infos)
        Dim TV As TreeView = CType(Feld(U, "TV"), TreeView)
        ' Entries of level 0 become the root nodes; the first root gets three children.
        Assert.Equal({"ADbasic help", "Dialogs", "Instructions"}, TV.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray())
        Assert.Equal(3, TV.Nodes(0).Nodes.Count)
        ' Syncing selects the node of the page, navigates to it, and returns True. A page with no
        ' node gives False.
        Assert.True(U.Synchgronisieren("sleep.htm"))
        Assert.Equal("Instructions", TV.SelectedNode.Parent.Text)
        Assert.EndsWith("::/sleep.htm", Ziele.Last)
        Assert.False(U.Synchgronisieren("nowhere.htm"))
        Fenster.Dispose()
    End Sub

    <Fact>
    Public Sub Commands_OneTabPerSystem_PinPagesOpenThePinWindow()
        Global_Setzen("Aktuelle_Hilfedatei", "ADbasic_eng.chm")
        Dim U As New ucBefehle
        U.Init()
        Dim TC As TabControl = CType(Feld(U, "TC"), TabControl)
        ' There is one tab for each system, in this order.
        Assert.Equal({"Gold", "Gold II", "Pro I / II", "L16"}, TC.TabPages.Cast(Of TabPage).Select(Function(t) t.Text).ToArray())

        ' A page that belongs to a system's tab selects that tab; a page that belongs to none
        ' returns False.
        Assert.True(U.Seite_aufrufen("adbasic_pro-modulUebers_eng.htm"))
        Assert.Equal("Pro I / II", TC.SelectedTab.Text)
        Assert.False(U.Seite_aufrufen("par.htm"))

        ' A pin page opens the pin window; Single also proves that there is just one such window.
        ' A page that is not a pin page returns False.
        Assert.True(U.Pinbelegung(New Uri("its:/opt/ADwin/ADbasic_eng.chm::/icaProDio32.htm")))
        Dim Pin As Form = Application.OpenForms.OfType(Of ADwinHelp.FPinbelegung).Single()
        Assert.True(Pin.Visible)
        Pin.Close()
        Assert.False(Pin.Visible)
        Assert.False(U.Pinbelegung(New Uri("its:/opt/ADwin/ADbasic_eng.chm::/par.htm")))
        Pin.Dispose()
    End Sub

    ''' <summary>
    ''' /MAKEHELP replaces the loaded index with the one it builds: loading the help file again reads
    ''' it anew, also after a build that stopped (here at once: no sources beside the .chm).
    ''' </summary>
    <Fact>
    Public Sub MakeHelp_AfterABuild_LoadingReadsTheHelpFileAgain()
        Dim H As classHilfeInfo = Infos_Laden()
        ' The unique folder name keeps runs apart, and the folder is deleted recursively in the
        ' Finally block.
        Dim Ordner As String = Path.Combine(Path.GetTempPath(), "hilfe-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Ordner)
        ' The .chm is empty and has no sources beside it, so the build stops at once with its
        ' error messages.
        File.WriteAllText(Path.Combine(Ordner, "Leer.chm"), "")
        ' The build's error messages are answered with OK.
        Dim Wache As New Timer With {.Interval = 200}
        AddHandler Wache.Tick, Sub()
                                   For Each B As Form In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Modal).ToList()
                                       B.DialogResult = DialogResult.OK
                                   Next
                               End Sub
        Wache.Start()
        Try
            H.InfoDatei_erzeugen(Path.Combine(Ordner, "Leer.chm"))
        Finally
            Wache.Dispose()
            Directory.Delete(Ordner, True)
        End Try
        ' After the stopped build, loading reads the shipped file anew, and the ID lookup gives
        ' the shipped page again.
        Assert.True(H.Infodatei_Laden(Path.Combine(HilfeOrdner(), "ADbasic_eng.chm")))
        Assert.Equal("find_results.htm", H.Suche_Einsprung(131289))
    End Sub

    ''' <summary>
    ''' /MAKEHELP: the readers of the help sources (m2rhids.h with the .hha aliases, the .hhk index,
    ''' the .hhc contents) give the entries that the shipped index holds.
    ''' </summary>
    <Fact>
    Public Sub MakeHelp_ReadersOfTheSources_GiveTheShippedIndex()
        Dim Chm As String = Path.Combine(HilfeOrdner(), "ADbasic_eng.chm")
        Dim I As New classHilfeInfo.cInfos
        Dim E As New classHilfeInfo.cEinsprungErzeugung(Chm, I)
        Dim X As New classHilfeInfo.cIndexErzeugung(Chm, I)
        Dim C As New classHilfeInfo.cInhaltErzeugung(Chm, I)
        Dim G As classHilfeInfo.cInfos = Infos_Laden().Infos

        ' The entries are joined into strings, so order, count and each field must all match the
        ' shipped index.
        Assert.Equal(G.EinsprungInfo.Select(Function(z) z.Name & "|" & z.ID & "|" & z.Datei), I.EinsprungInfo.Select(Function(z) z.Name & "|" & z.ID & "|" & z.Datei))
        Assert.Equal(G.IndexInfos.Select(Function(z) z.Titel & "|" & z.Datei & "|" & z.Ebene), I.IndexInfos.Select(Function(z) z.Titel & "|" & z.Datei & "|" & z.Ebene))
        Assert.Equal(G.Inhaltinfos.Select(Function(z) z.Titel & "|" & z.Datei & "|" & z.Ebene), I.Inhaltinfos.Select(Function(z) z.Titel & "|" & z.Datei & "|" & z.Ebene))

        ' Header IDs get their page from the .hha; names only in the .hha get ID 0; lookups ignore case.
        Dim H As New classHilfeInfo
        H.Infos = I
        Assert.Equal("find_results.htm", H.Suche_Einsprung(131289))
        Assert.Equal("g2_digout.htm", H.Suche_Einsprung("G2_Digout"))
        Assert.Equal(0, I.EinsprungInfo.First(Function(z) z.Name = "par").ID)
        ' An ID with no entry gives an empty string.
        Assert.Equal("", H.Suche_Einsprung(4711))
        Assert.Equal(0, I.Inhaltinfos(0).Ebene)
        Assert.Equal(1, I.Inhaltinfos(1).Ebene)
        Assert.Equal("Digout (Gold II)", I.IndexInfos.First(Function(z) z.Titel = "Digital output").Datei)
    End Sub
End Class
