Namespace Driver

    ''' <summary>
    ''' How the first index of a returned array is treated. The value is both the extra length of
    ''' the array and the index of its first element: with One, element 0 stays unused and the
    ''' ADwin numbering (1, 2, ...) can be used directly.
    ''' </summary>
    Public Enum FirstArrayIndex As Integer
        Zero = 0
        One = 1
    End Enum

    ''' <summary>
    ''' The processor types of the ADwin systems, in the order of their generations.
    ''' ADwinGoldII names the T12.1 processor of the ADwin-Gold II (the only one with a bootloader).
    ''' </summary>
    Public Enum ProcessorType As Integer
        T2 = 0
        T4 = 1
        T5 = 2
        T8 = 3
        T9 = 4
        T10 = 5
        T11 = 6
        T12 = 7
        T12_1 = 8
        ADwinGoldII = T12_1
    End Enum

    ''' <summary>
    ''' How the PC reaches a device. USB2 and TCP are other names of Usb and TcpIP.
    ''' </summary>
    Public Enum DeviceConnectionType As Integer
        Unknown = -1
        Link = 0
        Usb = 1
        TcpIP = 2
        UsbNotReady = 3
        USB2 = Usb
        TCP = TcpIP
    End Enum

    ''' <summary>
    ''' The state of a process. Undefined means the same as NotLoaded; ProcessStopped and Stop the
    ''' same as Stopped; ProcessRunning the same as Running; ProcessWait the same as TryingToStop.
    ''' </summary>
    Public Enum ProcessStatus As Integer
        Unknown = -1
        NotLoaded = 0
        Stopped = 1
        Running = 2
        TryingToStop = 3
        Undefined = NotLoaded
        ProcessStopped = Stopped
        [Stop] = Stopped
        ProcessRunning = Running
        ProcessWait = TryingToStop
    End Enum

    Public Enum ProcessPriority As Integer
        Unknown = 0
        High = 1
        Low = 2
    End Enum

    ''' <summary>
    ''' What starts a process cycle. Software is another name of Timer.
    ''' </summary>
    Public Enum ProcessTriggerSource As Integer
        Unknown = 0
        Timer = 1
        External = 2
        Software = Timer
    End Enum

    ''' <summary>
    ''' The result of ADwinSystem.TestCommunication. Ok is 0.
    ''' </summary>
    Public Enum CommunicationState As Integer
        Ok = 0
        TimeoutToLink = 1
        TimeoutFromLink = 2
        TimeoutTcpIP = 3
        WrongPassword = 4
        WrongDriver = 5
        CommunicationError = 6
        UnknownError = 7
    End Enum

    ''' <summary>
    ''' Error codes of the driver; NoError (0) is what a good TestCommunication returns.
    ''' </summary>
    Public Enum ErrorCodes As Integer
        NoError = 0
    End Enum

    ''' <summary>
    ''' The memory areas of the older API (see MemoryTypes.Type).
    ''' </summary>
    <Obsolete("Please use MemoryTypes.Type instead.")> _
    Public Enum MemoryType As Integer
        MemoryTransputer = 0
        PM = 1
        DM = 3
        EM = 2
        DX = 4
    End Enum

    ''' <summary>
    ''' The memory areas of the processors. The values are the driver's memory codes.
    ''' </summary>
    Public NotInheritable Class MemoryTypes
        Private Sub New()
        End Sub

        Public Enum Type As Integer
            ''' <summary>T2, T4, T5, T8</summary>
            TransputerMemory = 0
            ''' <summary>Program memory (T9, T10, T11)</summary>
            PM = 1
            ''' <summary>External memory (T11)</summary>
            EM = 2
            ''' <summary>Data memory (T9, T10, T11)</summary>
            DM = 3
            ''' <summary>External DRAM (T9, T10, T11)</summary>
            DX = 4
            ''' <summary>Cached memory (T12, T12.1)</summary>
            CM = 5
            ''' <summary>Uncached memory (T12, T12.1)</summary>
            UM = 6
        End Enum
    End Class

    ''' <summary>
    ''' The prefix formats of the older API; same values as Frequency.PrefixFormat.
    ''' </summary>
    <Obsolete("Please use Frequency.PrefixFormat instead.")> _
    Public Enum ProcessFrequencyFormat As Integer
        Auto = 0
        MilliHertz = 1
        Hertz = 2
        KiloHertz = 3
        MegaHertz = 4
        GigaHertz = 5
    End Enum

End Namespace
