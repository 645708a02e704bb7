' Describes the AlreVia-L16 processor as a lazily created shared ClassStruktur, plus one include
' file. Its function names are a subset of the Gold table's, with narrower ranges: one ADC and six
' digital lines. Struktur runs the constructor once and returns the field it fills; calling New
' again replaces the table.
Imports QWhaleEditor.Framework.Parsers
Imports System.Windows.Forms
Imports ADbasic6.Allgemeines

Namespace ADbasic6.AlreVia

Public Class classL16Struktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                ' Created only so that its constructor assigns _Struktur.
                Dim d As New classL16Struktur
            End If

            Return _Struktur
        End Get
    End Property

    Public Sub New()

        _Struktur = New ClassStruktur
        _Struktur.Filename = "AlreVia-L16"
        ' Switched on before registration, as in every sibling table, since the flag is shared
        ' rather than kept per table.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True

        _Struktur.SubFunktion_eintragen("ADC", _
                               New String() {"channel", "gain"}, "Long", _
                               "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & ControlChars.Cr & _
                               "channel: number of analog input channel (1...15 (odd ch. only))" & ControlChars.Cr & _
                               "gain: sets gain of PGA to 1,2,4 or 8", 0)

        ' The second ADC entry omits gain, giving a one-argument overload of the same name.
        _Struktur.SubFunktion_eintragen("ADC", _
                              New String() {"channel"}, "Long", _
                              "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & ControlChars.Cr & _
                              "channel: number of analog input channel (1...15 (odd channels only))", 0)

        _Struktur.SubFunktion_eintragen("Clear_Digout", _
                              New String() {"bit_no"}, "", _
                              "Clears single digital output bit." & ControlChars.Cr & _
                              "bit_no: number of bit (0...5) to clear", 0)

        _Struktur.SubFunktion_eintragen("DAC", _
                                        New String() {"channel", "value"}, "", _
                                        "Carries out complete DAC output cycle." & ControlChars.Cr & _
                                        "channel: number of analog output channel (1 or 2)" & ControlChars.Cr & _
                                        "value: output value (0...65535)", 0)

        _Struktur.SubFunktion_eintragen("Digin", _
                                      New String() {"bit_no"}, "Long", _
                                      "Returns status (0 or 1) of single digital input line." & ControlChars.Cr & _
                                      "bit_no: number of bit to read (DIGIN 0...5)", 0)
        _Struktur.SubFunktion_eintragen("Digin_Word", _
                                       New String() {""}, "Long", _
                                       "Returns status of complete digital input word (DIGIN 0...5).", 0)

        ' Six output lines give a pattern range of 0 to 2^6 - 1 = 63, matching bit numbers 0...5
        ' in Set_Digout and Clear_Digout.
        _Struktur.SubFunktion_eintragen("Digout_Word", _
                                      New String() {"pattern"}, "", _
                                      "Sets digital output word at once (DIGOUT 0...5)." & ControlChars.Cr & _
                                      "pattern: 0...63", 0)

        ' With a single ADC, no is documented as 1 only, unlike the two ADCs of the Gold table.
        _Struktur.SubFunktion_eintragen("ReadADC", _
                                   New String() {"no"}, "Long", _
                                   "Reads result of AD conversion. Returns 0...65535." & ControlChars.Cr & _
                                   "no: ADC number (1 only)", 0)

        _Struktur.SubFunktion_eintragen("Set_Digout", _
                                      New String() {"bit_no"}, "", _
                                      "Sets single digital output bit." & ControlChars.Cr & _
                                      "bit_no: number of bit (0...5) to set", 0)
        ' Three bits select one of eight odd inputs: value n selects IN(2n+1). For example, 000
        ' gives IN1 and 111 (7) gives IN15, which is why ADC accepts odd channels only.
        _Struktur.SubFunktion_eintragen("Set_MUX", _
                   New String() {"pattern"}, "", _
                   "Sets MUX to desired analog input channel." & ControlChars.Cr & _
                   "pattern: bits 0,1,2" & ControlChars.Cr & _
                   "+     000: IN1" & ControlChars.Cr & _
                   "+     001: IN3" & ControlChars.Cr & _
                   "+     ..." & ControlChars.Cr & _
                   "+     111: IN 15", 0)
        ' Only bits 0 and 2 are documented; pattern 5 starts ADC1 and all DACs together.
        _Struktur.SubFunktion_eintragen("Start_Conv", _
                   New String() {"pattern"}, "", _
                   "Starts conversion of ADC/DACs (simultaneously)." & ControlChars.Cr & _
                   "pattern:" & ControlChars.Cr & _
                   "+     Bit 0: ADC1" & ControlChars.Cr & _
                   "+     Bit 2: all DACs", 0)
        ' Bit 0 stands for ADC1 here as in Start_Conv, so pattern 1 waits for the conversion that
        ' Start_Conv with bit 0 began.
        _Struktur.SubFunktion_eintragen("Wait_EOC", _
                   New String() {"pattern"}, "", _
                   "Waits for <b>E</b>nd <b>O</b>f <b>C</b>onversion of ADC." & ControlChars.Cr & _
                   "pattern:" & ControlChars.Cr & _
                   "+     Bit 0: ADC1", 0)

        ' Registered after the function entries, as in the Gold table.
        _Struktur.Include_eintragen("ADwL16.inc")

    End Sub

End Class



End Namespace
