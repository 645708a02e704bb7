Imports System.IO
Imports System.Reflection

''' <summary>
''' The Project jobs through the main form as FHauptform joins them: a new project with files
''' added, saved (.abp and its settings file .abpx), closed and opened again from the recent
''' projects; the search through the documents of the project; the to-do list.
''' </summary>
<Collection("IDE")>
Public Class ProjectTests
    Implements IDisposable

    Private Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly Programm As Programmstart
    Private ReadOnly Haupt As ADbasic6.FHauptform

    Public Sub New(ByVal Programm As Programmstart)
        Me.Programm = Programm
        Haupt = Programm.Haupt
    End Sub

    ''' <summary>Leaves an editor window open, as the program's start does, for the tests after this one.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Editor_lassen(Haupt)
    End Sub

    Friend Shared Sub Editor_lassen(ByVal Haupt As ADbasic6.FHauptform)
        If Not Haupt.MdiChildren.Any(Function(f) f.Visible AndAlso Not f.IsDisposed) Then Haupt.FileAktionen(ADbasic6.FHauptform.eFileAction.[New])
        Application.DoEvents()
    End Sub

    ''' <summary>The program's default instance of a form (My.Forms).</summary>
    Friend Shared Function Standardinstanz(Of T)(ByVal Name As String) As T
        Return Bedienung.Standardinstanz(Of T)(Name)
    End Function

    ''' <summary>A Friend control or field of an object.</summary>
    Friend Shared Function Feld(Of T)(ByVal Objekt As Object, ByVal Name As String) As T
        Return CType(Bedienung.Wert(Objekt, Name), T)
    End Function

    Friend Shared Function Ordner() As String
        Dim O As String = Path.Combine(Path.GetTempPath(), "projekt_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(O, "src"))
        Return O
    End Function

    ''' <summary>A process source file: header, then 4 lines (a to-do in line 3, Par_1 in line 4).</summary>
    Friend Shared Sub Quelle(ByVal Datei As String, ByVal Prozess As Integer)
        File.WriteAllText(Datei, "'<ADbasic Header, Headerversion 001.001>" & vbCrLf &
                          "' Process_Number                 = " & Prozess & vbCrLf &
                          "' Initial_Processdelay           = 3000" & vbCrLf &
                          "' Eventsource                    = Timer" & vbCrLf &
                          "' Priority                       = High" & vbCrLf &
                          "'<Header End>" & vbCrLf &
                          "Dim i As Long" & vbCrLf & "Event:" & vbCrLf & "  i = i + 1 ' TODO: zaehlen" & vbCrLf & "  Par_1 = i" & vbCrLf)
    End Sub

    Friend Shared Function Fenster(ByVal Haupt As ADbasic6.FHauptform, ByVal Datei As String) As ADbasic6.FEditorFenster
        Return Haupt.MdiChildren.OfType(Of ADbasic6.FEditorFenster).FirstOrDefault(Function(f) f.Visible AndAlso Not f.IsDisposed AndAlso f.DateiInfo.DateiNameMitPfad() = Datei)
    End Function

    ''' <summary>A saved project with src/mess.bas (open) and lib/teil.inc: its .abp file.</summary>
    Private Function Projekt_anlegen(ByVal FProject As ADbasic6.FProject, ByVal O As String) As String
        Dim Bas As String = Path.Combine(O, "src", "mess.bas")
        Quelle(Bas, 3)
        Directory.CreateDirectory(Path.Combine(O, "lib"))
        Dim Inc As String = Path.Combine(O, "lib", "teil.inc")
        File.WriteAllText(Inc, "Sub Zaehle(x)" & vbCrLf & "  Par_1 = x" & vbCrLf & "EndSub" & vbCrLf)
        Dim Abp As String = Path.Combine(O, "versuch.abp")

        Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.[New])
        Assert.Equal(" ", FProject.AktuellesProjekt)
        Standardinstanz(Of ADbasic6.FDatei)("FDatei").Datei_Typabhaengig_Oeffnen(Bas)
        Application.DoEvents()
        Haupt.FileAktionen(ADbasic6.FHauptform.eFileAction.AddToProject)
        FProject.Addentry(Inc)
        FProject.ProjektEinstellungen.Description = "Versuchsprojekt"
        FProject.ProjektEinstellungen.StoreDeviceNo = True
        ' What Save Project As does with the name chosen in its dialog.
        Assert.True(FProject.SpeichereProjekt(Haupt, Abp))
        Haupt.AddRecentProjectsEntry(Abp)
        Return Abp
    End Function

    <Fact>
    Public Sub NeuesProjekt_Hinzufuegen_Speichern_Schliessen_Oeffnen()
        Dim FProject As ADbasic6.FProject = Standardinstanz(Of ADbasic6.FProject)("FProject")
        Dim O As String = Ordner()
        Dim Bas As String = Path.Combine(O, "src", "mess.bas")
        Programm.Boxen.Clear()
        Dim Optionen As ADbasic6.FCompilerOptions = Standardinstanz(Of ADbasic6.FCompilerOptions)("FCompilerOptions")
        Dim Geraet As Short = Optionen.shtDeviceNo
        Dim Abp As String
        Try
            ' The project keeps the device number (Project Settings: Device No.).
            Optionen.shtDeviceNo = 336 ' the second device of the stand-in (libadwin.conf)
            Abp = Projekt_anlegen(FProject, O)
            Optionen.shtDeviceNo = 1
        Finally
            Optionen.shtDeviceNo = Geraet
        End Try
        ' Each file added to the untitled project asks at once to save it; Cancel keeps it as it is.
        Assert.Equal({"ADbasic: Save changed project?", "ADbasic: Save changed project?"}, Programm.Boxen.ToArray())
        ' The project file names its files relative to itself with "\" and keeps the open one open.
        Dim Zeilen As String() = File.ReadAllLines(Abp)
        Assert.Equal("ADbasic Project File 1002000", Zeilen(0))
        Assert.Equal("2", Zeilen(1))
        Assert.StartsWith("""" & ".\src\mess.bas"" 0 ", Zeilen(3))
        Assert.Equal("""" & ".\lib\teil.inc"" 1", Zeilen(4))
        Assert.Contains("<Description>Versuchsprojekt</Description>", File.ReadAllText(Abp & "x"))

        Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.Close)
        Application.DoEvents()
        Assert.Equal("", FProject.AktuellesProjekt)
        Assert.Null(Fenster(Haupt, Bas))

        ' Opened again from File > Recent Projects.
        Dim Zuletzt As ToolStripMenuItem = Feld(Of ToolStripMenuItem)(Haupt, "RecentProjectsToolStripMenuItem")
        Assert.Equal(Abp, CStr(Zuletzt.DropDownItems(0).Tag))
        Zuletzt.DropDownItems(0).PerformClick()
        Application.DoEvents()
        Assert.Equal(Abp, FProject.AktuellesProjekt)
        Assert.True(FProject.IstDieDateiImProjekt(Bas))
        Assert.True(FProject.IstDieDateiImProjekt(Path.Combine(O, "lib", "teil.inc")))
        Assert.Equal("Versuchsprojekt", FProject.ProjektEinstellungen.Description)
        Assert.Equal(336, CInt(Optionen.shtDeviceNo))
        Optionen.shtDeviceNo = Geraet
        Dim F As ADbasic6.FEditorFenster = Fenster(Haupt, Bas)
        Assert.NotNull(F)
        Assert.Equal(2, Programm.Boxen.Count)

        ' Save All Files of Project: the edited file, then the project file.
        FileTests.Editor(F).Strings.Add("Par_9 = 9")
        File.WriteAllText(Abp, "")
        Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.SaveAllFilesOfProject)
        Assert.False(F.DateiInfo.Geaendert)
        Assert.Contains("Par_9 = 9", File.ReadAllText(Bas))
        Assert.Equal(Zeilen(0), File.ReadAllLines(Abp)(0))

        ' Closed, then opened again from the project list (its entry chosen, Open).
        F.Close()
        Application.DoEvents()
        Assert.Null(Fenster(Haupt, Bas))
        ADbasic6.FProject.ClassProjektEintrag.ProjektEintraege.Single(Function(p) p.Dateiname = "mess.bas").LVI.Selected = True
        Feld(Of ToolStripMenuItem)(FProject, "OpenToolStripMenuItem").PerformClick()
        Application.DoEvents()
        Assert.NotNull(Fenster(Haupt, Bas))

        Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.Close)
        Application.DoEvents()
    End Sub

    <Fact>
    Public Sub DokumenteDesProjektsDurchsuchen_UndHinspringen()
        Dim FProject As ADbasic6.FProject = Standardinstanz(Of ADbasic6.FProject)("FProject")
        Dim O As String = Ordner()
        Projekt_anlegen(FProject, O)
        ' The output panel drawn higher (its splitter), so the list of hits has room.
        Dim Ausgaben As ADbasic6.UCAusgaben = Feld(Of ADbasic6.UCAusgaben)(Haupt, "UcAusgaben")
        Dim Hoehe As Integer = Ausgaben.Height
        Ausgaben.Height = 250
        Dim Suche As ADbasic6.UCFindDocumentsOfProject = Feld(Of ADbasic6.UCFindDocumentsOfProject)(Ausgaben, "FindDocumentsOfProject")
        Try
            ' The open file is searched in its window, the closed include from the disk.
            Suche.SearchAllDocumentsOfProject(Nothing, "par_1", QWhale.Editor.TextSource.SearchOptions.None)
            Application.DoEvents()
            Dim Treffer As ListView = Feld(Of ListView)(Suche, "LV")
            Assert.Equal({"4 mess.bas", "2 teil.inc"}, Treffer.Items.Cast(Of ListViewItem).Select(Function(l) l.Text & " " & l.SubItems(1).Text).ToArray())
            Assert.Equal("Find (2)", Suche.TSB.Text)

            ' Next, Next: the second hit, in the include, which opens in an editor on that line.
            Feld(Of ToolStripButton)(Suche, "TSBNext").PerformClick()
            Feld(Of ToolStripButton)(Suche, "TSBNext").PerformClick()
            Application.DoEvents()
            Dim Inc As ADbasic6.FEditorFenster = Fenster(Haupt, Path.Combine(O, "lib", "teil.inc"))
            Assert.NotNull(Inc)
            Assert.Same(Inc, Haupt.ActiveMdiChild)
            Assert.Equal(1, CInt(FileTests.Editor(Inc).Position.Y))
        Finally
            Ausgaben.Height = Hoehe
            Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.Close)
            Application.DoEvents()
        End Try
    End Sub

    <Fact>
    Public Sub DokumenteDesProjektsDurchsuchen_GanzesWortOhneText_Endet()
        Projekt_anlegen(Standardinstanz(Of ADbasic6.FProject)("FProject"), Ordner())
        Dim Dialog As ADbasic6.ADbasicSearchDialog = Feld(Of ADbasic6.ADbasicSearchDialog)(Haupt, "ADbasicSearch")
        Try
            ' Edit > Find, Project, Match whole word, Find what left empty, Find Next.
            Feld(Of ToolStripItem)(Haupt, "FindToolStripMenuItem").PerformClick()
            Feld(Of RadioButton)(Dialog, "rbSearchProject").Checked = True
            Feld(Of CheckBox)(Dialog, "chbMatchWholeWord").Checked = True
            Feld(Of ComboBox)(Dialog, "cbFindWhat").Text = ""
            Feld(Of Button)(Dialog, "btFindNext").PerformClick()
            Assert.Equal(0, Feld(Of ListView)(Feld(Of Object)(Feld(Of Object)(Haupt, "UcAusgaben"), "FindDocumentsOfProject"), "LV").Items.Count)
        Finally
            Feld(Of CheckBox)(Dialog, "chbMatchWholeWord").Checked = False
            Feld(Of RadioButton)(Dialog, "rbSearchCurrent").Checked = True
            Dialog.Close()
            Haupt.ProjectAktionen(ADbasic6.FHauptform.eProjectAction.Close)
            Application.DoEvents()
        End Try
    End Sub

    <Fact>
    Public Sub ZurZeileSpringen_OhneOffenesFenster_OeffnetDieDatei()
        Dim Datei As String = Path.Combine(Ordner(), "sprung.bas")
        Quelle(Datei, 5)
        For Each Offen As ADbasic6.FEditorFenster In Haupt.MdiChildren.OfType(Of ADbasic6.FEditorFenster).Where(Function(f) f.Visible).ToArray()
            Offen.DateiInfo.Geaendert = False
            Offen.Close()
        Next
        Application.DoEvents()
        ' What a double click in the parameter scan or the declarations list does.
        Haupt.JumpToLine(Datei, 4)
        Application.DoEvents()
        Dim Neu As ADbasic6.FEditorFenster = Fenster(Haupt, Datei)
        Try
            Assert.Same(Neu, Haupt.ActiveMdiChild)
            Assert.Equal(3, CInt(FileTests.Editor(Neu).Position.Y))
        Finally
            If Neu IsNot Nothing Then Neu.Close()
            Application.DoEvents()
        End Try
    End Sub

    <Fact>
    Public Sub ToDoListe_ZeigtDieTodosUndSpringt()
        Dim Datei As String = Path.Combine(Ordner(), "todo.bas")
        Quelle(Datei, 4)
        Standardinstanz(Of ADbasic6.FDatei)("FDatei").Datei_Typabhaengig_Oeffnen(Datei)
        Application.DoEvents()
        Dim F As ADbasic6.FEditorFenster = Fenster(Haupt, Datei)
        Try
            Dim ToDo As ADbasic6.UCToDo = Feld(Of ADbasic6.UCToDo)(Feld(Of ADbasic6.UCAusgaben)(Haupt, "UcAusgaben"), "ToDoFenster")
            Dim Liste As ListView = Feld(Of ListView)(ToDo, "LV")
            Assert.Equal({"3"}, Liste.Items.Cast(Of ListViewItem).Select(Function(l) l.Text).ToArray())
            Assert.Contains("zaehlen", Liste.Items(0).SubItems(1).Text)
            Assert.Equal("ToDo (1)", ToDo.TSB.Text)
            ' Shown with its tab button, the entry chosen (double click or Enter) jumps to the line.
            ToDo.TSB.PerformClick()
            Application.DoEvents()
            Liste.Items(0).Selected = True
            Assert.Same(F, Haupt.ActiveMdiChild)
            GetType(ADbasic6.UCToDo).GetMethod("JumpToSelected", Alle).Invoke(ToDo, Nothing)
            Assert.Equal(2, CInt(FileTests.Editor(F).Position.Y))
        Finally
            F.DateiInfo.Geaendert = False
            F.Close()
            Application.DoEvents()
        End Try
    End Sub
End Class
