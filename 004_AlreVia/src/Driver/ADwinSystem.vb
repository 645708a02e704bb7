Option Strict On
Option Explicit On
Imports System.Net
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing
Namespace Driver
    ''' <summary>
    ''' The component ADwinSystem provides the entry point for all functions
    ''' of the driver. Each instance of ADwinSystem handles exactly one <see cref="P:ADwin.Driver.ADwinSystem.DeviceNumber">
    ''' device</see>.
    ''' </summary>
    <ToolboxBitmap(GetType(ResFinder), "ADwinSystem.ico")> _
    Public Class ADwinSystem
        Inherits System.ComponentModel.Component

        Private _DeviceNumber As Int32 = 1
        Private _NativeMethods As NativeMethods
        Private ReadOnly _Datas As OneBasedList(Of Data)
        Private ReadOnly _Fifos As OneBasedList(Of Fifo)
        Private ReadOnly _Processes As OneBasedList(Of Process)
        Private ReadOnly _FPars As FParameterList
        Private ReadOnly _Pars As ParameterList
        Private ReadOnly _ProcessorInfo As ProcessorInfo
        Private _Bootloader As BootloaderInterface

        ''' <overloads>
        ''' Creates a new system to control the driver functions.
        ''' </overloads>
        ''' <summary>
        ''' Creates a new system to control the driver functions
        ''' for the <see cref="P:ADwin.Driver.ADwinSystem.DeviceNumber">device</see> with number 1.
        ''' </summary>
        ''' <seealso cref="ADwinSystem.DeviceNumber"/>
        Public Sub New()
            Me.New(1)
        End Sub
        ''' <summary>
        ''' Creates a new system to control the ADwin driver functions
        ''' for a specified <see cref="P:ADwin.Driver.ADwinSystem.DeviceNumber">device</see>.
        ''' </summary>
        ''' <param name="deviceNumber">The number of the device to handle.</param>
        ''' <remarks>
        ''' Data and fifo object are pre-created. In case of T12 and T12.1 devices
        ''' they will configured by the controller.
        ''' </remarks>
        ''' <seealso cref="ADwinSystem.DeviceNumber"/>
        Public Sub New(ByVal deviceNumber As Int32)
            MyBase.New()
            Me._NativeMethods = New NativeMethods(Me)
            Me.DeviceNumber = deviceNumber
            Me._Datas = New OneBasedList(Of Data)
            ' One wrapper is pre-created per index, each holding this system. Data and Fifo are
            ' filled up to MaxIndexExtended and processes up to Process.MaxIndex, and every list
            ' starts at index 1.
            For i As Int32 = 1 To Data.MaxIndexExtended
                Me._Datas.Add(New Data(Me, i))
            Next
            Me._Fifos = New OneBasedList(Of Fifo)
            For i As Int32 = 1 To Fifo.MaxIndexExtended
                Me._Fifos.Add(New Fifo(Me, i))
            Next
            Me._Processes = New OneBasedList(Of Process)
            For i As Int32 = 1 To Process.MaxIndex
                Me._Processes.Add(New Process(Me, i))
            Next
            Me._Pars = New ParameterList(Me)
            For i As Int32 = 1 To Parameter.MaxIndex
                Me._Pars.Add(New Parameter(Me, i))
            Next
            Me._Pars.MakeReadOnly()
            Me._FPars = New FParameterList(Me)
            For i As Int32 = 1 To FParameter.MaxIndex
                Me._FPars.Add(New FParameter(Me, i))
            Next
            Me.FPars.MakeReadOnly()
            Me._ProcessorInfo = New ProcessorInfo(Me)
        End Sub
        <System.ComponentModel.Category("ADwin")> _
        <System.ComponentModel.Editor(GetType(AlreVia.ADtools.DeviceNoEditor), GetType(System.Drawing.Design.UITypeEditor))> _
        <System.ComponentModel.DefaultValue(1)> _
        <System.ComponentModel.Description("The PC distinguishes and accesses the ADwin systems using the device number.")> _
        Public Property DeviceNumber() As Int32
            Get
                Return Me._DeviceNumber
            End Get
            Set(ByVal Value As Int32)
                ' Device numbers are limited to 1..32767, the positive range of a Short, which
                ' matches the Short array that ConfiguredDevices reads.
                If Value < 1 Or Value > 32767 Then
                    Throw New ArgumentOutOfRangeException("value")
                Else
                    Me._DeviceNumber = Value
                End If
            End Set
        End Property
        Private Sub CreateBootloader(ByVal pt As ProcessorType)
            ' Only T12_1 has a loader class. Every other type throws NotImplementedException,
            ' including a type read from the device.
            If pt = ProcessorType.T12_1 Then
                Me._Bootloader = New BootloaderT121(Me)
            Else
                Throw New NotImplementedException
            End If
        End Sub
        ''' <summary>
        ''' Returns an interface to the bootloader for the choosen processor type.
        ''' </summary>
        ''' <value>If you provide a processor type, the boot loader for this type will be returned.
        ''' Otherwise the type of the attached ADwin system will determine the
        ''' processor type of the returned bootloader.
        ''' </value>
        ''' <remarks>Attention: With older instruction cards currently supported
        ''' instruction cards for these also still have to change bootloader. For newer
        ''' processor types is only in case of m. È bootloader is latest for a systemforced necessary.</remarks>
        Public ReadOnly Property Bootloader( _
            Optional ByVal givenProcessorType As System.Nullable(Of ProcessorType) = Nothing) _
            As BootloaderInterface
            Get
                ' With an explicit type, a cached T12.1 loader is reused only when T12_1 is asked
                ' for. Any other combination creates a new loader and replaces the cached one.
                If givenProcessorType IsNot Nothing Then
                    If Me._Bootloader Is Nothing Then
                        CreateBootloader(CType(givenProcessorType, ProcessorType))
                    Else
                        If (TypeOf Me._Bootloader Is BootloaderT121) _
                                And (CType(givenProcessorType, ProcessorType) = Driver.ProcessorType.T12_1) Then
                            Return Me._Bootloader
                        Else
                            Me.CreateBootloader(CType(givenProcessorType, Driver.ProcessorType))
                            Return Me._Bootloader
                        End If
                    End If
                End If
                ' Without a type, the cached loader is returned, or a new one is created from the
                ' type reported by the connected device.
                If Me._Bootloader Is Nothing Then
                    Me.CreateBootloader(Me.ProcessorType)
                End If
                Return Me._Bootloader
            End Get
        End Property

        ''' <summary>
        ''' Inquires whether the specified device is connected via USB.
        ''' </summary>
        ''' <param name="deviceNumber">The device number of the ADwin to check.</param>
        ''' <remarks>
        ''' If this function returns <see langword="True"/>, you may be sure that
        ''' further communication with the USB-ADwin is possible. 
        ''' <note>Though USB 1.1 is a low-speed connection 
        ''' for T11 and T9 instrument cards and all ADwin systems with T12.1 card and 
        ''' higher processor types support USB 2.0.</note>
        ''' This function uses the native ADwin.IsUSBConnected method
        ''' from ADwin32.DLL and returns whether the USB is reported to be connected. 
        ''' Otherwise this function returns False. This occurs when a device with the specified 
        ''' number isn't connected or is connected via another connection system.
        ''' </remarks>
        Public Shared Function IsUsbDeviceConnected(ByVal deviceNumber As Int32) As Boolean
            Dim connectionType As Int32 = NativeMethods.GetConnectionType(deviceNumber)
            ' Only raw value 1 counts as connected here, so a device whose raw type is 11 returns
            ' False, as GetConnectionType reports it as UsbNotReady.
            If connectionType = 1 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Inquires whether this device is connected via USB.
        ''' </summary>
        Public Function IsUsbDeviceConnected() As Boolean
            Return ADwinSystem.IsUsbDeviceConnected(Me._DeviceNumber)
        End Function
        ''' <summary>
        ''' Inquires the connection type to the specified device.
        ''' </summary>
        ''' <param name="deviceNumber">The device number of the ADwin to inquire.</param>
        Public Shared Function GetConnectionType(ByVal deviceNumber As Int32) As AlreVia.Driver.DeviceConnectionType
            Dim result As Int32 = NativeMethods.GetConnectionType(deviceNumber)
            Select Case result
                Case 0
                    Return DeviceConnectionType.Link
                ' Raw value 1 reports Usb and 11 reports UsbNotReady. Every value other than 0, 1,
                ' 2 and 11 maps to Unknown.
                Case 1
                    Return DeviceConnectionType.Usb
                Case 11
                    Return DeviceConnectionType.UsbNotReady
                Case 2
                    Return DeviceConnectionType.TcpIP
                Case Else
                    Return DeviceConnectionType.Unknown
            End Select
        End Function
        ''' <summary>
        ''' Inquires the connection type to this device.
        ''' </summary>
        Public Function GetConnectionType() As AlreVia.Driver.DeviceConnectionType
            Return ADwinSystem.GetConnectionType(Me._DeviceNumber)
        End Function
        ''' <summary>
        ''' Gets the function utilizing the MAC address of the specified device
        ''' if the device is connected via Ethernet.
        ''' </summary>
        ''' <param name="ipAddress">If a reference to a string is specified here, the methods returns
        ''' the IP address of the ADwin system currently connected to.</param>
        ''' <returns>A byte array containing the MAC address with the most significant byte first.
        ''' Normally the array has 6 elements, but in versions before 1.0.77.21613 or 
        ''' with old ADwin systems firmware (where MAC is 5 bytes long), unsused bytes 
        ''' are filled with 0.</returns>
        ''' <remarks>The method calls the native function GetDevID2 from ADWIN32.DLL.
        ''' </remarks>
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> _
        Public Function GetMacAddress( _
          Optional ByRef ipAddress As String = Nothing) _
          As Byte()
            Dim errorNo As Int32
            Dim deviceInfo(4) As Int32
            Dim result(5) As Byte
            ' The connection type is queried again on every call. Only TcpIP passes this check.
            If Me.GetConnectionType <> DeviceConnectionType.TcpIP Then
                Throw New System.Exception("GetMacAddress can only be used for ethernet devices.")
            End If
            Dim returnValue As Int32 = Me._NativeMethods.GetDevId(deviceInfo, errorNo)
            ' errorNo is checked before the return value, so a device error surfaces as
            ' ADwinSystemException rather than the generic message.
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
            If returnValue <> 0 Then Throw New System.Exception("Could not collect device information from DLL.")
            ' The MAC is built most significant byte first, from the low 16 bits of deviceInfo(0)
            ' and all 32 bits of deviceInfo(1). For example, &H0012 and &H34567890 give
            ' 00-12-34-56-78-90.
            result(0) = CType((deviceInfo(0) >> 8) And &HFF, Byte)
            result(1) = CType(deviceInfo(0) And &HFF, Byte)
            result(2) = CType((deviceInfo(1) >> 24) And &HFF, Byte)
            result(3) = CType((deviceInfo(1) >> 16) And &HFF, Byte)
            result(4) = CType((deviceInfo(1) >> 8) And &HFF, Byte)
            result(5) = CType(deviceInfo(1) And &HFF, Byte)
            ' The IP address is looked up only when the caller passes a non-Nothing string. With
            ' the default Nothing the argument is left unchanged.
            If Not ipAddress Is Nothing Then
                ' On a little-endian PC GetBytes yields the low byte first, and IPAddress takes
                ' the first byte as the first octet, so &H0100A8C0 becomes 192.168.0.1.
                Dim ipAdr As New IPAddress(System.BitConverter.GetBytes(deviceInfo(2)))
                ipAddress = ipAdr.ToString()
            End If
            Return result
        End Function
        ''' <summary>
        ''' Gets the function utilizing the USB serial number of this device.
        ''' if the device is connected via USB.
        ''' </summary>
        ''' <remarks>
        ''' The method calls the native function GetDevId from ADWIN32.DLL.
        ''' </remarks>
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> _
        Public Function GetUsbSerialNumber() As Int32
            Dim errorNo As Int32
            Dim deviceInfo(4) As Int32
            ' Both Usb and UsbNotReady pass this check. Any other connection type throws before
            ' the native call.
            If Not (Me.GetConnectionType = DeviceConnectionType.Usb) _
                    And Not (Me.GetConnectionType = DeviceConnectionType.UsbNotReady) Then
                Throw New System.Exception("GetUsbSerialNumber can only be used for USB devices.")
            End If
            ' Same device-info query as GetMacAddress; here only deviceInfo(0) is returned, as the
            ' serial number.
            Dim returnValue As Int32 = Me._NativeMethods.GetDevId(deviceInfo, errorNo)
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
            If returnValue <> 0 Then Throw New System.Exception("Could not collect device information from DLL.")
            Return deviceInfo(0)
        End Function
        ''' <summary>
        ''' Gets the device numbers of the devices, that have been <see cref="P:ADwin.Driver.ADwinSystem.Configure.LN">
        ''' configured</see> as fixed IP addresses.
        ''' </summary>
        ''' <returns>A collection of integers with the defined device numbers sorted in ascending order.
        ''' If there are no configured devices, an empty collection is returned.</returns>
        <Browsable(False)> _
        Public Shared ReadOnly Property ConfiguredDevices() As Collections.ObjectModel.Collection(Of Int32)
            Get
                Dim deviceCount As Int32
                Dim deviceNumberList As New List(Of Int32)
                ' The first call passes Nothing only to learn the count. The second call fills an
                ' array of that size.
                NativeMethods.GetKnownDeviceno(Nothing, deviceCount)
                ' A count of 0 declares an empty array, so the property returns an empty
                ' collection.
                Dim deviceNumbers(deviceCount - 1) As Short
                NativeMethods.GetKnownDeviceno(deviceNumbers, deviceCount)
                ' Short values widen to Int32 and are sorted ascending, as documented.
                For Each deviceNumber As Short In deviceNumbers
                    deviceNumberList.Add(deviceNumber)
                Next
                deviceNumberList.Sort()
                Return New Collections.ObjectModel.Collection(Of Int32)(deviceNumberList)
            End Get
        End Property
        ''' <summary>
        ''' Gets the list of data handling objects.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Datas() As Collections.ObjectModel.ReadOnlyCollection(Of Data)
            Get
                ' Each call wraps the same backing list in a new read-only view. Entries cannot be
                ' added or removed, but the Data objects themselves are shared.
                Return New Collections.ObjectModel.ReadOnlyCollection(Of Data)(Me._Datas)
            End Get
        End Property
        ''' <summary>
        ''' Gets the list of fifo handling objects.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Fifos() As Collections.ObjectModel.ReadOnlyCollection(Of Fifo)
            Get
                ' As with Datas, the view is new on each call but the Fifo objects are shared.
                Return New Collections.ObjectModel.ReadOnlyCollection(Of Fifo)(Me._Fifos)
            End Get
        End Property
        ''' <summary>
        ''' Gets the float parameter list.
        ''' </summary>
        ''' <value>The list of all available float parameter handling objects.</value>
        <Browsable(False)> _
        Public ReadOnly Property FPars() As FParameterList
            Get
                Return Me._FPars
            End Get
        End Property
        ''' <summary>
        ''' Gets the unified parameter list.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Pars() As ParameterList
            Get
                Return Me._Pars
            End Get
        End Property
        ''' <summary>
        ''' Gets the process list.
        ''' </summary>
        <Browsable(False)> _
        Public ReadOnly Property Processes() As ReadOnlyProcessList
            Get
                ' As with Datas, the view is new on each call but the Process objects are shared.
                Return New ReadOnlyProcessList(Me._Processes)
            End Get
        End Property
        ''' <summary>
        ''' Gets the information about the installed processor card.
        ''' </summary>
        Public ReadOnly Property ProcessorInfo() As ProcessorInfo
            Get
                Return Me._ProcessorInfo
            End Get
        End Property
        ''' <summary>
        ''' Gets the frequency of the ADwin processor in MHz.
        ''' </summary>
        <Browsable(False)> _
        <Obsolete("Please use ADwinSystem.ProcessorInfo.Frequency instead")> _
        <System.ComponentModel.Description("get the processor frequency in MHz")> _
        Public ReadOnly Property ProcessorFrequency() As Double
            Get
                Return Me._ProcessorInfo.Frequency.Value / (1000.0# * 1000.0#)
            End Get
        End Property
        ''' <summary>
        ''' Gets the tick length of the ADwin processor in nanoseconds.
        ''' </summary>
        <Browsable(False)> _
        <EditorBrowsable(EditorBrowsableState.Advanced)> _
        <Obsolete("Please use ADwinSystem.ProcessorInfo.TickLength instead")> _
        <System.ComponentModel.Description("get the processor tick length in nanoseconds")> _
        Public ReadOnly Property ProcessorTickLength() As Double
            Get
                Select Case Me.ProcessorInfo.Type
                    Case ProcessorType.T2, ProcessorType.T4, ProcessorType.T5, ProcessorType.T8
                        Return 1000
                    Case ProcessorType.T9, ProcessorType.T10
                        Return 25
                    Case ProcessorType.T11
                        ' The T11 tick is 10/3, about 3.333 ns.
                        Return 10 / 3
                    Case ProcessorType.T12
                        Return 1
                    Case ProcessorType.T12_1
                        Return 1.5
                End Select
            End Get
        End Property
        ''' <summary>
        ''' Gets the processor type of the connected ADwin system.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        <Browsable(False)> _
        Public ReadOnly Property ProcessorType() As ProcessorType
            Get
                Return Me.ProcessorInfo.Type
            End Get
        End Property
        ''' <summary>
        ''' Gets the system workload in percent.
        ''' </summary>
        <Browsable(False)> _
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1065:DoNotRaiseExceptionsInUnexpectedLocations")> _
        Public ReadOnly Property Workload() As Int32
            Get
                Dim errorNo As Int32
                ' Any non-zero errorNo throws. Otherwise the native value is returned as the
                ' workload.
                Dim processorLoad As Int32 = Me._NativeMethods.GetWorkload(0, errorNo)
                If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
                Return processorLoad
            End Get
        End Property
        ''' <summary>
        ''' Loads the operating system kernel from file.
        ''' </summary>
        ''' <param name="fileName">The file designation for the kernel file.
        ''' If a relative path is given, it will be resolved by testing the local directory as well as
        ''' the BTL directory (microcontroller).</param>
        ''' <exception cref="System.ArgumentNullException">Thrown if fileName is null or empty.</exception>
        ''' <exception cref="System.IO.FileNotFoundException">Thrown if no file can be found.</exception>
        ''' <exception cref="System.IO.FileLoadException">Thrown if no file can be accessed.</exception>
        ''' <seealso cref="ADwinSystem.Boot(System.String)"/>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA1806:DoNotIgnoreMethodResults")> _
        Public Sub Boot(ByVal fileName As String)
            ' A relative name is tried as given, then under the application startup folder, then
            ' under the BTL directory, stopping at the first candidate TestFile accepts. Rooted
            ' paths skip this search.
            If Not System.IO.Path.IsPathRooted(fileName) Then
                If Not Tools.TestFile(fileName, fileName) Then
                    If Not Tools.TestFile(System.IO.Path.Combine(Application.StartupPath, fileName), fileName) Then
                        Tools.TestFile(System.IO.Path.Combine(ADwinSystem.GetBtlDirectory(), fileName), fileName)
                    End If
                End If
            End If
            ' Opening and closing the file turns a missing or locked file into the documented .NET
            ' exceptions before the native boot is attempted.
            IO.File.Open(fileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read).Close()
            Dim size As Int32
            Const DefaultMem As Int32 = 100000
            Dim errorNo As Int32
            size = Me.NativeMethods.Boot(fileName, DefaultMem, errorNo)
            ' Only positive error numbers throw; a zero or negative errorNo lets booting continue.
            If errorNo > 0 Then Throw New ADwinSystemException(errorNo)
            ' The first boot uses a default memory size of 100000. A second boot with the returned
            ' size follows only when that size is above 1000 and not 8000.
            If size > 1000 And size <> 8000 Then
                Me.NativeMethods.Boot(fileName, size, errorNo)
                If errorNo > 0 Then Throw New ADwinSystemException(errorNo)
            End If
        End Sub
        ''' <summary>
        ''' Boots the ADwin system.
        ''' </summary>
        ''' <param name="processor">The processor type for which the default bootloader will be chosen.</param>
        ''' <exception cref="InvalidProcessorException">If an invalid processor type is given.</exception>
        ''' <remarks>This function simpfies the boot process as it automatically chooses
        ''' the bootloader for a deiven processor type unless the file names change or it doesn't
        ''' work as expected.</remarks>
        Public Sub Boot(ByVal processor As ProcessorType)
            ' Each known type maps to its default loader file in the BTL directory. Unknown values
            ' throw InvalidProcessorException before any file access.
            Dim file As String
            Select Case processor
                Case ProcessorType.T2
                    file = "adwin2.btl"
                Case ProcessorType.T4
                    file = "adwin4.btl"
                Case ProcessorType.T5
                    file = "adwin5.btl"
                Case ProcessorType.T8
                    file = "adwin8.btl"
                Case ProcessorType.T9
                    file = "adwins9.btl"
                Case ProcessorType.T10
                    file = "adwin10.btl"
                Case ProcessorType.T11
                    file = "adwin11.btl"
                Case ProcessorType.T12
                    file = "adwin12.btl"
                Case ProcessorType.T12_1
                    file = "adwin121.btl"
                Case Else
                    Throw New InvalidProcessorException
            End Select
            Boot(System.IO.Path.Combine(ADwinSystem.GetBtlDirectory(), file))
        End Sub
        ''' <exclude/>
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> _
        Public Function isADsimDeskBTL() As Boolean
            Dim cardType As Int32
            Dim btlVersion As Int32
            Dim processorType As Int32
            Dim errorNo As Int32
            Me.NativeMethods.GetProcessorInfo(processorType, cardType, btlVersion, errorNo)
            If errorNo > 0 Then
                Throw New ADwinSystemException(errorNo)
            End If
            ' Of the three values returned, only cardType is evaluated. A negative value means
            ' True.
            If cardType < 0 Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Returns the available memory for extended data arrays.
        ''' </summary>
        ''' <param name="memoryType">See MemoryType for details.</param>
        ''' <returns>The number of free prog, data or extern memory in byte</returns>
        ''' <exclude/>
        <Obsolete("Please use GetFreeMemory(MemoryTypes.Type) instead."), _
        Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Never)> _
        Public Function GetFreeMemory( _
                ByVal memoryType As MemoryType) As Int32
            Dim count As Int32
            Select Case memoryType
                Case MemoryType.MemoryTransputer
                    Return Me.GetFreeMemory(MemoryTypes.Type.TransputerMemory)
                Case MemoryType.PM
                    Return Me.GetFreeMemory(MemoryTypes.Type.PM)
                Case MemoryType.DM
                    Return Me.GetFreeMemory(MemoryTypes.Type.DM)
                Case MemoryType.EM
                    Return Me.GetFreeMemory(MemoryTypes.Type.EM)
                Case (MemoryType.DX)
                    Return Me.GetFreeMemory(MemoryTypes.Type.DX)
            End Select
            Return count
        End Function
        ''' <summary>
        ''' Returns the available memory for Extended Data arrays.
        ''' </summary>
        ''' <param name="memoryType">The memory type to enquire (see <see cref="T:ADwin.Driver.MemoryTypes.Type"/>).</param>
        ''' <returns>The available memory size of a specified memory type in bytes.</returns>
        Public Function GetFreeMemory( _
                ByVal memoryType As MemoryTypes.Type) As Int32
            Dim errorNo As Int32
            Dim count As Int32 = 0
            ' CheckEnum returns rather than throws its exception. It is thrown here, so values
            ' outside MemoryTypes.Type are rejected before the processor type is queried.
            Dim ex As Exception = Tools.CheckEnum(GetType(MemoryTypes.Type), memoryType, "memoryType")
            If ex IsNot Nothing Then Throw ex
            ' A memory type the current processor does not offer throws before any native call is
            ' made.
            Select Case memoryType
                Case MemoryTypes.Type.TransputerMemory
                    Select Case Me.ProcessorInfo.Type
                        Case ProcessorType.T2, ProcessorType.T4, ProcessorType.T5, ProcessorType.T8
                            count = Me._NativeMethods.GetFreeMemory(errorNo)
                        Case Else
                            Throw New ADwinSystemException( _
                                            "Invalid memory type for this Processor.")
                    End Select
                Case MemoryTypes.Type.PM
                    Select Case Me.ProcessorInfo.Type
                        Case ProcessorType.T9, ProcessorType.T10
                            ' The native result is scaled by a per-type factor to give bytes: 6
                            ' for PM on T9 and T10, and 4 for PM, DM, DX and EM on T11. For
                            ' example, 1000 PM units on a T10 give 6000 bytes.
                            count = Me._NativeMethods.GetFreeMemoryAll(memoryType, errorNo) * 6
                        Case ProcessorType.T11
                            count = Me._NativeMethods.GetFreeMemoryAll(memoryType, errorNo) * 4
                        Case Else
                            Throw New ADwinSystemException( _
                                            "Invalid memory type for this Processor.")
                    End Select
                Case MemoryTypes.Type.EM
                    Select Case Me.ProcessorInfo.Type
                        Case ProcessorType.T11
                            count = Me._NativeMethods.GetFreeMemoryAll(memoryType, errorNo) * 4
                        Case Else
                            Throw New ADwinSystemException( _
                                            "Invalid memory type for this Processor.")
                    End Select
                Case MemoryTypes.Type.DM, MemoryTypes.Type.DX
                    Select Case Me.ProcessorInfo.Type
                        Case ProcessorType.T9, ProcessorType.T10, ProcessorType.T11
                            count = Me._NativeMethods.GetFreeMemoryAll(memoryType, errorNo) * 4
                        Case Else
                            Throw New ADwinSystemException( _
                                            "Invalid memory type for this Processor.")
                    End Select
                Case MemoryTypes.Type.CM, MemoryTypes.Type.UM
                    Select Case Me.ProcessorInfo.Type
                        Case ProcessorType.T12, ProcessorType.T12_1
                            ' CM and UM are scaled by 1024, so the Int32 product can hold at most
                            ' 2097151 native units.
                            count = Me._NativeMethods.GetFreeMemoryAll(memoryType, errorNo) * 1024
                        Case Else
                            Throw New ADwinSystemException( _
                                            "Invalid memory type for this Processor.")
                    End Select
            End Select
            ' errorNo is checked once after the Select and covers whichever native call ran.
            If errorNo > 0 Then Throw New ADwinSystemException(errorNo)
            Return count
        End Function
        ''' <summary>
        ''' Tests the communication status to the connected ADwin system.
        ''' </summary>
        ''' <returns>A CommunicationState value as the result.</returns>
        ''' <remarks>
        ''' Use this function if you are uncertain about the operating status of 
        ''' the driver or connection to the ADwin system.</remarks>
        Public Function TestCommunication() As CommunicationState
            Dim state As Int32
            Dim errorNo As Int32
            errorNo = Me._NativeMethods.TestVersion(state)
            ' A recognised state value takes precedence over errorNo. Only when state is not 1, 2,
            ' 2001 or 2002 does errorNo decide the result.
            Select Case state
                Case 1
                    Return CommunicationState.TimeoutToLink
                Case 2
                    Return CommunicationState.TimeoutFromLink
                Case 2001
                    Return CommunicationState.TimeoutTcpIP
                Case 2002
                    Return CommunicationState.WrongPassword
            End Select
            Select Case errorNo
                Case 0
                    Return CommunicationState.Ok
                Case 1, 2
                    Return CommunicationState.WrongDriver
                Case 3
                    Return CommunicationState.CommunicationError
                Case Else
                    Return CommunicationState.UnknownError
            End Select
        End Function
        ''' <summary>
        ''' Gets the design mode property value.
        ''' </summary>
        Friend ReadOnly Property inDesignMode() As Boolean
            Get
                Return Me.DesignMode
            End Get
        End Property
        ''' <summary>
        ''' Gets the native methods object
        ''' </summary>
        Friend ReadOnly Property NativeMethods() As NativeMethods
            Get
                Return Me._NativeMethods
            End Get
        End Property

        Private Const RegistryPath As String = "Software\Pelrolin Meßtechnik GmbH\ADwin\Directory"
        ''' <summary>
        ''' The language is Shared, so setting it affects every ADwinSystem instance in the process.
        ''' </summary>
        Private Shared _Language As LanguageId = LanguageId.SystemDefault
        ''' <summary>
        ''' Gets the BTL location from Windows registry.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> _
        Public Overloads Shared Function GetBtlDirectory() As String
            ' Trailing backslashes are trimmed so the directory ends without a separator before it
            ' is combined with a file name.
            Return Tools.GetRegistryValue(RegistryPath, "BTL", Tools.RegistryRegions.AllUsers).TrimEnd("\"c)
        End Function
        ''' <summary>
        ''' Gets the installation directory from Windows registry.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1024:UsePropertiesWhereAppropriate")> _
        Public Overloads Shared Function GetInstallationDirectory() As String
            Return Tools.GetRegistryValue(RegistryPath, "BTL", Tools.RegistryRegions.LocalMachine).TrimEnd("\"c)
        End Function
#Region "ADwin methods"
#Region "Peek and Poke"
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub Peek( _
                ByVal address As Int32, _
                ByVal count As Int32, _
                ByVal pcArray() As Int32, _
                ByVal pcArrayIndex As Int32)
            ' The array range and a non-negative address are checked before device memory is read.
            ' In this overload count is in 32-bit values.
            Dim errorNo As Int32
            Dim ex As Exception = _
                  Tools.CheckArrayParameters(pcArrayIndex, count, pcArray.Length)
            If ex IsNot Nothing Then Throw ex
            If address < 0 Then
                Throw New ArgumentOutOfRangeException( _
                              "address", "address must not be negative.")
            End If
            Me._NativeMethods.GetMemoryDSP(address, count, pcArray, pcArrayIndex, errorNo)
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
        End Sub
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub Peek( _
                ByVal address As Int32, _
                ByVal count As Int32, _
                ByVal pcArray() As Int32)
            Me.Peek(address, count, pcArray, 0)
        End Sub
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub Peek( _
                ByVal address As Int32, _
                ByVal count As Int32, _
                ByVal pcArray() As Byte, _
                ByVal pcArrayIndex As Int32)
            Dim errorNo As Int32
            Dim tempBuffer() As Int32
            ' In this overload count is in bytes, so it is checked against the byte array length
            ' rather than against the number of words read.
            Dim ex As Exception = _
                  Tools.CheckArrayParameters(pcArrayIndex, count, pcArray.Length)
            If ex IsNot Nothing Then Throw ex
            If address < 0 Then
                Throw New ArgumentOutOfRangeException( _
                              "address", "address must not be negative.")
            End If
            ' Device memory is read in whole 32-bit words, so the byte count is rounded up. For
            ' example, count 10 reads 3 words (12 bytes) and the last 2 bytes are dropped.
            Dim intArraySize As Int32 = CType(System.Math.Ceiling(count / 4), Int32)
            ' ReDim takes the upper bound, so the buffer holds intArraySize + 1 words, one more
            ' than is read.
            ReDim tempBuffer(intArraySize)
            Me._NativeMethods.GetMemoryDSP(address, intArraySize, tempBuffer, 0, errorNo)
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
            Dim remaining As Int32 = count
            Dim actPcArrayIndex As Int32 = 0
            Dim fourBytes() As Byte
            Do While remaining > 0
                ' BitConverter splits each word in the PC's byte order. Bytes go into pcArray from
                ' pcArrayIndex, four per word, and the loop stops as soon as count bytes are
                ' copied, even in the middle of a word.
                fourBytes = System.BitConverter.GetBytes(tempBuffer(actPcArrayIndex))
                For k As Int32 = 0 To 3
                    pcArray(pcArrayIndex + actPcArrayIndex * 4 + k) = fourBytes(k)
                    remaining -= 1
                    If remaining = 0 Then Exit Do
                Next
                actPcArrayIndex += 1
            Loop
        End Sub
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub Peek( _
               ByVal address As Int32, _
               ByVal count As Int32, _
               ByVal pcArray() As Byte)
            Me.Peek(address, count, pcArray, 0)
        End Sub
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub Poke( _
                ByVal address As Int32, _
                ByVal count As Int32, _
                ByVal pcArray() As Byte, _
                ByVal pcArrayIndex As Int32)
            Dim errorNo As Int32
            Select Case Me.ProcessorType
                Case ProcessorType.T11
                    If count Mod 4 <> 0 Then
                        Throw New ArgumentException( _
                          "For T11 processor, Poke can only write 32bit values (count must be divisible by 4).")
                    End If
                    Dim value As Int32
                    ' T11 memory is written one 32-bit value per native call. The device address
                    ' advances by 1 per value while the array offset advances by 4 bytes, so count
                    ' 8 writes to address and address + 1.
                    For i As Int32 = 0 To count \ 4 - 1
                        value = BitConverter.ToInt32(pcArray, pcArrayIndex + i * 4)
                        Me._NativeMethods.SetMemoryT11(address + i, value, errorNo)
                    Next
                Case ProcessorType.T12, ProcessorType.T12_1
                    ' T12 and T12.1 take the whole byte block in a single call, with no
                    ' divisibility rule on count.
                    Me._NativeMethods.SetMemoryT12x(address, count, pcArray, pcArrayIndex, errorNo)
                Case Else
                    ' Every other processor type throws before any native call.
                    Throw New System.InvalidOperationException("Function Poke is not allowed for this processor.")
            End Select
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
        End Sub
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Function PeekPar( _
                ByVal index As Int32) As Int32
            Dim errorNo As Int32
            Dim actValue As Int32
            ' The index is not range-checked here; an invalid index surfaces only through errorNo
            ' from the native call.
            actValue = Me._NativeMethods.GetPar(index, errorNo)
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
            Return actValue
        End Function
        ''' <exclude/>
        <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
        Public Sub PokePar(ByVal index As Int32, ByVal value As Int32)
            Dim errorNo As Int32
            ' The index is not range-checked here; failures surface only through errorNo.
            Me.NativeMethods.SetPar(index, value, errorNo)
            If errorNo <> 0 Then Throw New ADwinSystemException(errorNo)
        End Sub
#End Region
#End Region
        ''' <summary>
        ''' Get or sets the current language used in exceptions and messages.
        ''' </summary>
        Public Shared Property Language() As LanguageId
            Get
                Return ADwinSystem._Language
            End Get
            Set(ByVal value As LanguageId)
                ADwinSystem._Language = value
            End Set
        End Property
#Region "Finalization"


#Region "IDisposable Support"
        Private _Disposed As Boolean = False ' for detecting redundant calls
        ''' <summary>
        ''' Container and Site are shadowed only to attach browsing attributes. They return the base
        ''' values unchanged.
        ''' </summary>
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
        Public Shadows ReadOnly Property Container() As System.ComponentModel.IContainer
            Get
                Return MyBase.Container
            End Get
        End Property
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
        Public Shadows ReadOnly Property Site() As System.ComponentModel.ISite
            Get
                Return MyBase.Site
            End Get
        End Property
        <Browsable(False), EditorBrowsableAttribute(EditorBrowsableState.Advanced)> _
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            ' The flag only records the first call. MyBase.Dispose still runs on every call.
            If Not Me._Disposed Then
                Me._Disposed = True
            End If
            MyBase.Dispose(disposing)

        End Sub

#End Region


#End Region
        ''' <exclude/>
        Public Enum LanguageId As Int32
            SystemDefault = 0
            English = 1
            German = 2
        End Enum
    End Class
    ''' <exclude/>
    Friend Class NamespaceDoc
    End Class
End Namespace
''' <exclude/>
Friend Class NamespaceDoc
End Class
