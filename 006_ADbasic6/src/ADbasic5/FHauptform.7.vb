' Builds, scans and loads TiCoBasic sources for the main MDI form, and saves changed editor
' windows before the compiler sees them. Each build or scan follows the same pipeline. First the
' relevant windows are saved or staged, then stale side files are deleted. Next FCompiler is
' called, ADbasic_Compiler_Meldungen_Abholen copies the .ERR or .WRN file into the output window,
' and on success the .POR usage data is parsed or the binary is loaded onto the device. Finally
' the side files are removed again. The output window's Fehler_vorhanden flag decides whether the
' output pane is brought forward, and a ClassDateiOperationen queue undoes temporary file swaps
' after a parameter scan.
Imports QWhaleEditor

Namespace ADbasic5
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form


    Public Sub OpenProjectFile(ByVal strFileName As String)

        ' Form.MdiChildren returns a fresh array, so closing windows inside this loop does not
        ' disturb the iteration; hidden children are left open.
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible Then Fenster.Close()
        Next

        ' Output and parameter usages are cleared only after the new project is loaded, so nothing
        ' from the previous project remains visible.
        FProject.LadeProjekt(Me, strFileName)
        Alle_Par_FPAr_Benutzungen_Loeschen()
        UcAusgaben.OutputFenster.ZeilenLoeschen()

        ProjectMenusEinstellen()

        Geaenderte_CompilerOptions_setzen()

        If Not ActiveMdiChild Is Nothing Then
            ' The active window's text is reparsed after the compiler options change, so its
            ' markings reflect the new project's settings.
            ActiveMdiEditorFenster.Parser.ReparseText()
        End If
    End Sub


    'Toolleistentext beim überstreichen mit der Maus
    Private Sub ToolStrip_ItemAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemEventArgs) Handles ToolStripStandard.ItemAdded, ToolStripEditor.ItemAdded
        ' Only buttons get the hover handler; each one added to either toolbar shows its text in
        ' the status bar while hovered.
        If TypeOf e.Item Is ToolStripButton Then
            AddHandler e.Item.MouseEnter, AddressOf ToolStripButton_MouseEnter
        End If
    End Sub

    Private Sub ToolStrip_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripStandard.MouseLeave, ToolStripEditor.MouseLeave
        ' Leaving the toolbar as a whole clears the hover text, so no per-button MouseLeave
        ' handler is needed.
        ToolStripStatusLabel.Text = ""
    End Sub

    Private Sub ToolStripButton_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender, ToolStripItem).Text Is Nothing Then Exit Sub
        ' Mnemonic markers are stripped for display, e.g. "&Open" becomes "Open".
        ToolStripStatusLabel.Text = CType(sender, ToolStripItem).Text.Replace("&", "")
    End Sub


    ''' <summary>
    ''' ChangeExtension also works without an extension, e.g. "Scan" yields "Scan.ERR" relative to
    ''' the working directory. File.Delete ignores missing files, but any other exception skips the
    ''' remaining deletions and is swallowed.
    ''' </summary>
    Public Sub ADbasic_Zusatzdateien_Loeschen(ByVal ADBasicDatei As String)
        Try
            System.IO.File.Delete(System.IO.Path.ChangeExtension(ADBasicDatei, ".ERR"))
            System.IO.File.Delete(System.IO.Path.ChangeExtension(ADBasicDatei, ".WRN"))
            System.IO.File.Delete(System.IO.Path.ChangeExtension(ADBasicDatei, ".POR"))
            System.IO.File.Delete(System.IO.Path.ChangeExtension(ADBasicDatei, ".ASM"))
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Null or empty lists are ignored, so callers can pass the compiler's captured text without
    ''' checking it first.
    ''' </summary>
    Private Sub Compilertext_ausgeben(ByVal Compilertext As List(Of String))
        If Compilertext Is Nothing Then Exit Sub
        If Compilertext.Count <= 0 Then Exit Sub
        For Each Meldung As String In Compilertext
            UcAusgaben.OutputFenster.NeueZeile(Meldung)
        Next
    End Sub

    ''' <summary>
    ''' Returns True when an .ERR file exists next to ADBasicBinDatei, and False when only a .WRN
    ''' file exists. If neither can be opened, the outer Catch decides from the output window's
    ''' error state and writes "0 Errors, 0 Warnings" when it is clean. Either way the captured
    ''' compiler text is appended after the file's lines.
    ''' </summary>
    Public Function ADbasic_Compiler_Meldungen_Abholen(ByVal ADBasicBinDatei As String, ByVal ADBasicBasDatei As String, ByVal Compilertext As List(Of String), Optional ByVal Originaldateiname As String = "") As Boolean
        Dim zeile As String
        Dim pfad As String
        Try
            pfad = System.IO.Path.GetDirectoryName(ADBasicBasDatei)

            Dim Fehler As Boolean
            Dim streamreader As System.IO.StreamReader
            Try
                ' The .ERR file takes priority; only when opening it throws is the .WRN file read
                ' instead, and a failure there falls to the outer Catch.
                streamreader = New System.IO.StreamReader(System.IO.Path.ChangeExtension(ADBasicBinDatei, ".ERR"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                Fehler = True
            Catch ex As Exception
                streamreader = New System.IO.StreamReader(System.IO.Path.ChangeExtension(ADBasicBinDatei, ".WRN"), System.Text.Encoding.GetEncoding("ISO-8859-1"))
                Fehler = False
            End Try

            zeile = streamreader.ReadLine
            While Not zeile Is Nothing
                If Originaldateiname <> "" Then
                    Dim pos As Integer = zeile.ToUpper.IndexOf(ADBasicBasDatei.ToUpper)
                    ' The temporary source path is replaced by the display name only when it is
                    ' found after the line's first character, and the match ignores case.
                    If pos > 0 Then
                        zeile = zeile.Remove(pos, ADBasicBasDatei.Length)
                        zeile = zeile.Insert(pos, Originaldateiname)
                    End If
                End If
                Dim DateinameNachVergleich = UcAusgaben.OutputFenster.FehlerzeilenDatei(zeile)
                ' A relative include reference such as ".\lib\a.inc" with a nonzero line number is
                ' resolved against the source's directory. With pfad "C:\proj" it becomes
                ' "C:\proj\lib\a.inc", so clicking the message can open the right file.
                If IO.Path.GetExtension(DateinameNachVergleich).ToUpper = ".INC" AndAlso DateinameNachVergleich(0) = "." AndAlso UcAusgaben.OutputFenster.FehlerzeilenNummer(zeile) <> 0 Then
                    Dim Dateiname As String = IO.Path.GetFullPath(IO.Path.Combine(pfad, DateinameNachVergleich))
                    zeile = zeile.Replace(DateinameNachVergleich, Dateiname)
                End If
                UcAusgaben.OutputFenster.NeueZeile(zeile)
                zeile = streamreader.ReadLine
            End While


            streamreader.Close()

            Compilertext_ausgeben(Compilertext)

            Return Fehler

        Catch ex As Exception
            Compilertext_ausgeben(Compilertext)
            If Not UcAusgaben.OutputFenster.Fehler_vorhanden Then
                UcAusgaben.OutputFenster.NeueZeile("0 Errors, 0 Warnings")
                Return False
            Else
                Return True
            End If
        Finally
            ' Runs on every path, including success and the fallback Catch, so any error line
            ' written above surfaces the output pane.
            If UcAusgaben.OutputFenster.Fehler_vorhanden Then
                UcAusgaben.BringeDasOutPutFensterInDenVordergrund()
            End If
        End Try
    End Function

    Public Sub CompilerOutput_Loeschen()
        With UcAusgaben.OutputFenster
            .ZeilenLoeschen()
        End With
    End Sub

    ''' <summary>
    ''' Returns True when the project scan produced no .ERR file. In that case every listed file's
    ''' .POR usage file has been parsed. It returns False for an unsaved project or for compiler
    ''' errors.
    ''' </summary>
    Private Function ProjektDateienScannen(ByVal TiCoScanListe As List(Of ClassTiCoScan)) As Boolean
        Dim Scanfehler As Boolean = False
        If FProject.AktuellesProjekt.Trim = "" Then
            InfoDialog(eInfo.Please_Save_Project_File)
            Return False
        End If
        UcAusgaben.OutputFenster.NeueZeile("Scan: Project", True)
        UcAusgaben.OutputFenster.Refresh()
        AlleFehler_Loeschen()
        For Each Datei As ClassTiCoScan In TiCoScanListe
            ' Stale side files are removed first so that an old .ERR cannot be mistaken for a
            ' result of this run.
            ADbasic_Zusatzdateien_Loeschen(Datei.Dateiname)
        Next
        ADbasic_Zusatzdateien_Loeschen("Scan")
        Dim Compilertext As New List(Of String)
        FCompiler.TiCoBasic_Comiler_aufrufen_Projektscan(TiCoScanListe, Compilertext, "Scan")
        ' The compiler writes its messages under the base name "Scan", so both the message path
        ' and the source path passed here are "Scan".
        If Not ADbasic_Compiler_Meldungen_Abholen("Scan", "Scan", Compilertext) Then
            For Each Datei As ClassTiCoScan In TiCoScanListe
                ParFParScan.Parse(System.IO.Path.ChangeExtension(Datei.Dateiname, ".POR"), True)
            Next
            Scanfehler = True
        Else
            Scanfehler = False
        End If
        ' Side files are deleted again after parsing, so none of them outlive the scan.
        For Each Datei As ClassTiCoScan In TiCoScanListe
            ADbasic_Zusatzdateien_Loeschen(Datei.Dateiname)
        Next
        ADbasic_Zusatzdateien_Loeschen("Scan")
        Return Scanfehler
    End Function

    'Parameterscan einer Binär Datei
    Private Function BinDateiScannen(ByVal Fenster As FEditorFenster, ByVal imProjekt As Boolean, ByVal Anzeigename As String, Optional ByVal Originalname As String = "") As Boolean
        Dim Benutzungsscanfehler As Boolean = False
        UcAusgaben.OutputFenster.NeueZeile("Scan: " & Anzeigename, True)
        UcAusgaben.OutputFenster.Refresh()
        AlleFehler_Loeschen()
        ADbasic_Zusatzdateien_Loeschen(Fenster.DateiInfo.DateiNameMitPfad)
        Dim Compilertext As New List(Of String)
        Dim Dat As String = Fenster.DateiInfo.DateiNameMitPfad
        FCompiler.TiCoBasic_Comiler_aufrufen(Fenster, Compilertext, True, eTypErstellung.Scan)
        If Not ADbasic_Compiler_Meldungen_Abholen(Dat, Dat, Compilertext, Anzeigename) Then
            ParFParScan.Parse(System.IO.Path.ChangeExtension(Dat, ".POR"), imProjekt, Originalname) 'Originalname um "" zu korrigieren
            Benutzungsscanfehler = True
        Else
            Benutzungsscanfehler = False
        End If
        ADbasic_Zusatzdateien_Loeschen(Dat)
        Return Benutzungsscanfehler
    End Function

    ''' <summary>
    ''' Returns False if any save failed or the user cancelled, but the loop still goes on to handle
    ''' the remaining BAS and LIB windows. Unchanged files and files outside the project are not
    ''' saved.
    ''' </summary>
    Public Function Geaenderte_BAS_Projektdateien_Speichern() As Boolean
        Geaenderte_BAS_Projektdateien_Speichern = True
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible AndAlso (Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Or Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB) Then
                ' A file changed on disk by someone else takes precedence over local edits: the
                ' user chooses to reload, overwrite or cancel.
                If Fenster.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                    Select Case FDateiGeaendertDialog.Anzeigen(Fenster.DateiInfo.DateiNameMitPfad) 'Fragen, was nun gemacht werden soll
                        Case FDateiGeaendertDialog.eReturnwert.Laden 'nochmal laden
                            Fenster.DateiInfo.Datei_Laden(Fenster.DateiInfo.DateiNameMitPfad)
                        Case FDateiGeaendertDialog.eReturnwert.Speichern 'soll trotzdem gespeichert werden
                            If Not Speichern(Fenster) Then
                                Geaenderte_BAS_Projektdateien_Speichern = False
                            End If
                        Case FDateiGeaendertDialog.eReturnwert.Abbrechen
                            Geaenderte_BAS_Projektdateien_Speichern = False
                    End Select
                Else
                    If Fenster.DateiInfo.Geaendert AndAlso FProject.IstDieDateiImProjekt(Fenster.DateiInfo.DateiNameMitPfad) Then
                        If Not Speichern(Fenster) Then
                            Geaenderte_BAS_Projektdateien_Speichern = False 'Wenn die Datei nicht gespeichert werden konnte, wird kein Scan ausgeführt
                        End If
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' Returns True for hidden windows, after a reload, or when nothing needed saving. A dialog
    ''' result other than the three handled ones falls through to the normal modified or unsaved
    ''' check.
    ''' </summary>
    Public Function Geaenderte_Bas_Datei_Speichern(ByVal EF As FEditorFenster) As Boolean
        If EF.Visible Then
            If EF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                Select Case FDateiGeaendertDialog.Anzeigen(EF.DateiInfo.DateiNameMitPfad) 'Fragen, was nun gemacht werden soll
                    Case FDateiGeaendertDialog.eReturnwert.Laden ' nochmal laden
                        EF.DateiInfo.Datei_Laden(EF.DateiInfo.DateiNameMitPfad)
                        Return True
                    Case FDateiGeaendertDialog.eReturnwert.Speichern ' soll trotzdem gespeichert werden
                        Return Speichern(EF)
                    Case FDateiGeaendertDialog.eReturnwert.Abbrechen
                        Return False
                End Select
            End If
            ' A window with no path has never been saved, so it goes to Speichern even when
            ' unmodified.
            If EF.DateiInfo.Geaendert Or EF.DateiInfo.Pfad = "" Then
                Return Speichern(EF)
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Always returns True; the project save action runs only when the project changed and has at
    ''' least one entry.
    ''' </summary>
    Public Function Geaendertes_Projekt_Speichern() As Boolean
        Geaendertes_Projekt_Speichern = True
        If FProject.ProjektWurdeGeaendert AndAlso FProject.ClassProjektEintrag.ProjektEintraege.Count > 0 Then
            ActionFileSaveProject.Execute()
        End If
    End Function

    ''' <summary>
    ''' Only INC windows are handled. Save results are ignored and Abbrechen does nothing, so the
    ''' caller always continues with the build.
    ''' </summary>
    Public Sub Geaenderte_Includes_Speichern()
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible Then
                If Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then
                    If Fenster.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                        Select Case FDateiGeaendertDialog.Anzeigen(Fenster.DateiInfo.DateiNameMitPfad) 'Fragen, was nun gemacht werden soll
                            Case FDateiGeaendertDialog.eReturnwert.Laden ' nochmal laden
                                Fenster.DateiInfo.Datei_Laden(Fenster.DateiInfo.DateiNameMitPfad)
                            Case FDateiGeaendertDialog.eReturnwert.Speichern ' soll trotzdem gespeichert werden
                                Speichern(Fenster)
                        End Select
                    Else
                        ' Unlike BAS files, modified includes are saved only after the user
                        ' confirms with Yes.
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
    ''' Modified includes that exist on disk are staged so the compiler sees the editor text. The
    ''' disk version is copied to "&lt;name&gt;.sav", and the editor text is written under the
    ''' original name. Three queued operations then delete that file, copy the .sav back and remove
    ''' the .sav. Returns False as soon as a save fails; the caller then runs the queue.
    ''' </summary>
    Private Function Geaenderte_Inc_Dateien_Fuers_Scannen_zwischenSpeichern(ByVal Operationen As ClassDateiOperationen) As Boolean
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible AndAlso _
               Fenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC AndAlso _
               Fenster.SyntaxEdit.Modified AndAlso _
               FileExists(Fenster.DateiInfo.DateiNameMitPfad) Then

                Dim sdat As String = Fenster.DateiInfo.DateiNameMitPfad & ".sav"
                Dim Dateiname As String = Fenster.DateiInfo.DateiNameMitPfad
                ' File.Copy does not overwrite, so a leftover backup from an earlier run must be
                ' removed first.
                If FileExists(sdat) Then
                    System.IO.File.Delete(sdat)
                End If
                ' The restore operations are queued before the disk files are touched, so the
                ' queue can also undo a staging step that fails partway.
                Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, Dateiname)
                Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Kopieren, sdat, Dateiname)
                Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, sdat)
                System.IO.File.Copy(Dateiname, sdat)
                System.IO.File.Delete(Dateiname)
                If Not Fenster.Datei_SpeichernAls(Dateiname, Fenster.DateiInfo.DateiTyp) Then Return False
            End If
        Next
        Return True
    End Function

    'Parameter scannen
    Private Sub Parameter_Scannen()
        ' Computes parameter usage for the active window through one of three paths. An unsaved
        ' BAS file is written to a temp file and scanned. A BAS file outside the project is
        ' scanned directly, or through a ".sav.bas" copy when it has unsaved or external changes.
        ' A file in the project triggers a scan of every .BAS project entry. Usages are calculated
        ' in the inner Finally even after an early exit, and the outer Finally always runs the
        ' queued file operations.
        ParFParScan.Benutzung_Loeschen()
        Dim EF As FEditorFenster
        Dim Pacht_oder_Lib_inProjekt As Boolean
        Dim Operationen As New ClassDateiOperationen
        Alle_Par_FPAr_Benutzungen_Loeschen()
        ' Nothing has been queued yet at this point, so exiting here needs no cleanup.
        If ActiveMdiChild Is Nothing Then Exit Sub
        EF = ActiveMdiEditorFenster

        Pacht_oder_Lib_inProjekt = False
        CompilerOutput_Loeschen()
        ' When an include could not be staged, the queue runs at once to restore any includes
        ' already swapped.
        If Not Geaenderte_Inc_Dateien_Fuers_Scannen_zwischenSpeichern(Operationen) Then
            Operationen.Ausfuehren()
            Exit Sub
        End If
        Try
            Try

                With FProject

                    If EF.DateiInfo.Pfad = "" Then
                        If EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS Then Exit Sub
                        ' The temp copy is always named "ticobasic.bas" and is queued for
                        ' deletion; its messages are shown under the editor's file name.
                        Dim FDatei As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "TiCoBasic.bas".ToLower)
                        Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, FDatei)
                        EF.Datei_SpeichernAls(FDatei, EF.DateiInfo.DateiTyp)
                        EF.Parser.Unmark_All()
                        ' A hidden editor window loads the saved copy, so the compiler scans the
                        ' file from disk without altering the visible window.
                        Dim FE As New FEditorFenster(False)
                        FE.Datei_Laden(FDatei, False, True)
                        If Not BinDateiScannen(FE, False, EF.DateiInfo.Dateiname, EF.DateiInfo.Dateiname) Then
                            Alle_Par_FPAr_Benutzungen_Loeschen()
                            Exit Sub
                        End If

                    Else
                        If FProject.IstDieDateiImProjekt(EF.DateiInfo.DateiNameMitPfad) Then
                            Pacht_oder_Lib_inProjekt = True
                        End If
                        If Not Pacht_oder_Lib_inProjekt Then
                            If EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS Then Exit Sub
                            If EF.DateiInfo.Geaendert Or EF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                ' ChangeExtension with ".sav.bas" turns "C:\a\x.bas" into
                                ' "C:\a\x.sav.bas", so the copy stays beside the original and its
                                ' relative includes still resolve.
                                Dim sfile As String = System.IO.Path.ChangeExtension(EF.DateiInfo.DateiNameMitPfad, ".sav.bas")
                                Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, sfile)
                                If Not EF.Datei_SpeichernAls(sfile, EF.DateiInfo.DateiTyp) Then Exit Sub
                                EF.Parser.Unmark_All()
                                Dim FE As New FEditorFenster(False)
                                FE.Datei_Laden(sfile, False, True)
                                If Not BinDateiScannen(FE, False, EF.DateiInfo.DateiNameMitPfad) Then
                                    Alle_Par_FPAr_Benutzungen_Loeschen()
                                    Exit Sub
                                End If

                            Else
                                EF.Parser.Unmark_All()
                                If Not BinDateiScannen(EF, False, EF.DateiInfo.DateiNameMitPfad) Then
                                    Alle_Par_FPAr_Benutzungen_Loeschen()
                                    Exit Sub
                                End If

                            End If
                        Else
                            Dim DateiListe As New List(Of ClassTiCoScan)
                            Dim PF As FEditorFenster = Nothing
                            ' PF is reused as the loop variable here, and it is then passed to
                            ' IstDieDateiBereitsOffen, which is treated as returning the open
                            ' window for Datei.
                            For Each PF In Me.MdiChildren
                                PF.Parser.Unmark_All()
                            Next
                            For Each DE As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                                Dim Datei As String = IO.Path.Combine(DE.Pfad, DE.Dateiname)
                                ' Only .BAS entries are scanned. An open window holding a LIB file
                                ' is skipped, and an open window of any other type stops the whole
                                ' scan.
                                If IO.Path.GetExtension(Datei).ToUpper <> ".BAS" Then
                                    Continue For
                                ElseIf IstDieDateiBereitsOffen(Datei, PF) Then
                                    If PF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                                        Continue For
                                    ElseIf PF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                                        ' Changed open files are scanned through a ".sav.bas" copy
                                        ' queued for deletion; unchanged ones are scanned from
                                        ' their own window.
                                        If PF.DateiInfo.Geaendert Or PF.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                            Dim sfile As String = System.IO.Path.ChangeExtension(PF.DateiInfo.DateiNameMitPfad, ".sav.bas")
                                            Operationen.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, sfile)
                                            PF.Datei_SpeichernAls(sfile, ClassDateiInfo.eDateityp.BAS)
                                            PF.Parser.Unmark_All()
                                            Dim FE As New FEditorFenster(False)
                                            FE.Datei_Laden(sfile, False, True)
                                            DateiListe.Add(New ClassTiCoScan(FE, FE.DateiInfo.DateiNameMitPfad, DE))
                                        Else
                                            DateiListe.Add(New ClassTiCoScan(PF, PF.DateiInfo.DateiNameMitPfad, DE))
                                        End If
                                    Else
                                        Exit Sub
                                    End If
                                Else 'Wenn die Datei nicht offen ist 
                                    Dim FE As New FEditorFenster(False)
                                    ' Closed project files are loaded into a hidden window and
                                    ' added only when they load as BAS.
                                    FE.Datei_Laden(Datei, True, True)
                                    If FE.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                                        DateiListe.Add(New ClassTiCoScan(FE, FE.DateiInfo.DateiNameMitPfad, DE))
                                    End If
                                End If
                            Next
                            ' An empty list skips the compiler call, but usages are still
                            ' calculated in the Finally below.
                            If DateiListe.Count > 0 Then ProjektDateienScannen(DateiListe)
                        End If
                    End If

                End With

            Finally
                ' This runs even after an Exit Sub above, so the usage view is always recalculated
                ' for the active window.
                ParFParScan.Benutzung_Berechnen(EF, FPar, True, UcAusgaben.ParameterScan.LVDetails)
            End Try
        Finally
            Operationen.Ausfuehren()
        End Try
    End Sub

    ''' <summary>
    ''' Clears error markings only in visible editor windows.
    ''' </summary>
    Public Sub AlleFehler_Loeschen(Optional ByVal AuchDieInfoListe As Boolean = False)
        For Each Fenster As FEditorFenster In Me.MdiChildren
            If Fenster.Visible Then
                Fenster.Parser.Unmark_Errors()
            End If
        Next
    End Sub

    Public Sub LIB_Infodatei_erzeugen(ByVal Dateiname As String, ByVal Fenster As FEditorFenster)
        ' The new extension is the old one plus "Info", e.g. "C:\a\x.TL1" becomes
        ' "C:\a\x.TL1Info".
        Dateiname = System.IO.Path.ChangeExtension(Dateiname, IO.Path.GetExtension(Dateiname) & "Info")
        Dim streamwriter As New System.IO.StreamWriter(Dateiname, False, System.Text.Encoding.GetEncoding("iso8859-1"))
        Fenster.Parser.Struktur.SchreibeLIB_Info(streamwriter)
        streamwriter.Close()
        For Each OffenesFenster As FEditorFenster In Me.MdiChildren
            If Not OffenesFenster.Visible Then
                ' A hidden window that still holds this info file would keep stale content, so the
                ' first such window found is closed.
                If (String.Compare(OffenesFenster.DateiInfo.DateiNameMitPfad, Dateiname, True) = 0) Then
                    OffenesFenster.Close()
                    Exit For
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns True when the compiler reported no errors, and False when it reported errors. Every
    ''' early Exit Function also returns False, because the function's own return value is never set
    ''' there. On success, MakeLib also writes the info file and Compile loads the process onto the
    ''' device unless that is disabled.
    ''' </summary>
    Public Function BinDateiErstellen(ByVal Editor As FEditorFenster, ByVal OutputLoeschen As Boolean, ByVal TypErstellung As eTypErstellung) As Boolean
        Dim TmpDateiname As String = "TiCoBasic.bas".ToLower
        Dim Extension As String = ""
        Dim FensterDateiname As String = ""
        Dim EF As FEditorFenster = Nothing
        Dim CompilerDateiName As String = ""
        Dim Fehler As Boolean = True
        Dim Pruefdatei As String = ""
        Dim Pruefzeichen() As Char = " 1234567890ABCDE".ToCharArray


        Try
            If Editor Is Nothing Then Exit Function
            EF = Editor
            ' Include files cannot be built on their own.
            If EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then Exit Function
            AlleFehler_Loeschen()
            Geaenderte_Includes_Speichern()

            ' Includes are saved before the main file, so the compiler reads current versions of
            ' both.
            If Not Geaenderte_Bas_Datei_Speichern(EF) Then Exit Function 'Main Datei speichern

            If TypErstellung = eTypErstellung.Compile AndAlso EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.BAS Then Exit Function
            If TypErstellung = eTypErstellung.MakeLib AndAlso EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.LIB Then Exit Function

            If EF.DateiInfo.Pfad = "" Then Exit Function

            If TypErstellung = eTypErstellung.MakeLib Then
                ' The extension carries the trimmed TiCo number, e.g. TiCoNr " 1 " gives ".TI1",
                ' or ".TL1" for a library.
                Extension = ".TL" & FCompilerOptions.TiCoNr.Trim
            Else
                Extension = ".TI" & FCompilerOptions.TiCoNr.Trim
            End If

            If TypErstellung = eTypErstellung.Compile Then
                ' A Compile target goes to the temp directory, e.g. "x.bas" becomes
                ' "%TEMP%\x.TI1", and it is deleted in the Finally. MakeBin and MakeLib write
                ' beside the source.
                CompilerDateiName = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, System.IO.Path.ChangeExtension(System.IO.Path.GetFileName(EF.DateiInfo.DateiNameMitPfad), Extension))
            Else
                CompilerDateiName = System.IO.Path.ChangeExtension(EF.DateiInfo.DateiNameMitPfad, Extension)
            End If
            FensterDateiname = EF.DateiInfo.DateiNameMitPfad

            EF.Parser.Unmark_All()

            If OutputLoeschen Then CompilerOutput_Loeschen()

            Select Case TypErstellung
                Case eTypErstellung.CreateCallTreeInfoFile
                    UcAusgaben.OutputFenster.NeueZeile("Compile: " & FensterDateiname, True)
                Case eTypErstellung.Compile
                    UcAusgaben.OutputFenster.NeueZeile("Compile: " & FensterDateiname, True)
                Case eTypErstellung.MakeBin
                    UcAusgaben.OutputFenster.NeueZeile("Create Bin File: " & CompilerDateiName, True)
                Case eTypErstellung.MakeLib
                    UcAusgaben.OutputFenster.NeueZeile("Create Lib File: " & CompilerDateiName, True)
            End Select

            ADbasic_Zusatzdateien_Loeschen(CompilerDateiName)

            Dim Compilertext As New List(Of String)

            FCompiler.TiCoBasic_Comiler_aufrufen(EF, Compilertext, TypErstellung = eTypErstellung.Compile, TypErstellung, CompilerDateiName)
            ' Messages are read beside the compiled file, while include paths are resolved
            ' relative to the source window's directory.
            If Not ADbasic_Compiler_Meldungen_Abholen(CompilerDateiName, FensterDateiname, Compilertext, EF.DateiInfo.DateiNameMitPfad) Then
                Select Case TypErstellung
                    Case eTypErstellung.MakeLib 'Libinfodatei erzeugen
                        LIB_Infodatei_erzeugen(CompilerDateiName, EF)
                    Case eTypErstellung.Compile
                        ' Exit Select skips loading onto the device but still returns success.
                        If FCompilerOptions.blnDoNotUseDevice Then Exit Select
                        Try
                            If ADwin_ist_fuer_Tico_initialisiert() Then
                                Dim TiCo As New ClassTiCo(Me.clADwinTimer.ADwin)
                                TiCo.ModulNr = FCompilerOptions.intModulAddress
                                TiCo.LoadProcess_TiCo(CompilerDateiName)
                            End If
                        Catch ex As Exception
                            ' Device load failures are only shown to the user and do not change
                            ' the returned result.
                            MsgBox(ex.Message.ToString)
                        End Try
                End Select

            Else
                Fehler = False
            End If
            Return Fehler

        Finally
            ' Side files are kept when FCompiler.isExtOutput is set; the compiled Compile target
            ' is always removed.
            If Not FCompiler.isExtOutput Then ADbasic_Zusatzdateien_Loeschen(CompilerDateiName)
            If TypErstellung = eTypErstellung.Compile Then
                If FileExists(CompilerDateiName) Then System.IO.File.Delete(CompilerDateiName)
            End If
        End Try
    End Function


    ''' <summary>
    ''' Unlike BinDateiErstellen, True here means success; False means a changed project file was
    ''' not saved, the project compiler call failed or an .ERR file was found.
    ''' </summary>
    Private Function TiCoBinDateiErstellen(ByVal E As FEditorFenster, ByVal TypErstellung As eTypErstellung) As Boolean
        Dim CompilerDateiName As String = ""
        ' The function result starts as True, so only the failure branches below change it.
        TiCoBinDateiErstellen = True
        Dim Extension As String
        Try
            AlleFehler_Loeschen(True)
            Geaenderte_Includes_Speichern()
            ' Returning inside the Try still runs the Finally, which brings the output pane
            ' forward if errors are already shown.
            If Not Geaenderte_BAS_Projektdateien_Speichern() Then Return False
            Geaendertes_Projekt_Speichern()
            Extension = ".TI" & FCompilerOptions.TiCoNr.Trim
            If TypErstellung = eTypErstellung.Compile Then
                ' Project builds always use the ".TI" extension. The Compile target goes to the
                ' temp directory under the project's file name, while other build types write
                ' beside the project file.
                CompilerDateiName = System.IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, System.IO.Path.ChangeExtension(System.IO.Path.GetFileName(FProject.strAktuellesProjekt), Extension))
            Else
                CompilerDateiName = System.IO.Path.ChangeExtension(FProject.strAktuellesProjekt, Extension)
            End If

            CompilerOutput_Loeschen()
            UcAusgaben.OutputFenster.Refresh()

            ADbasic_Zusatzdateien_Loeschen(CompilerDateiName)

            Dim Compilertext As New List(Of String)
            ' A failed compiler call returns False before any message file is read.
            If Not FCompiler.TiCoBasic_Comiler_aufrufen_Projekt(Compilertext, TypErstellung = eTypErstellung.Compile, TypErstellung, CompilerDateiName) Then Return False

            If Not ADbasic_Compiler_Meldungen_Abholen(CompilerDateiName, FProject.strAktuellesProjekt, Compilertext) Then
                Select Case TypErstellung
                    Case eTypErstellung.Compile
                        Try
                            ' A missing binary is reported, and otherwise it is loaded only when
                            ' device use is allowed and the device is initialized.
                            If Not FileExists(CompilerDateiName) Then
                                Fehlermeldung(eFehlermeldung.Keine_Compiler_Datei)
                            ElseIf Not FCompilerOptions.blnDoNotUseDevice AndAlso ADwin_ist_fuer_Tico_initialisiert() Then
                                Dim TiCo As New ClassTiCo(Me.clADwinTimer.ADwin)
                                TiCo.ModulNr = FCompilerOptions.intModulAddress
                                TiCo.LoadProcess_TiCo(CompilerDateiName)
                            End If
                        Catch ex As Exception
                            MsgBox(ex.Message.ToString)
                        Finally
                            ' The temporary binary is deleted whether loading succeeded, failed or
                            ' was skipped.
                            System.IO.File.Delete(CompilerDateiName)
                        End Try
                End Select
            Else
                TiCoBinDateiErstellen = False
            End If
            If Not FCompiler.isExtOutput Then ADbasic_Zusatzdateien_Loeschen(CompilerDateiName)

        Finally
            'Die Dateien dürfen nicht gelöscht werden, da das Kompilieren gleich darauf abgebrochen wird
            If UcAusgaben.OutputFenster.Fehler_vorhanden Then
                UcAusgaben.BringeDasOutPutFensterInDenVordergrund()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True and sets Wert when the toolbar text parses as an Integer. Otherwise it reverts
    ''' the text box's last edit and returns False, leaving Wert unchanged.
    ''' </summary>
    Public Function IsProcessDelayValid(ByVal ProcessNo As Integer, ByRef Wert As Integer) As Boolean
        Try
            Wert = Integer.Parse(Me.ToolStripTextBoxProcessDelay.Text)
            Return True
        Catch ex As Exception
            Me.ToolStripTextBoxProcessDelay.Undo()
            Return False
        End Try
    End Function
End Class
End Namespace
