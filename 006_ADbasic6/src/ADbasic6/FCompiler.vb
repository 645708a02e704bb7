' Runs the external compiler as a child process for a single editor file, a project or a parameter
' scan, and shows this form modally with a progress bar while it runs. Option strings come from
' the registry, the language setting, the compiler-options form and each file's info, and reach
' the compiler either directly or through a make file in the temp directory. A BackgroundWorker
' reads the compiler's standard output, turns leading percentages into progress and collects every
' other line into the caller's list. When the worker completes it sets the dialog result, which
' closes the form and returns control from ShowDialog. The Exited handler and the worker share the
' ProcessIstBeendet flag, and each caller resets it before starting its process.
Imports Microsoft.Win32
Imports System.IO
Imports System.Threading
Imports System.IO.Path
Imports System.Text.Encoding
Imports QWhale.Editor
Namespace ADbasic6
Public Class FCompiler
    ''' <summary>
    ''' Option fragments read from the header comments of an editor file. Each field holds a ready
    ''' command-line piece ending in a space, such as "/SP ", and stays "" when the option is not
    ''' given.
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
    ''' Bundles the caller's output list and the started process so both can travel as the single
    ''' argument of RunWorkerAsync.
    ''' </summary>
    Private Class cCompiler_Aufrufen_Parameter
        Public CompilerText As List(Of String)
        Public P As Process
    End Class
    ''' <summary>
    ''' Messages about header options. TiCoProcess_Optionen_Zusammenbauen clears this list, and
    ''' EditorCompilerOptionen_suchen appends to it.
    ''' </summary>
    Private OptionsMeldung As New List(Of String)
    ''' <summary>
    ''' Set by ProcessEnd when the compiler exits. Each method that starts a process resets it to
    ''' False first, because the same flag ends the polling loops in the worker and in
    ''' Version_Auslesen.
    ''' </summary>
    Private ProcessIstBeendet As Boolean = False
    ''' <summary>
    ''' True only when the current user's registry key exists and its ExtOutput value converts to 1.
    ''' A missing key or value gives False, and the key is closed after it is read.
    ''' </summary>
    Function isExtOutput() As Boolean
        Dim NT4 As RegistryKey
        Dim ok As Boolean = False
        NT4 = Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\ETC")
        If NT4 IsNot Nothing Then
            ok = (CInt(NT4.GetValue("ExtOutput", 0)) = 1)
            NT4.Close()
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Builds the per-file part of the command line. Only PRO files get event-source,
    ''' process-number, priority, delay and version switches; other file types get only /PROCESS and
    ''' an optimization switch. Example: a PRO file with Timer, Optimize off, process 1, high
    ''' priority, delay 1000 and version 1 gives /PROCESS "file" /ET /O0 /PN1 /PH /PD1000 /V1.
    ''' </summary>
    Private Function TiCoProcess_Optionen_Zusammenbauen(ByVal DateiInfo As ClassDateiInfo, ByVal Dateiname As String) As String
        Dim COptions As String = ""
        OptionsMeldung.Clear()
        COptions = COptions & "/PROCESS """ & Dateiname & """ "
        If DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.PRO Then
            Select Case DateiInfo.Eventsource
                Case ClassDateiInfo.eEventSource.Timer
                    COptions = COptions & "/ET "
                Case ClassDateiInfo.eEventSource.Extern
                    COptions = COptions & "/EE "
                    ' External events add four extra switches, each with its value appended
                    ' directly and with no space after the switch letters.
                    COptions = COptions & "/EEA" & DateiInfo.TiCoSource.ToString & " "
                    COptions = COptions & "/EEM" & DateiInfo.TiCoMask.ToString & " "
                    COptions = COptions & "/EEV" & DateiInfo.TiCoValue.ToString & " "
                    ' The operation is written as its numeric enum value, not its name.
                    COptions = COptions & "/EEO" & CInt(DateiInfo.TiCoOperation).ToString & " "
                Case ClassDateiInfo.eEventSource.None
                    COptions = COptions & "/EN "
                Case ClassDateiInfo.eEventSource.OldEvent
                    COptions = COptions & "/EA "
            End Select
        End If
        If DateiInfo.Optimize Then
            ' A level outside 0..2 with Optimize on matches no case, so no /O switch is written at
            ' all.
            Select Case DateiInfo.Opt_Level
                Case 0
                    COptions = COptions & "/O0 "
                Case 1
                    COptions = COptions & "/O1 "
                Case 2
                    COptions = COptions & "/O2 "
            End Select
        Else
            COptions = COptions & "/O0 "
        End If

        If DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.PRO Then
            COptions = COptions & "/PN" & DateiInfo.Processnumber.ToString & " "
            If DateiInfo.PrioritaetHi Then
                COptions = COptions & "/PH "
            Else
                COptions = COptions & "/PL "
            End If
            COptions = COptions & "/PD" & DateiInfo.Delay.ToString & " "
            COptions = COptions & "/V" & DateiInfo.Version.ToString & " "
        End If
        Return COptions
    End Function
    ''' <summary>
    ''' Builds the global part of the command line, which sits ahead of the per-file part for a
    ''' single file and is the first line of a make file. The build type selects the mode switch,
    ''' and the language radio button selects the message language. Debug is skipped for library
    ''' builds.
    ''' </summary>
    Private Function TiCoCompiler_Optionen_Zusammenbauen(ByVal TypErstellung As FHauptform.eTypErstellung, Optional ByVal AusgabeDatei As String = "") As String
        Dim COptions As String = ""
        Select Case TypErstellung
            ' Types not listed here, such as CompileSimuLink, add no mode switch.
            Case FHauptform.eTypErstellung.Compile, FHauptform.eTypErstellung.MakeBin
                COptions = COptions & "/M "
            Case FHauptform.eTypErstellung.MakeLib
                COptions = COptions & "/L " ' in DLL-Datei umwandeln
            Case FHauptform.eTypErstellung.Scan
                COptions = COptions & "/OP /M "
        End Select
        If FSettings.rbDeutsch.Checked Then
            COptions = COptions & "/LG " 'Meldungen deutsch
        Else
            COptions = COptions & "/LE " 'Meldungen englisch
        End If

        If isExtOutput() Then
            COptions = COptions & "/EO "
        End If

        If TypErstellung <> FHauptform.eTypErstellung.MakeLib Then
            If My.Forms.FCompilerOptions.Debug_Mode Then
                COptions = COptions & "/D "
            End If
        End If

        ' The value from the options form is appended directly after /P with no separator.
        COptions = COptions & "/P" & My.Forms.FCompilerOptions.TiCoNr & " "

        ' Only two system choices add a switch here; any other value leaves the system switch out.
        Select Case My.Forms.FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII
                COptions = COptions & "/SGII "
            Case FCompilerOptions.eADwinSystem.ProII
                COptions = COptions & "/SPII "
        End Select

        ' The extension is dropped and the path is quoted. Example: C:\a\b.TC1 gives /A"C:\a\b".
        If AusgabeDatei <> "" Then
            COptions = COptions & "/A""" & GetDirectoryName(AusgabeDatei) & "\" & GetFileNameWithoutExtension(AusgabeDatei) & """ "
        End If
        Return COptions
    End Function
    ''' <summary>
    ''' Reads compiler options from the leading comment block of the editor text for the given
    ''' processor. Scanning stops at the first line that, once trimmed, does not start with an
    ''' apostrophe, so an empty line also ends it. Example with Prozessor "9": '&lt;#T9 ADwinSystem
    ''' = Pro, Eventsource = Timer&gt; loses its prefix and the closing &gt;, then splits into two
    ''' name=value pairs, giving ADwinSystem "/SP " and EventSource "/ET ".
    ''' </summary>
    Function EditorCompilerOptionen_suchen(ByVal EF As FEditorFenster, ByVal Prozessor As String) As EditorCompilerOptionen
        Dim EditorOptions As New EditorCompilerOptionen
        ' The trailing space is part of the prefix, so "'<#T9" followed directly by text does not
        ' match.
        Dim SuchText As String = "'<#T" & Prozessor & " "
        Dim j As Integer = 0
        For Each Zeile As String In EF.SyntaxEdit.Lines
            ' j counts lines from 1 and is used only in error messages.
            j += 1
            Zeile = Zeile.Trim
            If Not Zeile.StartsWith("'") Then
                Return EditorOptions
            End If
            ' A '<#? line only adds the help text to the messages. Scanning goes on after it.
            If Zeile.StartsWith("'<#?") Then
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
            If Zeile.StartsWith(SuchText) Then
                Zeile = Zeile.Substring(SuchText.Length)
                If Zeile.EndsWith(">") Then
                    Zeile = Zeile.Substring(0, Zeile.Length - 1)
                End If
                Dim Optionen() As String = Zeile.Split(","c)
                For Each Parameter As String In Optionen
                    Dim OK As Boolean = True
                    Dim s() As String = Parameter.Split("="c)
                    ' Every Exit For in this loop leaves only the parameter loop. The rest of that
                    ' line's parameters are skipped, and later comment lines are still read.
                    If s.GetLength(0) <> 2 Then
                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1}", j, Parameter))
                        Exit For
                    End If

                    ' Names and values are compared in upper case, so the header is
                    ' case-insensitive. Zahl keeps the original text for numeric options.
                    Dim Inhalt As String = s(0).ToUpper.Trim
                    Dim Option_ As String = s(1).ToUpper.Trim
                    Dim Zahl As String = s(1).Trim

                    Select Case Inhalt

                        Case "ADwinSystem".ToUpper

                            ' "X" and "GoldIII" are accepted here even though the help text does
                            ' not list them.
                            Select Case Option_.ToUpper.Trim
                                Case "X".ToUpper
                                    EditorOptions.ADwinSystem = "/SX "

                                Case "Pro".ToUpper
                                    EditorOptions.ADwinSystem = "/SP "

                                Case "Gold".ToUpper
                                    EditorOptions.ADwinSystem = "/SG "
                                Case "L16".ToUpper
                                    EditorOptions.ADwinSystem = "/SL "
                                Case "Card".ToUpper
                                    EditorOptions.ADwinSystem = "/SC "
                                Case "GoldII".ToUpper
                                    EditorOptions.ADwinSystem = "/SGII "
                                Case "GoldIII".ToUpper
                                    EditorOptions.ADwinSystem = "/SGIII "
                                Case "ProII".ToUpper
                                    EditorOptions.ADwinSystem = "/SPII "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                    Exit For

                            End Select

                        Case "EventSource".ToUpper

                            Select Case Option_
                                Case "Timer".ToUpper
                                    EditorOptions.EventSource = "/ET "
                                ' "Event" is accepted as a synonym for Extern.
                                Case "Extern".ToUpper, "Event".ToUpper
                                    EditorOptions.EventSource = "/EE "
                                Case "None".ToUpper
                                    EditorOptions.EventSource = "/EN "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                    Exit For
                            End Select

                        Case "OptimizeLevel".ToUpper
                            ' Only the length is checked, so any single character, not just 0 to
                            ' 2, becomes /O plus that character.
                            If Option_.Length = 1 Then
                                EditorOptions.Optimize = "/O" & Zahl & " "
                            Else
                                OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                Exit For
                            End If
                        Case "ExtOutput".ToUpper
                            Select Case Option_
                                Case "Ja".ToUpper, "J", "YES", "Y"
                                    EditorOptions.ExtOutput = "/EO "
                                Case "Nein".ToUpper, "N", "NO"
                                    ' "No" stores a single space rather than "", which still
                                    ' differs from the unset default.
                                    EditorOptions.ExtOutput = " "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                    Exit For


                            End Select
                        ' The number is not checked; any text after '=' is copied into the switch.
                        Case "Processnumber".ToUpper
                            EditorOptions.Processnumber = "/PN" & Zahl & " "
                        Case "Priority".ToUpper
                            Select Case Option_
                                Case "HI".ToUpper
                                    EditorOptions.Priority = "/PH "
                                Case "LO".ToUpper
                                    ' Plain "LO" gives the same switch as "LO0".
                                    EditorOptions.Priority = "/PL0 "
                                Case "LO-10".ToUpper
                                    EditorOptions.Priority = "/PL-10 "
                                Case "LO-9".ToUpper
                                    EditorOptions.Priority = "/PL-9 "
                                Case "LO-8".ToUpper
                                    EditorOptions.Priority = "/PL-8 "
                                Case "LO-7".ToUpper
                                    EditorOptions.Priority = "/PL-7 "
                                Case "LO-6".ToUpper
                                    EditorOptions.Priority = "/PL-6 "
                                Case "LO-5".ToUpper
                                    EditorOptions.Priority = "/PL-5 "
                                Case "LO-4".ToUpper
                                    EditorOptions.Priority = "/PL-4 "
                                Case "LO-3".ToUpper
                                    EditorOptions.Priority = "/PL-3 "
                                Case "LO-2".ToUpper
                                    EditorOptions.Priority = "/PL-2 "
                                Case "LO-1".ToUpper
                                    EditorOptions.Priority = "/PL-1 "
                                Case "LO0".ToUpper
                                    EditorOptions.Priority = "/PL0 "
                                Case "LO1".ToUpper
                                    EditorOptions.Priority = "/PL1 "
                                Case "LO2".ToUpper
                                    EditorOptions.Priority = "/PL2 "
                                Case "LO3".ToUpper
                                    EditorOptions.Priority = "/PL3 "
                                Case "LO4".ToUpper
                                    EditorOptions.Priority = "/PL4 "
                                Case "LO5".ToUpper
                                    EditorOptions.Priority = "/PL5 "
                                Case "LO6".ToUpper
                                    EditorOptions.Priority = "/PL6 "
                                Case "LO7".ToUpper
                                    EditorOptions.Priority = "/PL7 "
                                Case "LO8".ToUpper
                                    EditorOptions.Priority = "/PL8 "
                                Case "LO9".ToUpper
                                    EditorOptions.Priority = "/PL9 "
                                Case "LO10".ToUpper
                                    EditorOptions.Priority = "/PL10 "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                    Exit For
                            End Select
                        Case "Processdelay".ToUpper
                            EditorOptions.Processdelay = "/PD" & Zahl & " "
                        Case "Version".ToUpper
                            EditorOptions.Version = "/V" & Zahl & " "
                        Case "TimingAnalyzer".ToUpper
                            Select Case Option_
                                Case "Ja".ToUpper, "J", "YES", "Y"
                                    EditorOptions.TimingAnalyzer = "/T "
                                Case "Nein".ToUpper, "N", "NO"
                                    EditorOptions.TimingAnalyzer = " "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                    Exit For


                            End Select
                        Case "DebugMode".ToUpper
                            Select Case Option_
                                Case "Ja".ToUpper, "J", "YES", "Y"
                                    EditorOptions.DebugMode = "/D "
                                Case "Nein".ToUpper, "N", "NO"
                                    EditorOptions.DebugMode = " "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                                    Exit For

                            End Select
                        Case "StackSize".ToUpper
                            EditorOptions.Stacksize = "/PS" & Zahl & " "

                        Case Else
                            OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", j, Parameter))
                            Exit For

                    End Select
                    ' Reached only when the parameter was accepted, because every error path
                    ' leaves the loop first.
                    OptionsMeldung.Add("--> Set " & Parameter)
                Next
            End If
        Next
        Return EditorOptions

    End Function
    ''' <summary>
    ''' Handler for Process.Exited. It only raises the flag, and the reading loops poll that flag.
    ''' </summary>
    Private Sub ProcessEnd(ByVal sender As Object, ByVal e As System.EventArgs)

        ProcessIstBeendet = True

    End Sub
    ''' <summary>
    ''' Overwrites the file with the text as one line in ISO-8859-1. Any exception is reported and
    ''' gives False. Close sits in Finally so the handle is released even when the write fails.
    ''' </summary>
    Private Function Makedatei_anlegen(ByVal Datei As String, ByVal Text As String) As Boolean
        Dim ok As Boolean = False

        Try
            Dim MY_File As New System.IO.StreamWriter(Datei, False, GetEncoding("iso8859-1"))
            Try
                MY_File.WriteLine(Text)
                ok = True
            Finally
                MY_File.Close()
            End Try
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        End Try

        Return ok
    End Function
    ''' <summary>
    ''' Sets the form caption from the build type. A type not listed leaves the previous caption in
    ''' place.
    ''' </summary>
    Private Sub Fenstertitel(ByVal Typ As FHauptform.eTypErstellung)
        Select Case Typ
            Case FHauptform.eTypErstellung.Compile
                Text = "Compile"
            Case FHauptform.eTypErstellung.MakeBin
                Text = "Make Bin File"
            Case FHauptform.eTypErstellung.MakeLib
                Text = "Make Lib File"
            Case FHauptform.eTypErstellung.Scan
                Text = "Parameter Scan"
            Case FHauptform.eTypErstellung.CreateCallTreeInfoFile
                Text = "Create Call tree Info File"
            Case FHauptform.eTypErstellung.CompileSimuLink
                Text = "Compile Simulink"

        End Select
    End Sub
    ''' <summary>
    ''' Lets ReadProzessout run through BeginInvoke, so a blocking ReadLine never stalls the
    ''' worker's cancel polling.
    ''' </summary>
    Delegate Sub DelReadProzessout(ByVal P As Process)

    ''' <summary>
    ''' Stores one line of compiler output in globalout. The worker reads that field only after the
    ''' asynchronous call has completed.
    ''' </summary>
    Private Sub ReadProzessout(ByVal P As Process)
        globalout = P.StandardOutput.ReadLine

    End Sub
    Private globalout As String = ""
    ''' <summary>
    ''' Compiles one editor file. It builds the options, starts the compiler with redirected output,
    ''' hands the process and list to the worker and blocks in ShowDialog until the worker
    ''' completes. It returns True only for dialog result OK with exit code 0 or 1. CompilerText is
    ''' the same list object that the worker clears and fills.
    ''' </summary>
    Friend Function TiCoBasic_Comiler_aufrufen(ByVal EF As FEditorFenster, ByRef CompilerText As List(Of String), ByVal AuchOhneLizens As Boolean, ByVal TypErstellung As FHauptform.eTypErstellung, ByVal Ausgabedateiname As String) As Boolean

        Dim IP As New cCompiler_Aufrufen_Parameter
        Dim P As New Process

        IP.CompilerText = CompilerText
        IP.P = P

        Fenstertitel(TypErstellung)

        ' The global options come first and the per-file options second, both ending in a space.
        Dim Options As String = TiCoCompiler_Optionen_Zusammenbauen(TypErstellung, Ausgabedateiname) & TiCoProcess_Optionen_Zusammenbauen(EF.DateiInfo, EF.DateiInfo.DateiNameMitPfad)

        P.StartInfo.FileName = TiCoBasicCompilerExe

        If Not FileExists(P.StartInfo.FileName) Then
            Fehlermeldung(eFehlermeldung.Compiler_nicht_gefunden, P.StartInfo.FileName)
            Return False
        End If

        ' Above 200 characters the options go into the temp file Make1.mak and are passed as
        ' /MAKE"path". Only the shorter direct form is shown in the main form's parameter box.
        If Options.Length > 200 Then
            Dim DM As String = Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "Make1.mak")
            ' Exit Function returns the default False when the make file could not be written.
            If Not Makedatei_anlegen(DM, Options) Then
                'Der Compiler kann nichts mit Optionen > 200 Zeichen anfangen 
                Exit Function
            End If
            P.StartInfo.Arguments = "/MAKE""" & DM & """"
        Else
            P.StartInfo.Arguments = Options
            FHauptform.TBParameter.Text = P.StartInfo.Arguments
        End If


        ' These switches are appended after the make-file reference, so they always reach the
        ' command line itself.
        If AuchOhneLizens Then P.StartInfo.Arguments &= " /OPT1"
        If TypErstellung = FHauptform.eTypErstellung.Scan Then P.StartInfo.Arguments &= " /EO"

        ' The compiler runs in the source file's folder.
        P.StartInfo.WorkingDirectory = GetDirectoryName(EF.DateiInfo.DateiNameMitPfad)
        P.StartInfo.UseShellExecute = False
        P.StartInfo.RedirectStandardOutput = True
        P.StartInfo.CreateNoWindow = True
        ' Exited is raised only with this setting, so ProcessEnd never runs and the worker loop
        ' never ends without it.
        P.EnableRaisingEvents = True

        AddHandler P.Exited, AddressOf ProcessEnd
        ProcessIstBeendet = False

        Try
            P.Start()
        Catch ex As Exception
            Fehlermeldung(ex, Me)
            Return False
        End Try

        ' The worker must start before ShowDialog, because only its completion closes the modal
        ' form.
        BackgroundWorker.RunWorkerAsync(IP)

        ProgressBar.Value = 0

        Dim DA As DialogResult = ShowDialog()
        If FProcessOptions.blnADwinSuper Then
            ' The command line is inserted at the top of the output after the worker has filled
            ' the list.
            IP.CompilerText.Insert(0, P.StartInfo.FileName & "  " & P.StartInfo.Arguments)
        End If

        If DA <> DialogResult.OK Then
            CompilerText.Add(FehlerCompilerAufruf)
        Else
            ' An exit code other than 0 or 1 is reported and returns False even when the dialog
            ' ended with OK.
            If (P.ExitCode < 0) Or (P.ExitCode > 1) Then
                FHauptform.UcAusgaben.OutputFenster.NeueZeile("Error: The compiler exited with ExitCode " & P.ExitCode.ToString & "  Datei:   ", False, True)
                Return False
            End If

        End If


        Return DA = DialogResult.OK


    End Function
    ''' <summary>
    ''' Runs on the worker thread. While the process is alive it reads one line at a time through
    ''' the delegate and polls every 100 ms for cancellation, which kills the process and ends with
    ''' result False. Cancellation is noticed only while a read is still pending.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Dim A As cCompiler_Aufrufen_Parameter = CType(e.Argument, cCompiler_Aufrufen_Parameter)
        Dim s As String = ""
        globalout = ""
        ' The caller's list is emptied, so it ends up holding only this run's output.
        A.CompilerText.Clear()

        While Not (ProcessIstBeendet)
            Dim RP As New DelReadProzessout(AddressOf ReadProzessout)
            Debug.WriteLine("->BeginInvoke")
            Dim IA As IAsyncResult = RP.BeginInvoke(A.P, Nothing, Nothing)
            Debug.WriteLine("<-BeginInvoke")

            While IA.IsCompleted = False
                Thread.Sleep(100)
                If BackgroundWorker.CancellationPending Then
                    Try
                        A.P.Kill()
                    Catch ex As Exception
                    End Try
                    e.Result = False
                    Exit Sub
                End If
            End While

            s = globalout
            ' In VB, Nothing and "" compare equal here, so both an empty line and the end of the
            ' stream are skipped.
            If s <> vbNullString Then
                Dim pos As Integer = s.IndexOf("%")
                ' A percent sign after a numeric prefix becomes progress. For example, "45% done"
                ' has pos 2 and reports 45. A line whose prefix will not parse, or that starts
                ' with %, is kept as text instead.
                If pos > 0 Then
                    Try
                        BackgroundWorker.ReportProgress(Integer.Parse(s.Substring(0, pos)))
                        Application.DoEvents()
                    Catch ex As Exception
                        A.CompilerText.Add(s)
                    End Try


                Else
                    A.CompilerText.Add(s)
                End If
            End If
        End While

        ' Drains what is still buffered after exit. Lines with '%' and empty lines are dropped.
        s = A.P.StandardOutput.ReadLine
        ' ReadLine returns Nothing at the end of the stream, which ends the drain.
        While s IsNot Nothing
            If s <> "" AndAlso s.IndexOf("%") < 0 Then A.CompilerText.Add(s)
            s = A.P.StandardOutput.ReadLine()
        End While
        ' Only this path gives True, which RunWorkerCompleted turns into dialog result OK.
        e.Result = True
    End Sub
    ''' <summary>
    ''' Builds a whole project. It writes the temp file Make.mak, with the global options as the
    ''' first line and then one process line per .BAS entry that is not a library. It then runs the
    ''' compiler with /MAKE in the project folder and waits in ShowDialog as for a single file.
    ''' </summary>
    Friend Function TiCoBasic_Comiler_aufrufen_Projekt(ByRef CompilerText As List(Of String), ByVal AuchOhneLizens As Boolean, ByVal TypErstellung As FHauptform.eTypErstellung, ByVal Ausgabedateiname As String) As Boolean
        Dim P As New Process

        Dim IP As New cCompiler_Aufrufen_Parameter

        IP.CompilerText = CompilerText
        IP.P = P

        Fenstertitel(TypErstellung)
        ProgressBar.Value = 0


        Dim DM As String = Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "Make.mak")


        Try
            Dim MY_File As New StreamWriter(DM, False, GetEncoding("iso8859-1"))
            Try
                MY_File.WriteLine(TiCoCompiler_Optionen_Zusammenbauen(TypErstellung, Ausgabedateiname))

                ' A missing .BAS file stops the build with an error, and Finally still closes the
                ' make file.
                For Each PE As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                    Dim f As String = Combine(PE.Pfad, PE.Dateiname)
                    If GetExtension(f).ToUpper = ".BAS" Then

                        If Not FileExists(f) Then
                            Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, f)
                            Return False
                        End If


                        Dim DI As New ClassDateiInfo
                        DI.Datei_Laden(f, True)


                        ' Library entries never get a line in the make file. For a MakeLib build
                        ' each one is loaded into an editor window and built on its own before the
                        ' loop moves on.
                        If DI.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                            If TypErstellung = FHauptform.eTypErstellung.MakeLib Then
                                Dim EF As New FEditorFenster(False)
                                EF.Datei_Laden(f, False, True)
                                FHauptform.BinDateiErstellen(EF, False, FHauptform.eTypErstellung.MakeLib, False)
                            End If
                            Continue For
                        End If

                        MY_File.WriteLine(TiCoProcess_Optionen_Zusammenbauen(DI, f))
                    End If
                Next
            Finally
                MY_File.Close()
            End Try

        Catch ex As Exception
            ' Any write error returns False without a message, unlike the single-file path.
            Return False
        End Try

        ' The build type is compared with the raw value 0 to choose between the two output lines.
        If TypErstellung = 0 Then
            FHauptform.UcAusgaben.OutputFenster.NeueZeile("Create Project ", True, True)
        Else
            FHauptform.UcAusgaben.OutputFenster.NeueZeile("Create Bin File: " & Ausgabedateiname, True, True)

        End If


        P.StartInfo.FileName = TiCoBasicCompilerExe

        If Not FileExists(P.StartInfo.FileName) Then
            Fehlermeldung(eFehlermeldung.Compiler_nicht_gefunden, P.StartInfo.FileName)
            Return False
        End If

        ' Projects always go through a make file, whatever the length of the options.
        P.StartInfo.Arguments = "/MAKE""" & DM & """"
        If AuchOhneLizens Then P.StartInfo.Arguments &= " /OPT1"
        P.StartInfo.WorkingDirectory = GetDirectoryName(FProject.AktuellesProjekt)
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
            Return False
        End Try
        BackgroundWorker.RunWorkerAsync(IP)
        ProgressBar.Value = 0
        Dim DA As DialogResult = ShowDialog()
        Return DA = DialogResult.OK
    End Function


    ''' <summary>
    ''' Runs a parameter scan over several files. It writes Make.mak with scan-mode global options
    ''' and the output file, then one process line per list entry built from that entry's editor
    ''' info and file name, and always passes /OPT1.
    ''' </summary>
    Friend Function TiCoBasic_Comiler_aufrufen_Projektscan(ByVal TiCoScanListe As List(Of ClassTiCoScan), ByRef CompilerText As List(Of String), ByVal OutFile As String) As Boolean

        Dim P As New Process
        Dim IP As New cCompiler_Aufrufen_Parameter

        IP.CompilerText = CompilerText
        IP.P = P

        Fenstertitel(FHauptform.eTypErstellung.Scan)
        ProgressBar.Value = 0


        Dim DM As String = Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "Make.mak")


        Try
            Dim MY_File As New StreamWriter(DM, False, GetEncoding("iso8859-1"))
            Try
                MY_File.WriteLine(TiCoCompiler_Optionen_Zusammenbauen(FHauptform.eTypErstellung.Scan, OutFile))
                For Each s As ClassTiCoScan In TiCoScanListe
                    MY_File.WriteLine(TiCoProcess_Optionen_Zusammenbauen(s.EditorForm.DateiInfo, s.Dateiname))
                Next
            Finally
                MY_File.Close()
            End Try

        Catch ex As Exception
            Return False
        End Try

        P.StartInfo.FileName = TiCoBasicCompilerExe


        If Not FileExists(P.StartInfo.FileName) Then
            Fehlermeldung(eFehlermeldung.Compiler_nicht_gefunden, P.StartInfo.FileName)
            Return False
        End If
        P.StartInfo.Arguments = "/MAKE""" & DM & """"
        P.StartInfo.Arguments &= " /OPT1"

        P.StartInfo.WorkingDirectory = GetDirectoryName(FProject.AktuellesProjekt)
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
            Return False
        End Try
        BackgroundWorker.RunWorkerAsync(IP)
        ProgressBar.Value = 0
        Dim DA As DialogResult = ShowDialog()
        Return DA = DialogResult.OK
    End Function

    ''' <summary>
    ''' Runs the compiler with /VER and keeps the last line read before the first empty line or the
    ''' end of output. It waits for the exit flag for about 2 s in 100 ms steps before killing the
    ''' process and returning False. If Start fails, the exception is reported and the same timeout
    ''' then returns False. The result is True only when some version text was read.
    ''' </summary>
    Friend Function Version_Auslesen(ByRef Version As String, Optional ByVal T12 As Boolean = False) As Boolean

        Dim P As New Process
        Version = ""


        P.StartInfo.FileName = TiCoBasicCompilerExe
        If Not FileExists(P.StartInfo.FileName) Then
            Return False
        End If

        P.StartInfo.Arguments = "/VER"
        P.StartInfo.WorkingDirectory = GetDirectoryName(P.StartInfo.FileName)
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
        Dim s As String = ""
        Dim i As Integer = 0
        While Not ProcessIstBeendet
            Thread.Sleep(100)
            i += 1
            If i > 20 Then
                'Process beenden
                Try
                    P.Kill()
                Catch ex As Exception
                End Try
                Return False
            End If
        End While


        ' Output is read only after the process has exited, unlike the worker, which reads while
        ' the process runs.
        s = P.StandardOutput.ReadLine
        While s <> vbNullString
            Version = s
            s = P.StandardOutput.ReadLine
        End While

        Return Version <> ""
    End Function

    ''' <summary>
    ''' Only requests cancellation. The worker sees it on its next poll, kills the compiler and
    ''' completes with False, which closes the form with Cancel.
    ''' </summary>
    Private Sub BCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BCancel.Click
        BackgroundWorker.CancelAsync()

    End Sub

    ''' <summary>
    ''' Closing the form while the worker is busy requests the same cancellation as the Cancel
    ''' button.
    ''' </summary>
    Private Sub FCompiler_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If BackgroundWorker.IsBusy Then BackgroundWorker.CancelAsync()
    End Sub

    ''' <summary>
    ''' Runs on the UI thread with the values parsed from the percent lines.
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        ProgressBar.Value = e.ProgressPercentage
        LProzent.Text = e.ProgressPercentage.ToString & "%"
    End Sub


    ''' <summary>
    ''' Setting DialogResult on the modal form closes it and returns control to whichever compile
    ''' method called ShowDialog.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted

        If CBool(e.Result) Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End If
    End Sub
End Class
End Namespace
