' Runs the ADbasic compiler as a separate process and shows its progress in this form as a modal
' dialog. ADbasic_Comiler_aufrufen builds the command line with Optionen_Zusammenbauen. That
' function merges the editor file's settings, the global compiler options and any overrides read
' from the source's leading comment lines by EditorCompilerOptionen_suchen. The caller then starts
' the process, hands it to the BackgroundWorker and blocks in ShowDialog. The worker reads
' standard output line by line, turns "NN%" lines into progress and collects the other lines. Its
' completion sets DialogResult, which closes the dialog. The Exited handler sets
' ProcessIstBeendet, which the worker loop and Version_Auslesen poll.
Imports System.Threading
Imports Microsoft.Win32

Namespace ADbasic5
Public Class FCompiler
    ''' <summary>
    ''' Class die die Parameter für ADbasic_Comiler_aufrufen() als Parameter übergibt, so kann es leicht beim BackgroundWorker verwendet werden
    ''' </summary>
    ''' <remarks></remarks>
    Private Class cCompiler_Aufrufen_Parameter
        ''' <summary>
        ''' The caller's own list object; the worker clears it and fills it with the compiler's
        ''' output lines.
        ''' </summary>
        Public CompilerText As List(Of String)
        Public P As Process
    End Class

    ''' <summary>
    ''' Each field holds a finished command-line fragment with its trailing space, or "" when the
    ''' source sets no override, in which case Optionen_Zusammenbauen falls back to its default. A
    ''' value of " " is not empty, so it suppresses the default switch without adding one.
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
    ''' Messages gathered while the options are built: the help text, parse errors and accepted
    ''' overrides from the source header, and optimize-level warnings. ADbasic_Comiler_aufrufen
    ''' prints them to the output window.
    ''' </summary>
    Dim OptionsMeldung As New List(Of String)

    ''' <summary>
    ''' Baut den Commandolinen string für den Compiler zusammen
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>Übernommene Optionen aus den Editorfensteroptionen, sind in den Optionsmeldungen gelistet</remarks>
    Private Function Optionen_Zusammenbauen(EF As FEditorFenster, Dateiname As String, TypErstellung As FHauptform.eTypErstellung, AusgabeDatei As String) As String
        ' Every fragment appended to S ends in a space, so plain concatenation yields
        ' space-separated switches.
        Dim S As String = ""
        Dim ED As EditorCompilerOptionen

        ' The list must be cleared before EditorCompilerOptionen_suchen runs, because that
        ' function only appends to it.
        OptionsMeldung.Clear()
        ' The processor number becomes the directive key; for processor 9 the header lines
        ' searched for start with "'<#T9 ".
        ED = EditorCompilerOptionen_suchen(EF, FCompilerOptions.intProcessor.ToString)


        Select Case TypErstellung
            Case FHauptform.eTypErstellung.Compile,
                 FHauptform.eTypErstellung.MakeBin
                S += "/M "
                ' A stack size is passed only to the T12 compiler. With no override and
                ' DateiInfo.Stacksize 4096, "/PS4096 " is added.
                If istT12() Then
                    If ED.Stacksize <> "" Then
                        S += ED.Stacksize
                    Else
                        S += "/PS" & EF.DateiInfo.Stacksize.ToString & " "
                    End If
                End If
            Case FHauptform.eTypErstellung.MakeLib
                S += "/L "
            Case FHauptform.eTypErstellung.Scan
                S += "/OP /M "
            Case FHauptform.eTypErstellung.CreateCallTreeInfoFile
                S += "/M /OCALLTREE "
        End Select

        If FSettings.rbDeutsch.Checked Then
            S += "/LG "
        Else
            S += "/LE "
        End If

        ' Library builds never receive a debug switch. Otherwise a source override takes
        ' precedence over the global Debug_Mode flag.
        If TypErstellung <> FHauptform.eTypErstellung.MakeLib Then
            If ED.DebugMode <> "" Then
                S += ED.DebugMode
            ElseIf FCompilerOptions.Debug_Mode Then
                S += "/D "
            End If
        End If

        ' Faststop and loop count apply only to processor numbers up to 8. For example,
        ' NumberOfLoops 5 adds "/CO5 ", and 0 adds nothing.
        If FCompilerOptions.intProcessor <= 8 Then
            If EF.DateiInfo.Faststop Then S += "/FS "
            If EF.DateiInfo.NumberOfLoops > 0 Then
                S = S & "/CO" & EF.DateiInfo.NumberOfLoops.ToString & " "
            End If
        End If

        S = S & "/P" & FCompilerOptions.intProcessor.ToString & " "

        ' Same precedence as for the other options: a source override wins, otherwise the global
        ' ADwin system setting picks the switch.
        If ED.ADwinSystem <> "" Then
            S += ED.ADwinSystem
        Else
            Select Case FCompilerOptions.ADwinSystem
                Case FCompilerOptions.eADwinSystem.Pro : S += "/SP "
                Case FCompilerOptions.eADwinSystem.Gold : S += "/SG "
                Case FCompilerOptions.eADwinSystem.L16 : S += "/SL "
                Case FCompilerOptions.eADwinSystem.Card : S += "/SC "
                Case FCompilerOptions.eADwinSystem.GoldII : S += "/SGII "
                Case FCompilerOptions.eADwinSystem.ProII : S += "/SPII "
            End Select
        End If

        ' Only folder and base name are passed, in quotes. "C:\x\out.bin" becomes /A"C:\x\out" and
        ' the extension is dropped.
        If AusgabeDatei <> "" Then
            S = S & "/A""" & IO.Path.GetDirectoryName(AusgabeDatei) & "\" &
                IO.Path.GetFileNameWithoutExtension(AusgabeDatei) & """ "
        End If

        ' The source path is quoted so that folders containing spaces stay one argument.
        S = S & """" & Dateiname & """ "

        If ED.EventSource <> "" Then
            S += ED.EventSource
        Else
            ' Event source values 0, 1 and 2 map to timer, external and none. Any other value adds
            ' no switch.
            Select Case EF.DateiInfo.Eventsource
                Case 0 : S += "/ET "
                Case 1 : S += "/EE "
                Case 2 : S += "/EN "
            End Select
        End If

        If ED.Optimize <> "" Then
            S += ED.Optimize
        Else
            ' The T12 compiler accepts all six levels. The other compiler is given /O2 for levels
            ' 3 to 5, and a warning in the UI language is queued. A disabled optimize flag always
            ' gives /O0.
            If EF.DateiInfo.Optimize Then
                If istT12() Then
                    Select Case EF.DateiInfo.Opt_Level
                        Case 0 : S += "/O0 "
                        Case 1 : S += "/O1 "
                        Case 2 : S += "/O2 "
                        Case 3 : S += "/O3 "
                        Case 4 : S += "/Of "
                        Case 5 : S += "/Os "
                    End Select
                Else
                    ' Holds the name of the requested level that was replaced, so the warning can
                    ' quote it; it stays empty when no replacement happened.
                    Dim letztermerker As String
                    letztermerker = ""
                    Select Case EF.DateiInfo.Opt_Level
                        Case 0 : S += "/O0 "
                        Case 1 : S += "/O1 "
                        Case 2 : S += "/O2 "
                        Case 3 : S += "/O2 " : letztermerker = "3"
                        Case 4 : S += "/O2 " : letztermerker = "fast"
                        Case 5 : S += "/O2 " : letztermerker = "size"
                    End Select

                    If letztermerker <> "" Then
                        If FSettings.rbEnglisch.Checked Then
                            OptionsMeldung.Add(String.Format("Warning: Change invalid optimize level '{0}' to valid optimize level '2' Datei:{1}", letztermerker, EF.DateiInfo.DateiNameMitPfad))
                        Else
                            OptionsMeldung.Add(String.Format("Warnung: Ändere ungültigen optimize level '{0}' in den gültigen optimize level '2' Datei:{1}", letztermerker, EF.DateiInfo.DateiNameMitPfad))
                        End If
                    End If

                End If
            Else
                S += "/O0 "
            End If
        End If

        If ED.ExtOutput <> "" Then
            S += ED.ExtOutput
        Else
            ' With no source override, extended output follows the per-user registry value read by
            ' isExtOutput.
            If isExtOutput() Then
                S += "/EO "
            End If
        End If

        If ED.Processnumber <> "" Then
            S += ED.Processnumber
        Else
            S = S & "/PN" & EF.DateiInfo.Processnumber.ToString & " "
        End If

        If ED.Priority <> "" Then
            S += ED.Priority
        Else
            ' High priority gives /PH. Otherwise the low-priority level is passed, e.g. level -3
            ' gives "/PL-3 ".
            If EF.DateiInfo.PrioritaetHi Then
                S += "/PH "
            Else
                S = S & "/PL" & EF.DateiInfo.PrioritaetLowLevel.ToString & " "
            End If
        End If

        If ED.Processdelay <> "" Then
            S += ED.Processdelay
        Else
            S = S & "/PD" & EF.DateiInfo.Delay.ToString & " "
        End If

        If ED.Version <> "" Then
            S += ED.Version
        Else
            S = S & "/V" & EF.DateiInfo.Version.ToString & " "
        End If

        If ED.TimingAnalyzer <> "" Then
            S += ED.TimingAnalyzer
        Else
            If FCompilerOptions.Timing_Analyzer Then
                S += "/T "
            End If
        End If

        Return S
    End Function

