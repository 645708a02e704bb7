' Builds the catalogue of built-in functions and system variables for the selected target system,
' and encodes tooltip texts character by character. classSystemStruktur keeps one shared
' ClassStruktur. The Struktur property rebuilds it whenever the shared System value differs from
' the one it was last built for. The constructor picks entries by the numeric order of eSystem.
' ADwinToolTipInfo holds a text with a parallel array of one Short code per character; one of
' several encoders fills it, Anhaengen joins pieces, and AsToolTipString flattens the result into
' one string. ClassToDo pairs a line number with a text.
Imports System.Windows.Forms.ToolTip

Namespace ADbasic6
#Region "classSystemStruktur"
Public Class classSystemStruktur
  ''' <summary>
  ''' The constructor compares these values by number with &lt;= and &gt;=, so their order decides
  ''' which groups of entries a system gets. T2 to T8 (0 to 3) form the older group, T9 and up get
  ''' the Float entries, and T11 and up get the newer entries. No member has the value 10.
  ''' </summary>
  Public Enum eSystem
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
    T121 = 12
    Gold_T12 = 13
  End Enum

  ''' <summary>
  ''' Public and writable. Changing it has no effect until Struktur is next read, and that read
  ''' rebuilds the table.
  ''' </summary>
  Public Shared System As eSystem = eSystem.T9
  ''' <summary>
  ''' Records the system the current _Struktur was built for; only the constructor sets it.
  ''' </summary>
  Private Shared altSystem As eSystem = eSystem.T9

  Private Shared _Struktur As ClassStruktur
  ''' <summary>
  ''' Builds the table on the first read, and again whenever System no longer matches altSystem. The
  ''' temporary instance is thrown away; only its constructor's side effect, replacing the shared
  ''' _Struktur, is used.
  ''' </summary>
  Public Shared ReadOnly Property Struktur() As ClassStruktur
    Get
      If _Struktur Is Nothing Or System <> altSystem Then
        Dim useless As New classSystemStruktur(System)
      End If
      Return _Struktur
    End Get
  End Property


  ''' <summary>
  ''' The parameter System hides the shared field, so every condition below tests the argument. Each
  ''' call starts from a new empty ClassStruktur, so no entries from an earlier system remain.
  ''' </summary>
  Public Sub New(ByVal System As eSystem)
    altSystem = System

    '###################### Allgemein ##########################
    _Struktur = New ClassStruktur()
    _Struktur.Filename = "System"
    ' This shared flag on the entry class is set before any entry below is added.
    ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
    _Struktur.isSystemInclude = True

    '###################### TiCo ##########################
    If System = eSystem.TiCo Then 'USES TiCo
      ' Struktur here is the shared property. It returns the _Struktur just created only while the
      ' shared System equals the argument, which is true when the property itself triggered this
      ' build.
      Struktur.SubFunktion_eintragen("Dec", {"value"}, "", "Decrements value (value = value - 1)", 0)
      Struktur.SubFunktion_eintragen("Inc", {"value"}, "", "Increments value (value = value + 1)", 0)

      ' vbCr separates the description lines: a one-line summary first, then one line per
      ' parameter.
      Struktur.SubFunktion_eintragen("Shift_Left", {"value", "no"}, "Long", "Logical shift left." & vbCr & "value: value to shift" & vbCr & "no: number of bit positions", 0)
      Struktur.SubFunktion_eintragen("Shift_Right", {"value", "no"}, "Long", "Logical shift right." & vbCr & "value: value to shift" & vbCr & "no: number of bit positions", 0)

      'Mathematics
      Struktur.SubFunktion_eintragen("AbsI", {"value"}, "Long", "Returns absolute value.", 0)
      Struktur.SubFunktion_eintragen("Not", {"value"}, "Long", "Returns binary invers.", 0)

      'System
      Struktur.SubFunktion_eintragen("Read_Timer", {""}, "Long", "Returns current 32-bit timer value (20ns increments).", 0)
      ' TiCo has its own Sleep here; among the other systems only T9 and T10 get Sleep, further
      ' down.
      Struktur.SubFunktion_eintragen("Sleep", {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr & "value: number of 100ns loops", 0)
      Struktur.SubFunktion_eintragen("NOPs", {"value"}, "", "Inserts N_o OP_eration instruction(s) - waits one TiCo clock cycle." & vbCr & "value: number of sequential NOP instructions (0 < value)", 0)

      'FIFO
      Struktur.SubFunktion_eintragen("RingBuffer_Empty", {"array_no", "par_x"}, "Long", "Returns number of free elements in TiCo ring buffer." & vbCr & "array_no: number of TiCo write ring buffer" & vbCr & "par_x: global parameter which holds copy of ring buffer read pointer", 0)
      Struktur.SubFunktion_eintragen("RingBuffer_Full", {"array_no", "par_x"}, "Long", "Returns number of used elements in TiCo read ring buffer." & vbCr & "array_no: number of TiCo read ring buffer" & vbCr & "par_x: global parameter which holds copy of ring buffer write pointer", 0)
      Struktur.SubFunktion_eintragen("Refresh_RingBuffer", {"array_no"}, "", "Refreshes cache of TiCo read ring buffer if allocated in DRAM (DX)." & vbCr & "array_no: number of read ring buffer", 0)

      Struktur.SubFunktion_eintragen("RingBuffer_Clear", {"array_no", "par_x"}, "", "Initializes read pointer of TiCo read ring buffer." & vbCr & "array_no: number of read ring buffer" & vbCr & "par_x: global parameter which holds copy of ring buffer pointer", 0)

      'Input / Output
      Struktur.SubFunktion_eintragen("In", {"addr"}, "Long", "Returns content of memory address inside I/O address range.", 0)
      Struktur.SubFunktion_eintragen("Out", {"addr", "value"}, "", "Writes value to memory address inside I/O address range." & vbCr & "value: value to write", 0)

      'Special Parameters
      Struktur.Dim_eintragen("ProcessDelay", "Long")

      ' The TiCo versions of Max_Long and Min_Long have no trailing "#C;..." line, unlike the
      ' versions registered for T9 and up.
      Struktur.SubFunktion_eintragen("Max_Long", {"value1", "value2"}, "Long", "Returns larger value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)", 0)
      Struktur.SubFunktion_eintragen("Min_Long", {"value1", "value2"}, "Long", "Returns smaller value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)", 0)

    Else

      '###################### !!!!!!!!!TiCo ##########################
      '###################### Keine TiCo Systeme ##########################

      '###################### Allgemein ##########################
      _Struktur.SubFunktion_eintragen("Dec", {"value"}, "", "Decrements value ( value = value - 1)." & vbCr & "value: Integer (Long)" & vbCr _
 & "#C;Ignore", 0)
      ' Most entries in this branch end with a separate "#C;..." line after the description; most
      ' TiCo entries above have none.
      _Struktur.SubFunktion_eintragen("Inc", {"value"}, "", "Increments value (value = value + 1)." & vbCr & "value: Integer (Long)" & vbCr _
      & "#C;Ignore", 0)

      '###################### Fremde System ##########################
      If (CInt(System) <= CInt(eSystem.T8)) Then
        ' Abs is registered twice under one name, once returning Long and once Float, here with
        ' empty descriptions.
        _Struktur.SubFunktion_eintragen("Abs", {"value"}, "Long", "", 0)
        _Struktur.SubFunktion_eintragen("Abs", {"value"}, "Float", "", 0)
        _Struktur.SubFunktion_eintragen("Wait", {"value"}, "Long", "", 0)
      End If

      '###################### Neuere System ##########################
      If CInt(System) >= CInt(eSystem.T11) Then
        _Struktur.SubFunktion_eintragen("Abs", {"value"}, "Long", vbCr _
 & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Abs", {"value"}, "Float", vbCr _
  & "#C;Ignore", 0)
        '######## Bislang immer ######
        _Struktur.SubFunktion_eintragen("Process_Compile_Date", {""}, "Long", "Returns the date when the process was compiled." & vbCr _
   & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Process_Compile_Time", {""}, "Long", "Returns the time when the process was compiled." & vbCr _
  & "#C;Ignore", 0)

        ' IO_Sleep is registered only for Gold_T11, T121 and Gold_T12.
        If System = eSystem.Gold_T11 Or System = eSystem.T121 Or System = eSystem.Gold_T12 Then
          _Struktur.SubFunktion_eintragen("IO_Sleep", {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr _
    & "value: number of 10ns loops (12...n; even only", 0)
        End If

        If System = eSystem.Pro_T11 Or System = eSystem.Pro_T12 Then
          ' P1_Sleep and P2_Sleep are registered only for the two Pro systems.
          _Struktur.SubFunktion_eintragen("P1_Sleep", {"value"}, "", "Performs For-Next loop to let Pro I bus wait for a certain time." & vbCr _
    & "value: number (7(const.) or 9(var.) ...715827879) of 10ns loops", 0)
          _Struktur.SubFunktion_eintragen("P2_Sleep", {"value"}, "", "Performs For-Next loop to let Pro II bus wait for a certain time." & vbCr _
    & "value: number (14...715827878; even only) of 10ns loops", 0)
        End If

        ' The three T12-family systems get the 32- and 64-bit bit-order casts, AbsI64,
        ' Debug_Lost_Events and the read-only User_Version.
        If System = eSystem.Pro_T12 Or System = eSystem.T121 Or System = eSystem.Gold_T12 Then
          _Struktur.SubFunktion_eintragen("Cast_Float32ToLong", {"var"}, "Long", "Casts Float to Long by preserving bit order." & vbCr & "var: Float value to cast" & vbCr _
            & "#C;Ignore", 0)
          _Struktur.SubFunktion_eintragen("Cast_LongToFloat32", {"var"}, "Float", "Casts Long to Float by preserving bit order." & vbCr & "var: integer (Long) value to cast" & vbCr _
            & "#C;Ignore", 0)

          ' This goes through the Struktur property rather than _Struktur; under the condition
          ' noted at the TiCo branch, both refer to the same instance.
          Struktur.SubFunktion_eintragen("AbsI64", {"value"}, "Int64", "Returns absolute value." & vbCr _
            & "#C;Ignore", 0)

          _Struktur.SubFunktion_eintragen("cast_float64toint64", {"var"}, "Int64", "Casts Float to Int64 by preserving bit order." & vbCr & "var: Float value to cast" & vbCr _
            & "#C;Ignore", 0)
          _Struktur.SubFunktion_eintragen("cast_int64tofloat64", {"var"}, "Float", "Casts Int64 to Float by preserving bit order." & vbCr & "var: Int64 value to cast" & vbCr _
            & "#C;Ignore", 0)

          _Struktur.SubFunktion_eintragen("Debug_Lost_Events", {""}, "Long", "Returns the number of lost event signals." & vbCr _
            & "#C;Ignore", 0)

          ' Dim_eintragen registers a variable name with a type text; "(readonly)" is part of that
          ' text.
          _Struktur.Dim_eintragen("User_Version", "Long (readonly)")
        End If
        '############################

        _Struktur.SubFunktion_eintragen("CPU_Sleep", {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr _
  & "value: number (9...715827879) of 10ns loops", 0)

        ' The parameter names contain brackets, and the description uses "+"-indented lines and
        ' <b>...</b> markers, the same tag syntax that CodierenHTML converts to bold code 18.
        _Struktur.SubFunktion_eintragen("MemCpy", {"source[src_index]", "destination[dest_index]", "count"}, "", "Copies consecutive elements from source array to destination array." & vbCr _
  & "source[src_index]:" & vbCr _
  & "+     <b>source:</b> name of source array" & vbCr _
  & "+     <b>src_index:</b> index of 1st element in source array to copy" & vbCr _
  & "destination[dest_index]:" & vbCr _
  & "+     <b>destination:</b> name of destination array" & vbCr _
  & "+     <b>dest_index:</b> index of 1st element in destination array" & vbCr _
  & "count: number of elements to copy" & vbCr _
  & "#C;Ignore", 0)

        ' This trailer carries an extra Finish field, matching the note that the instruction is
        ' valid only in the Finish section.
        _Struktur.SubFunktion_eintragen("Restart_Process", {""}, "", "Restarts process execution." & vbCr & "+Instruction is valid only in Finish section of process" & vbCr & "#C;Finish;Ignore;", 0)

        ' Start_Process_Delayed is registered at most once per system, and the three texts differ
        ' only in the clock period. T11 and Gold_T12 get none.
        If System = eSystem.Pro_T11 Or System = eSystem.Gold_T11 Then
          _Struktur.SubFunktion_eintragen("Start_Process_Delayed", {"process_no", "delay"}, "", "Starts process delayed." & vbCr & "process_no: number of process (1...10)" & vbCr & "delay: number of clock cycles (1/300MHz=3.333ns)", 0)
        End If
        If System = eSystem.Pro_T12 Then
          _Struktur.SubFunktion_eintragen("Start_Process_Delayed", {"process_no", "delay"}, "", "Starts process delayed." & vbCr & "process_no: number of process (1...10)" & vbCr & "delay: number of clock cycles (1/1000MHz=1.00ns)", 0)
        End If
        If System = eSystem.T121 Then
          _Struktur.SubFunktion_eintragen("Start_Process_Delayed", {"process_no", "delay"}, "", "Starts process delayed." & vbCr & "process_no: number of process (1...10)" & vbCr & "delay: number of clock cycles (1/666.66MHz=1.50ns)", 0)
        End If

      End If

      '###################### Float System ##########################
      If CInt(System) >= CInt(eSystem.T9) Then
        ' Values 4 and up reach this block: T9, T10 and every system of the newer group.
        _Struktur.SubFunktion_eintragen("AbsF", {"value"}, "Float", "Returns absolute value of Float." & vbCr _
      & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("AbsI", {"value"}, "Long", "Returns absolute value of integer (Long)." & vbCr _
      & "#C;Ignore", 0)

        _Struktur.SubFunktion_eintragen("ASC", {"string"}, "Long", "Returns ASCII number of 1st character in String." & vbCr _
      & "#C;Ignore", 0)

        ' Pro_T12 and T121 skip these two casts, but Gold_T12 keeps them, so it has both
        ' Cast_FloatToLong and Cast_Float32ToLong.
        If Not (System = eSystem.Pro_T12 Or System = eSystem.T121) Then
          'Bit order
          _Struktur.SubFunktion_eintragen("Cast_FloatToLong", {"var"}, "Long", "Casts Float to Long by preserving bit order." & vbCr & "var: Float value to cast", 0)
          _Struktur.SubFunktion_eintragen("Cast_LongToFloat", {"var"}, "Float", "Casts Long to Float by preserving bit order." & vbCr & "var: integer (Long) value to cast", 0)
        End If

        _Struktur.SubFunktion_eintragen("LN", {"value"}, "Float", "Calculates natural logarithm." & vbCr & "value: 0 < value < oo" & vbCr _
      & "#C;Ignore", 0)

        'Transputer
        If CInt(System) < CInt(eSystem.T11) Then
          ' Only T9 and T10 reach this line (>= T9 and < T11); the newer group gets CPU_Sleep
          ' above instead.
          _Struktur.SubFunktion_eintragen("Sleep", {"value"}, "", "Performs For-Next loop to let CPU wait for a certain time." & vbCr & "value: number of 100ns loops", 0)
        End If
        _Struktur.SubFunktion_eintragen("Reset_Event", {""}, "", "Clears all pending events of external triggered process." & vbCr & "recommended use: as last instruction in Init section" & vbCr _
     & "#C;Ignore", 0)

        Struktur.SubFunktion_eintragen("Max_Long", {"value1", "value2"}, "Long", "Returns larger value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)" & vbCr _
       & "#C;Ignore", 0)
        Struktur.SubFunktion_eintragen("Min_Long", {"value1", "value2"}, "Long", "Returns smaller value of two integers (Long)." & vbCr & "value1: integer value (Long)" & vbCr & "value2: integer value (Long)" & vbCr _
         & "#C;Ignore", 0)
        Struktur.SubFunktion_eintragen("Max_Float", {"value1", "value2"}, "Float", "Returns larger value of two Floats." & vbCr & "value1: float value" & vbCr & "value2: float value" & vbCr _
       & "#C;Ignore", 0)
        Struktur.SubFunktion_eintragen("Min_Float", {"value1", "value2"}, "Float", "Returns smaller value of two Floats." & vbCr & "value1: float value" & vbCr & "value2: float value" & vbCr _
         & "#C;Ignore", 0)
        Struktur.SubFunktion_eintragen("Round", {"value"}, "Long", "Returns the rounded value of a Float." & vbCr & "value: float value" & vbCr _
       & "#C;Ignore", 0)
      End If

      '###################### Trig System ##########################
      If CInt(System) >= CInt(eSystem.T5) Then
        ' Every system except T2 and T4 gets the trigonometric and exponential functions.
        _Struktur.SubFunktion_eintragen("ArcCos", {"value"}, "Float", "Returns the arcus cosine of argument." & vbCr & "value: argument [radian]" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("ArcSin", {"value"}, "Float", "Returns the arcus sine of argument." & vbCr & "value: argument [radian]" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("ArcTan", {"value"}, "Float", "Returns the arcus tangent of argument." & vbCr & "value: argument [radian]" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Cos", {"angle"}, "Float", "Returns the cosine of argument." & vbCr & "angle: argument [radian]" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Exp", {"value"}, "Float", "Returns exponential value of argument to base e." & vbCr & "value: -oo < argument < oo" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Log", {"value"}, "Float", "Returns logarithm to basis 10 of argument." & vbCr & "value: 0 < argument < oo" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Sin", {"angle"}, "Float", "Returns sine of the argument." & vbCr & "angle: argument [radian]" & vbCr _
  & "#C;Ignore", 0)
        _Struktur.SubFunktion_eintragen("Tan", {"angle"}, "Float", "Returns tangent of the argument." & vbCr & "angle: argument [radian]" & vbCr _
  & "#C;Ignore", 0)
      End If

      '###################### alle Systeme ##########################
      _Struktur.SubFunktion_eintragen("Activate_PC", {""}, "", "Sets flag to be polled from PC for notification purposes." & vbCr _
  & "#C;Ignore", 0)
      ' From here on, every non-TiCo system gets the same entries.
      _Struktur.SubFunktion_eintragen("FIFO_Clear", {"array_no"}, "", "Initializes FIFO pointers (WR & RD)." & vbCr & "array_no: number of FIFO array", 0)

      _Struktur.SubFunktion_eintragen("FIFO_Empty", {"array_no"}, "Long", "Determines number of empty elements in FIFO array." & vbCr & "array_no: number of FIFO array", 0)
      _Struktur.SubFunktion_eintragen("FIFO_Full", {"array_no"}, "Long", "Determines number of used elements in FIFO array." & vbCr & "array_no: number of FIFO array", 0)

      _Struktur.SubFunktion_eintragen("Not", {"value"}, "Long", "Performs binary bit inversion." & vbCr & "value: argument to invert" & vbCr _
   & "#C;Ignore", 0)

      _Struktur.SubFunktion_eintragen("Peek", {"address"}, "Long", "Reads content at the specified address." & vbCr & "address: 32-bit address to read from" & vbCr _
  & "#C;Ignore", 0)
      _Struktur.SubFunktion_eintragen("Poke", {"address", "value"}, "", "Writes content to the specified address." & vbCr & "address: 32-bit address to write to" & vbCr _
  & "#C;Ignore", 0)
      _Struktur.SubFunktion_eintragen("Read_Timer", {""}, "Long", "Returns current 32-bit value of internal system timers.", 0)

      _Struktur.SubFunktion_eintragen("Start_Process", {"process_no"}, "", "Starts process." & vbCr & "process_no: process number (1...10) to start", 0)
      _Struktur.SubFunktion_eintragen("Stop_Process", {"process_no"}, "", "Stops process." & vbCr & "process_no: process number (1...10) to stop", 0)

      _Struktur.SubFunktion_eintragen("Shift_Left", {"value", "no"}, "Long", "Logical shift left of integer (Long) value." & vbCr & "value: value to shift" & vbCr & "no: number of bits to shift" & vbCr _
   & "#C;Ignore", 0)
      _Struktur.SubFunktion_eintragen("Shift_Right", {"value", "no"}, "Long", "Logical shift right of integer (Long) value." & vbCr & "value: value to shift" & vbCr & "no: number of bits to shift" & vbCr _
      & "#C;Ignore", 0)

      ' The return type "Long/Float" is passed as a single text.
      _Struktur.SubFunktion_eintragen("Sqrt", {"value"}, "Long/Float", "Returns square root of argument." & vbCr & "value: 0 <= argument < oo" & vbCr _
      & "#C;Ignore", 0)

      'System
      _Struktur.Dim_eintragen("Process1_Running", "Long (readonly)")
      ' One read-only running flag per process number, 1 to 10, matching the process_no range
      ' given for Start_Process.
      _Struktur.Dim_eintragen("Process2_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process3_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process4_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process5_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process6_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process7_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process8_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process9_Running", "Long (readonly)")
      _Struktur.Dim_eintragen("Process10_Running", "Long (readonly)")

      ' ProcessDelay is registered in both branches, so TiCo and non-TiCo systems all have it.
      _Struktur.Dim_eintragen("ProcessDelay", "Long")
    End If

  End Sub


End Class

#End Region

#Region "ADwinToolTipInfo"
''' <summary>
''' Every encoder and Anhaengen keep ColorData exactly as long as Text, one code per character. The
''' codes used here are 0 for plain, 18 for bold, and -1 as a temporary mark inside CodierenHTML for
''' characters to drop.
''' </summary>
Public Class ADwinToolTipInfo
  ''' <summary>
  ''' Selects the encoder the constructor calls; Leer leaves the object empty.
  ''' </summary>
  Public Enum eTyp
    HTML
    Parser
    Text
    TextFett
    Leer
  End Enum
  '#######################################################################################################################
  Public Text As String
  Public ColorData() As Short

  ''' <summary>
  ''' A shared prefix put in front of the text on every encoded construction, including the line
  ''' break appended by NeueZeile.
  ''' </summary>
  Public Shared Einrueckung As String = ""

  '#######################################################################################################################
  Public Sub ArrayAnhaengen(ByVal A() As Short)
    Dim Anzahl1 As Integer
    Dim Anzahl2 As Integer

    ' ColorData must not be Nothing; the constructor starts it as an empty array so the first
    ' append works. Example: 3 existing codes plus 2 new give 5 elements, with the new ones copied
    ' from index 3.
    Anzahl1 = ColorData.GetLength(0)
    Anzahl2 = A.GetLength(0)

    ReDim Preserve ColorData(Anzahl1 + Anzahl2 - 1)

    A.CopyTo(ColorData, Anzahl1)
  End Sub

  '#######################################################################################################################

  Public Sub CodierenParser(ByVal s As String, ByVal P As AdwinParser)
    ' Sized to the text so that ParseText can fill one code per character.
    Dim ColorDataAlt(0 To s.Length - 1) As Short
    Dim CAlt As Boolean = P._BenutzeCustomDraw


    ' Custom drawing is off while the parser fills the codes, then restored, so the parser's own
    ' setting is unchanged afterwards.
    P._BenutzeCustomDraw = False
    P.ParseText(0, 0, s, ColorDataAlt)
    P._BenutzeCustomDraw = CAlt

    ColorData = ColorDataAlt
    Text = s
  End Sub

  '#######################################################################################################################

  Public Sub CodierenHTML(ByRef s As String)
    'Syntax:
    '<b>....</b>(Blaue Überschrift)

    Dim StartIndex As Integer
    Dim EndIndex As Integer
    Dim Z As Integer
    Dim ColorDataAlt() As Short
    Dim ColorDataNeu() As Short
    Dim i As Integer
    Dim j As Integer


    ' Three passes: mark codes on the tagged text, remove the tags and drop the -1 marks, then
    ' clear the codes after the first line break.
    Z = 0
    ReDim ColorDataAlt(0 To s.Length - 1)
    For i = 0 To s.Length - 1
      ColorDataAlt(i) = 0
    Next

    '.................................................................
    Do
      ' EndIndex is searched from Z, not from StartIndex. The loop stops at the first missing tag,
      ' or when a "</b>" comes before the next "<b>".
      StartIndex = s.IndexOf("<b>", Z)
      If StartIndex = -1 Then Exit Do
      EndIndex = s.IndexOf("</b>", Z)
      If EndIndex = -1 Then Exit Do
      If StartIndex > EndIndex Then Exit Do

      ' "<b>" is 3 characters and "</b>" is 4; each tag character gets -1 so it is dropped later,
      ' and the text between the tags gets bold code 18.
      For j = StartIndex To StartIndex + 2 'den Start
        ColorDataAlt(j) = -1
      Next

      For j = StartIndex + 3 To EndIndex - 1 '<b>'s aus der Liste werfen
        ColorDataAlt(j) = 18
      Next

      For j = EndIndex To EndIndex + 3 'das Ende
        ColorDataAlt(j) = -1
      Next

      Z = EndIndex + 4
    Loop

    '.................................................................
    Z = 0
    Do
      StartIndex = s.IndexOf("<br>", Z)
      If StartIndex = -1 Then Exit Do

      ' "<br>" (4 characters) becomes vbCrLf (2 characters), so the first two positions keep code
      ' 0 for CR and LF and the last two are marked -1.
      ColorDataAlt(StartIndex) = 0
      ColorDataAlt(StartIndex + 1) = 0
      ColorDataAlt(StartIndex + 2) = -1 '_Leer
      ColorDataAlt(StartIndex + 3) = -1 '_Leer

      Z = StartIndex + 4
    Loop

    s = s.Replace("<b>", "")
    s = s.Replace("</b>", "")
    s = s.Replace("<br>", vbCrLf)

    ' Each -1 matches one character removed by the Replace calls, so the remaining codes fill
    ' ColorDataNeu exactly. Example: "<b>Dec</b><br>text" gives codes -1 x3, 18 x3, -1 x4, 0, 0,
    ' -1, -1, 0 x4. After compression this is "Dec" CrLf "text" with codes 18, 18, 18 and six
    ' zeros.
    ReDim ColorDataNeu(0 To s.Length - 1)

    Z = 0
    For Each i In ColorDataAlt
      If i <> -1 Then
        ColorDataNeu(Z) = i
        Z += 1
      End If
    Next

    ' Only the first line keeps its bold codes: after the first CR every code except 13 is reset
    ' to 0. In the example the CR is at index 3, so indices 4 to 8 are cleared.
    Z = s.IndexOf(vbCrLf)
    If Z > -1 Then
      For i = Z + 1 To s.Length - 1
        If ColorDataNeu(i) <> 13 Then
          ColorDataNeu(i) = 0
        End If
      Next
    End If

    ' s is ByRef, but the constructor passes a concatenated expression, so the tag-free text
    ' reaches callers only through Text.
    ColorData = ColorDataNeu
    Text = s
  End Sub

  '#######################################################################################################################

  Public Sub CodierenText(ByRef s As String)
    Dim i As Integer
    ' Every character gets the plain code 0.
    Dim ColorDataNeu(0 To s.Length - 1) As Short

    For i = 0 To s.Length - 1
      ColorDataNeu(i) = 0
    Next
    ColorData = ColorDataNeu
    Text = s
  End Sub

  '#######################################################################################################################

  Public Sub CodierenTextFett(ByRef s As String)
    Dim i As Integer
    ' Every character gets the bold code 18.
    Dim ColorDataNeu(0 To s.Length - 1) As Short

    For i = 0 To s.Length - 1
      ColorDataNeu(i) = 18
    Next
    ColorData = ColorDataNeu
    Text = s
  End Sub

  '#######################################################################################################################
  Public Function AsToolTipString() As String
    Dim Ergebnis As String
    Dim i As Short

    ' An empty Text gives an empty string whatever ColorData holds, so Leer objects produce
    ' nothing.
    If Text = "" Then Return ""

    ' The result is ChrW(1), then the text, then each code as two digits, so the code part is
    ' twice as long as Text. Example: "ab" with codes 0 and 18 gives ChrW(1) & "ab0018".
    Ergebnis = ChrW(1) & Text
    For Each i In ColorData
      Ergebnis &= i.ToString("00")
    Next

    Return Ergebnis
  End Function

  '#######################################################################################################################

  Public Sub Anhaengen(ByVal ADTT As ADwinToolTipInfo)
    ' A Nothing argument is ignored. Text and codes are appended together, so the length rule
    ' holds.
    If Not ADTT Is Nothing Then
      Text &= ADTT.Text
      Me.ArrayAnhaengen(ADTT.ColorData)
    End If
  End Sub

  '#######################################################################################################################
  Public Sub New(ByVal s As String, ByVal Typ As eTyp, ByVal Parser As AdwinParser)
    ' The object starts empty; Leer and any unknown type leave it that way.
    Text = ""
    ReDim ColorData(-1)

    ' Tabs are expanded to two spaces before encoding, so each visible space gets its own code.
    s = s.Replace(vbTab, "  ")

    Select Case Typ
      Case ADwinToolTipInfo.eTyp.HTML
        CodierenHTML(ADwinToolTipInfo.Einrueckung & s)

      Case ADwinToolTipInfo.eTyp.Parser
        CodierenParser(ADwinToolTipInfo.Einrueckung & s, Parser)

      Case ADwinToolTipInfo.eTyp.Text
        CodierenText(ADwinToolTipInfo.Einrueckung & s)

      Case ADwinToolTipInfo.eTyp.TextFett
        CodierenTextFett(ADwinToolTipInfo.Einrueckung & s)

      Case ADwinToolTipInfo.eTyp.Leer
      Case Else

    End Select
  End Sub

  '#######################################################################################################################

  Public Sub NeueZeile()
    ' Appends CR and LF with code 0, preceded by Einrueckung when that prefix is set.
    Me.Anhaengen(New ADwinToolTipInfo(vbCrLf, eTyp.Text, Nothing))
  End Sub

End Class

#End Region

  ''' <summary>
  ''' Holds a line number together with a text.
  ''' </summary>
  Public Class ClassToDo
    Public Zeile As Integer
    Public Text As String
  Public Sub New(Zeile As Integer, Text As String)
    Me.Zeile = Zeile
    Me.Text = Text
  End Sub
End Class
End Namespace
