Imports AlreVia.Compiler
Imports AlreVia.Driver

''' <summary>
''' The library's jobs from a program's view, on the device stand-in (libadwin.so with its
''' libadwin.conf: device 1 on USB, device 336 on TCP/IP) and the compiler stand-in, both copied
''' beside the tests. One collection, because the jobs share the stand-in's device 1.
''' </summary>
<Collection("Device")>
Public Class DeviceJobTests
    Implements IDisposable

    ''' <summary>
    ''' The test output folder holds the device library, its configuration, the compiler and the
    ''' boot file.
    ''' </summary>
    Private ReadOnly _Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly _Dir As String = Path.Combine(Path.GetTempPath(), "alrevia job " & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Sys As New ADwinSystem(1)

    ''' <summary>
    ''' Every test gets a fresh instance, so device 1 is booted with the T9 boot file before each
    ''' test.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_Dir)
        _Sys.Boot(Path.Combine(_Bin, "adwins9.btl"))
    End Sub

    ''' <summary>
    ''' The system object is released before its folder is removed.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _Sys.Dispose()
        Directory.Delete(_Dir, True)
    End Sub

    <Fact>
    Public Sub CompiledProcessLoadsStartsAndStops()
        Dim src As String = Path.Combine(_Dir, "Blink.bas")
        ' The source holds an Init and an Event section. With ProcessNumber 2 the compiler writes
        ' Blink.T92, whose last extension character names process 2.
        System.IO.File.WriteAllText(src, "Init:" & vbCrLf & "  Par_1 = 0" & vbCrLf & "Event:" & vbCrLf & "  Par_1 = Par_1 + 1" & vbCrLf)
        Dim c As New ADbasicCompiler()
        c.CompilerPath = _Bin
        Dim o As New ADbasicProcessOptions()
        o.ProcessNumber = 2
        Dim r As CompileResult = c.Compile(src, o)
        Assert.True(r.Success, String.Join(vbLf, r.Errors))

        Dim processNumber As Integer
        ' Load reports the process number it took from the file, and the checks below use process
        ' 2.
        _Sys.Processes.Load(Path.Combine(_Dir, "Blink.T92"), processNumber)
        Assert.Equal(2, processNumber)
        Assert.Equal(ProcessStatus.Stopped, _Sys.Processes(2).Info.Status)
        _Sys.Processes(2).Start()
        Assert.Equal(ProcessStatus.Running, _Sys.Processes(2).Info.Status)
        _Sys.Processes(2).Stop()
        Assert.Equal(ProcessStatus.Stopped, _Sys.Processes(2).Info.Status)
        ' Process 3 holds nothing: starting it is the device's refusal.
        Assert.Throws(Of ADwinSystemException)(Sub() _Sys.Processes(3).Start())
    End Sub

    <Fact>
    Public Sub ParametersAreWrittenAndReadBack()
        ' GetPars with FirstArrayIndex.One puts Par 5 at index 5. FPars.GetAsArray starts at index
        ' 0, so FPar 3 is element 2.
        _Sys.Pars(5).Value = 42
        _Sys.FPars(3).Value = 1.5F
        Assert.Equal(42, _Sys.GetPars(FirstArrayIndex.One)(5))
        Assert.Equal(1.5F, _Sys.FPars.GetAsArray()(2))
    End Sub

    <Fact>
    Public Sub DataArraysAndFifosKeepTheirValues()
        ' Three doubles go in from element 2 on, taken from source index 0. Reading 4 elements
        ' from element 1 gives the untouched element 1 as 0, followed by 1.25, 2.5 and 3.75.
        _Sys.Datas(7).Create(TypeCode.Double, 10, Data.CreateDataLocation.T9DM)
        _Sys.Datas(7).SetAsDouble(2, 3, New Double() {1.25, 2.5, 3.75}, 0)
        Assert.Equal(TypeCode.Double, _Sys.Datas(7).DataType)
        Assert.Equal(10, _Sys.Datas(7).Length)
        Assert.Equal(New Double() {0, 1.25, 2.5, 3.75}, _Sys.Datas(7).GetAsDouble(1, 4, FirstArrayIndex.Zero))

        ' The FIFO holds up to 5 values. After 3 are written and 2 read, only one is left, so the
        ' second read of 2 is refused.
        _Sys.Fifos(8).Create(TypeCode.Int32, 5, Data.CreateDataLocation.T9DM)
        _Sys.Fifos(8).SetAsInt32(New Integer() {4, 5, 6})
        Assert.Equal(3, _Sys.Fifos(8).Count)
        Assert.Equal(New Integer() {4, 5}, _Sys.Fifos(8).GetAsInt32(2))
        ' Only one value is left.
        Assert.Throws(Of ADwinSystemException)(Function() _Sys.Fifos(8).GetAsInt32(2))
    End Sub

    <Fact>
    Public Sub AnEmptyFifoGivesAnEmptyArray()
        ' A FIFO read without a count returns whatever is stored, here nothing. Data 8 has 10
        ' elements, so a read of 11 is refused before the device is asked.
        _Sys.Fifos(5).Create(TypeCode.Int32, 100, Data.CreateDataLocation.T9DM)
        Assert.Empty(_Sys.Fifos(5).GetAsInt32())
        ' A Data array refuses the empty read that a FIFO takes.
        _Sys.Datas(8).Create(TypeCode.Int32, 10, Data.CreateDataLocation.T9DM)
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() _Sys.Datas(8).GetAsInt32(11, FirstArrayIndex.Zero))
    End Sub

    <Fact>
    Public Sub GetAsStringReturnsUpToMaxLengthCharacters()
        ' Fifteen characters are stored in a string array of 20, and a read limited to 10 returns
        ' the first 10.
        _Sys.Datas(6).Create(TypeCode.String, 20, Data.CreateDataLocation.T9DM)
        _Sys.Datas(6).SetAsString("ABCDEFGHIJKLMNO")
        Assert.Equal("ABCDEFGHIJ", _Sys.Datas(6).GetAsString(10))
    End Sub

    <Fact>
    Public Sub ProcessorFrequencyIsTheInverseOfTheTickLength()
        ' The T9 of the boot file ticks every 25 ns.
        Assert.Equal("40 MHz", _Sys.ProcessorInfo.Frequency.ToString())
        ' One tick of 25 ns gives 1 / 25 ns = 40 MHz.
        Assert.Equal(40.0, _Sys.ProcessorFrequency)
    End Sub

    <Fact>
    Public Sub BootloaderProgramsTheFilesAndReadsThemBack()
        ' A caller in the folder of the stand-ins: the bootloader boots the T12.1 and loads its
        ' control process from there.
        Dim Vorher As String = Environment.CurrentDirectory
        ' The current directory is process-wide, so the Finally puts it back for the other tests
        ' in the collection.
        Environment.CurrentDirectory = _Bin
        Try
            Dim f As String = Path.Combine(_Dir, "Start.TC10")
            Dim bytes As Byte() = {1, 2, 3, 4, 5, 6, 7, 8}
            System.IO.File.WriteAllBytes(f, bytes)
            ' Only item 10 is filled. Readback(True) returns its binary content as well, while the
            ' unused item 9 comes back with an empty name.
            Dim c As New BootloaderInterface.BootloaderContent With {.Enabled = True, .ReadBackAllowed = True}
            c.BootloaderItems(10).Filename = f
            Dim b As BootloaderInterface = _Sys.Bootloader(ProcessorType.T12_1)
            Assert.True(b.GetBootloaderAvailable())
            b.Program(c)

            Dim r As BootloaderInterface.BootloaderContent = b.Readback(True)
            Assert.Equal(f, r.BootloaderItems(10).Filename)
            Assert.Equal(bytes, r.BootloaderItems(10).Binfile)
            Assert.Equal("", r.BootloaderItems(9).Filename)
        Finally
            Environment.CurrentDirectory = Vorher
        End Try
    End Sub

    <Fact>
    Public Sub BootloaderKeepsTheUmlautsOfALongPathItShortens()
        Dim Vorher As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = _Bin
        Try
            ' Stored are at most 256 bytes: "..." and the tail of the path, cut here among the umlauts.
            Dim d As String = Path.Combine(_Dir, New String("ü"c, 127))
            Directory.CreateDirectory(d)
            Dim f As String = Path.Combine(d, "Start.TC10")
            System.IO.File.WriteAllBytes(f, New Byte() {1, 2, 3, 4})
            Dim c As New BootloaderInterface.BootloaderContent With {.Enabled = True, .ReadBackAllowed = True}
            c.BootloaderItems(0).Filename = f
            Dim b As BootloaderInterface = _Sys.Bootloader(ProcessorType.T12_1)
            b.Program(c)

            Dim name As String = b.Readback(False).BootloaderItems(0).Filename
            Assert.StartsWith("...üüü", name)
            Assert.EndsWith(name.Substring(3), f)
        Finally
            Environment.CurrentDirectory = Vorher
        End Try
    End Sub

End Class

''' <summary>
''' This class is in the same collection as the tests above, so it never runs in parallel with them
''' on the configured devices.
''' </summary>
<Collection("Device")>
Public Class DeviceBoxTests

    <Fact>
    Public Sub DeviceBoxListsTheConfiguredDevicesAndSelectsByNumber()
        ' The box lists the devices in libadwin.conf. Device 336 is on TCP/IP, while 2 is not
        ' listed, so selecting it returns False and the selection stays at 336.
        Using box As New AlreVia.ADtools.DeviceComboBox()
            ' The first configured device is selected.
            Assert.Equal(1, box.DeviceNumber)
            Assert.True(box.SetDeviceNumber(336))
            Assert.Equal(336, box.DeviceNumber)
            Assert.Equal(DeviceConnectionType.TcpIP, box.GetConnectionType())
            Assert.False(box.SetDeviceNumber(2))
            Assert.Equal(336, box.DeviceNumber)
        End Using
    End Sub

End Class
