Namespace ADbasic6
''' <summary>
''' Word classes of the compiler-directive table (classHTCompilerDirektiven). Each value is the lexer
''' token that AdwinParser.LexDirektiven returns for the directive: #define starts a define
''' declaration, #include switches the lexer to the include file name, the others are plain
''' directives. 006 names the same thing eWortart.
''' </summary>
Public Enum eSpezial
    Konstante = AdwinParser.ADLexerToken.define
    Schlüsselwort = AdwinParser.ADLexerToken.CompilerDirektive
    KompilerInclude = AdwinParser.ADLexerToken.include
End Enum

''' <summary>
''' Help-context IDs handed to FHauptform.FensterHilfe_Aufrufen; they lie in the range of the
''' IDE's other dialog topics (131201 ...).
''' </summary>
Public Enum HilfeID
    fmnu_about = 131200
    fmnu_limited_edition = 131220
End Enum

''' <summary>Help-context ID of the timing window (UCTiming).</summary>
Public Enum ADwinHelpPages
    ADbasicDialogTiming = 131287
End Enum

''' <summary>Help-context ID of the Clear Process dialog (FClearProcess).</summary>
Public Enum eHilfeDokument
    Clear_Process = 131289
End Enum
End Namespace
