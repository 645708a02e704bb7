' Drives the TiCo build and scan workflow of the main window, drives the device process toolbar,
' prints the active editor and handles closing. Parameter_Scannen picks the source to scan. It
' uses either the live editor or a saved snapshot loaded into a hidden editor window. It scans one
' file or every project file, then computes parameter usage and runs queued file deletions.
' BinDateiErstellen builds a single file and TiCoBinDateiErstellen builds the whole project. Both
' wrap the compiler call in project PreBuild/PostBuild steps and load a Compile result onto the
' device. Print and close handlers copy editor state into a shared print window and save the dock
' layout.
Imports ADbasic6.ModulGlobal
Imports System.IO
Imports System.Drawing.Printing
Imports AlreVia.Driver
Imports System.ComponentModel
Imports ADbasic6.Interfaces.MainWindow
Imports System.Security.Permissions
Imports System.Runtime.InteropServices
Imports QWhale.Common
Imports QWhale.Syntax
Imports QWhale.Editor
Imports System.Drawing.Drawing2D
Imports QWhale.Syntax.Parsers

Namespace ADbasic6
Partial Public Class FHauptform
    Inherits System.Windows.Forms.Form


#Region "TixBasic Compiler Aufruf"

    ''' <summary>
    ''' Chooses among three cases: an unsaved BAS document, a saved file outside the project, or the
    ''' whole project. Whatever path is taken, including early Exit Sub, the inner Finally computes
    ''' usage and the outer Finally executes the queued file operations.
    ''' </summary>
    Private Sub Parameter_Scannen()
        ParFParScan.Benutzung_Loeschen()
        Dim Editor, EWO As FEditorFenster
        Dim Projekt As Boolean
        Dim EditorDatei As String = ""
        Dim OutputDatei As String
        ' Collects file operations such as deletions of temporary copies; they are only carried
        ' out when Ausfuehren is called at the end of the method.
        Dim dat As ClassDateiOperationen
        dat = New ClassDateiOperationen

        Alle_Par_FPAr_Benutzungen_Loeschen()
        Editor = ActiveMdiEditorFenster()
        If Editor Is Nothing Then
            Editor = New FEditorFenster(False)
            Editor.DateiInfo.Pfad = "."
        End If

        Projekt = False
        CompilerOutput_Loeschen()

        If Geaenderte_Inc_Dateien_Fuers_Scannen_zwischenSpeichern(dat) Then
            Try
                Try
                    ' Compilerdateien aufrufen
                    With FProject
                        If Editor.DateiInfo.Pfad = "" Then
                            ' Datei ist noch nicht gespeichert ----------------
                            If Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                                ' Unsaved UnknowFiles
                                EditorDatei = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "TiCoBasic.bas".ToLower) ' besser als G_return Funktion zu machen
                                ' The deletion of the temporary copy is queued before the copy is
                                ' written, so it is removed even when the scan below fails and
                                ' leaves early.
                                dat.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, EditorDatei, "")
                                ' eine temp Datei aufmachen damit der Compiler frei ist für die Kompilierung
                                Editor.Datei_SpeichernAls(EditorDatei, Editor.DateiInfo.DateiTyp, False)
                                Editor.Parser.Unmark_All()
                                EWO = New FEditorFenster(False) ' muss versteckt gemacht werden, da IFDEF die selbe Datei bearebeten kann und der Benutzer beides am Bildschirm hätte.
                                EWO.Datei_Laden(EditorDatei, False, True)

                                ' A failed scan clears all usage entries before leaving, so no
                                ' partial results remain; the Finally blocks still run.
                                If Not BinDateiScannen(EWO, False, Editor.DateiInfo.Dateiname, Editor.DateiInfo.Dateiname) Then
                                    Alle_Par_FPAr_Benutzungen_Loeschen()
                                    Exit Sub
                                End If
                            Else
                                ' Unsaved documents of any type other than BAS are not scanned at
                                ' all.
                                Exit Sub
                            End If
                            '  --- Datei ist schon gespeichert
                        Else
                            If .IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad) Then Projekt = True
                            If ActiveMdiEditorFenster() Is Nothing Then Projekt = True


                            If Projekt = False Then
                                ' Einzeldatei compilieren -----------
                                If Not (Editor.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Then Exit Sub
                                ' A file changed in the editor or on disk is scanned from a
                                ' snapshot, e.g. C:\p\Main.bas is saved as C:\p\Main.sav.bas,
                                ' which is then loaded into a hidden window.
                                If Editor.DateiInfo.Geaendert Or Editor.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                    EditorDatei = Path.ChangeExtension(Editor.DateiInfo.DateiNameMitPfad, _
                                      ".sav.bas")
                                    dat.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, EditorDatei, "")
                                    ' If saving the snapshot fails the scan is abandoned; the
                                    ' queued deletion of the snapshot still runs in the outer
                                    ' Finally.
                                    If Not Editor.Datei_SpeichernAls(EditorDatei, Editor.DateiInfo.DateiTyp, False) Then Exit Sub
                                    Editor.Parser.Unmark_All()

                                    EWO = New FEditorFenster(False)
                                    EWO.Datei_Laden(EditorDatei, False, True)
                                    If Not BinDateiScannen(EWO, False, Editor.DateiInfo.DateiNameMitPfad, "") Then
                                        Alle_Par_FPAr_Benutzungen_Loeschen()
                                        Exit Sub
                                    End If
                                Else
                                    ' wenn die Datei nicht verändert wurde nehme Diese
                                    Editor.Parser.Unmark_All()
                                    ' An unchanged file is scanned directly from its visible
                                    ' editor, so no copy is written.
                                    If Not BinDateiScannen(Editor, False, Editor.DateiInfo.DateiNameMitPfad, "") Then
                                        Alle_Par_FPAr_Benutzungen_Loeschen()
                                        Exit Sub
                                    End If
                                End If
                            Else
                                ' Projekt compilieren ----------------
                                ' Compiler Files Liste
                                ' Fenster Liste aufbauen

                                Dim liste As List(Of ClassTiCoScan)
                                Dim EWOG As FEditorFenster = Nothing
                                liste = New List(Of ClassTiCoScan)
                                ' The loop variable is typed, so every MDI child must be an
                                ' FEditorFenster here, otherwise the conversion throws.
                                For Each EWOG In MdiChildren
                                    EWOG.Parser.Unmark_All()
                                Next
                                ' Entries whose extension is not .BAS (compared in upper case) are
                                ' skipped. Open windows contribute a snapshot when changed, or
                                ' else themselves. Unopened files are loaded into a hidden window
                                ' and only added when their type is BAS.
                                For Each Eintrag In FProject.ClassProjektEintrag.ProjektEintraege

                                    EditorDatei = Path.Combine(Eintrag.Pfad, Eintrag.Dateiname)
                                    If Path.GetExtension(EditorDatei).ToUpper <> ".BAS" Then Continue For
                                    ' The branch below uses EWOG as the already open window for
                                    ' this file, so it relies on this call having set it.
                                    If IstDieDateiBereitsOffen(EditorDatei, EWOG) Then
                                        ' wenn die Datei schon offen ist 
                                        If Not EWOG.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                                            ' Libfiles werden separet kompiliert

                                            If Not (EWOG.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Then Exit Sub

                                            If EWOG.DateiInfo.Geaendert Or EWOG.DateiInfo.Hat_sich_die_Quelldatei_geaendert Then
                                                ' Same snapshot naming as the single-file case: the
                                                ' project file's extension is replaced by .sav.bas.
                                                OutputDatei = Path.ChangeExtension(EWOG.DateiInfo.DateiNameMitPfad, ".sav.bas")
                                                dat.Neue_Operation(ClassDateiOperationen.eOperation.Loeschen, OutputDatei, "")
                                                EWOG.Datei_SpeichernAls(OutputDatei, ClassDateiInfo.eDateityp.BAS, False)
                                                EWOG.Parser.Unmark_All()


                                                EWO = New FEditorFenster(False)
                                                EWO.Datei_Laden(OutputDatei, False, True)
                                                liste.Add(New ClassTiCoScan(EWO, EWO.DateiInfo.DateiNameMitPfad, Eintrag))
                                            Else
                                                liste.Add(New ClassTiCoScan(EWOG, EWOG.DateiInfo.DateiNameMitPfad, Eintrag))
                                            End If
                                        End If
                                    Else
                                        EWOG = New FEditorFenster(False)
                                        EWOG.Datei_Laden(EditorDatei, True, True)
                                        If EWOG.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS Then
                                            liste.Add(New ClassTiCoScan(EWOG, EWOG.DateiInfo.DateiNameMitPfad, Eintrag))
                                        End If
                                    End If

                                    ' suchen welche Datei scanbar ist
                                Next
                                ' With no scannable BAS file the project scan is skipped, but
                                ' usage is still computed in the Finally.
                                If liste.Count > 0 Then
                                    ProjektDateienScannen(liste)
                                End If
                            End If
                        End If

                    End With
                Finally
                    ' Runs on every exit path of the Try block, using the active editor or the
                    ' hidden placeholder.
                    ParFParScan.Benutzung_Berechnen(Editor, FPar, True, UcAusgaben.ParameterScan.LVDetails)
                End Try
            Finally
                ' Queued deletions of temporary copies run here, after the usage has been
                ' computed from them, including after every Exit Sub above.
                dat.Ausfuehren()
            End Try
        Else
            dat.Ausfuehren()
        End If

    End Sub

#End Region



#Region "ADbasic - Allgemeines"
    ''' <summary>
    ''' Only visible editor windows have their error marks removed; hidden windows created for
    ''' scanning or compiling are left as they are.
    ''' </summary>
    Public Sub AlleFehler_Loeschen(Optional ByVal AuchDieInfoListe As Boolean = False)
        Dim EWO As FEditorFenster
        For Each EWO In MdiChildren
            If EWO.Visible Then EWO.Parser.Unmark_Errors()
        Next

    End Sub

    ''' <summary>
    ''' The info file name appends "Info" to the existing extension, e.g. Motor.TL3 becomes
    ''' Motor.TL3Info. The file is written beside the library, and the first hidden window that
    ''' holds this file is then closed.
    ''' </summary>
    Public Sub LIB_Infodatei_erzeugen(ByVal Dateiname As String, ByVal Fenster As FEditorFenster)
        Dim SW As StreamWriter
        Dim EWO As FEditorFenster

        Dateiname = Path.ChangeExtension(Dateiname, Path.GetExtension(Dateiname) & "Info")
        ' Append is False, so an existing info file is overwritten; text is written as ISO-8859-1.
        SW = New StreamWriter(Dateiname, False, System.Text.Encoding.GetEncoding("iso8859-1"))

        Fenster.Parser.Struktur.SchreibeLIB_Info(SW)
        SW.Close()

        For Each EWO In MdiChildren
            If Not EWO.Visible Then
                ' The path comparison ignores case, so C:\P\MOTOR.TL3Info matches
                ' c:\p\Motor.TL3Info.
                If String.Compare(EWO.DateiInfo.DateiNameMitPfad, Dateiname, True) = 0 Then
                    EWO.Close()
                    Exit Sub
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Finally runs on every exit, so PostBuild runs after a compiler error too, but only once the
    ''' PreBuild step has passed. A failed PostBuild only changes the result when the Try block
    ''' reached its end, because an earlier Return has already fixed the value.
    ''' </summary>
    Public Function BinDateiErstellen(ByVal Editor As FEditorFenster, ByVal OutputLoeschen As Boolean, ByVal TypErstellung As eTypErstellung, Optional ByVal ADwinCLib As Boolean = False) As Boolean
        Dim FehlerGefunden As Boolean
        Dim OutputDatei As String
        Dim Endung As String
        Dim DummyString As String
        Dim EWO As FEditorFenster
        Dim KategorieEditor As Char() = " 1234567890ABCDE".ToCharArray
        Dim Ergebnis As Boolean
        Dim CompilerDatei As String = "TiCoBasic.bas".ToLower
        Dim CompilerConfigFile As String = ""
        Dim BuildGestartet As Boolean = False

        OutputDatei = ""
        DummyString = ""
        EWO = Nothing
        ' Errors are assumed until the compiler messages report none; Ergebnis starts True and is
        ' only lowered by compiler errors or a failed PostBuild.
        FehlerGefunden = True
        Ergebnis = True
        Try
            ' Exit Function here returns False, the default of the function's return value,
            ' because Return Ergebnis at the end is skipped; the Finally still runs with
            ' BuildGestartet False.
            If Editor Is Nothing Then Exit Function
            EWO = Editor
            If EWO.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then Exit Function

            AlleFehler_Loeschen()
            Geaenderte_Includes_Speichern()

            If Not Geaenderte_Bas_Datei_Speichern(EWO) Then Return False

            ' Compile accepts only BAS files and MakeLib only LIB files; MakeBin and
            ' CreateCallTreeInfoFile are not type checked here.
            If TypErstellung = eTypErstellung.Compile Then
                If Not (EWO.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.BAS) Then Return False
            End If

            If TypErstellung = eTypErstellung.MakeLib Then
                If Not (EWO.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB) Then Return False
            End If

            If EWO.DateiInfo.Pfad = "" Then Return False

            ' The suffix takes the trimmed TiCoNr, e.g. " 3 " gives .TL3 for a library and .TI3
            ' for every other build type.
            If TypErstellung = eTypErstellung.MakeLib Then
                Endung = ".TL" & FCompilerOptions.TiCoNr.Trim
            Else
                Endung = ".TI" & FCompilerOptions.TiCoNr.Trim
            End If

            ' A Compile output goes to the temp directory under the bare file name, e.g.
            ' C:\p\Main.bas becomes %TEMP%\Main.TI3, and is deleted in the Finally; other types
            ' write beside the source as C:\p\Main.TI3.
            If (TypErstellung = eTypErstellung.Compile) Then
                OutputDatei &= _
                    Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, _
                      Path.ChangeExtension(Path.GetFileName(EWO.DateiInfo.DateiNameMitPfad), Endung))
            Else
                OutputDatei &= Path.ChangeExtension(EWO.DateiInfo.DateiNameMitPfad, Endung)
            End If
            DummyString = EWO.DateiInfo.DateiNameMitPfad
            EWO.Parser.Unmark_All()

            ' PreBuild only runs when OutputLoeschen is set and the file is in the project, with
            ' code C, MB or ML by type. A failed PreBuild returns before BuildGestartet is set, so
            ' no PostBuild follows.
            If OutputLoeschen Then
                CompilerOutput_Loeschen()
                If FProject.IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad) Then
                    Select Case TypErstellung
                        Case eTypErstellung.Compile
                            If Not FProject.PreBuild(UcAusgaben.OutputFenster, "C") Then
                                Return False
                            End If
                        Case eTypErstellung.MakeBin
                            If Not FProject.PreBuild(UcAusgaben.OutputFenster, "MB") Then
                                Return False
                            End If
                        Case eTypErstellung.MakeLib
                            If Not FProject.PreBuild(UcAusgaben.OutputFenster, "ML") Then
                                Return False
                            End If
                    End Select
                End If
            End If
            ' From here on the Finally block runs the matching PostBuild step.
            BuildGestartet = True

            Select Case TypErstellung
                Case eTypErstellung.CreateCallTreeInfoFile
                    UcAusgaben.OutputFenster.NeueZeile("Compile: " & DummyString, True, True)
                Case eTypErstellung.Compile
                    UcAusgaben.OutputFenster.NeueZeile("Compile: " & DummyString, True, True)
                Case eTypErstellung.MakeBin
                    UcAusgaben.OutputFenster.NeueZeile("Create Bin File: " & OutputDatei, True, True)
                Case eTypErstellung.MakeLib
                    UcAusgaben.OutputFenster.NeueZeile("Create Lib File: " & OutputDatei, True, True)
            End Select

            If TypErstellung = eTypErstellung.Compile OrElse TypErstellung = eTypErstellung.MakeBin Then Pruefe_Simulink_RTW_zu_LIC(True) ' Bei den FPar_Changed immer
            ' Removes auxiliary files left from a previous build of the same output before the
            ' compiler runs.
            ADbasic_Zusatzdateien_Loeschen(OutputDatei)

            Dim listString As New List(Of String)
            ' Compiler messages are gathered in listString; the third argument is True only for a
            ' Compile build.
            FCompiler.TiCoBasic_Comiler_aufrufen(EWO, listString, TypErstellung = eTypErstellung.Compile, TypErstellung, OutputDatei)
            ' A True result is treated as a failed build and makes the function return False.
            FehlerGefunden = ADbasic_Compiler_Meldungen_Abholen(OutputDatei, DummyString, listString, EWO.DateiInfo.DateiNameMitPfad)

            ' After a clean build a library gets its info file. A Compile result is loaded onto
            ' the device only when device use is enabled and the device is initialized. Device
            ' exceptions are reported but leave the result True.
            If Not FehlerGefunden Then
                Select Case TypErstellung
                    Case eTypErstellung.MakeLib
                        LIB_Infodatei_erzeugen(OutputDatei, EWO)
                    Case eTypErstellung.Compile
                        If Not FCompilerOptions.blnDoNotUseDevice Then
                            Try
                                If ADwin_ist_fuer_Tico_initialisiert() Then
                                    Dim ticoInstanz As ClassTiCo = New ClassTiCo(clADwinTimer.ADwinDevice, Me)
                                    ticoInstanz.ModulNr = FCompilerOptions.intModulAddress
                                    ticoInstanz.LoadProcess_TiCo(OutputDatei)
                                End If
                            Catch errs As ADwinSystemException
                                ADwinFehlermeldung(errs, "Compile", Me)
                            Catch errs As Exception
                                Fehlermeldung(errs, Me)
                            End Try
                        End If
                End Select
            Else
                Ergebnis = False
            End If
        Finally
            ' Same conditions as the PreBuild call, including OutputLoeschen and a non-null
            ' editor, so PostBuild never runs without a preceding PreBuild check.
            If BuildGestartet AndAlso OutputLoeschen AndAlso Editor IsNot Nothing Then
                If FProject.IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad) Then
                    Select Case TypErstellung
                        Case eTypErstellung.Compile
                            If Not FProject.PostBuild(UcAusgaben.OutputFenster, "C") Then
                                Ergebnis = False
                            End If
                        Case eTypErstellung.MakeBin
                            If Not FProject.PostBuild(UcAusgaben.OutputFenster, "MB") Then
                                Ergebnis = False
                            End If
                        Case eTypErstellung.MakeLib
                            If Not FProject.PostBuild(UcAusgaben.OutputFenster, "ML") Then
                                Ergebnis = False
                            End If
                    End Select
                End If
            End If
            ' Auxiliary files are kept only when the compiler reports external output; the
            ' temporary Compile binary is removed after it has been loaded to the device.
            If Not FCompiler.isExtOutput() Then ADbasic_Zusatzdateien_Loeschen(OutputDatei)
            If TypErstellung = eTypErstellung.Compile AndAlso FileExists(OutputDatei) Then
                File.Delete(OutputDatei)
            End If
        End Try

        Return Ergebnis
    End Function

    ''' <summary>
    ''' Builds the whole current project rather than one file. It saves includes, changed BAS
    ''' project files and the project first. The output is named after the project file, and pre-
    ''' and post-build run only when E belongs to the project. PostBuild results do not change the
    ''' return value.
    ''' </summary>
    Private Function TiCoBinDateiErstellen(ByVal E As FEditorFenster, ByVal TypErstellung As eTypErstellung) As Boolean

        Dim OutputDatei As String
        Dim Endung As String
        Dim Ergebnis As Boolean
        Dim BuildGestartet As Boolean = False

        OutputDatei = ""
        Ergebnis = True

        Try
            AlleFehler_Loeschen(True)
            Geaenderte_Includes_Speichern()
            ' A failed save aborts before BuildGestartet is set, so the Finally runs no PostBuild.
            If Not Geaenderte_BAS_Projektdateien_Speichern() Then Return False
            Geaendertes_Projekt_Speichern()

            Endung = ".TI" & FCompilerOptions.TiCoNr.Trim
            If (TypErstellung = eTypErstellung.Compile) Then
                OutputDatei &= _
                    Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, _
                      Path.ChangeExtension(Path.GetFileName(FProject.strAktuellesProjekt), _
                        Endung))
            Else
                ' The project file path with its extension replaced, e.g. TiCoNr "3" gives
                ' C:\p\Demo.TI3 beside the project file.
                OutputDatei &= Path.ChangeExtension(FProject.strAktuellesProjekt, Endung)
            End If

            CompilerOutput_Loeschen()

            ' E is dereferenced here and in the Finally, so it must not be Nothing.
            If FProject.IstDieDateiImProjekt(E.DateiInfo.DateiNameMitPfad) Then
                Select Case TypErstellung
                    Case eTypErstellung.Compile
                        If Not FProject.PreBuild(UcAusgaben.OutputFenster, "C") Then
                            Return False
                        End If
                    Case eTypErstellung.MakeBin
                        If Not FProject.PreBuild(UcAusgaben.OutputFenster, "MB") Then
                            Return False
                        End If
                    Case eTypErstellung.MakeLib
                        If Not FProject.PreBuild(UcAusgaben.OutputFenster, "ML") Then
                            Return False
                        End If
                End Select
            End If
            BuildGestartet = True

            UcAusgaben.OutputFenster.Refresh()

            ADbasic_Zusatzdateien_Loeschen(OutputDatei)
            Dim listString As New List(Of String)
            If Not FCompiler.TiCoBasic_Comiler_aufrufen_Projekt(listString, TypErstellung = eTypErstellung.Compile, TypErstellung, OutputDatei) Then Return False
            ' False means no errors were reported, matching the meaning of the same call in
            ' BinDateiErstellen.
            If Not ADbasic_Compiler_Meldungen_Abholen(OutputDatei, FProject.strAktuellesProjekt, listString, "") Then
                Select Case TypErstellung
                    Case eTypErstellung.Compile
                        Try
                            ' A missing output file is reported instead of loaded; the inner
                            ' Finally deletes the output in every Compile case, which does not
                            ' throw when the file is absent.
                            If Not FileExists(OutputDatei) Then
                                Fehlermeldung(eFehlermeldung.Keine_Compiler_Datei, "")
                            ElseIf Not FCompilerOptions.blnDoNotUseDevice AndAlso ADwin_ist_fuer_Tico_initialisiert() Then
                                Dim ticoinst As ClassTiCo
                                ticoinst = New ClassTiCo(clADwinTimer.ADwinDevice, Me)
                                ticoinst.ModulNr = FCompilerOptions.intModulAddress
                                ticoinst.LoadProcess_TiCo(OutputDatei)
                            End If
                        Catch errs As Exception
                            ' Loading errors are only shown in a message box and leave Ergebnis
                            ' True.
                            MsgBox(errs.Message.ToString)
                        Finally
                            File.Delete(OutputDatei)
                        End Try
                End Select
            Else
                Ergebnis = False
            End If

            If Not FCompiler.isExtOutput Then ADbasic_Zusatzdateien_Loeschen(OutputDatei)
        Finally
            ' PostBuild return values are discarded here, unlike in BinDateiErstellen.
            If BuildGestartet AndAlso FProject.IstDieDateiImProjekt(E.DateiInfo.DateiNameMitPfad) Then
                Select Case TypErstellung
                    Case eTypErstellung.Compile
                        FProject.PostBuild(UcAusgaben.OutputFenster, "C")
                    Case eTypErstellung.MakeBin
                        FProject.PostBuild(UcAusgaben.OutputFenster, "MB")
                    Case eTypErstellung.MakeLib
                        FProject.PostBuild(UcAusgaben.OutputFenster, "ML")
                End Select
            End If
            ' On any exit path the output window is raised when it holds errors.
            If UcAusgaben.OutputFenster.Fehler_vorhanden Then UcAusgaben.BringeDasOutPutFensterInDenVordergrund()
        End Try

        Return Ergebnis
    End Function

#End Region


#Region "ADwin"

#Region "Prozessdelay bearbeiten"
    ''' <summary>
    ''' ProcessNo is not read here; the value comes from the toolbar text. Integer.Parse accepts
    ''' surrounding blanks and a sign, e.g. " -5 " gives -5. Text such as "12a" or "3000000000"
    ''' throws, which undoes the last edit and returns False.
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

    ''' <summary>
    ''' A new ClassTiCo is created per call with the configured module address; only a wrong-driver
    ''' result is reported, other results are ignored.
    ''' </summary>
    Public Sub StartADwinProcess(ByVal ProcessNo As Integer)
        Dim ticoinst As ClassTiCo
        If ADwin_ist_fuer_Tico_initialisiert() Then
            ticoinst = New ClassTiCo(clADwinTimer.ADwinDevice, Me)
            ticoinst.ModulNr = FCompilerOptions.intModulAddress
            If ticoinst.Start_Process_TiCo(ProcessNo) = ClassTiCo.retTyp.FalscherTreiber Then
                Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
            End If
        End If
    End Sub

    Public Sub StopADwinProcess(ByVal ProcessNo As Integer)
        Dim ticoinst As ClassTiCo
        If ADwin_ist_fuer_Tico_initialisiert() Then
            ticoinst = New ClassTiCo(clADwinTimer.ADwinDevice, Me)
            ticoinst.ModulNr = FCompilerOptions.intModulAddress
            If ticoinst.Stop_Process_TiCo(ProcessNo) = ClassTiCo.retTyp.FalscherTreiber Then
                Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike start and stop, this does not check device initialization first; any exception from
    ''' setting the delay or from AllesLesen is shown in a message box.
    ''' </summary>
    Public Sub SetADwinProcessDelay(ByVal ProcessNo As Integer, ByVal value As Integer)
        Dim Ticoinst As ClassTiCo
        Try
            Ticoinst = New ClassTiCo(clADwinTimer.ADwinDevice, Me)
            Ticoinst.ModulNr = FCompilerOptions.intModulAddress
            Ticoinst.Set_Delay_TiCo(ProcessNo, value)
            clADwinTimer.AllesLesen()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Validating, Leave and Enter all call Delay_Prufen_und_Setzen, so one edit can send the same
    ''' delay more than once; after ESC, neither Validating nor Leave sends anything.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ToolStripTextBoxProcessDelay.Validating
        If Not Me.ToolStripTextBoxProcessDelay.ESC_Gedrueckt Then
            Delay_Prufen_und_Setzen()
        End If
    End Sub

    ''' <summary>
    ''' Requires an active editor window, whose process number selects the device process that
    ''' receives the delay.
    ''' </summary>
    Private Sub Delay_Prufen_und_Setzen()
        Dim Wert As Integer
        Dim EF As FEditorFenster
        EF = ActiveMdiEditorFenster()
        If IsProcessDelayValid(EF.DateiInfo.Processnumber, Wert) Then
            SetADwinProcessDelay(EF.DateiInfo.Processnumber, Wert)
        End If
    End Sub

    Private Sub ToolStripTextBoxProcessDelay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBoxProcessDelay.KeyDown
        If e.KeyValue = Keys.Enter Then
            Delay_Prufen_und_Setzen()
            ' Selecting the text after Enter lets the next value overwrite it directly.
            Me.ToolStripTextBoxProcessDelay.SelectAll()
        End If
    End Sub

    Private Sub ToolStripTextBoxProcessDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.Enter
        ' Yellow marks the box while it has focus; Leave restores the normal window colour.
        Me.ToolStripTextBoxProcessDelay.BackColor = Color.Yellow
    End Sub

    Private Sub ToolStripTextBoxProcessDelay_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.Leave
        Me.ToolStripTextBoxProcessDelay.BackColor = SystemColors.Window
        If Not Me.ToolStripTextBoxProcessDelay.ESC_Gedrueckt Then
            Delay_Prufen_und_Setzen()
        End If
    End Sub

    ''' <summary>
    ''' The background follows the enabled state so a disabled box looks inactive.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.EnabledChanged
        If Me.ToolStripTextBoxProcessDelay.Enabled Then
            Me.ToolStripTextBoxProcessDelay.BackColor = SystemColors.Window
        Else
            Me.ToolStripTextBoxProcessDelay.BackColor = SystemColors.Control
        End If
    End Sub

