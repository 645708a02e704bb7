Imports System.Drawing
Imports B = ADbasic6.Tests.EditBedienung

''' <summary>
''' The Tools jobs (settings with their pages, library options, call tree, C files, about and
''' licence dialogs), each run from the started program's menus as FHauptform joins them.
''' </summary>
<Collection("IDE")>
Public Class ToolsTests

    ''' <summary>
    ''' The fixture shared by the "IDE" collection; its Boxen list collects every dialog text that
    ''' came up, and the tests below read it to check the messages a step produced.
    ''' </summary>
    Private ReadOnly Programm As Programmstart
    Private ReadOnly Haupt As ADbasic6.FHauptform

    ''' <summary>
    ''' Every test class in the collection gets the same Programmstart, so settings changed here
    ''' stay in the one main form for later tests unless they are set back.
    ''' </summary>
    Public Sub New(ByVal Programm As Programmstart)
        Me.Programm = Programm
        Haupt = Programm.Haupt
    End Sub

    ''' <summary>Options › Settings with the general page's values Tab size and Auto indent.</summary>
    Private Sub Einstellen(ByVal Tabweite As String, ByVal AutoEinruecken As Boolean, ByVal Optional Seiten As Action(Of Form) = Nothing)
        ' The page callback runs before tab size and auto indent are set, so whatever page it
        ' leaves selected, the general values are still written last, and OK is pressed only after
        ' both.
        Assert.True(B.MitDialog(Programm, "Settings",
                                Sub(F)
                                    If Seiten IsNot Nothing Then Seiten(F)
                                    CType(B.Feld(F, "cobTabSize"), ComboBox).Text = Tabweite
                                    CType(B.Feld(F, "CBAutoindent"), CheckBox).Checked = AutoEinruecken
                                    ' Without auto indent the sections are not indented either.
                                    CType(B.Feld(F, "CBIndentSections"), CheckBox).Checked = AutoEinruecken
                                    CType(B.Feld(F, "BOK"), Button).PerformClick()
                                End Sub,
                                Sub() B.Klicken(Haupt, "SettingsToolStripMenuItem")))
    End Sub

    ' The main form becomes the active window again after a dialog (as the window system does).
    Private Sub Aktivieren()
        ' Form.OnActivated is protected, so it is called through reflection. It raises Activated
        ' on the main form as the window system would after a dialog closes, which is what lets
        ' the editor take the new settings.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Haupt, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub Einstellungen_SeitenUndEditor()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Dim SE As ADbasic6.MySyntaxEdit = B.Editor(Fenster)
        ' Maps a tree node's name to the comma-joined names of the panels visible while it is
        ' selected. For example, "KEditorSyntax" gives "PEditorSyntax", and two visible panels
        ' would give "A,B" and fail the equality below.
        Dim Sichtbar As New Dictionary(Of String, String)
        Try
            ' Each node of the tree shows its own page and hides the others.
            Einstellen("4", False,
                       Sub(F)
                           Dim Baum As TreeView = CType(B.Feld(F, "TV"), TreeView)
                           ' KEditorAllgemein comes last, so the dialog is left on that page
                           ' before Einstellen sets the general values.
                           For Each Knoten As String In {"KEditorSyntax", "KEditorPrint", "KVerzeichnisse", "KSprache", "KADTools", "KGeneral", "KEditorAllgemein"}
                               ' Find with True searches nested nodes too. Index 0 takes the first
                               ' match and throws if the node name is missing.
                               Baum.SelectedNode = Baum.Nodes.Find(Knoten, True)(0)
                               Sichtbar(Knoten) = String.Join(",", F.Controls.OfType(Of Panel).Where(Function(p) p.Visible).Select(Function(p) p.Name))
                           Next
                           ' On the ADtools page one tool is switched off.
                           CType(B.Feld(F, "CBTGraph"), CheckBox).Checked = False
                       End Sub)
            ' Exact equality proves that only that page's panel is visible and every other panel
            ' is hidden.
            Assert.Equal("PEditorSyntax", Sichtbar("KEditorSyntax"))
            Assert.Equal("PVerzeichnisse", Sichtbar("KVerzeichnisse"))
            Assert.Equal("PADtools", Sichtbar("KADTools"))
            Assert.Equal("PEditorAllgemein", Sichtbar("KEditorAllgemein"))

            Dim Werkzeuge As ToolStrip = CType(B.Feld(Haupt, "ToolStripADTools"), ToolStrip)
            ' Single fails unless exactly one item has that text. Available reflects the setting
            ' itself, whereas Visible would also depend on the parent strip being shown.
            Assert.False(Werkzeuge.Items.Cast(Of ToolStripItem).Single(Function(t) t.Text = "TGraph").Available)
            Assert.True(Werkzeuge.Items.Cast(Of ToolStripItem).Single(Function(t) t.Text = "TProcess").Available)

            ' The editor took the settings: tab size 4, and without auto indent Indent is offered
            ' once the main form is active again.
            Aktivieren()
            ' The first tab stop equals the tab size of "4" passed to Einstellen above.
            Assert.Equal(4, SE.Lines.TabStops(0))
            Assert.True(CType(B.Feld(Haupt, "IndentToolStripMenuItem"), ToolStripMenuItem).Enabled)
            SE.Position = New Point(0, 7)
            Dim Vorher As String = SE.Lines(7)
            B.Klicken(Haupt, "IndentToolStripMenuItem")
            ' Indent prefixes the line with as many spaces as the tab size. With size 4, "  x"
            ' would become "      x".
            Assert.Equal("    " & Vorher, SE.Lines(7))
            ' Outdent removes exactly what Indent added, giving back the original text.
            B.Klicken(Haupt, "OutdentToolStripMenuItem")
            Assert.Equal(Vorher, SE.Lines(7))
        Finally
            ' Restores tab size 2, auto indent on and TGraph on, so the shared main form is back
            ' in its usual state for the next tests.
            Einstellen("2", True, Sub(F) CType(B.Feld(F, "CBTGraph"), CheckBox).Checked = True)
            Aktivieren()
            B.Schliessen(Fenster)
        End Try
        ' With auto indent on again and the form reactivated, Indent is no longer offered; this is
        ' the reverse of the check made after the settings were applied.
        Assert.False(CType(B.Feld(Haupt, "IndentToolStripMenuItem"), ToolStripMenuItem).Enabled)
    End Sub

    <Fact>
    Public Sub Bibliotheksoptionen_Optimierung()
        ' The header line Lib_File = Yes makes the window's file a library, which the next
        ' assertion checks before the library options are opened.
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, "'<ADbasic Header, Headerversion 001.001>" & vbCrLf & "' Lib_File = Yes" & vbCrLf & "'<Header End>" & vbCrLf & "Lib_Function Zwei() As Long" & vbCrLf & "  Zwei = 2" & vbCrLf & "Lib_EndFunction" & vbCrLf)
        Try
            Assert.Equal(ADbasic6.ClassDateiInfo.eDateityp.LIB, Fenster.DateiInfo.DateiTyp)
            Dim Titel As String = ""
            ' No title is given here; the dialog that comes up is recognised afterwards by its
            ' type name, which must be FLibOptions.
            Assert.True(B.MitDialog(Programm, "",
                                    Sub(F)
                                        Titel = F.GetType().Name
                                        CType(B.Feld(F, "RBOptimizeYes"), RadioButton).Checked = True
                                        ' The text "2" chosen here ends up as the file's Opt_Level
                                        ' of 2 once OK is pressed.
                                        CType(B.Feld(F, "CBOptimizeLevel"), ComboBox).Text = "2"
                                        CType(B.Feld(F, "BOK"), Button).PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "ProcessoptionsToolStripMenuItem")))
            Assert.Equal("FLibOptions", Titel)
            Assert.Equal(2, Fenster.DateiInfo.Opt_Level)
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub Aufrufbaum_Anzeigen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        Try
            ' The call tree info file as the compiler writes it for processor T9 beside the source.
            Dim Datei As String = IO.Path.ChangeExtension(Fenster.DateiInfo.DateiNameMitPfad(), ".T9T.CallTree")
            IO.File.WriteAllLines(Datei, {"0;S;EVENT;DM_LOCAL;;x;",
                                          "1;MF;Verdopple;3;" & IO.Path.GetFileName(Fenster.DateiInfo.DateiNameMitPfad()) & ";0;24"})
            B.Klicken(Haupt, "ShowCallTreeToolStripMenuItem")
            ' Single requires exactly one FCallTree open, so a call tree left open by an earlier
            ' test would fail this.
            Dim Baum As ADbasic6.FCallTree = Application.OpenForms.OfType(Of ADbasic6.FCallTree).Single()
            Assert.True(Baum.Visible)
            Dim Knoten As New List(Of String)
            ' Declared as Nothing first so that the lambda can call itself. It walks the tree
            ' depth first, collecting every node's text.
            Dim Sammeln As Action(Of TreeNodeCollection) = Nothing
            Sammeln = Sub(N)
                          For Each K As TreeNode In N
                              Knoten.Add(K.Text)
                              Sammeln(K.Nodes)
                          Next
                      End Sub
            Sammeln(CType(B.Feld(Baum, "TV"), TreeView).Nodes)
            Assert.Contains(Knoten, Function(t) t.StartsWith("Event"))
            Assert.Contains(Knoten, Function(t) t = "Verdopple")
            Baum.Close()
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub CDateien_Erstellen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        ' A fixed folder in the temp directory, deleted first so the files read below can only
        ' come from this run.
        Dim Ordner As String = IO.Path.Combine(IO.Path.GetTempPath(), "ADwinCCreate")
        Try
            If IO.Directory.Exists(Ordner) Then IO.Directory.Delete(Ordner, True)
            ' The reads below expect this action to have written ADwinC.bas and ADwinC.xml into
            ' that folder.
            Haupt.ToolsAktionen(ADbasic6.FHauptform.eToolsAction.CreateCFiles)
            Dim Bibliothek As String = IO.File.ReadAllText(IO.Path.Combine(Ordner, "ADwinC.bas"))
            Assert.Contains("Function Verdopple(wert) As Long", Bibliothek)
            ' Only checks that the XML file holds some markup, not its structure.
            Assert.Contains("<", IO.File.ReadAllText(IO.Path.Combine(Ordner, "ADwinC.xml")))
        Finally
            B.Schliessen(Fenster)
        End Try
    End Sub

    <Fact>
    Public Sub AboutUndLizenz_BleibtDemo()
        ' Both values are filled inside the nested dialog handlers and checked after all dialogs
        ' are closed.
        Dim Texte As String = ""
        Dim Lizenz As Boolean = False
        Assert.True(B.MitDialog(Programm, "About",
                                Sub(F)
                                    Texte = String.Join("|", B.Alle(Of Label)(F).Select(Function(l) l.Text))
                                    ' The licence dialog is opened from inside the About dialog by
                                    ' its change-licence button, so it runs while About is still
                                    ' open.
                                    Lizenz = B.MitDialog(Programm, "Licensekey",
                                                         Sub(L)
                                                             CType(B.Feld(L, "TBLizens"), TextBox).Text = "0123456789"
                                                             CType(B.Feld(L, "ButtonOK"), Button).PerformClick()
                                                         End Sub,
                                                         Sub() CType(B.Feld(F, "BLizensAendern"), Button).PerformClick())
                                    ' About is closed by hand once the licence dialog has
                                    ' returned.
                                    F.Close()
                                End Sub,
                                Sub() B.Klicken(Haupt, "AboutToolStripMenuItem")))
        Assert.Contains("Version ", Texte)
        Assert.Contains("Unlicensed copy (demo mode)", Texte)
        Assert.True(Lizenz)
        ' A wrong key is refused with a message and the program stays in demo mode.
        Assert.Contains(Programm.Boxen, Function(m) m.Contains("icense"))
        ' Accepts demo mode in either the main form's own licence form or the My.Forms default
        ' instance.
        Assert.True(Haupt.frmLizenz.Demomode() OrElse My_FLizenz().Demomode())
    End Sub

    Private Shared Function My_FLizenz() As ADbasic6.FLizenz
        ' My.MyProject and its Forms property live in the program's assembly, so they are reached
        ' by reflection. Reading the FLizenz property gives the default instance.
        Dim Forms As Object = GetType(ADbasic6.FHauptform).Assembly.GetType("My.MyProject").GetProperty("Forms", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Nothing, Nothing)
        Return CType(Forms.GetType().GetProperty("FLizenz").GetValue(Forms, Nothing), ADbasic6.FLizenz)
    End Function

    <Fact>
    Public Sub Einstellungen_SyntaxfarbeGehtInDenEditor()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        ' A lambda, so every call looks the style up again and sees the scheme as it is after each
        ' settings change.
        Dim Stil = Function() Fenster.Parser.Scheme.Styles.FindLexStyle("Reserved Keywords")
        Try
            Assert.True(B.MitDialog(Programm, "Settings",
                                    Sub(F)
                                        ' The Syntax page, then its node Reserved Keywords.
                                        Dim Seiten As TreeView = CType(B.Feld(F, "TV"), TreeView)
                                        Seiten.SelectedNode = Seiten.Nodes.Find("KEditorSyntax", True)(0)
                                        Dim Baum As TreeView = CType(B.Feld(F, "TVSyntax"), TreeView)
                                        Baum.SelectedNode = Baum.Nodes.Find("K13", True)(0)
                                        CType(B.Feld(F, "CBParserStyleColor"), ComboBox).Text = "Red"
                                        CType(B.Feld(F, "CBParserStyleBold"), CheckBox).Checked = True
                                        CType(B.Feld(F, "BOK"), Button).PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "SettingsToolStripMenuItem")))
            ' ToArgb compares only the colour value, since Color equality also compares whether
            ' the colour is a named one.
            Assert.Equal(Color.Red.ToArgb(), Stil().ForeColor.ToArgb())
            Assert.True((Stil().FontStyle And FontStyle.Bold) <> 0)
        Finally
            ' Back to the default colours.
            B.MitDialog(Programm, "Settings",
                        Sub(F)
                            CType(B.Feld(F, "BParserStyleDefault"), Button).PerformClick()
                            CType(B.Feld(F, "BOK"), Button).PerformClick()
                        End Sub,
                        Sub() B.Klicken(Haupt, "SettingsToolStripMenuItem"))
            B.Schliessen(Fenster)
        End Try
        ' After the default button, the Reserved Keywords colour is blue again, showing that the
        ' reset also reached the editor.
        Assert.Equal(Color.Blue.ToArgb(), Stil().ForeColor.ToArgb())
    End Sub

    ''' <summary>The program's default instance of a form (My.Forms).</summary>
    Private Shared Function Standardinstanz(ByVal Name As String) As Object
        ' Typed as Object; callers cast to the form they need.
        Return Bedienung.Standardinstanz(Of Object)(Name)
    End Function

    <Fact>
    Public Sub ADsim_ModellInsProjektUndAlsVorlage()
        ' A Simulink model as its code generation leaves it: the .rtw, the header with the entry
        ' points and the private header.
        Dim Modell As String = IO.Path.Combine(B.Ordner(), "m_ert_rtw")
        IO.Directory.CreateDirectory(Modell)
        ' FixedStep 0.002 here is the value expected later in the template's Processdelay line.
        IO.File.WriteAllText(IO.Path.Combine(Modell, "m.rtw"), "Model {" & vbLf & "  Name ""m""" & vbLf & "  FixedStep 0.002" & vbLf & "}" & vbLf)
        ' The m_initialize and m_step prototypes here are what the template is expected to call.
        IO.File.WriteAllText(IO.Path.Combine(Modell, "m.h"), "/* Model entry point functions */" & vbLf & "extern void m_initialize(void);" & vbLf & "extern real_T m_step(real_T u);" & vbLf & "extern void m_terminate(void);" & vbLf)
        IO.File.WriteAllText(IO.Path.Combine(Modell, "m_private.h"), "/* Imported (extern) states */" & vbLf & "#endif" & vbLf)

        ' ADsim is offered for T12 with an ADsim licence (set here by the test's own call).
        Dim Lizenz As ADbasic6.FLizenz = CType(Standardinstanz("FLizenz"), ADbasic6.FLizenz)
        Dim Optionen As ADbasic6.FCompilerOptions = CType(Standardinstanz("FCompilerOptions"), ADbasic6.FCompilerOptions)
        Dim Projekt As ADbasic6.FProject = CType(Standardinstanz("FProject"), ADbasic6.FProject)
        ' Processor and system are saved so that the Finally block can put them back for the other
        ' tests.
        Dim Prozessor As Integer = Optionen.intProcessor, System As Integer = Optionen.intADwinSystem
        Dim Vorlage As String = ""
        Try
            ' The model goes into the open project (a new one when none is open).
            If Projekt.AktuellesProjekt = "" Then B.Klicken(Haupt, "NewProjectToolStripMenuItem")
            ' The second flag is switched on here, and the Finally block calls this again with all
            ' three flags False.
            Lizenz.Simu_Lizens_enablen(False, True, False)
            Optionen.intProcessor = 12
            Optionen.intADwinSystem = ADbasic6.FCompilerOptions.eADwinSystem.GoldIII
            ' Called after the licence and options change so that the ADsim menu's availability is
            ' worked out again; the next line checks the result.
            Haupt.Simulink_Bedienelemente_einstellen()
            Assert.True(CType(B.Feld(Haupt, "TSMADsim"), ToolStripItem).Available)

            ' Begin/Add ADsim Project: the model file is chosen in the file dialog.
            Assert.True(B.MitDialog(Programm, "Select a MathWorks Simulink file",
                                    Sub(F)
                                        ' The combo box with DropDown style is taken as the file
                                        ' name box, and the full path is typed into it. The Open
                                        ' button is found by its text with the mnemonic & removed.
                                        B.Alle(Of ComboBox)(F).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = IO.Path.Combine(Modell, "m.rtw")
                                        B.Alle(Of Button)(F).First(Function(k) k.Text.Replace("&", "") = "Open").PerformClick()
                                    End Sub,
                                    Sub() B.Klicken(Haupt, "BeginnAddADsimProjectToolStripMenuItem")))
            ' Single fails unless the project's other entries hold exactly one m.rtw.
            Dim Eintrag As ADbasic6.FProject.ClassProjektEintrag = ADbasic6.FProject.ClassProjektEintrag.OtherEintraege.Single(Function(p) p.Dateiname = "m.rtw")

            ' Import ADsim Library as Template: the new window gets the process around the model.
            Eintrag.LVI.Selected = True
            Application.DoEvents()
            Assert.True(Haupt.ActionADsimImportLibrary.Enabled)
            ' The template window is active while Save As is up, so its text is read there. The
            ' dialog is then cancelled, and nothing is saved.
            B.MitDialog(Programm, "Save As",
                        Sub(F)
                            Vorlage = B.Editor(CType(Haupt.ActiveMdiChild, ADbasic6.FEditorFenster)).Text
                            F.DialogResult = DialogResult.Cancel
                        End Sub,
                        Sub() B.Klicken(Haupt, "ImportADsimLibraraAsTemplateToolStripMenuItem"))
            Eintrag.LVI.Selected = True
            ' Removes the model again, so the check after the Finally block finds no m.rtw entry
            ' left.
            B.Klicken(Projekt, "RemoveFromProjectToolStripMenuItem")
        Finally
            ' Clearing the changed flag keeps later project actions from asking to save this
            ' project.
            Projekt.ProjektWurdeGeaendert = False
            Lizenz.Simu_Lizens_enablen(False, False, False)
            Optionen.intProcessor = Prozessor
            Optionen.intADwinSystem = System
            Haupt.Simulink_Bedienelemente_einstellen()
        End Try
        ' The processor delay is built from the model's FixedStep of 0.002, and the include
        ' follows the GoldIII system chosen above.
        Assert.Contains("Processdelay = 0.002 / 1E-9", Vorlage)
        Assert.Contains("m_initialize()", Vorlage)
        Assert.Contains("ret_val_m = m_step(u)", Vorlage)
        Assert.Contains("#Include ADwinGoldIII.inc", Vorlage)
        Assert.DoesNotContain(ADbasic6.FProject.ClassProjektEintrag.OtherEintraege, Function(p) p.Dateiname = "m.rtw")
        Assert.False(CType(B.Feld(Haupt, "TSMADsim"), ToolStripItem).Available)
    End Sub

    <Fact>
    Public Sub Einstellungen_TabweiteOhneZahl_OKLaesstOffenSchliessenVerwirft()
        Dim Offen As Boolean
        ' Boxen's count before the dialog, so that Skip below looks only at messages raised in
        ' this test.
        Dim Boxen As Integer = Programm.Boxen.Count
        Assert.True(B.MitDialog(Programm, "Settings",
                                Sub(F)
                                    CType(B.Feld(F, "cobTabSize"), ComboBox).Text = "vier"
                                    CType(B.Feld(F, "BOK"), Button).PerformClick()
                                    ' DialogResult still None after OK means the dialog refused
                                    ' the text "vier" and stayed open; Cancel then closes it.
                                    Offen = F.DialogResult = DialogResult.None
                                    CType(B.Feld(F, "BAbbruch"), Button).PerformClick()
                                End Sub,
                                Sub() B.Klicken(Haupt, "SettingsToolStripMenuItem")))
        Assert.True(Offen)
        Assert.Contains(Programm.Boxen.Skip(Boxen), Function(m) m.Contains("Please enter an integer!"))
        ' Closed by its close box the dialog drops the text too: a file opened afterwards gets the
        ' stored tab size.
        Assert.True(B.MitDialog(Programm, "Settings",
                                Sub(F)
                                    CType(B.Feld(F, "cobTabSize"), ComboBox).Text = "vier"
                                    ' Closed by its close box rather than a button, so no OK
                                    ' handling applies to the typed text.
                                    F.Close()
                                End Sub,
                                Sub() B.Klicken(Haupt, "SettingsToolStripMenuItem")))
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen(Haupt, B.Quelltext)
        ' 2 is the stored tab size, showing the typed text was dropped.
        Assert.Equal(2, B.Editor(Fenster).Lines.TabStops(0))
        B.Schliessen(Fenster)
    End Sub
End Class
