' Lazily builds the shared ClassStruktur for the ADwin-Gold system. The Struktur getter creates an
' instance whose constructor fills the shared field with a name, the system-include flag, function
' entries and two include files. Each entry carries parameter names, a return type and help text.
' Callers reach the result only through Struktur, and the created instance itself is dropped.
Namespace ADbasic6
Public Class classGoldStruktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            ' The first read finds the field empty and runs the constructor for its side effect,
            ' and later reads return the same object. A direct New call also replaces the field,
            ' so references taken earlier keep the old structure.
            If _Struktur Is Nothing Then
                Dim [myclass] As New classGoldStruktur

            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur

        _Struktur.Filename = "ADwin-Gold"
        ' The flag lives on the shared entry class, not on this structure, so it stays True for
        ' any code that runs after this constructor.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        '---------------------- Funktionen hinzufügen -------------------------------
        _Struktur.SubFunktion_eintragen("ADC", {"channel", "gain"}, "Long", "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & vbCr & "channel: number of analog input channel (1...16)" & vbCr & "gain: sets gain of PGA to 1,2,4 or 8", 0)
        _Struktur.SubFunktion_eintragen("ADC", {"channel"}, "Long", "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & vbCr & "channel: number of analog input channel (1...16)", 0)
        _Struktur.SubFunktion_eintragen("Clear_Digout", {"bit_no"}, "", "Clears single digital output bit." & vbCr & "bit_no: number of bit (0...15) to clear", 0)
        _Struktur.SubFunktion_eintragen("DAC", {"channel", "value"}, "", "Carries out complete DAC output cycle." & vbCr & "channel: number of analog output channel (1,2(,3,...,8)))" & vbCr & "value: output value (0...65535)", 0)
        _Struktur.SubFunktion_eintragen("Digin", {"bit_no"}, "Long", "Returns status (0 or 1) of single digital input line." & vbCr & "bit_no: number of bit to read (DIO 0...15)", 0)
        ' A function without arguments still passes an array, here holding a single empty name.
        _Struktur.SubFunktion_eintragen("Digin_Word", {""}, "Long", "Returns status of complete digital input word (DIO 0...15).", 0)
        _Struktur.SubFunktion_eintragen("Digout_Word", {"pattern"}, "", "Sets digital output word at once (DIO 16...31)." & vbCr & "pattern: 0...65535", 0)
        _Struktur.SubFunktion_eintragen("ReadADC", {"no"}, "Long", "Reads result of AD conversion. Returns 0...65535." & vbCr & "no: ADC number (1 or 2", 0)
        _Struktur.SubFunktion_eintragen("Set_Digout", {"bit_no"}, "", "Sets single digital output bit." & vbCr & "bit_no: number of bit (0...15) to set", 0)
        ' Per the help text, MUX1 takes the 3-bit value v from bits 0-2 and picks IN(2v+1), so v=7
        ' gives IN15. MUX2 takes v from bits 3-5 and picks IN(2v+2), so v=0 gives IN2.
        _Struktur.SubFunktion_eintragen("Set_MUX", {"pattern"}, "", "Sets MUX to desired analog input channel and PGA to desired gain." & vbCr & "pattern:" & vbCr & "+     MUX1: bits 0,1,2; 000=>IN1, 001=>IN3, ..., 111=>IN15" & vbCr & "+     MUX2: bits 3,4,5; 000=>IN2, 001=>IN4, ..., 111=>IN16" & vbCr & "+     PGA1: bits 6,7; 00=>*1, 01=>*2, 10=>*4, 11=>*8" & vbCr & "+     PGA2: bits 8,9; 00=>*1, 01=>*2, 10=>*4, 11=>*8", 0)
        ' The help texts of Start_Conv and Wait_EOC put the 14(12)-bit ADC bits at different
        ' positions: bits 3-4 here and bits 2-3 in Wait_EOC, because bit 2 here is taken by the
        ' DACs.
        _Struktur.SubFunktion_eintragen("Start_Conv", {"pattern"}, "", "Starts conversion of ADCs/DACs (simultaneously)." & vbCr & "pattern:" & vbCr & "+     Bit 0: ADC1, 16 bit" & vbCr & "+     Bit 1: ADC2, 16 bit" & vbCr & "+     Bit 2: all DACs" & vbCr & "+     Bit 3: ADC1, 14(12) bit" & vbCr & "+     Bit 4: ADC2, 14(12) bit", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOC", {"pattern"}, "", "Waits for <b>E</b>nd <b>O</b>f <b>C</b>onversion of ADC(s)." & vbCr & "pattern:" & vbCr & "+     Bit 0: ADC1, 16 bit" & vbCr & "+     Bit 1: ADC2, 16 bit" & vbCr & "+     Bit 2: ADC1, 14(12) bit" & vbCr & "+     Bit 3: ADC2, 14(12) bit", 0)

        ' The results are left-aligned in 16 bits. A full-scale 14-bit value 16383 shifted left by
        ' 2 gives 65532, and a 12-bit 4095 shifted left by 4 gives 65520, which is why those
        ' maxima are stated instead of 65535.
        _Struktur.SubFunktion_eintragen("ADC12", {"channel", "gain"}, "Long", "Carries out complete 14/12-bit ADC measurement cycle. Returns 0...65520/65532 (left-aligned)." & vbCr & "channel: number of analog output channel (1...16)" & vbCr & "gain: sets gain of PGA to 1,2,4 or 8", 0)
        _Struktur.SubFunktion_eintragen("ADC12", {"channel"}, "Long", "Carries out complete 14/12-bit ADC measurement cycle. Returns 0...65520/65532 (left-aligned)." & vbCr & "channel: number of analog output channel (1...16)", 0)

        ' Each bit selects the direction of one group of eight lines, so pattern 12 (bits 2 and 3)
        ' makes DIO 16-31 outputs and leaves DIO 0-15 as inputs.
        _Struktur.SubFunktion_eintragen("Conf_DIO", {"pattern"}, "", "Configures DIO lines to either input or output in groups of 8." & vbCr & "pattern:" & vbCr & "+     Bit 0: DIO 00-07" & vbCr & "+     Bit 1: DIO 08-15" & vbCr & "+     Bit 2: DIO 16-23" & vbCr & "+     Bit 3: DIO 24-31" & vbCr & "+" & vbCr & "+ Bit=0: Channels as inputs." & vbCr & "+ Bit=1: Channels as outputs.", 0)
        _Struktur.SubFunktion_eintragen("ReadADC12", {"no"}, "Long", "Reads result of 12/14-bit AD conversion. Returns 0...65520/65532 (left-aligned)." & vbCr & "no: ADC number (1 or 2)", 0)

        '---------------------- Includes hinzufügen -------------------------------
        _Struktur.Include_eintragen("ADwGCNT.inc")
        _Struktur.Include_eintragen("ADwGCan.inc")

        '----------------------- Done -------------------------------

    End Sub


End Class
End Namespace