#Region " ProcessEnd(sender, E) "
    ''' <summary>
    ''' Handler for Process.Exited, wired up by both process-starting methods. It only raises the
    ''' flag that their wait loops poll.
    ''' </summary>
    Private Sub ProcessEnd(sender As Object, e As EventArgs)
        ProcessIstBeendet = True
    End Sub
#End Region

#Region " Makedatei_anlegen(Datei, Text) "
    ''' <summary>
    ''' Writes the make file used for long command lines. Returns True only when the text was
    ''' written; the writer is closed even if WriteLine throws.
    ''' </summary>
    Private Function Makedatei_anlegen(Datei As String, Text As String) As Boolean
        Dim SW As IO.StreamWriter
        Dim Erfolg As Boolean = False
        Try

            ' Overwrites any existing file, using the ISO 8859-1 encoding. Any failure, including
            ' opening the file, is reported and makes the function return False.
            SW = New IO.StreamWriter(Datei, False, System.Text.Encoding.GetEncoding("iso8859-1"))

            Try
                SW.WriteLine(Text)
                Erfolg = True
            Finally
                SW.Close()
            End Try
        Catch ex As Exception
            Fehlermeldung(ex)
        End Try
        Return Erfolg
    End Function
#End Region

    ''' <summary>
    ''' Sets the dialog caption for the build type. Other values leave the current caption.
    ''' </summary>
    Private Sub Fenstertitel(Typ As FHauptform.eTypErstellung)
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
        End Select
    End Sub

#Region " ReadProzessout(P) "

    ''' <summary>
    ''' Liest in einem Anderen thread die Ausgabe des Compilers.
    ''' Da diese Blockierend sein kann ist das notwendig damit diese Funktion bei der Ausgabe nicht bis zum enden des Compilers gewartet wird
    ''' </summary>
    ''' <param name="P"></param>
    Delegate Sub DelReadProzessout(P As Process)
    ''' <summary>
    ''' Written by ReadProzessout on the delegate's thread and read by the worker only after the
    ''' asynchronous call has completed. It is Nothing once the output stream has ended.
    ''' </summary>
    Dim globalout As String = ""
    Private Sub ReadProzessout(P As Process)
        globalout = P.StandardOutput.ReadLine
    End Sub
