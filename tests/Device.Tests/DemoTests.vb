Imports AlreVia.Compiler
Imports AlreVia.Driver

''' <summary>
''' The demo basdmo1 as its user runs it: Form1 boots device 336, loads the sample process from its
''' fixed Windows path, and Start/Stop run it. As in basdmo1.sh, the compiler stand-in writes the
''' process file from 003_basdmo1/samples/BAS_DMO1.BAS below a working folder, where that path
''' resolves (MONO_IOMAP=all: C:/ADwin/ADbasic/samples_ADwin/; without it: the plain file name).
''' </summary>
<Collection("Device 336")>
Public Class DemoTests
    Implements IDisposable

    Private Const DemoProcessFile As String = "C:\ADwin\ADbasic\samples_ADwin\BAS_DMO1.t91"
    Private ReadOnly _Bin As String = AppDomain.CurrentDomain.BaseDirectory
    Private ReadOnly _Work As String = Path.Combine(Path.GetTempPath(), "basdmo1 " & Guid.NewGuid().ToString("N"))
    Private ReadOnly _OldDirectory As String = Environment.CurrentDirectory

    Public Sub New()
        Dim samples As String = Path.Combine(_Work, "C:", "ADwin", "ADbasic", "samples_ADwin")
        Directory.CreateDirectory(samples)
        System.IO.File.Copy(Path.Combine(_Bin, "BAS_DMO1.BAS"), Path.Combine(samples, "BAS_DMO1.BAS"))
        Dim c As New ADbasicCompiler()
        c.CompilerPath = _Bin
        Dim o As New ADbasicProcessOptions()
        o.ProcessNumber = 1
        Dim r As CompileResult = c.Compile(Path.Combine(samples, "BAS_DMO1.BAS"), o)
        Assert.True(r.Success, String.Join(vbLf, r.Errors))
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("MONO_IOMAP")) Then
            System.IO.File.Copy(Path.Combine(samples, "BAS_DMO1.T91"), Path.Combine(_Work, DemoProcessFile))
        End If
        ' Boot(T9) looks in the boot-file folder of the registry and, where that holds none, here.
        System.IO.File.Copy(Path.Combine(_Bin, "adwins9.btl"), Path.Combine(_Work, "adwins9.btl"))
        Environment.CurrentDirectory = _Work
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.CurrentDirectory = _OldDirectory
        Directory.Delete(_Work, True)
    End Sub

    Private Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    <Fact>
    Public Sub StartAndStopRunTheSampleProcessAndShowMinAndMax()
        ' The same boot and load as Form1_Load, first without the form: a failure there would
        ' end in a message box that nobody closes.
        Using check As New ADwinSystem(336)
            check.Boot(ProcessorType.T9)
            check.Processes(1).Load(DemoProcessFile)
        End Using

        Using f As New bas_dmo1.Form1()
            f.Show()
            Application.DoEvents()
            Assert.Equal("Boot and load process successfully", Find(Of Label)(f, "Linfo").Text)

            Using device As New ADwinSystem(336)
                Assert.Equal(ProcessStatus.Stopped, device.Processes(1).Info.Status)
                Find(Of Button)(f, "BStart").PerformClick()
                Assert.Equal(ProcessStatus.Running, device.Processes(1).Info.Status)
                Assert.Equal("Process started succesfully", Find(Of Label)(f, "Linfo").Text)
                Assert.False(Find(Of Button)(f, "BStart").Enabled)

                ' The stand-in runs no process code: the test writes what the process would, and
                ' the form's timer shows it once Par_10 flags it.
                device.Pars(1).Value = 12
                device.Pars(2).Value = 345
                Dim tbMin As TextBox = Find(Of TextBox)(f, "TBmin")
                Dim tbMax As TextBox = Find(Of TextBox)(f, "TBmax")
                Pump(Function() False, 300)
                Assert.Equal("", tbMin.Text)
                device.Pars(10).Value = 1
                Pump(Function() tbMin.Text <> "", 3000)
                Assert.Equal("12", tbMin.Text)
                Assert.Equal("345", tbMax.Text)

                Find(Of Button)(f, "BStop").PerformClick()
                Assert.Equal(ProcessStatus.Stopped, device.Processes(1).Info.Status)
                Assert.Equal("Process stopped succesfully", Find(Of Label)(f, "Linfo").Text)
                Assert.True(Find(Of Button)(f, "BStart").Enabled)
            End Using
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AFailedReadStopsPollingAfterOneMessage()
        Using f As New bas_dmo1.Form1()
            f.Show()
            Application.DoEvents()
            Find(Of Button)(f, "BStart").PerformClick()
            ' The device goes out of reach: the form now addresses a number the stand-in does not know.
            Dim system As AlreVia.Driver.ADwinSystem = CType(GetType(bas_dmo1.Form1).GetField("aDwinSystem1", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), AlreVia.Driver.ADwinSystem)
            system.DeviceNumber = 2
            ' Polling that goes on opens one message box after another.
            Assert.Equal(1, CloseBoxes(f, Sub() Pump(Function() False, 1500)))
            system.DeviceNumber = 336
            Find(Of Button)(f, "BStop").PerformClick()
            f.Close()
        End Using
    End Sub

    <Fact>
    Public Sub StartIsEnabledOnlyAfterBootAndLoadAndAgainAfterAFailedStart()
        Using f As New bas_dmo1.Form1()
            f.Show()
            Application.DoEvents()
            Using device As New ADwinSystem(336)
                device.Processes(1).Clear()
            End Using
            ' "The process is not loaded"
            CloseBoxes(f, Sub() Find(Of Button)(f, "BStart").PerformClick())
            Assert.True(Find(Of Button)(f, "BStart").Enabled)
            Assert.False(Find(Of Button)(f, "BStop").Enabled)
            f.Close()
        End Using
        System.IO.File.WriteAllText(Path.Combine(_Work, DemoProcessFile), "no process file")
        Using f As New bas_dmo1.Form1()
            ' "The file is not a process file"
            CloseBoxes(f, Sub() f.Show())
            Assert.False(Find(Of Button)(f, "BStart").Enabled)
            f.Close()
        End Using
    End Sub

    ''' <summary>Runs action while each message box is closed as it opens; returns how many were.</summary>
    Private Shared Function CloseBoxes(f As Form, action As Action) As Integer
        Dim boxes As Integer = 0
        Using closer As New Timer()
            closer.Interval = 50
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(o) o IsNot f).ToList()
                                            boxes += 1
                                            box.Close()
                                        Next
                                    End Sub
            closer.Start()
            action()
        End Using
        Return boxes
    End Function

    Private Shared Sub Pump(done As Func(Of Boolean), milliseconds As Integer)
        Dim sw As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Do Until done() OrElse sw.ElapsedMilliseconds > milliseconds
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

End Class
