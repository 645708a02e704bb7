Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels

''' <summary>
''' The viewer's side of the link to the IDE. The IDE starts ADwinHelp.exe with its window handle
''' as the ID; both channel names carry it, so each IDE window pairs with its own viewer.
''' </summary>
Public Class cIPC
    ''' <summary>The IDE's object (proxy): Version for the watchdog, Open_Example for examples.</summary>
    Public IPC_ADwin_Server As IPC_ADbasic.IPC_ADBasic
    ''' <summary>The viewer's own object that the IDE calls.</summary>
    Private IPC_ADwinHelp_Server As New IPC_ADwinHelp.IPC_ADwinHelp
    Private IPC_ADwinHelp_ObjRef As ObjRef
    Private Hilfe As FHilfe

    Public Function Init_Server(ByVal ID As String, ByVal Form As FHilfe) As Boolean
        Try
            Hilfe = Form
            Dim channel As New Ipc.IpcChannel("IPC_ADwin_Help" & ID)
            ChannelServices.RegisterChannel(channel, False)
            IPC_ADwinHelp_ObjRef = RemotingServices.Marshal(IPC_ADwinHelp_Server, "Compiler_to_ADwinHelp")

            AddHandler IPC_ADwinHelp_Server.Hilfe_Aufrufen_Event, AddressOf Form.Hilfe_Aufrufen
            AddHandler IPC_ADwinHelp_Server.Hilfe_Reiter_aktivieren_Event, AddressOf Form.Hilfe_Reiter_Aufrufen
            AddHandler IPC_ADwinHelp_Server.InfoDatei_Erzeugen_Event, AddressOf Form.InfoDatei_Erzeugen
            AddHandler IPC_ADwinHelp_Server.Hilfe_beenden_Event, AddressOf Hilfe_Beenden

            ' Like the IDE's proxy, this one connects on its first call.
            IPC_ADwin_Server = CType(Activator.GetObject(GetType(IPC_ADbasic.IPC_ADBasic), _
                     "ipc://IPC_ADwin_Compiler" & ID & "/ADwinHelp_to_Compiler"), IPC_ADbasic.IPC_ADBasic)
            Return True

        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Remote calls arrive on a pool thread; the form is closed on its own thread.
    ''' </summary>
    Private Sub Hilfe_Beenden()
        If Hilfe.InvokeRequired Then
            Hilfe.BeginInvoke(New MethodInvoker(AddressOf Hilfe.Hilfe_Beenden))
        Else
            Hilfe.Hilfe_Beenden()
        End If
    End Sub

    ''' <summary>
    ''' Sends the code of an example to the IDE, which opens it in a new editor.
    ''' </summary>
    Public Sub IPC_Open_Example(ByVal S As String, ByVal Parameter As String)
        Try
            IPC_ADwin_Server.Open_Example(S, Parameter)
        Catch ex As Exception
            Fehlermeldung(ex)
        End Try
    End Sub
End Class
