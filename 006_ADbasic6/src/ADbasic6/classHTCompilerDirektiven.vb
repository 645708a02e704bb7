' Fills a classHT keyword table with the preprocessor directives, each tagged with a word class
' through the inherited Eintragen.
Namespace ADbasic6
Public Class classHTCompilerDirektiven
    Inherits classHT

    Sub New(ByVal Prozessor As classHT.eProzessorTyp)
        MyBase.New()

        ' #define is the only entry in Standard0bis100.
        Eintragen("#define", eWortart.Standard0bis100)

        Eintragen("#if", _
                    eWortart.Steuersymbole)

        Eintragen("#else", _
                    eWortart.Steuersymbole)

        Eintragen("#endif", _
                    eWortart.Steuersymbole)

        ' #include is classed with operators and special characters, unlike the other directives,
        ' which are control symbols.
        Eintragen("#include", _
                    eWortart.OperatorenSonderzeichen)

        Eintragen("#c_define", _
                    eWortart.Steuersymbole)

        Eintragen("#error", _
                    eWortart.Steuersymbole)

        Eintragen("#warning", _
                    eWortart.Steuersymbole)

        Eintragen("#Begin_Debug_Mode_Disable", _
                    eWortart.Steuersymbole)

        Eintragen("#End_Debug_Mode_Disable", _
                    eWortart.Steuersymbole)

    End Sub

End Class
End Namespace
