Namespace ADbasic6
''' <summary>
''' Keyword table for one target processor. Everything in it is fixed at construction. The entries
''' from ResworteEintraege go to the base table together with the processor passed in, followed by
''' the numbered par_, fpar_ and data_ names. Nothing in this class removes or changes an entry
''' afterwards, so a different target needs a new instance.
''' </summary>
Public Class classHTReservierteWorte
    Inherits classHT
    ''' <summary>
    ''' Each element pairs a spelling with an AdwinParser.ADLexerToken value and an eProzessorTyp
    ''' mask. The mask is either the named flags joined with Or or the result of a helper such as
    ''' ohneTiCo or abT9, and a helper result can itself be joined with Or, as in abT9() Or
    ''' eProzessorTyp.TiCo. Token kinds separate the entries: control words like _If or _For carry
    ''' their own token, plain keywords use ReserviertesWort, the numbered process names use
    ''' AlteReserviertesWort, processor names use Processor, the colon-ended section names use
    ''' ADbasicAbschnitt, and every %# directive uses Sub. Some spellings come in pairs with and
    ''' without a leading underscore under different masks, e.g. _DM_Local under AlleOhneT12() and
    ''' DM_Local under T12 alone. To add a keyword, append another New cEintrag with its three
    ''' arguments. Its spelling, token and mask reach the table only through ResWorte_Eintragen in
    ''' the constructor.
    ''' </summary>
    Private ResworteEintraege() As cEintrag = New cEintrag() _
    {New cEintrag("_If", AdwinParser.ADLexerToken.If, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Then", AdwinParser.ADLexerToken.Then, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Else", AdwinParser.ADLexerToken.Else, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_EndIf", AdwinParser.ADLexerToken.EndIf, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Rem", AdwinParser.ADLexerToken.[Rem], _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Import", AdwinParser.ADLexerToken.Import, _
    abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("precalc", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("opt_calc_off", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("opt_calc_on", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("_And", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Or", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_XOr", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("reset_link", AdwinParser.ADLexerToken.ReserviertesWort, _
    alleTransputer()), _
    New cEintrag("ReadTimer", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("timer_low", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("asm", AdwinParser.ADLexerToken.Inline, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("end_asm", AdwinParser.ADLexerToken.Inline_end, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("begin_c", AdwinParser.ADLexerToken.Inline, _
    eProzessorTyp.T12), _
    New cEintrag("end_c", AdwinParser.ADLexerToken.Inline_end, _
    eProzessorTyp.T12), _
    New cEintrag("jump_if_false", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("peek_offset_float", AdwinParser.ADLexerToken.ReserviertesWort, abT9()), _
    New cEintrag("peek_offset_int", AdwinParser.ADLexerToken.ReserviertesWort, abT9()), _
    New cEintrag("poke_offset_float", AdwinParser.ADLexerToken.ReserviertesWort, abT9()), _
    New cEintrag("poke_offset_int", AdwinParser.ADLexerToken.ReserviertesWort, abT9()), _
    New cEintrag("begin_critical_section", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("begin_critical_section_low", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("end_critical_section", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("end_critical_section_low", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("free_register", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("map_register", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("markregister", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("global_adr_pointer", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Dim", AdwinParser.ADLexerToken.Dim, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_As", AdwinParser.ADLexerToken.As, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_At", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_DRAM_Extern", AdwinParser.ADLexerToken.ReserviertesWort, AlleOhneT12()), _
    New cEintrag("DRAM_Extern", AdwinParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
    New cEintrag("_DM_Local", AdwinParser.ADLexerToken.ReserviertesWort, AlleOhneT12()), _
    New cEintrag("DM_Local", AdwinParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
    New cEintrag("_EM_Local", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T11), _
    New cEintrag("EM_Local", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("_SRAM_Extern", AdwinParser.ADLexerToken.ReserviertesWort, eProzessorTyp.TiCo), _
    New cEintrag("_PM_Local", AdwinParser.ADLexerToken.ReserviertesWort, AlleOhneT12undTiCo()), _
    New cEintrag("PM_Local", AdwinParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
    New cEintrag("register", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("_Float", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("_Float32", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("_Float64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("_Long", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("integer", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Int64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("_Short", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("_Byte", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("_String", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("_FIFO", AdwinParser.ADLexerToken.ReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("_Do", AdwinParser.ADLexerToken.Do, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Until", AdwinParser.ADLexerToken.Until, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_End", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_For", AdwinParser.ADLexerToken.For, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_To", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Step", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Next", AdwinParser.ADLexerToken.Next, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_SelectCase", AdwinParser.ADLexerToken.SelectCase, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_Case", AdwinParser.ADLexerToken.Case, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_CCase", AdwinParser.ADLexerToken.CCase, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_CaseElse", AdwinParser.ADLexerToken.CaseElse, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_EndSelect", AdwinParser.ADLexerToken.EndSelect, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_Goto", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Label", AdwinParser.ADLexerToken.Label, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Exit", AdwinParser.ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("nop", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Function", AdwinParser.ADLexerToken.Function, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_EndFunction", AdwinParser.ADLexerToken.EndFunction, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Sub", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_EndSub", AdwinParser.ADLexerToken.EndSub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Lib_Function", AdwinParser.ADLexerToken.Lib_Function, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_Lib_EndFunction", AdwinParser.ADLexerToken.Lib_EndFunction, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_Lib_Sub", AdwinParser.ADLexerToken.Lib_Sub, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_Lib_EndSub", AdwinParser.ADLexerToken.Lib_EndSub, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_ByRef", AdwinParser.ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("_ByVal", AdwinParser.ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo), _
    New cEintrag("linkin", AdwinParser.ADLexerToken.ReserviertesWort, _
    alleTransputer()), _
    New cEintrag("linkout", AdwinParser.ADLexerToken.ReserviertesWort, _
    alleTransputer()), _
    New cEintrag("_ADwin_System", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_ADwin_Card", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("_ADwin_Gold", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("_ADwin_L16", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("_ADwin_Pro", AdwinParser.ADLexerToken.ReserviertesWort, ohneTiCo()), _
    New cEintrag("_ADwin_GoldII", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_ADwin_GoldIII", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_ADwin_ProII", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_ADwin_X", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Processor", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_uncacheable", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("cacheable", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("T2", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("T4", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("T5", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("T8", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("Tr", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("T9", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("T10", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("adsp", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("t11", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("t12", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("t121", AdwinParser.ADLexerToken.Processor, ohneTiCo()), _
    New cEintrag("_TiCo1", AdwinParser.ADLexerToken.Processor, eProzessorTyp.TiCo), _
    New cEintrag("_TiCo2", AdwinParser.ADLexerToken.Processor, eProzessorTyp.TiCo), _
    New cEintrag("adwin_cpu_value", AdwinParser.ADLexerToken.Processor, eProzessorTyp.TiCo), _
    New cEintrag("_RingBuffer_For_Read", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo), _
    New cEintrag("_RingBuffer_For_Write", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.TiCo), _
    New cEintrag("_LowInit:", AdwinParser.ADLexerToken.ADbasicAbschnitt, ohneTiCo()), _
    New cEintrag("_Init:", AdwinParser.ADLexerToken.ADbasicAbschnitt, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Event:", AdwinParser.ADLexerToken.ADbasicAbschnitt, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("_Finish:", AdwinParser.ADLexerToken.ADbasicAbschnitt, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("Poke_s", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Peek_P2", AdwinParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
    New cEintrag("Peek_s", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Poke_f32", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Poke_f64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Poke_i64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Peek_f32", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Peek_f64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("Peek_i64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("if_type_byte", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("if_type_short", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("if_type_long", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("if_type_float", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("if_type_float32", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("if_type_int64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("CHECK_TYPE_LONG_OR_SHORT", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("CHECK_TYPE_LONG", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("CHECK_TYPE_SHORT", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("CHECK_TYPE_FLOAT", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("CHECK_TYPE_FLOAT32", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("CHECK_TYPE_INT64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("IF_TYPE_FIFO", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("READ_TIMER64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("SHIFT_RIGHT64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("SHIFT_LEFT64", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("SYSTEM_OCM_L", AdwinParser.ADLexerToken.ReserviertesWort, _
    eProzessorTyp.T12), _
    New cEintrag("GET_ARRAY_NO", AdwinParser.ADLexerToken.ReserviertesWort, abT11()), _
    New cEintrag("%#Define", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#If", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#Else", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#Endif", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#Include", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#C_Define", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#Begin_Debug_Mode_Disable", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#End_Debug_Mode_Disable", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("%#Const", AdwinParser.ADLexerToken.Sub, _
    eProzessorTyp.T12), _
    New cEintrag("globaldelay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("anzahlschleife", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("globalschleife", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    ohneTiCo()), _
    New cEintrag("systemtyp", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("nwtime", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess1_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess2_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess3_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess4_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess5_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess6_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess7_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess8_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess9_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess10_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess11_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess12_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess13_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess14_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess15_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process1_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("process2_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("process3_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("process4_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("process5_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process6_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process7_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process8_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process9_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process10_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process11_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process12_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process13_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process14_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process15_delay", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess1_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess2_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess3_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess4_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess5_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess6_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess7_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess8_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess9_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess10_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess11_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess12_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess13_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess14_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess15_fehler", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process1_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process2_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process3_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process4_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process5_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process6_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process7_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process8_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process9_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process10_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process11_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process12_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process13_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process14_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process15_error", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess1_running", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess2_running", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess3_running", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess4_running", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("prozess5_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess6_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess7_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess8_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess9_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess10_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess11_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess12_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess13_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess14_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozess15_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("prozessor", AdwinParser.ADLexerToken.AlteReserviertesWort, _
    eProzessorTyp.TiCo Or _
    eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or _
    eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12 Or eProzessorTyp.T121), _
    New cEintrag("process11_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process12_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process13_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process14_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo()), _
    New cEintrag("process15_running", AdwinParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())}

    ''' <summary>
    ''' Prozessor decides which numbered names are added here and is passed on with the entry array.
    ''' The checks below compare it with =, not with a flag test. A value made of several flags
    ''' therefore matches neither TiCo nor Transputer_ohne_Float and takes the fuller branches.
    ''' </summary>
    Public Sub New(ByVal Prozessor As eProzessorTyp)
        ' VB requires the base constructor call as the first statement. Field initialisers,
        ' including ResworteEintraege, run right after it returns, so the array is complete when
        ' the next statement hands it on. Code running inside the base constructor would still see
        ' the array as Nothing.
        MyBase.New()
        ' The whole array goes to ResWorte_Eintragen together with Prozessor. This class does no
        ' selection by mask itself, so any choice of entries by processor is left to that call.
        ResWorte_Eintragen(ResworteEintraege, Prozessor)

        ' The numbered names are added without a processor mask, so every name this loop reaches
        ' ends up in the table. i.ToString gives no leading zeros: i = 7 yields "par_7", never
        ' "par_07", and the range stops at par_80.
        For i = 1 To 80
            ' The par_ names are added for every processor value, 80 in all, before the type
            ' check.
            Eintragen("par_" & i.ToString, AdwinParser.ADLexerToken.ReserviertesWort)
            ' The Select is evaluated again on every pass, though Prozessor does not change inside
            ' the loop. Because fpar_ is added in the same pass as par_, the calls alternate for
            ' the fuller branch: par_1, fpar_1, par_2, fpar_2, and so on up to par_80, fpar_80.
            ' For the two listed types the sequence is just par_1 to par_80. The first Case line
            ' lists two values, and it matches when Prozessor equals either one.
            Select Case Prozessor
                ' The empty Case is what keeps fpar_ out. For Transputer_ohne_Float and TiCo only
                ' par_ is added on each pass, so fpar_1 to fpar_80 are not in the table for those
                ' two types.
                Case eProzessorTyp.Transputer_ohne_Float, eProzessorTyp.TiCo
                ' Every other value, including one that combines several flags, lands here.
                Case Else
                    ' Each pass adds fpar_ beside par_ of the same number, e.g. par_12 and
                    ' fpar_12, giving 160 numbered parameter names in total.
                    Eintragen("fpar_" & i.ToString, AdwinParser.ADLexerToken.ReserviertesWort)
            End Select
        Next
        ' The data_ count depends on an exact match with TiCo: 16 names for TiCo, 200 for any
        ' other value. Totals of numbered names are 80 + 16 = 96 for TiCo, 80 + 200 = 280 for
        ' Transputer_ohne_Float, and 80 + 80 + 200 = 360 for the rest.
        If Prozessor = eProzessorTyp.TiCo Then
            ' This adds data_1 to data_16 only, so for TiCo data_17 and above are not in the
            ' table.
            For i = 1 To 16
                ' This branch runs only after the whole par_/fpar_ loop has finished, so the data_
                ' names are always added last. For TiCo the final call of the constructor
                ' therefore adds data_16.
                Eintragen("data_" & i.ToString, AdwinParser.ADLexerToken.ReserviertesWort)
            Next
        Else
            ' Any processor other than exactly TiCo, including combined flag values, takes this
            ' branch.
            For i = 1 To 200
                ' This adds data_1 to data_200, again without leading zeros, e.g. "data_9".
                Eintragen("data_" & i.ToString, AdwinParser.ADLexerToken.ReserviertesWort)
            Next
        End If


    End Sub
End Class
End Namespace
