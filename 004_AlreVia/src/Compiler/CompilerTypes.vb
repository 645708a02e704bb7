Namespace Compiler

  ''' <summary>
  ''' A compiler that turns a source file into a process or library file.
  ''' </summary>
  Public Interface Compiler
    Function Compile(ByVal SrcFilename As String, ByVal ProcessOptions As ADbasicProcessOptions) As CompileResult
  End Interface

  ''' <summary>
  ''' The outcome of one compiler run.
  ''' </summary>
  Public Interface CompileResult
    ReadOnly Property Errors() As String()
    ReadOnly Property OutputFile() As String
    ReadOnly Property Success() As Boolean
    ReadOnly Property Warnings() As String()
  End Interface

  ''' <summary>
  ''' The ADwin hardware the code is compiled for (compiler switches /SC /SG /SGII /SL /SP /SPII /SX).
  ''' </summary>
  Public Enum HardwareSystemType
    AlreViaCard
    AlreViaGold
    AlreViaGoldII
    AlreViaLight16
    AlreViaPro
    AlreViaProII
    AlreViaX
  End Enum

  ''' <summary>
  ''' Binary (/M) makes a process file, Library (/L) a library.
  ''' </summary>
  Public Enum CompileMode
    Binary
    Library
  End Enum

End Namespace
