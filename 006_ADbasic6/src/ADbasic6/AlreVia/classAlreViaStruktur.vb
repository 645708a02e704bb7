' Describes, per target processor, which built-in subroutines, functions and variables exist, and
' builds the coloured tooltip texts and keyword lookup tables for an ADbasic editor.
' classSystemStruktur keeps one shared ClassStruktur, rebuilt when the shared System selector
' changes. AlreViaToolTipInfo turns plain, bold, parser-coloured or simple-HTML text into text
' plus one colour code per character, which can be joined and serialised. classHT and its subclass
' map lower-cased words to numeric IDs, filtered by processor flags. SyntaxTabellen holds shared
' tables built for T10 until Neu_Anlegen rebuilds them for another processor.
Namespace ADbasic6.AlreVia

''' <summary>
''' Lazily builds and caches the system include structure for the processor chosen in the shared
''' System field; callers change System and then read Struktur.
''' </summary>
Public Class classSystemStruktur

#Region "+ Enum Prozessor"
    ''' <summary>
    ''' The constructor selects entries with &lt; and &gt;= on these values, so the numeric order
    ''' matters. Pro_T12 is 11, skipping 10. TiCo (9) sits numerically between Pro_T11 and Pro_T12,
    ''' but it is handled in its own branch before any range test.
    ''' </summary>
    Public Enum eSystem As Integer
        T2 = 0
        T4 = 1
        T5 = 2
        T8 = 3
        T9 = 4
        T10 = 5
        T11 = 6
        Gold_T11 = 7
        Pro_T11 = 8
        TiCo = 9
        Pro_T12 = 11
    End Enum
#End Region

#Region "+ Sichbarkeiten"
    ''' <summary>
    ''' System is the selector callers set. altSystem records the processor the cached _Struktur was
    ''' last built for, so the two differ exactly when a rebuild is due.
    ''' </summary>
    Public Shared System As eSystem = eSystem.T9
    Private Shared altSystem As eSystem = eSystem.T9
#End Region

#Region "+ Eigenschaft Struktur"

    Private Shared _Struktur As ClassStruktur
    ''' <summary>
    ''' Rebuilds when no structure exists yet or when System has changed since the last build;
    ''' otherwise it returns the cached instance.
    ''' </summary>
    Public Shared ReadOnly Property Struktur() As ClassStruktur
        Get
            If _Struktur Is Nothing Or System <> altSystem Then
                ' The instance itself is discarded: the constructor's useful effect is replacing
                ' the shared _Struktur and altSystem.
                Dim s As classSystemStruktur = New classSystemStruktur(System)
            End If
            Return _Struktur
        End Get
    End Property
#End Region

#Region "+ Konstruktor New"

    ''' <summary>
    ''' The parameter System shadows the shared field of the same name, so every test below uses the
    ''' argument. The previous _Struktur is replaced by a fresh one, not extended.
    ''' </summary>
    Public Sub New(ByVal System As eSystem)
        altSystem = System
        _Struktur = New ClassStruktur
        With _Struktur
            .Filename = "System"
            ' This is a shared flag on the entry class, so it is set for every entry created after
            ' this point, not just this structure's entries.
            ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
            .isSystemInclude = True
            ' TiCo gets its own smaller set (ring buffers, In/Out, NOPs). The Else branch covers
            ' every other enum value through range comparisons.
            If System = eSystem.TiCo Then
                'Operatoren 
                Struktur.SubFunktion_eintragen("Dec", New String() {"value"}, "", "Decrements value (value = value - 1)", 0)
                Struktur.SubFunktion_eintragen("Inc", New String() {"value"}, "", "Increments value (value = value + 1)", 0)
                Struktur.SubFunktion_eintragen("Shift_Left", New String() {"value", "no"}, "Long", "Logical shift left." & vbCr & "value: value to shift" & vbCr & "no: number of bit positions", 0)
                Struktur.SubFunktion_eintragen("Shift_Right", New String() {"value", "no"}, "Long", "Logical shift right." & vbCr & "value: value to shift" & vbCr & "no: number of bit positions", 0)
                'Funktionen
                Struktur.SubFunktion_eintragen("AbsI", New String() {"value"}, "Long", "Returns absolute value.", 0)
                Struktur.SubFunktion_eintragen("Not", New String() {"value"}, "Long", "Returns binary invers.", 0)
                Struktur.SubFunktion_eintragen("Read_Timer", New String() {""}, "Long", "Returns current 32-bit timer value (20ns increments).", 0)
                'Subroutinen
                Struktur.SubFunktion_eintragen("Sleep", New String() {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr & "value: number of 100ns loops", 0)
                Struktur.SubFunktion_eintragen("NOPs", New String() {"value"}, "", "Inserts N_o OP_eration instruction(s) - waits one TiCo clock cycle." & vbCr & "value: number of sequential NOP instructions (0 < value)", 0)
                Struktur.SubFunktion_eintragen("RingBuffer_Empty", New String() {"array_no", "par_x"}, "Long", "Returns number of free elements in TiCo ring buffer." & vbCr & "array_no: number of TiCo write ring buffer" & vbCr & "par_x: global parameter which holds copy of ring buffer read pointer", 0)
                Struktur.SubFunktion_eintragen("RingBuffer_Full", New String() {"array_no", "par_x"}, "Long", "Returns number of used elements in TiCo read ring buffer." & vbCr & "array_no: number of TiCo read ring buffer" & vbCr & "par_x: global parameter which holds copy of ring buffer write pointer", 0)
                Struktur.SubFunktion_eintragen("Refresh_RingBuffer", New String() {"array_no"}, "", "Refreshes cache of TiCo read ring buffer if allocated in DRAM (DX)." & vbCr & "array_no: number of read ring buffer", 0)
                Struktur.SubFunktion_eintragen("RingBuffer_Clear", New String() {"array_no", "par_x"}, "", "Initializes read pointer of TiCo read ring buffer." & vbCr & "array_no: number of read ring buffer" & vbCr & "par_x: global parameter which holds copy of ring buffer pointer", 0)
                Struktur.SubFunktion_eintragen("In", New String() {"addr"}, "Long", "Returns content of memory address inside I/O address range.", 0)
                Struktur.SubFunktion_eintragen("Out", New String() {"addr", "value"}, "", "Writes value to memory address inside I/O address range." & vbCr & "value: value to write", 0)
                'Variable
                Struktur.Dim_eintragen("ProcessDelay", "Long")
                'Funktionen
                Struktur.SubFunktion_eintragen("Max_Long", New String() {"value1", "value2"}, "Long", "Returns larger value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)", 0)
                Struktur.SubFunktion_eintragen("Min_Long", New String() {"value1", "value2"}, "Long", "Returns smaller value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)", 0)
            Else
                'Operatoren 
                _Struktur.SubFunktion_eintragen("Dec", New String() {"value"}, "", "Decrements value ( value = value - 1)." & vbCr & "value: Integer (Long)", 0)
                _Struktur.SubFunktion_eintragen("Inc", New String() {"value"}, "", "Increments value (value = value + 1)." & vbCr & "value: Integer (Long)", 0)
                ' Covers T2, T4, T5 and T8. Abs is registered twice, once with a Long and once
                ' with a Float return type.
                If System <= eSystem.T8 Then
                    _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Long", "", 0)
                    _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Float", "", 0)
                    _Struktur.SubFunktion_eintragen("Wait", New String() {"value"}, "Long", "", 0)
                End If
                ' Inside the Else branch this covers T11, Gold_T11, Pro_T11 and Pro_T12. TiCo
                ' never reaches here, even though 9 >= 6.
                If System >= eSystem.T11 Then
                    _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Long", "", 0)
                    _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Float", "", 0)

                    If System = eSystem.Gold_T11 Then
                        _Struktur.SubFunktion_eintragen("IO_Sleep", New String() {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr & "value: number of 10ns loops (12...n; even only", 0)
                    End If

                    If System = eSystem.Pro_T11 Or System = eSystem.Pro_T12 Then
                        _Struktur.SubFunktion_eintragen("P1_Sleep", New String() {"value"}, "", "Performs For-Next loop to let Pro I bus wait for a certain time." & vbCr & "value: number (7(const.) or 9(var.) ...715827879) of 10ns loops", 0)
                        _Struktur.SubFunktion_eintragen("P2_Sleep", New String() {"value"}, "", "Performs For-Next loop to let Pro II bus wait for a certain time." & vbCr & "value: number (14...715827878; even only) of 10ns loops", 0)
                    End If

                    _Struktur.SubFunktion_eintragen("CPU_Sleep", New String() {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr & "value: number (9...715827879) of 10ns loops", 0)
                    _Struktur.SubFunktion_eintragen("MemCpy", New String() {"source[src_index]", "destination[dest_index]", "count"}, "", "Copies consecutive elements from source array to destination array." & vbCr & "source[src_index]:" & vbCr & "+     <b>source:</b> name of source array" & vbCr & "+     <b>src_index:</b> index of 1st element in source array to copy" & vbCr & "destination[dest_index]:" & vbCr & "+     <b>destination:</b> name of destination array" & vbCr & "+     <b>dest_index:</b> index of 1st element in destination array" & vbCr & "count: number of elements to copy", 0)
                    _Struktur.SubFunktion_eintragen("Restart_Process", New String() {""}, "", "Restarts process execution." & vbCr & "+Instruction is valid only in Finish section of process", 0)
                    _Struktur.SubFunktion_eintragen("Start_Process_Delayed", New String() {"process_no", "delay"}, "", "Starts process delayed." & vbCr & "process_no: number of process (1...10)" & vbCr & "delay: number of clock cycles (1/300MHz=3.333ns)", 0)
                End If

                ' Covers T9 and T10 and everything from T11 up. For example, T10 (5) gets this
                ' block and Sleep, but neither the T11 block nor Abs/Wait.
                If System >= eSystem.T9 Then
                    _Struktur.SubFunktion_eintragen("AbsF", New String() {"value"}, "Float", "Returns absolute value of Float.", 0)
                    _Struktur.SubFunktion_eintragen("AbsI", New String() {"value"}, "Long", "Returns absolute value of integer (Long).", 0)
                    _Struktur.SubFunktion_eintragen("ASC", New String() {"string"}, "Long", "Returns ASCII number of 1st character in String.", 0)
                    _Struktur.SubFunktion_eintragen("Cast_FloatToLong", New String() {"var"}, "Long", "Casts Float to Long by preserving bit order." & vbCr & "var: Float value to cast", 0)
                    _Struktur.SubFunktion_eintragen("Cast_LongToFloat", New String() {"var"}, "Float", "Casts Long to Float by preserving bit order." & vbCr & "var: integer (Long) value to cast", 0)
                    _Struktur.SubFunktion_eintragen("LN", New String() {"value"}, "Float", "Calculates natural logarithm." & vbCr & "value: 0 < value < oo", 0)

                    ' Only T9 and T10 get Sleep; from T11 on, CPU_Sleep above takes its place.
                    If System < eSystem.T11 Then
                        _Struktur.SubFunktion_eintragen("Sleep", New String() {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr & "value: number of 100ns loops", 0)
                    End If

                    _Struktur.SubFunktion_eintragen("Reset_Event", New String() {""}, "", "Clears all pending events of external triggered process." & vbCr & "recommended use: as last instruction in Init section", 0)
                    Struktur.SubFunktion_eintragen("Max_Long", New String() {"value1", "value2"}, "Long", "Returns larger value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)", 0)
                    Struktur.SubFunktion_eintragen("Min_Long", New String() {"value1", "value2"}, "Long", "Returns smaller value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)", 0)
                    Struktur.SubFunktion_eintragen("Max_Float", New String() {"value1", "value2"}, "Float", "Returns larger value of two Floats." & vbCr & "value1: float value" & vbCr & "value2: float value", 0)
                    Struktur.SubFunktion_eintragen("Min_Float", New String() {"value1", "value2"}, "Float", "Returns smaller value of two Floats." & vbCr & "value1: float value" & vbCr & "value2: float value", 0)
                    Struktur.SubFunktion_eintragen("Round", New String() {"value"}, "Long", "Returns the rounded value of a Float." & vbCr & "value: float value", 0)
                End If

                ' From T5 on. T8 (3), for example, gets the trig functions plus Abs and Wait, but
                ' not the T9 block.
                If System >= eSystem.T5 Then
                    _Struktur.SubFunktion_eintragen("ArcCos", New String() {"value"}, "Float", "Returns the arcus cosine of argument." & vbCr & "value: argument [radian]", 0)
                    _Struktur.SubFunktion_eintragen("ArcSin", New String() {"value"}, "Float", "Returns the arcus sine of argument." & vbCr & "value: argument [radian]", 0)
                    _Struktur.SubFunktion_eintragen("ArcTan", New String() {"value"}, "Float", "Returns the arcus tangent of argument." & vbCr & "value: argument [radian]", 0)
                    _Struktur.SubFunktion_eintragen("Cos", New String() {"angle"}, "Float", "Returns the cosine of argument." & vbCr & "angle: argument [radian]", 0)
                    _Struktur.SubFunktion_eintragen("Exp", New String() {"value"}, "Float", "Returns exponential value of argument to base e." & vbCr & "value: -oo < argument < oo", 0)
                    _Struktur.SubFunktion_eintragen("Log", New String() {"value"}, "Float", "Returns logarithm to basis 10 of argument." & vbCr & "value: 0 < argument < oo", 0)
                    _Struktur.SubFunktion_eintragen("Sin", New String() {"angle"}, "Float", "Returns sine of the argument." & vbCr & "angle: argument [radian]", 0)
                    _Struktur.SubFunktion_eintragen("Tan", New String() {"angle"}, "Float", "Returns tangent of the argument." & vbCr & "angle: argument [radian]", 0)
                End If

                ' Registered for every non-TiCo processor.
                _Struktur.SubFunktion_eintragen("Activate_PC", New String() {""}, "", "Sets flag to be polled from PC for notification purposes.", 0)
                _Struktur.SubFunktion_eintragen("FIFO_Clear", New String() {"array_no"}, "", "Initializes FIFO pointers (WR & RD)." & vbCr & "array_no: number of FIFO array", 0)
                _Struktur.SubFunktion_eintragen("FIFO_Empty", New String() {"array_no"}, "Long", "Determines number of empty elements in FIFO array." & vbCr & "array_no: number of FIFO array", 0)
                _Struktur.SubFunktion_eintragen("FIFO_Full", New String() {"array_no"}, "Long", "Determines number of used elements in FIFO array." & vbCr & "array_no: number of FIFO array", 0)
                _Struktur.SubFunktion_eintragen("Not", New String() {"value"}, "Long", "Performs binary bit inversion." & vbCr & "value: argument to invert", 0)
                _Struktur.SubFunktion_eintragen("Peek", New String() {"address"}, "Long", "Reads content at the specified address." & vbCr & "address: 32-bit address to read from", 0)
                _Struktur.SubFunktion_eintragen("Poke", New String() {"address", "value"}, "", "Writes content to the specified address." & vbCr & "address: 32-bit address to write to", 0)
                _Struktur.SubFunktion_eintragen("Read_Timer", New String() {""}, "Long", "Returns current 32-bit value of internal system timers.", 0)
                _Struktur.SubFunktion_eintragen("Start_Process", New String() {"process_no"}, "", "Starts process." & vbCr & "process_no: process number (1...10) to start", 0)
                _Struktur.SubFunktion_eintragen("Stop_Process", New String() {"process_no"}, "", "Stops process." & vbCr & "process_no: process number (1...10) to stop", 0)
                _Struktur.SubFunktion_eintragen("Shift_Left", New String() {"value", "no"}, "Long", "Logical shift left of integer (Long) value." & vbCr & "value: value to shift" & vbCr & "no: number of bits to shift", 0)
                _Struktur.SubFunktion_eintragen("Shift_Right", New String() {"value", "no"}, "Long", "Logical shift right of integer (Long) value." & vbCr & "value: value to shift" & vbCr & "no: number of bits to shift", 0)
                _Struktur.SubFunktion_eintragen("Sqrt", New String() {"value"}, "Long/Float", "Returns square root of argument." & vbCr & "value: 0 <= argument < oo", 0)

                _Struktur.SubFunktion_eintragen("Trace_Mode_Pause", New String() {""}, "", "", 0)
                _Struktur.SubFunktion_eintragen("Trace_Mode_Resume", New String() {""}, "", "", 0)

                'Variable 
                _Struktur.Dim_eintragen("Process1_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process2_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process3_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process4_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process5_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process6_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process7_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process8_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process9_Running", "Long (readonly)")
                _Struktur.Dim_eintragen("Process10_Running", "Long (readonly)")
                ' ProcessDelay is registered in both branches, so it exists for every processor.
                _Struktur.Dim_eintragen("ProcessDelay", "Long")

            End If 'TiCo oder Transputer

        End With 'Struktur
    End Sub
#End Region


End Class




''' <summary>
''' A tooltip fragment: Text plus ColorData, which holds one Short colour code per character of
''' Text. Codes 0 and 18 are what the plain and bold encodings write.
''' </summary>
Public Class AlreViaToolTipInfo
    Public Text As String
    ''' <summary>
    ''' Must stay the same length as Text; AsToolTipString emits one code per element.
    ''' </summary>
    Public ColorData As Short()

    ''' <summary>
    ''' Selects which Codieren method the constructor runs. Leer leaves Text empty and ColorData as
    ''' an empty array.
    ''' </summary>
    Public Enum eTyp
        HTML
        Parser
        Text
        TextFett
        Leer
    End Enum


    ''' <summary>
    ''' Grows ColorData by A's length and copies A behind the old codes. For example, 3 codes plus 2
    ''' gives 5, with A at indices 3 and 4.
    ''' </summary>
    Public Sub ArrayAnhaengen(ByVal A As Short())
        Dim l1 As Integer = ColorData.GetLength(0)
        Dim l2 As Integer = A.GetLength(0)

        Array.Resize(ColorData, l1 + l2)
        A.CopyTo(ColorData, l1)
    End Sub

    ''' <summary>
    ''' Colours s the way the editor parser would: c gets one slot per character and is passed to
    ''' ParseText, then becomes ColorData.
    ''' </summary>
    Public Sub CodierenParser(ByVal s As String, ByVal P As AlreviaParser)
        Dim c As Short() = New Short(s.Length - 1) {}
        Dim custom As Boolean
        custom = P._BenutzeCustomDraw

        ' Custom drawing is switched off only for this ParseText call, and the caller's setting is
        ' restored afterwards.
        P._BenutzeCustomDraw = False
        P.ParseText(0, 0, s, c)
        P._BenutzeCustomDraw = custom

        ColorData = c
        Text = s
    End Sub

    ''' <summary>
    ''' Handles &lt;b&gt;…&lt;/b&gt; and &lt;br&gt;. Tag characters are first marked -1 in c, which
    ''' is indexed like the raw string. The tags are then removed from s, and the -1 entries are
    ''' dropped, so the codes line up with the shortened text. Example:
    ''' "&lt;b&gt;Dec&lt;/b&gt;&lt;br&gt;x" becomes "Dec" &amp; vbCrLf &amp; "x" with codes
    ''' 18,18,18,0,0,0.
    ''' </summary>
    Public Sub CodierenHTML(ByRef s As String)
        Dim start As Integer = 0
        Dim ende, fundstelle As Integer
        Dim c As Short() = New Short(s.Length - 1) {}
        Dim i As Integer
        For i = 0 To s.Length - 1
            c(i) = 0
        Next

        ' Each pass colours one bold span: -1 on the three characters of "<b>", 18 on its content
        ' and -1 on the four characters of "</b>". It stops when no pair is left or when a closing
        ' tag comes before the next opening tag.
        Do
            fundstelle = s.IndexOf("<b>", start)
            If fundstelle = -1 Then Exit Do
            ' The closing tag is searched from start, not from the opening tag, so a "</b>" in
            ' front of the next "<b>" ends the loop.
            ende = s.IndexOf("</b>", start)
            If ende = -1 Then Exit Do
            If fundstelle > ende Then Exit Do

            For i = fundstelle To fundstelle + 2
                c(i) = -1
            Next
            For i = fundstelle + 3 To ende - 1
                c(i) = 18
            Next
            For i = ende To ende + 3
                c(i) = -1
            Next
            ' Resumes after the four characters of "</b>".
            start = ende + 4
        Loop

        'N E U E    Z E I L E  vorhanden?
        start = 0
        ' "<br>" (4 characters) later becomes vbCrLf (2 characters). Its first two positions keep
        ' code 0 for CR and LF, and the last two get -1 so they are dropped.
        Do
            fundstelle = s.IndexOf("<br>", start)
            If fundstelle = -1 Then Exit Do
            'CR -> Weisss machen
            c(fundstelle) = 0 'CR
            c(fundstelle + 1) = 0 'LF
            c(fundstelle + 2) = -1 '<
            c(fundstelle + 3) = -1 'BR
            start = fundstelle + 4
        Loop

        'Steuerzeichen rauschmeissen
        s = s.Replace("<b>", "")
        ' After these replacements s is shorter by exactly the characters marked -1 above, for
        ' tags matched by the loops.
        s = s.Replace("</b>", "")
        s = s.Replace("<br>", vbCrLf)

        'Stringlaenge feststellen
        Dim c2 As Short() = New Short(s.Length - 1) {}
        ' Copies every code except -1 into c2, in order, giving c2 the same length as the new s.
        Dim x As Int16
        Dim i2 As Integer = 0
        For Each x In c
            If x <> -1 Then
                c2(i2) = x
                i2 = i2 + 1
            End If
        Next

        'ab dem Crlf alles weiste machen
        fundstelle = s.IndexOf(vbCrLf)
        ' From the first line break onward, every code except 13 is reset to 0, so bold survives
        ' only on the first line. Indexing starts at the LF just after the CR.
        If fundstelle > -1 Then
            For i = fundstelle + 1 To s.Length - 1
                If c2(i) <> 13 Then c2(i) = 0
            Next
        End If

        'nur die erste zeile fett machen
        ColorData = c2
        Text = s
    End Sub

    ''' <summary>
    ''' Plain text: every character gets code 0.
    ''' </summary>
    Public Sub CodierenText(ByRef s As String)
        Dim ColorData_ As Short() = New Short(s.Length - 1) {}
        For i As Integer = 0 To s.Length - 1
            ColorData_(i) = 0
        Next
        ColorData = ColorData_
        Text = s
    End Sub

    ''' <summary>
    ''' Bold text: every character gets code 18, the same code that &lt;b&gt; content gets in
    ''' CodierenHTML.
    ''' </summary>
    Public Sub CodierenTextFett(ByRef s As String)
        Dim ColorData_ As Short() = New Short(s.Length - 1) {}
        For i As Integer = 0 To s.Length - 1
            ColorData_(i) = 18
        Next
        ColorData = ColorData_
        Text = s
    End Sub

    ''' <summary>
    ''' Serialises to ChrW(1), then Text, then each colour code formatted as two digits. Example:
    ''' Text "ab" with codes {0,18} gives ChrW(1) &amp; "ab0018". Empty Text yields "" without the
    ''' marker.
    ''' </summary>
    Public Function AsToolTipString() As String
        If Text = "" Then Return ""

        Dim st As String = ""
        Dim s As Short
        ' ChrW(1) marks the start of this encoded form; the codes follow the text, one two-digit
        ' pair per character.
        st = ChrW(1) & Text
        For Each s In ColorData
            st = st & s.ToString("00")
        Next
        Return st
    End Function


    ''' <summary>
    ''' Appends another fragment's text and codes, keeping them the same length. Nothing is ignored.
    ''' </summary>
    Public Sub Anhaengen(ByVal ADTT As AlreViaToolTipInfo)
        If ADTT Is Nothing Then Exit Sub
        Me.Text = Me.Text & ADTT.Text
        Me.ArrayAnhaengen(ADTT.ColorData)
    End Sub

    ''' <summary>
    ''' Starts from empty text and codes, so Leer and unknown types yield an empty fragment.
    ''' </summary>
    Public Sub New(ByVal s As String, ByVal Typ As eTyp, ByVal Parser As AlreviaParser)
        Text = ""
        ColorData = New Short() {}

        ' Tabs become two spaces before encoding, so the codes are computed on the text that is
        ' finally shown.
        s = s.Replace(vbTab, "  ")

        Select Case Typ
            Case eTyp.HTML
                CodierenHTML(s)
            Case eTyp.Parser
                CodierenParser(s, Parser)
            Case eTyp.Text
                CodierenText(s)
            Case eTyp.TextFett
                CodierenTextFett(s)
            Case eTyp.Leer
                'nur leer, da Methode oben
        End Select
    End Sub

    ''' <summary>
    ''' Appends a CR LF pair with code 0 through the plain Text encoding.
    ''' </summary>
    Public Sub NeueZeile()
        Anhaengen(New AlreViaToolTipInfo(vbCrLf, eTyp.Text, Nothing))
    End Sub

