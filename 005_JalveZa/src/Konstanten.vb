''' <summary>
''' Collects shared constants: ADwin device names, header words of a .can file, the opening prefixes
''' and closing keywords of generated SUB and FUNCTION blocks, a column type enum, message sizes,
''' processor clock values and grid column indices. Each block prefix pairs with a closing keyword
''' of the same kind, so SUB prefixes end in ENDSUB and FUNCTION prefixes end in ENDFUNCTION.
''' </summary>
Module Konstanten
    Public Const strADwinProIAktiv As String = "ADwinPro"
    Public Const strADwinProIIAktiv As String = "ADwinPro II"
    Public Const strADwinGoldIAktiv As String = "ADwinGold"
    Public Const strADwinGoldIIAktiv As String = "ADwinGold II"
    Public Const strADwinLightaktiv As String = "ADwinLight"

    'Kopfstrings in .can - Datei
    Public Const strSimulink As String = "Simulink"
    Public Const strReceive As String = "Receive"
    Public Const strUnit As String = "Unit"
    Public Const strMessage As String = "Message"
    Public Const strSignal As String = "Signal"
    Public Const strCANdb As String = "CANdb"

    Public Const strFloat As String = "Float"

    Public Const strPrefixSchreiben As String = "SUB Write"
    ''' <summary>
    ''' Unlike the other prefixes, this one has no SUB or FUNCTION keyword. strPrefixTimestamp is
    ''' the full FUNCTION form of the Read_Timestamp name.
    ''' </summary>
    Public Const strPrefixLesen As String = "Read"
    Public Const strPrefixSenden As String = "SUB Send"
    Public Const strPrefixReceive As String = "FUNCTION Receive"
    Public Const strPrefixInit As String = "SUB Init"
    Public Const strPrefixGet As String = "SUB Get"
    Public Const strPrefixSet As String = "SUB Set"
    Public Const strTimestamp As String = "Read_Timestamp"
    Public Const strPrefixTimestamp As String = "FUNCTION Read_Timestamp"

    ''' <summary>
    ''' Several closing constants share the value ENDSUB, so a comparison against any one of them
    ''' matches the end of every SUB block.
    ''' </summary>
    Public Const strEndeSenden As String = "ENDSUB"
    Public Const strEndeReceive As String = "ENDFUNCTION"
    Public Const strEndeSchreiben As String = "ENDSUB"
    Public Const strEndeLesen As String = "ENDFUNCTION"
    Public Const strEndeInit As String = "ENDSUB"
    Public Const strEndeGet As String = "ENDSUB"
    Public Const strEndeSet As String = "ENDSUB"
    Public Const strEndeOnline As String = "ENDSUB"
    Public Const strEndeInitOnline As String = "ENDSUB"

    Public Const strTrennung As String = "_"

    Enum Spaltentyp
        ''' <summary>
        ''' Members start at 1, so a value of 0 matches no column type.
        ''' </summary>
        _Boolean = 1
        _Integer = 2
        _String = 3
        _Single = 4
    End Enum

    Public Const intAktMessageboxMax As Integer = 15
    Public Const intMsgBufferSize As Integer = 2
    Public Const intMinMsgSize As Integer = 46

    Public Const intT9ProzessorTakt As Integer = 40000000
    Public Const intT11ProzessorTakt As Integer = 300000000

    Public Const intByteProMessage As Integer = 12

    Public Const intAktivColumn As Integer = 0
    Public Const intFloatColumn As Integer = 9
End Module
