Imports System.Threading.Tasks
Imports IPC_ADwinHelp.IPC_ADwinHelp

''' <summary>
''' The link between the IDE and the help viewer: the IDE's own cIPC (compiled in by path) drives
''' a real ADwinHelp.exe process, started the way the IDE starts it (its window handle as the ID).
''' </summary>
Public Class IpcTests

    Private Shared Function Rechtzeitig(ByVal Aktion As Action) As Boolean
        Return Task.Run(Aktion).Wait(30000)
    End Function

    <Fact>
    Public Sub Ide_CallsViewer_ViewerAnswersShowsHelpAndQuitsWithTheIde()
        Dim Haupt As New ADbasic6.FHauptform
        Dim ID As String = Haupt.Handle.ToString
        Dim Start As New ProcessStartInfo("mono", "ADwinHelp.exe " & ID)
        Start.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory
        Start.UseShellExecute = False
        Dim Hilfe As Process = Process.Start(Start)
        Try
            Dim IDE As New ADbasic6.cIPC(Haupt)
            ' The viewer needs a moment to start; until then Version fails.
            Dim Proxy As IPC_ADwinHelp.IPC_ADwinHelp = CType(Activator.GetObject(GetType(IPC_ADwinHelp.IPC_ADwinHelp), _
                "ipc://IPC_ADwin_Help" & ID & "/Compiler_to_ADwinHelp"), IPC_ADwinHelp.IPC_ADwinHelp)
            Dim Bereit As Boolean = False
            For i As Integer = 1 To 60
                Try
                    Dim v As String = Proxy.Version
                    Bereit = True
                    Exit For
                Catch ex As Exception
                    Threading.Thread.Sleep(500)
                End Try
            Next
            Assert.True(Bereit, "the viewer does not answer")

            IDE.IPC_Verbindung_Pruefen()
            Assert.Equal(GetType(IPC_ADwinHelp.IPC_ADwinHelp).Assembly.GetName.Version.ToString, IDE.IPC_version_Server)

            ' F1 on "Par": the call returns once the viewer has shown the page on its own thread (a help
            ' file that fails to load would hold it in an error box).
            Assert.True(Rechtzeitig(Sub() IDE.IPC_Hilfe_Aufrufen("/opt/ADwin/ADbasic_eng.chm", _
                New cAufr() {New cAufr(cAufr.etyp.S, "G2_Par"), New cAufr(cAufr.etyp.S, "Par"), New cAufr(131203)})))
            Assert.True(Rechtzeitig(Sub() IDE.IPC_Hilfe_Reiter_Index_Aufrufen("/opt/ADwin/ADbasic_eng.chm")))

            ' The viewer's watchdog asks the IDE every 10 s and quits with it: while the IDE answers
            ' the viewer stays, once the IDE's channel is gone it ends.
            Threading.Thread.Sleep(11000)
            Assert.False(Hilfe.HasExited)
            Runtime.Remoting.Channels.ChannelServices.UnregisterChannel(Runtime.Remoting.Channels.ChannelServices.GetChannel("ipc"))
            Assert.True(Hilfe.WaitForExit(25000))
        Finally
            If Not Hilfe.HasExited Then Hilfe.Kill()
            Haupt.Dispose()
        End Try
    End Sub
End Class
