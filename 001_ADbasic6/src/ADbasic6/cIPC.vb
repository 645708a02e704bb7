' Connects the compiler to a separate help program over .NET remoting IPC, acting as both client
' and server. The constructor builds a proxy to the help program's channel and derives a channel
' ID from the main form's window handle. It then publishes a local server object, so the help
' program can call back and have its example-open event routed to the form. Each help request
' first runs the connection check, which starts the help program and waits for it if the proxy
' cannot answer.
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Channels
Imports ADbasic6.ModulGlobal

Namespace ADbasic6
	Public Class cIPC
		''' <summary>
		''' The instance created here is replaced in the constructor by a remoting proxy to the help
		''' program.
		''' </summary>
		Private IPC_ADwin_Help_Server As New IPC_ADwinHelp.IPC_ADwinHelp ' Server zeigt auf nichts
		Private IPC_Compiler As IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler = IPC_ADwinHelp.IPC_ADwinHelp.eADwinCompiler.ADbasic6
		''' <summary>
		''' Holds the main form's window handle as text; it suffixes the local channel name and is
		''' passed as the help program's command-line argument.
		''' </summary>
		Private IPC_ID As String = ""
		Public IPC_version_Server As String
		Private IPC_ADwin_Server As New IPC_ADbasic.IPC_ADBasic

		Private IPC_ADwin_ObjRef As ObjRef




		Public Sub HilfeProgrammStarten()
			Dim WebNavigator As System.Windows.Forms.WebBrowser
			Dim Parameter As System.Diagnostics.ProcessStartInfo


			Try
				' Creating and disposing a WebBrowser only tests that the control can be made; if
				' that throws, an error is shown and the help program is not started.
				WebNavigator = New System.Windows.Forms.WebBrowser
				WebNavigator.Dispose()
			Catch ex As Exception
				Fehlermeldung(eFehlermeldung.Kein_InternetExplorer, "")
				Exit Sub
			End Try


			Parameter = New System.Diagnostics.ProcessStartInfo(IO.Path.Combine(Application.StartupPath, "ADwinHelp.exe"), IPC_ID)
			Parameter.Arguments = IPC_ID
			System.Diagnostics.Process.Start(Parameter)

		End Sub

		Public Sub New(ByVal Form As FHauptform)
			IPC_ADwin_Help_Server = System.Activator.GetObject( _
					 GetType(IPC_ADwinHelp.IPC_ADwinHelp), _
					 "ipc://IPC_ADwin_Help" & Form.Handle.ToString & "/Compiler_to_ADwinHelp")

			' Must be set before Init_Server, because the local channel name there is built from
			' this ID.
			IPC_ID = Form.Handle.ToString

			Init_Server(Form)
		End Sub


		Public Sub IPC_Verbindung_Pruefen()

			Try
				' Reading Version is a remote call used only to test whether the help program
				' answers.
				IPC_version_Server = IPC_ADwin_Help_Server.Version ' Kontrolle, ob bereits ein Term existiert

			Catch ex As Exception
				HilfeProgrammStarten()

				' After starting the help program, it polls Version every 500 ms; n goes from 1 to
				' 6 over five failed attempts, so it gives up after about 2.5 s and returns
				' without reporting whether the connection came up.
				Dim n As Integer = 1
				While True
					Try
						Dim a As String = IPC_ADwin_Help_Server.Version
						Exit Sub
					Catch ex2 As Exception
						Threading.Thread.Sleep(500)
						n = n + 1
						If n > 5 Then Exit Sub
					End Try
				End While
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
		''' <summary>
		''' Translates the compiler option into the help program's system enum; ProII maps to ProI,
		''' like Pro, and any value not listed returns the enum's default.
		''' </summary>
		Public Function Get_ADwin_System() As IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem
			Select Case FCompilerOptions.ADwinSystem
				Case FCompilerOptions.eADwinSystem.Pro
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.ProI
				Case FCompilerOptions.eADwinSystem.Gold
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.GoldI
				Case FCompilerOptions.eADwinSystem.L16
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.L16
				Case FCompilerOptions.eADwinSystem.Card
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.Katze
				Case FCompilerOptions.eADwinSystem.X
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.X1
				Case FCompilerOptions.eADwinSystem.GoldIII
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.GoldIII
				Case FCompilerOptions.eADwinSystem.GoldII
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.GoldII
				Case FCompilerOptions.eADwinSystem.ProII
					Return IPC_ADwinHelp.IPC_ADwinHelp.eADwinSystem.ProI
			End Select
		End Function

		Public Sub IPC_Hilfe_Aufrufen(ByVal Hilfe As String, ByVal Aufrufe As IPC_ADwinHelp.IPC_ADwinHelp.cAufr())


			IPC_Verbindung_Pruefen()
			IPC_ADwin_Help_Server.Hilfe_Aufrufen(IPC_Compiler, Get_ADwin_System, Hilfe, Aufrufe)
		End Sub


		Public Function Init_Server(ByVal Form As FHauptform) As Boolean
			Try
				' The help program reaches this channel as "IPC_ADwin_Compiler" plus the handle,
				' with the object published under "ADwinHelp_to_Compiler"; any failure is shown in
				' a message box and returns False.
				Dim channel As New Ipc.IpcChannel("IPC_ADwin_Compiler" & IPC_ID)
				ChannelServices.RegisterChannel(channel, False)
				IPC_ADwin_ObjRef = RemotingServices.Marshal(IPC_ADwin_Server, "ADwinHelp_to_Compiler")

				' When the help program raises Open_example_Event on the published object, the
				' form's Open_Example handler runs.
				AddHandler IPC_ADwin_Server.Open_example_Event, AddressOf Form.Open_Example

				Return True

			Catch ex As Exception
				MessageBox.Show(ex.Message)
				Return False
			End Try
		End Function

	End Class
End Namespace
