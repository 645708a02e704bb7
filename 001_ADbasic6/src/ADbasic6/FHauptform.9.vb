' Part of the main MDI form: it tracks editor windows, keeps the status bar and toolbar sizes
' current, saves changed files, and runs the compiler in scan mode to collect parameter usage. A
' scan starts in Parameter_Scannen and passes through the include swap, which queues restore steps
' in a ClassDateiOperationen. It then reaches BinDateiScannen, which clears old side files, calls
' the compiler, reads .ERR or .WRN through ADbasic_Compiler_Meldungen_Abholen and parses the .POR
' into ParFParScan. The output window, ParFParScan and the MdiChildren collection are the shared
' state. The queued file operations run only after usage has been computed, so the compiler sees
' the editor text and the disk is restored afterwards.
Imports System.Windows.Forms
Imports System.IO
Imports QWhale.Editor
Imports QWhale.Common

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form

#Region "Globale Variablen"
    'Globale Deklarationen
    Public ParFParScan As New ClassParFParScan
    ''' <summary>
    ''' The timer object receives this form during field initialization, which runs before the body
    ''' of New.
    ''' </summary>
    Public clADwinTimer As New ClassADwinTimer(Me)

    'Dialoge
    Public frmLizenz As New FLizenz

    'Last Window Position und Size
    Public LastLocation As Point = Me.Location
    ''' <summary>
    ''' Both values are read during field initialization, before InitializeComponent runs in New, so
    ''' they hold the form's initial Location and Size and not the designer values.
    ''' </summary>
    Public LastSize As Size = Me.Size

    'ADbasic6-Suche
    Public ADbasicSearch As New ADbasicSearchDialog

    'Steuerelemente

#End Region

