' Wraps the outcome of one external compiler run: stderr lines become Errors, stdout lines become
' Warnings, a zero exit code means Success, and OutputFile is always Nothing.
Imports AlreVia.Driver
Namespace Compiler

  Public Class ADbasicCompileResult
    Implements CompileResult

    Private _Errors() As String
    Public ReadOnly Property Errors() As String() Implements CompileResult.Errors
      Get
        Return _Errors
      End Get
    End Property

    Public ReadOnly Property OutputFile() As String Implements CompileResult.OutputFile
      Get
        Return Nothing
      End Get
    End Property

    Private _Success As Boolean
    Public ReadOnly Property Success() As Boolean Implements CompileResult.Success
      Get
        Return _Success
      End Get
    End Property

    Private _Warnings() As String
    Public ReadOnly Property Warnings() As String() Implements CompileResult.Warnings
      Get
        Return _Warnings
      End Get
    End Property

    Public Sub New(ByVal ReturnValue As Integer, ByVal stdout As String, ByVal stderr As String)
      ' Splitting only on CR+LF with None keeps empty entries, so an empty stderr gives a
      ' one-element array holding an empty string, not an empty array.
      Me._Errors = stderr.Split(New String() {vbCrLf}, StringSplitOptions.None)
      Me._Warnings = stdout.Split(New String() {vbCrLf}, StringSplitOptions.None)
      Me._Success = ReturnValue = 0
    End Sub
End Class

End Namespace
