' Keeps the project's file list for the editor: project source files and "other" files live in two
' shared lists inside ClassProjektEintrag, and each entry owns the ListViewItem that shows it in
' this form's ListView. Saving writes a plain-text project file (header, entry count, main window
' line, one line per entry), then an XML settings file at the same name with "x" appended; loading
' reads them in the same order. ClassProjektEintrag.LV must be assigned before any entry is built
' or any shared member runs, which the constructor does right after InitializeComponent. Adding,
' removing or editing settings sets ProjektWurdeGeaendert, which puts a " *" on the title and
' makes PruefeGeandert prompt before the project is replaced or closed.
Imports System.IO
Imports ADbasic5.ModulGlobal
Imports System.Xml.Serialization
Imports QWhale.Common
Imports QWhale
Imports ADbasic5.AlreVia

Namespace ADbasic5
Public Class FProject
    Inherits FrmMuster

    ''' <summary>
    ''' Written into the header line by SpeichereProjekt, after the fixed header text.
    ''' </summary>
    Private Const intDateiversion As Integer = 1002000

#Region "Context"

    ''' <summary>
    ''' The form carries out none of these actions itself; it raises ProjectContextClick and the
    ''' subscriber does the work.
    ''' </summary>
    Public Enum ContextAction
        AddOpenFilesToProject
        SaveAllFilesOfProject
        Open
        SaveProject
    End Enum

    Public Event ProjectContextClick(ByVal Action As ContextAction)

#End Region


#Region "Projekteinstellungen"

    ''' <summary>
    ''' Declared WithEvents, so each new instance assigned in NewProject or XMLEinstellungenLaden is
    ''' wired to the handler below and any settings change marks the project as changed.
    ''' </summary>
    Public WithEvents ProjektEinstellungen As Projectsettings
    Public Sub ProjekteinstellungenWurdenGeaendert(ByVal sender As Object) Handles ProjektEinstellungen.EinstellungenGeaendert
        ProjektWurdeGeaendert = True
    End Sub

    ''' <summary>
    ''' A missing file just gives fresh default settings. Otherwise the settings are deserialized,
    ''' and each stored other file is resolved and added before Nach_dem_Laden runs. Each AddOther
    ''' sets the changed flag, so LadeProjekt clears the flag after calling this.
    ''' </summary>
    Public Sub XMLEinstellungenLaden(ByVal Dateiname As String)
        If FileExists(Dateiname) = False Then
            ProjektEinstellungen = New Projectsettings
            Exit Sub
        End If
        ' The serializer type is taken from the current instance, so ProjektEinstellungen must not
        ' be Nothing when this runs.
        Dim SR = New XmlSerializer(ProjektEinstellungen.GetType)
        Dim FS As FileStream = Nothing
        Try
            FS = New FileStream(Dateiname, FileMode.Open)
            ProjektEinstellungen = SR.Deserialize(FS)
        Finally
            If FS IsNot Nothing Then FS.Close()
        End Try

        ' Relative entries are resolved against the settings file's folder, e.g. settings
        ' C:\P\demo.basx and entry .\docs\a.pdf give C:\P\docs\a.pdf.
        For Each Datei As String In ProjektEinstellungen.OtherFiles
            Dim VollerPfad As String = Datei
            If Not Path.IsPathRooted(VollerPfad) Then VollerPfad = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(Path.GetFullPath(Dateiname)), VollerPfad))
            AddOther(Path.GetFileName(VollerPfad), Path.GetDirectoryName(VollerPfad))
        Next
        ProjektEinstellungen.Nach_dem_Laden(FCompilerOptions, FHauptform)
    End Sub

    ''' <summary>
    ''' Vor_dem_Speichern runs first, then OtherFiles is rebuilt from the current other entries, so
    ''' removed entries are not written again. The path is relative when the file sits under the
    ''' project folder: project C:\P\demo.bas with entry C:\P\docs\a.pdf is stored as .\docs\a.pdf.
    ''' </summary>
    Public Sub XMLEinstellungenSpeichern(ByVal Dateiname As String)
        ProjektEinstellungen.Vor_dem_Speichern(FCompilerOptions, FHauptform)
        ProjektEinstellungen.OtherFiles.Clear()
        For Each Eintrag As ClassProjektEintrag In ClassProjektEintrag.OtherEintraege
            ProjektEinstellungen.OtherFiles.Add(Eintrag.Relativer_DateiPfad(AktuellesProjekt) & "\" & Eintrag.Dateiname)
        Next


        Dim SR = New XmlSerializer(ProjektEinstellungen.GetType)
        Dim FS As StreamWriter = Nothing
        Try 'Einstellungen schreiben
            FS = New StreamWriter(Dateiname)
            SR.Serialize(FS, ProjektEinstellungen)
        Finally
            FS.Close()
        End Try
    End Sub

#End Region


#Region "Welches Projekt ist geöffnet?"

    ''' <summary>
    ''' Holds the project file path. A single space marks a new unsaved project and an empty string
    ''' marks no project; Relativer_DateiPfad and IstDieDateiImProjektIndex both depend on these two
    ''' markers.
    ''' </summary>
    Public strAktuellesProjekt As String = ""
    ''' <summary>
    ''' Setting the path refreshes the path column of every project entry, because relative paths
    ''' depend on the project folder. Other entries are not refreshed here.
    ''' </summary>
    Public Property AktuellesProjekt() As String
        Get
            Return strAktuellesProjekt
        End Get
        Set(ByVal value As String)
            strAktuellesProjekt = value
            ClassProjektEintrag.UpdateProjektPfad(strAktuellesProjekt)
        End Set
    End Property

