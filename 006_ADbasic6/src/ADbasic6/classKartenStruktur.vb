' Holds two lazily built shared structures, one for the ADwin-L16 system and one for the
' ADwin-Card. In each class the Struktur getter creates an instance only so its constructor fills
' the shared _Struktur field, which this and later reads then return. The L16 constructor
' registers documented functions and one include file. The Card constructor registers functions
' with empty help text and no include. Both set the shared SharedFuerDiesenProzessor flag before
' registering anything.
Namespace ADbasic6
''' <summary>
''' Describes the ADwin-L16 functions, whose help texts give narrower ranges than the Gold ones: six
''' digital bits (0...5), two DAC channels and a single ADC.
''' </summary>
Public Class classL16Struktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            ' A direct New call also reassigns the shared field, so a later Struktur read returns
            ' the newer structure while earlier holders keep the old one.
            If _Struktur Is Nothing Then
                Dim [myclass] As New classL16Struktur

            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur

        _Struktur.Filename = "ADwin-L16"
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        ' Set together with the shared entry flag above, before any function is registered.
        _Struktur.isSystemInclude = True
        '---------------------- Funktionen hinzufügen -------------------------------
        _Struktur.SubFunktion_eintragen("ADC", {"channel", "gain"}, "Long", "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & vbCr & "channel: number of analog input channel (1...15 (odd ch. only))" & vbCr & "gain: sets gain of PGA to 1,2,4 or 8", 0)
        _Struktur.SubFunktion_eintragen("ADC", {"channel"}, "Long", "Carries out complete 16-bit ADC measurement cycle. Returns 0...65535." & vbCr & "channel: number of analog input channel (1...15 (odd channels only))", 0)
        _Struktur.SubFunktion_eintragen("Clear_Digout", {"bit_no"}, "", "Clears single digital output bit." & vbCr & "bit_no: number of bit (0...5) to clear", 0)
        _Struktur.SubFunktion_eintragen("DAC", {"channel", "value"}, "", "Carries out complete DAC output cycle." & vbCr & "channel: number of analog output channel (1 or 2)" & vbCr & "value: output value (0...65535)", 0)
        _Struktur.SubFunktion_eintragen("Digin", {"bit_no"}, "Long", "Returns status (0 or 1) of single digital input line." & vbCr & "bit_no: number of bit to read (DIGIN 0...5)", 0)
        _Struktur.SubFunktion_eintragen("Digin_Word", {""}, "Long", "Returns status of complete digital input word (DIGIN 0...5).", 0)
        ' Six output bits give the stated pattern range, since 2^6 - 1 = 63.
        _Struktur.SubFunktion_eintragen("Digout_Word", {"pattern"}, "", "Sets digital output word at once (DIGOUT 0...5)." & vbCr & "pattern: 0...63", 0)
        _Struktur.SubFunktion_eintragen("ReadADC", {"no"}, "Long", "Reads result of AD conversion. Returns 0...65535." & vbCr & "no: ADC number (1 only)", 0)
        _Struktur.SubFunktion_eintragen("Set_Digout", {"bit_no"}, "", "Sets single digital output bit." & vbCr & "bit_no: number of bit (0...5) to set", 0)
        _Struktur.SubFunktion_eintragen("Set_MUX", {"pattern"}, "", "Sets MUX to desired analog input channel." & vbCr & "pattern: bits 0,1,2" & vbCr & "+     000: IN1" & vbCr & "+     001: IN3" & vbCr & "+     ..." & vbCr & "+     111: IN 15", 0)
        ' Bit 1 is not listed because ReadADC accepts ADC 1 only, while bit 2 still starts all
        ' DACs. Pattern 5 (bits 0 and 2) therefore starts the ADC and the DACs together.
        _Struktur.SubFunktion_eintragen("Start_Conv", {"pattern"}, "", "Starts conversion of ADC/DACs (simultaneously)." & vbCr & "pattern:" & vbCr & "+     Bit 0: ADC1" & vbCr & "+     Bit 2: all DACs", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOC", {"pattern"}, "", "Waits for <b>E</b>nd <b>O</b>f <b>C</b>onversion of ADC." & vbCr & "pattern:" & vbCr & "+     Bit 0: ADC1", 0)


        '---------------------- Includes hinzufügen -------------------------------
        _Struktur.Include_eintragen("ADwL16.inc")

        '----------------------- Done -------------------------------

    End Sub
End Class

''' <summary>
''' Describes the ADwin-Card functions. Every entry is registered with an empty help string, and no
''' include file is added. Each base name also appears with X and Y suffixed variants that take the
''' same parameters and return type.
''' </summary>
Public Class classKartenStruktur
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            ' The first read runs the constructor for its side effect, and later reads return that
            ' same structure.
            If _Struktur Is Nothing Then
                Dim [myclass] As New classKartenStruktur

            End If
            Return _Struktur
        End Get
    End Property

    Public Sub New()
        _Struktur = New ClassStruktur

        _Struktur.Filename = "ADwin-Card"
        ' Because the flag is shared across all entries, setting it in any of these constructors
        ' leaves it True for the whole class, not only for this structure.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True
        '---------------------- Funktionen hinzufügen -------------------------------
        _Struktur.SubFunktion_eintragen("ADC", {"channel", "gain"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADC", {"channel"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADCX", {"channel", "gain"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADCX", {"channel"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADCY", {"channel", "gain"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADCY", {"channel"}, "Long", "", 0)
        ' From here on, each name is followed by its X and Y variants in that order, keeping the
        ' three entries of one function adjacent.
        _Struktur.SubFunktion_eintragen("Clear_Digout", {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Clear_DigoutX", {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Clear_DigoutY", {"bit_no"}, "", "", 0)
        ' CO4_Clear, CO4_Start and CO4_Stop pass a single empty parameter name, while CO4_Read
        ' takes counter_no and returns Long.
        _Struktur.SubFunktion_eintragen("CO4_Clear", {""}, "", "", 0)
        _Struktur.SubFunktion_eintragen("CO4_Read", {"counter_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("CO4_Start", {""}, "", "", 0)
        _Struktur.SubFunktion_eintragen("CO4_Stop", {""}, "", "", 0)
        ' The DAC entries take a channel and a value and return nothing, so their return type is
        ' empty.
        _Struktur.SubFunktion_eintragen("DAC", {"channel", "value"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("DACX", {"channel", "value"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("DACY", {"channel", "value"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Digin", {"bit_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("DiginX", {"bit_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("DiginY", {"bit_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Digin_Word", {""}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Digin_WordX", {""}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Digin_WordY", {""}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Digout_Word", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Digout_WordX", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Digout_WordY", {"pattern"}, "", "", 0)
        ' The ReadADC variants take the ADC number and return Long.
        _Struktur.SubFunktion_eintragen("ReadADC", {"no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ReadADCX", {"no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ReadADCY", {"no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Set_Digout", {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_DigoutX", {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_DigoutY", {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_MUX", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_MUXX", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_MUXY", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Start_Conv", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Start_ConvX", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Start_ConvY", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOC", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOCX", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOCY", {"pattern"}, "", "", 0)
        ' The VR6 group has no X or Y variants. Every VR6 entry takes one argument, and only the
        ' two read functions return Long.
        _Struktur.SubFunktion_eintragen("VR6_Clear", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Latch", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Read", {"counter_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_ReadLatch", {"counter_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_SetMode", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Start", {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Stop", {"pattern"}, "", "", 0)

        '----------------------- Done -------------------------------

    End Sub
End Class
End Namespace
