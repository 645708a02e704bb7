' Keeps the list of files that make up a project, shows them in a grouped list view, and reads and
' writes the project as a plain-text file plus an XML settings file whose name is the project file
' name with "x" appended. Each file is a ClassProjektEintrag held in one of two shared lists,
' project files or other files, and drawn in the shared list view LV, which must be assigned
' before any entry is created or cleared. Loading reads the text file, adds entries, opens and
' places editor windows, then reads the XML settings; saving writes both files in the same order.
' Every change sets the dirty flag ProjektWurdeGeaendert, and PruefeGeandert asks the user to save
' before a new, close or load replaces the project. Pre- and post-build command lists from the
' settings are expanded with project placeholders and run one after another as processes.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

Namespace ADbasic6
Public Class FProject : Inherits FrmMuster
    ''' <summary>
    ''' Declared WithEvents so that EinstellungenGeaendert reaches the handler below; because VB
    ''' moves the handler to whatever object the field holds, replacing the object on load or new
    ''' keeps the handler attached.
    ''' </summary>
    Public WithEvents ProjektEinstellungen As Projectsettings

    ''' <summary>
    ''' Any change reported by the settings object marks the project as unsaved.
    ''' </summary>
    Public Sub ProjekteinstellungenWurdenGeaendert(sender As Object) Handles ProjektEinstellungen.EinstellungenGeaendert
        ProjektWurdeGeaendert = True
    End Sub
    ''' <summary>
    ''' Marks the project dirty when a stored setting differs from what the compiler options form or
    ''' the main form currently shows. It returns early when no project is open (empty path) or the
    ''' project is already dirty. An untitled project has the path " ", so it is still checked.
    ''' </summary>
    Public Sub PruefeAufGeaenderteEinstellungen()
        If strAktuellesProjekt = "" Then Exit Sub
        If ProjektWurdeGeaendert Then Exit Sub
        With ProjektEinstellungen
            Dim frmCompilerOptions As FCompilerOptions = FCompilerOptions
            Dim frmHauptform As FHauptform = FHauptform
            ' Each comparison counts only when its Store flag is set. One difference is enough, so
            ' the ElseIf chain stops at the first match.
            If .StoreDeviceNo And .DeviceNo <> frmCompilerOptions.shtDeviceNo Then
                ProjektWurdeGeaendert = True
            ElseIf .StoreADwinSystem And (.ADwinSystem <> frmCompilerOptions.intADwinSystem Or .Processor <> frmCompilerOptions.intProcessor) Then
                ProjektWurdeGeaendert = True
            ElseIf .StoreDebugMode And .DebugMode <> frmHauptform.ActionDebugDebugMode.Checked Then
                ProjektWurdeGeaendert = True
            ElseIf .StoreTiCoProcessor And .TiCoProcessor <> frmCompilerOptions.ComboBoxTiCo.Text Then
                ProjektWurdeGeaendert = True
            ElseIf .StoreModuleAddress And .ModuleAddress <> frmCompilerOptions.intModulAddress Then
                ProjektWurdeGeaendert = True
            End If

        End With

    End Sub

    ''' <summary>
    ''' Reads the XML settings stored next to the project file; a missing file leaves fresh default
    ''' settings instead. Each OtherFiles entry is stored with "\" separators, which are converted
    ''' to this system's separator. An entry starting with "." is resolved against the project
    ''' folder: with the project in C:\P, "..\Docs\a.pdf" gives file a.pdf in folder C:\Docs. Any
    ''' other entry is used as an absolute path.
    ''' </summary>
    Public Sub XMLEinstellungenLaden(Dateiname As String)
        Dim DateiPfad As String = Path.GetDirectoryName(Dateiname)
        If FileExists(Dateiname) Then
            Dim deserializer As New XmlSerializer(ProjektEinstellungen.GetType)
            Dim Stream As FileStream = Nothing
            Try
                Stream = New FileStream(Dateiname, FileMode.Open, FileAccess.Read)
                ' Replaces the whole settings object, so the event handler moves to the loaded
                ' instance.
                ProjektEinstellungen = deserializer.Deserialize(Stream)
            Finally
                If Stream IsNot Nothing Then Stream.Close()
            End Try
            ' AddOther sets the dirty flag. LadeProjekt clears it again once this method returns.
            For Each sEintrag As String In ProjektEinstellungen.OtherFiles
                Dim sOtherFile As String = sEintrag.Replace("\"c, Path.DirectorySeparatorChar)
                If sOtherFile.StartsWith(".") Then
                    AddOther(Path.GetFileName(sOtherFile), Path.GetDirectoryName(Path.GetFullPath(Path.Combine(DateiPfad, sOtherFile))))
                Else
                    AddOther(Path.GetFileName(sOtherFile), Path.GetDirectoryName(sOtherFile))
                End If
            Next
            ' Runs only after a successful deserialize and receives the compiler options form and
            ' the main form.
            ProjektEinstellungen.Nach_dem_Laden(FCompilerOptions, FHauptform)
        Else
            ProjektEinstellungen = New Projectsettings
        End If
    End Sub
    ''' <summary>
    ''' Vor_dem_Speichern runs first, so the settings take their values from the forms before they
    ''' are serialized. OtherFiles is rebuilt from the current other entries as relative folder +
    ''' "\" + name, which is the form XMLEinstellungenLaden resolves against the project folder.
    ''' </summary>
    Public Sub XMLEinstellungenSpeichern(Dateiname As String)
        ProjektEinstellungen.Vor_dem_Speichern(FCompilerOptions, FHauptform)
        ProjektEinstellungen.OtherFiles.Clear()
        For Each sOtherFile As ClassProjektEintrag In ClassProjektEintrag.OtherEintraege
            ProjektEinstellungen.OtherFiles.Add(sOtherFile.Relativer_DateiPfad(AktuellesProjekt) & "\" & sOtherFile.Dateiname)
        Next
        Dim serializer As New XmlSerializer(ProjektEinstellungen.GetType)
        Dim Datei As StreamWriter = Nothing
        Try
            Datei = New StreamWriter(Dateiname)
            serializer.Serialize(Datei, ProjektEinstellungen)
        Finally
            Datei.Close()
        End Try

    End Sub

    ''' <summary>
    ''' An empty string means no project is open (CloseProject). A single space means an untitled
    ''' new project (NewProject). Both are tested in different places, so the two values must stay
    ''' distinct.
    ''' </summary>
    Public strAktuellesProjekt As String = ""
    ''' <summary>
    ''' Setting a new path refreshes the relative folder text of every entry and puts the trimmed
    ''' path in the top toolbar's tooltip.
    ''' </summary>
    Public Property AktuellesProjekt() As String
        Get
            Return strAktuellesProjekt
        End Get
        Set(value As String)
            strAktuellesProjekt = value
            ClassProjektEintrag.UpdateProjektPfad(strAktuellesProjekt)
            ToolTip1.SetToolTip(TspOben, strAktuellesProjekt.Trim)
        End Set
    End Property

    ''' <summary>
    ''' Always returns False here; callers can rely on the method existing.
    ''' </summary>
    Public Function isSimulinkProjekt() As Boolean
        Return False
    End Function


    ''' <summary>
    ''' True when at least one project entry, not counting other files, has a .bas extension in any
    ''' letter case. An exception during the scan yields False.
    ''' </summary>
    Public Function BasFileImProjekt() As Boolean
        Try
            For Each P As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                If Path.GetExtension(P.Dateiname).ToUpper = ".BAS" Then
                    Return True
                End If
            Next
        Catch ex As Exception
        End Try
        Return False
    End Function



    ''' <summary>
    ''' Always returns an empty string.
    ''' </summary>
    Public Function ersterSimulinkName() As String
        Return ""
    End Function

    ''' <summary>
    ''' Always returns an empty string.
    ''' </summary>
    Public Function ersterSimulinkPfad() As String

        Return ""
    End Function
    ''' <summary>
    ''' Links an opened editor window to the entry with the same full path; windows for files
    ''' outside the project are ignored.
    ''' </summary>
    Public Sub Fenster_eintragen(Editorfenster As FEditorFenster)
        ClassProjektEintrag.Editorfenster_Eintragen(Editorfenster)
    End Sub

    ''' <summary>
    ''' Unlinks the window from its entry. CloseProject relies on this having cleared EditorFenster
    ''' after a window closes.
    ''' </summary>
    Public Sub Fenster_austragen(Editorfenster As FEditorFenster)
        ClassProjektEintrag.Editorfenster_Austragen(Editorfenster)
    End Sub
    ''' <summary>
    ''' Moves the list selection to the entry of the given window, or to nothing.
    ''' </summary>
    Public Sub Select_Eintrag(Editorfenster As FEditorFenster)
        ClassProjektEintrag.Select_Eintrag(Editorfenster)
    End Sub

    ''' <summary>
    ''' Full path of the selected project entry, or an empty string; other files are not considered.
    ''' </summary>
    Public Function SelectedDateiname() As String
        Return ClassProjektEintrag.SelectedDateiname()
    End Function

    ''' <summary>
    ''' Backing field of the dirty flag; setting it directly skips the caption update and the event.
    ''' </summary>
    Public _ProjektWurdeGeaendert As Boolean = False
    ''' <summary>
    ''' On a real change, the setter strips any " *" from the caption and appends it again when the
    ''' project is dirty: "demo.prj" becomes "demo.prj *" and back. A blank caption is left alone.
    ''' The Geaendert event is raised on every assignment, even when the value did not change.
    ''' </summary>
    Public Property ProjektWurdeGeaendert() As Boolean
        Get
            Return _ProjektWurdeGeaendert
        End Get
        Set(value As Boolean)
            If value <> _ProjektWurdeGeaendert Then
                _ProjektWurdeGeaendert = value
                If Beschreibung.Trim <> "" Then
                    Beschreibung = Beschreibung.Replace(" *", "")
                    If _ProjektWurdeGeaendert Then
                        Beschreibung &= " *"
                    End If
                    TspOben.Invalidate()
                End If

            End If
            RaiseEvent ProjectContextClick(ContextAction.Geaendert)
        End Set
    End Property

    ''' <summary>
    ''' Disposes these inherited toolbar buttons, separators and menu items, which removes them from
    ''' this form.
    ''' </summary>
    Public Sub Init()
        TSBMakeAll.Dispose()
        TSBProgrammBootloader.Dispose()
        TSBCompile.Dispose()
        TSBLoad.Dispose()
        TSBMake.Dispose()
        TSS1.Dispose()
        TSS2.Dispose()
        CMADsimTrenner.Dispose()
        CMADsim1.Dispose()
        CMADsim2.Dispose()
        CMADsim3.Dispose()
        TSBADsim1.Dispose()
        TSBADsim2.Dispose()
        TSBADsim3.Dispose()
    End Sub
    ''' <summary>
    ''' Order matters here: LV must be set before NewProject, because NewProject clears the list
    ''' through ClassProjektEintrag.Clear. The dirty flag starts False, so PruefeGeandert lets
    ''' NewProject go ahead without asking.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ClassProjektEintrag.LV = ListView
        NewProject()
        Init()
        With TspOben
            ' Size is a value type, so it is copied out, scaled by the DPI helper, and written
            ' back. The same is done for each strip and for the context menu below.
            Dim a As System.Drawing.Size = .ImageScalingSize
            Mit_DPIFaktor_umrechnen_beide(a)
            .ImageScalingSize = a
        End With

        With TspUnten
            Dim a As System.Drawing.Size = .ImageScalingSize
            Mit_DPIFaktor_umrechnen_beide(a)
            .ImageScalingSize = a
        End With

        With TSProject
            Dim a As System.Drawing.Size = .ImageScalingSize
            Mit_DPIFaktor_umrechnen_beide(a)
            .ImageScalingSize = a
        End With

        With ContextMenuProject
            Dim a As System.Drawing.Size = .ImageScalingSize
            Mit_DPIFaktor_umrechnen_beide(a)
            .ImageScalingSize = a
        End With
    End Sub
    ''' <summary>
    ''' Returns True when the caller may discard the current project. Yes raises SaveProject and
    ''' returns True only if the handler cleared the dirty flag, so a save that did not happen
    ''' counts as cancel. No returns True and discards. Cancel returns False. A clean project, or
    ''' any other dialog result, returns True.
    ''' </summary>
    Public Function PruefeGeandert() As Boolean
        If ProjektWurdeGeaendert Then
            Select Case FrageDialog(eFrage.Geaendertes_Projekt_Speichern_YNC, "")
                Case DialogResult.Yes
                    RaiseEvent ProjectContextClick(ContextAction.SaveProject)
                    Return Not ProjektWurdeGeaendert
                Case DialogResult.Cancel
                    Return False
                Case DialogResult.No
                    Return True
            End Select
        End If
        Return True
    End Function

    ''' <summary>
    ''' One list entry of the project. The entry lists and the list view are shared, so only one
    ''' project list exists at a time, and every instance adds itself to one of the two lists in its
    ''' constructor.
    ''' </summary>
    Public Class ClassProjektEintrag
        ''' <summary>
        ''' Set while the file is open in an editor and cleared when that window is closed, through
        ''' Fenster_eintragen and Fenster_austragen.
        ''' </summary>
        Public EditorFenster As FEditorFenster
        Public Dateiname As String
        Public Pfad As String
        Public LVI As ListViewItem
        Public Shared LV As ListView
        ''' <summary>
        ''' Other entries are never parsed, show no process info, and are saved only in the XML
        ''' settings, not in the text project file.
        ''' </summary>
        Public isOther As Boolean = False
        Public Shared ProjektEintraege As New List(Of ClassProjektEintrag)
        Public Shared OtherEintraege As New List(Of ClassProjektEintrag)
        Private Const FILE_ATTRIBUTE_DIRECTORY As Integer = &H10
        Private Const FILE_ATTRIBUTE_NORMAL As Integer = &H80
        Public ProzessNr As Integer = 0
        ''' <summary>
        ''' DateiTyp, ProzessNr, Hi and EventSource are cached from the file's info by Update_ExInfo
        ''' and feed the group choice and the info column.
        ''' </summary>
        Private DateiTyp As ClassDateiInfo.eDateityp
        Private Hi As Boolean = False
        Private EventSource As Integer = 0
        ''' <summary>
        ''' Reads type, process number, priority and event source from the open editor when there is
        ''' one. Otherwise it loads the file into a temporary editor instance and disposes only that
        ''' temporary instance afterward. A missing file keeps the previous values. Other entries
        ''' get type Unbekannt and nothing else.
        ''' </summary>
        Public Sub Update_ExInfo()

            If isOther Then DateiTyp = ClassDateiInfo.eDateityp.Unbekannt : Exit Sub

            Dim FE As FEditorFenster = Nothing
            If EditorFenster IsNot Nothing Then
                FE = EditorFenster
            Else
                Dim strFile As String = Path.Combine(Pfad, Dateiname)
                If Not FileExists(strFile) Then Exit Sub
                FE = New FEditorFenster(False)
                FE.Datei_Laden(strFile, False, True)
            End If
            DateiTyp = FE.DateiInfo.DateiTyp
            ProzessNr = FE.DateiInfo.Processnumber
            Hi = FE.DateiInfo.PrioritaetHi
            EventSource = FE.DateiInfo.Eventsource
            If FE IsNot EditorFenster Then FE.Dispose()
        End Sub

        ''' <summary>
        ''' Removes the first entry whose item is selected, searching project entries before other
        ''' entries, then stops. The early exit also ends the For Each before the modified list is
        ''' enumerated again. Removing several items needs one call per item, which
        ''' DeleteSelectedEntry makes.
        ''' </summary>
        Public Shared Sub ClearSelected()
            For Each Eintrag As ClassProjektEintrag In ProjektEintraege
                For Each LVI As ListViewItem In LV.SelectedItems
                    If LVI Is Eintrag.LVI Then
                        LV.Items.Remove(Eintrag.LVI)
                        ProjektEintraege.Remove(Eintrag)
                        Exit Sub
                    End If
                Next
            Next
            For Each Eintrag As ClassProjektEintrag In OtherEintraege
                For Each LVI As ListViewItem In LV.SelectedItems
                    If LVI Is Eintrag.LVI Then
                        LV.Items.Remove(Eintrag.LVI)
                        OtherEintraege.Remove(Eintrag)
                        Exit Sub
                    End If
                Next
            Next
        End Sub
        Public Shared Sub Tauschen(E1 As ListViewItem, E2 As ListViewItem)

        End Sub
        ''' <summary>
        ''' Compares full paths upper-cased, so matching ignores case. Only project entries are
        ''' searched; other files are never found. An invalid path raises from GetFullPath to the
        ''' caller.
        ''' </summary>
        Public Shared Function Suche_Eintrag(Datei As String) As ClassProjektEintrag
            Datei = Path.GetFullPath(Datei).ToUpper
            For Each p As ClassProjektEintrag In ProjektEintraege
                If Path.GetFullPath(Path.Combine(p.Pfad, p.Dateiname)).ToUpper = Datei Then Return p
            Next
            Return Nothing
        End Function
        Friend Shared Sub Editorfenster_Eintragen(Editorfenster As FEditorFenster)
            Dim P As ClassProjektEintrag = Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad)
            If P IsNot Nothing Then
                P.EditorFenster = Editorfenster
            End If
        End Sub
        Friend Shared Sub Editorfenster_Austragen(Editorfenster As FEditorFenster)
            Dim P As ClassProjektEintrag = Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad)
            If P IsNot Nothing Then
                P.EditorFenster = Nothing
            End If
        End Sub
        ''' <summary>
        ''' The selection is cleared first, so a missing window or a file outside the project leaves
        ''' nothing selected.
        ''' </summary>
        Friend Shared Sub Select_Eintrag(Editorfenster As FEditorFenster)
            LV.SelectedItems.Clear()
            If Editorfenster Is Nothing Then Exit Sub
            Dim P As ClassProjektEintrag = Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad)
            If P Is Nothing Then Exit Sub
            P.LVI.Selected = True
        End Sub
        ''' <summary>
        ''' Also empties the icon list. Icons are only appended in the constructor, so clearing both
        ''' keeps each item's ImageIndex pointing at its own icon.
        ''' </summary>
        Public Shared Sub Clear()
            ProjektEintraege.Clear()
            OtherEintraege.Clear()
            LV.Items.Clear()
            LV.SmallImageList.Images.Clear()
        End Sub
        Public Shared Function SelectedDateiname() As String
            For Each Eintrag As ClassProjektEintrag In ProjektEintraege
                For Each LVI As ListViewItem In LV.SelectedItems
                    If LVI Is Eintrag.LVI Then
                        Return Path.Combine(Eintrag.Pfad, Eintrag.Dateiname)
                    End If
                Next
            Next

            Return ""
        End Function
        ''' <summary>
        ''' First selected entry, checking project entries before other entries; Nothing when no
        ''' item is selected.
        ''' </summary>
        Public Shared Function SelectedEintrag() As ClassProjektEintrag
            For Each Eintrag As ClassProjektEintrag In ProjektEintraege
                For Each LVI As ListViewItem In LV.SelectedItems
                    If LVI Is Eintrag.LVI Then
                        Return Eintrag
                    End If
                Next
            Next
            For Each Eintrag As ClassProjektEintrag In OtherEintraege
                For Each LVI As ListViewItem In LV.SelectedItems
                    If LVI Is Eintrag.LVI Then
                        Return Eintrag
                    End If
                Next
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Windows shell function that fills the buffer with a path relative from one location to
        ''' another and returns nonzero on success.
        ''' </summary>
        <DllImport("shlwapi.dll", SetLastError:=True)> _
        Private Shared Function PathRelativePathTo(ByVal pszPath As StringBuilder, ByVal pszFrom As String, ByVal dwAttrFrom As Integer, ByVal pszTo As String, ByVal dwAttrTo As Integer) As Integer
        End Function
        ''' <summary>
        ''' Refreshes the text of every entry, both lists, against the new project path.
        ''' </summary>
        Public Shared Sub UpdateProjektPfad(Projekt As String)
            For Each p As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                p.ListviewDaten_Aktualisieren(Projekt)
            Next
            For Each p As ClassProjektEintrag In ClassProjektEintrag.OtherEintraege
                p.ListviewDaten_Aktualisieren(Projekt)
            Next
        End Sub
        ''' <summary>
        ''' Folder of the entry relative to the project file's folder; the project path is passed as
        ''' a file and the entry folder as a directory. With project C:\P\demo.prj, folder C:\P\src
        ''' gives ".\src" and C:\Q gives "..\Q". An untitled project (" "), or a call that fails,
        ''' such as folders on different drives, keeps the absolute folder. The text loader treats
        ''' entries containing ":" as absolute.
        ''' </summary>
        Public Function Relativer_DateiPfad(Projekt As String) As String
            Dim strRes As String = Pfad
            If Projekt = " " Then Return strRes

            ' Buffer of 500 characters, larger than the classic Windows path limit of 260.
            Dim relPath As New StringBuilder(500)
            If PathRelativePathTo(relPath, _
                                Projekt, _
                                FILE_ATTRIBUTE_NORMAL, _
                                Pfad, _
                                FILE_ATTRIBUTE_DIRECTORY) <> 0 Then
                strRes = relPath.ToString
            End If
            Return strRes
        End Function
        ''' <summary>
        ''' Picks the group from the extension (.bas, .inc, .adl); other extensions go to
        ''' "Projektfremd". A file whose parsed type is LIB goes to the library group whatever its
        ''' extension. It then fills the name, relative folder and info columns, and puts the full
        ''' path in the tooltip, which IstDieDateiImProjektIndex later matches against.
        ''' </summary>
        Public Sub ListviewDaten_Aktualisieren(Projekt As String)
            Dim strProjektGroup As String = "Projektfremd"
            Select Case Path.GetExtension(Dateiname).ToUpper
                Case ".BAS"
                    strProjektGroup = "ListViewGroupBAS"
                Case ".INC"
                    strProjektGroup = "ListViewGroupINC"
                Case ".ADL"
                    strProjektGroup = "ListViewGroupLIB"
            End Select
            If DateiTyp = ClassDateiInfo.eDateityp.LIB Then strProjektGroup = "ListViewGroupLIB"
            ' Groups are looked up by key in the list view's group collection.
            LVI.Group = LV.Groups(strProjektGroup)
            LVI.SubItems(0).Text = Dateiname
            LVI.SubItems(1).Text = Relativer_DateiPfad(Projekt)
            Dim strInfo As String = ""
            ' Info is shown only for parsed BAS project files. EventSource 0, process 3 and high
            ' priority give "T,3,H", which ListView_DrawSubItem splits and draws.
            If Not isOther AndAlso DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                strInfo = If(EventSource = 0, "T", "E") & "," & ProzessNr.ToString & "," & If(Hi, "H", "L")
            End If
            LVI.SubItems(2).Text = strInfo
            LVI.ToolTipText = Path.Combine(Pfad, Dateiname)
        End Sub
        ''' <summary>
        ''' Builds an item with three empty columns first, because ListviewDaten_Aktualisieren
        ''' writes SubItems 0 to 2 by index. The shell icon of the file is appended to the image
        ''' list; a failure such as a missing file just leaves the item without an icon. The item is
        ''' added to LV before the file info is read, and the entry registers itself in the list
        ''' chosen by isOther.
        ''' </summary>
        Public Sub New(Dateiname As String, Pfad As String, Editorfenster As FEditorFenster, Projekt As String, Optional isOther As Boolean = False)
            Me.Dateiname = Dateiname
            Me.Pfad = Pfad
            Me.EditorFenster = Editorfenster
            Me.isOther = isOther
            LVI = New ListViewItem("")
            LVI.SubItems.Add("")
            LVI.SubItems.Add("")
            Try
                Dim ic As System.Drawing.Icon = System.Drawing.Icon.ExtractAssociatedIcon(System.IO.Path.Combine(Pfad, Dateiname))
                If ic IsNot Nothing Then
                    Dim B As Image = ic.ToBitmap()
                    LV.SmallImageList.Images.Add(B)
                    LVI.ImageIndex = LV.SmallImageList.Images.Count - 1
                End If
            Catch ex As Exception
            End Try
            LV.Items.Add(LVI)
            Update_ExInfo()
            ListviewDaten_Aktualisieren(Projekt)
            If isOther Then
                OtherEintraege.Add(Me)
            Else
                ProjektEintraege.Add(Me)
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Sorts entries for a clicked column: 0 by name, 1 by folder then name, 2 by process number.
    ''' Any other column, or a Nothing argument, compares as equal.
    ''' </summary>
    Public Class ProjektComparer
        Implements IComparer(Of ClassProjektEintrag)
        Private col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(column As Integer)
            col = column
        End Sub
        Public Function Compare(x As ClassProjektEintrag, y As ClassProjektEintrag) As Integer Implements IComparer(Of ClassProjektEintrag).Compare
            If x Is Nothing Or y Is Nothing Then Return 0
            Select Case col
                Case 0
                    ' String.Compare without options is culture-sensitive and case-sensitive.
                    Return String.Compare(x.Dateiname, y.Dateiname)
                Case 1
                    Dim intRes As Integer = String.Compare(x.Pfad, y.Pfad)
                    Return If(intRes = 0, String.Compare(x.Dateiname, y.Dateiname), intRes)
                Case 2
                    ' The difference gives the sign: processes 5 and 2 give 3, so 5 sorts after 2.
                    Return x.ProzessNr - y.ProzessNr
            End Select
            Return 0
        End Function
    End Class

    ''' <summary>
    ''' The new entry registers itself in the shared list, so P is not needed afterward. With no
    ''' project path ("" or the untitled " ", both blank after Trim), PruefeGeandert immediately
    ''' asks whether to save, and its answer is not used.
    ''' </summary>
    Private Sub Addentry(Dateiname As String, Pfad As String, Editorfenster As FEditorFenster)
        Dim P As New ClassProjektEintrag(Dateiname, Pfad, Editorfenster, AktuellesProjekt)
        ProjektWurdeGeaendert = True
        If AktuellesProjekt.Trim = "" Then PruefeGeandert()
    End Sub
    Private Sub AddOther(Dateiname As String, Pfad As String)
        Dim P As New ClassProjektEintrag(Dateiname, Pfad, Nothing, AktuellesProjekt, True)
        ProjektWurdeGeaendert = True
        If AktuellesProjekt.Trim = "" Then PruefeGeandert()
    End Sub
    ''' <summary>
    ''' Skips files whose full path is already in the project, so an editor window never adds a
    ''' duplicate.
    ''' </summary>
    Public Sub Addentry(Editorfenster As FEditorFenster)
        If Not IstDieDateiImProjekt(Path.GetFullPath(Path.Combine(Editorfenster.DateiInfo.Pfad, Editorfenster.DateiInfo.Dateiname))) Then
            Addentry(Editorfenster.DateiInfo.Dateiname, Editorfenster.DateiInfo.Pfad, Editorfenster)
        End If
    End Sub
    ''' <summary>
    ''' Takes a full file path. Duplicates are ignored, and the dirty flag is already set by the
    ''' private Addentry.
    ''' </summary>
    Public Sub Addentry(strNewEntry As String)
        If Not IstDieDateiImProjekt(strNewEntry) Then
            Dim Pfad As String = Path.GetDirectoryName(strNewEntry)
            Dim Datei As String = Path.GetFileName(strNewEntry)
            Addentry(Datei, Pfad, Nothing)
            ProjektWurdeGeaendert = True
        End If
    End Sub

    ''' <summary>
    ''' Runs only if PruefeGeandert allows discarding. SetProjectName sets the path to "Untitled
    ''' Project", and it is then overwritten with " " to mark an untitled project. The dirty flag is
    ''' cleared last, so the caption ends without " *".
    ''' </summary>
    Public Sub NewProject()
        If PruefeGeandert() Then
            ProjektEinstellungen = New Projectsettings
            ClearEntries()
            SetProjectName("Untitled Project")
            AktuellesProjekt = " "
            ProjektWurdeGeaendert = False
        End If
    End Sub
    ''' <summary>
    ''' For a visible window, Close may be refused by that window. If EditorFenster is still set
    ''' afterward, the window stayed open and the whole close is abandoned, keeping the project.
    ''' Hidden windows are closed without that check.
    ''' </summary>
    Public Sub CloseProject()
        If PruefeGeandert() Then
            For Each P As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                If P.EditorFenster IsNot Nothing Then
                    If P.EditorFenster.Visible Then
                        P.EditorFenster.Close()
                        If P.EditorFenster Is Nothing Then Continue For
                        Exit Sub
                    Else
                        P.EditorFenster.Close()
                    End If

                End If
            Next
            ClearEntries()
            SetProjectName("", eProjectOpen.notOpen)
            AktuellesProjekt = ""
            ProjektWurdeGeaendert = False
        End If
    End Sub
    Public Sub ClearEntries()
        ClassProjektEintrag.Clear()
    End Sub
    ''' <summary>
    ''' Re-reads the file info only for the entry bound to this editor, for example after its
    ''' process number changed, and redraws its row.
    ''' </summary>
    Public Sub Update_ProzessInfos(FE As FEditorFenster)
        For Each p As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
            If p.EditorFenster Is FE Then
                p.Update_ExInfo()
                p.ListviewDaten_Aktualisieren(AktuellesProjekt)
                Exit Sub
            End If
        Next
    End Sub
    Public Enum eProjectOpen
        notOpen
        Open
    End Enum
    ''' <summary>
    ''' notOpen shows "No Project Opened" and disables the list. Otherwise the caption is the file
    ''' name without folder and the path becomes the current project. The list can scroll only while
    ''' a project is open.
    ''' </summary>
    Public Sub SetProjectName(strName As String, Optional Enabled As eProjectOpen = eProjectOpen.Open)
        If Enabled = eProjectOpen.notOpen Then
            Beschreibung = "No Project Opened"
        Else
            Beschreibung = New System.IO.FileInfo(strName).Name()
            AktuellesProjekt = strName
        End If
        ListView.Scrollable = (Enabled = eProjectOpen.Open)
        ListView.Enabled = (Enabled = eProjectOpen.Open)
        ToolStripOben.Refresh()
    End Sub
    ''' <summary>
    ''' Written after the header identifier on the first line of the project file.
    ''' </summary>
    Private Const intDateiversion As Integer = 1002000
    ''' <summary>
    ''' Writes the header line with the version, the entry count, a line for the main window, and
    ''' one line per project entry. Other files are not in this file; they go to the XML settings
    ''' written at the end. A read-only existing file gives an error message and False before
    ''' anything is written.
    ''' </summary>
    Public Function SpeichereProjekt(ByRef frmHauptform As FHauptform, strDateiname As String) As Boolean
        If FileExists(strDateiname) Then
            If IO.File.GetAttributes(strDateiname) And FileAttributes.ReadOnly Then
                Fehlermeldung(eFehlermeldung.Datei_ist_Schreibgeschuetzt, strDateiname)
                Return False
            End If
        End If

        ' Indexed by FormWindowState: Normal 0, Minimized 1, Maximized 2. A normal main window
        ' gives "44 0 1 -1 -1 -1 -1 L T R B", and SetzeFensterEigenschaften with start 1 reads the
        ' state from token 1 and the bounds from tokens 7 to 10. Minimized yields only 8 tokens,
        ' which the loader treats as too short and so falls back to maximized.
        Dim AW As String() = {"44 0 1 ", "", "44 2 3 "}
        SetProjectName(strDateiname)
        AktuellesProjekt = strDateiname
        Using sw = File.CreateText(strDateiname)
            sw.WriteLine(strProjektHeaderIdent & "{0}", intDateiversion)
            sw.WriteLine(ClassProjektEintrag.ProjektEintraege.Count)
            With frmHauptform
                sw.WriteLine(AW(.WindowState) & "-1 -1 -1 -1 {0} {1} {2} {3}", .Left, .Top, .Right, .Bottom)
            End With

            For Each p As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                ' Relative folder, "\" and file name, in quotes; the loader splits each line at
                ' the quote characters.
                Dim strFile As String = """" & p.Relativer_DateiPfad(AktuellesProjekt) & "\" & p.Dateiname & """"
                Dim doneIt As Boolean = False
                If p.EditorFenster IsNot Nothing Then
                    If p.EditorFenster.Visible Then
                        With p.EditorFenster
                            sw.WriteLine("{0} 0 " & AW(.WindowState) & "-1 -1 -1 -1 {1} {2} {3} {4}", strFile, .Left.ToString, .Top.ToString, .Right.ToString, .Bottom.ToString)
                            doneIt = True
                        End With
                    End If
                End If
                ' " 1" tells the loader to add the file without opening an editor.
                If Not doneIt Then sw.WriteLine(strFile & " 1")
            Next

            sw.Close()
        End Using
        ' Cleared before the XML file is written, so the caption no longer shows " *" once saving
        ' finishes.
        ProjektWurdeGeaendert = False
        XMLEinstellungenSpeichern(strDateiname & "x")
        Return True
    End Function

    ''' <summary>
    ''' The list is frozen and actions are refused until the Finally block, which also runs on every
    ''' early Exit Sub. A declined save prompt, an empty file or a wrong header ends the load before
    ''' anything is cleared or changed. Any exception, including a non-numeric version or a line
    ''' missing before the stated count, ends in a generic load error.
    ''' </summary>
    Public Sub LadeProjekt(ByRef frmHauptform As FHauptform, strDateiname As String)
        Try
            ListView.BeginUpdate()
            ListView.Enabled = False
            ClassAction.AusfuehrungVerweigern = True
            If Not PruefeGeandert() Then Exit Sub
            Dim intAnzahl As Integer = 0
            Dim AW As String()
            Using sr = File.OpenText(strDateiname)

                Dim strPfad As String = New System.IO.FileInfo(strDateiname).DirectoryName
                Dim strZeile As String = sr.ReadLine
                If strZeile Is Nothing Then Exit Sub
                ' The header match ignores case; entries are cleared only after the header is
                ' accepted.
                If strZeile.ToUpper.StartsWith(strProjektHeaderIdent.ToUpper) Then
                    ClearEntries()
                    SetProjectName(strDateiname)
                    Dim intDatei As Integer = CInt(strZeile.Substring(strZeile.LastIndexOf(" ") + 1))
                    strZeile = sr.ReadLine
                    ' An unreadable count leaves 0, so no entry lines are read.
                    Integer.TryParse(strZeile, intAnzahl)
                    strZeile = sr.ReadLine
                    SetzeFensterEigenschaften(frmHauptform, strZeile, 1)

                    For intI As Integer = 1 To intAnzahl
                        strZeile = sr.ReadLine
                        AW = strZeile.Split(New Char() {CChar("""")})
                        ' Lines without a quoted path are skipped, but they still use up one of
                        ' the counted lines.
                        If AW.Length > 1 Then
                            Dim strDatei As String
                            ' A ":" marks a drive-qualified absolute path; anything else is
                            ' relative to the folder of the project file.
                            If AW(1).IndexOf(":") >= 0 Then
                                strDatei = AW(1)
                            Else
                                ' The file keeps "\" between folders; here it becomes this system's separator.
                                strDatei = Path.GetFullPath(Path.Combine(strPfad, AW(1).Replace("\"c, Path.DirectorySeparatorChar)))
                            End If
                            ' The entry is added even when the file does not exist; only opening
                            ' an editor needs the file.
                            Addentry(strDatei)
                            Dim FE As FEditorFenster = Nothing
                            ' The token after the quoted path is "0" for files that had a visible
                            ' editor when saved.
                            If Trim(AW(2)).StartsWith("0") Then
                                If FileExists(strDatei) Then
                                    FE = frmHauptform.neues_Editorfenster(strDatei, False, False)
                                    frmHauptform.LetzterPfad = Path.GetDirectoryName(strDateiname)
                                Else
                                    Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, strDatei)
                                End If
                            End If
                            If FE IsNot Nothing Then
                                SetzeFensterEigenschaften(FE, AW(2), 2)
                                FE.Show()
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
            ' Settings load after the entries, then the flag set by every Addentry and AddOther
            ' call is cleared.
            XMLEinstellungenLaden(strDateiname & "x")
            ProjektWurdeGeaendert = False
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Beim_Laden_des_Projektes, "")
        Finally
            ClassAction.AusfuehrungVerweigern = False
            ListView.EndUpdate()
            ListView.Enabled = True
        End Try
    End Sub
    ''' <summary>
    ''' Reads window state and bounds from a saved line, starting at token intStartZeile. The bounds
    ''' are tokens +6 to +9, and the line must have more than 10 tokens, otherwise defaults 10,10 to
    ''' 300,200 are used. Example: "44 0 1 -1 -1 -1 -1 100 50 900 650" with start 1 gives Normal and
    ''' a 800 by 600 window at 100,50.
    ''' </summary>
    Private Sub SetzeFensterEigenschaften(ByRef frmWindow As Form, strZeile As String, intStartZeile As Integer)
        Dim _Left As Integer = 10
        Dim _Top As Integer = 10
        Dim _Right As Integer = 300
        Dim _Bottom As Integer = 200
        ' Maximized is used when the line is too short.
        Dim _WindowState As Integer = FormWindowState.Maximized
        Dim Parameter() As String = Trim(strZeile).Split()
        If Parameter.Length > 10 Then
            Integer.TryParse(Parameter(intStartZeile), _WindowState)
            Integer.TryParse(Parameter(intStartZeile + 6), _Left)
            Integer.TryParse(Parameter(intStartZeile + 7), _Top)
            Integer.TryParse(Parameter(intStartZeile + 8), _Right)
            Integer.TryParse(Parameter(intStartZeile + 9), _Bottom)
        End If
        ' A window whose left edge lies beyond the right of the screen found for its corner is
        ' moved to that screen's top-left.
        Dim SB As Rectangle = Screen.GetBounds(New Point(_Left, _Top))
        If _Left > SB.X + SB.Width Then
            _Left = SB.X
            _Top = SB.Y
        End If
        Dim WS As FormWindowState = _WindowState
        ' Bounds are applied only for a normal window; Right and Bottom become width and height.
        If WS = FormWindowState.Normal Then frmWindow.DesktopBounds = New Rectangle(_Left, _Top, _Right - _Left, _Bottom - _Top)
        frmWindow.WindowState = WS
    End Sub
    Private Sub ListView1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView.KeyDown

        If e.KeyValue = Keys.Delete Then
            DeleteSelectedEntry()
        End If
    End Sub
    ''' <summary>
    ''' Calls ClearSelected once per selected item, each call removing one entry. The project is
    ''' marked dirty only if something was selected.
    ''' </summary>
    Private Sub DeleteSelectedEntry()
        Dim Geaendert As Boolean = ListView.SelectedItems.Count > 0
        For Each LVI As ListViewItem In ListView.SelectedItems
            ClassProjektEintrag.ClearSelected()
        Next
        If Geaendert Then ProjektWurdeGeaendert = True
    End Sub
    Private Sub RemoveFromProjectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RemoveFromProjectToolStripMenuItem.Click
        DeleteSelectedEntry()
    End Sub
    Private Sub AddOpenFilesToProjectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddOpenFilesToProjectToolStripMenuItem.Click
        RaiseEvent ProjectContextClick(ContextAction.AddOpenFilesToProject)
    End Sub
    Private Sub SaveAllFilesOfProjectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SaveAllFilesOfProjectToolStripMenuItem.Click
        RaiseEvent ProjectContextClick(ContextAction.SaveAllFilesOfProject)
    End Sub
    ''' <summary>
    ''' Other files are opened as a process of their own, and failures are ignored; project files
    ''' are handed to the listener through the Open event.
    ''' </summary>
    Private Sub OpenToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenToolStripMenuItem.Click
        Dim P As ClassProjektEintrag = ClassProjektEintrag.SelectedEintrag
        If P.isOther Then
            Dim strFile As String = Path.Combine(P.Pfad, P.Dateiname)
            If FileExists(strFile) Then
                Try
                    Dim proc As New Process()
                    proc.StartInfo.FileName = strFile
                    proc.Start()
                Catch ex As Exception
                End Try
            End If
        Else
            RaiseEvent ProjectContextClick(ContextAction.Open)
        End If
    End Sub
    Private Sub ListView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView.MouseDoubleClick
        OpenToolStripMenuItem_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Compares full, upper-cased paths. An input path that cannot be expanded is compared as
    ''' given, and entries whose paths fail are skipped. Only project entries count, not other
    ''' files.
    ''' </summary>
    Public Function IstDieDateiImProjekt(Datei As String) As Boolean

        Try
            Datei = Path.GetFullPath(Datei).ToUpper
        Catch ex As Exception
        End Try

        For Each p As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
            Try
                If Path.GetFullPath(Path.Combine(p.Pfad, p.Dateiname)).ToUpper = Datei Then
                    Return True
                End If
            Catch ex As Exception

            End Try
        Next
        Return False
    End Function
    ''' <summary>
    ''' Matches against each item's tooltip, which holds the full path, so other files are found
    ''' too; returns the item index or -1.
    ''' </summary>
    Public Function IstDieDateiImProjektIndex(Datei As String) As Integer

        Try
            Datei = Path.GetFullPath(Datei).ToUpper
        Catch ex As Exception
        End Try

        For Each LVI As ListViewItem In ListView.Items
            Dim D2 As String = LVI.ToolTipText
            Try
                D2 = Path.GetFullPath(D2).ToUpper
            Catch ex As Exception

            End Try

            If Datei = D2 Then Return LVI.Index

        Next
        Return -1
    End Function
    ''' <summary>
    ''' Keeps every column at least 60 pixels wide.
    ''' </summary>
    Private Sub ListView1_ColumnWidthChanged(sender As Object, e As ColumnWidthChangedEventArgs) Handles ListView.ColumnWidthChanged

        If ListView.Columns(e.ColumnIndex).Width < 60 Then
            ListView.Columns(e.ColumnIndex).Width = 60
        End If
    End Sub

    ''' <summary>
    ''' Open, Remove and Show-in-Explorer need a selected item.
    ''' </summary>
    Private Sub ContextMenuProject_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ContextMenuProject.Opening

        OpenToolStripMenuItem.Enabled = ListView.SelectedItems.Count > 0
        RemoveFromProjectToolStripMenuItem.Enabled = ListView.SelectedItems.Count > 0
        OpenPathInExplorerToolStripMenuItem.Enabled = ListView.SelectedItems.Count > 0
    End Sub

    ''' <summary>
    ''' When focus leaves the list, the selection returns to the file of the active editor.
    ''' </summary>
    Private Sub ListView_Leave(sender As Object, e As EventArgs) Handles ListView.Leave
        Select_Eintrag(FHauptform.ActiveMdiEditorFenster)
    End Sub

    Private Sub PanMain_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(20000)
    End Sub

    ''' <summary>
    ''' Registers every .inc project entry as relative folder + "\" + name; for an untitled project
    ''' the absolute folder is used instead.
    ''' </summary>
    Public Sub getProjektIncludes(Struktur As ClassStruktur)

        For Each P As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
            If Path.GetExtension(P.Dateiname).ToUpper = ".INC" Then
                Dim strFile As String = P.Relativer_DateiPfad(strAktuellesProjekt)
                Struktur.Include_eintragen(strFile & "\" & P.Dateiname)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Only project entries are sorted. Their items are removed and re-added in sorted order, and
    ''' other files keep their place. Each re-added item is refreshed against the current project
    ''' path.
    ''' </summary>
    Private Sub ListView_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView.ColumnClick
        ClassProjektEintrag.ProjektEintraege.Sort(New ProjektComparer(e.Column))
        ListView.BeginUpdate()
        Try
            For Each P As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                P.LVI.Remove()
            Next
            For Each P As ClassProjektEintrag In ClassProjektEintrag.ProjektEintraege
                ClassProjektEintrag.LV.Items.Add(P.LVI)
                P.ListviewDaten_Aktualisieren(AktuellesProjekt)
            Next
        Finally
            ListView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' The folder is quoted so paths with spaces reach Explorer as one argument; errors are
    ''' ignored.
    ''' </summary>
    Private Sub OpenPathInExplorerToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OpenPathInExplorerToolStripMenuItem.Click
        Try
            If ListView.SelectedItems.Count > 0 Then
                Dim P As ClassProjektEintrag = ClassProjektEintrag.SelectedEintrag
                If Directory.Exists(P.Pfad) Then
                    Process.Start("Explorer.Exe", """" & P.Pfad & """")
                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Any selected file is added as an other entry, which marks the project dirty.
    ''' </summary>
    Private Sub AddOtherFileToProjectToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddOtherFileToProjectToolStripMenuItem.Click
        Dim F As New OpenFileDialog

        F.Title = "Select a Other file to add"
        F.Filter = "All files (*.*)|*.*"
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            AddOther(Path.GetFileName(F.FileName), Path.GetDirectoryName(F.FileName))
        End If

    End Sub

    ''' <summary>
    ''' File drops are accepted only when the source allows copying.
    ''' </summary>
    Private Sub ListView_DragOver(sender As Object, e As DragEventArgs) Handles ListView.DragOver
        If e.Data.GetDataPresent(DataFormats.FileDrop) AndAlso (e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy Then e.Effect = DragDropEffects.Copy
    End Sub
    ''' <summary>
    ''' Only existing files are added, as other entries; dropped folders fail File.Exists and are
    ''' skipped.
    ''' </summary>
    Private Sub ListView_DragDrop(sender As Object, e As DragEventArgs) Handles ListView.DragDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            For Each _File As String In CType(e.Data.GetData(DataFormats.FileDrop), String())
                If File.Exists(_File) Then
                    AddOther(Path.GetFileName(_File), Path.GetDirectoryName(_File))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' A line starting with "#" is a comment and yields "", but only when "#" is the very first
    ''' character, because the caller trims afterward. $PROJECTNAME and $PROJECTPATH are replaced
    ''' before $PROJECT, because they begin with "$PROJECT"; in the other order "$PROJECTNAME" would
    ''' become the file name followed by "NAME". With project C:\P\demo.prj,
    ''' "$PROJECTPATH\$PROJECTNAME.bin" gives "C:\P\demo.bin". Matching is case-sensitive.
    ''' </summary>
    Public Function Build_Zusammenbauen(s As String, BA As String) As String
        If s.StartsWith("#") Then Return ""
        Dim projectpath As String = Path.GetDirectoryName(Path.GetFullPath(strAktuellesProjekt))
        Dim Projektname As String = Path.GetFileName(strAktuellesProjekt)
        Dim Projektnamekurz As String = Path.GetFileNameWithoutExtension(strAktuellesProjekt)
        s = s.Replace("$PROJECTNAME", Projektnamekurz)
        s = s.Replace("$PROJECTPATH", projectpath)
        s = s.Replace("$PROJECT", Projektname)
        s = s.Replace("$BUILDACTION", BA)
        Return s
    End Function
    ''' <summary>
    ''' Runs each expanded, non-empty line as a process in the project folder and writes the command
    ''' to the output first. A quoted program name ends at the closing quote: "\"C:\T\x.exe\" -a"
    ''' gives program C:\T\x.exe and arguments " -a". Otherwise the line splits at the first space.
    ''' The calling thread sleeps in 100 ms steps until the process ends. A nonzero exit code or an
    ''' exception stops the list and returns False.
    ''' </summary>
    Public Function doBuild(List As List(Of String), Output As UCOutputFenster, Text As String, BA As String) As Boolean
        Try
            For Each s As String In List
                s = Build_Zusammenbauen(s, BA).Trim
                If s = "" Then Continue For
                Dim p1() As String
                If s.StartsWith("""") Then
                    s = s.Substring(1)
                    p1 = s.Split(New Char() {""""c}, 2)
                Else
                    p1 = s.Split(New Char() {" "c}, 2)
                End If
                Try
                    Using p As New Process()
                    If p1.GetLength(0) > 1 Then
                        p.StartInfo.Arguments = p1(1)
                    End If
                    p.StartInfo.FileName = p1(0)
                    p.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(IO.Path.GetFullPath(strAktuellesProjekt))
                    Output.NeueZeile(Text & ": " & s, True, True)
                    p.Start()
                    Do
                        Threading.Thread.Sleep(100)
                    Loop Until p.HasExited
                    If p.ExitCode <> 0 Then Output.NeueZeile("Error: Exitcode=" & p.ExitCode.ToString & " file: " & p1(0), False, True) : Return False
                    End Using
                Catch ex As Exception
                    Output.NeueZeile("Error: " & ex.Message & " file: " & p1(0), False, True) : Return False
                End Try
            Next
        Catch ex As Exception
            Output.NeueZeile("Error: " & ex.Message & " file: ", False, True) : Return False
        End Try
        Return True
    End Function
    ''' <summary>
    ''' With no project there is nothing to run, so True. Errors already in the output block the
    ''' build commands and return False.
    ''' </summary>
    Public Function PreBuild(Output As UCOutputFenster, BA As String) As Boolean
        If strAktuellesProjekt = "" Then Return True
        If Output.Fehler_vorhanden Then Return False
        PreBuild = doBuild(ProjektEinstellungen.PreBuild, Output, "Prebuild", BA)
    End Function
    ''' <summary>
    ''' Same rules as PreBuild, using the post-build list.
    ''' </summary>
    Public Function PostBuild(Output As UCOutputFenster, BA As String) As Boolean
        If strAktuellesProjekt = "" Then Return True
        If Output.Fehler_vorhanden Then Return False
        PostBuild = doBuild(ProjektEinstellungen.PostBuild, Output, "Postbuild", BA)
    End Function

    ''' <summary>
    ''' Only the info column is drawn by hand; other columns use default drawing. A text of just "L"
    ''' draws image 2. Otherwise "T,3,H" is split: image 3 for T and 4 for anything else, then the
    ''' process number 20 pixels right and 2 down, red for H and blue otherwise. Drawing errors are
    ''' ignored.
    ''' </summary>
    Private Sub ListView_DrawSubItem(sender As Object, e As DrawListViewSubItemEventArgs) Handles ListView.DrawSubItem

        Try
            If e.ColumnIndex = 2 Then
                e.DrawBackground()
                Dim P As String = e.SubItem.Text
                If P <> "" Then
                    If P = "L" Then
                        e.Graphics.DrawImage(IL.Images(2), e.Bounds.Location)
                    Else
                        Dim E1() As String = P.Split(New Char() {","c})
                        e.Graphics.DrawImage(IL.Images(If(E1(0) = "T", 3, 4)), e.Bounds.Location)
                        Using B As New SolidBrush(If(E1(2) = "H", Color.Red, Color.Blue))
                        Dim p0 As Point = e.Bounds.Location
                        p0.X += 20
                        p0.Y += 2
                        e.Graphics.DrawString(E1(1), ListView.Font, B, p0)
                        End Using
                    End If
                End If
            Else
                e.DrawDefault = True
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ListView_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles ListView.DrawItem

    End Sub

    Private Sub ListView_DrawColumnHeader(sender As Object, e As DrawListViewColumnHeaderEventArgs) Handles ListView.DrawColumnHeader
        e.DrawDefault = True
    End Sub
    Public Sub ADDMathWorksSimulinkFile()
        Dim F As New OpenFileDialog

        F.Title = "Select a MathWorks Simulink file to add"
        F.Filter = "MathWorks Simulink file (*.rtw)|*.rtw"
        If F.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            AddOther(Path.GetFileName(F.FileName), Path.GetDirectoryName(F.FileName))
        End If

    End Sub
    ''' <summary>
    ''' Actions passed to the listener through ProjectContextClick. Besides menu clicks they report
    ''' the selection of .rtw files (RTW_Selected, RTW_Unselected) and every assignment of the dirty
    ''' flag (Geaendert).
    ''' </summary>
    Public Enum ContextAction
        AddOpenFilesToProject
        SaveAllFilesOfProject
        Open
        SaveProject
        RTW_Selected
        RTW_Unselected
        Geaendert
    End Enum
    ''' <summary>
    ''' Wenn im ContextMenu ein Eintrag gewählt wurde
    ''' </summary>
    Public Event ProjectContextClick(Action As ContextAction)
    ''' <summary>
    ''' Tells the listener whether the selected entry is an .rtw file; no selection or an error
    ''' counts as unselected.
    ''' </summary>
    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged

        Dim S As ClassProjektEintrag = ClassProjektEintrag.SelectedEintrag
        Try
            If S Is Nothing Then RaiseEvent ProjectContextClick(ContextAction.RTW_Unselected) : Exit Sub
            If Path.GetExtension(S.Dateiname).ToUpper = ".RTW" Then
                RaiseEvent ProjectContextClick(ContextAction.RTW_Selected)
            Else
                RaiseEvent ProjectContextClick(ContextAction.RTW_Unselected)
            End If
        Catch ex As Exception
            RaiseEvent ProjectContextClick(ContextAction.RTW_Unselected)
        End Try

    End Sub
End Class
End Namespace
