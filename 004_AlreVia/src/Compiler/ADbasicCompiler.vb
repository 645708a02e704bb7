' Drives the external ADbasic command-line compiler. The Processor, HardwareSystemType and
' CompileMode setters each turn their enum value into a cached command-line switch, and Processor
' also picks which compiler executable runs. Compile joins those switches with the process-option
' switches and the quoted source path, runs the executable at CompilerPath plus CompilerFilename
' through ExternalCommandRunner, and wraps the exit code and output in an ADbasicCompileResult.
' Version, BuildDate and HelpText each run the same executable again with /H. The switch fields
' are filled only by the setters, so the setters must run before arguments are built, which the
' constructor ensures.
Imports System.IO
Imports AlreVia.Driver
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Namespace Compiler

  Public Class ADbasicCompiler
    Implements Compiler

    ''' <summary>
    ''' Cached switch for the selected processor; written only by the Processor setter and read by
    ''' CreateCommandLineArguments.
    ''' </summary>
    Private _ProcessorSwitch As String

    Private _Processor As AlreVia.Driver.ProcessorType
    Public Property Processor() As AlreVia.Driver.ProcessorType
      Get
        Return _Processor
      End Get
      Set(ByVal value As AlreVia.Driver.ProcessorType)
        _Processor = value
        ' Example: T12_1 yields "/P121", and the If below then selects ADbasic_C.exe. A value
        ' outside this list throws after _Processor has already been assigned, while
        ' _ProcessorSwitch keeps its previous value.
        Select Case Processor
          Case AlreVia.Driver.ProcessorType.T2
            _ProcessorSwitch = "/P2"
          Case AlreVia.Driver.ProcessorType.T4
            _ProcessorSwitch = "/P4"
          Case AlreVia.Driver.ProcessorType.T5
            _ProcessorSwitch = "/P5"
          Case AlreVia.Driver.ProcessorType.T8
            _ProcessorSwitch = "/P8"
          Case AlreVia.Driver.ProcessorType.T9
            _ProcessorSwitch = "/P9"
          Case AlreVia.Driver.ProcessorType.T10
            _ProcessorSwitch = "/P10"
          Case AlreVia.Driver.ProcessorType.T11
            _ProcessorSwitch = "/P11"
          Case AlreVia.Driver.ProcessorType.T12
            _ProcessorSwitch = "/P12"
          Case AlreVia.Driver.ProcessorType.T12_1
            _ProcessorSwitch = "/P121"
          Case Else
            Throw New ArgumentException("Invalid Processor Type " & Processor)
        End Select
        ' Only T12 and T12_1 use ADbasic_C.exe. Every other valid processor resets the name to
        ' ADbasicCompiler.exe and overwrites any CompilerFilename set earlier, so set
        ' CompilerFilename after Processor to override it.
        If value = AlreVia.Driver.ProcessorType.T12 Or value = AlreVia.Driver.ProcessorType.T12_1 Then
          CompilerFilename = "ADbasic_C.exe"
        Else
          CompilerFilename = "ADbasicCompiler.exe"
        End If
      End Set
    End Property

    Private _HardwareSystemTypeSwitch As String

    Private _HardwareSystemType As HardwareSystemType
    Public Property HardwareSystemType() As HardwareSystemType
      Get
        Return _HardwareSystemType
      End Get
      Set(ByVal value As HardwareSystemType)
        _HardwareSystemType = value
        ' Maps the hardware system to its /S switch, for example AlreViaGoldII to "/SGII"; unknown
        ' values throw ArgumentException.
        Select Case _HardwareSystemType
          Case AlreVia.Compiler.HardwareSystemType.AlreViaCard
            _HardwareSystemTypeSwitch = "/SC"
          Case AlreVia.Compiler.HardwareSystemType.AlreViaGold
            _HardwareSystemTypeSwitch = "/SG"
          Case AlreVia.Compiler.HardwareSystemType.AlreViaGoldII
            _HardwareSystemTypeSwitch = "/SGII"
          Case AlreVia.Compiler.HardwareSystemType.AlreViaLight16
            _HardwareSystemTypeSwitch = "/SL"
          Case AlreVia.Compiler.HardwareSystemType.AlreViaPro
            _HardwareSystemTypeSwitch = "/SP"
          Case AlreVia.Compiler.HardwareSystemType.AlreViaProII
            _HardwareSystemTypeSwitch = "/SPII"
          Case AlreVia.Compiler.HardwareSystemType.AlreViaX
            _HardwareSystemTypeSwitch = "/SX"
          Case Else
            Throw New ArgumentException("Invalid Hardware System Type " & _HardwareSystemType)
        End Select

      End Set
    End Property


    Private _CompileModeSwitch As String

    Private _CompileMode As CompileMode
    Public Property CompileMode() As CompileMode
      Get
        Return _CompileMode
      End Get
      Set(ByVal value As CompileMode)
        _CompileMode = value
        ' Binary compiles with "/M" and Library with "/L"; any other value throws.
        Select Case Me.CompileMode
          Case AlreVia.Compiler.CompileMode.Binary
            _CompileModeSwitch = "/M"
          Case AlreVia.Compiler.CompileMode.Library
            _CompileModeSwitch = "/L"
          Case Else
            Throw New ArgumentException("Invalid Compile Mode " & Me.CompileMode)
        End Select
      End Set
    End Property

    Private _IncludeDirectory As String
    Public Property IncludeDirectory() As String
      Get
        Return _IncludeDirectory
      End Get
      Set(ByVal value As String)
        _IncludeDirectory = value
      End Set
    End Property

    Private _LibraryDirectory As String
    Public Property LibraryDirectory() As String
      Get
        Return _LibraryDirectory
      End Get
      Set(ByVal value As String)
        _LibraryDirectory = value
      End Set
    End Property

    ''' <summary>
    ''' Defaults are assigned through the properties, not the fields, so that each setter fills its
    ''' switch field; with these values the leading arguments are "/M /SG /P9".
    ''' </summary>
    Public Sub New()
      IncludeDirectory = DefaultIncludeDirectory
      LibraryDirectory = DefaultLibraryDirectory
      Processor = ProcessorType.T9
      HardwareSystemType = HardwareSystemType.AlreViaGold
      CompileMode = CompileMode.Binary
    End Sub

    ''' <summary>
    ''' Registry key holding the INCLUDE and LIB values read by the two default-directory
    ''' properties.
    ''' </summary>
    Private Const RegistryPath As String = "Software\Pelrolin Meßtechnik GmbH\AlreVia\Directory"
    Public Shared ReadOnly Property DefaultIncludeDirectory() As String
      Get
        ' TrimEnd strips every trailing backslash, so a stored value ending in "\\" loses both;
        ' each read queries the registry again.
        Return Tools.GetRegistryValue(RegistryPath, "INCLUDE", Tools.RegistryRegions.Both).TrimEnd("\"c)
      End Get
    End Property

    Public Shared ReadOnly Property DefaultLibraryDirectory() As String
      Get
        Return Tools.GetRegistryValue(RegistryPath, "LIB", Tools.RegistryRegions.Both).TrimEnd("\"c)
      End Get
    End Property

    Public ReadOnly Property BuildDate() As String
      Get
        Return GetCompilerInfo(CompilerInfos.BuildDate)

      End Get
    End Property

    ''' <summary>
    ''' ProcessOptions must not be Nothing, because its own CreateCommandLineArguments is called.
    ''' RunCommand fills stdout and stderr, and both are passed unchanged to the result.
    ''' </summary>
    Public Function Compile(ByVal SrcFilename As String, ByVal ProcessOptions As ADbasicProcessOptions) As CompileResult Implements Compiler.Compile
      Dim stdout As String = String.Empty
      Dim stderr As String = String.Empty
      Dim options As String = String.Join(" ", CreateCommandLineArguments(SrcFilename, ProcessOptions).ToArray)
      Dim CmdRunner As New ExternalCommandRunner
      ' The exit code alone decides Success in the result; with the defaults this runs
      ' ADbasicCompiler.exe from the default CompilerPath.
      Dim returnCode As Integer = CmdRunner.RunCommand(Path.Combine(_CompilerPath, _CompilerFilename), options, stdout, stderr, "", 10000)

      Return New ADbasicCompileResult(returnCode, stdout, stderr)

    End Function

    Private _CompilerFilename As String = "ADbasicCompiler.exe"
    Public Property CompilerFilename() As String
      Get
        Return _CompilerFilename
      End Get
      Set(ByVal value As String)
        _CompilerFilename = value
      End Set
    End Property


    Private _CompilerPath As String = "C:\AlreVia\ADbasic"
    Public Property CompilerPath() As String
      Get
        Return _CompilerPath
      End Get
      Set(ByVal value As String)
        _CompilerPath = value
      End Set
    End Property

    ''' <summary>
    ''' The order is fixed: compile mode, hardware system, processor, then the process-option
    ''' switches, then the source path. With the constructor defaults and options that contribute
    ''' nothing, a source Main.bas gives /M, /SG, /P9, "Main.bas".
    ''' </summary>
    Public Function CreateCommandLineArguments(ByVal SrcFilename As String, ByVal ProcessOptions As ADbasicProcessOptions) As System.Collections.Generic.List(Of String)
      Dim args As New List(Of String)
      args.Add(_CompileModeSwitch)
      args.Add(_HardwareSystemTypeSwitch)
      args.Add(_ProcessorSwitch)
      With args
        .AddRange(ProcessOptions.CreateCommandLineArguments)
        ' Chr(34) is the double quote, so a source path containing spaces stays one argument when
        ' the list is joined with spaces.
        .Add(Chr(34) & SrcFilename & Chr(34))
      End With
      Return args
    End Function


    Public Sub CreateMakefile(ByVal SrcFilename As String, ByVal ProcessOptions As ADbasicProcessOptions, ByVal MakeFilename As String)

    End Sub

    Public ReadOnly Property HelpText() As String
      Get
        Return GetCompilerInfo(CompilerInfos.HelpText)
      End Get
    End Property

    Public ReadOnly Property Version() As String
      Get
        Return GetCompilerInfo(CompilerInfos.Version)
      End Get
    End Property

    Private Enum CompilerInfos
      Version
      BuildDate
      HelpText
    End Enum
    ''' <summary>
    ''' All three info properties share this single run with /H. A nonzero exit code throws, and
    ''' HelpText returns the whole stdout.
    ''' </summary>
    Private Function GetCompilerInfo(ByVal CInfo As CompilerInfos) As String
      Dim stdout As String = String.Empty
      Dim stderr As String = String.Empty
      Dim CmdRunner As New ExternalCommandRunner
      Dim returnCode As Integer = CmdRunner.RunCommand(Path.Combine(_CompilerPath, _CompilerFilename), "/H", stdout, stderr, "", 10000)
      If Not returnCode = 0 Then
        Throw New Exception("Problem starting ADbasic compiler (" & returnCode & ")")
      End If
      ' Group 1 captures the token after "Version" (digits, dots and lowercase letters) and group
      ' 2 the following digits and dots. Only the first match is used, and if there is none,
      ' m.Item(0) throws for Version and BuildDate.
      Dim r As New Regex("ADbasicCompiler Version ([0-9\.a-z]+) ([0-9\.]+)")
      Dim m As MatchCollection = r.Matches(stdout)
      Select Case CInfo
        Case CompilerInfos.BuildDate
          Return m.Item(0).Groups(2).Value
        Case CompilerInfos.Version
          Return m.Item(0).Groups(1).Value
        Case CompilerInfos.HelpText
          Return stdout
        Case Else
          Throw New Exception("Invalid Argument")
      End Select
    End Function

  End Class

End Namespace