End Class

''' <summary>
''' Shared lookup tables for global variables, reserved words and compiler directives, built for T10
''' when the class is first used.
''' </summary>
Friend Class SyntaxTabellen
    Public Shared GlobaleVariablen As classHTGlobaleVariablen = New classHTGlobaleVariablen(classHT.eProzessorTyp.T10)
    Public Shared ReservierteWorte As classHTReservierteWorte = New classHTReservierteWorte(classHT.eProzessorTyp.T10)
    Public Shared CompilerDirektiven As classHTCompilerDirektiven = New classHTCompilerDirektiven(classHT.eProzessorTyp.T10)

    ''' <summary>
    ''' Replaces all three tables together, so they always describe the same processor.
    ''' </summary>
    Public Shared Sub Neu_Anlegen(ByVal Prozessor As classHT.eProzessorTyp)
        GlobaleVariablen = New classHTGlobaleVariablen(Prozessor)
        ReservierteWorte = New classHTReservierteWorte(Prozessor)
        CompilerDirektiven = New classHTCompilerDirektiven(Prozessor)
    End Sub
End Class

''' <summary>
''' Base for the keyword tables. Hashtable maps a lower-cased word to an Integer ID.
''' Autovervollstaendigungstexte stays Nothing until Eintragen adds the first completion text.
''' </summary>
Public MustInherit Class classHT
    Public Hashtable As Hashtable
    Public Autovervollstaendigungstexte As List(Of String)

    ''' <summary>
    ''' Single-bit values, so the helper functions below can combine them with Or, and
    ''' ResWorte_Eintragen can test them with And.
    ''' </summary>
    <Flags()> _
    Public Enum eProzessorTyp
        Transputer_mit_Float = 1
        Transputer_ohne_Float = 2
        T9 = 4
        T10 = 8
        T11 = 16
        T12 = 32
        TiCo = 64
    End Enum
 

    Public Sub New()
        Hashtable = New Hashtable
        Autovervollstaendigungstexte = Nothing
    End Sub

    ''' <summary>
    ''' These helpers return ready-made masks for cEintrag.Prozessor. For example, abT9 = 4+8+16+32
    ''' = 60 and abT11 = 16+32 = 48.
    ''' </summary>
    Public Function abT9() As eProzessorTyp
        Return eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12
    End Function

    Public Function AlleOhneT12() As eProzessorTyp
        Return eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.TiCo
    End Function

    Public Function AlleOhneT12undTiCo() As eProzessorTyp
        Return eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11
    End Function

    Public Function abT11() As eProzessorTyp
        Return eProzessorTyp.T11 Or eProzessorTyp.T12
    End Function

    Public Function alleTransputer() As eProzessorTyp
        Return eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float
    End Function

    Public Function ohneTiCo() As eProzessorTyp
        Return eProzessorTyp.Transputer_mit_Float Or eProzessorTyp.Transputer_ohne_Float Or eProzessorTyp.T9 Or eProzessorTyp.T10 Or eProzessorTyp.T11 Or eProzessorTyp.T12
    End Function


    ''' <summary>
    ''' Lookup is case-insensitive because keys are stored lower-cased. key is written only on a
    ''' hit, so on a miss the caller's value is unchanged.
    ''' </summary>
    Public Function inTable(ByVal Value As String, ByRef key As Integer) As Boolean
        Dim o As Object = Hashtable.Item(Value.ToLower)
        If o Is Nothing Then
            Return False
        Else
            key = CInt(o)
            Return True
        End If
    End Function

    ''' <summary>
    ''' A leading "_" adds the word without its prefix to the completion list and still stores it in
    ''' the table. A leading "%" adds it to the completion list only. A trailing ":" is stripped
    ''' from the table key but stays in the completion text. Example: "_Sleep:" adds "Sleep:" to
    ''' completions and the key "sleep".
    ''' </summary>
    Protected Sub Eintragen(ByVal Text As String, ByVal ID As Integer)
        If Text.StartsWith("_") Or Text.StartsWith("%") Then
            Dim Text_ As String = Text.Remove(0, 1)
            If Autovervollstaendigungstexte Is Nothing Then Autovervollstaendigungstexte = New List(Of String)
            Autovervollstaendigungstexte.Add(Text_)
            If Text.StartsWith("%") Then Exit Sub
            Text = Text_
        End If
        If Text.EndsWith(":") Then Text = Text.Substring(0, Text.Length - 1)
        ' Hashtable.Add throws on a duplicate key, so each lower-cased word may be registered once
        ' per table.
        Hashtable.Add(Text.ToLower, ID)
    End Sub

    Public Sub Strings_Eintragen(ByVal Strings As String(), ByVal ID As Integer)
        For Each s As String In Strings
            Eintragen(s, ID)
        Next
    End Sub

    ''' <summary>
    ''' Registers only entries whose processor mask shares a bit with Prozessor. For example, an
    ''' entry with mask 48 (abT11) is skipped for T10 (8), since 48 And 8 = 0, but is registered for
    ''' T12 (32).
    ''' </summary>
    Public Sub ResWorte_Eintragen(ByVal Eintraege As cEintrag(), ByVal Prozessor As eProzessorTyp)
        For Each e As cEintrag In Eintraege
            If (e.Prozessor And Prozessor) > 0 Then Eintragen(e.Name, e.Token)
        Next
    End Sub

    Public Class cEintrag
        Public Name As String
        Public Prozessor As eProzessorTyp
        Public Token As AlreviaParser.ADLexerToken

        ''' <summary>
        ''' The default mask 255 has every bit from 1 to 128 set, so an entry created without a mask
        ''' matches every processor flag.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal Token As AlreviaParser.ADLexerToken, Optional ByVal Prozessor As eProzessorTyp = 255)
            Me.Name = Name
            Me.Prozessor = Prozessor
            Me.Token = Token
        End Sub

    End Class

End Class

''' <summary>
''' Registers the global parameter and data names with fixed ID ranges: par_n → n, fpar_n → n+100,
''' data_n → n+1000. Names carry no prefix, so nothing goes to the completion list.
''' </summary>
Public Class classHTGlobaleVariablen
    Inherits classHT
    Public Sub New(ByVal Prozessor As eProzessorTyp)
        ' par_1…par_80 always get IDs 1–80. fpar_1…fpar_80 (IDs 101–180) are skipped for
        ' Transputer_ohne_Float and TiCo. Select Case tests for equality, so a combined flag value
        ' falls into Case Else.
        For i As Integer = 1 To 80
            Eintragen("par_" & i.ToString, i)
            Select Case Prozessor
                Case eProzessorTyp.Transputer_ohne_Float, eProzessorTyp.TiCo
                Case Else
                    Eintragen("fpar_" & i.ToString, i + 100)
            End Select
        Next

        ' TiCo gets data_1…data_16 (IDs 1001–1016); every other value gets data_1…data_200 (IDs
        ' 1001–1200).
        If Prozessor = eProzessorTyp.TiCo Then
            For i As Integer = 1 To 16
                Eintragen("data_" & i.ToString, i + 1000)
            Next
        Else
            For i As Integer = 1 To 200
                Eintragen("data_" & i.ToString, i + 1000)
            Next
        End If

    End Sub
End Class
End Namespace
