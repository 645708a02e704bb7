' Links the compiler to the separate help program ADwinHelp.exe over .NET Remoting IPC in both
' directions. As a client it calls a remote IPC_ADwinHelp object. As a server it publishes an
' IPC_ADBasic object whose Open_example_Event is forwarded to the main form's Open_Example. Both
' channel names include the main form's window handle, which is also passed to ADwinHelp.exe as
' its argument so the two programs can find each other. Each public help call first runs
' IPC_Verbindung_Pruefen, which starts the help program and waits for it if the remote object does
' not answer.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports System.Runtime.Remoting.Channels.Ipc
Namespace ADbasic6
Public Class cIPC
    ' Wenn i.Call_ADwinHelpServer.IPC_Hilfe_Aufrufen(sender, eMenueHilfe.Index) aufgerufen wird, dann verbindet er sich
    ' mit ADwinHilfeForm Sub fIPC_Server_HilfeAufrufen

    Private IPC_ADwin_Help_Server As IPC_ADwinHelp.IPC_ADwinHelp = New IPC_ADwinHelp.IPC_ADwinHelp
    ' Er ähnelt Client Programmierung, nur das man jetzt einen ADwinHelp dazwischen einklinkt.
    Private IPC_Compiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler = IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler.ADbasic6

    Private IPC_ID As String = ""
    Public IPC_version_Server As String

    Private IPC_ADwin_Server As IPC_ADbasic.IPC_ADBasic = New IPC_ADbasic.IPC_ADBasic
    Private IPC_ADwin_ObjRef As ObjRef
    Public Sub HilfeProgrammStarten()
        Try
            ' Creating and disposing a WebBrowser only tests whether the browser control can be
            ' created; if it cannot, an error is reported and ADwinHelp.exe is not started.
            Dim TestProgramm As Windows.Forms.WebBrowser = New Windows.Forms.WebBrowser
            TestProgramm.Dispose()
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Kein_InternetExplorer, "")
            Exit Sub
        End Try

        ' Startet ADwinHelp.exe.
        Dim StartInfo As ProcessStartInfo
        StartInfo = New ProcessStartInfo(Application.StartupPath & "\" & "ADwinHelp.exe", IPC_ID)
        StartInfo.Arguments = IPC_ID
        Process.Start(StartInfo)
    End Sub

    ''' <summary>
    ''' Activator.GetObject only builds a proxy and makes no connection, so an absent help program
    ''' shows up later as an exception when a member is called.
    ''' </summary>
    Sub New(ByVal Form As FHauptform)
        ' Versucht als Client eine Verbindung zu ADwinHelp aufzubauen
        IPC_ADwin_Help_Server = DirectCast(Activator.GetObject(GetType(IPC_ADwinHelp.IPC_ADwinHelp), "ipc://IPC_ADwin_Help" & Form.Handle.ToString & "/Compiler_to_ADwinHelp"), IPC_ADwinHelp.IPC_ADwinHelp)
        ' IPC_ID must be set before Init_Server runs, because the server channel name is built
        ' from it.
        IPC_ID = Form.Handle.ToString 'Plattformunabhängig
        Init_Server(Form)
    End Sub

    Public Sub IPC_Verbindung_Pruefen()
        Try
            ' das darf kein Client abkönnen (anderes Programmiersprachen wie z.B. VB)
            IPC_version_Server = IPC_ADwin_Help_Server.Version
        Catch ex As Exception
            HilfeProgrammStarten()
            ' There are up to five attempts, with a 500 ms pause after each failure, so the wait
            ' is about 2.5 seconds; if the help program still does not answer, the loop ends
            ' without an error and the caller's next remote call may throw.
            Dim Anzahl_Schleifen As Integer = 1
            ' Nach HilfeProgrammStarten() muss ADwinHelp erst starten...
            Do
                Try
                    Dim versionsteset As String = IPC_ADwin_Help_Server.Version
                    Exit Do
                Catch ex2 As Exception
                    System.Threading.Thread.Sleep(500)
                    Anzahl_Schleifen += 1
                    If Anzahl_Schleifen > 5 Then Exit Do
                End Try
            Loop 'Nur als Sicherheitsschleife verwenden. IPC_ADwin_Help_Server.Version 
        End Try
    End Sub

    Public Sub IPC_Hilfe_Beenden()
        IPC_Verbindung_Pruefen()
        IPC_ADwin_Help_Server.Hilfe_beenden()
    End Sub

    Public Sub IPC_Hilfe_InfoDatei_Erzeugen(ByVal Datei As String)
        IPC_Verbindung_Pruefen()
        IPC_ADwin_Help_Server.InfoDatei_Erzeugen(Datei)
    End Sub

    Public Sub IPC_Hilfe_Reiter_Index_Aufrufen(ByVal Hilfe As String)
        IPC_Verbindung_Pruefen()
        IPC_ADwin_Help_Server.Hilfe_Reiter_aktivieren(Hilfe, IPC_ADwinHelp.IPC_ADwinHelp.eReiter.Index)
    End Sub

    Public Sub IPC_Hilfe_Reiter_Inhalt_Aufrufen(ByVal Hilfe As String)
        IPC_Verbindung_Pruefen()
        IPC_ADwin_Help_Server.Hilfe_Reiter_aktivieren(Hilfe, IPC_ADwinHelp.IPC_ADwinHelp.eReiter.Inhalt)
    End Sub


    Public Function Get_ADwin_System() As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem
        Dim Result As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem

        ' Only GoldII and ProII are mapped; any other setting leaves Result at the enum's default
        ' value.
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII
                Result = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.GoldII
            Case FCompilerOptions.eADwinSystem.ProII
                Result = IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.ProII
        End Select

        Return Result
    End Function

    Public Sub IPC_Hilfe_Aufrufen(ByVal Hilfe As String, ByVal Aufrufe() As IPC_ADwinHelp.IPC_ADwinHelp.cAufr)
        IPC_Verbindung_Pruefen()
        Dim ADwinSystem As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem = Get_ADwin_System()
        IPC_ADwin_Help_Server.Hilfe_Aufrufen(IPC_Compiler, ADwinSystem, Hilfe, Aufrufe)
    End Sub

    Public Function Init_Server(ByVal Form As FHauptform) As Boolean
        Try
            ' ADwinHelp.exe sucht diesen Connect
            ChannelServices.RegisterChannel(New IpcChannel("IPC_ADwin_Compiler" & IPC_ID), False)
            IPC_ADwin_ObjRef = RemotingServices.Marshal(IPC_ADwin_Server, "ADwinHelp_to_Compiler")
            AddHandler IPC_ADwin_Server.Open_example_Event, New IPC_ADbasic.IPC_ADBasic.Open_example_EventEventHandler(AddressOf Form.Open_Example)
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
        Return False
    End Function

End Class
End Namespace
