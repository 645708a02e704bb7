' Describes the built-in functions of the AlreVia-Gold processor as a shared ClassStruktur: name,
' parameter names, return type and help text for each, followed by two include files. The Struktur
' property creates the table lazily by running the constructor, which writes the shared field.
' Every caller therefore receives the same object until the constructor runs again and replaces
' it. Help texts separate their lines with carriage returns and mark indented detail lines with a
' leading '+'.
Imports QWhaleEditor.Framework.Parsers
Imports System.Windows.Forms
Imports ADbasic6.Allgemeines

Namespace ADbasic6.AlreVia

Public Class classGoldStruktur

    ''' <summary>
    ''' Holds the one table shared by all callers; it is Nothing until Struktur or New is first
    ''' called.
    ''' </summary>
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                ' Created only for its constructor's side effect; the local instance is never
                ' used.
                Dim d As New classGoldStruktur
            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()

        ' A fresh ClassStruktur is built on every construction, so calling New explicitly discards
        ' whatever entries an earlier call produced.
        _Struktur = New ClassStruktur
        _Struktur.Filename = "AlreVia-Gold"
        ' The shared flag on ClassStrukturEintrag is switched on before any entry is registered
        ' below, so it already holds when each SubFunktion_eintragen call runs. Being Shared, it
        ' is one class-wide setting that every table's constructor sets, not a value kept per
        ' table.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True

        ' ADC is registered twice under the same name, with two parameters and with one, giving an
        ' overload with and without the gain argument. ADC12 below follows the same pattern.
        _Struktur.SubFunktion_eintragen("ADC", _
                                       New String() {"channel", "gain"}, "Long", _
                                       "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & ControlChars.Cr & _
                                       "channel: number of analog input channel (1...16)" & ControlChars.Cr & _
                                       "gain: sets gain of PGA to 1,2,4 or 8", 0)
        _Struktur.SubFunktion_eintragen("ADC", _
                                       New String() {"channel"}, "Long", _
                                       "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & ControlChars.Cr & _
                                       "channel: number of analog input channel (1...16)", 0)

        _Struktur.SubFunktion_eintragen("Clear_Digout", _
                                      New String() {"bit_no"}, "", _
                                      "Clears single digital output bit." & ControlChars.Cr & _
                                      "bit_no: number of bit (0...15) to clear", 0)

        _Struktur.SubFunktion_eintragen("DAC", _
                                        New String() {"channel", "value"}, "", _
                                        "Carries out complete DAC output cycle." & ControlChars.Cr & _
                                        "channel: number of analog output channel (1,2(,3,...,8)))" & ControlChars.Cr & _
                                        "value: output value (0...65535)", 0)

        _Struktur.SubFunktion_eintragen("Digin", _
                                      New String() {"bit_no"}, "Long", _
                                      "Returns status (0 or 1) of single digital input line." & ControlChars.Cr & _
                                      "bit_no: number of bit to read (DIO 0...15)", 0)
        ' Parameterless entries pass a one-element array holding an empty name rather than an
        ' empty array, the same form used throughout these tables.
        _Struktur.SubFunktion_eintragen("Digin_Word", _
                                       New String() {""}, "Long", _
                                       "Returns status of complete digital input word (DIO 0...15).", 0)

        ' Per the help text, Digout_Word drives DIO 16...31 while Digin_Word reads DIO 0...15,
        ' which matches the groups configured by Conf_DIO.
        _Struktur.SubFunktion_eintragen("Digout_Word", _
                                        New String() {"pattern"}, "", _
                                        "Sets digital output word at once (DIO 16...31)." & ControlChars.Cr & _
                                        "pattern: 0...65535", 0)

        _Struktur.SubFunktion_eintragen("ReadADC", _
                                   New String() {"no"}, "Long", _
                                   "Reads result of AD conversion. Returns 0...65535." & ControlChars.Cr & _
                                   "no: ADC number (1 or 2", 0)

        _Struktur.SubFunktion_eintragen("Set_Digout", _
                                      New String() {"bit_no"}, "", _
                                      "Sets single digital output bit." & ControlChars.Cr & _
                                      "bit_no: number of bit (0...15) to set", 0)
        ' Worked example from the help text: selecting IN3 on MUX1 (bits 0-2 = 001) with gain 2 on
        ' PGA1 (bits 6-7 = 01) gives pattern 1 + 64 = 65.
        _Struktur.SubFunktion_eintragen("Set_MUX", _
                   New String() {"pattern"}, "", _
                   "Sets MUX to desired analog input channel and PGA to desired gain." & ControlChars.Cr & _
                   "pattern:" & ControlChars.Cr & _
                   "+     MUX1: bits 0,1,2; 000=>IN1, 001=>IN3, ..., 111=>IN15" & ControlChars.Cr & _
                   "+     MUX2: bits 3,4,5; 000=>IN2, 001=>IN4, ..., 111=>IN16" & ControlChars.Cr & _
                   "+     PGA1: bits 6,7; 00=>*1, 01=>*2, 10=>*4, 11=>*8" & ControlChars.Cr & _
                   "+     PGA2: bits 8,9; 00=>*1, 01=>*2, 10=>*4, 11=>*8", 0)
        ' Bits combine: pattern 3 starts both 16-bit ADCs together, and 7 also starts all DACs.
        ' Wait_EOC numbers its bits differently, putting the 14(12)-bit ADCs on bits 2 and 3
        ' instead of 3 and 4.
        _Struktur.SubFunktion_eintragen("Start_Conv", _
                   New String() {"pattern"}, "", _
                   "Starts conversion of ADCs/DACs (simultaneously)." & ControlChars.Cr & _
                   "pattern:" & ControlChars.Cr & _
                   "+     Bit 0: ADC1, 16 bit" & ControlChars.Cr & _
                   "+     Bit 1: ADC2, 16 bit" & ControlChars.Cr & _
                   "+     Bit 2: all DACs" & ControlChars.Cr & _
                   "+     Bit 3: ADC1, 14(12) bit" & ControlChars.Cr & _
                   "+     Bit 4: ADC2, 14(12) bit", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOC", _
                   New String() {"pattern"}, "", _
                   "Waits for <b>E</b>nd <b>O</b>f <b>C</b>onversion of ADC(s)." & ControlChars.Cr & _
                   "pattern:" & ControlChars.Cr & _
                   "+     Bit 0: ADC1, 16 bit" & ControlChars.Cr & _
                   "+     Bit 1: ADC2, 16 bit" & ControlChars.Cr & _
                   "+     Bit 2: ADC1, 14(12) bit" & ControlChars.Cr & _
                   "+     Bit 3: ADC2, 14(12) bit", 0)

        ' The upper bounds follow from left alignment in 16 bits: a 12-bit maximum of 4095 shifted
        ' left by 4 gives 65520, and a 14-bit maximum of 16383 shifted left by 2 gives 65532.
        _Struktur.SubFunktion_eintragen("ADC12", _
                                                              New String() {"channel", "gain"}, "Long", _
                                                              "Carries out complete 14/12-bit ADC measurement cycle. Returns 0...65520/65532 (left-aligned)." & ControlChars.Cr & _
                                                              "channel: number of analog output channel (1...16)" & ControlChars.Cr & _
                                                              "gain: sets gain of PGA to 1,2,4 or 8", 0)

        _Struktur.SubFunktion_eintragen("ADC12", _
                                       New String() {"channel"}, "Long", _
                                       "Carries out complete 14/12-bit ADC measurement cycle. Returns 0...65520/65532 (left-aligned)." & ControlChars.Cr & _
                                       "channel: number of analog output channel (1...16)", 0)

        ' Example: pattern 12 (bits 2 and 3 set) makes DIO 16-31 outputs and leaves DIO 0-15 as
        ' inputs, the split that Digin_Word and Digout_Word describe.
        _Struktur.SubFunktion_eintragen("Conf_DIO", _
                   New String() {"pattern"}, "", _
                   "Configures DIO lines to either input or output in groups of 8." & ControlChars.Cr & _
                   "pattern:" & ControlChars.Cr & _
                   "+     Bit 0: DIO 00-07" & ControlChars.Cr & _
                   "+     Bit 1: DIO 08-15" & ControlChars.Cr & _
                   "+     Bit 2: DIO 16-23" & ControlChars.Cr & _
                   "+     Bit 3: DIO 24-31" & ControlChars.Cr & _
                   "+" & ControlChars.Cr & _
                   "+ Bit=0: Channels as inputs." & ControlChars.Cr & _
                   "+ Bit=1: Channels as outputs.", 0)

        _Struktur.SubFunktion_eintragen("ReadADC12", _
                              New String() {"no"}, "Long", _
                              "Reads result of 12/14-bit AD conversion. Returns 0...65520/65532 (left-aligned)." & ControlChars.Cr & _
                              "no: ADC number (1 or 2)", 0)


        ' Includes are added after all function entries, each given by file name only.
        _Struktur.Include_eintragen("ADwGCNT.inc")
        _Struktur.Include_eintragen("ADwGCan.inc")

    End Sub

End Class



End Namespace
