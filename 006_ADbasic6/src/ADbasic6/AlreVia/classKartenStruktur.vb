' Registers the function names of the AlreVia card as a lazily created shared ClassStruktur, with
' parameter names and return types but empty help texts. Most functions appear as three entries:
' the plain name plus X and Y suffixed variants with identical parameters. A change to one
' signature therefore usually needs repeating for its two siblings. Unlike the Gold and L16
' tables, this table registers no include file. As in the sibling tables, Struktur runs the
' constructor once and returns the shared field it leaves behind.
Imports QWhaleEditor.Framework.Parsers
Imports System.Windows.Forms
Imports ADbasic6.Allgemeines

Namespace ADbasic6.AlreVia

Public Class classKartenStruktur
    ''' <summary>
    ''' Shared across all callers and replaced whenever the constructor runs.
    ''' </summary>
    Private Shared _Struktur As ClassStruktur

    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Then
                ' Only the constructor's assignment to _Struktur is wanted; the object d is
                ' dropped.
                Dim d As New classKartenStruktur
            End If

            Return _Struktur
        End Get
    End Property

    Public Sub New()

        _Struktur = New ClassStruktur
        _Struktur.Filename = "AlreVia-Card"
        ' Set before the first entry is registered; being shared, this flag is also set by every
        ' other table's constructor.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        _Struktur.isSystemInclude = True

        ' Each analog input name gets two entries, with and without gain, forming an overload
        ' pair; ADCX and ADCY repeat the pair.
        _Struktur.SubFunktion_eintragen("ADC", _
                                        New String() {"channel", "gain"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADC", _
                                        New String() {"channel"}, "Long", "", 0)

        _Struktur.SubFunktion_eintragen("ADCX", _
                               New String() {"channel", "gain"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADCX", _
                               New String() {"channel"}, "Long", "", 0)

        _Struktur.SubFunktion_eintragen("ADCY", _
                               New String() {"channel", "gain"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ADCY", _
                               New String() {"channel"}, "Long", "", 0)

        ' The digital output bit functions take only the bit number; set and clear variants exist
        ' for the plain, X and Y names.
        _Struktur.SubFunktion_eintragen("Clear_Digout", New String() {"bit_no"}, "", "", 0)

        _Struktur.SubFunktion_eintragen("Clear_DigoutX", New String() {"bit_no"}, "", "", 0)

        _Struktur.SubFunktion_eintragen("Clear_DigoutY", New String() {"bit_no"}, "", "", 0)
        ' The CO4 group has no X and Y variants. Its clear, start and stop entries use a
        ' one-element array with an empty parameter name, the form these tables use for
        ' parameterless functions. Only CO4_Read takes an argument and returns Long.
        _Struktur.SubFunktion_eintragen("CO4_Clear", New String() {""}, "", "", 0)
        _Struktur.SubFunktion_eintragen("CO4_Read", New String() {"counter_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("CO4_Start", New String() {""}, "", "", 0)
        _Struktur.SubFunktion_eintragen("CO4_Stop", New String() {""}, "", "", 0)

        _Struktur.SubFunktion_eintragen("DAC", _
                                        New String() {"channel", "value"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("DACX", _
                                        New String() {"channel", "value"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("DACY", _
                                        New String() {"channel", "value"}, "", "", 0)


        ' Only the reading entries return Long; the output and control entries pass an empty
        ' return type.
        _Struktur.SubFunktion_eintragen("Digin", _
                                      New String() {"bit_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("DiginX", _
                              New String() {"bit_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("DiginY", _
                              New String() {"bit_no"}, "Long", "", 0)

        _Struktur.SubFunktion_eintragen("Digin_Word", _
                                        New String() {""}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Digin_WordX", _
                                       New String() {""}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Digin_WordY", _
                                         New String() {""}, "Long", "", 0)

        _Struktur.SubFunktion_eintragen("Digout_Word", _
                                        New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Digout_WordX", _
                                     New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Digout_WordY", _
                                     New String() {"pattern"}, "", "", 0)

        ' Each suffix family keeps the same set of names, so ReadADCX, Start_ConvX and Wait_EOCX
        ' all exist alongside the plain ones.
        _Struktur.SubFunktion_eintragen("ReadADC", _
                                       New String() {"no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ReadADCX", _
                                      New String() {"no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("ReadADCY", _
                                      New String() {"no"}, "Long", "", 0)

        _Struktur.SubFunktion_eintragen("Set_Digout", _
                                        New String() {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_DigoutX", _
                                      New String() {"bit_no"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_DigoutY", _
                                      New String() {"bit_no"}, "", "", 0)

        _Struktur.SubFunktion_eintragen("Set_MUX", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_MUXX", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Set_MUXY", _
                   New String() {"pattern"}, "", "", 0)

        _Struktur.SubFunktion_eintragen("Start_Conv", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Start_ConvX", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Start_ConvY", _
                   New String() {"pattern"}, "", "", 0)

        _Struktur.SubFunktion_eintragen("Wait_EOC", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOCX", _
                  New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("Wait_EOCY", _
                  New String() {"pattern"}, "", "", 0)


        ' Like CO4, the VR6 group exists in one variant only. Its control entries all take a
        ' pattern, while the two read entries take counter_no and return Long.
        _Struktur.SubFunktion_eintragen("VR6_Clear", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Latch", _
                           New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Read", _
                   New String() {"counter_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_ReadLatch", _
                   New String() {"counter_no"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_SetMode", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Start", _
                   New String() {"pattern"}, "", "", 0)
        _Struktur.SubFunktion_eintragen("VR6_Stop", _
                   New String() {"pattern"}, "", "", 0)

    End Sub
End Class


End Namespace
