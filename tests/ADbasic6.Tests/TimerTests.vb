Imports AlreVia.Driver

''' <summary>
''' The cyclic update (Debug > Enable cyclic update) reads the ADwin CPU through ClassADwinTimer:
''' Pars, FPars and the processes, handed to the windows in its Neue_Daten event.
''' </summary>
Public Class TimerTests

    <Fact>
    Public Sub Timer_ReadsParsFParsAndProcessesOfTheCpu()
        Using Besitzer As New Form
            Dim Griff As IntPtr = Besitzer.Handle
            Dim Timer As New ADbasic6.ClassADwinTimer(Besitzer)
            Timer.ADwinDevice.DeviceNumber = 1
            Timer.ADwinDevice.Boot(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "adwin9.btl"))
            Timer.ADwinDevice.Pars(5).Value = 4711
            Timer.ADwinDevice.FPars(3).Value = 2.5

            Dim Daten As ADbasic6.ClassADwinTimer.ClassADwinDaten = Nothing
            AddHandler Timer.Neue_Daten, Sub(s, d) Daten = d
            Timer.Timer_ist_an = True
            Dim Ende As Date = Now.AddSeconds(10)
            Do While Daten Is Nothing AndAlso Now < Ende
                Application.DoEvents()
                Threading.Thread.Sleep(20)
            Loop
            Timer.Timer_ist_an = False

            Assert.NotNull(Daten)
            Assert.Equal(4711, Daten.Parameter(5))
            Assert.Equal(2.5, Daten.FParameterDouble(3))
            Assert.Equal(ProcessorType.T9, Daten.Processor_Type)
            Assert.Equal(ProcessStatus.NotLoaded, Daten.ProcessStatus(1))
            Assert.False(Daten.ProcessLoaded(1))
        End Using
    End Sub
End Class
