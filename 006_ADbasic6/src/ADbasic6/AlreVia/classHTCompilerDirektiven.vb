Namespace ADbasic6.AlreVia

    Public Class classHTCompilerDirektiven
        Inherits classHT

        ' hier werden alle verfügbaren VEs aufgelistet, können jedoch mit
        ' Prozessor abgegrenzt sein
        Public Sub New(ByVal Prozessor As classHT.eProzessorTyp)
            ' The second argument sets the highlighting colour for that directive.
            Eintragen("#define", 8) 'Cname Value Definiert eine Konstante CNAME mit Wert VALUE (Syntax nicht durch Testprogramm geprüft)
            Eintragen("#if", 16)
            Eintragen("#else", 16)
            Eintragen("#endif", 16)
            Eintragen("#include", 26)
            Eintragen("#c_define", 16)
            Eintragen("#error", 16)
            Eintragen("#warning", 16)
            ' Every processor type except TiCo gets the debug-mode directives.
            If Prozessor <> classHT.eProzessorTyp.TiCo Then
                Eintragen("#Begin_Debug_Mode_Disable", 16)
                Eintragen("#End_Debug_Mode_Disable", 16)
            End If

            ' das Datenübergabe Feld DATA_x ist für allerlei geeignet
            ' #const DATA 300 [Word / Long / Float]
            If Prozessor = classHT.eProzessorTyp.T12 Then
                ' Only the T12 processor gets the #const directive.
                Eintragen("#const", 8)
            End If

        End Sub
    End Class

End Namespace
