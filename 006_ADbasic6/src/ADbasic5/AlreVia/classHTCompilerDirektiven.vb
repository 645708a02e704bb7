' Registers the compiler directive keywords through the inherited Eintragen, each paired with a
' number. The processor type passed to the constructor decides which extra directives are added.
Namespace ADbasic5.AlreVia
Public Class classHTCompilerDirektiven
    Inherits classHT

    Public Sub New(ByVal Prozessor As classHT.eProzessorTyp)

        Eintragen("#define", 8)
        Eintragen("#if", 16)
        Eintragen("#else", 16)
        Eintragen("#endif", 16)
        Eintragen("#include", 26)
        Eintragen("#c_define", 16)
        Eintragen("#error", 16)
        Eintragen("#warning", 16)
        ' Every processor type except TiCo also gets the pair of debug-mode-disable directives.
        If Prozessor <> eProzessorTyp.TiCo Then

            Eintragen("#Begin_Debug_Mode_Disable", 16)
            Eintragen("#End_Debug_Mode_Disable", 16)

        End If
        ' #const is registered only for T12.
        If Prozessor = eProzessorTyp.T12 Then

            Eintragen("#const", 8)

        End If

    End Sub

End Class
End Namespace
