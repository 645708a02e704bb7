' Defines single-value NotFound codes for compiler errors and warnings.
Imports AlreVia.Driver
Namespace Compiler

  Public Enum CompilerError
    NotFound
  End Enum

  Public Enum CompilerWarning
    NotFound
  End Enum

End Namespace
