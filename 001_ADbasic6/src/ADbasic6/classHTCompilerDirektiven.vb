' Fills a highlight table for compiler directives: once the base constructor has set up the table,
' each directive string is registered with its highlight category through the inherited Eintragen.
Namespace ADbasic6
Public Class classHTCompilerDirektiven
    Inherits classHT
    ' Highlight-Table für Compiler-Direktiven
    Public Sub New(ByVal Prozessor As classHT.eProzessorTyp)
        MyBase.new()   ' Tabelle initialisieren
        ' Only #define is classed as Konstante and only #include as KompilerInclude; every other
        ' directive here is a Schlüsselwort.
        Eintragen("#define", eSpezial.Konstante)
        Eintragen("#if", eSpezial.Schlüsselwort)
        Eintragen("#else", eSpezial.Schlüsselwort)
        Eintragen("#endif", eSpezial.Schlüsselwort)
        Eintragen("#include", eSpezial.KompilerInclude)
        Eintragen("#c_define", eSpezial.Schlüsselwort)
        Eintragen("#error", eSpezial.Schlüsselwort)
        Eintragen("#warning", eSpezial.Schlüsselwort)
        Eintragen("#Begin_Debug_Mode_Disable", eSpezial.Schlüsselwort)
        Eintragen("#End_Debug_Mode_Disable", eSpezial.Schlüsselwort)
    End Sub

End Class
End Namespace