#End Region

    Private Sub ToolStripTextBoxDeviceNo_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus is passed straight to the standard toolbar, so this box does not keep it.
        Me.ToolStripStandard.Focus()
    End Sub

#End Region

#Region "Hauptmenu"
#Region "Ansicht"
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, _
      ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' Shown modally; afterwards build, project and Simulink controls are set up again.
        FAboutBox.ShowDialog(Me.oberstes_Fenster)
        BuildMenusEinstellen()
        ProjectMenusEinstellen()
        Simulink_Bedienelemente_einstellen()

    End Sub

    ''' <summary>
    ''' Makes the standard toolbar and status strip visible and checks the toolbar menu items. It
    ''' then empties every dock panel before re-docking, the project window on top and parameters,
    ''' processes and registers below, with the parameter panel in front.
    ''' </summary>
    Private Sub RestoreDefaultLayoutToolStripMenuItem_Click(ByVal sender As Object, _
      ByVal e As EventArgs) Handles RestoreDefaultLayoutToolStripMenuItem.Click
        Me.ToolStripStandard.Visible = True
        Me.MenuItemStandardToolbar.Checked = True
        Me.StatusStrip.Visible = True
        Me.MenuItemStatusBar.Checked = True
        Me.MenuItemADtoolsToolbar.Checked = True
        Me.MenuItemEditorToolbar.Checked = True
        Me.MIADsimToolbar.Checked = True
        Me.classUcDockManager.PanelsLeeren()
        Me.classUcDockManager.Docken(FProject, ClassUcDockManager.enuDockTyp.Oben)
        Me.classUcDockManager.Docken(FPar, ClassUcDockManager.enuDockTyp.Unten)
        Me.classUcDockManager.Docken(FProcess, ClassUcDockManager.enuDockTyp.Unten)
        Me.classUcDockManager.Docken(FRegister, ClassUcDockManager.enuDockTyp.Unten)
        UcAusgaben.StandardLayOut_Setzen()
        FPar.PanMain.BringToFront()
    End Sub
#End Region


#End Region

#Region "Drucken"
    ''' <summary>
    ''' Copies parser, source, selection and outlining of the active editor into the shared print
    ''' window. Custom drawing is switched off during printing, and the Finally restores it, ends
    ''' print mode and notifies the parser even when printing throws.
    ''' </summary>
    Private Sub doPrint(ByVal Preview As Boolean)
        Dim EF As FEditorFenster


        If ActiveMdiChild Is Nothing Then Exit Sub

        EF = ActiveMdiEditorFenster()
        Try
            EF.SyntaxEdit.ADwinParser._BenutzeCustomDraw = False
            Dim PrintonlySelection As Boolean
            ' Whether only the selection is printed is read from the print window's printer
            ' settings, not from the active editor's.
            PrintonlySelection = (PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.PrintRange = PrintRange.Selection)
            EF.SyntaxEdit.ADwinParser.Drucken_einschalten(PrintonlySelection)

            PrintEditFenster.SyntaxEdit.ADwinParser = EF.SyntaxEdit.ADwinParser
            PrintEditFenster.SyntaxEdit.Source = EF.SyntaxEdit.Source
            PrintEditFenster.SyntaxEdit.Selection = EF.SyntaxEdit.Selection

            Dim collapsableLines As New List(Of IRange)
            ' Outlining and collapsed ranges are copied so the printout shows the same folded
            ' regions as the editor.
            PrintEditFenster.SyntaxEdit.Outlining.Assign(EF.SyntaxEdit.Outlining)
            CType(EF.SyntaxEdit.DisplayLines, ICollapsable).GetOutlineRanges(collapsableLines)
            CType(PrintEditFenster.SyntaxEdit.DisplayLines, ICollapsable).SetOutlineRanges(collapsableLines)

            SetzeDruckEinstellungen(PrintEditFenster, Path.Combine(EF.DateiInfo.Pfad, EF.DateiInfo.Dateiname))

            If Preview Then
                PrintEditFenster.SyntaxEdit.Printing.PrintPreviewDialog.ShowIcon = False
                PrintEditFenster.SyntaxEdit.Printing.PrintPreviewDialog.WindowState = FormWindowState.Maximized

                PrintEditFenster.SyntaxEdit.Printing.ExecutePrintPreviewDialog()
            Else
                PrintEditFenster.SyntaxEdit.Printing.Print()
            End If

        Finally
            EF.SyntaxEdit.ADwinParser.BenutzeCustomDraw = True
            EF.SyntaxEdit.ADwinParser.Drucken_ausschalten()
            EF.SyntaxEdit.ADwinParser.Notify()
        End Try

    End Sub

    ''' <summary>
    ''' Fills header, footer and print options of the given window from the settings dialog, then
    ''' sets its font to the configured size.
    ''' </summary>
    Private Sub SetzeDruckEinstellungen(ByRef EF As FEditorFenster, ByVal Datei As String)
        With EF.SyntaxEdit.Printing
            .Header.LeftText = If(FSettings.cbPrintHeader.Checked, FSettings.tbHeaderText.Text, "")
            .Header.RightText = Now.ToString
            .Header.FontColor = Color.Black
            ' The footer path is shortened to fit 600 at the print font; CobFontsize must hold an
            ' integer, otherwise CInt throws.
            Datei = PathShorten(Datei, 600, New Font(EF.SyntaxEdit.Font.FontFamily, CInt(FSettings.CobFontsize.Text), EF.SyntaxEdit.Font.Style))
            .Footer.LeftText = Datei
            .Footer.FontColor = Color.Black
            ' Fixed bits 454 are combined with optional flags: selection 8, syntax 32, line
            ' numbers 1, colour 16. With none set the result is 454; with all set it is 454 Or 8
            ' Or 32 Or 1 Or 16 = 511.
            .Options = CType(454 Or If(EF.SyntaxEdit.Printing.PrinterSettings.PrintRange = PrintRange.Selection, 8, 0) Or _
                                    If(FSettings.cbPrintSyntax.Checked, 32, 0) Or If(FSettings.cbPrintLinenumbers.Checked, 1, 0) Or If(FSettings.cbPrintColor.Checked, 16, 0), _
              PrintOptions)
            ' Without colour printing the gutter line numbers are forced to black.
            If Not FSettings.cbPrintColor.Checked Then
                EF.SyntaxEdit.Gutter.LineNumbersForeColor = Color.Black
            End If
            ' When a printer settings has been selected, it might cause the output size of the 
            ' text to change. This affects the scroll bars.

            EF.SyntaxEdit.Font = New Font(EF.SyntaxEdit.Font.FontFamily, CInt(FSettings.CobFontsize.Text), EF.SyntaxEdit.Font.Style)

        End With
    End Sub
#End Region

#Region "Window closings"
    ''' <summary>
    ''' Skipped when started invisibly. The dock layout is saved before asking about unsaved project
    ''' changes. Declining cancels closing and rebuilds the file tabs, as does a cancel set earlier
    ''' by another handler.
    ''' </summary>
    Private Sub FHauptform_FormClosing(ByVal sender As Object, _
      ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Not Unsichtbar_Starten Then

            Me.classUcDockManager.SaveLayoutToRegistry()

            If Not FProject.PruefeGeandert() Then e.Cancel = True

            If e.Cancel Then DateiReiter_Erzeugen()
        End If
    End Sub

    ''' <summary>
    ''' Descends through nested container controls and returns the innermost active control, which
    ''' can be Nothing when no control is active.
    ''' </summary>
    Private Function getActiveControl(ByVal Control As ContainerControl) As Object
        If TypeOf Control.ActiveControl Is ContainerControl Then
            Return getActiveControl(CType(Control.ActiveControl, ContainerControl))
        Else
            Return Control.ActiveControl
        End If
    End Function


#End Region

End Class


End Namespace
