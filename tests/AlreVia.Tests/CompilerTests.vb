Imports AlreVia.Compiler
Imports AlreVia.Driver

''' <summary>
''' The compiler wrapper: the command line it builds, and how it reads the compiler's answer.
''' The compiler is played by a small shell script the tests write (named like the real program).
''' </summary>
Public Class CompilerTests
    Implements IDisposable

    ''' <summary>
    ''' The Guid keeps each test instance in its own folder. The space in the name makes the wrapper
    ''' quote or pass paths that contain blanks.
    ''' </summary>
    Private ReadOnly _Dir As String = Path.Combine(Path.GetTempPath(), "alrevia compiler " & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_Dir)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_Dir, True)
    End Sub

    ''' <summary>
    ''' Writes a sh script under the name the wrapper will look for, then marks it executable. CRLF
    ''' becomes LF because sh would otherwise read each CR as part of a command. chmod is waited on
    ''' so the file can run before Compile. Only the folder is handed over, so the wrapper's own
    ''' choice of file name, made by Processor, must equal fileName.
    ''' </summary>
    Private Function MakeCompiler(fileName As String, script As String) As ADbasicCompiler
        Dim exe As String = Path.Combine(_Dir, fileName)
        System.IO.File.WriteAllText(exe, "#!/bin/sh" & vbLf & script.Replace(vbCrLf, vbLf) & vbLf)
        System.Diagnostics.Process.Start("chmod", "+x """ & exe & """").WaitForExit()
        Dim c As New ADbasicCompiler()
        c.CompilerPath = _Dir
        Return c
    End Function

    ''' <summary>
    ''' The order checked is mode, system, processor, process number, priority level, delay, trigger
    ''' and debug, with the quoted source last. Low priority with level -2 gives /PL-2, and 3000
    ''' gives /PD3000.
    ''' </summary>
    <Fact>
    Public Sub CommandLineHoldsModeSystemProcessorOptionsAndSourceLast()
        Dim c As New ADbasicCompiler()
        c.Processor = ProcessorType.T12_1
        c.HardwareSystemType = HardwareSystemType.AlreViaGoldII
        c.CompileMode = CompileMode.Library
        Dim o As New ADbasicProcessOptions()
        o.ProcessNumber = 3
        o.Priority = ProcessPriority.Low
        o.LowPriorityLevel = -2
        o.Delay = 3000
        o.TriggerSource = ProcessTriggerSource.External
        o.DebugMode = True
        Assert.Equal(New String() {"/L", "/SGII", "/P121", "/PN3", "/PL-2", "/PD3000", "/EE", "/D", """my test.bas"""},
                     c.CreateCommandLineArguments("my test.bas", o).ToArray())
        ' T12 and T12.1 have their own compiler program.
        Assert.Equal("ADbasic_C.exe", c.CompilerFilename)
        c.Processor = ProcessorType.T11
        Assert.Equal("ADbasicCompiler.exe", c.CompilerFilename)
    End Sub

    <Fact>
    Public Sub CompileHandsTheSourceToTheCompilerAndSucceedsOnExitCode0()
        ' The script prints each argument it receives on its own line. Its stdout is returned as
        ' Warnings, so the array below is exactly the argument list. Untouched options give /M,
        ' /SG and /P9.
        Dim c = MakeCompiler("ADbasicCompiler.exe", "for a in ""$@""; do echo ""$a""; done" & vbLf & "exit 0")
        Dim src As String = Path.Combine(_Dir, "Test 1.bas")
        Dim o As New ADbasicProcessOptions()
        o.ProcessNumber = 1
        Dim r As CompileResult = c.Compile(src, o)
        Assert.True(r.Success)
        ' The compiler gets each switch and the source path (with its space) as one argument.
        Assert.Equal(New String() {"/M", "/SG", "/P9", "/PN1", src}, r.Warnings)
    End Sub

    <Fact>
    Public Sub ErrorsComeFromStderrWarningsFromStdout()
        ' Exit code 2 makes Success False. The two stderr lines arrive as Errors in order, and the
        ' single stdout line arrives as a Warning.
        Dim c = MakeCompiler("ADbasicCompiler.exe",
            "echo 'Test.bas(2): warning: unused'" & vbLf &
            "echo 'Test.bas(7): error: unknown instruction' >&2" & vbLf &
            "echo 'Test.bas(9): error: missing End' >&2" & vbLf & "exit 2")
        Dim r As CompileResult = c.Compile(Path.Combine(_Dir, "Test.bas"), New ADbasicProcessOptions())
        Assert.False(r.Success)
        Assert.Equal(New String() {"Test.bas(7): error: unknown instruction", "Test.bas(9): error: missing End"}, r.Errors)
        Assert.Equal(New String() {"Test.bas(2): warning: unused"}, r.Warnings)
    End Sub

    <Fact>
    Public Sub VersionAndBuildDateAreReadFromTheHelpOutput()
        ' The script exits with 5 unless its first argument is /H, so Version only succeeds when
        ' the wrapper calls the help switch. T12 selects the ADbasic_C.exe file name. The first
        ' output line is split into version and date, and HelpText keeps the rest.
        Dim c = MakeCompiler("ADbasic_C.exe",
            "[ ""$1"" = ""/H"" ] || exit 5" & vbLf &
            "echo 'ADbasicCompiler Version 6.3.1b 20240115'" & vbLf & "echo 'Usage: ADbasic_C [switches] file'")
        c.Processor = ProcessorType.T12
        Assert.Equal("6.3.1b", c.Version)
        Assert.Equal("20240115", c.BuildDate)
        Assert.Contains("Usage:", c.HelpText)
    End Sub

    <Fact>
    Public Sub AFailingHelpCallIsAnError()
        ' The help call ends with exit code 3, and the exception message carries that code in
        ' parentheses.
        Dim c = MakeCompiler("ADbasicCompiler.exe", "exit 3")
        Dim ex = Assert.Throws(Of Exception)(Function() c.Version)
        Assert.Contains("(3)", ex.Message)
    End Sub

End Class
