' Keeps a strip of tab-like buttons in step with the open editor child windows, and retargets the
' status bar, menus, search dialog, parameter scan and to-do list whenever the active child
' changes. It also scans single files or whole projects and holds the save helpers that run before
' compiling. On each child activation, DateiReiter_Erzeugen rebuilds the buttons first and
' MDIHatGewechselt then points the shared tools at the new active editor. A scan deletes stale
' compiler side files, calls the compiler and reads its .ERR or .WRN file into the output window
' through ADbasic_Compiler_Meldungen_Abholen. It parses the .POR file only when that reader
' reports no errors. The form-level fields ParFParScan and ADbasicSearch are shared by all
' children and always follow whichever editor is active.
Imports System.IO
Imports Microsoft.Win32

Imports QWhale.Editor

Imports IPC_ADbasic
Imports AlreVia
Imports System.Runtime.InteropServices
Imports ADbasic6.theAdwinDllWrapper
Imports QWhale.Common
Imports QWhale.Syntax

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by every editor window: MDIHatGewechselt recomputes parameter usage for the active
    ''' editor with it, and both scan functions feed it the .POR files.
    ''' </summary>
    Public ParFParScan As New ClassParFParScan
    Public clADwinTimer As New ClassADwinTimer(Me)
    Public frmLizenz As New FLizenz     'Hat sich fasst aufgedrängt.
    ''' <summary>
    ''' Field initializers run before the constructor body and InitializeComponent, so these hold
    ''' the form's default location and size, not the designer values.
    ''' </summary>
    Public LastLocation As New System.Drawing.Point(Me.Location.X, Me.Location.Y)
    Public LastSize As New System.Drawing.Size(Me.Size.Width, Me.Size.Height)
    Public ADbasicSearch As New ADbasicSearchDialog
    Private m_ChildFormNumber As Integer = 0


    ''' <summary>
    ''' Loads the stored "Project" entries into the recent-projects menu, then hooks
    ''' OpenRecentProject to every item now in the drop-down so that clicking one opens it.
    ''' </summary>
    Private Sub GetRecentProjects()
        Dim F = New ClassRecentFiles(RecentProjectsToolStripMenuItem, "Project")
        F.ReadValues()

        For Each s As ToolStripMenuItem In RecentProjectsToolStripMenuItem.DropDownItems
            AddHandler s.Click, AddressOf OpenRecentProject
        Next
    End Sub

    ''' <summary>
    ''' Stores the given file name under the "Project" key through ClassRecentFiles, then hooks
    ''' OpenRecentProject to each drop-down item again so the current entries respond to clicks.
    ''' </summary>
    Public Sub AddRecentProjectsEntry(ByVal Dateiname As String)
        Dim F = New ClassRecentFiles(RecentProjectsToolStripMenuItem, "Project")
        F.WriteValues(Dateiname)

        For Each s As ToolStripMenuItem In RecentProjectsToolStripMenuItem.DropDownItems
            AddHandler s.Click, AddressOf OpenRecentProject
        Next
    End Sub


    ''' <summary>
    ''' Runs three passes over the buttons: drop stale ones, add missing ones, then set the checked
    ''' state; the checked button is then moved into view.
    ''' </summary>
    Private Sub DateiReiter_Erzeugen()
        Dim EF As FEditorFenster


        ' Walks backwards because removing an item while indexing forward would shift the later
        ' items down and skip one; every button whose editor is gone, disposing or hidden is
        ' removed and disposed.
        For i As Integer = ToolStripDateien.Items.Count - 1 To 0 Step -1
            Dim B = DirectCast(ToolStripDateien.Items.Item(i), ClassExToolSTripButton)
            If B.Editorfenster Is Nothing OrElse B.Editorfenster.Disposing OrElse B.Editorfenster.Visible = False Then
                ToolStripDateien.Items.Remove(B)
                B.Dispose()
            End If
        Next


        ' Adds a button for each visible, non-disposing child that has none yet; an exception for
        ' one child is swallowed so the remaining children are still handled.
        For Each EF In Me.MdiChildren
            Try
                If EF.Disposing = False AndAlso EF.Visible = True Then
                    Dim Eintragfehlt As Boolean = True
                    Dim B As ClassExToolSTripButton
                    ' Matches by reference identity, so a button belongs to exactly the window
                    ' object it was created for.
                    For Each B In ToolStripDateien.Items
                        If B.Editorfenster Is EF Then
                            Eintragfehlt = False
                            Exit For
                        End If
                    Next
                    If Eintragfehlt = True Then
                        B = New ClassExToolSTripButton(EF)
                        If EF Is Me.ActiveMdiChild Then
                            B.Checked = True
                        End If
                        ' Switching is bound to MouseUp and handled in Child_Wechsel_Click;
                        ' project membership is computed only when the button is first created.
                        AddHandler B.MouseUp, AddressOf Child_Wechsel_Click
                        ToolStripDateien.Items.Add(B)
                        EF.imProjekt = FProject.IstDieDateiImProjekt(EF.DateiInfo.DateiNameMitPfad())
                    End If
                End If
            Catch e As Exception

            End Try
        Next

        ' Resets every button so that only the one whose window is the active child stays checked,
        ' and refreshes each caption.
        For Each Para As ClassExToolSTripButton In ToolStripDateien.Items
            Para.Checked = Para.Editorfenster Is Me.ActiveMdiChild
            Para.Update_ReiterText()
        Next


        'Geöffnete Datei ganz nach links schieben
        For Each Para As ClassExToolSTripButton In ToolStripDateien.Items
            ' At most one button is checked after the previous pass, so the loop exits at the
            ' first hit; if that button has overflowed into the drop-down, it moves to index 0 so
            ' it becomes visible.
            If Para.Checked = True Then
                If Para.IsOnDropDown Then
                    'Wenn es ist eins Weiter links geht es nicht, nach ganz vorne setzen
                    ToolStripDateien.Items.Remove(Para)
                    ToolStripDateien.Items.Insert(0, Para)
                End If
                Exit For
            End If
        Next

        ' Refreshes the header, editor toolbar and file menus for the new set of windows.
        Update_HeadStatus()
        Editor_Toolbar_einstellen()
        FileMenusEinstellen()
    End Sub

    ''' <summary>
    ''' Re-targets every per-window tool at the active child; all branches also handle the case
    ''' where no child is active.
    ''' </summary>
    Private Sub MDIHatGewechselt()
        Update_HeadStatus()
        Statusbar_Einstellen()
        Editor_Toolbar_einstellen()
        BuildMenusEinstellen()
        OptionsMenusEinstellen()
        WindowEinstellen()

        ' Passes Nothing when no child is active; otherwise parameter usage is recomputed for the
        ' active editor into the detail list, and the scan button is enabled only while a child
        ' exists.
        ParFParScan.Benutzung_Berechnen(If(Me.ActiveMdiChild Is Nothing, Nothing, Me.ActiveMdiEditorFenster), FPar, False, UcAusgaben.ParameterScan.LVDetails)
        FPar.Scanbutton_enablen(Not (Me.ActiveMdiChild Is Nothing))
        FProject.Select_Eintrag(Me.ActiveMdiEditorFenster)

        ' Closes the search dialogs of inactive editors so that only the active editor's dialog
        ' can stay open.
        For Each EF As FEditorFenster In Me.MdiChildren
            If Not EF Is Me.ActiveMdiChild AndAlso EF.SyntaxEdit.SearchDialog.Visible Then
                EF.SyntaxEdit.SearchDialog.Close()
            End If
        Next

        ' The single shared search dialog always works on the active editor's SyntaxEdit, or on
        ' Nothing when no child is open.
        If Me.ActiveMdiChild IsNot Nothing Then
            ADbasicSearch.NeuesEditFenster(Me.ActiveMdiEditorFenster.SyntaxEdit)
        Else
            ADbasicSearch.NeuesEditFenster(Nothing)
        End If

        ' Only the active editor's parser is subscribed to NeueToDoListe, and every other parser
        ' is unsubscribed, so the to-do window follows a single source.
        For Each F As FEditorFenster In Me.MdiChildren
            'Neue TodoListe
            If Me.ActiveMdiChild Is F Then
                AddHandler F.Parser.NeueToDoListe, AddressOf UcAusgaben.ToDoFenster.NeueToDoListe
            Else
                RemoveHandler F.Parser.NeueToDoListe, AddressOf UcAusgaben.ToDoFenster.NeueToDoListe
            End If
        Next

        ' Fills the to-do list from the active editor's parser right away, or empties it when the
        ' active child is not an editor window.
        If TypeOf(Me.ActiveMdiChild) Is FEditorFenster Then
            UcAusgaben.ToDoFenster.UpdateListe(Me.ActiveMdiEditorFenster.SyntaxEdit.ADwinParser)
        Else
            UcAusgaben.ToDoFenster.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Activates and focuses the editor behind the clicked button, unless that window is being
    ''' disposed.
    ''' </summary>
    Private Sub Child_Wechsel_Click(sender As Object, e As MouseEventArgs)
        Dim TSB = DirectCast(sender, ClassExToolSTripButton)
        If TSB.Editorfenster.Disposing = False Then
            Me.ActivateMdiChild(TSB.Editorfenster)
            DirectCast(sender, ClassExToolSTripButton).Editorfenster.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Raised when a child gains activation and also when the active child goes away, so
    ''' ActiveMdiChild may be Nothing here; the buttons are rebuilt before the tools are retargeted.
    ''' </summary>
    Private Sub FHauptform_MdiChildActivate(sender As Object, e As EventArgs) Handles Me.MdiChildActivate
        DateiReiter_Erzeugen()
        MDIHatGewechselt()
    End Sub

    ''' <summary>
    ''' Editor positions are zero-based, so both are shifted by one: a position of X=4, Y=9 shows "
    ''' Ln 10, Col 5".
    ''' </summary>
    Private Sub Statusbar_Einstellen()
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim EF = Me.ActiveMdiEditorFenster
            TSSLPos.Text = " Ln " & (EF.SyntaxEdit.Position.Y + 1).ToString & ", Col " & (EF.SyntaxEdit.Position.X + 1).ToString
        Else
            TSSLPos.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' State is a flag set: AND with a mask that compares unequal to None means at least one of the
    ''' masked bits is set. A change carrying only PositionChanged updates the status bar but not
    ''' the toolbar.
    ''' </summary>
    Private Sub SyntaxEdit_SourceStateChanged(sender As Object, e As NotifyEventArgs)
        If Not ((e.State And NotifyStates.PositionChanged) = NotifyStates.None) Then
            Statusbar_Einstellen()
        End If

        If Not ((e.State And (NotifyStates.FileChanged Or NotifyStates.ReadONLYChanged)) = NotifyStates.None) Then
            Editor_Toolbar_einstellen()
        End If
    End Sub

    ''' <summary>
    ''' Always sets the parser's target system to the TiCo values of both enumerations.
    ''' </summary>
    Private Sub SetzeEditorADwinSystem()
        AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.TiCo, classSystemStruktur.eSystem.TiCo)

    End Sub

    ''' <summary>
    ''' Scales the status label and text box sizes and the image scaling sizes of the strips and
    ''' menus by DPIFaktor; it needs the controls, so it runs after InitializeComponent.
    ''' </summary>
    Private Sub Groessen_an_DPIFaktor_anpassen()
        Mit_DPIFaktor_umrechnen(ToolStripTextBoxProcessDelay.Size)
        Mit_DPIFaktor_umrechnen(ToolStripStatusLabelBusy.Size)
        Mit_DPIFaktor_umrechnen(ToolStripStatusLabelPM.Size)
        Mit_DPIFaktor_umrechnen(ToolStripStatusLabelEM.Size)
        Mit_DPIFaktor_umrechnen(ToolStripStatusLabelDM.Size)
        Mit_DPIFaktor_umrechnen(ToolStripStatusLabelDX.Size)
        Mit_DPIFaktor_umrechnen(TSSLPos.Size)

        Mit_DPIFaktor_umrechnen_beide(ToolStripStandard.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(ToolStripEditor.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(ToolStripDateien.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(MenuStrip.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(ContextMenuEditor.ImageScalingSize)

    End Sub

    Public Sub New()
        'Wurde von mir eingefügt.
        Using G As System.Drawing.Graphics = Me.CreateGraphics
            ' 96 dpi is the standard 100% scale, so a 144 dpi screen gives DPIFaktor 1.5; it is
            ' computed before InitializeComponent so the factor is ready for
            ' Groessen_an_DPIFaktor_anpassen.
            DPIFaktor = G.DpiX / 96
        End Using
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        Groessen_an_DPIFaktor_anpassen()

        ' Fügen Sie Initialisierungsaktionen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = "TiCoBasic"
        ' Hidden start or RTF export-and-exit keeps the form invisible and minimized; otherwise it
        ' appears in the taskbar.
        If Unsichtbar_Starten = False And RTF_Export_und_exit = False Then
            Me.ShowInTaskbar = True
        Else
            Me.Visible = False
            Me.WindowState = FormWindowState.Minimized
        End If


    End Sub


    ''' <summary>
    ''' Closes all open editors before loading, then clears parameter usages and output, and updates
    ''' menus and compiler options for the new project.
    ''' </summary>
    Public Sub OpenProjectFile(ByVal strFileName As String)
        For Each EF As FEditorFenster In Me.MdiChildren
            EF.Close()
        Next
        FProject.LadeProjekt(Me, strFileName)

        Alle_Par_FPAr_Benutzungen_Loeschen()
        UcAusgaben.OutputFenster.ZeilenLoeschen()
        ProjectMenusEinstellen()
        Geaenderte_CompilerOptions_setzen()

        ' If an editor is active after loading, its text is reparsed under the new project
        ' settings.
        If Me.ActiveMdiChild IsNot Nothing Then
            Me.ActiveMdiEditorFenster.Parser.ReparseText()
        End If

    End Sub

    ''' <summary>
    ''' Only buttons get the MouseEnter hook, so hovering one shows its text in the status label;
    ''' ToolStrip_MouseLeave clears it again for the whole strip.
    ''' </summary>
    Private Sub ToolStrip_ItemAdded(sender As Object, e As ToolStripItemEventArgs) _
                               Handles ToolStripStandard.ItemAdded, ToolStripEditor.ItemAdded

        'Wenn der Mauszeiger den Button ToolStripItem_MouseEnter, zeige Info in Statusleiste
        If TypeOf (e.Item) Is ToolStripButton Then
            AddHandler e.Item.MouseEnter, AddressOf ToolStripButton_MouseEnter
        End If
    End Sub


    Private Sub ToolStrip_MouseLeave(sender As Object, e As EventArgs) Handles ToolStripStandard.MouseLeave, ToolStripEditor.MouseLeave
        'Info in Statusleiste wieder löschen
        ToolStripStatusLabel.Text = ""
    End Sub

    Private Sub ToolStripButton_MouseEnter(sender As Object, e As EventArgs)
        ' Strips the mnemonic markers, so "&Save" shows as "Save".
        If DirectCast(sender, ToolStripItem).Text IsNot Nothing Then ToolStripStatusLabel.Text = DirectCast(sender, ToolStripItem).Text.Replace("&", "")
    End Sub


    ''' <summary>
    ''' Deletes the four side files with the same base name, for example C:\P\a.bas gives
    ''' C:\P\a.ERR, .WRN, .POR and .ASM. A missing file does not throw, but any other exception ends
    ''' the remaining deletions silently.
    ''' </summary>
    Public Sub ADbasic_Zusatzdateien_Loeschen(ByVal ADBasicDatei As String)
        Try
            File.Delete(Path.ChangeExtension(ADBasicDatei, ".ERR"))
            File.Delete(Path.ChangeExtension(ADBasicDatei, ".WRN"))
            File.Delete(Path.ChangeExtension(ADBasicDatei, ".POR"))
            File.Delete(Path.ChangeExtension(ADBasicDatei, ".ASM"))
        Catch e As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Echoes the compiler's collected lines into the output window; Nothing or an empty list
    ''' writes nothing.
    ''' </summary>
    Private Sub Compilertext_ausgeben(ByVal Compilertext As List(Of String))
        If Compilertext Is Nothing = False Then
            If Compilertext.Count > 0 Then
                For Each s As String In Compilertext
                    UcAusgaben.OutputFenster.NeueZeile(s, False, True)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True when an .ERR file was read and False when a .WRN file was read. If neither
    ''' opens, the outer Catch decides from Fehler_vorhanden and writes "0 Errors, 0 Warnings" when
    ''' there are none.
    ''' </summary>
    Public Function ADbasic_Compiler_Meldungen_Abholen(ByVal ADBasicBinDatei As String,
                                                       ByVal ADBasicBasDatei As String,
                                                       ByVal Compilertext As List(Of String),
                                                       Optional ByVal Originaldateiname As String = "") As Boolean

        Try
            'Lies die WRN- oder ERR-Datei um die Fehler anzuzeigen.
            Dim Pfad As String = Path.GetDirectoryName(ADBasicBasDatei)
            Dim EinzeilenText, Dateiname As String
            Dim Reader As StreamReader
            Dim IsERR As Boolean
            Try
                ' The .ERR file is tried first; if opening it throws, the .WRN file is tried, and
                ' if that also throws, control goes to the outer Catch. Both are read as
                ' ISO-8859-1.
                Reader = New StreamReader(Path.ChangeExtension(ADBasicBinDatei, ".ERR"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                IsERR = True
            Catch ex As Exception
                Reader = New StreamReader(Path.ChangeExtension(ADBasicBinDatei, ".WRN"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                IsERR = False
            End Try

            EinzeilenText = Reader.ReadLine
            While EinzeilenText IsNot Nothing
                ' With a display name given, the first case-insensitive occurrence of the .bas
                ' path in the line is replaced by that name, so "c:\p\A.BAS" inside a message
                ' becomes, for example, "Main".
                If Originaldateiname <> "" Then
                    Dim pos As Integer = EinzeilenText.ToUpper.IndexOf(ADBasicBasDatei.ToUpper)
                    If pos >= 0 Then
                        EinzeilenText = EinzeilenText.Remove(pos, ADBasicBasDatei.Length)
                        EinzeilenText = EinzeilenText.Insert(pos, Originaldateiname)
                    End If
                End If

                ' For an .INC file given relatively (starting with "."), the name is expanded
                ' against the .bas file's folder when a line number can be parsed: Pfad "C:\P" and
                ' ".\lib\x.inc" give "C:\P\lib\x.inc". For the project scan Pfad is empty, so the
                ' current directory is used.
                Dateiname = UcAusgaben.OutputFenster.FehlerzeilenDatei(EinzeilenText)
                'Jetzt können wir unterscheiden ob eine Datei error geworfen wurde welche nicht der editierten Datei entspricht
                'Dann muss die Fehlermeldung transformiert werden, so dass wir wieder auf die richtige Datei verweisen.
                If Path.GetExtension(Dateiname).ToUpper = ".INC" Then
                    If Dateiname(0) = "." Then      'ist kein volles Verzeichnis angegeben?
                        'Speziell für include Dateien muss eine Konversion stattfinden, damit die Datei in dem
                        'Ordner liegen kann in der die Inc Datei liegt.
                        If UcAusgaben.OutputFenster.FehlerzeilenNummer(EinzeilenText) Then
                            Dim komplettes_Verzeichniss As String = Path.GetFullPath(Path.Combine(Pfad, Dateiname))
                            EinzeilenText = EinzeilenText.Replace(Dateiname, komplettes_Verzeichniss)
                        End If
                    End If
                End If


                UcAusgaben.OutputFenster.NeueZeile(EinzeilenText, False, True)
                EinzeilenText = Reader.ReadLine
            End While
            Reader.Close()

            'Neu: 1.5.1
            If UcAusgaben.OutputFenster.FehlerOderWarnungen_vorhanden() Then
                If FSettings.rbDeutsch.Checked Then
                    UcAusgaben.OutputFenster.NeueZeile("Mehr Hilfe: Markieren Sie eine Fehler/Warnungs-Zeile und drücken F1 oder wählen Sie ""Hilfe"" im Kontextmenü.", False, True)
                Else
                    UcAusgaben.OutputFenster.NeueZeile("Get more help: Select an error/warning line and press F1 or select ""Help"" in the context menu.", False, True)
                End If
            End If


            ' The compiler's own text always follows the file messages, on success and in the
            ' Catch path alike.
            Compilertext_ausgeben(Compilertext)
            Return IsERR
        Catch
            Compilertext_ausgeben(Compilertext)

            If UcAusgaben.OutputFenster.Fehler_vorhanden() = False Then
                UcAusgaben.OutputFenster.NeueZeile("0 Errors, 0 Warnings", False, True)
                Return False
            Else
                Return True
            End If
        Finally
            ' Runs on every exit path and brings the output window forward only when errors are
            ' present.
            If UcAusgaben.OutputFenster.Fehler_vorhanden() Then
                UcAusgaben.BringeDasOutPutFensterInDenVordergrund()
            End If
        End Try
    End Function

    Public Sub CompilerOutput_Loeschen()
        UcAusgaben.OutputFenster.ZeilenLoeschen()
    End Sub

    ''' <summary>
    ''' Needs a saved project (non-blank name); otherwise it shows an info dialog and returns False.
    ''' The whole list compiles under the base name "Scan", so the messages are read from Scan.ERR
    ''' or Scan.WRN.
    ''' </summary>
    Private Function ProjektDateienScannen(ByVal TiCoScanListe As List(Of ClassTiCoScan)) As Boolean
        'Scan geht auch wenn parallel etwas kompiliert wird.
        Dim ScanOK As Boolean = False
        If FProject.AktuellesProjekt.Trim = "" Then
            InfoDialog(eInfo.Please_Save_Project_File)
            Return False
        End If

        UcAusgaben.OutputFenster.NeueZeile("Scan: Project", True, True)
        UcAusgaben.OutputFenster.Refresh()

        ' Old side files for every listed file and for "Scan" are removed first, so stale .ERR or
        ' .POR files cannot be mistaken for this run's output.
        AlleFehler_Loeschen(False)
        'BAS- ASM- und Compiler Zusatzdateien löschen
        For Each Datei As ClassTiCoScan In TiCoScanListe
            ADbasic_Zusatzdateien_Loeschen(Datei.Dateiname)
        Next
        ADbasic_Zusatzdateien_Loeschen("Scan")


        Dim Compilertext As New List(Of String)
        'Das Compilieren kann ruhig parallel durchgeführt werden.
        'Der Compiler braucht eh serielle Daten.
        'Der Flaschenhals ist also die serielle Schnittstelle oder TCP/Ethernet verbindung
        ''Der Compiler kann bereits Übersetzt, während des senden.
        Call FCompiler.TiCoBasic_Comiler_aufrufen_Projektscan(TiCoScanListe, Compilertext, "Scan")

        ' Each file's .POR is parsed, marked as project files, only when the reader reports no
        ' errors; otherwise ScanOK stays False.
        If ADbasic_Compiler_Meldungen_Abholen("Scan", "Scan", Compilertext) = False Then
            'Falls keine Fehler vefunden wurden, parse POR und COF
            For Each Datei As ClassTiCoScan In TiCoScanListe
                ParFParScan.Parse(Path.ChangeExtension(Datei.Dateiname, ".POR"), True, "")
            Next
            ScanOK = True
        Else
            ScanOK = False
        End If

        'BAS- ASM- und Compiler Zusatzdateien löschen
        For Each Datei As ClassTiCoScan In TiCoScanListe
            ADbasic_Zusatzdateien_Loeschen(Datei.Dateiname)
        Next
        ADbasic_Zusatzdateien_Loeschen("Scan")

        Return ScanOK
    End Function

    ''' <summary>
    ''' Scans one editor window. Messages show Anzeigename in place of the full path, and a
    ''' successful scan parses the .POR with the given imProjekt flag and Originalname.
    ''' </summary>
    Private Function BinDateiScannen(ByVal Fenster As FEditorFenster,
                                     ByVal imProjekt As Boolean,
                                     ByVal Anzeigename As String,
                                     Optional ByVal Originalname As String = "") As Boolean

        'Scan geht auch wenn parallel etwas kompiliert wird.

        Dim ScanOK As Boolean = False
        UcAusgaben.OutputFenster.NeueZeile("Scan: " + Anzeigename, True, True)
        UcAusgaben.OutputFenster.Refresh()

        AlleFehler_Loeschen(False)
        Call ADbasic_Zusatzdateien_Loeschen(Fenster.DateiInfo.DateiNameMitPfad)
        Dim Compilertext As New List(Of String)
        ' The path is captured before compiling and reused for reading messages, parsing and the
        ' final cleanup.
        Dim DateiName As String = Fenster.DateiInfo.DateiNameMitPfad
        Call FCompiler.TiCoBasic_Comiler_aufrufen(Fenster, Compilertext, True, FHauptform.eTypErstellung.Scan, "")

        If ADbasic_Compiler_Meldungen_Abholen(DateiName, DateiName, Compilertext, Anzeigename) = False Then
            'Falls keine Fehler vefunden wurden, parse POR und COF
            ParFParScan.Parse(Path.ChangeExtension(DateiName, ".POR"), imProjekt, Originalname)
            ScanOK = True
        Else
            ScanOK = False
        End If
        Call ADbasic_Zusatzdateien_Loeschen(DateiName)

        Return ScanOK

    End Function

    ''' <summary>
    ''' Looks at visible BAS and LIB windows. A file changed on disk prompts reload, save or cancel;
    ''' a file modified only in the editor is saved without asking if it belongs to the project, and
    ''' left alone otherwise.
    ''' </summary>
    Public Function Geaenderte_BAS_Projektdateien_Speichern() As Boolean
        Dim SpeichernOK As Boolean = True
        For Each EF As FEditorFenster In Me.MdiChildren
            If EF.Visible Then
                If EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Or _
                EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    If EF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        Select Case FDateiGeaendertDialog.Anzeigen(EF.DateiInfo.DateiNameMitPfad)
                            Case FDateiGeaendertDialog.eReturnwert.Laden
                                EF.DateiInfo.Datei_Laden(EF.DateiInfo.DateiNameMitPfad, False)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern
                                If Speichern(EF) = False Then
                                    ' A failed save or a cancel only marks the result False; the
                                    ' loop still handles the remaining windows.
                                    SpeichernOK = False
                                End If
                            Case FDateiGeaendertDialog.eReturnwert.Abbrechen
                                SpeichernOK = False
                        End Select
                    ElseIf EF.DateiInfo.Geaendert Then
                        If FProject.IstDieDateiImProjekt(EF.DateiInfo.DateiNameMitPfad) Then
                            If Speichern(EF) = False Then
                                SpeichernOK = False
                            End If
                        End If
                    End If
                End If
            End If
        Next

        Return SpeichernOK

    End Function

    ''' <summary>
    ''' Returns True for a hidden window, after a reload, or when nothing needs saving. A file that
    ''' was never saved (empty Pfad) is always passed to Speichern.
    ''' </summary>
    Public Function Geaenderte_Bas_Datei_Speichern(ByVal EF As FEditorFenster) As Boolean
        If EF.Visible = True Then
            If EF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                Select Case FDateiGeaendertDialog.Anzeigen(EF.DateiInfo.DateiNameMitPfad)
                    Case FDateiGeaendertDialog.eReturnwert.Laden
                        EF.DateiInfo.Datei_Laden(EF.DateiInfo.DateiNameMitPfad, False)
                        Return True
                    Case FDateiGeaendertDialog.eReturnwert.Speichern
                        Return Speichern(EF)
                    Case FDateiGeaendertDialog.eReturnwert.Abbrechen
                        Return False
                End Select
            End If
            If EF.DateiInfo.Geaendert Or EF.DateiInfo.Pfad = "" Then
                Return Speichern(EF)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Saves the project only when it changed and has entries; the result is always True, so
    ''' callers never stop here.
    ''' </summary>
    Public Function Geaendertes_Projekt_Speichern() As Boolean
        If FProject.ProjektWurdeGeaendert AndAlso FProject.ClassProjektEintrag.ProjektEintraege.Count > 0 Then
            ActionFileSaveProject.Execute()
        End If
        Return True
    End Function

    ''' <summary>
    ''' Same disk-change handling for INC windows, but an in-editor change asks the user first.
    ''' Cancel just skips the file, and Speichern results are ignored.
    ''' </summary>
    Public Sub Geaenderte_Includes_Speichern()
        For Each EF As FEditorFenster In Me.MdiChildren
            If EF.Visible Then
                If EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then
                    If EF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        Select Case FDateiGeaendertDialog.Anzeigen(EF.DateiInfo.DateiNameMitPfad)
                            Case FDateiGeaendertDialog.eReturnwert.Laden
                                EF.DateiInfo.Datei_Laden(EF.DateiInfo.DateiNameMitPfad, False)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern
                                Speichern(EF)
                        End Select
                    ElseIf EF.SyntaxEdit.Modified Then
                        If FrageDialog(eFrage.Speichere_Aenderungen_unter_YN, EF.DateiInfo.Dateiname) = Windows.Forms.DialogResult.Yes Then
                            Speichern(EF)
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Puts unsaved INC edits on disk so a scan sees them. Each existing file is first copied to
    ''' name+".sav", so C:\P\x.inc becomes C:\P\x.inc.sav, and any older backup is deleted first.
    ''' </summary>
    Private Function Geaenderte_Inc_Dateien_Fuers_Scannen_zwischenSpeichern(ByVal Operationen As ClassDateiOperationen) As Boolean
        For Each EF As FEditorFenster In Me.MdiChildren
            If EF.Visible Then
                If EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC AndAlso _
                     EF.SyntaxEdit.Modified AndAlso FileExists(EF.DateiInfo.DateiNameMitPfad) Then
                    Dim TempDateiname As String = EF.DateiInfo.DateiNameMitPfad & ".sav"
                    Dim Originaldateiname As String = EF.DateiInfo.DateiNameMitPfad
                    If FileExists(TempDateiname) Then
                        System.IO.File.Delete(TempDateiname)
                    End If
                    System.IO.File.Copy(Originaldateiname, TempDateiname)
                    ' The restore steps are queued once the backup exists, so they exist even
                    ' if the delete or save below fails.
                    Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, Originaldateiname, "")
                    ' The queued order restores the file: delete the edited original, copy the
                    ' backup back, then remove the backup.
                    Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Kopieren, TempDateiname, Originaldateiname)
                    Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, TempDateiname, "")


                    System.IO.File.Delete(Originaldateiname)
                    ' Writes the editor content to the original path; the first failed save
                    ' returns False and leaves the operations already queued in place.
                    If EF.Datei_SpeichernAls(Originaldateiname, EF.DateiInfo.DateiTyp, False) = False Then
                        Return False
                    End If
                End If
            End If
        Next
        Return True

    End Function

    ''' <summary>
    ''' Clears all recorded parameter usages and redraws the parameter grid so it shows the cleared
    ''' state.
    ''' </summary>
    Private Sub Parameter_Unscan()
        Alle_Par_FPAr_Benutzungen_Loeschen()
        FPar.DgvParameter.Refresh()
    End Sub

End Class

End Namespace
