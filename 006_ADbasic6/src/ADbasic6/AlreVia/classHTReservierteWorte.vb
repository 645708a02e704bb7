' Builds the reserved-word table for one target processor. The constructor fills a fixed array of
' cEintrag records, each pairing a source spelling with the lexer token the parser should get and,
' for most entries, a processor mask. It then hands the whole array and the chosen processor to
' ResWorte_Eintragen. After that it registers numbered names (par_, fpar_ and data_) one at a time
' through Eintragen, with families and counts that depend on the processor. Both registration
' steps run inside the constructor, in that order.
Namespace ADbasic6.AlreVia

''' <summary>
''' Reserved-word table specialised by target processor; everything it adds is decided once, in the
''' constructor, from the eProzessorTyp passed in.
''' </summary>
Public Class classHTReservierteWorte
    Inherits classHT
    ''' <summary>
    ''' Holds the 230 records built in New. Slots 0 to 229 are each assigned exactly once before the
    ''' array is passed on, so a new word needs a new slot and a larger array bound.
    ''' </summary>
    Private ResworteEintraege() As cEintrag

    ''' <summary>
    ''' Prozessor goes to ResWorte_Eintragen together with the per-entry masks, and it also decides
    ''' directly which generated names are added. For example, TiCo gets par_1 to par_80 and data_1
    ''' to data_16 (96 names) and no fpar_ names.
    ''' </summary>
    Public Sub New(ByVal Prozessor As eProzessorTyp)
        ' VB requires the base constructor call to be the first statement, so base initialisation
        ' finishes before any entry is registered.
        MyBase.New()

        ' New cEintrag(229) {} gives upper bound 229, that is 230 slots, matching the highest
        ' index assigned below. Assigning index 230 would throw IndexOutOfRangeException. A slot
        ' skipped by mistake would stay Nothing inside the array that is handed on.
        ResworteEintraege = New cEintrag(229) {}
        ' Entries given no third argument use cEintrag's two-argument constructor, so they carry
        ' no explicit mask. Words with their own token, such as If, can be told apart directly by
        ' the parser, while the many ReserviertesWort entries all share one token kind.
        ResworteEintraege(0) = New cEintrag("_If", AlreviaParser.ADLexerToken.If)
        ResworteEintraege(1) = New cEintrag("_Then", AlreviaParser.ADLexerToken.Then)
        ResworteEintraege(2) = New cEintrag("_Else", AlreviaParser.ADLexerToken.Else)
        ResworteEintraege(3) = New cEintrag("_EndIf", AlreviaParser.ADLexerToken.EndIf)
        ResworteEintraege(4) = New cEintrag("_Rem", AlreviaParser.ADLexerToken.[Rem])
        ' Masks are combined with Or, so a mask is a set of eProzessorTyp flags: here whatever
        ' abT9() returns plus TiCo. The same combination recurs for the Select Case family, _Exit,
        ' _ByRef, _ByVal and the Lib_ blocks.
        ResworteEintraege(5) = New cEintrag("_Import", AlreviaParser.ADLexerToken.Import, abT9() Or eProzessorTyp.TiCo)

        ' ohneTiCo() masks this word and many later ones. Together with the entries masked to TiCo
        ' alone further down, this lets TiCo and the other processors see different vocabularies
        ' from one list.
        ResworteEintraege(6) = New cEintrag("precalc", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(7) = New cEintrag("opt_calc_off", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(8) = New cEintrag("opt_calc_on", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())

        ' Logik-Funktionen
        ResworteEintraege(9) = New cEintrag("_And", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(10) = New cEintrag("_Or", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(11) = New cEintrag("_XOr", AlreviaParser.ADLexerToken.ReserviertesWort)

        ' Link-Funktionen
        ResworteEintraege(12) = New cEintrag("reset_link", AlreviaParser.ADLexerToken.ReserviertesWort, alleTransputer())
        ' ReadTimer and timer_low sit under the link heading but carry ohneTiCo() rather than the
        ' alleTransputer() mask used by reset_link.
        ResworteEintraege(13) = New cEintrag("ReadTimer", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(14) = New cEintrag("timer_low", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())

        ' ASM - Funktionen
        ResworteEintraege(15) = New cEintrag("asm", AlreviaParser.ADLexerToken.inline)
        ' end_asm and asm use the token kinds inline and inline_end, the same ones begin_c and
        ' end_c use below. The parser therefore sees both block forms as the same opening and
        ' closing pair; only the C pair is limited, to T12.
        ResworteEintraege(16) = New cEintrag("end_asm", AlreviaParser.ADLexerToken.inline_end)

        ' C - Funktionen
        ResworteEintraege(17) = New cEintrag("begin_c", AlreviaParser.ADLexerToken.inline, eProzessorTyp.T12)
        ResworteEintraege(18) = New cEintrag("end_c", AlreviaParser.ADLexerToken.inline_end, eProzessorTyp.T12)

        ResworteEintraege(19) = New cEintrag("jump_if_false", AlreviaParser.ADLexerToken.ReserviertesWort)

        ' Speicher-Operationen
        ResworteEintraege(20) = New cEintrag("peek_offset_float", AlreviaParser.ADLexerToken.ReserviertesWort, abT9())
        ' The four offset peek and poke words share the abT9() mask, so widening or narrowing
        ' their availability means changing all four lines together.
        ResworteEintraege(21) = New cEintrag("peek_offset_int", AlreviaParser.ADLexerToken.ReserviertesWort, abT9())
        ResworteEintraege(22) = New cEintrag("poke_offset_float", AlreviaParser.ADLexerToken.ReserviertesWort, abT9())
        ResworteEintraege(23) = New cEintrag("poke_offset_int", AlreviaParser.ADLexerToken.ReserviertesWort, abT9())

        ' Interrupts
        ResworteEintraege(24) = New cEintrag("begin_critical_section", AlreviaParser.ADLexerToken.ReserviertesWort)
        ' The _low variants of the critical-section words carry ohneTiCo(), while the plain begin
        ' and end pair is given no mask at all.
        ResworteEintraege(25) = New cEintrag("begin_critical_section_low", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(26) = New cEintrag("end_critical_section", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(27) = New cEintrag("end_critical_section_low", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())

        ' _FIFO is masked ohneTiCo(), while the two _RingBuffer_ words further down are masked
        ' TiCo alone.
        ResworteEintraege(28) = New cEintrag("free_register", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(29) = New cEintrag("map_register", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(30) = New cEintrag("markregister", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(31) = New cEintrag("global_adr_pointer", AlreviaParser.ADLexerToken.ReserviertesWort)

        ResworteEintraege(32) = New cEintrag("_Dim", AlreviaParser.ADLexerToken.Dim)
        ResworteEintraege(33) = New cEintrag("_As", AlreviaParser.ADLexerToken.As)
        ResworteEintraege(34) = New cEintrag("_At", AlreviaParser.ADLexerToken.ReserviertesWort) ' Absolute Adressierung

        ' DRAM: Extern
        ResworteEintraege(35) = New cEintrag("_DRAM_Extern", AlreviaParser.ADLexerToken.ReserviertesWort, AlleOhneT12())
        ' DRAM_Extern is the entry above without its leading underscore. It is masked T12 alone,
        ' while the underscored spelling uses AlleOhneT12(). The DM_Local, EM_Local and PM_Local
        ' pairs below follow the same underscore split, so a change to one spelling should be
        ' checked against its partner.
        ResworteEintraege(36) = New cEintrag("DRAM_Extern", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' DM: Local
        ResworteEintraege(37) = New cEintrag("_DM_Local", AlreviaParser.ADLexerToken.ReserviertesWort, AlleOhneT12())
        ResworteEintraege(38) = New cEintrag("DM_Local", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' EM: Local
        ResworteEintraege(39) = New cEintrag("_EM_Local", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T11)
        ' Here the split is T11 for the underscored spelling and T12 for the plain one, unlike the
        ' DRAM and DM pairs, which use AlleOhneT12().
        ResworteEintraege(40) = New cEintrag("EM_Local", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' SRAM: Extern
        ResworteEintraege(41) = New cEintrag("_SRAM_Extern", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.TiCo)

        ' PM: Local
        ResworteEintraege(42) = New cEintrag("_PM_Local", AlreviaParser.ADLexerToken.ReserviertesWort, AlleOhneT12undTiCo())
        ' Its underscored partner above uses AlleOhneT12undTiCo() rather than AlleOhneT12(), and
        ' _SRAM_Extern before it is masked TiCo alone.
        ResworteEintraege(43) = New cEintrag("PM_Local", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ResworteEintraege(44) = New cEintrag("register", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())

        ' Datentypen
        ResworteEintraege(45) = New cEintrag("_Float", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ' _Float32 and _Float64 exist only for T12, alongside the general _Float, which is masked
        ' ohneTiCo().
        ResworteEintraege(46) = New cEintrag("_Float32", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(47) = New cEintrag("_Float64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' _Long and integer carry no mask. The other width-specific types are restricted, _Int64,
        ' _Byte and _Char to T12 and _Short to ohneTiCo().
        ResworteEintraege(48) = New cEintrag("_Long", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(49) = New cEintrag("integer", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(50) = New cEintrag("_Int64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(51) = New cEintrag("_Short", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(52) = New cEintrag("_Byte", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(53) = New cEintrag("_Char", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(54) = New cEintrag("_String", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())

        ' FIFO
        ResworteEintraege(55) = New cEintrag("_FIFO", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())

        ' _Do and _Until have their own tokens while _End is a plain ReserviertesWort. The For
        ' group splits the same way: _For and _Next are specific, _To and _Step are generic.
        ResworteEintraege(56) = New cEintrag("_Do", AlreviaParser.ADLexerToken.Do)
        ResworteEintraege(57) = New cEintrag("_Until", AlreviaParser.ADLexerToken.Until)
        ResworteEintraege(58) = New cEintrag("_End", AlreviaParser.ADLexerToken.ReserviertesWort)

        ResworteEintraege(59) = New cEintrag("_For", AlreviaParser.ADLexerToken.For)
        ResworteEintraege(60) = New cEintrag("_To", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(61) = New cEintrag("_Step", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(62) = New cEintrag("_Next", AlreviaParser.ADLexerToken.Next)

        ' All five Select Case words share one mask, so a processor the mask lets in gets the
        ' whole family and one it leaves out gets none of it.
        ResworteEintraege(63) = New cEintrag("_SelectCase", AlreviaParser.ADLexerToken.Selectcase, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(64) = New cEintrag("_Case", AlreviaParser.ADLexerToken.Case, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(65) = New cEintrag("_CCase", AlreviaParser.ADLexerToken.CCase, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(66) = New cEintrag("_CaseElse", AlreviaParser.ADLexerToken.CaseElse, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(67) = New cEintrag("_EndSelect", AlreviaParser.ADLexerToken.Endselect, abT9() Or eProzessorTyp.TiCo)

        ResworteEintraege(68) = New cEintrag("_Goto", AlreviaParser.ADLexerToken.ReserviertesWort)
        ' _Label has its own token, while _Goto above is registered only as a generic
        ' ReserviertesWort.
        ResworteEintraege(69) = New cEintrag("_Label", AlreviaParser.ADLexerToken.Label)

        ResworteEintraege(70) = New cEintrag("_Exit", AlreviaParser.ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo)

        ' Dummy
        ResworteEintraege(71) = New cEintrag("nop", AlreviaParser.ADLexerToken.ReserviertesWort)

        ' The Function and Sub open and close words carry no mask, unlike their Lib_ counterparts
        ' below, which share the abT9() Or TiCo mask.
        ResworteEintraege(72) = New cEintrag("_Function", AlreviaParser.ADLexerToken.Function)
        ResworteEintraege(73) = New cEintrag("_EndFunction", AlreviaParser.ADLexerToken.Endfunction)
        ResworteEintraege(74) = New cEintrag("_Sub", AlreviaParser.ADLexerToken.Sub)
        ResworteEintraege(75) = New cEintrag("_EndSub", AlreviaParser.ADLexerToken.Endsub)

        'LibFunktionen
        ResworteEintraege(76) = New cEintrag("_Lib_Function", AlreviaParser.ADLexerToken.Lib_Function, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(77) = New cEintrag("_Lib_EndFunction", AlreviaParser.ADLexerToken.Lib_Endfunction, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(78) = New cEintrag("_Lib_Sub", AlreviaParser.ADLexerToken.Lib_Sub, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(79) = New cEintrag("_Lib_EndSub", AlreviaParser.ADLexerToken.Lib_Endsub, abT9() Or eProzessorTyp.TiCo)

        ResworteEintraege(80) = New cEintrag("_ByRef", AlreviaParser.ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo)
        ResworteEintraege(81) = New cEintrag("_ByVal", AlreviaParser.ADLexerToken.ReserviertesWort, abT9() Or eProzessorTyp.TiCo)


        ' Neue Linkfunktionen
        ResworteEintraege(82) = New cEintrag("linkin", AlreviaParser.ADLexerToken.ReserviertesWort, alleTransputer())
        ' linkin and linkout share the alleTransputer() mask with reset_link above.
        ResworteEintraege(83) = New cEintrag("linkout", AlreviaParser.ADLexerToken.ReserviertesWort, alleTransputer())


        ' Systemkonstanten
        ResworteEintraege(84) = New cEintrag("_AlreVia_System", AlreviaParser.ADLexerToken.ReserviertesWort)
        ' Of the system constants, _AlreVia_System, _AlreVia_GoldII, _AlreVia_ProII and _Processor
        ' carry no mask, and the other four are masked ohneTiCo().
        ResworteEintraege(85) = New cEintrag("_AlreVia_Card", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(86) = New cEintrag("_AlreVia_Gold", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(87) = New cEintrag("_AlreVia_L16", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(88) = New cEintrag("_AlreVia_Pro", AlreviaParser.ADLexerToken.ReserviertesWort, ohneTiCo())
        ResworteEintraege(89) = New cEintrag("_AlreVia_GoldII", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(90) = New cEintrag("_AlreVia_ProII", AlreviaParser.ADLexerToken.ReserviertesWort)
        ResworteEintraege(91) = New cEintrag("_Processor", AlreviaParser.ADLexerToken.ReserviertesWort)

        ' The underscore appears only on _uncacheable, not on cacheable; both are limited to T12.
        ResworteEintraege(92) = New cEintrag("_uncacheable", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(93) = New cEintrag("cacheable", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' Die Prozessornamen sind selber reservierte worte.
        'Standard Transputer
        ResworteEintraege(94) = New cEintrag("T2", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ' Processor names are registered with the Processor token instead of ReserviertesWort and,
        ' from T2 to t12, all use ohneTiCo().
        ResworteEintraege(95) = New cEintrag("T4", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ResworteEintraege(96) = New cEintrag("T5", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ResworteEintraege(97) = New cEintrag("T8", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ResworteEintraege(98) = New cEintrag("Tr", AlreviaParser.ADLexerToken.Processor, ohneTiCo())


        ' Spezielle AlreVia-Transputer
        ResworteEintraege(99) = New cEintrag("T9", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ResworteEintraege(100) = New cEintrag("T10", AlreviaParser.ADLexerToken.Processor, ohneTiCo())

        ' adsp, t11 and t12 are written in lower case, unlike T2 to T10 above; the strings are
        ' stored as written.
        ResworteEintraege(101) = New cEintrag("adsp", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ResworteEintraege(102) = New cEintrag("t11", AlreviaParser.ADLexerToken.Processor, ohneTiCo())
        ResworteEintraege(103) = New cEintrag("t12", AlreviaParser.ADLexerToken.Processor, ohneTiCo())

        ' Funktionen nur für TiCo
        ResworteEintraege(104) = New cEintrag("_TiCo1", AlreviaParser.ADLexerToken.Processor, eProzessorTyp.TiCo)
        ResworteEintraege(105) = New cEintrag("_TiCo2", AlreviaParser.ADLexerToken.Processor, eProzessorTyp.TiCo)
        ' alrevia_cpu_value gets the Processor token like the processor names, but is masked TiCo
        ' alone, as are _TiCo1 and _TiCo2.
        ResworteEintraege(106) = New cEintrag("alrevia_cpu_value", AlreviaParser.ADLexerToken.Processor, eProzessorTyp.TiCo)

        'RingBuffer-Funktionen
        ResworteEintraege(107) = New cEintrag("_RingBuffer_For_Read", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.TiCo)
        ResworteEintraege(108) = New cEintrag("_RingBuffer_For_Write", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.TiCo)

        ' Abschnitte
        ResworteEintraege(109) = New cEintrag("_LowInit:", AlreviaParser.ADLexerToken.ADbasicAbschnitt, ohneTiCo())
        ' Section names keep the trailing colon in the stored string, so "_Init:" and "_Init" are
        ' different spellings. Of the four sections, only _LowInit: is masked, with ohneTiCo().
        ResworteEintraege(110) = New cEintrag("_Init:", AlreviaParser.ADLexerToken.ADbasicAbschnitt)
        ResworteEintraege(111) = New cEintrag("_Event:", AlreviaParser.ADLexerToken.ADbasicAbschnitt)
        ResworteEintraege(112) = New cEintrag("_Finish:", AlreviaParser.ADLexerToken.ADbasicAbschnitt)

        ' The peek and poke variants with type suffixes are all limited to T12.
        ResworteEintraege(113) = New cEintrag("Poke_s", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(114) = New cEintrag("Peek_P2", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(115) = New cEintrag("Peek_s", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(116) = New cEintrag("Poke_f32", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(117) = New cEintrag("Poke_f64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(118) = New cEintrag("Poke_i64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(119) = New cEintrag("Peek_f32", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(120) = New cEintrag("Peek_f64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(121) = New cEintrag("Peek_i64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' The if_type_ words and the CHECK_TYPE_ group after them are all limited to T12.
        ResworteEintraege(122) = New cEintrag("if_type_short", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(123) = New cEintrag("if_type_long", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(124) = New cEintrag("if_type_float", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(125) = New cEintrag("if_type_float32", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(126) = New cEintrag("if_type_int64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ResworteEintraege(127) = New cEintrag("CHECK_TYPE_LONG_OR_SHORT", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(128) = New cEintrag("CHECK_TYPE_LONG", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(129) = New cEintrag("CHECK_TYPE_SHORT", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(130) = New cEintrag("CHECK_TYPE_FLOAT", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(131) = New cEintrag("CHECK_TYPE_FLOAT32", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)
        ResworteEintraege(132) = New cEintrag("CHECK_TYPE_INT64", AlreviaParser.ADLexerToken.ReserviertesWort, eProzessorTyp.T12)

        ' Präprozessor-Anweisungen
        ResworteEintraege(133) = New cEintrag("%#Define", AlreviaParser.ADLexerToken.Sub)
        ' The preprocessor words keep their %# prefix as part of the stored spelling. Only the two
        ' debug-mode words and %#Const carry a mask.
        ResworteEintraege(134) = New cEintrag("%#If", AlreviaParser.ADLexerToken.Sub)
        ResworteEintraege(135) = New cEintrag("%#Else", AlreviaParser.ADLexerToken.Sub)
        ResworteEintraege(136) = New cEintrag("%#Endif", AlreviaParser.ADLexerToken.Sub)
        ResworteEintraege(137) = New cEintrag("%#Include", AlreviaParser.ADLexerToken.Sub)
        ResworteEintraege(138) = New cEintrag("%#C_Define", AlreviaParser.ADLexerToken.Sub)
        ResworteEintraege(139) = New cEintrag("%#Begin_Debug_Mode_Disable", AlreviaParser.ADLexerToken.Sub, ohneTiCo())
        ResworteEintraege(140) = New cEintrag("%#End_Debug_Mode_Disable", AlreviaParser.ADLexerToken.Sub, ohneTiCo())
        ResworteEintraege(141) = New cEintrag("%#Const", AlreviaParser.ADLexerToken.Sub, eProzessorTyp.T12)

        ' Veraltete Worte
        ResworteEintraege(142) = New cEintrag("globaldelay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ' These obsolete words use AlteReserviertesWort rather than ReserviertesWort, so the
        ' parser receives a distinct token kind for them.
        ResworteEintraege(143) = New cEintrag("anzahlschleife", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(144) = New cEintrag("globalschleife", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(145) = New cEintrag("systemtyp", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(146) = New cEintrag("nwtime", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())

        ' Veraltete Worte
        ResworteEintraege(147) = New cEintrag("prozess1_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ' In the prozess delay family, numbers 1 to 4 carry no mask and 5 to 15 carry ohneTiCo().
        ' The two masks therefore differ only in processes 5 to 15.
        ResworteEintraege(148) = New cEintrag("prozess2_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(149) = New cEintrag("prozess3_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(150) = New cEintrag("prozess4_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(151) = New cEintrag("prozess5_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(152) = New cEintrag("prozess6_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(153) = New cEintrag("prozess7_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(154) = New cEintrag("prozess8_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(155) = New cEintrag("prozess9_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(156) = New cEintrag("prozess10_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(157) = New cEintrag("prozess11_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(158) = New cEintrag("prozess12_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(159) = New cEintrag("prozess13_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(160) = New cEintrag("prozess14_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(161) = New cEintrag("prozess15_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())

        ' Veraltete Worte
        ResworteEintraege(162) = New cEintrag("process1_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ' The English-spelled delay family repeats the same pattern: 1 to 4 unmasked, 5 to 15
        ' masked ohneTiCo().
        ResworteEintraege(163) = New cEintrag("process2_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(164) = New cEintrag("process3_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(165) = New cEintrag("process4_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(166) = New cEintrag("process5_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(167) = New cEintrag("process6_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(168) = New cEintrag("process7_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(169) = New cEintrag("process8_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(170) = New cEintrag("process9_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(171) = New cEintrag("process10_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(172) = New cEintrag("process11_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(173) = New cEintrag("process12_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(174) = New cEintrag("process13_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(175) = New cEintrag("process14_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(176) = New cEintrag("process15_delay", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())

        ' Veraltete Worte
        ResworteEintraege(177) = New cEintrag("prozess_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ' Unlike the delay families, every fehler entry, including the unnumbered prozess_fehler,
        ' carries ohneTiCo().
        ResworteEintraege(178) = New cEintrag("prozess1_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(179) = New cEintrag("prozess2_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(180) = New cEintrag("prozess3_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(181) = New cEintrag("prozess4_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(182) = New cEintrag("prozess5_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(183) = New cEintrag("prozess6_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(184) = New cEintrag("prozess7_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(185) = New cEintrag("prozess8_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(186) = New cEintrag("prozess9_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(187) = New cEintrag("prozess10_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(188) = New cEintrag("prozess11_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(189) = New cEintrag("prozess12_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(190) = New cEintrag("prozess13_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(191) = New cEintrag("prozess14_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(192) = New cEintrag("prozess15_fehler", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())

        ' Veraltete Worte
        ResworteEintraege(193) = New cEintrag("process_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ' The English error family is likewise masked ohneTiCo() throughout, including
        ' process_error.
        ResworteEintraege(194) = New cEintrag("process1_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(195) = New cEintrag("process2_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(196) = New cEintrag("process3_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(197) = New cEintrag("process4_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(198) = New cEintrag("process5_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(199) = New cEintrag("process6_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(200) = New cEintrag("process7_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(201) = New cEintrag("process8_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(202) = New cEintrag("process9_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(203) = New cEintrag("process10_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(204) = New cEintrag("process11_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(205) = New cEintrag("process12_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(206) = New cEintrag("process13_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(207) = New cEintrag("process14_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(208) = New cEintrag("process15_error", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())

        ' Veraltete Worte
        ResworteEintraege(209) = New cEintrag("prozess1_running", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ' The prozess running family follows the delay pattern: 1 to 4 unmasked, 5 to 15 masked
        ' ohneTiCo().
        ResworteEintraege(210) = New cEintrag("prozess2_running", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(211) = New cEintrag("prozess3_running", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(212) = New cEintrag("prozess4_running", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ResworteEintraege(213) = New cEintrag("prozess5_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(214) = New cEintrag("prozess6_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(215) = New cEintrag("prozess7_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(216) = New cEintrag("prozess8_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(217) = New cEintrag("prozess9_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(218) = New cEintrag("prozess10_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(219) = New cEintrag("prozess11_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(220) = New cEintrag("prozess12_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(221) = New cEintrag("prozess13_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(222) = New cEintrag("prozess14_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(223) = New cEintrag("prozess15_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())

        ' Veraltete Worte
        ResworteEintraege(224) = New cEintrag("prozessor", AlreviaParser.ADLexerToken.AlteReserviertesWort)
        ' Only process11_running to process15_running appear in this English-spelled family, next
        ' to the unmasked prozessor entry.
        ResworteEintraege(225) = New cEintrag("process11_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(226) = New cEintrag("process12_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(227) = New cEintrag("process13_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(228) = New cEintrag("process14_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())
        ResworteEintraege(229) = New cEintrag("process15_running", AlreviaParser.ADLexerToken.AlteReserviertesWort, ohneTiCo())


        ' At this point every slot from 0 to 229 has been assigned. The array and the target
        ' processor go to ResWorte_Eintragen before any generated name below is added.
        ResWorte_Eintragen(ResworteEintraege, Prozessor)

        ' i.ToString gives plain decimal digits without padding, so names run par_1, par_2 and so
        ' on up to par_80, never par_01.
        For i As Integer = 1 To 80
            ' Generated names are registered one call at a time with the AdBasicSub token rather
            ' than as cEintrag records. They carry no mask; the processor choice for them is made
            ' by these loops instead.
            Eintragen("par_" & i.ToString, AlreviaParser.ADLexerToken.AdBasicSub)

            ' The two empty Case branches do nothing, so Transputer_ohne_Float and TiCo get no
            ' fpar_ names. Every other processor value gets fpar_i next to par_i, 80 of each.
            Select Case Prozessor
                Case eProzessorTyp.Transputer_ohne_Float
                Case eProzessorTyp.TiCo
                Case Else
                    Eintragen("fpar_" & i.ToString, AlreviaParser.ADLexerToken.AdBasicSub)
            End Select
        Next

        ' This is an equality test, so only the exact TiCo value takes the short branch with
        ' data_1 to data_16. Every other value gets data_1 to data_200.
        If Prozessor = eProzessorTyp.TiCo Then
            For i As Integer = 1 To 16
                Eintragen("data_" & i.ToString, AlreviaParser.ADLexerToken.AdBasicSub)
            Next
        Else
            For i As Integer = 1 To 200
                ' For Transputer_ohne_Float this adds 200 names, giving 80 par_ + 200 data_ = 280
                ' generated names. A processor that also gets fpar_, such as T12, reaches 80 + 80
                ' + 200 = 360.
                Eintragen("data_" & i.ToString, AlreviaParser.ADLexerToken.AdBasicSub)
            Next
        End If
    End Sub
End Class
End Namespace
