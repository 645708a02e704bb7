' Builds a lookup table of language keywords for one chosen target processor type; everything
' happens when the object is constructed. A fixed list of entries is built first. Each entry pairs
' a spelling with a lexer token kind and a processor column. The whole list goes, together with
' the processor, to an inherited registration routine. After that, numbered par_, fpar_ and data_
' names are registered one at a time as variable entries. The processor value decides two things:
' what that routine receives alongside the list, and how many generated names are added and which
' families they come from.
Imports ADbasic5.AlreviaParser


Namespace ADbasic5.AlreVia

    ''' <summary>
    ''' Derives from classHT, which supplies both Eintragen and ResWorte_Eintragen as used by the
    ''' constructor. Beyond the constructor, this class adds only the entry array, so all lookup
    ''' behaviour lives in the base class.
    ''' </summary>
    Public Class classHTReservierteWorte
        Inherits classHT

        ''' <summary>
        ''' Holds the full entry table, with rows for every processor type and not just the one
        ''' passed in. The constructor assigns it once and does not replace it. It is not narrowed
        ''' here to the chosen processor; that value travels separately to ResWorte_Eintragen.
        ''' </summary>
        Private ResworteEintraege() As cEintrag

        ''' <summary>
        ''' Prozessor is compared as a single eProzessorTyp value with = and &lt;&gt; further down,
        ''' while the table's third column holds values that are sometimes Or-combined. The same
        ''' argument is both passed on to the base registration and used directly to size the par_,
        ''' fpar_ and data_ ranges.
        ''' </summary>
        Public Sub New(ByVal Prozessor As eProzessorTyp)

            ' Each row gives a spelling, an ADLexerToken kind and a processor column. Section
            ' headers such as _Init: keep their trailing colon in the spelling. Every %# directive
            ' maps to ADLexerToken.Sub, and the numbered prozess/process names map to
            ' alteReserviertesWort. asm/end_asm and begin_c/end_c share the inline and inline_end
            ' kinds, differing only in spelling and column. Pairs such as _DM_Local and DM_Local
            ' carry different columns (AlleOhneT12() versus eProzessorTyp.T12). A column like
            ' abT9() Or eProzessorTyp.TiCo is a bitwise union of both values.
            ResworteEintraege = New cEintrag() { _
                 New cEintrag("_If", ADLexerToken.If, eProzessorTyp.Alle), _
                 New cEintrag("_Then", ADLexerToken.then, eProzessorTyp.Alle), _
                 New cEintrag("_Else", ADLexerToken.Else, eProzessorTyp.Alle), _
                 New cEintrag("_EndIf", ADLexerToken.Endif, eProzessorTyp.Alle), _
                 New cEintrag("_Rem", ADLexerToken.[Rem], eProzessorTyp.Alle), _
                 New cEintrag("_Import", ADLexerToken.import, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("precalc", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("opt_calc_off", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("opt_calc_on", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_And", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Or", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_XOr", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("reset_link", ADLexerToken.ReserviertesWort, alleTransputer()), _
                 New cEintrag("ReadTimer", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("timer_low", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("asm", ADLexerToken.inline, eProzessorTyp.Alle), _
                 New cEintrag("end_asm", ADLexerToken.inline_end, eProzessorTyp.Alle), _
                 New cEintrag("begin_c", ADLexerToken.inline, eProzessorTyp.T12), _
                 New cEintrag("end_c", ADLexerToken.inline_end, eProzessorTyp.T12), _
                 New cEintrag("jump_if_false", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("peek_offset_float", ADLexerToken.ReserviertesWort, abT9()), _
                 New cEintrag("peek_offset_int", ADLexerToken.ReserviertesWort, abT9()), _
                 New cEintrag("poke_offset_float", ADLexerToken.ReserviertesWort, abT9()), _
                 New cEintrag("poke_offset_int", ADLexerToken.ReserviertesWort, abT9()), _
                 New cEintrag("begin_critical_section", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("begin_critical_section_low", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("end_critical_section", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("end_critical_section_low", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("free_register", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("map_register", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("markregister", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("global_adr_pointer", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Dim", ADLexerToken.Dim, eProzessorTyp.Alle), _
                 New cEintrag("_As", ADLexerToken.as, eProzessorTyp.Alle), _
                 New cEintrag("_At", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_DRAM_Extern", ADLexerToken.ReserviertesWort, AlleOhneT12()), _
                 New cEintrag("DRAM_Extern", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_DM_Local", ADLexerToken.ReserviertesWort, AlleOhneT12()), _
                 New cEintrag("DM_Local", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_EM_Local", ADLexerToken.ReserviertesWort, eProzessorTyp.T11), _
                 New cEintrag("EM_Local", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_SRAM_Extern", ADLexerToken.ReserviertesWort, eProzessorTyp.TiCo), _
                 New cEintrag("_PM_Local", ADLexerToken.ReserviertesWort, AlleOhneT12undTiCo()), _
                 New cEintrag("PM_Local", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("register", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_Float", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_Float32", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_Float64", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_Long", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("integer", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Int64", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_Short", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_Char", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("_String", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_FIFO", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_Do", ADLexerToken.Do, eProzessorTyp.Alle), _
                 New cEintrag("_Until", ADLexerToken.Until, eProzessorTyp.Alle), _
                 New cEintrag("_End", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_For", ADLexerToken.For, eProzessorTyp.Alle), _
                 New cEintrag("_To", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Step", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Next", ADLexerToken.Next, eProzessorTyp.Alle), _
                 New cEintrag("_SelectCase", ADLexerToken.Selectcase, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_Case", ADLexerToken.Case, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_CCase", ADLexerToken.CCase, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_CaseElse", ADLexerToken.CaseElse, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_EndSelect", ADLexerToken.Endselect, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_Goto", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Label", ADLexerToken.Label, eProzessorTyp.Alle), _
                 New cEintrag("_Exit", ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("nop", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Function", ADLexerToken.Function, eProzessorTyp.Alle), _
                 New cEintrag("_EndFunction", ADLexerToken.Endfunction, eProzessorTyp.Alle), _
                 New cEintrag("_Sub", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("_EndSub", ADLexerToken.Endsub, eProzessorTyp.Alle), _
                 New cEintrag("_Lib_Function", ADLexerToken.Lib_Function, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_Lib_EndFunction", ADLexerToken.Lib_Endfunction, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_Lib_Sub", ADLexerToken.Lib_Sub, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_Lib_EndSub", ADLexerToken.Lib_Endsub, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_ByRef", ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("_ByVal", ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo), _
                 New cEintrag("linkin", ADLexerToken.ReserviertesWort, alleTransputer()), _
                 New cEintrag("linkout", ADLexerToken.ReserviertesWort, alleTransputer()), _
                 New cEintrag("_AlreVia_System", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_AlreVia_Card", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_AlreVia_Gold", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_AlreVia_L16", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_AlreVia_Pro", ADLexerToken.ReserviertesWort, ohneTiCo()), _
                 New cEintrag("_AlreVia_GoldII", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_AlreVia_ProII", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_Processor", ADLexerToken.ReserviertesWort, eProzessorTyp.Alle), _
                 New cEintrag("_uncacheable", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("cacheable", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("T2", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("T4", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("T5", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("T8", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("Tr", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("T9", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("T10", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("adsp", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("t11", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("t12", ADLexerToken.Processor, ohneTiCo()), _
                 New cEintrag("_TiCo1", ADLexerToken.Processor, eProzessorTyp.TiCo), _
                 New cEintrag("_TiCo2", ADLexerToken.Processor, eProzessorTyp.TiCo), _
                 New cEintrag("alrevia_cpu_value", ADLexerToken.Processor, eProzessorTyp.TiCo), _
                 New cEintrag("_RingBuffer_For_Read", ADLexerToken.Processor, eProzessorTyp.TiCo), _
                 New cEintrag("_RingBuffer_For_Write", ADLexerToken.Processor, eProzessorTyp.TiCo), _
                 New cEintrag("_LowInit:", ADLexerToken.ADbasicAbschnitt, ohneTiCo()), _
                 New cEintrag("_Init:", ADLexerToken.ADbasicAbschnitt, eProzessorTyp.Alle), _
                 New cEintrag("_Event:", ADLexerToken.ADbasicAbschnitt, eProzessorTyp.Alle), _
                 New cEintrag("_Finish:", ADLexerToken.ADbasicAbschnitt, eProzessorTyp.Alle), _
                 New cEintrag("Poke_s", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("Peek_P2", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("Peek_s", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("if_type_short", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("if_type_long", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("CHECK_TYPE_LONG_OR_SHORT", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("CHECK_TYPE_LONG", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("CHECK_TYPE_SHORT", ADLexerToken.ReserviertesWort, eProzessorTyp.T12), _
                 New cEintrag("%#Define", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("%#If", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("%#Else", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("%#Endif", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("%#Include", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("%#C_Define", ADLexerToken.Sub, eProzessorTyp.Alle), _
                 New cEintrag("%#Begin_Debug_Mode_Disable", ADLexerToken.Sub, ohneTiCo()), _
                 New cEintrag("%#End_Debug_Mode_Disable", ADLexerToken.Sub, ohneTiCo()), _
                 New cEintrag("%#Const", ADLexerToken.Sub, eProzessorTyp.T12), _
                New cEintrag("globaldelay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("anzahlschleife", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("globalschleife", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("systemtyp", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("nwtime", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess1_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess2_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess3_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess4_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess5_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess6_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess7_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess8_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess9_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess10_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess11_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess12_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess13_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess14_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess15_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process1_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process2_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process3_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process4_delay", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process5_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process6_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process7_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process8_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process9_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process10_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process11_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process12_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process13_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process14_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process15_delay", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess1_fehler", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess2_fehler", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess3_fehler", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess4_fehler", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess5_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess6_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess7_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess8_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess9_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess10_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess11_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess12_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess13_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess14_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess15_fehler", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process1_error", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process2_error", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process3_error", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process4_error", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process5_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process6_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process7_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process8_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process9_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process10_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process11_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process12_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process13_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process14_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process15_error", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess1_running", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess2_running", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess3_running", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess4_running", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("prozess5_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess6_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess7_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess8_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess9_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess10_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess11_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess12_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess13_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess14_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozess15_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("prozessor", ADLexerToken.alteReserviertesWort, eProzessorTyp.Alle), _
                New cEintrag("process11_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process12_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process13_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process14_running", ADLexerToken.alteReserviertesWort, ohneTiCo()), _
                New cEintrag("process15_running", ADLexerToken.alteReserviertesWort, ohneTiCo())}


            ' The whole array is handed over together with Prozessor, so any selection by the
            ' third column is left to this inherited call rather than done in this class. It runs
            ' before the loops below, so the generated names are registered only after the listed
            ' words.
            ResWorte_Eintragen(ResworteEintraege, Prozessor)

            'DATA und PAR-Einträge hinzufügen, da nicht ins HTReservierteWorte passend

            For i As Integer = 1 To 80
                ' par_1 through par_80 are added for every processor value, with no zero padding;
                ' for example, i = 7 gives par_7. They use eHTElemente.Variable_Par_Float, the
                ' same kind given to fpar_ and data_ below, so only the spelling tells the three
                ' families apart.
                Me.Eintragen("par_" & i.ToString, eHTElemente.Variable_Par_Float)
                ' fpar_ names are skipped for exactly two processor values, Transputer_ohne_Float
                ' and TiCo, and any other value gets them. For TiCo this loop therefore registers
                ' 80 names; for a value such as T12 it registers 160.
                If Prozessor <> eProzessorTyp.Transputer_ohne_Float AndAlso _
                    Prozessor <> eProzessorTyp.TiCo Then
                    ' This runs inside the same loop as par_, so fpar_i is registered right after
                    ' par_i. For a processor that gets both families, the calls interleave as
                    ' par_1, fpar_1, par_2, fpar_2 and so on up to fpar_80.
                    Me.Eintragen("fpar_" & i.ToString, eHTElemente.Variable_Par_Float)
                End If
            Next

            ' The data_ range depends only on whether Prozessor equals TiCo. Totals of generated
            ' names: TiCo gets 80 par plus 16 data for 96. Transputer_ohne_Float gets 80 par plus
            ' 200 data for 280. Any other value gets 80 par, 80 fpar and 200 data for 360.
            If Prozessor = eProzessorTyp.TiCo Then
                ' The For bound is inclusive in Visual Basic, so data_16 is the last name
                ' registered for TiCo, and data_17 and above are not added by this class.
                For i As Integer = 1 To 16
                    ' Same element kind as the par_ names. For TiCo the only difference from other
                    ' processors in this family is the shorter range.
                    Me.Eintragen("data_" & i.ToString, eHTElemente.Variable_Par_Float)
                Next
            Else
                ' Covers every value other than TiCo. This includes Transputer_ohne_Float, which
                ' receives the full 200 data_ names even though it received no fpar_ names above.
                For i As Integer = 1 To 200
                    ' i.ToString of a positive Integer gives plain digits, so the names run data_1
                    ' through data_200 with no gaps or padding; for example, i = 100 gives
                    ' data_100.
                    Me.Eintragen("data_" & i.ToString, eHTElemente.Variable_Par_Float)
                Next
            End If
        End Sub

    End Class

End Namespace