#End Region

#Region "Editorfenster registrieren"
    ''' <summary>
    ''' An editor window is matched to an entry by its full file path; a window whose file is not a
    ''' project entry is ignored. These wrappers pass the call on to the shared class.
    ''' </summary>
    Public Sub Fenster_eintragen(ByVal Editorfenster As FEditorFenster)
        ClassProjektEintrag.Editorfenster_Eintragen(Editorfenster)
    End Sub

    Public Sub Fenster_austragen(ByVal Editorfenster As FEditorFenster)
        ClassProjektEintrag.Editorfenster_Austragen(Editorfenster)
    End Sub

    Public Sub Select_Eintrag(ByVal Editorfenster As FEditorFenster)
        ClassProjektEintrag.Select_Eintrag(Editorfenster)
    End Sub

    Public Function SelectedDateiname() As String
        Return ClassProjektEintrag.SelectedDateiname
    End Function
#End Region


#Region "Projektdaten"

    ''' <summary>
    ''' All list state is shared: the two entry lists and the ListView. Each instance ties one file
    ''' (Dateiname in folder Pfad) to its ListViewItem and, for project entries, to an open editor
    ''' window. isOther decides which list the entry joins and which group it is shown in.
    ''' </summary>
    Public Class ClassProjektEintrag
        Public Shared ProjektEintraege As New List(Of ClassProjektEintrag)
        Public Shared OtherEintraege As New List(Of ClassProjektEintrag)
        Public EditorFenster As FEditorFenster
        Public Dateiname, Pfad As String
        Public LVI As ListViewItem
        ''' <summary>
        ''' Used by every shared member and by the constructor, so it has to be set before the first
        ''' entry is created.
        ''' </summary>
        Public Shared LV As Windows.Forms.ListView
        Public isOther As Boolean = False

        ''' <summary>
        ''' Removes only the first selected item it finds, checking project entries before other
        ''' entries. It returns right after the removal so the list being looped over is not
        ''' enumerated again after it changed. DeleteSelectedEntry calls it once per selected item
        ''' to remove them all.
        ''' </summary>
        Public Shared Sub ClearSelected()
            For Each E As ClassProjektEintrag In ProjektEintraege
                For Each S As ListViewItem In LV.SelectedItems
                    If S Is E.LVI Then
                        LV.Items.Remove(E.LVI)
                        ProjektEintraege.Remove(E)
                        Exit Sub
                    End If
                Next
            Next
            For Each E As ClassProjektEintrag In OtherEintraege
                For Each S As ListViewItem In LV.SelectedItems
                    If S Is E.LVI Then
                        LV.Items.Remove(E.LVI)
                        OtherEintraege.Remove(E)
                        Exit Sub
                    End If
                Next
            Next
        End Sub

        Public Shared Sub Tauschen(ByVal E1 As ListViewItem, ByVal E2 As ListViewItem)

        End Sub

        ''' <summary>
        ''' The comparison is case-insensitive on normalized full paths. Only project entries are
        ''' searched, so other entries never get an editor window attached. Returns Nothing when no
        ''' entry matches.
        ''' </summary>
        Public Shared Function Suche_Eintrag(ByVal Datei As String) As ClassProjektEintrag
            Datei = Path.GetFullPath(Datei).ToUpper
            For Each Eintrag In ProjektEintraege
                If Path.GetFullPath(Path.Combine(Eintrag.Pfad, Eintrag.Dateiname)).ToUpper = Datei Then
                    Return Eintrag
                End If
            Next
            Return Nothing
        End Function

        Friend Shared Sub Editorfenster_Eintragen(ByVal Editorfenster As FEditorFenster)
            Dim Eintrag As ClassProjektEintrag = Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad)
            If Eintrag IsNot Nothing Then Eintrag.EditorFenster = Editorfenster
        End Sub

        Friend Shared Sub Editorfenster_Austragen(ByVal Editorfenster As FEditorFenster)
            Dim Eintrag As ClassProjektEintrag = Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad)
            If Eintrag IsNot Nothing Then Eintrag.EditorFenster = Nothing
        End Sub

        ''' <summary>
        ''' The selection is cleared first, so passing Nothing just leaves nothing selected.
        ''' </summary>
        Friend Shared Sub Select_Eintrag(ByVal Editorfenster As FEditorFenster)
            LV.SelectedItems.Clear()
            If Editorfenster Is Nothing Then Exit Sub
            Dim Eintrag As ClassProjektEintrag = Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad)
            If Eintrag IsNot Nothing Then Eintrag.LVI.Selected = True
        End Sub

        ''' <summary>
        ''' The image list is cleared together with the items, because the ImageIndex values set in
        ''' the constructor count from the start of that list.
        ''' </summary>
        Public Shared Sub Clear()
            ProjektEintraege.Clear()
            OtherEintraege.Clear()
            LV.Items.Clear()
            LV.SmallImageList.Images.Clear()
        End Sub

        ''' <summary>
        ''' Looks only at project entries and returns folder and file name joined by a backslash, or
        ''' an empty string when no project entry is selected.
        ''' </summary>
        Public Shared Function SelectedDateiname() As String
            For Each X In ProjektEintraege
                For Each Y As ListViewItem In LV.SelectedItems
                    If Y Is X.LVI Then Return X.Pfad & "\" & X.Dateiname
                Next
            Next
            Return ""
        End Function

        ''' <summary>
        ''' Checks project entries before other entries and returns Nothing when nothing is
        ''' selected.
        ''' </summary>
        Public Shared Function SelectedEintrag() As ClassProjektEintrag
            For Each X In ProjektEintraege
                For Each Y As ListViewItem In LV.SelectedItems
                    If Y Is X.LVI Then Return X
                Next
            Next
            For Each X In OtherEintraege
                For Each Y As ListViewItem In LV.SelectedItems
                    If Y Is X.LVI Then Return X
                Next
            Next
            Return Nothing
        End Function

        Public Shared Sub UpdateProjektPfad(ByVal Projekt As String)
            For Each PE As ClassProjektEintrag In ProjektEintraege
                PE.ListviewDaten_Aktualisieren(Projekt)
            Next
        End Sub

        ''' <summary>
        ''' Returns "." plus the rest of the path when Pfad lies in or under the project folder,
        ''' compared case-insensitively; otherwise it returns Pfad unchanged. With project
        ''' C:\P\demo.bas, Pfad C:\P gives "." and C:\P\inc gives ".\inc". A new project (" ")
        ''' always gets the absolute path.
        ''' </summary>
        Public Function Relativer_DateiPfad(ByVal Projekt As String) As String
            ''wenn dasselbe Verzeichnis oder ein Unterpfad (Projekt bestimmt)
            Dim Pfad_ As String = Pfad
            If Projekt <> " " Then
                Dim ProjektPfad As String = IO.Path.GetDirectoryName(Projekt)
                If ProjektPfad.Length <= Pfad.Length Then
                    ' The boundary test keeps C:\P from matching C:\Project2: after the matched
                    ' prefix the path must either end or continue with a backslash.
                    If Pfad.Substring(0, ProjektPfad.Length).ToUpper = ProjektPfad.ToUpper AndAlso (Pfad.Length = ProjektPfad.Length OrElse Pfad(ProjektPfad.Length) = "\"c) Then
                        Dim RelativerPfad As String = "." & Pfad.Substring(ProjektPfad.Length)
                        Pfad_ = RelativerPfad
                    End If
                End If
            End If
            Return Pfad_
        End Function

        ''' <summary>
        ''' Picks the group from the file extension, and unknown extensions fall into
        ''' "Projektfremd". isOther overrides this and puts the entry in the group for other files.
        ''' </summary>
        Public Sub ListviewDaten_Aktualisieren(ByVal Projekt As String)
            Dim str_ext As String = IO.Path.GetExtension(Dateiname).ToUpper
            Dim strGroup As String = "Projektfremd"

            Select Case str_ext
                Case ".BAS" : strGroup = "ListViewGroupBAS"
                Case ".INC" : strGroup = "ListViewGroupINC"
                Case ".ADL" : strGroup = "ListViewGroupLIB"
            End Select

            If isOther Then strGroup = "ListViewGroupOther"

            LVI.Group = LV.Groups(strGroup)

            ' SubItems(0) is the item's own text (the file name) and SubItems(1) is the path
            ' column; IstDieDateiImProjektIndex reads both back to rebuild the full path.
            LVI.SubItems(0).Text = Dateiname
            LVI.SubItems(1).Text = Relativer_DateiPfad(Projekt)
            LVI.ToolTipText = Path.Combine(Pfad, Dateiname)
        End Sub

        ''' <summary>
        ''' Building an entry is enough to list it: the constructor creates the item, adds it to LV,
        ''' fills its text and group, and puts itself in the right shared list. The callers in this
        ''' form therefore discard the reference.
        ''' </summary>
        Public Sub New(ByVal Dateiname As String, ByVal Pfad As String, ByVal Editorfenster As FEditorFenster, ByVal Projekt As String, Optional ByVal isOther As Boolean = False)
            Me.Dateiname = Dateiname
            Me.Pfad = Pfad
            Me.EditorFenster = Editorfenster
            Me.isOther = isOther

            LVI = New ListViewItem("")
            LVI.SubItems.Add("")
            ' The shell icon for the file is optional, so any failure (such as a missing file) is
            ' swallowed and the item simply shows no icon.
            Try
                Dim bm As Image
                Dim icon = System.Drawing.Icon.ExtractAssociatedIcon(Path.Combine(Pfad, Dateiname))
                If icon IsNot Nothing Then
                    bm = icon.ToBitmap
                    LV.SmallImageList.Images.Add(bm)
                    ' The bitmap was just appended, so its index is the last one in the image
                    ' list.
                    LVI.ImageIndex = LV.SmallImageList.Images.Count - 1
                End If

            Catch ex As Exception
            End Try

            LV.Items.Add(LVI)
            Me.ListviewDaten_Aktualisieren(Projekt)
            If isOther Then
                OtherEintraege.Add(Me)
            Else
                ProjektEintraege.Add(Me)
            End If
        End Sub
    End Class