#End Region



    ''' <summary>
    ''' Returns True only when the worker finished normally and the compiler's exit code is 0 or 1.
    ''' On a failed or cancelled run, FehlerCompilerAufruf is appended to CompilerText. The same
    ''' list object is filled by the worker through Parameter.
    ''' </summary>
    Friend Function ADbasic_Comiler_aufrufen(EF As FEditorFenster, ByRef CompilerText As List(Of String), AuchOhneLizens As Boolean, TypErstellung As FHauptform.eTypErstellung, Ausgabedateiname As String) As Boolean
        Dim strParameter As String = ""
        Dim P As New Process
        Dim DR As DialogResult

        ' Bundles the output list and the process into one object, because RunWorkerAsync takes a
        ' single argument.
        Dim Parameter As New cCompiler_Aufrufen_Parameter
        With Parameter
            .CompilerText = CompilerText
            .P = P
        End With


        Fenstertitel(TypErstellung)

        ' OptionsMeldung is filled as a side effect of this call, so it is printed right
        ' afterwards.
        strParameter = Optionen_Zusammenbauen(EF, EF.DateiInfo.DateiNameMitPfad, TypErstellung, Ausgabedateiname)
        For Each Meldung In OptionsMeldung
            FHauptform.UcAusgaben.OutputFenster.NeueZeile(Meldung, False)
        Next

        ' The same compiler selection is used in Version_Auslesen.
        If istT12() Then
            P.StartInfo.FileName = ADbasicCompilerT12Exe
        Else
            P.StartInfo.FileName = ADbasicCompilerExe
        End If

        If Not FileExists(P.StartInfo.FileName) Then
            Fehlermeldung(eFehlermeldung.Compiler_nicht_gefunden, P.StartInfo.FileName)
            Return False
        End If

        ' A command line longer than 200 characters is written to Make.mak in the temp folder and
        ' passed as /MAKE"path". Only the short form is shown in TBParameter.
        If strParameter.Length > 200 Then
            Dim Makedatei As String = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, "Make.mak")
            If Makedatei_anlegen(Makedatei, strParameter) = False Then Exit Function
            P.StartInfo.Arguments = "/MAKE""" & Makedatei & """"
        Else
            P.StartInfo.Arguments = strParameter
            FHauptform.TBParameter.Text = P.StartInfo.Arguments
        End If

        ' Appended after either form, so the make-file variant also gets /OPT1.
        If AuchOhneLizens = True Then P.StartInfo.Arguments += " /OPT1"

        ' A scan always gets /EO appended here, in addition to whatever the option builder
        ' produced.
        If TypErstellung = FHauptform.eTypErstellung.Scan Then
            P.StartInfo.Arguments += " /EO"
        End If


        ' The compiler runs in the source file's folder, so paths relative to the source resolve
        ' there.
        P.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(EF.DateiInfo.DateiNameMitPfad)
        ' Redirecting standard output requires UseShellExecute to be False.
        P.StartInfo.UseShellExecute = False
        P.StartInfo.RedirectStandardOutput = True
        P.StartInfo.CreateNoWindow = True

        ' Exited is raised only when EnableRaisingEvents is set. The flag is reset before Start,
        ' so a True left from an earlier run cannot end the worker loop at once.
        P.EnableRaisingEvents = True
        AddHandler P.Exited, AddressOf ProcessEnd
        ProcessIstBeendet = False

        Try
            P.Start()
        Catch ex As Exception
            Fehlermeldung(ex)
            Return False
        End Try


        ' The worker is started before the dialog is shown. ShowDialog blocks until
        ' RunWorkerCompleted sets DialogResult or the user closes the form.
        BackgroundWorker.RunWorkerAsync(Parameter)

        ProgressBar.Value = 0
        DR = Me.ShowDialog


        ' In this mode the full command line is inserted at the top of the output list.
        If FProcessOptions.blnADwinSuper Then
            Parameter.CompilerText.Insert(0, P.StartInfo.FileName & "  " & P.StartInfo.Arguments)
        End If


        ' Exit codes 0 and 1 count as success. For example, exit code 2 or -1 prints an error line
        ' and returns False.
        If DR <> Windows.Forms.DialogResult.OK Then
            CompilerText.Add(FehlerCompilerAufruf)
        Else
            If P.ExitCode < 0 Or P.ExitCode > 1 Then
                FHauptform.UcAusgaben.OutputFenster.NeueZeile("Fehler: The compiler exited with ExitCode " & P.ExitCode.ToString & "  Datei:   ", False)
                Return False
            End If
        End If

        Return DR = Windows.Forms.DialogResult.OK
    End Function

    ''' <summary>
    ''' Set by ProcessEnd and reset before each process start; shared by the compile run and
    ''' Version_Auslesen.
    ''' </summary>
    Dim ProcessIstBeendet As Boolean = False

    ''' <summary>
    ''' Each loop pass starts one asynchronous ReadLine and polls it every 100 ms. Between polls it
    ''' checks for cancellation, killing the process and returning False when cancellation is
    ''' pending. Result True is set only after the output is fully drained.
    ''' </summary>
    Private Sub BackgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker.DoWork
        Dim Parameter As cCompiler_Aufrufen_Parameter = e.Argument
        Try
            Dim zeile As String = ""
            ' Clearing here keeps output and a stale line from an earlier run out of this result.
            globalout = ""
            Parameter.CompilerText.Clear()
            ' The exit flag is checked only between lines, so a ReadLine that is still pending
            ' must complete before the loop can end.
            Do Until ProcessIstBeendet
                Dim DRP As New DelReadProzessout(AddressOf ReadProzessout)
                Dim IAsyncResult As IAsyncResult = DRP.BeginInvoke(Parameter.P, Nothing, Nothing)
                While Not IAsyncResult.IsCompleted
                    Thread.Sleep(100)
                    If BackgroundWorker.CancellationPending Then
                        Try
                            Parameter.P.Kill()
                        Catch ex As Exception

                        End Try
                        e.Result = False
                        Exit Sub
                    End If
                End While

                zeile = globalout
                ' VB compares Nothing like "", so both the end of the stream and empty lines are
                ' skipped here.
                If zeile <> Nothing Then
                    Dim p As Integer = zeile.IndexOf("%")
                    ' A line with "%" after at least one character counts as progress. For "37%
                    ' done" the text before "%" is "37", so progress 37 is reported. If the number
                    ' cannot be parsed, the line is added to CompilerText instead. Progress lines
                    ' are never added to CompilerText.
                    If p > 0 Then
                        Try
                            BackgroundWorker.ReportProgress(Integer.Parse(zeile.Substring(0, p)))
                            Application.DoEvents()
                        Catch ex As Exception
                            Parameter.CompilerText.Add(zeile)
                        End Try
                    Else
                        Parameter.CompilerText.Add(zeile)
                    End If
                End If
            Loop
            ' Lines still buffered after the process has exited are read here. Progress lines are
            ' filtered out and empty lines are skipped.
            zeile = Parameter.P.StandardOutput.ReadLine
            While zeile IsNot Nothing
                If zeile <> "" AndAlso zeile.IndexOf("%") < 0 Then
                    Parameter.CompilerText.Add(zeile)
                End If
                zeile = Parameter.P.StandardOutput.ReadLine
            End While

            ' Reached only when the loop ended without cancellation; RunWorkerCompleted turns this
            ' into DialogResult.OK.
            e.Result = True
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' holt per Compiler.exe /ver die version des compilers heraus
    ''' </summary>
    ''' <param name="Version"></param>
    ''' <returns>false bei fehler</returns>
    ''' <remarks></remarks>
    Friend Function Version_Auslesen(ByRef Version As String) As Boolean
        ' Runs the compiler with /VER and waits up to about two seconds (20 polls of 100 ms) for
        ' it to exit; on timeout it kills the process and returns False. After the exit it reads
        ' the buffered output and keeps the last line read as Version. It returns True only when
        ' that line is not empty.
        Dim P As Process
        Try

            P = New Process
            Version = ""
            If istT12() Then
                P.StartInfo.FileName = ADbasicCompilerT12Exe
            Else
                P.StartInfo.FileName = ADbasicCompilerExe
            End If

            If Not FileExists(P.StartInfo.FileName) Then Return False
            P.StartInfo.Arguments = "/VER"
            ' Unlike a compile run, this runs in the compiler's own folder.
            P.StartInfo.WorkingDirectory = IO.Path.GetDirectoryName(P.StartInfo.FileName)
            P.StartInfo.UseShellExecute = False
            P.StartInfo.RedirectStandardOutput = True
            P.StartInfo.CreateNoWindow = True

            P.EnableRaisingEvents = True
            AddHandler P.Exited, AddressOf ProcessEnd
            ProcessIstBeendet = False

            ' If Start fails, the error is shown and the wait below then times out, returning
            ' False.
            Try
                P.Start()
            Catch ex As Exception
                Fehlermeldung(ex)
            End Try

            Dim zeile As String = ""
            Dim i As Integer = 0
            Do Until ProcessIstBeendet
                Thread.Sleep(100)
                i += 1
                If i > 20 Then
                    Try
                        P.Kill()
                    Catch ex As Exception
                    End Try
                    Return False
                End If
            Loop
            zeile = P.StandardOutput.ReadLine
            ' Comparing with Nothing also matches "", so reading stops at the first empty line as
            ' well as at the end of the stream.
            Do Until zeile = Nothing
                Version = zeile
                zeile = P.StandardOutput.ReadLine
            Loop
            Return Version <> ""
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Requests cancellation; the worker notices it at its next 100 ms poll while waiting for a
    ''' line, then kills the compiler.
    ''' </summary>
    Private Sub BCancel_Click(sender As Object, e As EventArgs) Handles BCancel.Click
        BackgroundWorker.CancelAsync()
    End Sub

    ''' <summary>
    ''' Closing the dialog also cancels a running compile, so the compiler process does not keep
    ''' running unobserved.
    ''' </summary>
    Private Sub FCompiler_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If BackgroundWorker.IsBusy Then BackgroundWorker.CancelAsync()
    End Sub
    ''' <summary>
    ''' Runs on the UI thread and shows the percentage parsed from a compiler line such as "37%".
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker.ProgressChanged
        ProgressBar.Value = e.ProgressPercentage
        LProzent.Text = e.ProgressPercentage.ToString & "%"
    End Sub

    ''' <summary>
    ''' Setting DialogResult on the modal form closes it and returns control to ShowDialog in
    ''' ADbasic_Comiler_aufrufen.
    ''' </summary>
    Private Sub BackgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker.RunWorkerCompleted
        If e.Result Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
        Else
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub


    ''' <summary>
    ''' Reads the per-user registry value ExtOutput. Only the value 1 gives True; a missing key or
    ''' any other value gives False.
    ''' </summary>
    Public Function isExtOutput() As Boolean
        Dim res As Boolean = False
        Dim regKey As RegistryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\Jäger Meßtechnik GmbH\ADwin\ETC")
        If Not regKey Is Nothing Then
            res = CInt(regKey.GetValue("ExtOutput", 0)) = 1
            regKey.Close()
        End If
        Return res
    End Function

    ''' <summary>
    ''' Scans the leading comment block of the edited source for option directives. A line starting
    ''' with "'&lt;#?" queues help text. A line starting with "'&lt;#T" plus the processor number
    ''' and a space is parsed as comma-separated key=value pairs, with keys and values matched
    ''' case-insensitively. For processor 9, "'&lt;#T9 ADwinSystem = Pro, Eventsource = Timer&gt;"
    ''' sets "/SP " and "/ET ". A bad pair queues an error with the line number and skips the rest
    ''' of that line. Later lines still apply and overwrite earlier values.
    ''' </summary>
    Public Function EditorCompilerOptionen_suchen(EF As FEditorFenster, Prozessor As String) As EditorCompilerOptionen
        Dim Erg As New EditorCompilerOptionen
        ' The trailing space keeps processor 1 from matching a "'<#T12 " line.
        Dim vergleich As String = "'<#T" & Prozessor.ToString & " "
        Dim zeilennummer As Integer = 0
        For Each zeile In EF.SyntaxEdit.Lines
            zeilennummer += 1
            zeile = zeile.Trim
            ' Scanning stops at the first line that is not a comment, including an empty line, so
            ' directives must sit in an unbroken comment block at the top.
            If Not zeile.StartsWith("'") Then Exit For
            If zeile.StartsWith("'<#?") Then
                OptionsMeldung.Add("-----------------------------------------------------")
                OptionsMeldung.Add(" ADwinSystem = (Pro,Gold,L16,Card,GoldII,ProII)")
                OptionsMeldung.Add(" EventSource = (Timer,Extern,None)")
                OptionsMeldung.Add(" OptimizeLevel = (0,1,2)")
                OptionsMeldung.Add(" ExtOutput = (Ja,Nein,Yes,No,J,N,Y,N)")
                OptionsMeldung.Add(" ProcessNumber = (1..15)")
                OptionsMeldung.Add(" Priority = (Lo,Lo-10..Lo10,Hi)")
                OptionsMeldung.Add(" Processdelay = (1..n)")
                OptionsMeldung.Add(" Version = (1..n)")
                OptionsMeldung.Add(" TimingAnalyzer =(Ja,Nein,Yes,No,J,N,Y,N)")
                OptionsMeldung.Add(" DebugMode = (Ja,Nein,Yes,No,J,N,Y,N)")
                OptionsMeldung.Add(" Stacksize = (1..n) only T12")
                OptionsMeldung.Add("")
                OptionsMeldung.Add(" Syntax")
                OptionsMeldung.Add("   '<#T9 ADwinSystem = Pro, Eventsource = Timer>")
                OptionsMeldung.Add("  This Help")
                OptionsMeldung.Add("   '<#?")
                OptionsMeldung.Add("-----------------------------------------------------")

            End If
            If zeile.StartsWith(vergleich) Then
                zeile = zeile.Substring(vergleich.Length)
                If zeile.EndsWith(">") Then zeile = zeile.Substring(0, zeile.Length - 1)
                ' Values cannot contain commas. A pair with a second "=" splits into three parts
                ' and is reported as an error.
                Dim Liste() As String = zeile.Split(","c)
                For Each Wert In Liste
                    Dim Liste2 = Wert.Split("="c)
                    If Liste2.GetLength(0) <> 2 Then
                        OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1}", zeilennummer, Wert))
                        Exit For
                    End If
                    Dim EW As String = Liste2(0).ToUpper.Trim
                    Dim WS As String = Liste2(1).ToUpper.Trim
                    Dim WW As String = Liste2(1).Trim
                    Select Case EW
                        Case "ADwinSystem".ToUpper
                            Select Case WS.ToUpper.Trim
                                Case "Pro".ToUpper : Erg.ADwinSystem = "/SP "
                                Case "Gold".ToUpper : Erg.ADwinSystem = "/SG "
                                Case "L16".ToUpper : Erg.ADwinSystem = "/SL "
                                Case "Card".ToUpper : Erg.ADwinSystem = "/SC "
                                Case "GoldII".ToUpper : Erg.ADwinSystem = "/SGII "
                                Case "ProII".ToUpper : Erg.ADwinSystem = "/SPII "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                    Exit For
                            End Select
                        Case "EventSource".ToUpper
                            Select Case WS
                                Case "Timer".ToUpper : Erg.EventSource = "/ET "
                                Case "Event".ToUpper, "Extern".ToUpper : Erg.EventSource = "/EE "
                                Case "None".ToUpper : Erg.EventSource = "/EN "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                    Exit For
                            End Select
                        Case "OptimizeLevel".ToUpper
                            ' Any single character is accepted and passed with its case kept, so
                            ' "f" gives "/Of "; longer values are rejected.
                            If WS.Length = 1 Then
                                Erg.Optimize = "/O" & WW & " "
                            Else
                                OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                Exit For
                            End If
                        Case "ExtOutput".ToUpper
                            Select Case WS
                                Case "J", "JA", "Y", "YES" : Erg.ExtOutput = "/EO "
                                ' " " marks an explicit "no", which keeps Optionen_Zusammenbauen
                                ' from adding the registry-based /EO.
                                Case "N", "NEIN", "NO" : Erg.ExtOutput = " "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                    Exit For
                            End Select
                        Case "Processnumber".ToUpper
                            ' Process number, process delay, version and stack size are copied
                            ' into the switch without checking the value.
                            Erg.Processnumber = "/PN" & WW & " "
                        Case "Priority".ToUpper
                            Select Case WS
                                Case "HI" : Erg.Priority = "/PH "
                                ' "LO" and "LO0" both give priority level 0.
                                Case "LO" : Erg.Priority = "/PL0 "
                                Case "LO-10" : Erg.Priority = "/PL-10 "
                                Case "LO-9" : Erg.Priority = "/PL-9 "
                                Case "LO-8" : Erg.Priority = "/PL-8 "
                                Case "LO-7" : Erg.Priority = "/PL-7 "
                                Case "LO-6" : Erg.Priority = "/PL-6 "
                                Case "LO-5" : Erg.Priority = "/PL-5 "
                                Case "LO-4" : Erg.Priority = "/PL-4 "
                                Case "LO-3" : Erg.Priority = "/PL-3 "
                                Case "LO-2" : Erg.Priority = "/PL-2 "
                                Case "LO-1" : Erg.Priority = "/PL-1 "
                                Case "LO0" : Erg.Priority = "/PL0 "
                                Case "LO1" : Erg.Priority = "/PL1 "
                                Case "LO2" : Erg.Priority = "/PL2 "
                                Case "LO3" : Erg.Priority = "/PL3 "
                                Case "LO4" : Erg.Priority = "/PL4 "
                                Case "LO5" : Erg.Priority = "/PL5 "
                                Case "LO6" : Erg.Priority = "/PL6 "
                                Case "LO7" : Erg.Priority = "/PL7 "
                                Case "LO8" : Erg.Priority = "/PL8 "
                                Case "LO9" : Erg.Priority = "/PL9 "
                                Case "LO10" : Erg.Priority = "/PL10 "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                    Exit For
                            End Select
                        Case "Processdelay".ToUpper
                            Erg.Processdelay = "/PD" & WW & " "
                        Case "Version".ToUpper
                            Erg.Version = "/V" & WW & " "
                        Case "TimingAnalyzer".ToUpper
                            Select Case WS
                                Case "J", "JA", "Y", "YES" : Erg.TimingAnalyzer = "/T "
                                Case "N", "NEIN", "NO" : Erg.TimingAnalyzer = " "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                    Exit For
                            End Select
                        Case "DebugMode".ToUpper
                            Select Case WS
                                Case "J", "JA", "Y", "YES" : Erg.DebugMode = "/D "
                                Case "N", "NEIN", "NO" : Erg.DebugMode = " "
                                Case Else
                                    OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                                    Exit For
                            End Select
                        Case "StackSize".ToUpper
                            Erg.Stacksize = "/PS" & WW & " "
                        Case Else
                            OptionsMeldung.Add(String.Format("@@@ Fehler in Zeile {0} : {1} ", zeilennummer, Wert))
                            Exit For
                    End Select
                    ' Reached only for accepted pairs. The text keeps its original spacing, e.g.
                    ' "--> Set  Eventsource = Timer".
                    OptionsMeldung.Add("--> Set " & Wert)
                Next
            End If
        Next
        Return Erg
    End Function

End Class
End Namespace
