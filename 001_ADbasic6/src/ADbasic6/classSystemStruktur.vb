' Builds and caches, in shared state, the built-in routines and system variables that the editor
' offers for the selected system. The Struktur property rebuilds the cache whenever System differs
' from the system it was last built for. The constructor does the work: it replaces _Struktur and
' registers entries through SubFunktion_eintragen and Dim_eintragen. TiCo gets its own short list,
' while every other system gets a common set plus groups chosen by comparing System with eSystem
' values, so those comparisons depend on the order in which the enum is declared.
Namespace ADbasic6
Public Class classSystemStruktur

   ' Für platformübergreifenden Editor
   Private Shared _Struktur As ClassStruktur
   ''' <summary>
   ''' The system the editor currently targets. Assigning a different value makes the next read of
   ''' Struktur rebuild the cache.
   ''' </summary>
   Public Shared System As eSystem = eSystem.T9
   ''' <summary>
   ''' The system the cached structure was built for. The constructor sets it, and the getter
   ''' compares it with System.
   ''' </summary>
   Private Shared altSystem As eSystem = eSystem.T9

   ''' <summary>
   ''' Members without explicit values count up from 0, so T2=0 up to TiCo=9, then Pro_T12=11,
   ''' T121=12 and Gold_T12=13, leaving 10 unused. The constructor's &lt;, &lt;= and &gt;= tests
   ''' rely on this order: for example, System &gt;= T11 covers T11, Gold_T11, Pro_T11, TiCo and the
   ''' three T12 members.
   ''' </summary>
   Public Enum eSystem
      T2
      T4
      T5
      T8
      T9
      T10
      T11
      Gold_T11
      Pro_T11
      TiCo
      Pro_T12 = 11
      T121 = 12
      Gold_T12 = 13
   End Enum

   Public Shared ReadOnly Property Struktur() As ClassStruktur
      Get
         ' Rebuilds on first use or after System has changed. For example, if the cache was built
         ' for T9 and System is now Pro_T12, the test is true and the structure is rebuilt for
         ' Pro_T12. Or evaluates both operands.
         If _Struktur Is Nothing Or System <> altSystem Then
            ' The new instance is not kept; only its constructor's effect on _Struktur and
            ' altSystem matters.
            Dim neuesSystem As New classSystemStruktur(System)
         End If
         Return _Struktur
      End Get
   End Property

   ''' <summary>
   ''' Rebuilds the shared cache for the given system. Inside this method the parameter hides the
   ''' shared System field.
   ''' </summary>
   Public Sub New(ByVal System As eSystem)
      ' Set first, so that the Struktur reads further down find the cache current and return the
      ' new object. This holds only while the shared System equals this argument, as it does when
      ' the getter starts the build.
      altSystem = System

      _Struktur = New ClassStruktur
      _Struktur.Filename = "System"
      ' A shared flag on the entry class, switched on before any entry below is registered.
      ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
      _Struktur.isSystemInclude = True

      ' TiCo takes only this branch. It gets its own Dec, Inc, shift, timer, ring-buffer and I/O
      ' entries, plus ProcessDelay, but none of the common entries or Process*_Running variables
      ' from the Else branch.
      If System = eSystem.TiCo Then
         ' The TiCo entries are registered through the Struktur property instead of _Struktur.
         ' Under the condition described above, both refer to the same new object.
         Struktur.SubFunktion_eintragen("Dec", New String() {"value"}, "", _
             "Decrements value (value = value - 1)", 0)
         Struktur.SubFunktion_eintragen("Inc", New String() {"value"}, "", _
             "Increments value (value = value + 1)", 0)
         Struktur.SubFunktion_eintragen("Shift_Left", New String() {"value", "no"}, "Long", _
             "Logical shift left." & vbCr & _
             "value: value to shift" & vbCr & _
             "no: number of bit positions", 0)
         Struktur.SubFunktion_eintragen("Shift_Right", New String() {"value", "no"}, "Long", _
             "Logical shift right." & vbCr & _
             "value: value to shift" & vbCr & _
             "no: number of bit positions", 0)
         Struktur.SubFunktion_eintragen("AbsI", New String() {"value"}, "Long", _
             "Returns absolute value.", 0)
         Struktur.SubFunktion_eintragen("Not", New String() {"value"}, "Long", _
             "Returns binary invers.", 0)
         ' Routines that take no arguments get a parameter array holding one empty name; the same
         ' pattern is used later for Process_Compile_Date, Reset_Event and Activate_PC.
         Struktur.SubFunktion_eintragen("Read_Timer", New String() {""}, "Long", _
             "Returns current 32-bit timer value (20ns increments).", 0)
         Struktur.SubFunktion_eintragen("Sleep", New String() {"value"}, "", _
             "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
             "value: number of 100ns loops", 0)

         Struktur.SubFunktion_eintragen("NOPs", New String() {"value"}, "", _
             "Inserts N_o OP_eration instruction(s) - waits one TiCo clock cycle." & vbCr & _
             "value: number of sequential NOP instructions (0 < value)", 0)
         Struktur.SubFunktion_eintragen("RingBuffer_Empty", New String() {"array_no", "par_x"}, "Long", _
             "Returns number of free elements in TiCo ring buffer." & vbCr & _
             "array_no: number of TiCo write ring buffer" & vbCr & _
             "par_x: global parameter which holds copy of ring buffer read pointer", 0)
         Struktur.SubFunktion_eintragen("RingBuffer_Full", New String() {"array_no", "par_x"}, "Long", _
             "Returns number of used elements in TiCo read ring buffer." & vbCr & _
             "array_no: number of TiCo read ring buffer" & vbCr & _
             "par_x: global parameter which holds copy of ring buffer write pointer", 0)
         Struktur.SubFunktion_eintragen("Refresh_RingBuffer", New String() {"array_no"}, "", _
             "Refreshes cache of TiCo read ring buffer if allocated in DRAM (DX)." & vbCr & _
             "array_no: number of read ring buffer", 0)
         Struktur.SubFunktion_eintragen("RingBuffer_Clear", New String() {"array_no", "par_x"}, "", _
             "Initializes read pointer of TiCo read ring buffer." & vbCr & _
             "array_no: number of read ring buffer" & vbCr & _
             "par_x: global parameter which holds copy of ring buffer pointer", 0)
         Struktur.SubFunktion_eintragen("In", New String() {"addr"}, "Long", _
             "Returns content of memory address inside I/O address range.", 0)
         Struktur.SubFunktion_eintragen("Out", New String() {"addr", "value"}, "", _
           "Writes value to memory address inside I/O address range." & vbCr & _
             "value: value to write", 0)

         ' ProcessDelay is declared in both branches, so every system has it.
         Struktur.Dim_eintragen("ProcessDelay", "Long")


         Struktur.SubFunktion_eintragen("Max_Long", New String() {"value1", "value2"}, "Long", _
              "Returns larger value of two integers (Long)." & vbCr & _
              "value1: integer value (Long)" & vbCr & _
              "value2: integer value (Long)", 0)
         Struktur.SubFunktion_eintragen("Min_Long", New String() {"value1", "value2"}, "Long", _
             "Returns smaller value of two integers (Long)." & vbCr & _
             "value1: integer value (Long)" & vbCr & _
             "value2: integer value (Long)", 0)
      Else
         ' Every system except TiCo comes through here. Each gets Dec and Inc, the common block at
         ' the end, and the groups below that are chosen by comparing System with the enum order.
         _Struktur.SubFunktion_eintragen("Dec", New String() {"value"}, "", _
          "Decrements value ( value = value - 1)." & vbCr & _
          "value: Integer (Long)" & vbCr & _
          "#C;Ignore", 0)
         _Struktur.SubFunktion_eintragen("Inc", New String() {"value"}, "", _
             "Increments value (value = value + 1)." & vbCr & _
             "value: Integer (Long)" & vbCr & _
             "#C;Ignore", 0)

         ' Applies to T2, T4, T5 and T8 only. Abs is registered twice, once with a Long result and
         ' once with a Float result, and these systems also get Wait. T9 and T10 pass neither this
         ' test nor the next one, so they get AbsF and AbsI further down but no Abs.
         If System <= eSystem.T8 Then
            _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Long", "", 0)
            _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Float", "", 0)
            _Struktur.SubFunktion_eintragen("Wait", New String() {"value"}, "Long", "", 0)
         End If

         ' Applies to T11, Gold_T11, Pro_T11, Pro_T12, T121 and Gold_T12. TiCo also compares
         ' greater here, but it never reaches this branch.
         If System >= eSystem.T11 Then
            _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Long", vbCr & "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Abs", New String() {"value"}, "Float", vbCr & "#C;Ignore", 0)

            _Struktur.SubFunktion_eintragen("Process_Compile_Date", New String() {""}, "Long", _
                 "Returns the date when the process was compiled." & vbCr & _
                 "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Process_Compile_Time", New String() {""}, "Long", _
                 "Returns the time when the process was compiled." & vbCr & _
                 "#C;Ignore", 0)

            ' IO_Sleep is registered for Gold_T11, T121 and Gold_T12.
            If System = eSystem.Gold_T11 Or System = eSystem.T121 Or System = eSystem.Gold_T12 Then
               _Struktur.SubFunktion_eintragen("IO_Sleep", New String() {"value"}, "", _
               "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
               "value: number of 10ns loops (12...n; even only", 0)
            End If

            ' P1_Sleep and P2_Sleep are registered for Pro_T11 and Pro_T12 only.
            If System = eSystem.Pro_T11 Or System = eSystem.Pro_T12 Then
               _Struktur.SubFunktion_eintragen("P1_Sleep", New String() {"value"}, "", _
               "Performs For-Next loop to let Pro I bus wait for a certain time." & vbCr & _
               "value: number (7(const.) or 9(var.) ...715827879) of 10ns loops", 0)
               _Struktur.SubFunktion_eintragen("P2_Sleep", New String() {"value"}, "", _
               "Performs For-Next loop to let Pro II bus wait for a certain time." & vbCr & _
               "value: number (14...715827878; even only) of 10ns loops", 0)
            End If

            ' The three T12 systems get the Float32 and 64-bit cast routines, AbsI64,
            ' Debug_Lost_Events and the read-only User_Version. AbsI64 is registered through
            ' Struktur, which is the same object under the condition described above.
            If System = eSystem.Pro_T12 Or System = eSystem.T121 Or System = eSystem.Gold_T12 Then
               _Struktur.SubFunktion_eintragen("Cast_Float32ToLong", New String() {"var"}, "Long", _
                    "Casts Float to Long by preserving bit order." & vbCr & _
                    "var: Float value to cast" & vbCr & _
                    "#C;Ignore", 0)
               _Struktur.SubFunktion_eintragen("Cast_LongToFloat32", New String() {"var"}, "Float", _
                    "Casts Long to Float by preserving bit order." & vbCr & _
                    "var: integer (Long) value to cast" & vbCr & _
                    "#C;Ignore", 0)
               Struktur.SubFunktion_eintragen("AbsI64", New String() {"value"}, "Int64", _
                    "Returns absolute value." & vbCr & _
                    "#C;Ignore", 0)
               _Struktur.SubFunktion_eintragen("cast_float64toint64", New String() {"var"}, "Int64", _
                     "Casts Float to Int64 by preserving bit order." & vbCr & _
                     "var: Float value to cast" & vbCr & _
                     "#C;Ignore", 0)
               _Struktur.SubFunktion_eintragen("cast_int64tofloat64", New String() {"var"}, "Float", _
                    "Casts Int64 to Float by preserving bit order." & vbCr & _
                    "var: Int64 value to cast" & vbCr & _
                    "#C;Ignore", 0)
               _Struktur.SubFunktion_eintragen("Debug_Lost_Events", New String() {""}, "Long", _
                    "Returns the number of lost event signals." & vbCr & _
                    "#C;Ignore", 0)

               _Struktur.Dim_eintragen("User_Version", "Long (readonly)")

            End If
            ' MemCpy and Restart_Process are registered for every system from T11 on. The MemCpy
            ' description contains <b> tags and lines that begin with "+".
            _Struktur.SubFunktion_eintragen("MemCpy", New String() {"source[src_index]", "destination[dest_index]", "count"}, "", _
             "Copies consecutive elements from source array to destination array." & vbCr & _
             "source[src_index]:" & vbCr & _
             "+     <b>source:</b> name of source array" & vbCr & _
             "+     <b>src_index:</b> index of 1st element in source array to copy" & vbCr & _
             "destination[dest_index]:" & vbCr & _
             "+     <b>destination:</b> name of destination array" & vbCr & _
             "+     <b>dest_index:</b> index of 1st element in destination array" & vbCr & _
             "count: number of elements to copy" & vbCr & _
             "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Restart_Process", New String() {""}, "", _
                "Restarts process execution." & vbCr & _
                "+Instruction is valid only in Finish section of process" & vbCr & _
                "#C;Finish;Ignore;", 0)
            ' CPU_Sleep and Start_Process_Delayed come in four blocks with non-overlapping
            ' conditions, which differ only in the value range and clock period in their
            ' descriptions. Plain T11 matches none of the four, so it gets neither routine.
            If System = eSystem.Pro_T11 Or System = eSystem.Gold_T11 Then

               _Struktur.SubFunktion_eintragen("CPU_Sleep", New String() {"value"}, "", _
                    "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
                    "value: number (9...715827879) of 10ns loops", 0)

               _Struktur.SubFunktion_eintragen("Start_Process_Delayed", New String() {"process_no", "delay"}, "", _
                  "Starts process delayed." & vbCr & _
                  "process_no: number of process (1...10)" & vbCr & _
                  "delay: number of clock cycles (1/300MHz=3.333ns)", 0)
            End If

            If System = eSystem.Pro_T12 Then

               _Struktur.SubFunktion_eintragen("CPU_Sleep", New String() {"value"}, "", _
                    "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
                    "value: number (9...214748364) of 10ns loops", 0)

               _Struktur.SubFunktion_eintragen("Start_Process_Delayed", New String() {"process_no", "delay"}, "", _
                 "Starts process delayed." & vbCr & _
                 "process_no: number of process (1...10)" & vbCr & _
                 "delay: number of clock cycles (1/1000MHz=1.00ns)", 0)
            End If

            If System = eSystem.T121 Then
               _Struktur.SubFunktion_eintragen("CPU_Sleep", New String() {"value"}, "", _
                   "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
                   "value: number (9...214748364) of 10ns loops", 0)

               _Struktur.SubFunktion_eintragen("Start_Process_Delayed", New String() {"process_no", "delay"}, "", _
               "Starts process delayed." & vbCr & _
               "process_no: number of process (1...10)" & vbCr & _
               "delay: number of clock cycles (1/666.66MHz=1.50ns)", 0)
            End If

            If System = eSystem.Gold_T12 Then
               _Struktur.SubFunktion_eintragen("CPU_Sleep", New String() {"value"}, "", _
                   "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
                   "value: number (9...214748364) of 10ns loops", 0)

               _Struktur.SubFunktion_eintragen("Start_Process_Delayed", New String() {"process_no", "delay"}, "", _
               "Starts process delayed." & vbCr & _
               "process_no: number of process (1...10)" & vbCr & _
               "delay: number of clock cycles (1/1000MHz=1.00ns)", 0)
            End If
         End If

         ' T9, T10 and the T11 and T12 systems get AbsF, AbsI, ASC, LN, Reset_Event, Round and the
         ' Min/Max routines.
         If System >= eSystem.T9 Then
            _Struktur.SubFunktion_eintragen("AbsF", New String() {"value"}, "Float", _
                            "Returns absolute value of Float." & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("AbsI", New String() {"value"}, "Long", _
                            "Returns absolute value of integer (Long)." & vbCr & _
                            "#C;Ignore", 0)

            _Struktur.SubFunktion_eintragen("ASC", New String() {"string"}, "Long", _
                            "Returns ASCII number of 1st character in String." & vbCr & _
                            "#C;Ignore", 0)
            ' Pro_T12 and T121 skip these two casts. Gold_T12 gets both these and the Float32
            ' casts registered above.
            If System <> eSystem.Pro_T12 And System <> eSystem.T121 Then
               _Struktur.SubFunktion_eintragen("Cast_FloatToLong", New String() {"var"}, "Long", _
                            "Casts Float to Long by preserving bit order." & vbCr & _
                            "var: Float value to cast", 0)
               _Struktur.SubFunktion_eintragen("Cast_LongToFloat", New String() {"var"}, "Float", _
                            "Casts Long to Float by preserving bit order." & vbCr & _
                            "var: integer (Long) value to cast", 0)

            End If
            _Struktur.SubFunktion_eintragen("LN", New String() {"value"}, "Float", _
                            "Calculates natural logarithm." & vbCr & _
                            "value: 0 < value < oo" & vbCr & _
                            "#C;Ignore", 0)

            ' Within this block the test holds only for T9 and T10, so no system from T11 on gets
            ' a Sleep entry.
            If System < eSystem.T11 Then
               _Struktur.SubFunktion_eintragen("Sleep", New String() {"value"}, "", _
               "Performs For-Next loop to let CPU wait for a certain time." & vbCr & _
               "value: number of 100ns loops", 0)
            End If

            _Struktur.SubFunktion_eintragen("Reset_Event", New String() {""}, "", _
                 "Clears all pending events of external triggered process." & vbCr & _
                 "recommended use: as last instruction in Init section" & vbCr & _
                 "#C;Ignore", 0)

            ' The Min/Max and Round entries are registered through Struktur, which is the same
            ' object as _Struktur under the condition described above.
            Struktur.SubFunktion_eintragen("Max_Long", New String() {"value1", "value2"}, "Long", _
                "Returns larger value of two integers (Long)." & vbCr & _
                "value1: integer value (Long)" & vbCr & _
                "value2: integer value (Long)" & vbCr & _
                "#C;Ignore", 0)

            Struktur.SubFunktion_eintragen("Min_Long", New String() {"value1", "value2"}, "Long", _
                 "Returns smaller value of two integers (Long)." & vbCr & _
                 "value1: integer value (Long)" & vbCr & _
                 "value2: integer value (Long)" & vbCr & _
                 "#C;Ignore", 0)

            Struktur.SubFunktion_eintragen("Max_Float", New String() {"value1", "value2"}, "Float", _
                  "Returns larger value of two Floats." & vbCr & _
                  "value1: float value" & vbCr & _
                  "value2: float value" & vbCr & _
                  "#C;Ignore", 0)

            Struktur.SubFunktion_eintragen("Min_Float", New String() {"value1", "value2"}, "Float", _
                 "Returns smaller value of two Floats." & vbCr & _
                 "value1: float value" & vbCr & _
                 "value2: float value" & vbCr & _
                 "#C;Ignore", 0)

            Struktur.SubFunktion_eintragen("Round", New String() {"value"}, "Long", _
                "Returns the rounded value of a Float." & vbCr & _
                "value: float value" & vbCr & _
                "#C;Ignore", 0)
         End If

         ' Trigonometric, exponential and logarithm routines go to T5, T8 and every system from T9
         ' on; T2 and T4 do not get them.
         If System >= eSystem.T5 Then
            _Struktur.SubFunktion_eintragen("ArcCos", New String() {"value"}, "Float", _
                            "Returns the arcus cosine of argument." & vbCr & _
                            "value: argument [radian]" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("ArcSin", New String() {"value"}, "Float", _
                            "Returns the arcus sine of argument." & vbCr & _
                            "value: argument [radian]" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("ArcTan", New String() {"value"}, "Float", _
                            "Returns the arcus tangent of argument." & vbCr & _
                            "value: argument [radian]" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Cos", New String() {"angle"}, "Float", _
                            "Returns the cosine of argument." & vbCr & _
                            "angle: argument [radian]" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Exp", New String() {"value"}, "Float", _
                            "Returns exponential value of argument to base e." & vbCr & _
                            "value: -oo < argument < oo" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Log", New String() {"value"}, "Float", _
                            "Returns logarithm to basis 10 of argument." & vbCr & _
                            "value: 0 < argument < oo" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Sin", New String() {"angle"}, "Float", _
                            "Returns sine of the argument." & vbCr & _
                            "angle: argument [radian]" & vbCr & _
                            "#C;Ignore", 0)
            _Struktur.SubFunktion_eintragen("Tan", New String() {"angle"}, "Float", _
                            "Returns tangent of the argument." & vbCr & _
                            "angle: argument [radian]" & vbCr & _
                            "#C;Ignore", 0)
         End If

         ' The entries from here on are common to every system except TiCo.
         _Struktur.SubFunktion_eintragen("Activate_PC", New String() {""}, "", _
                    "Sets flag to be polled from PC for notification purposes." & vbCr & _
                    "#C;Ignore", 0)
         _Struktur.SubFunktion_eintragen("FIFO_Clear", New String() {"array_no"}, "", _
                    "Initializes FIFO pointers (WR & RD)." & vbCr & _
                    "array_no: number of FIFO array", 0)
         _Struktur.SubFunktion_eintragen("FIFO_Empty", New String() {"array_no"}, "Long", _
                            "Determines number of empty elements in FIFO array." & vbCr & _
                            "array_no: number of FIFO array", 0)
         _Struktur.SubFunktion_eintragen("FIFO_Full", New String() {"array_no"}, "Long", _
                            "Determines number of used elements in FIFO array." & vbCr & _
                            "array_no: number of FIFO array", 0)
         _Struktur.SubFunktion_eintragen("Not", New String() {"value"}, "Long", _
                            "Performs binary bit inversion." & vbCr & _
                            "value: argument to invert" & vbCr & _
                            "#C;Ignore", 0)
         _Struktur.SubFunktion_eintragen("Peek", New String() {"address"}, "Long", _
                            "Reads content at the specified address." & vbCr & _
                            "address: 32-bit address to read from" & vbCr & _
                            "#C;Ignore", 0)
         _Struktur.SubFunktion_eintragen("Poke", New String() {"address", "value"}, "", _
                         "Writes content to the specified address." & vbCr & _
                         "address: 32-bit address to write to" & vbCr & _
                         "#C;Ignore", 0)
         _Struktur.SubFunktion_eintragen("Read_Timer", New String() {""}, "Long", _
                            "Returns current 32-bit value of internal system timers.", 0)
         _Struktur.SubFunktion_eintragen("Start_Process", New String() {"process_no"}, "", _
                         "Starts process." & vbCr & _
                         "process_no: process number (1...10) to start", 0)
         _Struktur.SubFunktion_eintragen("Stop_Process", New String() {"process_no"}, "", _
                         "Stops process." & vbCr & _
                         "process_no: process number (1...10) to stop", 0)
         _Struktur.SubFunktion_eintragen("Shift_Left", New String() {"value", "no"}, "Long", _
                         "Logical shift left of integer (Long) value." & vbCr & _
                         "value: value to shift" & vbCr & _
                         "no: number of bits to shift" & vbCr & _
                         "#C;Ignore", 0)
         _Struktur.SubFunktion_eintragen("Shift_Right", New String() {"value", "no"}, "Long", _
                         "Logical shift right of integer (Long) value." & vbCr & _
                         "value: value to shift" & vbCr & _
                         "no: number of bits to shift" & vbCr & _
                         "#C;Ignore", 0)
         ' The return type is free text, so a routine that works on both types can be shown as
         ' "Long/Float".
         _Struktur.SubFunktion_eintragen("Sqrt", New String() {"value"}, "Long/Float", _
                         "Returns square root of argument." & vbCr & _
                         "value: 0 <= argument < oo" & vbCr & _
                         "#C;Ignore", 0)
         ' One read-only status variable is declared for each process number 1 to 10, matching the
         ' process_no range given for Start_Process and Stop_Process.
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
         _Struktur.Dim_eintragen("ProcessDelay", "Long")
      End If

   End Sub
End Class
End Namespace