#End Region

#Region "Projekt offen?"

    Public Enum eProjectOpen
        notOpen
        Open
    End Enum

    ''' <summary>
    ''' Acts only when the value really changes. It removes any " *" from the title and adds it back
    ''' when the project is changed, e.g. "demo.bas" becomes "demo.bas *". A blank title is left
    ''' untouched.
    ''' </summary>
    Public Property ProjektWurdeGeaendert() As Boolean
        Get
            Return _ProjektWurdeGeaendert
        End Get
        Set(ByVal value As Boolean)
            If value <> _ProjektWurdeGeaendert Then
                _ProjektWurdeGeaendert = value
                If Beschreibung.Trim <> "" Then
                    Beschreibung = Beschreibung.Replace(" *", "")
                    If _ProjektWurdeGeaendert Then Beschreibung &= " *"
                    TspOben.Invalidate()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Writing this field directly skips the title marker that the property keeps in step.
    ''' </summary>
    Public _ProjektWurdeGeaendert As Boolean = False

#End Region


#Region "Init"

    ''' <summary>
    ''' InitializeComponent creates the ListView, which must be handed to the shared class before
    ''' NewProject clears the entries through it.
    ''' </summary>
    Sub New()
        InitializeComponent()
        ClassProjektEintrag.LV = ListView
        NewProject()
        Init()
    End Sub

    ''' <summary>
    ''' Disposing these toolbar buttons and separators takes them off the strip for good.
    ''' </summary>
    Public Sub Init()
        TSBMakeAll.Dispose()
        TSBCompile.Dispose()
        TSBLoad.Dispose()
        TSBMake.Dispose()
        TSS1.Dispose()
        TSS2.Dispose()
    End Sub

#End Region

#Region "Projekt laden/speichern/ausblenden"


    ''' <summary>
    ''' Returns False only when the user cancels, which callers treat as stopping their operation.
    ''' On Yes, SaveProject is raised and saving is left to the subscriber; any other answer, or an
    ''' unchanged project, returns True.
    ''' </summary>
    Public Function PruefeGeandert() As Boolean
        If ProjektWurdeGeaendert Then
            Select Case FrageDialog(eFrage.Geaendertes_Projekt_Speichern_YNC, "")
                Case Windows.Forms.DialogResult.Yes
                    RaiseEvent ProjectContextClick(ContextAction.SaveProject)
                    Return True

                Case Windows.Forms.DialogResult.Cancel
                    Return False

                Case Windows.Forms.DialogResult.No
                    Return True
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' Creates an other entry with no editor window and marks the project as changed.
    ''' </summary>
    Private Sub AddOther(ByVal Dateiname As String, ByVal Pfad As String)
        Dim P As New ClassProjektEintrag(Dateiname, Pfad, Nothing, Me.AktuellesProjekt, True)
        ProjektWurdeGeaendert = True
    End Sub

    Private Sub Addentry(ByVal Dateiname As String, ByVal Pfad As String, ByVal Editorfenster As FEditorFenster)
        Dim P As New ClassProjektEintrag(Dateiname, Pfad, Editorfenster, Me.AktuellesProjekt)
        ProjektWurdeGeaendert = True
    End Sub

    ''' <summary>
    ''' The window's file is normalized to a full path, and the window is not added if that file is
    ''' already a project entry.
    ''' </summary>
    Public Sub Addentry(ByVal Editorfenster As FEditorFenster)
        If IstDieDateiImProjekt(Path.GetFullPath(Path.Combine(Editorfenster.DateiInfo.Pfad, Editorfenster.DateiInfo.Dateiname))) Then Exit Sub
        Call Addentry(Editorfenster.DateiInfo.Dateiname, Editorfenster.DateiInfo.Pfad, Editorfenster)
    End Sub

    ''' <summary>
    ''' Expects a full file path, which is split into folder and name. Files already in the project
    ''' are skipped.
    ''' </summary>
    Public Sub Addentry(ByVal strNewEntry As String)
        If IstDieDateiImProjekt(strNewEntry) Then Exit Sub
        Dim Pfad As String = Path.GetDirectoryName(strNewEntry)
        Dim Dateiname As String = Path.GetFileName(strNewEntry)
        Addentry(Dateiname, Pfad, Nothing)
        ProjektWurdeGeaendert = True

    End Sub

    ''' <summary>
    ''' SetProjectName sets the path to "Untitled Project", and it is then overwritten with the " "
    ''' marker so relative paths are not computed against a file that does not exist. The changed
    ''' flag is cleared last, after the setup steps.
    ''' </summary>
    Public Sub NewProject()

        If PruefeGeandert() = False Then Exit Sub
        ProjektEinstellungen = New Projectsettings
        ClearEntries()
        SetProjectName("Untitled Project", eProjectOpen.Open)
        AktuellesProjekt = " "
        ProjektWurdeGeaendert = False
    End Sub

    ''' <summary>
    ''' Each project window is closed. When a visible window is still attached after Close (which
    ''' Fenster_austragen would have undone), closing stops here and the project stays open. Hidden
    ''' windows are closed without this check.
    ''' </summary>
    Public Sub CloseProject()
        If PruefeGeandert() = False Then Exit Sub
        For Each pE As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
            If pE.EditorFenster IsNot Nothing Then
                If CBool(pE.EditorFenster.Visible) Then
                    pE.EditorFenster.Close()
                    If pE.EditorFenster Is Nothing Then GoTo weiter
                    Exit Sub
                Else
                    pE.EditorFenster.Close()
                End If
            End If
weiter:
        Next
        ClearEntries()
        SetProjectName("", eProjectOpen.notOpen)
        AktuellesProjekt = ""
        ProjektWurdeGeaendert = False
    End Sub

    Public Sub ClearEntries()
        ClassProjektEintrag.Clear()
    End Sub

    ''' <summary>
    ''' notOpen shows a placeholder and disables the list. Otherwise the title becomes the file-name
    ''' part of strName and strName becomes the current project.
    ''' </summary>
    Public Sub SetProjectName(ByVal strName As String, Optional ByVal Enabled As eProjectOpen = eProjectOpen.Open)
        If Enabled = eProjectOpen.notOpen Then
            Beschreibung = "No Project Opened"
        Else
            Beschreibung = New IO.FileInfo(strName).Name
            Me.AktuellesProjekt = strName
        End If

        ' The second "=" is a comparison, so both lines get True only when a project is open.
        ListView.Scrollable = Enabled = eProjectOpen.Open
        ListView.Enabled = Enabled = eProjectOpen.Open
        ToolStripOben.Refresh()
    End Sub

    ''' <summary>
    ''' A read-only target returns False and nothing is written. The project name is set to the
    ''' target before writing, so relative paths are computed against the new location. The XML
    ''' settings are written afterwards to the same name plus "x".
    ''' </summary>
    Public Function SpeichereProjekt(ByRef frmHauptform As FHauptform, ByVal strDateiname As String) As Boolean
        If FileExists(strDateiname) Then
            Dim info As New IO.FileInfo(strDateiname)
            If CBool(info.Attributes And FileAttributes.ReadOnly) Then
                Fehlermeldung(eFehlermeldung.Datei_ist_Schreibgeschuetzt, strDateiname)
                Return False
            End If
        End If

        ' Indexed by the window's FormWindowState value: Normal is 0, Minimized 1 and Maximized 2.
        Dim diverses As String() = {"44 0 1 ", "", "44 2 3 "}

        Call SetProjectName(strDateiname)
        Me.AktuellesProjekt = strDateiname

        Using sr As StreamWriter = File.CreateText(strDateiname)
            sr.WriteLine("TiCoBasic Project File {0}", intDateiversion)
            sr.WriteLine(ClassProjektEintrag.ProjektEintraege.Count)

            'Eigenschaften Hauptform

            With frmHauptform
                ' A normal main window at 10,20 to 810,620 is written as "44 0 1 -1 -1 -1 -1 10 20
                ' 810 620". SetzeFensterEigenschaften reads token 1 as the state and tokens 7 to
                ' 10 as the bounds.
                sr.WriteLine(diverses(.WindowState) & "-1 -1 -1 -1 {0} {1} {2} {3}", .Left, .Top, .Right, .Bottom)

            End With

            'Eigenschaften Editorfenster
            For Each Projekteintrag As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                ' The quotes around the path let LadeProjekt split the line on the quote
                ' character, so paths with spaces still work.
                Dim poi = """" & Projekteintrag.Relativer_DateiPfad(AktuellesProjekt) & "\" & Projekteintrag.Dateiname & """"
                Dim bIsOpen As Boolean = False
                If Projekteintrag.EditorFenster IsNot Nothing Then
                    If CBool(Projekteintrag.EditorFenster.Visible) Then
                        With Projekteintrag.EditorFenster
                            ' After the quoted path comes "0" for an open window, then the same
                            ' layout as the main window line, which shifts every token by one; the
                            ' loader allows for this by starting at index 2.
                            sr.WriteLine("{0} 0 " & diverses(.WindowState) & "-1 -1 -1 -1 {1} {2} {3} {4}", poi, .Left.ToString, .Top.ToString, .Right.ToString, .Bottom.ToString)
                            bIsOpen = True
                        End With
                    End If

                End If

                ' Entries without a visible window are written with the flag 1, so they are listed
                ' but not opened on load.
                If bIsOpen = False Then sr.WriteLine(poi & " 1")

            Next
            sr.Close()
        End Using
        Me.ProjektWurdeGeaendert = False
        XMLEinstellungenSpeichern(strDateiname & "x")
        Return True

    End Function

    ''' <summary>
    ''' During the load the list is frozen and ClassAction.AusfuehrungVerweigern is set. The Finally
    ''' block undoes both even on the early Exit Sub paths or an error, and any exception is
    ''' reported as a single generic load error.
    ''' </summary>
    Public Sub LadeProjekt(ByRef frmHauptform As FHauptform, ByVal strDateiname As String)
        Try
            ListView.BeginUpdate()
            ListView.Enabled = False
            ClassAction.AusfuehrungVerweigern = True

            If PruefeGeandert() = False Then Exit Sub

            Dim intAnzahlEinträge As Integer = 0
            Dim strTmp_() As String
            Dim strGef_Datei As String

            Using sr As StreamReader = File.OpenText(strDateiname)
                Dim info As New IO.FileInfo(strDateiname)
                Dim strWorkingDir As String = info.DirectoryName
                Dim strZeile As String = sr.ReadLine

                If strZeile Is Nothing Then Exit Sub

                ' The header is matched case-insensitively. Entries are cleared and the name is
                ' set only after the header has been accepted.
                If strZeile.ToUpper.StartsWith("TiCoBasic Project File ".ToUpper) Then

                    ClearEntries()
                    Call SetProjectName(strDateiname)


                    Dim intVersion As Integer = strZeile.Substring(strZeile.LastIndexOf(" ") + 1)
                    strZeile = sr.ReadLine
                    ' If the count line cannot be parsed it stays 0 and no entry lines are read.
                    Integer.TryParse(strZeile, intAnzahlEinträge)

                    strZeile = sr.ReadLine
                    SetzeFensterEigenschaften(frmHauptform, strZeile, 1)

                    For i = 1 To intAnzahlEinträge
                        strZeile = sr.ReadLine

                        ' For "\".\inc\a.inc\" 0 44 ..." the split gives the path at index 1 and
                        ' the flag with the window data at index 2.
                        strTmp_ = strZeile.Split(""""c)
                        If strTmp_.Length > 1 Then
                            ' A colon is taken as a drive letter, so the path is used as is;
                            ' anything else is resolved against the project file's folder.
                            If strTmp_(1).IndexOf(":") >= 0 Then
                                strGef_Datei = strTmp_(1)
                            Else
                                strGef_Datei = Path.GetFullPath(strWorkingDir & "\" & strTmp_(1))
                            End If

                            Addentry(strGef_Datei)
                            Dim Editorfenster As FEditorFenster = Nothing
                            ' Only entries saved with flag 0 get a window, and only when the file
                            ' still exists; missing files are reported but stay in the list.
                            If Trim(strTmp_(2)).StartsWith("0") Then
                                If FileExists(strGef_Datei) Then
                                    Editorfenster = frmHauptform.neues_Editorfenster(strGef_Datei, False, False)
                                    frmHauptform.LetzterPfad = Path.GetDirectoryName(strDateiname)
                                Else
                                    Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, strGef_Datei)
                                End If
                            End If
                            If Editorfenster IsNot Nothing Then
                                SetzeFensterEigenschaften(Editorfenster, strTmp_(2), 2)
                                Editorfenster.Show()
                            End If
                        End If

                    Next
                    frmHauptform.AddRecentProjectsEntry(strDateiname)
                Else
                    Fehlermeldung(eFehlermeldung.Ungueltige_Projektdatei, strDateiname)
                    Exit Sub
                End If

                sr.Close()
            End Using

            ' Settings and other files are loaded after the entries, and the changed flag is
            ' cleared last because each Addentry and AddOther set it.
            XMLEinstellungenLaden(strDateiname & "x")
            Me.ProjektWurdeGeaendert = False

        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Beim_Laden_des_Projektes, "")
        Finally
            ClassAction.AusfuehrungVerweigern = False
            ListView.EndUpdate()
            ListView.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' If the line has 10 tokens or fewer, the defaults are kept: state 2 (maximized) and bounds
    ''' 10,10 to 300,200. Bounds are applied only for a normal window, and the state is set
    ''' afterwards.
    ''' </summary>
    Private Sub SetzeFensterEigenschaften(ByRef frmWindow As Form, ByVal strZeile As String, ByVal intStartZeile As Integer)
        Dim Top As Integer = 10
        Dim Left As Integer = 10
        Dim Right As Integer = 300
        Dim Bottom As Integer = 200

        Dim intWindowsState As Integer = 2
        Dim wstate_ As System.Windows.Forms.FormWindowState
        Dim strTmp_ As String() = Trim(strZeile).Split

        If strTmp_.Length > 10 Then
            Integer.TryParse(strTmp_(intStartZeile), intWindowsState)
            Integer.TryParse(strTmp_(intStartZeile + 6), Left)
            Integer.TryParse(strTmp_(intStartZeile + 7), Top)
            Integer.TryParse(strTmp_(intStartZeile + 8), Right)
            Integer.TryParse(strTmp_(intStartZeile + 9), Bottom)
        End If

        '###### Ist die Fensterposition über den sichtbaren Bereich verschoben, die linke obere ecke immer zurückschieben ###############
        Dim SBNeg As System.Drawing.Rectangle = Screen.GetBounds(New System.Drawing.Point(Left, Top))

        ' A window left of the screen's right edge is left as it is. Otherwise it is moved back to
        ' the screen's left edge with its width kept: with screen X 0 and width 1920, Left 2500
        ' and Right 3300 become 0 and 800.
        If Left > SBNeg.X + SBNeg.Width Then
            Right = SBNeg.X + Right - Left
            Left = SBNeg.X
        End If
        '#############################################################################

        wstate_ = CType(intWindowsState, FormWindowState)
        If wstate_ = FormWindowState.Normal Then
            frmWindow.DesktopBounds = New System.Drawing.Rectangle(Left, Top, Right - Left, Bottom - Top)
        End If
        frmWindow.WindowState = wstate_

    End Sub

#End Region

#Region "Löschen von Einträgen"
    Private Sub ListView1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView.KeyDown
        ' Key value 46 is the Delete key.
        If e.KeyValue = 46 Then
            DeleteSelectedEntry()
        End If
    End Sub

    ''' <summary>
    ''' Each ClearSelected call removes one selected entry, so it is called once per selected item.
    ''' </summary>
    Private Sub DeleteSelectedEntry()
        If ListView.SelectedItems.Count > 0 Then
            ProjektWurdeGeaendert = True
        End If
        For Each itm As ListViewItem In ListView.SelectedItems
            ClassProjektEintrag.ClearSelected()
        Next
    End Sub

    Private Sub RemoveFromProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveFromProjectToolStripMenuItem.Click
        DeleteSelectedEntry()
    End Sub

#End Region


    Private Sub AddOpenFilesToProjectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AddOpenFilesToProjectToolStripMenuItem.Click
        RaiseEvent ProjectContextClick(ContextAction.AddOpenFilesToProject)
    End Sub

    Private Sub SaveAllFilesOfProjectToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveAllFilesOfProjectToolStripMenuItem.Click
        RaiseEvent ProjectContextClick(ContextAction.SaveAllFilesOfProject)
    End Sub


    ''' <summary>
    ''' Other files are opened with the program the shell associates with them; a missing file or a
    ''' failed start is ignored. Project files raise Open for the subscriber.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click
        Dim PE As ClassProjektEintrag = ClassProjektEintrag.SelectedEintrag
        If PE.isOther Then
            Dim DWP As String = PE.Pfad & "\" & PE.Dateiname
            If FileExists(DWP) Then
                Try
                    Dim P As New Process
                    P.StartInfo.FileName = DWP
                    P.Start()
                Catch ex As Exception

                End Try
            End If
        Else
            RaiseEvent ProjectContextClick(ContextAction.Open)
        End If
    End Sub

    Private Sub ListView1_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListView.MouseDoubleClick
        OpenToolStripMenuItem_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Both sides are compared as uppercase full paths. If the argument cannot be normalized, the
    ''' raw string is compared, and entries whose path cannot be normalized are skipped.
    ''' </summary>
    Public Function IstDieDateiImProjekt(ByVal Datei As String) As Boolean
        Try
            Datei = System.IO.Path.GetFullPath(Datei).ToUpper
        Catch ex As Exception

        End Try
        For Each PE As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
            Try
                If System.IO.Path.GetFullPath(Path.Combine(PE.Pfad, PE.Dateiname)).ToUpper = Datei Then Return True
            Catch ex As Exception

            End Try
        Next
        Return False
    End Function

    ''' <summary>
    ''' Works from the text shown in the list rather than from entry objects, so other entries count
    ''' too. It returns the item's index or -1. With project C:\P\demo.bas, the row ".\inc" and
    ''' "a.inc" gives C:\P\INC\A.INC.
    ''' </summary>
    Public Function IstDieDateiImProjektIndex(ByVal Datei As String) As Integer
        Try
            Datei = System.IO.Path.GetFullPath(Datei).ToUpper
        Catch ex As Exception

        End Try

        For Each X As ListViewItem In ListView.Items
            Dim Anzeigepfad As String = X.SubItems(1).Text
            ' Trim removes both the empty and the single-space markers, so relative rows are
            ' resolved only when there is a real project path.
            If Not System.IO.Path.IsPathRooted(Anzeigepfad) AndAlso AktuellesProjekt.Trim <> "" Then Anzeigepfad = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(AktuellesProjekt), Anzeigepfad)
            Dim PDF As String = System.IO.Path.Combine(Anzeigepfad, X.Text)

            Try
                PDF = System.IO.Path.GetFullPath(PDF).ToUpper
            Catch ex As Exception
            End Try

            If Datei = PDF Then Return X.Index
        Next
        Return -1
    End Function


    Private Sub ListView1_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles ListView.ColumnWidthChanged
        ' Columns cannot be shrunk below 60 pixels, so they stay visible.
        If ListView.Columns(e.ColumnIndex).Width < 60 Then ListView.Columns(e.ColumnIndex).Width = 60
    End Sub

    Private Sub ContextMenuProject_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuProject.Opening
        OpenToolStripMenuItem.Enabled = ListView.SelectedItems.Count > 0
        RemoveFromProjectToolStripMenuItem.Enabled = ListView.SelectedItems.Count > 0
        OpenPathInExplorerToolStripMenuItem.Enabled = ListView.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' When focus leaves the list, the selection goes back to the entry of the main form's active
    ''' editor window.
    ''' </summary>
    Private Sub ListView_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView.Leave
        Select_Eintrag(FHauptform.ActiveMdiEditorFenster)
    End Sub

    Private Sub PanMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(SiteClass.Projekt)
    End Sub

    ''' <summary>
    ''' Each .INC project entry is passed on with its path relative to the project folder when
    ''' possible, in the same form that is written to the project file.
    ''' </summary>
    Public Sub getProjektIncludes(ByVal Struktur As ClassStruktur)
        For Each Projekteintrag As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
            If IO.Path.GetExtension(Projekteintrag.Dateiname).ToUpper = ".INC" Then
                Dim Pfad As String = Projekteintrag.Relativer_DateiPfad(strAktuellesProjekt)
                Struktur.Include_eintragen(Pfad & "\" & Projekteintrag.Dateiname)
            End If
        Next
    End Sub

#Region "Sortieren"

    ''' <summary>
    ''' Column 0 sorts by file name, and column 1 by folder and then file name. Any other column, or
    ''' a Nothing argument, counts as equal.
    ''' </summary>
    Public Class ProjektComparer
        Implements IComparer(Of ClassProjektEintrag)
        Private col As Integer

        Public Sub New()
            col = 0
        End Sub

        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        Public Function Compare(ByVal x As ClassProjektEintrag, ByVal y As ClassProjektEintrag) As Integer Implements IComparer(Of ClassProjektEintrag).Compare
            If x Is Nothing Or y Is Nothing Then
                Return 0
            Else
                Dim compareVal As Integer
                Select Case col
                    Case 0
                        compareVal = String.Compare(x.Dateiname, y.Dateiname)
                    Case 1
                        compareVal = String.Compare(x.Pfad, y.Pfad)
                        If compareVal = 0 Then compareVal = String.Compare(x.Dateiname, y.Dateiname)
                    Case Else
                        compareVal = 0
                End Select
                Return compareVal
            End If
        End Function
    End Class

    ''' <summary>
    ''' Only project entries are sorted. Their items are taken out and added back in sorted order
    ''' while other entries stay in place, and each re-added item gets its text and group set again.
    ''' </summary>
    Private Sub ListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView.ColumnClick
        ClassProjektEintrag.ProjektEintraege.Sort(New ProjektComparer(e.Column))
        Dim Zähler As Integer = 0
        ListView.BeginUpdate()
        Try
            For Each PE As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                PE.LVI.Remove()
            Next
            For Each PE As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                ClassProjektEintrag.LV.Items.Add(PE.LVI)
                PE.ListviewDaten_Aktualisieren(AktuellesProjekt)
            Next
        Finally
            ListView.EndUpdate()
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' The folder is quoted so paths with spaces reach Explorer as one argument; any failure is
    ''' ignored.
    ''' </summary>
    Private Sub OpenPathInExplorerToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenPathInExplorerToolStripMenuItem.Click
        Try
            If ListView.SelectedItems.Count > 0 Then
                Dim PE As ClassProjektEintrag = ClassProjektEintrag.SelectedEintrag
                If IO.Directory.Exists(PE.Pfad) Then
                    Process.Start("Explorer.Exe", """" & PE.Pfad & """")
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub AddOtherFileToProjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddOtherFileToProjectToolStripMenuItem.Click
        Dim ofd = New OpenFileDialog With {.Title = "Select a Other file to add", .Filter = "All files (*.*)|*.*"}
        If ofd.ShowDialog = DialogResult.OK Then AddOther(IO.Path.GetFileName(ofd.FileName), IO.Path.GetDirectoryName(ofd.FileName))
    End Sub

    ''' <summary>
    ''' Only file drops that allow copying are accepted; otherwise the effect stays None and the
    ''' drop is refused.
    ''' </summary>
    Private Sub ListView_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso _
            CInt(e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then

            ' Dateien erlauben
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    ''' <summary>
    ''' Each dropped path that is an existing file (folders fail File.Exists) is added as an other
    ''' entry.
    ''' </summary>
    Private Sub ListView_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            Dim dokumente As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
            For Each Datei As String In dokumente
                If IO.File.Exists(Datei) Then
                    AddOther(IO.Path.GetFileName(Datei), IO.Path.GetDirectoryName(Datei))
                End If
            Next
        End If
    End Sub
End Class
End Namespace