#Region "Mehrere Fenster verwalten"
    Private m_ChildFormNumber As Integer = 0
    ''' <summary>
    ''' Editor windows ordered most recently activated first; Remember_Recent_ACtivated_MDIs keeps
    ''' each window in it at most once.
    ''' </summary>
    Private recentActivatedMdis As New List(Of FEditorFenster)

    Private Sub Remember_Recent_ACtivated_MDIs()
        ' Removing and reinserting at index 0 keeps the list free of duplicates: with windows [B,
        ' A, C], activating C gives [C, B, A]. Children that are not FEditorFenster are never
        ' recorded.
        If Me.ActiveMdiChild IsNot Nothing And TypeOf Me.ActiveMdiChild Is FEditorFenster Then
            recentActivatedMdis.Remove(Me.ActiveMdiChild)
            recentActivatedMdis.Insert(0, Me.ActiveMdiChild)
        End If
    End Sub

    ''' <summary>
    ''' On every child activation the file tabs are rebuilt first, then the change handler runs, and
    ''' only then is the new window recorded as most recent.
    ''' </summary>
    Private Sub FHauptform_MdiChildActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MdiChildActivate
        DateiReiter_Erzeugen()
        MDIHatGewechselt()
        Remember_Recent_ACtivated_MDIs()
    End Sub


    Private Sub Statusbar_Einstellen()
        If Me.ActiveMdiChild IsNot Nothing Then
            ' Positionsanzeige unten rechs
            Dim ActiveEF As FEditorFenster = Me.ActiveMdiEditorFenster
            ' SyntaxEdit.Position is zero-based while the status bar shows one-based values: a
            ' caret at X 4, Y 0 reads " Ln 1, Col 5".
            TSSLPos.Text = " Ln " & (ActiveEF.SyntaxEdit.Position.Y + 1).ToString & ", Col " & (ActiveEF.SyntaxEdit.Position.X + 1).ToString
        Else
            TSSLPos.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' This has no Handles clause, so it only reacts where AddHandler attaches it to an editor.
    ''' </summary>
    Private Sub SyntaxEdit_SourceStateChanged(sender As Object, e As NotifyEventArgs)
        ' Bit 1 of the notified state refreshes the caret position, and any bit of the 65544 mask
        ' refreshes the editor toolbar; both tests can fire for one notification.
        If (CInt(e.State) And 1) > 0 Then Statusbar_Einstellen()
        If (CInt(e.State) And 65544) > 0 Then Editor_Toolbar_einstellen()
    End Sub

    ''' <summary>
    ''' Maps the compiler options, a processor number plus a system family, onto a system value and
    ''' passes it with the family to AdwinParser.ADwinSystem.
    ''' </summary>
    Private Sub SetzeEditorADwinSystem()

        Dim System As classSystemStruktur.eSystem
        ' Processors 11 and 12 also need the system family to pick a variant. For 12 with a family
        ' other than ProII or GoldIII, and for 3, 6, 7 or any unlisted number, System keeps the
        ' enum's zero default.
        Select Case FCompilerOptions.intProcessor
            Case 2 : System = classSystemStruktur.eSystem.T2
            Case 4 : System = classSystemStruktur.eSystem.T4
            Case 5 : System = classSystemStruktur.eSystem.T5
            Case 8 : System = classSystemStruktur.eSystem.T8
            Case 9 : System = classSystemStruktur.eSystem.T9
            Case 10 : System = classSystemStruktur.eSystem.T10
            Case 11 : Select Case FCompilerOptions.ADwinSystem
                    Case FCompilerOptions.eADwinSystem.GoldII : System = classSystemStruktur.eSystem.Gold_T11
                    Case FCompilerOptions.eADwinSystem.Pro, FCompilerOptions.eADwinSystem.ProII : System = classSystemStruktur.eSystem.Pro_T11
                    Case Else : System = classSystemStruktur.eSystem.T11
                End Select
            Case 12 : Select Case FCompilerOptions.ADwinSystem
                    Case FCompilerOptions.eADwinSystem.ProII : System = classSystemStruktur.eSystem.Pro_T12
                    Case FCompilerOptions.eADwinSystem.GoldIII : System = classSystemStruktur.eSystem.Gold_T12
                End Select
            Case 121 : System = classSystemStruktur.eSystem.T121
            Case 3
            Case 6
            Case 7
        End Select


        ' The family is translated separately: ProII and Pro both map to the parser's Pro, and
        ' Card maps to Karte. For a family not listed here the parser is not called at all, so its
        ' previous setting stays.
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.GoldII, System)
            Case FCompilerOptions.eADwinSystem.GoldIII : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.GoldIII, System)
            Case FCompilerOptions.eADwinSystem.ProII : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.Pro, System)
            Case FCompilerOptions.eADwinSystem.Pro : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.Pro, System)
            Case FCompilerOptions.eADwinSystem.Gold : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.Gold, System)
            Case FCompilerOptions.eADwinSystem.L16 : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.L16, System)
            Case FCompilerOptions.eADwinSystem.Card : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.Karte, System)
            Case FCompilerOptions.eADwinSystem.X : AdwinParser.ADwinSystem(AdwinParser.eAdwinSystem.X, System)
        End Select

    End Sub

#End Region

#Region "Toolbars und mdi anpassen"

    ''' <summary>
    ''' Scales the fixed widths of the status labels and the image sizes of the toolbars and menus
    ''' by DPIFaktor. It needs the controls that InitializeComponent creates, so New calls it
    ''' afterwards.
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
#End Region

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        Using g As System.Drawing.Graphics = Me.CreateGraphics
            ' DPIFaktor is the ratio to the 96 dpi baseline: 144 dpi gives 1.5 and 96 dpi gives
            ' 1.0. It is measured before InitializeComponent so that the scaling step after it can
            ' use the value.
            DPIFaktor = g.DpiX / 96
        End Using
        FormCallTree = New FCallTree()
        InitializeComponent()
        Groessen_an_DPIFaktor_anpassen()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If Unsichtbar_Starten = False And _
           RTF_Export_und_exit = False Then
            ' A normal start shows a taskbar entry; the invisible-start and RTF-export modes keep
            ' the form hidden and minimized instead.
            Me.ShowInTaskbar = True
        Else
            Me.Visible = False
            Me.WindowState = FormWindowState.Minimized
        End If
    End Sub

    ' openProzekt ist hier global.
    Public Sub OpenProjectFile(ByVal strFileName As String)

        ' Close all Bas Files
        For Each Fenster As FEditorFenster In Me.MdiChildren
            ' Every open editor window is closed before the new project is loaded.
            Fenster.Close()
        Next

        ' After loading, old Par/FPar usages and output lines are cleared and the menus follow the
        ' project. The reparse of the active window comes last, after the project's compiler
        ' options have been applied.
        FProject.LadeProjekt(Me, strFileName)
        Alle_Par_FPAr_Benutzungen_Loeschen()
        UcAusgaben.OutputFenster.ZeilenLoeschen()
        ProjectMenusEinstellen()
        Geaenderte_CompilerOptions_setzen()
        If Me.ActiveMdiChild IsNot Nothing Then Me.ActiveMdiEditorFenster.Parser.ReparseText()
    End Sub

    Private Sub ToolStrip_ItemAdded(ByVal sender As Object, ByVal e As ToolStripItemEventArgs) Handles ToolStripStandard.ItemAdded, ToolStripEditor.ItemAdded
        If TypeOf e.Item Is ToolStripButton Then
            ' Only ToolStripButton items get the hover handler, so other item kinds never write
            ' the status hint.
            AddHandler e.Item.MouseEnter, AddressOf ToolStripButton_MouseEnter
        End If
    End Sub

    Private Sub ToolStrip_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStandard.MouseLeave, ToolStripEditor.MouseLeave
        ' Leaving either toolbar clears the hint that ToolStripButton_MouseEnter set.
        ToolStripStatusLabel.Text = ""
    End Sub

    Private Sub ToolStripButton_MouseEnter(sender As Object, e As System.EventArgs)
        ' Mnemonic ampersands are stripped, so a button text "&Open" shows as "Open".
        If DirectCast(sender, ToolStripItem).Text IsNot Nothing Then ToolStripStatusLabel.Text = DirectCast(sender, ToolStripItem).Text.Replace("&", "")
    End Sub


    ''' <summary>
    ''' Removes the compiler's .ERR, .WRN, .POR and .ASM files next to the given source; C:\p\m.bas
    ''' gives C:\p\m.ERR and so on. The first exception ends the sequence, so later extensions may
    ''' remain, and the error is swallowed.
    ''' </summary>
    Public Sub ADbasic_Zusatzdateien_Loeschen(ByVal ADBasicDatei As String)
        Try
            System.IO.File.Delete(Path.ChangeExtension(ADBasicDatei, ".ERR"))
            System.IO.File.Delete(Path.ChangeExtension(ADBasicDatei, ".WRN"))
            System.IO.File.Delete(Path.ChangeExtension(ADBasicDatei, ".POR"))
            System.IO.File.Delete(Path.ChangeExtension(ADBasicDatei, ".ASM"))
        Catch ex As Exception 'Verzeichniss wird sonst gelöscht.
        End Try
    End Sub

    Private Sub Compilertext_ausgeben(ByVal Compilertext As List(Of String))
        ' Null or empty lists print nothing; otherwise each captured compiler line is appended to
        ' the output window.
        If Compilertext Is Nothing Then Exit Sub
        If Compilertext.Count <= 0 Then Exit Sub
        For Each strZeile As String In Compilertext
            UcAusgaben.OutputFenster.NeueZeile(strZeile, False, True)
        Next
    End Sub


    ''' <summary>
    ''' Zeigt beim Compiler alle Fehler und Warnungen an.
    ''' </summary>
    ''' <param name="Originaldateiname">falls bei Exportierten Scannen unscan</param>
    ''' <returns>true: es wurde was gefunden; false es gab keine Meldung</returns>
    Public Function ADbasic_Compiler_Meldungen_Abholen(ByVal ADBasicBinDatei As String, ByVal ADBasicBasDatei As String, ByVal Compilertext As List(Of String), Optional ByVal Originaldateiname As String = "") As Boolean
        ' The result is True when the .ERR file could be opened and False when only .WRN exists.
        ' If neither opens, the outer Catch decides from whether the output window already holds
        ' errors.
        Try
            'Laden der Warnungen und Fehlerdatei
            Dim strPath As String = System.IO.Path.GetDirectoryName(ADBasicBasDatei)
            Dim myFileReader As StreamReader
            Dim Fehler As Boolean

            Try
                ' Opening .ERR succeeds only if the compiler wrote one, so its presence alone sets
                ' Fehler, even when the file is empty. Both files are read as ISO-8859-1.
                myFileReader = New System.IO.StreamReader(Path.ChangeExtension(ADBasicBinDatei, ".ERR"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                Fehler = True
            Catch ex As Exception
                ' If .WRN is also missing this throws, and control jumps to the outer Catch.
                myFileReader = New System.IO.StreamReader(Path.ChangeExtension(ADBasicBinDatei, ".WRN"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                Fehler = False
            End Try

            Dim sLine As String = myFileReader.ReadLine
            While sLine IsNot Nothing
                ' When the scan compiled a copy, the copy's path is replaced in each line by the
                ' name the user knows, matched case-insensitively: "C:\TEMP\ADBASIC.BAS" inside a
                ' line becomes, for example, "Demo.bas".
                If Originaldateiname <> "" Then
                    Dim Index As Integer = sLine.ToUpper.IndexOf(ADBasicBasDatei.ToUpper)
                    If Index >= 0 Then
                        sLine = sLine.Remove(Index, ADBasicBasDatei.Length)
                        sLine = sLine.Insert(Index, Originaldateiname)
                    End If
                End If
                ' Relative include paths that start with a dot are made absolute against the
                ' source file's directory, but only for lines that carry a nonzero line number:
                ' ".\inc\io.inc" with the source in C:\proj becomes "C:\proj\inc\io.inc".
                Dim Dateiname As String = UcAusgaben.OutputFenster.FehlerzeilenDatei(sLine)
                If System.IO.Path.GetExtension(Dateiname).ToUpper = ".INC" Then
                    If Dateiname.Chars(0) = "." Then
                        If UcAusgaben.OutputFenster.FehlerzeilenNummer(sLine) <> 0 Then
                            Dim strFullPath As String = System.IO.Path.GetFullPath(Path.Combine(strPath, Dateiname))
                            sLine = sLine.Replace(Dateiname, strFullPath)
                        End If
                    End If
                End If
                UcAusgaben.OutputFenster.NeueZeile(sLine, False, True)
                sLine = myFileReader.ReadLine
            End While
            myFileReader.Close()

            ' The help hint appears once after all lines, in German or English depending on the
            ' language setting.
            If UcAusgaben.OutputFenster.FehlerOderWarnungen_vorhanden Then
                If FSettings.rbDeutsch.Checked Then
                    UcAusgaben.OutputFenster.NeueZeile("Mehr Hilfe: Markieren Sie eine Fehler/Warnungs-Zeile und drücken F1 oder wählen Sie ""Hilfe"" im Kontextmenü.", False, True)
                Else
                    UcAusgaben.OutputFenster.NeueZeile("Get more help: Select an error/warning line and press F1 or select ""Help"" in the context menu.", False, True)
                End If
            End If

            ' The captured compiler text is printed after the contents of the message file.
            Compilertext_ausgeben(Compilertext)

            Return Fehler

        Catch
            ' Reached when neither message file opens or reading fails. The captured text is still
            ' shown, and the return value falls back to the output window's error flag, with a
            ' zero-count summary line when there are no errors.
            Compilertext_ausgeben(Compilertext)
            If Not UcAusgaben.OutputFenster.Fehler_vorhanden Then
                UcAusgaben.OutputFenster.NeueZeile("0 Errors, 0 Warnings", False, True)
                Return False
            Else
                Return True
            End If
        Finally
            ' Whichever path was taken, the output pane is brought to the front whenever errors
            ' are present.
            If UcAusgaben.OutputFenster.Fehler_vorhanden Then UcAusgaben.BringeDasOutPutFensterInDenVordergrund()
        End Try
    End Function

    Public Sub CompilerOutput_Loeschen()
        With UcAusgaben.OutputFenster
            .ZeilenLoeschen()
        End With
    End Sub

    ''' <summary>
    ''' Führt den ADbasic-Compiler aus und erstellt die *.POR-Datei und records die Fehlermeldungen
    ''' </summary>
    ''' <param name="Fenster">Die Datei, deren POR man haben möchte</param>
    ''' <param name="imProjekt">Zeigt ob sich die Datei im Projekt befindet.</param>
    ''' <returns>true: Compiler durchgelaufen; false: Compiler-Fehlschlag</returns>
    Private Function BinDateiScannen(ByVal Fenster As FEditorFenster, ByVal imProjekt As Boolean, ByVal Anzeigename As String, Optional ByVal Originalname As String = "") As Boolean
        ' Compiles Fenster's file in scan mode and, if that produced no .ERR, parses its .POR into
        ' ParFParScan. It returns False on compiler errors and True otherwise.
        Dim blnGefunden As Boolean = False
        UcAusgaben.OutputFenster.NeueZeile("Scan: " & Anzeigename, True, True)
        ' Refresh paints the heading line before the compiler call runs.
        UcAusgaben.OutputFenster.Refresh()

        AlleFehler_Loeschen()  ' Alte Fehler löschen
        ' Old side files are deleted first, so a leftover .ERR from an earlier run cannot be
        ' mistaken for this run's result.
        ADbasic_Zusatzdateien_Loeschen(Fenster.DateiInfo.DateiNameMitPfad)
        Dim Compilertext As New List(Of String)

        Dim ADBasicBasDatei As String = Fenster.DateiInfo.DateiNameMitPfad
        FCompiler.ADbasic_Comiler_aufrufen(Fenster, Compilertext, True, eTypErstellung.Scan, "", False)

        ' Scan Errors testen
        If Not ADbasic_Compiler_Meldungen_Abholen(ADBasicBasDatei, ADBasicBasDatei, Compilertext, Anzeigename) Then
            ' The .POR is parsed only when no .ERR was found, and that has to happen before the
            ' cleanup below deletes it.
            ParFParScan.Parse(Path.ChangeExtension(ADBasicBasDatei, ".POR"), imProjekt, Originalname)
            blnGefunden = True
        Else
            blnGefunden = False
        End If

        ' Side files are removed again after parsing, whichever branch ran.
        ADbasic_Zusatzdateien_Loeschen(ADBasicBasDatei)
        Return blnGefunden
    End Function

    ''' <summary>
    ''' Speichert alle Projektdateien (*.BAS) und Includedateien (*.INC) die Geaendert wurden
    ''' oder deren Quelldatei sich geaendert hat.
    ''' </summary>
    ''' <returns>Speichern war erfolgreich bei allen/ Wurde abgebrochen</returns>
    Public Function Geaenderte_BAS_Projektdateien_Speichern() As Boolean

        ' The result starts True and drops to False on any failed save or cancel; the loop still
        ' visits the remaining windows afterwards.
        Geaenderte_BAS_Projektdateien_Speichern = True
        For Each Fenster As FEditorFenster In Me.MdiChildren
            ' Hidden windows are skipped, and only BAS, ADbasic4 and LIB windows are handled. A
            ' file changed on disk triggers the dialog whether or not it belongs to the project,
            ' while a file that was merely edited is saved only if it is in the project.
            If Fenster.Visible Then
                If Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Or _
                    Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.ADbasic4 Or _
                    Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    ' Wenn die Datei sich im Projekt befindet muss Speichern auf jeden Fall Funktionieren
                    If Fenster.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        Select Case FDateiGeaendertDialog.Anzeigen(Fenster.DateiInfo.DateiNameMitPfad)
                            Case FDateiGeaendertDialog.eReturnwert.Laden
                                Fenster.DateiInfo.Datei_Laden(Fenster.DateiInfo.DateiNameMitPfad, False)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern
                                If Not Speichern(Fenster) Then Geaenderte_BAS_Projektdateien_Speichern = False
                            Case FDateiGeaendertDialog.eReturnwert.Abbrechen
                                Geaenderte_BAS_Projektdateien_Speichern = False
                        End Select
                    Else
                        If Fenster.DateiInfo.Geaendert Then
                            If FProject.IstDieDateiImProjekt(Fenster.DateiInfo.DateiNameMitPfad) Then
                                If Not Speichern(Fenster) Then Geaenderte_BAS_Projektdateien_Speichern = False
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function

    ''' <summary>
    ''' Speichert die aktuelle BAS-Datei.
    ''' </summary>
    ''' <returns>true: gespeichert (auch nicht wenn keine Aenderung vorgenommen wurde</returns>
    Public Function Geaenderte_Bas_Datei_Speichern(ByVal EF As FEditorFenster) As Boolean
        ' Hidden windows return True untouched. A file changed on disk asks the user, where
        ' reloading counts as success and cancel as failure. Otherwise an edited or never-saved
        ' file (empty Pfad) is saved and the save result is returned.
        If EF.Visible Then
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
    ''' Speichert das Projekt falls es Geaendert wurde.
    ''' </summary>
    ''' <returns>immer true</returns>
    Public Function Geaendertes_Projekt_Speichern() As Boolean
        ' Saves only when the project is marked as changed and has at least one entry; the
        ' function returns True in every case.
        If FProject.ProjektWurdeGeaendert Then
            If FProject.ClassProjektEintrag.ProjektEintraege.Count > 0 Then
                ActionFileSaveProject.Execute()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Speichert alle Includedateien (*.INC) die Geaendert wurden
    ''' oder deren Quelldatei sich geaendert hat.
    ''' </summary>
    Public Sub Geaenderte_Includes_Speichern()
        ' Works like the BAS variant but for INC windows: the on-disk-change dialog comes first,
        ' and otherwise edited windows (SyntaxEdit.Modified) are saved after a yes/no question.
        ' Save results are not reported.
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible Then
                If Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then
                    If Fenster.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        Select Case FDateiGeaendertDialog.Anzeigen(Fenster.DateiInfo.DateiNameMitPfad)
                            Case FDateiGeaendertDialog.eReturnwert.Laden
                                Fenster.DateiInfo.Datei_Laden(Fenster.DateiInfo.DateiNameMitPfad, False)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern
                                Speichern(Fenster)
                        End Select
                    Else
                        If Fenster.SyntaxEdit.Modified Then
                            If FrageDialog(eFrage.Speichere_Aenderungen_unter_YN, Fenster.DateiInfo.Dateiname) = Windows.Forms.DialogResult.Yes Then
                                Speichern(Fenster)
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Lets a scan compile against unsaved include edits. For each edited INC that exists on disk,
    ''' the disk file is moved to a .sav backup and the editor text is written in its place;
    ''' C:\p\io.inc is backed up as C:\p\io.inc.sav.
    ''' </summary>
    Private Function Geaenderte_Inc_Dateien_Fuers_Scannen_zwischenSpeichern(ByVal Operationen As ClassDateiOperationen) As Boolean
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible Then
                If Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then
                    If Fenster.SyntaxEdit.Modified Then

                        Dim sourceFullName As String
                        Dim destFileName As String

                        If ModulGlobal.FileExists(Fenster.DateiInfo.DateiNameMitPfad) Then
                            sourceFullName = Fenster.DateiInfo.DateiNameMitPfad & ".sav"
                            destFileName = Fenster.DateiInfo.DateiNameMitPfad

                            ' A stale backup is deleted first, since File.Copy without overwrite
                            ' throws when the target already exists.
                            If ModulGlobal.FileExists(sourceFullName) Then
                                System.IO.File.Delete(sourceFullName)
                            End If

                            'Neue Schreibweise
                            Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, destFileName)
                            ' Together with the delete queued before it, these steps restore the
                            ' original: delete the temporary file, copy the backup back, then
                            ' delete the backup. They are queued before any file is touched and
                            ' run only when the caller calls Operationen.Ausfuehren.
                            Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Kopieren, sourceFullName, destFileName)
                            Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, sourceFullName)

                            'Alte Schreibweise – funktioniert auch aber nicht mehr ADbasicDateioperation  benutzen
                            System.IO.File.Copy(destFileName, sourceFullName)
                            System.IO.File.Delete(destFileName)
                            ' If writing the editor text fails, the function returns False at
                            ' once; the restore steps already queued for this file remain for the
                            ' caller to run.
                            If Fenster.Datei_SpeichernAls(destFileName, Fenster.DateiInfo.DateiTyp, False) = False Then
                                Return False
                            End If

                        End If

                    End If
                End If
            End If
        Next
        ' Edited includes that do not yet exist on disk are left alone.
        Return True
    End Function

    ''' <summary>
    ''' Clears all recorded usages and repaints the parameter grid.
    ''' </summary>
    Private Sub Parameter_Unscan()
        Alle_Par_FPAr_Benutzungen_Loeschen()
        FPar.DgvParameter.Refresh()
    End Sub

    ''' <summary>
    ''' Scans parameter usage by compiling the active file, or every BAS file of the project, in
    ''' scan mode. Any failing file clears the usages and stops the scan, but usage is still
    ''' computed and the queued file restores still run at the end.
    ''' </summary>
    Private Sub Parameter_Scannen()
        ParFParScan.Benutzung_Loeschen()
        Dim Operationen As New ClassDateiOperationen

        Alle_Par_FPAr_Benutzungen_Loeschen()

        Dim ausProjekt As Boolean = False
        Dim ActiveEF As FEditorFenster = Me.ActiveMdiEditorFenster

        ' With no active editor, a blank window with Pfad "." is made. It therefore skips the
        ' unsaved-file branch and, since no MDI editor is active, is treated as a project scan.
        If ActiveEF Is Nothing Then
            ' Exportiertes Scannen
            ActiveEF = New FEditorFenster(False)
            ActiveEF.DateiInfo.Pfad = "."
        End If

        ' Alte Fehler löschen
        CompilerOutput_Loeschen()

        ' Include Dateien vom Benutzer abfragen und zwischen Speichern
        If Geaenderte_Inc_Dateien_Fuers_Scannen_zwischenSpeichern(Operationen) = False Then
            ' If swapping an include fails, the restores queued so far are run and the scan ends
            ' before the Try, so no usage is computed.
            Operationen.Ausfuehren()
            Exit Sub
        End If

        Try
            Try

                With FProject

                    ' An empty Pfad marks a never-saved buffer. Only BAS or ADbasic4 types are
                    ' scanned; other types exit through the Finally blocks.
                    If ActiveEF.DateiInfo.Pfad = "" Then

                        If ActiveEF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS And ActiveEF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.ADbasic4 Then Exit Sub

                        ' Exportieren Scannen
                        Dim DatName As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "ADbasic.bas".ToLower)
                        ' The buffer is written to adbasic.bas in the temp folder (the literal is
                        ' lowercased), its deletion is queued, and a hidden window loads it for
                        ' compiling. The user's file name then replaces the temp path in messages.
                        Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, DatName)

                        ActiveEF.Datei_SpeichernAls(DatName, ActiveEF.DateiInfo.DateiTyp, False)

                        ActiveEF.Parser.Unmark_All()

                        Dim F As New FEditorFenster(False)
                        F.Datei_Laden(DatName, False, True)

                        If Not BinDateiScannen(F, False, ActiveEF.DateiInfo.Dateiname, ActiveEF.DateiInfo.Dateiname) Then
                            Alle_Par_FPAr_Benutzungen_Loeschen()
                            Exit Sub
                        End If
                    Else

                        ' A file counts as a project file if the project lists it, or when no MDI
                        ' editor is active.
                        If FProject.IstDieDateiImProjekt(ActiveEF.DateiInfo.DateiNameMitPfad) Then ausProjekt = True
                        If Me.ActiveMdiEditorFenster Is Nothing Then ausProjekt = True

                        If ausProjekt = False Then
                            ' Datei ist keine Projektdatei, sie gehört nicht zum Projekt
                            ' Lade die Datei vom Festplattenspeicher und Kompiliere sie.

                            If ActiveEF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS And ActiveEF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.ADbasic4 Then Exit Sub

                            'Kompiliert wird die Datei immer, wenn sie nicht im Projekt ist.
                            If ActiveEF.DateiInfo.Geaendert Or ActiveEF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                'Falls Datei bisher noch nie gespeichert wurde: Speichere Datei unter *.sav.bas
                                'Falls Datei geändert, aber schon mal gespeichert: Speichere unter *.sav.bas
                                Dim DatName As String = Path.ChangeExtension(ActiveEF.DateiInfo.DateiNameMitPfad, ".sav.bas")
                                ' Edited or externally changed files are compiled from a copy next
                                ' to the original: ChangeExtension turns C:\p\m.bas into
                                ' C:\p\m.sav.bas, and the copy's deletion is queued. A failed save
                                ' exits.
                                Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, DatName)
                                If ActiveEF.Datei_SpeichernAls(DatName, ActiveEF.DateiInfo.DateiTyp, False) = False Then Exit Sub

                                ActiveEF.Parser.Unmark_All()
                                Dim F As New FEditorFenster(False)
                                F.Datei_Laden(DatName, False, True)

                                If Not BinDateiScannen(F, False, ActiveEF.DateiInfo.DateiNameMitPfad) Then
                                    Alle_Par_FPAr_Benutzungen_Loeschen()
                                    Exit Sub
                                End If
                            Else
                                ' Kompilieren
                                ActiveEF.Parser.Unmark_All()

                                ' Unchanged files are compiled directly from their saved file
                                ' through the open window.
                                If Not BinDateiScannen(ActiveEF, False, ActiveEF.DateiInfo.DateiNameMitPfad) Then
                                    Alle_Par_FPAr_Benutzungen_Loeschen()
                                    Exit Sub
                                End If
                            End If
                        Else
                            ' Projektdatei kompilieren
                            Dim EF As FEditorFenster = Nothing
                            ' Error marks are cleared in every open window before the project
                            ' files are scanned one by one.
                            For Each EF In Me.MdiChildren
                                EF.Parser.Unmark_All()
                            Next
                            For Each pe As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege

                                Dim Dateiname As String = Path.Combine(pe.Pfad, pe.Dateiname)

                                ' Only entries with a .BAS extension, in any letter case, are
                                ' compiled; entries with other extensions are skipped.
                                If Path.GetExtension(Dateiname).ToUpper <> ".BAS" Then
                                    Continue For
                                End If

                                ' EF is passed to IstDieDateiBereitsOffen and then used as the
                                ' window holding that file. Open windows with edits compile from a
                                ' .sav.bas copy saved with the BAS type; unchanged ones compile
                                ' directly.
                                If IstDieDateiBereitsOffen(Dateiname, EF) Then
                                    If EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS And EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.ADbasic4 Then Continue For 'Lib kompilieren?

                                    If EF.DateiInfo.Geaendert Or EF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                        Dim DatName As String = Path.ChangeExtension(EF.DateiInfo.DateiNameMitPfad, ".sav.bas")
                                        Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, DatName)
                                        EF.Datei_SpeichernAls(DatName, ClassDateiInfo.eDateityp.BAS, False)
                                        EF.Parser.Unmark_All()
                                        Dim F As New FEditorFenster(False)
                                        F.Datei_Laden(DatName, False, True)
                                        If Not BinDateiScannen(F, True, EF.DateiInfo.DateiNameMitPfad) Then
                                            Alle_Par_FPAr_Benutzungen_Loeschen()
                                            Exit Sub
                                        End If
                                    Else
                                        If Not BinDateiScannen(EF, True, EF.DateiInfo.DateiNameMitPfad) Then
                                            Alle_Par_FPAr_Benutzungen_Loeschen()
                                            Exit Sub
                                        End If
                                    End If
                                Else
                                    ' Files that are not open are loaded from disk into a hidden
                                    ' window, and their type is checked only after loading.
                                    Dim F As New FEditorFenster(False)
                                    F.Datei_Laden(Dateiname, True, True)
                                    If F.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS And F.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.ADbasic4 Then Continue For 'Lib kompilieren?
                                    If Not BinDateiScannen(F, True, F.DateiInfo.DateiNameMitPfad) Then
                                        Alle_Par_FPAr_Benutzungen_Loeschen()
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                    End If
                End With
            Finally
                ' Wird mit Fehler aufgerufen
                ParFParScan.Benutzung_Berechnen(ActiveEF, FPar, True, UcAusgaben.ParameterScan.LVDetails)
            End Try
        Finally
            ' Queued deletions of temporary copies and the INC restores run here last, after the
            ' usage has been computed. The restored INC windows watch their files again.
            Operationen.Ausfuehren()
            ' This uses the same condition as the include swap, except for the on-disk check: only
            ' visible INC windows whose editor is still modified are re-armed.
            For Each Fenster As FEditorFenster In Me.MdiChildren
                If Fenster.Visible AndAlso Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC AndAlso Fenster.SyntaxEdit.Modified Then Fenster.Filewatcher_einstellen()
            Next
        End Try
    End Sub


    ''' <summary>
    ''' Removes error marks from every visible editor window; hidden windows keep theirs.
    ''' </summary>
    Public Sub AlleFehler_Loeschen(Optional ByVal AuchDieInfoListe As Boolean = False)
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible Then
                Fenster.Parser.Unmark_Errors()
            End If
        Next
        Return
    End Sub

    Public Sub LIB_Infodatei_erzeugen(ByVal Dateiname As String, ByVal Fenster As FEditorFenster)
        'Infodatei speichern
        Dim myFile As StreamWriter

        ' The info file name appends "Info" to the existing extension, so C:\p\x.lib becomes
        ' C:\p\x.libInfo.
        Dateiname = Path.ChangeExtension(Dateiname, Path.GetExtension(Dateiname) + "Info")

        ' The file is written in ISO-8859-1, replacing any previous file, with the content
        ' produced by the window's parser structure.
        myFile = New System.IO.StreamWriter(Dateiname, False, System.Text.Encoding.GetEncoding("iso8859-1"))

        Fenster.Parser.Struktur.SchreibeLIB_Info(myFile)

        myFile.Close()
        ' A hidden window that already holds that info file is closed. The paths are compared
        ' case-insensitively, and only the first match is closed.
        For Each F As FEditorFenster In Me.MdiChildren
            If F.Visible = False Then
                If String.Compare(F.DateiInfo.DateiNameMitPfad, Dateiname, True) = 0 Then
                    F.Close()
                    Exit Sub
                End If
            End If
        Next
    End Sub

End Class
End Namespace
