' Fills the inherited lookup table in a single constructor pass. It first hands the whole
' ResworteStrings list to Strings_Eintragen with the value 6. It then writes statement keywords
' straight into Hashtable as ADLexerToken members. Finally, Eintragen adds the par_ and data_
' names with 18, the three section labels with 17 and the preprocessor directives with 0.
Option Strict Off
Option Explicit On
Imports QWhale.Editor

Namespace ADbasic5.AlreVia
Public Class classHTReservierteWorteTiCo
    Inherits classHT

    ''' <summary>
    ''' Entries keep their mixed case and leading underscores exactly as written, so "_Dim" here and
    ''' "dim" below are different strings.
    ''' </summary>
    Private ResworteStrings() As String = { _
     "globaldelay", _
     "systemtyp", _
     "nwtime", _
     "prozess1_delay", _
     "prozess2_delay", _
     "prozess3_delay", _
     "prozess4_delay", _
     "process1_delay", _
     "process2_delay", _
     "process3_delay", _
     "process4_delay", _
     "prozess1_fehler", _
     "prozess2_fehler", _
     "prozess3_fehler", _
     "prozess4_fehler", _
     "process1_error", _
     "process2_error", _
     "process3_error", _
     "process4_error", _
     "prozess1_running", _
     "prozess2_running", _
     "prozess3_running", _
     "prozess4_running", _
     "prozessor", _
     "_Processor", _
     "_If", _
     "_Then", _
     "_Else", _
     "_Endif", _
     "_Import", _
     "_And", _
     "_Or", _
     "_XOr", _
     "_Not", _
     "Readtimer", _
     "asm", _
     "end_asm", _
     "jump_if_false", _
     "begin_critical_section", _
     "end_critical_section", _
     "global_adr_pointer", _
     "_Dim", _
     "_As", _
     "_At", _
     "_DRAM_Extern", _
     "_DM_Local", _
     "_SRAM_Extern", _
     "_Long", _
     "integer", _
     "_Do", _
     "_Until", _
     "_End", _
     "_For", _
     "_To", _
     "_Step", _
     "_Next", _
     "_SelectCase", _
     "_Case", _
     "_CCase", _
     "_CaseElse", _
     "_EndSelect", _
     "_Goto", _
     "_Label", _
     "_Exit", _
     "nop", _
     "_Function", _
     "_EndFunction", _
     "_Sub", _
     "_EndSub", _
     "_Lib_Function", _
     "_Lib_EndFunction", _
     "_Lib_Sub", _
     "_Lib_EndSub", _
     "_ByRef", _
     "_ByVal", _
     "_ADwin_System", _
     "_ADwin_GoldII", _
     "_ADwin_ProII", _
     "_Write", _
     "_Read", _
     "adwin_cpu_value", _
     "_RingBuffer_For_Read", _
     "_RingBuffer_For_Write", _
     "_TiCo1", _
     "_TiCo2" _
    }

    Sub New()
        Dim i As Integer

        ' Runs before the direct Hashtable writes, and "asm" and "end_asm" appear both in the
        ' array and among those writes, so this order decides which entry is written last.
        Strings_Eintragen(ResworteStrings, 6)

        ' Keys here are lowercase and carry no leading underscore, and each is bound to an
        ' ADLexerToken member rather than a plain number.
        Hashtable("sub") = AdwinParser.ADLexerToken.Sub
        Hashtable("endsub") = AdwinParser.ADLexerToken.Endsub
        Hashtable("function") = AdwinParser.ADLexerToken.Function
        Hashtable("endfunction") = AdwinParser.ADLexerToken.Endfunction
        Hashtable("dim") = AdwinParser.ADLexerToken.Dim
        Hashtable("rem") = AdwinParser.ADLexerToken.[Rem]

        Hashtable("as") = AdwinParser.ADLexerToken.as
        Hashtable("lib_sub") = AdwinParser.ADLexerToken.Lib_Sub
        Hashtable("lib_endsub") = AdwinParser.ADLexerToken.Lib_Endsub
        Hashtable("lib_function") = AdwinParser.ADLexerToken.Lib_Function
        Hashtable("lib_endfunction") = AdwinParser.ADLexerToken.Lib_Endfunction

        'if then else
        Hashtable("if") = AdwinParser.ADLexerToken.If
        Hashtable("else") = AdwinParser.ADLexerToken.Else
        Hashtable("endif") = AdwinParser.ADLexerToken.Endif
        Hashtable("selectcase") = AdwinParser.ADLexerToken.Selectcase
        Hashtable("case") = AdwinParser.ADLexerToken.Case
        Hashtable("ccase") = AdwinParser.ADLexerToken.CCase
        Hashtable("caseelse") = AdwinParser.ADLexerToken.CaseElse
        Hashtable("endselect") = AdwinParser.ADLexerToken.Endselect

        'for next do until
        Hashtable("for") = AdwinParser.ADLexerToken.For
        Hashtable("next") = AdwinParser.ADLexerToken.Next
        Hashtable("do") = AdwinParser.ADLexerToken.Do
        Hashtable("until") = AdwinParser.ADLexerToken.Until

        'asm
        Hashtable("import") = AdwinParser.ADLexerToken.import
        Hashtable("asm") = AdwinParser.ADLexerToken.asm
        Hashtable("end_asm") = AdwinParser.ADLexerToken.endasm
        Hashtable("then") = AdwinParser.ADLexerToken.then

        ' These are the same par_1 to par_80 spellings as the global variable table, but here
        ' every one gets 18 instead of its own index.
        For i = 1 To 80
            Eintragen("par_" & i.ToString, 18)
        Next i

        ' data_1 to data_16 likewise all get 18 here, not the 1001 to 1016 used in the global
        ' variable table.
        For i = 1 To 16
            Eintragen("data_" & i.ToString, 18)
        Next

        ' The trailing colon is part of each key, so "_Init:" and "_Init" are different strings.
        Eintragen("_Init:", 17)
        Eintragen("_Event:", 17)
        Eintragen("_Finish:", 17)

        'PRE PROCESSER

        Eintragen("%#Define", 0)
        ' The preprocessor directives, starting with %#Define just above, are stored with their %#
        ' prefix and all mapped to 0.
        Eintragen("%#If", 0)
        Eintragen("%#Else", 0)
        Eintragen("%#Endif", 0)
        Eintragen("%#Include", 0)
        Eintragen("%#C_Define", 0)
        Eintragen("%#Begin_Debug_Mode_Disable", 0)
        Eintragen("%#End_Debug_Mode_Disable", 0)

    End Sub

End Class

End Namespace
