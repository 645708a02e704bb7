#If Not DRIVER_DLL Then
Option Explicit On
#End If
Option Strict On

#Const CODE_ANALYSIS = True

Namespace Driver


#Region "Prozess"

    ''' <summary>Provides access to the real-time processes.</summary>
    ''' <remarks>Provides access to the real-time processes found in an AlreViaSystem instance.</remarks>
    ''' <seealso cref="AlreViaSystem.Processes">AlreViaSystem.Processes</seealso>
    Public Class ReadOnlyProcessList
        Inherits System.Collections.ObjectModel.ReadOnlyCollection(Of Process)

        ''' <summary>
        ''' The incoming processNumber is ignored and overwritten with the number derived from the
        ''' file name, so the caller learns which slot was loaded.
        ''' </summary>
        Public Overloads Sub Load(ByVal fileName As String, Optional ByRef processNumber As Integer = 1)
            processNumber = Tools.ProcessFilenameToProcessNumber(fileName)
            ' ReadOnlyCollection forwards its indexer to the wrapped OneBasedList, so this lookup
            ' is one-based and goes through the process number check.
            Me(processNumber).Load(fileName)
        End Sub

        Public Sub New(ByVal processList As OneBasedList(Of Process))
            MyBase.New(processList)
            _ProcessList = processList
        End Sub
        Private _ProcessList As OneBasedList(Of Process)
    End Class

    Public Class Process

#Region "Properties"

        ''' <summary>
        ''' Highest process number. Numbers 1 to 10 and 11 to 15 use different parameter slots.
        ''' </summary>
        Public Shared ReadOnly MaxIndex As Integer = 15

        <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <System.ComponentModel.Browsable(False)> _
        Public Property Delay() As Integer
            Get
                ' Processes below 11 and from 11 on keep their delay in separate parameter ranges.
                ' The getter and setter branches have to change together.
                If Me._ProcessNumber < 11 Then
                    Return Me._AlreViaSystem.PeekPar(-90 + Me._ProcessNumber)
                Else
                    Return Me._AlreViaSystem.PeekPar(4900 + Me._ProcessNumber)
                End If
            End Get
            Set(ByVal value As Integer)
                ' Zero or negative delays are rejected because ProcessInfo divides the tick rate
                ' by this value on T2, T4, T5 and T8.
                If value <= 0 Then
                    Throw New AlreViaSystemException("Delay must be positive.")
                End If
                If Me._ProcessNumber < 11 Then
                    Me._AlreViaSystem.PokePar(-90 + Me._ProcessNumber, value)
                Else
                    Me._AlreViaSystem.PokePar(4900 + Me._ProcessNumber, value)
                End If
            End Set
        End Property


        ''' <summary>Gets information on the process.</summary>
        ''' <remarks>Gets information on the process.</remarks>
        ''' <seealso cref="ProcessInfo">ProcessInfo</seealso>
        Public ReadOnly Property Info() As ProcessInfo
            Get
                ' The Unknown priority and trigger source are kept only on T2, T4, T5 and T8. The
                ' other processors read both from the processor.
                Return Me.Info(ProcessPriority.Unknown, ProcessTriggerSource.Unknown)
            End Get
        End Property

        ''' <summary>Gets information on the process with a given priority and triggering mode</summary>
        ''' <param name="priority">The ProcessPriority</param>
        ''' <param name="triggerSource">The ProcessTriggerSource</param>
        ''' <returns>the information obtained.</returns>
        ''' <remarks>Gets information on the process with a given priority and triggering mode.</remarks>
        ''' <seealso cref="ProcessInfo">ProcessInfo</seealso>
        ''' <seealso cref="ProcessTriggerSource">ProcessTriggerSource</seealso>
        ''' <seealso cref="ProcessTriggerSource">ProcessTriggerSource</seealso>
        Public ReadOnly Property Info(ByVal priority As ProcessPriority, ByVal triggerSource As ProcessTriggerSource) As ProcessInfo
            Get
                ' Each access builds a new snapshot from the processor, and the returned object
                ' does not refresh its properties.
                Return New ProcessInfo(Me._AlreViaSystem, Me._ProcessNumber, priority, triggerSource)
            End Get
        End Property

#End Region

#Region "Methods"

        Public Sub Clear()
            Dim processorStatus As Integer
            Me._AlreViaSystem.NativeMethods.ClearProcess(Me._ProcessNumber, processorStatus)
            If processorStatus <> 0 Then
                ' The process number is attached as exception data so callers can tell which
                ' process failed.
                Throw New AlreViaSystemException(processorStatus, Me.CreateExceptionData)
            End If
        End Sub

        Public Sub Start()
            Dim processorStatus As Integer
            Me._AlreViaSystem.NativeMethods.StartProcess(Me._ProcessNumber, processorStatus)
            If processorStatus <> 0 Then
                Throw New AlreViaSystemException(processorStatus, Me.CreateExceptionData)
            End If
        End Sub

        Public Sub [Stop]()
            Dim processorStatus As Integer
            Me._AlreViaSystem.NativeMethods.StopProcess(Me._ProcessNumber, processorStatus)
            If processorStatus <> 0 Then
                Throw New AlreViaSystemException(processorStatus, Me.CreateExceptionData)
            End If
        End Sub

        Public Sub Load(ByVal fileName As String)

            'If the filename is a relative path, try to locate the file
            If Not System.IO.Path.IsPathRooted(fileName) Then
                ' A relative name is tried as given first, then relative to the application
                ' startup folder. The second result is not checked here; File.Open runs before the
                ' number check and the native load and throws if the file cannot be read.
                If Not Tools.TestFile(fileName, fileName) Then
                    Tools.TestFile(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, fileName), fileName)
                End If
            End If

            'Try to open the file
            System.IO.File.Open(fileName, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read).Close()

            'Make sure the file can be loaded as the right process
            If Tools.ProcessFilenameToProcessNumber(fileName) <> Me._ProcessNumber Then
                ' The name's extension selects the process slot, so a file meant for another slot
                ' is refused before the processor is touched.
                Throw New AlreViaSystemException("The file name extension does not match the process number", Me.CreateExceptionData())
            End If

            'Load the file
            Dim processorStatus As Integer
            ' Only a file that exists, opens for reading and matches this process number reaches
            ' the native loader.
            Me._AlreViaSystem.NativeMethods.LoadProcess(fileName, 0, processorStatus)
            If processorStatus <> 0 Then
                Throw New AlreViaSystemException(processorStatus, Me.CreateExceptionData)
            End If
        End Sub

#End Region


#Region "Internal"


        Friend Sub New(ByVal AlreViaSystem As AlreViaSystem, ByVal processNumber As Integer)
            Me._AlreViaSystem = AlreViaSystem
            Me._ProcessNumber = processNumber
        End Sub

        Friend Function GetStatus() As ProcessStatus
            Dim StartAddress As Integer
            Dim SystemType As Integer
            Dim RamSize As Integer
            Dim Version As Integer
            Dim ProcessorStatus As Integer

            If Me._ProcessNumber < 11 Then
                StartAddress = Me._AlreViaSystem.PeekPar(-100 + Me._ProcessNumber)
            Else
                ' For processes from 11 on, the slot depends on the processor id and version, so
                ' both are queried first.
                Me._AlreViaSystem.NativeMethods.GetProcessorInfo(SystemType, RamSize, Version, ProcessorStatus)
                If ProcessorStatus <> 0 Then
                    Throw New AlreViaSystemException(ProcessorStatus)
                End If
                ' 1011 is the id that ProcessorInfo.Type maps to T11. With that id and a version
                ' of at most 3000000, the state sits one slot higher.
                If SystemType = 1011 And Version <= 3000000 Then
                    StartAddress = Me._AlreViaSystem.PeekPar(4890 + Me._ProcessNumber + 1)
                Else
                    StartAddress = Me._AlreViaSystem.PeekPar(4890 + Me._ProcessNumber)
                End If
            End If

            'Return the appropriate enumeration
            Select Case StartAddress
                ' 0 means stopped, 1 means running, and any other value is treated as a stop in
                ' progress. NotLoaded is never returned here; ProcessInfo decides that separately.
                Case 0
                    Return ProcessStatus.Stopped
                Case 1
                    Return ProcessStatus.Running
                Case Else
                    Return ProcessStatus.TryingToStop
            End Select
        End Function

#End Region


#Region "Fields"

        Private _AlreViaSystem As AlreViaSystem
        Private _ProcessNumber As Integer

#End Region


        ''' <summary>
        ''' A new table is built for each exception, holding a single "Process number" entry.
        ''' </summary>
        Private Function CreateExceptionData() As Hashtable
            Dim ht As New Hashtable
            ht.Add("Process number", Me._ProcessNumber)
            Return ht
        End Function

    End Class

    Public Class ProcessInfo

