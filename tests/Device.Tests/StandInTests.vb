Imports AlreVia.Compiler
Imports AlreVia.Driver

''' <summary>
''' The device stand-in (libadwin.so, device 336 of libadwin.conf) and the compiler stand-in
''' (ADbasicCompiler.exe) as a program reaches them through AlreVia: what the compiler reads from
''' a source reaches the device on load, and the refusals come back with the driver's number and
''' text. One collection with the demo's tests, because all of them use device 336.
''' </summary>
<Collection("Device 336")>
Public Class StandInTests
    Implements IDisposable

    Private ReadOnly _Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly _Dir As String = Path.Combine(Path.GetTempPath(), "device test " & Guid.NewGuid().ToString("N"))
    Private ReadOnly _Sys As New ADwinSystem(336)

    Public Sub New()
        Directory.CreateDirectory(_Dir)
        _Sys.Boot(Path.Combine(_Bin, "adwins9.btl"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Sys.Dispose()
        Directory.Delete(_Dir, True)
    End Sub

    Private Function Compile(fileName As String, source As String, options As ADbasicProcessOptions, Optional processor As ProcessorType = ProcessorType.T9) As CompileResult
        Dim src As String = Path.Combine(_Dir, fileName)
        System.IO.File.WriteAllText(src, source.Replace(vbLf, vbCrLf))
        Dim c As New ADbasicCompiler()
        c.Processor = processor
        c.CompilerPath = _Bin
        Return c.Compile(src, options)
    End Function

    <Fact>
    Public Sub LoadDeclaresTheArraysTheSourceDimensionsAndTakesItsOptions()
        Dim o As New ADbasicProcessOptions()
        o.ProcessNumber = 4
        o.Delay = 2000
        Dim r As CompileResult = Compile("Arrays.bas",
            "#Define N 20" & vbLf &
            "Dim Data_3[N] As Float" & vbLf &
            "Dim Data_4[8] As Long As Fifo" & vbLf &
            "Dim Data_5[30] As String" & vbLf &
            "Event:" & vbLf &
            "  Par_1 = Par_1 + 1" & vbLf, o)
        Assert.True(r.Success, String.Join(vbLf, r.Errors))

        _Sys.Processes.Load(Path.Combine(_Dir, "Arrays.T94"))
        Assert.Equal(2000, _Sys.Processes(4).Delay)
        Assert.Equal(20, _Sys.Datas(3).Length)
        Assert.Equal(TypeCode.Single, _Sys.Datas(3).DataType)
        Assert.True(_Sys.Fifos(4).IsFifo())
        Assert.Equal(8, _Sys.Fifos(4).Free)
        _Sys.Datas(5).SetAsString("Gold")
        Assert.Equal("Gold", _Sys.Datas(5).GetAsString())

        ' Loading the same declarations again keeps what the arrays hold.
        _Sys.Datas(3).SetAsSingle(20, 1, New Single() {2.5F}, 0)
        _Sys.Processes.Load(Path.Combine(_Dir, "Arrays.T94"))
        Assert.Equal(2.5F, _Sys.Datas(3).GetAsSingle(20, 1, FirstArrayIndex.Zero)(0))
        Assert.Equal("Gold", _Sys.Datas(5).GetAsString())
    End Sub

    <Fact>
    Public Sub ABadSourceIsReportedWithItsLinesAndLeavesNoProcessFile()
        Dim r As CompileResult = Compile("Bad.bas",
            "Init:" & vbLf &
            "  If (Par_1 = 0) Then" & vbLf &
            "    Par_2 = 1" & vbLf &
            "Event:" & vbLf &
            "  Next" & vbLf, New ADbasicProcessOptions())
        Assert.False(r.Success)
        Assert.Contains(r.Errors, Function(e) e.StartsWith("Error:") AndAlso e.Contains("'If'") AndAlso e.EndsWith("line no.: 2"))
        Assert.Contains(r.Errors, Function(e) e.Contains("'Next' without 'For'") AndAlso e.EndsWith("line no.: 5"))
        Assert.False(System.IO.File.Exists(Path.Combine(_Dir, "Bad.T91")))
    End Sub

    <Fact>
    Public Sub TheDeviceRefusesForeignFilesAndFilesForAnotherProcessor()
        ' A file that the compiler did not write, under a process file name.
        System.IO.File.WriteAllText(Path.Combine(_Dir, "Foreign.T91"), "MZ")
        Dim ex = Assert.Throws(Of ADwinSystemException)(Sub() _Sys.Processes(1).Load(Path.Combine(_Dir, "Foreign.T91")))
        Assert.Equal(31, ex.ErrorNumber)
        Assert.StartsWith("The file is not a process file.", ex.Message)

        ' A process compiled for T12 does not load on the T9 the device was booted with.
        Dim r As CompileResult = Compile("T12.bas", "Event:" & vbLf & "  Par_1 = 1" & vbLf, New ADbasicProcessOptions(), ProcessorType.T12)
        Assert.True(r.Success, String.Join(vbLf, r.Errors))
        ex = Assert.Throws(Of ADwinSystemException)(Sub() _Sys.Processes(1).Load(Path.Combine(_Dir, "T12.TC1")))
        Assert.Equal(32, ex.ErrorNumber)

        ' Booting with the T12 boot file makes the device a T12, which then takes it.
        _Sys.Boot(Path.Combine(_Bin, "adwin12.btl"))
        Assert.Equal(ProcessorType.T12, _Sys.ProcessorInfo.Type)
        _Sys.Processes(1).Load(Path.Combine(_Dir, "T12.TC1"))
        Assert.Equal(ProcessStatus.Stopped, _Sys.Processes(1).Info.Status)

        ' A boot file is checked too.
        ex = Assert.Throws(Of ADwinSystemException)(Sub() _Sys.Boot(Path.Combine(_Dir, "Foreign.T91")))
        Assert.Equal(22, ex.ErrorNumber)
    End Sub

End Class
