' Builds the command line for an external compiler from the editor's file settings, the dialog
' settings and optional header comments in the source. It then starts the compiler and shows this
' form modally while a BackgroundWorker reads the compiler's standard output.
' Optionen_Zusammenbauen clears OptionsMeldung and lets EditorCompilerOptionen_suchen parse the
' header overrides. It then appends one switch per setting, using a header value in place of the
' stored one when there is one. Each launch sets ProcessIstBeendet to False, starts the process
' and then starts the worker; the Exited handler sets the flag, the worker drains the remaining
' output, and its completion sets DialogResult, which ends ShowDialog. Progress lines become
' progress-bar updates, and all other lines go into the caller's list.
Imports System.IO
Imports System.Text
Imports Microsoft.Win32
Imports QWhale.Editor
Namespace ADbasic6
Public Class FCompiler
    Inherits ADbasic6.FMuster


    ''' <summary>
    ''' Bundles the caller's text list and the started process so that both reach
    ''' BackgroundWorker_DoWork as the single argument of RunWorkerAsync.
    ''' </summary>
    Private Class cCompiler_Aufrufen_Parameter
        Public CompilerText As List(Of String)
        Public P As Process
    End Class
    ''' <summary>
    ''' Holds switches parsed from the header comments. Each field is either empty, meaning not set,
    ''' or a finished switch text ending in a space, ready to be appended to the command line.
    ''' </summary>
    Public Class EditorCompilerOptionen
        Public ADwinSystem As String = ""
        Public EventSource As String = ""
        Public Optimize As String = ""
        Public ExtOutput As String = ""
        Public Processnumber As String = ""
        Public Priority As String = ""
        Public Processdelay As String = ""
        Public Version As String = ""
        Public TimingAnalyzer As String = ""
        Public DebugMode As String = ""
        Public Stacksize As String = ""
    End Class

    ''' <summary>
    ''' Messages collected while the options are built: header parse results, help text and optimize
    ''' warnings. The list is cleared at the start of each Optionen_Zusammenbauen and printed to the
    ''' output window before the compiler starts.
    ''' </summary>
    Dim OptionsMeldung As List(Of String) = New List(Of String)

    ''' <summary>
    ''' Set by ProcessEnd from the process's Exited event and polled by the worker loop and by
    ''' Version_Auslesen. Every launch resets it to False before Start.
    ''' </summary>
    Dim ProcessIstBeendet As Boolean = False
    ''' <summary>
    ''' Hand-off for one output line. ReadProzessout writes it on the delegate's thread, and
    ''' BackgroundWorker_DoWork reads it only after the asynchronous call has completed.
    ''' </summary>
    Private globalout As String = ""

    Public Sub New()

        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Reads the value ExtOutput under a key of the current user. Returns True only when it equals
    ''' 1; when the value is absent, GetValue returns the default 0, and when the key is absent the
    ''' result stays False.
    ''' </summary>
    Public Function isExtOutput() As Boolean
        Dim erg As Boolean = False

        Dim Schl As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\ETC")
        If Schl IsNot Nothing Then
            erg = (CInt(Schl.GetValue("ExtOutput", 0)) = 1)
            Schl.Close()
        End If

        Return erg
    End Function

    ''' <summary>
    ''' Untersucht erste Zeilen des Programms ob Eingabeoptionen für den Compiler defiffiert wurden.
    ''' Diese überschreiben alle zurzeit im Dialog angegebenen Optionen
    ''' </summary>
    ''' <param name="EF">Zu untersuchendes Editorfenster</param>
    ''' <param name="Prozessor">Wird für welchen Prozessor compiliert</param>
    ''' <returns>Gefundenen Optionen</returns>
    Public Function EditorCompilerOptionen_suchen(ByVal EF As FEditorFenster, ByVal Prozessor As String) As EditorCompilerOptionen
        Dim opt As New EditorCompilerOptionen
        ' Keyword for the target processor; for example, Prozessor "9" gives "'<#T9 ". StartsWith
        ' is case-sensitive, so only this exact spelling with one trailing space matches.
        Dim SchlagWort As String = "'<#T" & Prozessor & " "
        Dim i As Integer = 0
        ' Scans from the first line and stops at the first trimmed line that does not start with
        ' an apostrophe, so options count only in the unbroken comment block at the top. An empty
        ' line also ends the scan. i is the 1-based line number used in error messages.
        For Each lines As String In EF.SyntaxEdit.Lines
            i += 1
            lines = lines.Trim()
            'Kommentar ?
            If (lines.StartsWith("'")) Then
                'Beschreibung der Compiler Optionen
                If (lines.StartsWith("'<#?")) Then
                    OptionsMeldung.Add("-----------------------------------------------------")
                    OptionsMeldung.Add(" ADwinSystem = (Pro,Gold,L16,Card,GoldII,ProII,X)")
                    OptionsMeldung.Add(" EventSource = (Timer,Extern,None)")
                    OptionsMeldung.Add(" OptimizeLevel = (0,1,2)")
                    OptionsMeldung.Add(" ExtOutput = (Ja,Nein,Yes,No,J,N,Y,N)")
                    OptionsMeldung.Add(" ProcessNumber = (1..15)")
                    OptionsMeldung.Add(" Priority = (Lo,Lo-10..Lo10,Hi)")
                    OptionsMeldung.Add(" Processdelay = (1..n)")
                    OptionsMeldung.Add(" Version = (1..n)")
                    OptionsMeldung.Add(" TimingAnalyzer =(Ja,Nein,Yes,No,J,N,Y,N)")
                    OptionsMeldung.Add(" DebugMode = (Ja,Nein,Yes,No,J,N,Y,N)")
                    OptionsMeldung.Add(" Stacksize = (1..n) only T12,T12.1")
                    OptionsMeldung.Add("")
                    OptionsMeldung.Add(" Syntax")
                    OptionsMeldung.Add("   '<#T9 ADwinSystem = Pro, Eventsource = Timer>")
                    OptionsMeldung.Add("  This Help")
                    OptionsMeldung.Add("   '<#?")
                    OptionsMeldung.Add("-----------------------------------------------------")
                End If

                'Compileroptionen suchen
                If lines.StartsWith(SchlagWort) Then
                    'Einstellungen analysieren
                    lines = lines.Substring(SchlagWort.Length)
                    ' Example: "'<#T9 ADwinSystem = Pro, Eventsource = Timer>" leaves "ADwinSystem
                    ' = Pro, Eventsource = Timer" once the prefix and the closing '>' are cut.
                    ' That splits into two settings, which give "/SP " and "/ET ".
                    If lines.EndsWith(">") Then
                        lines = lines.Substring(0, lines.Length - 1)
                    End If
                    Dim blStellen As String() = lines.Split(","c)
                    For Each stelle As String In blStellen
                        Dim sttellen As String() = stelle.Split("="c)
                        ' A setting must contain exactly one '='. Otherwise it is reported with
                        ' its line number and the remaining settings of that line are skipped,
                        ' while settings already read stay in opt. Each Exit For below has the
                        ' same effect.
                        If sttellen.GetLength(0) <> 2 Then
                            OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1}", i, stelle))
                            Exit For
                        End If

                        ' Option names and values are compared in upper case after trimming, so
                        ' "eventsource = timer" matches. xWert_Original keeps the user's spelling
                        ' for values that are copied as written into a switch.
                        Dim xOption As String = sttellen(0).ToUpper().Trim()
                        Dim xWert As String = sttellen(1).ToUpper().Trim()
                        Dim xWert_Original As String = sttellen(1).Trim()

                        Select Case xOption
                            Case "ADwinSystem".ToUpper()
                                Select Case xWert.ToUpper().Trim()
                                    Case "X".ToUpper()
                                        opt.ADwinSystem = "/SX "
                                    Case "Pro".ToUpper()
                                        opt.ADwinSystem = "/SP "
                                    Case "Gold".ToUpper()
                                        opt.ADwinSystem = "/SG "
                                    Case "L16".ToUpper()
                                        opt.ADwinSystem = "/SL "
                                    Case "Card".ToUpper()
                                        opt.ADwinSystem = "/SC "
                                    Case "GoldII".ToUpper()
                                        opt.ADwinSystem = "/SGII "
                                    Case "GoldIII".ToUpper()
                                        opt.ADwinSystem = "/SGIII "
                                    Case "ProII".ToUpper()
                                        opt.ADwinSystem = "/SPII "
                                    Case Else
                                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                        Exit For
                                End Select
                            Case "EventSource".ToUpper()
                                Select Case xWert
                                    Case "Timer".ToUpper()
                                        opt.EventSource = "/ET "
                                    Case "Event".ToUpper(), "Extern".ToUpper()
                                        opt.EventSource = "/EE "
                                    Case "None".ToUpper()
                                        opt.EventSource = "/EN "
                                    Case Else
                                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                        Exit For
                                End Select
                            Case "OptimizeLevel".ToUpper()
                                ' Only the length is checked, and a one-character value is
                                ' appended as written; for example, "2" gives "/O2 ".
                                If (xWert.Length = 1) Then
                                    opt.Optimize = "/O" & xWert_Original & " "
                                Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                    Exit For
                                End If
                            Case "ExtOutput".ToUpper()
                                Select Case xWert
                                    Case "J", "JA", "Y", "YES"
                                        opt.ExtOutput = "/EO "
                                    Case "N", "NEIN", "NO"
                                        ' "N" stores a single space instead of an empty string.
                                        ' The field therefore counts as set and overrides the
                                        ' registry default in Optionen_Zusammenbauen, while adding
                                        ' no switch.
                                        opt.ExtOutput = " "
                                    Case Else
                                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                        Exit For
                                End Select
                            Case "Processnumber".ToUpper()
                                ' The value is copied without a range check; for example,
                                ' "Processnumber = 3" gives "/PN3 ". Processdelay, Version and
                                ' StackSize below work the same way.
                                opt.Processnumber = "/PN" & xWert_Original & " "
                            Case "Priority".ToUpper()
                                Select Case xWert
                                    ' "LO" and "LO0" both map to "/PL0 ". Accepted low levels run
                                    ' from -10 to 10, and any other text is reported as an error.
                                    Case "HI"
                                        opt.Priority = "/PH "
                                    Case "LO"
                                        opt.Priority = "/PL0 "
                                    Case "LO-10"
                                        opt.Priority = "/PL-10 "
                                    Case "LO-9"
                                        opt.Priority = "/PL-9 "
                                    Case "LO-8"
                                        opt.Priority = "/PL-8 "
                                    Case "LO-7"
                                        opt.Priority = "/PL-7 "
                                    Case "LO-6"
                                        opt.Priority = "/PL-6 "
                                    Case "LO-5"
                                        opt.Priority = "/PL-5 "
                                    Case "LO-4"
                                        opt.Priority = "/PL-4 "
                                    Case "LO-3"
                                        opt.Priority = "/PL-3 "
                                    Case "LO-2"
                                        opt.Priority = "/PL-2 "
                                    Case "LO-1"
                                        opt.Priority = "/PL-1 "
                                    Case "LO0"
                                        opt.Priority = "/PL0 "
                                    Case "LO1"
                                        opt.Priority = "/PL1 "
                                    Case "LO2"
                                        opt.Priority = "/PL2 "
                                    Case "LO3"
                                        opt.Priority = "/PL3 "
                                    Case "LO4"
                                        opt.Priority = "/PL4 "
                                    Case "LO5"
                                        opt.Priority = "/PL5 "
                                    Case "LO6"
                                        opt.Priority = "/PL6 "
                                    Case "LO7"
                                        opt.Priority = "/PL7 "
                                    Case "LO8"
                                        opt.Priority = "/PL8 "
                                    Case "LO9"
                                        opt.Priority = "/PL9 "
                                    Case "LO10"
                                        opt.Priority = "/PL10 "
                                    Case Else
                                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                        Exit For
                                End Select
                            Case "Processdelay".ToUpper()
                                opt.Processdelay = "/PD" & xWert_Original & " "
                            Case "Version".ToUpper()
                                opt.Version = "/V" & xWert_Original & " "
                            Case "TimingAnalyzer".ToUpper()
                                Select Case xWert
                                    Case "J", "JA", "Y", "YES"
                                        opt.TimingAnalyzer = "/T "
                                    Case "N", "NEIN", "NO"
                                        ' As with ExtOutput, a space marks "set to off", so the
                                        ' dialog's Timing_Analyzer choice is ignored for this
                                        ' file.
                                        opt.TimingAnalyzer = " "
                                    Case Else
                                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                        Exit For
                                End Select

                            Case "DebugMode".ToUpper()
                                Select Case xWert
                                    Case "J", "JA", "Y", "YES"
                                        opt.DebugMode = "/D "
                                    Case "N", "NEIN", "NO"
                                        opt.DebugMode = " "
                                    Case Else
                                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                        Exit For
                                End Select
                            Case "StackSize".ToUpper()
                                opt.Stacksize = "/PS" & xWert_Original & " "
                            Case Else
                                OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", i, stelle))
                                Exit For
                        End Select
                        ' Reached only when the setting was accepted, because every Case Else and
                        ' every format error leaves the loop before this line.
                        OptionsMeldung.Add("--> Set " & stelle)
                    Next
                End If
            Else
                'Übersetzungsoptionen kommen nur in Kommentare vor, deshalb abbrechen
                Exit For
            End If
        Next
        ' Returns the collected switches even when errors were reported; a rejected setting simply
        ' leaves its field empty.
        Return opt
    End Function

    ''' <summary>
    ''' Assembles the switch string in a fixed order: mode, language, debug, faststop and loop
    ''' count, processor, system, output name, quoted source file, event source, optimize level,
    ''' extended output, process number, priority, delay, version and timing analyzer. Header values
    ''' from EditorCompilerOptionen_suchen replace the stored settings one by one, and an empty
    ''' header field leaves the stored setting in force.
    ''' </summary>
    Private Function Optionen_Zusammenbauen(ByVal EF As FEditorFenster, ByVal Dateiname As String, ByVal TypErstellung As FHauptform.eTypErstellung, ByVal AusgabeDatei As String) As String
        Dim Optionen As String = ""

        ' Cleared before parsing so that only this build's messages are shown, because
        ' EditorCompilerOptionen_suchen appends to the same list.
        OptionsMeldung.Clear()

        Dim EditOptionen As EditorCompilerOptionen = EditorCompilerOptionen_suchen(EF, FCompilerOptions.intProcessor.ToString())
        'Programmvariante
        Select Case TypErstellung
            ' For Compile and MakeBin on T12, the stack size comes from the header if given,
            ' otherwise from the file settings; for example, a Stacksize of 2000 gives "/PS2000 ".
            ' CompileSimuLink has no case here and adds no mode switch.
            Case FHauptform.eTypErstellung.Compile, FHauptform.eTypErstellung.MakeBin
                Optionen &= "/M "
                If istT12() Then

                    If EditOptionen.Stacksize <> "" Then
                        Optionen &= EditOptionen.Stacksize
                    Else
                        Optionen &= "/PS" & EF.DateiInfo.Stacksize.ToString() & " "
                    End If
                    If (FCompilerOptions.Stack_Test) Then
                        Optionen &= "/DS "
                    End If
                End If
            Case FHauptform.eTypErstellung.MakeLib
                Optionen &= "/L "
            Case FHauptform.eTypErstellung.Scan
                Optionen &= "/OP /M "
            Case FHauptform.eTypErstellung.CreateCallTreeInfoFile
                Optionen &= "/M /OCALLTREE "
        End Select

        'Ausgabemeldungen
        If FSettings.rbDeutsch.Checked Then
            Optionen &= "/LG " 'deutsche Ausgaben
        Else
            Optionen &= "/LE "
        End If

        'Debugmode
        If TypErstellung = FHauptform.eTypErstellung.MakeLib Then
            ' Debugmode geht bei /L nicht !
        Else

            ' A header DebugMode takes precedence over the dialog's Debug_Mode. A header "N"
            ' stores a space and so suppresses /D even when the dialog enables it.
            If EditOptionen.DebugMode <> "" Then
                Optionen &= EditOptionen.DebugMode
            Else
                If FCompilerOptions.Debug_Mode Then
                    Optionen &= "/D "
                End If
            End If
        End If

        ' The faststop and loop-count switches are added only for processor numbers up to 8, and a
        ' loop count of 0 or less adds nothing.
        If FCompilerOptions.intProcessor <= 8 Then
            'faststop
            If EF.DateiInfo.Faststop Then
                Optionen &= "/FS "
            End If

            'number of loops
            If EF.DateiInfo.NumberOfLoops > 0 Then
                Optionen &= "/CO" & EF.DateiInfo.NumberOfLoops.ToString() & " "
            End If
        End If

        'Prozessor
        Optionen &= "/P" & FCompilerOptions.intProcessor.ToString() & " "

        'System
        If EditOptionen.ADwinSystem <> "" Then
            Optionen &= EditOptionen.ADwinSystem
        Else
            ' Maps the dialog's system choice to the same switch texts the header parser uses; an
            ' enum value without a case adds no system switch.
            Select Case FCompilerOptions.ADwinSystem
                Case FCompilerOptions.eADwinSystem.Pro
                    Optionen &= "/SP "
                Case FCompilerOptions.eADwinSystem.Gold
                    Optionen &= "/SG "
                Case FCompilerOptions.eADwinSystem.L16
                    Optionen &= "/SL "
                Case FCompilerOptions.eADwinSystem.Card
                    Optionen &= "/SC "
                Case FCompilerOptions.eADwinSystem.GoldII
                    Optionen &= "/SGII "
                Case FCompilerOptions.eADwinSystem.GoldIII
                    Optionen &= "/SGIII "
                Case FCompilerOptions.eADwinSystem.ProII
                    Optionen &= "/SPII "
                Case FCompilerOptions.eADwinSystem.X
                    Optionen &= "/SX "
            End Select
        End If
        'Ausgabe_Dateiname
        If AusgabeDatei <> "" Then
            ' The output name is passed without its extension; for example, "C:\out\prog.bin"
            ' becomes /A"C:\out\prog" followed by a space.
            Optionen &= "/A" & Chr(34) & IO.Path.GetDirectoryName(AusgabeDatei) & "\" & IO.Path.GetFileNameWithoutExtension(AusgabeDatei) & Chr(34) & " "
        End If

        'Dateiname
        Optionen &= Chr(34) & Dateiname & Chr(34) & " "

        'Eventsource
        If EditOptionen.EventSource <> "" Then
            Optionen &= EditOptionen.EventSource
        Else

            ' Stored event source 0, 1 or 2 maps to timer, external or none; any other number adds
            ' no switch.
            Select Case EF.DateiInfo.Eventsource
                Case 0
                    Optionen &= "/ET "
                Case 1
                    Optionen &= "/EE "
                Case 2
                    Optionen &= "/EN "
            End Select
        End If
        'optimize
        If EditOptionen.Optimize <> "" Then
            Optionen &= EditOptionen.Optimize
        Else
            ' With optimization switched off in the file settings, "/O0 " is sent; otherwise the
            ' stored level selects the switch.
            If EF.DateiInfo.Optimize Then
                If istT12() Then
                    ' T12 accepts levels 0 to 3 directly, plus 4 as /Of and 5 as /Os.
                    Select Case EF.DateiInfo.Opt_Level
                        Case 0
                            Optionen &= "/O0 "
                        Case 1
                            Optionen &= "/O1 "
                        Case 2
                            Optionen &= "/O2 "
                        Case 3
                            Optionen &= "/O3 "
                        Case 4
                            Optionen &= "/Of "
                        Case 5
                            Optionen &= "/Os "
                    End Select
                    If (FCompilerOptions.Stack_Test) Then
                        Optionen &= "/DS "
                    End If
                Else
                    ' The other compiler accepts only levels 0 to 2. Levels 3, 4 and 5 are sent as
                    ' /O2, and Warning23 names the requested level for the warning in
                    ' OptionsMeldung; for example, level 4 gives "/O2 " and a warning mentioning
                    ' 'fast'.
                    Dim Warning23 As String = ""
                    Select Case EF.DateiInfo.Opt_Level
                        Case 0
                            Optionen &= "/O0 "
                        Case 1
                            Optionen &= "/O1 "
                        Case 2
                            Optionen &= "/O2 "
                        Case 3
                            Optionen &= "/O2 "
                            Warning23 = "3"
                        Case 4
                            Optionen &= "/O2 "
                            Warning23 = "fast"
                        Case 5
                            Optionen &= "/O2 "
                            Warning23 = "size"
                    End Select
                    If (Warning23 <> "") Then
                        If (FSettings.rbEnglisch.Checked) Then
                            OptionsMeldung.Add(String.Format("Warning: Change invalid optimize level '{0}' to valid optimize level '2' Datei:{1}", Warning23, EF.DateiInfo.DateiNameMitPfad))
                        Else
                            OptionsMeldung.Add(String.Format("Warnung: Ändere ungültigen optimize level '{0}' in den gültigen optimize level '2' Datei:{1}", Warning23, EF.DateiInfo.DateiNameMitPfad))
                        End If

                    End If
                End If
            Else
                Optionen &= "/O0 "
            End If
        End If
        'Ausgabemeldungen
        If EditOptionen.ExtOutput <> "" Then
            Optionen &= EditOptionen.ExtOutput
        Else
            ' Without a header setting, /EO depends on the registry value read by isExtOutput.
            If (isExtOutput()) Then
                Optionen &= "/EO "
            End If

        End If

        'processnumber
        If EditOptionen.Processnumber <> "" Then
            Optionen &= EditOptionen.Processnumber
        Else
            ' The stored process number is used directly; for example, 2 gives "/PN2 ".
            Optionen &= "/PN" & EF.DateiInfo.Processnumber.ToString() & " "
        End If
        'priority
        If EditOptionen.Priority <> "" Then
            Optionen &= EditOptionen.Priority
        Else
            ' For the stored priority, the Hi flag gives /PH; otherwise the low-level number is
            ' used, so for example -3 gives "/PL-3 ".
            If EF.DateiInfo.PrioritaetHi Then
                Optionen &= "/PH "
            Else
                Optionen &= "/PL" & EF.DateiInfo.PrioritaetLowLevel.ToString() & " "
            End If
        End If

        'Processdelay
        If EditOptionen.Processdelay <> "" Then
            Optionen &= EditOptionen.Processdelay
        Else
            Optionen &= "/PD" & EF.DateiInfo.Delay.ToString() & " "
        End If

        'Version
        If EditOptionen.Version <> "" Then
            Optionen &= EditOptionen.Version
        Else
            Optionen &= "/V" & EF.DateiInfo.Version.ToString() & " "
        End If

        'Timing_Analyzer
        If EditOptionen.TimingAnalyzer <> "" Then
            Optionen &= EditOptionen.TimingAnalyzer
        Else
            If FCompilerOptions.Timing_Analyzer Then
                Optionen &= "/T "
            End If
        End If

        If (FProject.isSimulinkProjekt()) Then
            Optionen &= "/Delete_tmp- "
        End If
        Return Optionen

    End Function

    ''' <summary>
    ''' Exited handler for every launch in this form; it only raises the flag that ends the polling
    ''' loops.
    ''' </summary>
    Private Sub ProcessEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        ProcessIstBeendet = True
    End Sub

    ''' <summary>
    ''' Overwrites the file in ISO-8859-1. Any exception is reported and returns False, and the
    ''' caller then aborts the build.
    ''' </summary>
    Private Function Makedatei_anlegen(ByVal Datei As String, ByVal Text As String) As Boolean
        Dim erg As Boolean = False
        Try
            ' The Finally closes the writer even when WriteLine throws, and erg turns True only
            ' after a successful write.
            Dim sw As New StreamWriter(Datei, False, Encoding.GetEncoding("iso8859-1"))
            Try
                sw.WriteLine(Text)
                erg = True
            Finally
                sw.Close()
            End Try
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        End Try

        Return erg
    End Function

    ''' <summary>
    ''' Sets the dialog caption for the build type; a type without a case keeps the previous
    ''' caption.
    ''' </summary>
    Private Sub Fenstertitel(ByVal Typ As FHauptform.eTypErstellung)
        Select Case Typ
            Case FHauptform.eTypErstellung.Compile
                Me.Text = "Compile"
            Case FHauptform.eTypErstellung.MakeBin
                Me.Text = "Make Bin File"
            Case FHauptform.eTypErstellung.MakeLib
                Me.Text = "Make Lib File"
            Case FHauptform.eTypErstellung.Scan
                Me.Text = "Parameter Scan"
            Case FHauptform.eTypErstellung.CreateCallTreeInfoFile
                Me.Text = "Create Call tree Info File"
            Case FHauptform.eTypErstellung.CompileSimuLink
                Me.Text = "Compile Simulink"
        End Select

    End Sub

    Delegate Sub DelReadProzessout(ByVal P As Process)
    ''' <summary>
    ''' Blocking read of one standard-output line, run through the delegate's BeginInvoke so the
    ''' worker can keep polling for cancellation while the read waits. At end of stream, ReadLine
    ''' returns Nothing.
    ''' </summary>
    Private Sub ReadProzessout(ByVal P As Process)
        globalout = P.StandardOutput.ReadLine()
    End Sub

    ''' <summary>
    ''' Startet ADbasic.exe
    ''' </summary>
    ''' <param name="CompilerText">Erhält den Text (Fehler) vom Compiler</param>
    Friend Function ADbasic_Comiler_aufrufen(ByVal EF As FEditorFenster, ByRef CompilerText As List(Of String), ByVal AuchOhneLizens As Boolean, ByVal TypErstellung As FHauptform.eTypErstellung, ByVal Ausgabedateiname As String, Optional ByVal ADwinCLib As Boolean = False) As Boolean
        ' The caller's list object itself goes into param, so lines the worker adds appear in the
        ' caller's list. The worker clears the list first, so its earlier contents are lost.
        Dim param As New cCompiler_Aufrufen_Parameter
        ' Using disposes the process on every return path, including the early failures before
        ' Start.
        Using P As New Process


        With param
            .CompilerText = CompilerText
            .P = P
        End With

        Fenstertitel(TypErstellung)
        ' The options are built before the process is configured, so the messages in
        ' OptionsMeldung, including header errors and warnings, are printed even when the compiler
        ' file is missing.
        Dim Optionen As String = Optionen_Zusammenbauen(EF, EF.DateiInfo.DateiNameMitPfad, TypErstellung, Ausgabedateiname)
        If ADwinCLib Then
            Optionen &= " /XADwinInc2C /Delete_tmp- "
        End If
        For Each Meldung As String In OptionsMeldung
            FHauptform.UcAusgaben.OutputFenster.NeueZeile(Meldung, False, True)
        Next

        ' T12 selects a different compiler executable; a missing file is reported and nothing is
        ' started.
        If (istT12()) Then
            P.StartInfo.FileName = ADbasicCompilerT12Exe
        Else
            P.StartInfo.FileName = ADbasicCompilerExe
        End If
        If Not FileExists(P.StartInfo.FileName) Then
            Fehlermeldung(eFehlermeldung.Compiler_nicht_gefunden, P.StartInfo.FileName)

            Return False
        End If
        ' Command lines longer than 200 characters are written to Make.mak in the temp folder and
        ' passed as /MAKE"path". Only a direct command line is shown in TBParameter.
        If Optionen.Length > 200 Then
            Dim MakeName As String = Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "Make.mak")
            If Not Makedatei_anlegen(MakeName, Optionen) Then
                Return False
            End If
            P.StartInfo.Arguments = "/MAKE" & Chr(34) & MakeName & Chr(34)
        Else
            P.StartInfo.Arguments = Optionen
            FHauptform.TBParameter.Text = P.StartInfo.Arguments
        End If
        ' /OPT1 and /EO are appended after that choice, so they stay on the actual command line
        ' even when the other switches went into the make file.
        If AuchOhneLizens Then
            P.StartInfo.Arguments &= " /OPT1"
        End If
        If (TypErstellung = FHauptform.eTypErstellung.Scan) Then
            P.StartInfo.Arguments &= " /EO"
        End If

        ' The compiler runs in the source file's folder, so any relative paths it resolves refer
        ' to that folder.
        P.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(EF.DateiInfo.DateiNameMitPfad)

        ' Shell execute must be off for standard-output redirection, which the worker needs in
        ' order to read progress and messages. EnableRaisingEvents is needed for Exited, and so
        ' ProcessEnd, to fire.
        P.StartInfo.UseShellExecute = False
        P.StartInfo.RedirectStandardOutput = True
        P.StartInfo.CreateNoWindow = True

        P.EnableRaisingEvents = True

        AddHandler P.Exited, AddressOf ProcessEnd
        ' The flag is reset before Start, because resetting it afterwards could overwrite the True
        ' set by a process that ends at once.
        ProcessIstBeendet = False
        Try
            P.Start()
        Catch ex As Exception
            Fehlermeldung(ex, Me)
            Return False
        End Try


        ' The worker starts only after Start has succeeded. ShowDialog then blocks until
        ' BackgroundWorker_RunWorkerCompleted sets DialogResult: OK when the output was read to
        ' the end, Cancel after cancellation.
        BackgroundWorker.RunWorkerAsync(param)

        ProgressBar.Value = 0
        Dim DialogResult As System.Windows.Forms.DialogResult = Me.ShowDialog()

        ' When FProcessOptions.blnADwinSuper is set, the full command line is put first in the
        ' compiler text. This happens after the worker has finished, so the worker's Clear cannot
        ' remove it.
        If FProcessOptions.blnADwinSuper Then
            param.CompilerText.Insert(0, P.StartInfo.FileName & "  " & P.StartInfo.Arguments)
        End If

        ' A cancelled run adds FehlerCompilerAufruf to the text. A completed run fails only on
        ' exit codes other than 0 and 1; for example, 2 or -1 print an error line and return
        ' False.
        If DialogResult <> Windows.Forms.DialogResult.OK Then
            CompilerText.Add(FehlerCompilerAufruf)
        Else
            If P.ExitCode < 0 Or 1 < P.ExitCode Then
                FHauptform.UcAusgaben.OutputFenster.NeueZeile("Error: The compiler exited with ExitCode " & P.ExitCode.ToString() & "  Datei:   ", False, True)
                Return False
            End If
        End If

        Return DialogResult = Windows.Forms.DialogResult.OK
        End Using
    End Function

    ''' <summary>
    ''' Lines the compiler writes to standard error during T12_Compiler_Aufrufen_Simulink; a new
    ''' list is created before each start.
    ''' </summary>
    Private stdErrBuilder As List(Of String)
    ''' <summary>
    ''' Called on a thread-pool thread for each error line. Empty lines are skipped, and so is the
    ''' Nothing that marks the end of the stream.
    ''' </summary>
    Private Sub stdErrHandler(ByVal sendingProcess As Object, ByVal outLine As DataReceivedEventArgs)
        ' Implement a handler receiving error output data.    
        ' Collect the error output.    
        If (Not String.IsNullOrEmpty(outLine.Data)) Then
            stdErrBuilder.Add(outLine.Data)
        End If
    End Sub

    ''' <summary>
    ''' Startet ADbasic.exe aus dem Simulink-Kontext
    ''' </summary>
    ''' <param name="P">Process</param>
    ''' <param name="CompilerText">Erhält den Text (Fehler) vom Compiler</param>
    Friend Function T12_Compiler_Aufrufen_Simulink(ByVal P As Process, ByRef CompilerText As List(Of String), ByVal Meldung As String) As Boolean
        ' The caller supplies the process, and apart from the two settings below this method
        ' changes nothing in StartInfo. Redirection of standard output and standard error must
        ' therefore already be set, because the worker reads StandardOutput and BeginErrorReadLine
        ' requires redirected error output.
        Dim param As New cCompiler_Aufrufen_Parameter
        With param
            .CompilerText = CompilerText
            .P = P
        End With

        Fenstertitel(FHauptform.eTypErstellung.CompileSimuLink)
        ' The given Meldung is printed to the output window before the compiler starts.
        FHauptform.UcAusgaben.OutputFenster.NeueZeile(Meldung, False, True)
        P.EnableRaisingEvents = True
        P.StartInfo.CreateNoWindow = True

        AddHandler P.Exited, AddressOf ProcessEnd
        AddHandler P.ErrorDataReceived, AddressOf stdErrHandler
        ' The handler is attached and the list created before Start and BeginErrorReadLine, so no
        ' error line can arrive before the list exists.
        stdErrBuilder = New List(Of String)()

        ProcessIstBeendet = False
        Try
            P.Start()
            P.BeginErrorReadLine()
        Catch ex As Exception
            Fehlermeldung(ex, Me)
            Return False
        End Try

        BackgroundWorker.RunWorkerAsync(param)

        ProgressBar.Value = 0
        Me.Opacity = 1
        ' A process started hidden also hides this dialog through full transparency, but
        ' ShowDialog still blocks until the worker completes.
        If P.StartInfo.WindowStyle = ProcessWindowStyle.Hidden Then Me.Opacity = 0
        Dim DialogResult As System.Windows.Forms.DialogResult = Me.ShowDialog()

        ' WaitForExit without a timeout also waits for the asynchronous error handlers to finish.
        ' stdErrBuilder is therefore complete before its lines are appended after the worker's
        ' output.
        P.WaitForExit()
        For Each Line As String In stdErrBuilder
            CompilerText.Add(Line)
        Next

        If FProcessOptions.blnADwinSuper Then
            param.CompilerText.Insert(0, P.StartInfo.FileName & "  " & P.StartInfo.Arguments)
        End If

        If DialogResult <> Windows.Forms.DialogResult.OK Then
            CompilerText.Add(FehlerCompilerAufruf)
        Else
            ' Unlike ADbasic_Comiler_aufrufen, any exit code other than 0 counts as failure here.
            If P.ExitCode <> 0 Then
                FHauptform.UcAusgaben.OutputFenster.NeueZeile("Error: The compiler exited with ExitCode " & P.ExitCode.ToString() & "  Datei:   ", False, True)
                Return False
            End If
        End If

        Return DialogResult = Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' Runs on the worker thread until ProcessIstBeendet is set. Each pass reads one line
    ''' asynchronously and checks every 100 ms whether the read has completed, so a cancel request
    ''' can kill the process even while a read is waiting. After the process exits, the rest of
    ''' standard output is drained.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Dim Param As cCompiler_Aufrufen_Parameter = DirectCast(e.Argument, cCompiler_Aufrufen_Parameter)

        Try
            Dim Result As String = ""
            globalout = ""
            ' Clearing here empties the caller's own list, because param holds the same reference.
            Param.CompilerText.Clear()

            Dim Prozent As Integer
            Do Until ProcessIstBeendet
                Dim del As DelReadProzessout = AddressOf ReadProzessout
                Debug.WriteLine("->BeginInvoke")
                Dim ar As IAsyncResult = del.BeginInvoke(Param.P, Nothing, Nothing)
                Debug.WriteLine("<-BeginInvoke")
                While Not ar.IsCompleted
                    Threading.Thread.Sleep(100)
                    ' Cancellation kills the process, ignoring errors such as one from an already
                    ' exited process, and sets the result to False. RunWorkerCompleted then closes
                    ' the dialog with Cancel.
                    If BackgroundWorker.CancellationPending Then
                        Try
                            Param.P.Kill()
                        Catch ex As Exception
                        End Try
                        e.Result = False
                        Return
                    End If
                End While
                Result = globalout
                ' In VB string comparison Nothing equals "", so both an empty line and the end of
                ' the stream are skipped.
                If Result <> vbNullString Then
                    ' A line with a '%' after its first character is a progress report. The text
                    ' before the first '%' must parse as an integer, e.g. "45% done" reports 45. A
                    ' line that fails to parse and a line starting with '%' are kept as compiler
                    ' text.
                    Prozent = Result.IndexOf("%")
                    If Prozent > 0 Then
                        Try
                            BackgroundWorker.ReportProgress(Integer.Parse(Result.Substring(0, Prozent)))
                            Application.DoEvents()
                        Catch ex As Exception
                            Param.CompilerText.Add(Result)
                        End Try
                    Else
                        Param.CompilerText.Add(Result)
                    End If
                End If

            Loop

            'solange lesen bis keine zeile mehr da ist
            Result = Param.P.StandardOutput.ReadLine
            Do Until Result Is Nothing
                If Result <> "" AndAlso Result.IndexOf("%") < 0 Then
                    Param.CompilerText.Add(Result)
                End If
                Result = Param.P.StandardOutput.ReadLine
            Loop
            ' True marks a run read to its end and becomes DialogResult OK.
            e.Result = True
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Asks the compiler for its version with /VER and waits synchronously, without the dialog or
    ''' the worker. The wait polls the shared ProcessIstBeendet every 100 ms and gives up after 21
    ''' polls, about 2.1 seconds, killing the process and returning False.
    ''' </summary>
    Friend Function Version_Auslesen(ByRef Version As String, Optional ByVal T12 As Boolean = False) As Boolean
        Try
            Dim P As New Process
            Version = ""
            If (T12) Then
                P.StartInfo.FileName = ADbasicCompilerT12Exe
            Else
                P.StartInfo.FileName = ADbasicCompilerExe
            End If
            If Not FileExists(P.StartInfo.FileName) Then
                Return False
            End If
            P.StartInfo.Arguments = "/VER"
            P.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(P.StartInfo.FileName)

            P.StartInfo.UseShellExecute = False
            P.StartInfo.RedirectStandardOutput = True
            P.StartInfo.CreateNoWindow = True

            P.EnableRaisingEvents = True

            AddHandler P.Exited, AddressOf ProcessEnd
            ProcessIstBeendet = False
            Try
                P.Start()
            Catch ex As Exception
                Fehlermeldung(ex, Me)
            End Try

            Dim Result As String = ""
            Dim Wartezeit As Integer = 0
            Do Until ProcessIstBeendet
                Threading.Thread.Sleep(100)
                Wartezeit += 1
                If Wartezeit > 20 Then
                    Try
                        P.Kill()
                    Catch ex As Exception
                    End Try
                    Return False
                End If
            Loop
            ' Keeps the last line read before the first empty line or the end of the stream,
            ' because VB's comparison treats "" like vbNullString. Returns True only if that line
            ' is non-empty.
            Result = P.StandardOutput.ReadLine
            Do Until Result = vbNullString
                Version = Result
                Result = P.StandardOutput.ReadLine
            Loop
            Return Version <> ""
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Only requests cancellation. The worker sees it within about 100 ms, kills the compiler and
    ''' ends the dialog through RunWorkerCompleted.
    ''' </summary>
    Private Sub BCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCancel.Click
        BackgroundWorker.CancelAsync()
    End Sub

    Private Sub FCompiler_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' While the worker runs, closing is refused and a cancel is requested; the form closes
        ' once RunWorkerCompleted sets DialogResult.
        If BackgroundWorker.IsBusy Then
            BackgroundWorker.CancelAsync()
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' Runs on the UI thread for each ReportProgress call from the worker and updates the bar and
    ''' the percent label.
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        ProgressBar.Value = e.ProgressPercentage
        LProzent.Text = e.ProgressPercentage.ToString() & "%"
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        ' e.Result is True only when the worker read the output to its end. Setting DialogResult
        ' ends the ShowDialog call in the launch method.
        If CBool(e.Result) Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

End Class
End Namespace