#Region "Properties"

        Private _AlreViaSystem As AlreViaSystem

        Private _Delay As ProcessDelay
        Private _Frequency As ProcessFrequency
        Private _TimingInfo As ProcessTimingInfo
        Private _ProcessNumber As Integer
        Private _DebugCode As Integer
        Private _LowPriorityLevel As Integer
        Private _LostEvents As Integer
        Private _StackSizeAddress As Integer 'Only used for T12
        Private _StartAddress As Integer
        Private _UsedStackSizeAddress As Integer 'Only used for T12

        Private _HasDebugInfo As Boolean
        Private _HasTimingInfo As Boolean
        Private _HasStackSizeInfo As Boolean 'Only used for T12

        Private _Priority As ProcessPriority
        Private _Status As ProcessStatus
        Private _TriggerSource As ProcessTriggerSource
        Private _ProcessorType As ProcessorType

        Public Enum GetUsedStackSizeStatus
            OK
            InvalidProcessor
            ProcessNotLoaded
            ProcessHasNoStackSizeInfo
            OtherRequestPending
            TimeoutExpired
            ProcessNeverStarted
            ' The same states under the names the IDE uses: a request that is sent and still
            ' waited for is InUse, another request still pending is Pending.
            ProcessNotDefined = ProcessNeverStarted
            CompiledProgramHasNoStackSizeInfo = ProcessHasNoStackSizeInfo
            ProcessNoLoaded = ProcessNotLoaded
            InUse = TimeoutExpired
            Pending = OtherRequestPending
        End Enum

#End Region

