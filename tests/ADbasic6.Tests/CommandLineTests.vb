Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The IDE's command line, each run as a program of its own (ADbasic6.exe beside the tests), as a
''' user starts it: a file to open with /RTF (exported beside itself), and a TiCoBasic file, which
''' is handed to the TiCoBasic program without the IDE's window; /HD and a missing file alone, which end by themselves.
''' </summary>
Public Class CommandLineTests

    Private Shared Function Starten(ByVal ParamArray Argumente As String()) As Process
        Dim Info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ADbasic6.exe") & """ " & String.Join(" ", Argumente.Select(Function(a) """" & a & """")))
        Info.UseShellExecute = False
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Return Process.Start(Info)
    End Function

    <Fact>
    Public Sub DateiMitRTF_WirdBeiSichExportiert()
        Dim Datei As String = Path.Combine(ProjectTests.Ordner(), "aufruf.bas")
        ProjectTests.Quelle(Datei, 5)
        Dim Rtf As String = Path.ChangeExtension(Datei, ".rtf")
        Dim P As Process = Starten(Datei, "/RTF")
        Try
            ' The export comes before the licence dialog, which a start without key shows.
            Dim Bis As Date = Now.AddSeconds(90)
            While Not File.Exists(Rtf) AndAlso Not P.HasExited AndAlso Now < Bis
                Threading.Thread.Sleep(200)
            End While
            Threading.Thread.Sleep(500)
            Dim Inhalt As String = File.ReadAllText(Rtf)
            Assert.StartsWith("{\rtf1", Inhalt)
            Assert.Contains("{\colortbl", Inhalt)
            Assert.Contains("Par_1", Inhalt)
            Assert.Contains("' TODO: zaehlen", Inhalt)
            ' One paragraph a line of the editor: the header it does not show is not exported.
            Assert.Equal(4, Inhalt.Split({"\par"}, StringSplitOptions.None).Length)
            Assert.DoesNotContain("Header End", Inhalt)
        Finally
            If Not P.HasExited Then P.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub TiCoBasicDatei_GehtAnTiCoBasic_OhneFenster()
        Dim O As String = ProjectTests.Ordner()
        Dim Datei As String = Path.Combine(O, "tico.bas")
        File.WriteAllText(Datei, "'<TiCoBasic Header, Headerversion 001.001>" & vbCrLf & "Event:" & vbCrLf)
        ' The TiCoBasic program the registry names: here a script that notes what it was given.
        Dim Programm As String = Path.Combine(O, "ticobasic.sh")
        Dim Aufruf As String = Path.Combine(O, "aufruf.txt")
        File.WriteAllText(Programm, "#!/bin/sh" & vbLf & "echo ""$@"" > '" & Aufruf & "'" & vbLf)
        Process.Start("chmod", "+x """ & Programm & """").WaitForExit()
        Const Schluessel As String = "SOFTWARE\Pelrolin Meßtechnik GmbH\ADwin"
        Dim Vorher As Object = Registry.LocalMachine.CreateSubKey(Schluessel).GetValue("TiCobasic")
        Eintragen(Schluessel, Programm)
        Try
            Dim P As Process = Starten(Datei)
            ' The start is cancelled before the main window is made: the program ends by itself.
            Assert.True(P.WaitForExit(60000))
            Dim Bis As Date = Now.AddSeconds(10)
            While Not File.Exists(Aufruf) AndAlso Now < Bis
                Threading.Thread.Sleep(200)
            End While
            Assert.Equal(Datei, File.ReadAllText(Aufruf).Trim())
        Finally
            Eintragen(Schluessel, Vorher)
        End Try
    End Sub

    <Fact>
    Public Sub HD_EndetStill()
        Dim Datei As String = Path.Combine(ProjectTests.Ordner(), "still.bas")
        ProjectTests.Quelle(Datei, 5)
        Dim P As Process = Starten("/HD", Datei)
        Try
            ' The hidden start still shows the licence dialog: it is answered with Cancel (Escape).
            Dim Anzeige As IntPtr = XOpenDisplay(IntPtr.Zero)
            Dim Bis As Date = Now.AddSeconds(90)
            While Not P.WaitForExit(1000) AndAlso Now < Bis
                Dim Taste As UInteger = XKeysymToKeycode(Anzeige, New IntPtr(&HFF1B))
                XTestFakeKeyEvent(Anzeige, Taste, True, IntPtr.Zero) : XTestFakeKeyEvent(Anzeige, Taste, False, IntPtr.Zero) : XFlush(Anzeige)
            End While
            Assert.True(P.HasExited)
            Assert.Equal(0, P.ExitCode)
        Finally
            If Not P.HasExited Then P.Kill()
        End Try
    End Sub

    <Fact>
    Public Sub NurFehlendeDatei_EndetOhneFenster()
        Dim P As Process = Starten(Path.Combine(ProjectTests.Ordner(), "fehlt.bas"))
        Try
            ' Nothing opened: the program ends before the licence dialog and the empty editor.
            Assert.True(P.WaitForExit(60000))
            Assert.Equal(0, P.ExitCode)
        Finally
            If Not P.HasExited Then P.Kill()
        End Try
    End Sub

    Private Declare Function XOpenDisplay Lib "libX11.so.6" (ByVal Name As IntPtr) As IntPtr
    Private Declare Function XKeysymToKeycode Lib "libX11.so.6" (ByVal Anzeige As IntPtr, ByVal Keysym As IntPtr) As Byte
    Private Declare Function XTestFakeKeyEvent Lib "libXtst.so.6" (ByVal Anzeige As IntPtr, ByVal Taste As UInteger, ByVal Gedrueckt As Boolean, ByVal Verzoegerung As IntPtr) As Integer
    Private Declare Function XFlush Lib "libX11.so.6" (ByVal Anzeige As IntPtr) As Integer

    ''' <summary>Sets (with Nothing: removes) the value TiCobasic, written out for the program to read.</summary>
    Private Shared Sub Eintragen(ByVal Schluessel As String, ByVal Wert As Object)
        Using K As RegistryKey = Registry.LocalMachine.CreateSubKey(Schluessel)
            If Wert Is Nothing Then K.DeleteValue("TiCobasic", False) Else K.SetValue("TiCobasic", Wert)
            K.Flush()
        End Using
    End Sub
End Class