#Region "Methods"

        ''' <summary>
        ''' Parameter slot shared by all processes. It is nonzero while a used-stack-size request is
        ''' pending, and a request writes the process number into it.
        ''' </summary>
        Private Const GET_USED_STACK_SIZE_REQUEST_ADDRESS As Integer = 99

        ''' <summary>Gets the used stack size of the process once it has stopped running.</summary>
        ''' <param name="Timeout">How long will GetUsedStackSize wait for the process to stop running, as soon as the process stops the function will return immediately.</param>
        ''' <param name="StackSize">The used stack size.</param>
        ''' <param name="SendRequest">If set to false then GetUsedStackSize won't try to ask the process to stop,
        ''' this is useful if you want to monitor the use stack size of the process during running time and using the StopAfterPass() function.</param>
        ''' <param name="ForceOverwrite">If the system already has a GetUsedStackSize in progress (another thread is already using the function), then the function won't send the request again
        ''' only wait for the process to stop running. If you want to force overwriting the request (very unlikaly) set this to true.</param>
        ''' <returns>Returns a status of the request, normally should return GetUsedStackSizeStatus.OK</returns>
        Public Function GetUsedStackSize(ByVal Timeout As Double, ByRef StackSize As Integer, Optional ByVal SendRequest As Boolean = True, Optional ByVal ForceOverwrite As Boolean = False) As GetUsedStackSizeStatus

            ' The checks run in this order, so a non-T12 processor reports InvalidProcessor even
            ' for a process that is not loaded.
            If _ProcessorType <> ProcessorType.T12 And _ProcessorType <> ProcessorType.T12_1 Then Return GetUsedStackSizeStatus.InvalidProcessor
            ' Status is the value captured when this object was built, not a fresh read.
            If Me.Status = ProcessStatus.NotLoaded Then Return GetUsedStackSizeStatus.ProcessNotLoaded
            If Not _HasStackSizeInfo Then Return GetUsedStackSizeStatus.ProcessHasNoStackSizeInfo

            ' Both wait loops measure from this one start time, so Timeout, in seconds, bounds the
            ' whole call and not each wait. With a Timeout of 0 or less, neither loop runs.
            Dim StartTime As Date = System.DateTime.Now

            If SendRequest Then
                ' A request goes only to a running process. For any other status the method goes
                ' straight to reading the result.
                If Me.Status = ProcessStatus.Running Then
                    If Not ForceOverwrite Then
                        Dim OtherRequestPending As Boolean = True
                        ' Polls every 10 ms for an earlier request to clear. If it has not cleared
                        ' when Timeout runs out, nothing is written.
                        While System.DateTime.Compare(StartTime.AddSeconds(Timeout), System.DateTime.Now) > 0
                            If Me._AlreViaSystem.PeekPar(GET_USED_STACK_SIZE_REQUEST_ADDRESS) <> 0 Then
                                System.Threading.Thread.Sleep(10)   'Sleep 10 milliseconds
                            Else
                                OtherRequestPending = False
                                Exit While
                            End If
                        End While
                        If OtherRequestPending Then Return GetUsedStackSizeStatus.OtherRequestPending
                    End If
                    ' Writing the process number into the shared slot places the request.
                    ' ForceOverwrite skips the wait above and replaces any pending request.
                    Me._AlreViaSystem.PokePar(GET_USED_STACK_SIZE_REQUEST_ADDRESS, _ProcessNumber)
                End If
            End If

            While System.DateTime.Compare(StartTime.AddSeconds(Timeout), System.DateTime.Now) > 0
                ' Waits only while the status is not Stopped and the request is still pending. As
                ' soon as either condition fails, the result is read.
                If Me.Status <> ProcessStatus.Stopped And Me._AlreViaSystem.PeekPar(GET_USED_STACK_SIZE_REQUEST_ADDRESS) <> 0 Then
                    System.Threading.Thread.Sleep(10)   'Sleep 10 milliseconds
                Else
                    StackSize = Me._AlreViaSystem.PeekPar(_UsedStackSizeAddress)
                    ' A reading of 0 is reported as ProcessNeverStarted. StackSize is written only
                    ' on this path; on timeout it keeps the caller's value.
                    If StackSize = 0 Then Return GetUsedStackSizeStatus.ProcessNeverStarted Else Return GetUsedStackSizeStatus.OK
                End If
            End While

            ' Also reached at once when Timeout is 0 or less.
            Return GetUsedStackSizeStatus.TimeoutExpired
        End Function

        Public Function GetStackSize() As Integer
            ' Returns 1 on processors other than T12 and T12_1, and 0 when no stack size address
            ' was recorded.
            If _ProcessorType <> ProcessorType.T12 And _ProcessorType <> ProcessorType.T12_1 Then Return 1
            If Me._StackSizeAddress = 0 Then
                Return 0
            End If

            Dim stackSizeWords(2) As Integer

            ' Two words are read, and only the first is returned.
            Me._AlreViaSystem.Peek(Me._StackSizeAddress, 2, stackSizeWords)

            Return stackSizeWords(0)

        End Function

#End Region

#Region "Internal"

        Friend Sub New(ByVal AlreViaSystem As AlreViaSystem, ByVal processNo As Integer, ByVal givenPriority As ProcessPriority, ByVal givenTriggerSource As ProcessTriggerSource)

            Dim GlobalDataAdress As Integer
            Dim GlobalConfig As Integer
            Dim delayTicks As Integer 'In processor ticks (ones cycles)
            Dim TicksPerSecond As Integer 'In clock cycles per second
            Dim TicksPerSecondLowPriority As Integer 'In clock cycles per second

            Dim DoneFetchingDataFromX As Boolean = False

            Me._ProcessNumber = processNo
            Me._AlreViaSystem = AlreViaSystem
            ' Type is a native call, so reading it once here keeps every branch on the same
            ' answer.
            Me._ProcessorType = AlreViaSystem.ProcessorInfo.Type
            Me._Status = ProcessStatus.Unknown
            ' These tick rates are kept apart from ProcessorInfo.TicksPerSecond and are not
            ' derived from it. For T10 the two tables hold different values.
            Select Case Me._ProcessorType
                Case ProcessorType.T9
                    GlobalDataAdress = 196608
                    TicksPerSecond = 40000000
                    TicksPerSecondLowPriority = 10000
                Case ProcessorType.T10
                    GlobalDataAdress = 327680
                    TicksPerSecond = 40000000
                    TicksPerSecondLowPriority = 20000
                Case ProcessorType.T11
                    GlobalDataAdress = 1048576
                    TicksPerSecond = 300000000
                    TicksPerSecondLowPriority = 300000000
                Case ProcessorType.T12
                    ' On T12 and T12_1 the address of the global data block is read from the
                    ' processor rather than fixed.
                    GlobalDataAdress = AlreViaSystem.PeekPar(30000)
                    TicksPerSecond = 1000000000
                    TicksPerSecondLowPriority = 1000000000
                    ' The used stack size sits in a per-process parameter slot; process 3 uses
                    ' slot 29023.
                    Me._UsedStackSizeAddress = 29020 + (processNo)
                Case ProcessorType.T12_1
                    GlobalDataAdress = AlreViaSystem.PeekPar(30000)
                    TicksPerSecond = 666666667
                    TicksPerSecondLowPriority = 666666667
                    Me._UsedStackSizeAddress = 29020 + (processNo)
                Case Else
                    'This is for the rest of the processors T2, T4, T5 and T8
                    TicksPerSecond = 1000000
                    TicksPerSecondLowPriority = 15625
                    ' T2, T4, T5 and T8 have no global data block. Delay, debug code and status
                    ' come from parameter slots, and trigger source and priority come from the
                    ' caller.
                    delayTicks = AlreViaSystem.Processes(processNo).Delay
                    Me._DebugCode = AlreViaSystem.PeekPar(-50 + Me._ProcessNumber) 'Get Debug Info
                    ' Here a debug code of 0 means no debug info. On the other processors, bit
                    ' value 2 of the config word decides.
                    Me._HasDebugInfo = Me._DebugCode <> 0 'no DebugInfo -> DebugCode = 0
                    Me._TriggerSource = givenTriggerSource
                    Me._Priority = givenPriority
                    ' GetStatus never yields NotLoaded, so on these processors the process always
                    ' counts as loaded.
                    Me._Status = AlreViaSystem.Processes(Me._ProcessNumber).GetStatus
                    DoneFetchingDataFromX = True
            End Select

            'Fecth data from X
            If Not (DoneFetchingDataFromX) Then
                ' The 249 words cover the largest offset used below: on T12, the record of process
                ' 15 ends at 15 × 15 + 6 = 231.
                Dim Gvars(248) As Integer
                AlreViaSystem.Peek(GlobalDataAdress, Gvars.Length, Gvars)
                Select Case Me._ProcessorType
                    Case ProcessorType.T9
                        ' T9 and T10 share one layout: base pointer at n, delay at 34 + n, debug
                        ' code at 68 + n, config word at 85 + n.
                        delayTicks = Gvars(34 + Me._ProcessNumber)
                        Me._DebugCode = Gvars(68 + Me._ProcessNumber)
                        GlobalConfig = Gvars(85 + Me._ProcessNumber)
                        If Not (Gvars(0 + Me._ProcessNumber)) = 0 Then
                            Me._Status = AlreViaSystem.Processes(Me._ProcessNumber).GetStatus
                        Else
                            Me._Status = ProcessStatus.NotLoaded
                        End If
                    Case ProcessorType.T10
                        delayTicks = Gvars(34 + Me._ProcessNumber)
                        Me._DebugCode = Gvars(68 + Me._ProcessNumber)
                        GlobalConfig = Gvars(85 + Me._ProcessNumber)
                        If Not (Gvars(0 + Me._ProcessNumber)) = 0 Then
                            Me._Status = AlreViaSystem.Processes(Me._ProcessNumber).GetStatus
                        Else
                            Me._Status = ProcessStatus.NotLoaded
                        End If
                    Case ProcessorType.T11
                        ' T11 keeps two words of delay per process, so the delay of process 3 is
                        ' at 32 + 6 = 38.
                        delayTicks = Gvars(32 + (Me._ProcessNumber * 2))
                        Me._DebugCode = Gvars(80 + Me._ProcessNumber)
                        GlobalConfig = Gvars(96 + Me._ProcessNumber)
                        If Not (Gvars(0 + Me._ProcessNumber)) = 0 Then
                            Me._Status = AlreViaSystem.Processes(Me._ProcessNumber).GetStatus
                        Else
                            Me._Status = ProcessStatus.NotLoaded
                        End If
                    Case ProcessorType.T12, ProcessorType.T12_1
                        ' T12 uses a 15-word record per process: +0 base pointer, +2 delay, +4
                        ' config word, +6 debug code. The record of process 2 starts at 30, with
                        ' its delay at 32.
                        delayTicks = Gvars(2 + (Me._ProcessNumber * 15))
                        Me._DebugCode = Gvars(6 + (Me._ProcessNumber * 15))
                        GlobalConfig = Gvars(4 + (Me._ProcessNumber * 15))
                        Me._StackSizeAddress = Gvars(Me._ProcessNumber * 15) + 796
                        ' A zero base pointer means the process is not loaded. GetStatus is asked
                        ' only otherwise.
                        If Not (Gvars(Me._ProcessNumber * 15)) = 0 Then
                            Me._Status = AlreViaSystem.Processes(Me._ProcessNumber).GetStatus
                        Else
                            Me._Status = ProcessStatus.NotLoaded
                        End If
                End Select

                ' Config word bits: value 2 marks debug info, 1 marks timing info, 16 marks stack
                ' size info.
                Me._HasDebugInfo = (GlobalConfig And 2) <> 0
                'Get if the process is running, Stopped or NonLoaded and if not NonLoaded
                'get the triggering and priority mode
                If Me._Status <> ProcessStatus.NotLoaded Then
                    'Get info start address to find config adress and get if it is running or not
                    If (Me._ProcessorType = ProcessorType.T12) Or (Me._ProcessorType = ProcessorType.T12_1) Then
                        ' The base pointer read above also addresses the process's own config
                        ' block.
                        GlobalDataAdress = Gvars((Me._ProcessNumber) * 15)
                    Else
                        GlobalDataAdress = Gvars(0 + Me._ProcessNumber)
                    End If
                    Dim config(200) As Integer
                    ' Only 32 words are read and the rest of config stays 0. Every index used
                    ' below is under 32.
                    AlreViaSystem.Peek(GlobalDataAdress, 32, config)
                    Me._StartAddress = config(6)

                    'Get Trigger Mode.
                    'Note: If it is triggered by external source it assumes due to the definition of GetProcessinfo() 
                    '      that it is not triggered by the timer, not having the value to differentiate External from Event.
                    If (((Me._ProcessorType <> ProcessorType.T11) And (config(3) = 0)) Or ((Me._ProcessorType = ProcessorType.T11) And (config(3) > 0)) Or ((Me._ProcessorType = ProcessorType.T12) And (config(5) > 0)) Or ((Me._ProcessorType = ProcessorType.T12_1) And (config(5) > 0))) Then
                        ' The process is External when config(3) is 0 on any processor but T11,
                        ' when config(3) is positive on T11, or when config(5) is positive on T12
                        ' and T12_1. A T12 process with config(3) equal to 0 is therefore External
                        ' whatever config(5) holds. Externally triggered processes are always
                        ' reported as high priority.
                        Me._TriggerSource = ProcessTriggerSource.External
                        Me._Priority = ProcessPriority.High
                    Else
                        ' For timer triggering, a zero priority word means high priority. The low
                        ' priority level is read only for low-priority processes, and the word
                        ' offsets differ per processor.
                        Me._TriggerSource = ProcessTriggerSource.Timer
                        Select Case (Me._ProcessorType)
                            Case ProcessorType.T11
                                Me._Priority = If(config(24) = 0, ProcessPriority.High, ProcessPriority.Low)
                                If Me._Priority = ProcessPriority.Low Then Me._LowPriorityLevel = config(25)
                            Case ProcessorType.T12, ProcessorType.T12_1
                                Me._Priority = If(config(21) = 0, ProcessPriority.High, ProcessPriority.Low)
                                If Me._Priority = ProcessPriority.Low Then Me._LowPriorityLevel = config(22)
                            Case Else
                                Me._Priority = If(config(15) = 0, ProcessPriority.High, ProcessPriority.Low)
                                If Me._Priority = ProcessPriority.Low Then Me._LowPriorityLevel = config(21)
                        End Select
                    End If

                    'Get Delay Config
                    If ((GlobalConfig And 1) <> 0) Then
                        'Get the extra data about the Delay and assign the Delay objest
                        Me._HasTimingInfo = True
                        Dim processTiming(166) As Integer
                        ' Timing data comes from data array 250. It is read into slots 1 to 165 so
                        ' that array positions match the one-based data numbers. The words hold
                        ' records for processes 1 to 10 only.
                        Dim timingData As New Data(AlreViaSystem, 250)
                        timingData.GetAsInteger(1, 165, processTiming, 1)
                        ' Statistics are taken only for processes 1 to 10 and when the upper 16
                        ' bits of the word at the process number equal 4609. Otherwise TimingInfo
                        ' stays Nothing even though HasTimingInfo is already True.
                        If processNo <= 10 AndAlso (processTiming(processNo) >> 16 = 4609) Then
                            ' Offsets are listed in constructor parameter order, so +7 comes
                            ' before +6; for process 2 the record spans words 30 to 38. Word +2
                            ' holds the raw bits of a single-precision float and is reinterpreted,
                            ' not converted numerically.
                            Me._TimingInfo = New ProcessTimingInfo( _
                                processTiming((processNo * 15) + 0), _
                                processTiming((processNo * 15) + 1), _
                                BitConverter.ToSingle(BitConverter.GetBytes(processTiming((processNo * 15) + 2)), 0), _
                                processTiming((processNo * 15) + 4), _
                                processTiming((processNo * 15) + 7), _
                                processTiming((processNo * 15) + 6), _
                                processTiming((processNo * 15) + 8))
                        End If
                    End If

                    'If the Process has stacksize option it has the stacksize info compiled in
                    If ((GlobalConfig And 16) <> 0) Then
                        Me._HasStackSizeInfo = True
                    End If
                End If
            End If

            If Me._ProcessorType = ProcessorType.T12 Or Me._ProcessorType = ProcessorType.T12_1 Then
                ' Lost events are read on T12 and T12_1 even for a process that is not loaded. On
                ' other processors they stay 0.
                Me._LostEvents = AlreViaSystem.PeekPar(29000 + processNo)
            End If

            If (Me._TriggerSource = ProcessTriggerSource.Timer) And Not (Me._Status = ProcessStatus.NotLoaded) Then
                ' Delay and frequency are set only for loaded, timer-triggered processes.
                ' Low-priority processes use the low-priority tick rate.
                Me._Delay = New ProcessDelay(delayTicks, If(Me._Priority = ProcessPriority.High, TicksPerSecond, TicksPerSecondLowPriority))
                ' VB "/" divides as Double. A T9 high-priority delay of 40000 ticks gives 40000000
                ' / 40000 = 1000, and a delay of 0 gives infinity instead of an exception.
                Me._Frequency = New ProcessFrequency(If(Me._Priority = ProcessPriority.High, TicksPerSecond, TicksPerSecondLowPriority) / delayTicks)
            End If
        End Sub

        ''' <summary>Gets the process debug error code</summary>
        ''' <value>The process debug error code as integer.</value>
        ''' <remarks>Gets the process debug error code.</remarks>
        Public ReadOnly Property DebugErrorCode() As Integer
            Get
                Return Me._DebugCode
            End Get
        End Property

        ''' <summary>Gets the process debug error message</summary>
        ''' <value>The process debug error text as a string.</value>
        ''' <remarks>Gets the process debug error message.</remarks>
        <System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property DebugErrorMessage() As String
            Get
                Return DebugMessages.Lookup(Me._DebugCode)
            End Get
        End Property

        ''' <summary>Gets the delay of a process when it is time triggered mode.</summary>
        ''' <value>The delay of the time triggered process in seconds.</value>
        ''' <remarks>Gets the delay of a process when it is time triggered mode.</remarks>
        Public ReadOnly Property Delay() As ProcessDelay
            Get
                ' Outside this case the value is Nothing whenever the constructor did not compute
                ' a delay.
                If (Me.TriggerSource = ProcessTriggerSource.External) Then
                    Throw New AlreViaSystemException("Cannot determine property Delay, because the process is triggered externally.")
                Else
                    Return Me._Delay
                End If
            End Get
        End Property

        ''' <summary>Gets the frequency of a process In cycles per second.</summary>
        ''' <value>The frequency of the time process in cycles per second.</value>
        ''' <remarks>Gets the frequency of a process In cycles per second.</remarks>
        Public ReadOnly Property Frequency() As ProcessFrequency
            Get
                If (Me.TriggerSource = ProcessTriggerSource.External) Then
                    Throw New AlreViaSystemException("Cannot determine property Frequency, because the process is triggered externally.")
                Else
                    Return Me._Frequency
                End If
            End Get
        End Property

        ''' <summary>Gets a nullable truth value indicating whether the process 
        ''' has a debug section compiled in.</summary>
        ''' <value>True if there is debug information compiled with the process,
        ''' false if there us no debug information compiled with the process.</value>
        ''' <remarks>Gets a nullable truth value indicating whether the process
        ''' has a debug section compiled in.</remarks>
        Public ReadOnly Property HasDebugInfo() As System.Nullable(Of Boolean)
            Get
                ' The Boolean field widens to a Nullable that holds a value, so this never returns
                ' Nothing. The same holds for HasTimingInfo and HasStackSizeInfo.
                Return Me._HasDebugInfo
            End Get
        End Property

        ''' <summary>Gets a nullable truth value indicating whether the process has
        ''' timing information.</summary>
        ''' <value>True if the process has timing information, false if it does not.
        ''' This property is nullable.</value>
        ''' <remarks>Gets a nullable truth value indicating whether the process has
        ''' timing information.</remarks>
        Public ReadOnly Property HasTimingInfo() As System.Nullable(Of Boolean)
            Get
                Return Me._HasTimingInfo
            End Get
        End Property

        ''' <summary>Gets the low priority level of the low priority process.</summary>
        ''' <value>The low priority level of the background processes.</value>
        ''' <remarks>Gets the low priority level of the low priority process.</remarks>
        Public ReadOnly Property LowPriorityLevel() As Integer
            Get
                ' Stays 0 unless the process is timer-triggered with low priority on T9 or later.
                Return Me._LowPriorityLevel
            End Get
        End Property

        ''' <summary>Gets a nullable truth value indicating whether the process has
        ''' stacksize info. This is only available for T12 systems.</summary>
        ''' <value>True if the process has stack size information, but false if 
        ''' it does not.</value>
        ''' <remarks>Gets a nullable truth value indicating whether the process has
        ''' stacksize info. This is only available for T12 systems.</remarks>
        Public ReadOnly Property HasStackSizeInfo() As System.Nullable(Of Boolean)
            Get
                Return Me._HasStackSizeInfo
            End Get
        End Property

        ''' <summary>Gets the number of lost events</summary>
        ''' <value>The number of lost events across all high priority events.</value>
        ''' <remarks>Gets the number of lost events.</remarks>
        Public ReadOnly Property LostEvents() As Integer
            Get
                Return Me._LostEvents
            End Get
        End Property

        ''' <summary>Gets the process number of the process.</summary>
        ''' <value>The ordinal process number.</value>
        ''' <remarks>Gets the process number of the process.</remarks>
        Public ReadOnly Property ProcessNumber() As Integer
            Get
                Return Me._ProcessNumber
            End Get
        End Property

        ''' <summary>Gets the ProcessPriority of the process. </summary>
        ''' <value>The priority as a ProcessPriority.</value>
        ''' <remarks>Gets the ProcessPriority of the process. </remarks>
        Public ReadOnly Property Priority() As ProcessPriority
            Get
                Return Me._Priority
            End Get
        End Property

        ''' <summary>Gets the processor address where the process was started.</summary>
        ''' <value>The start address.</value>
        ''' <remarks>Gets the processor address where the process was started.</remarks>
        <System.ComponentModel.Browsable(False)> _
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)> _
        Public ReadOnly Property StartAddress() As Integer
            Get
                Return Me._StartAddress
            End Get
        End Property

        ''' <summary>Gets the process status.</summary>
        ''' <value>The status as a ProcessStatus.</value>
        ''' <remarks>Gets the process status.  You cannot start a process
        ''' when it is running, nor can you stop a process that is not running.</remarks>
        Public ReadOnly Property Status() As ProcessStatus
            Get
                ' Captured when this object was built. Create a new ProcessInfo to see a later
                ' state.
                Return Me._Status
            End Get
        End Property

        ''' <summary>Gets the timing info of a process</summary>
        ''' <value>The timing info as a ProcessTimingInfo.</value>
        ''' <remarks>Gets the timing info of a process.</remarks>
        Public ReadOnly Property TimingInfo() As ProcessTimingInfo
            Get
                Return Me._TimingInfo
            End Get
        End Property

        ''' <summary>Gets the trigger source of a process.</summary>
        ''' <value>The Trigger source as a ProcessTriggerSource.</value>
        ''' <remarks>Gets the trigger source of a process.</remarks>
        Public ReadOnly Property TriggerSource() As ProcessTriggerSource
            Get
                Return Me._TriggerSource
            End Get
        End Property

#End Region

    End Class

    ''' <summary>Gets the timing info of the process.</summary>
    ''' <remarks>Gets the timing info of the process.</remarks>
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
    <System.ComponentModel.Browsable(False)> _
    Public Class ProcessTimingInfo

        ''' <summary>
        ''' Immutable. Built only from a timing record whose check word matches.
        ''' </summary>
        Private _MinLength As Integer
        Private _MaxLength As Integer
        Private _MaxLatency As Integer
        Private _MaxLatencyPlusLength As Integer
        Private _CountLengthGreaterThanDelay As Integer
        Private _CriticalTimings As Integer
        Private _AvgLength As Double

        Friend Sub New(ByVal minLength As Integer, ByVal maxLength As Integer, ByVal avgLength As Double, ByVal maxLatency As Integer, ByVal maxLatencyPlusLength As Integer, ByVal countLengthGreaterThanDelay As Integer, ByVal criticalTimings As Integer)
            Me._MinLength = minLength
            Me._MaxLength = maxLength
            Me._AvgLength = avgLength
            Me._MaxLatency = maxLatency
            Me._MaxLatencyPlusLength = maxLatencyPlusLength
            Me._CountLengthGreaterThanDelay = countLengthGreaterThanDelay
            Me._CriticalTimings = criticalTimings
        End Sub

        Public ReadOnly Property AvgLength() As Double
            Get
                Return Me._AvgLength
            End Get
        End Property

        Public ReadOnly Property CountLengthGreaterThanDelay() As Integer
            Get
                Return Me._CountLengthGreaterThanDelay
            End Get
        End Property

        Public ReadOnly Property CriticalTimings() As Integer
            Get
                Return Me._CriticalTimings
            End Get
        End Property

        Public ReadOnly Property MaxLength() As Integer
            Get
                Return Me._MaxLength
            End Get
        End Property

        Public ReadOnly Property MaxLatency() As Integer
            Get
                Return Me._MaxLatency
            End Get
        End Property

        Public ReadOnly Property MaxLatencyPlusLength() As Integer
            Get
                Return Me._MaxLatencyPlusLength
            End Get
        End Property
        Public ReadOnly Property MinLength() As Integer
            Get
                Return Me._MinLength
            End Get
        End Property
    End Class

    ''' <summary>Provides access to the processor.</summary>
    ''' <remarks>Provides access to the processor found in an AlreViaSystem instance.</remarks>
    ''' <seealso cref="AlreViaSystem.ProcessorInfo">AlreViaSystem.ProcessorInfo</seealso>
    Public Class ProcessorInfo
#Region "Properties"
        Private _AlreViaSystem As AlreViaSystem

        ''' <summary>Gets the processor frequency.</summary>
        ''' <value>The frequency.</value>
        ''' <remarks>The frequency is just the inverse of the tick length.</remarks>
        <System.ComponentModel.Description("get the processor frequency.")> _
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Frequency() As ProcessorFrequency
            Get
                ' Passes the tick rate itself; for a T9 that is 40000000 Hz, the inverse of 25 ns.
                Return New ProcessorFrequency(Me.TicksPerSecond)
            End Get
        End Property


        ''' <summary>Gets the processor tick length.</summary>
        ''' <value>The tick length in nanoseconds.</value>
        ''' <remarks>Gets the processor tick length.
        ''' The tick length is 25ns for a T9 processor, and is 12.5ns for a T10,
        ''' and is about 3.3ns for a T11</remarks>
        <System.ComponentModel.Browsable(False)> _
         <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
         <System.ComponentModel.Description("get the processor tick length in nanoseconds")> _
        Public ReadOnly Property TickLength() As ProcessorTickLength
            Get
                ' Passes the rate itself; for a T12_1 that is 666666667 per second, about 1.5 ns
                ' per tick.
                Return New ProcessorTickLength(Me.TicksPerSecond)
            End Get
        End Property

        Private ReadOnly Property TicksPerSecond() As Integer
            Get
                ' An unknown id already throws inside Type, before this Select runs.
                Select Case Me.Type
                    Case ProcessorType.T2, ProcessorType.T4, ProcessorType.T5, ProcessorType.T8
                        ' T2, T4 and T8 processors do not provide a cycle count. Thus every cycle is counted as a tick.
                        Return 1000000

                    Case ProcessorType.T9
                        Return 40000000

                    Case ProcessorType.T10
                        Return 80000000

                    Case ProcessorType.T11
                        Return 300000000

                    Case ProcessorType.T12
                        Return 1000000000

                    Case ProcessorType.T12_1
                        Return 666666667

                    ' Type returns only the nine members listed above, so this branch is reached
                    ' only if Type gains a mapping that is not added here.
                    Case Else
                        Throw New AlreViaSystemException("Unknown processor type: " & CStr(Me.Type))
                End Select
            End Get
        End Property

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <System.ComponentModel.Browsable(False)> _
        Public ReadOnly Property Type() As ProcessorType
            Get
                Dim processorStatus As Integer
                ' The processor is queried on every access, so read the type once into a local
                ' where several checks need it.
                Dim typeId As Integer = Me._AlreViaSystem.NativeMethods.GetProcessorType(processorStatus)
                If processorStatus <> 0 Then
                    Throw New AlreViaSystemException(processorStatus)
                End If

                ' Ids do not follow the names: 146 is T5 and 10121 is T12_1.
                Select Case typeId
                    Case 2
                        Return ProcessorType.T2
                    Case 4
                        Return ProcessorType.T4
                    Case 146
                        Return ProcessorType.T5
                    Case 8
                        Return ProcessorType.T8
                    Case 1000
                        Return ProcessorType.T9
                    Case 1010
                        Return ProcessorType.T10
                    Case 1011
                        Return ProcessorType.T11
                    Case 1012
                        Return ProcessorType.T12
                    Case 10121
                        Return ProcessorType.T12_1
                    Case Else
                        Throw New AlreViaSystemException("Unknown processor type: " & CStr(typeId))
                End Select
            End Get
        End Property

        Public ReadOnly Property ValidMemoryTypes() As MemoryTypes.Type()
            Get
                ' Read once so that every case tests the same native answer.
                Dim T As ProcessorType = Me.Type
                Select Case T
                    Case ProcessorType.T2, ProcessorType.T4, ProcessorType.T5, ProcessorType.T8
                        ' A new array is built on every call, so callers may change it.
                        Return New MemoryTypes.Type() {MemoryTypes.Type.TransputerMemory}

                    Case ProcessorType.T9, ProcessorType.T10
                        Return New MemoryTypes.Type() {MemoryTypes.Type.PM, MemoryTypes.Type.DM, MemoryTypes.Type.DX}

                    Case ProcessorType.T11
                        Return New MemoryTypes.Type() {MemoryTypes.Type.PM, MemoryTypes.Type.EM, MemoryTypes.Type.DM, MemoryTypes.Type.DX}

                    Case ProcessorType.T12, ProcessorType.T12_1
                        Return New MemoryTypes.Type() {MemoryTypes.Type.CM, MemoryTypes.Type.UM}

                    Case Else
                        Throw New AlreViaSystemException("Unknown processor type: " & CStr(T))
                End Select
            End Get
        End Property

        ''' <summary>Gets whether the parameters are single or double precision.</summary>
        ''' <value>True if the processor uses double precision parameters, false otherwise.</value>
        ''' <remarks>Gets whether the parameters are single or double precision.</remarks>
        Public ReadOnly Property HasDoubleParameters() As Boolean
            Get
                ' In the T12, parameters have 64 bit and thus can store doubles without any loss.
                ' In all other processors, parameters store integers.
                If Me.Type = ProcessorType.T12 Or Me.Type = ProcessorType.T12_1 Then Return True Else Return False
            End Get
        End Property
#End Region


#Region "Internal"
        <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Sub New(ByVal alreviaSystem As AlreViaSystem)
            Me._AlreViaSystem = alreviaSystem
        End Sub
#End Region

    End Class
#End Region

End Namespace
