Imports System.IO
Imports System.Reflection

''' <summary>
''' Works the IDE's Build and Debug jobs as a user does, on the main form of the collection "IDE"
''' (Programmstart): the dialogs that come up are answered here (Antwort) instead of by the
''' Programmstart's guard, which would cancel the compiler's progress dialog. The compiler stand-in
''' is taken from the setting that stubs/setup-registry.sh writes (the program looks for it beside
''' itself, and in the test that is the runner's folder). Sources are written into a folder of their
''' own. Dispose restores what the job changed.
''' </summary>
Public Class Bedienung
    Implements IDisposable

    Public Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Public ReadOnly Haupt As ADbasic6.FHauptform
    Public ReadOnly Ordner As String = Path.Combine(Path.GetTempPath(), "ide-build-" & Guid.NewGuid().ToString("N"))
    ''' <summary>Dialogs that came up and were not answered by Antwort (title: text); each is cancelled.</summary>
    Public ReadOnly Boxen As New List(Of String)
    ''' <summary>Answers a dialog (returns True when it did).</summary>
    Public Antwort As Func(Of Form, Boolean)

    ''' <summary>The source the build and device jobs compile: it declares Data_7, counts Par_3 and sets FPar_4.</summary>
    Public Shared ReadOnly Quelle As String() = {
        "Dim Data_7[50] As Long",
        "Init:",
        "  Par_3 = 0",
        "Event:",
        "  Par_3 = Par_3 + 1",
        "  FPar_4 = Par_3 * 0.5"}

    Private ReadOnly Programmwache As Timer
    Private ReadOnly Wache As New Timer With {.Interval = 150}
    Private ReadOnly AlterKontext As Threading.SynchronizationContext
    Private Shared ReadOnly Programm As Assembly = GetType(ADbasic6.FHauptform).Assembly

    Public Sub New(ByVal P As Programmstart)
        Haupt = P.Haupt
        Directory.CreateDirectory(Ordner)
        Programmwache = CType(GetType(Programmstart).GetField("Wache", Alle).GetValue(P), Timer)
        Programmwache.Stop()
        ' The compiler dialog's worker reports back through the WinForms context of this thread.
        AlterKontext = Threading.SynchronizationContext.Current
        Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim Compiler As String = CStr(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Pelrolin Meßtechnik GmbH\ADwin", "ADbasic", Nothing))
        Dim Modul As Type = Programm.GetType("ADbasic6.ModulGlobal")
        Modul.GetField("ADbasicCompilerExe", Alle).SetValue(Nothing, Compiler)
        Modul.GetField("ADbasicCompilerT12Exe", Alle).SetValue(Nothing, Path.Combine(Path.GetDirectoryName(Compiler), "ADbasic_C.exe"))
        AddHandler Wache.Tick, AddressOf Dialoge_beantworten
        Wache.Start()
    End Sub

    Private Sub Dialoge_beantworten(ByVal sender As Object, ByVal e As EventArgs)
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList()
            If F Is Haupt OrElse Not F.Modal OrElse Not F.Visible Then Continue For
            If TypeOf F Is ADbasic6.FCompiler OrElse TypeOf F Is ADbasic6.FStopAndWaitForStop Then Continue For
            If TypeOf F Is ADbasic6.FLizenz Then F.DialogResult = DialogResult.Cancel : Continue For
            If Antwort IsNot Nothing AndAlso Antwort(F) Then Continue For
            Boxen.Add(F.Text & ": " & Meldung(F))
            F.DialogResult = DialogResult.Cancel
        Next
    End Sub

    ''' <summary>The text of a message box (Mono keeps it in the form's field msgbox_text).</summary>
    Public Shared Function Meldung(ByVal F As Form) As String
        Dim Feld As FieldInfo = F.GetType().GetField("msgbox_text", Alle)
        Return If(Feld Is Nothing, String.Join(" ", F.Controls.Cast(Of Control).Select(Function(c) c.Text)), CStr(Feld.GetValue(F)))
    End Function

    ''' <summary>Keeps a text for the test (True, for use in Antwort).</summary>
    Public Shared Function Gemerkt(ByRef Ziel As String, ByVal Text As String) As Boolean
        Ziel = Text
        Return True
    End Function

    ''' <summary>Closes a dialog with the given answer (True, for use in Antwort).</summary>
    Public Shared Function Beantworten(ByVal F As Form, ByVal Ergebnis As DialogResult) As Boolean
        F.DialogResult = Ergebnis
        Return True
    End Function

    ''' <summary>True for a message box (Mono's MessageBoxForm).</summary>
    Public Shared Function IstMeldung(ByVal F As Form) As Boolean
        Return F.GetType().GetField("msgbox_text", Alle) IsNot Nothing
    End Function

    ''' <summary>A field or property of any object, Friend and Private included.</summary>
    Public Shared Function Wert(ByVal Objekt As Object, ByVal Name As String) As Object
        Dim T As Type = Objekt.GetType()
        Do While T IsNot Nothing
            Dim Pr As PropertyInfo = T.GetProperty(Name, Alle Or BindingFlags.DeclaredOnly)
            If Pr IsNot Nothing Then Return Pr.GetValue(Objekt, Nothing)
            Dim Fe As FieldInfo = T.GetField(Name, Alle Or BindingFlags.DeclaredOnly)
            If Fe IsNot Nothing Then Return Fe.GetValue(Objekt)
            T = T.BaseType
        Loop
        Throw New MissingMemberException(Objekt.GetType().Name, Name)
    End Function

    Public Shared Sub Setzen(ByVal Objekt As Object, ByVal Name As String, ByVal Neu As Object)
        Dim T As Type = Objekt.GetType()
        Do While T IsNot Nothing
            Dim Fe As FieldInfo = T.GetField(Name, Alle Or BindingFlags.DeclaredOnly)
            If Fe IsNot Nothing Then Fe.SetValue(Objekt, Neu) : Return
            T = T.BaseType
        Loop
        Throw New MissingMemberException(Objekt.GetType().Name, Name)
    End Sub

    ''' <summary>Calls a method of any object, Private included.</summary>
    Public Shared Function Aufruf(ByVal Objekt As Object, ByVal Name As String, ParamArray ByVal Argumente As Object()) As Object
        Return Objekt.GetType().GetMethod(Name, Alle).Invoke(Objekt, Argumente)
    End Function

    ''' <summary>The program's default instance of a form (My.Forms), as FHauptform reaches it.</summary>
    Public Shared Function Standardinstanz(Of T)(ByVal Name As String) As T
        Dim Forms As Object = Programm.GetType("My.MyProject").GetProperty("Forms", Alle).GetValue(Nothing, Nothing)
        Return CType(Forms.GetType().GetProperty(Name, Alle).GetValue(Forms, Nothing), T)
    End Function

    Public ReadOnly Property Optionen As ADbasic6.FCompilerOptions
        Get
            Return Standardinstanz(Of ADbasic6.FCompilerOptions)("FCompilerOptions")
        End Get
    End Property

    Public ReadOnly Property Geraet As AlreVia.Driver.ADwinSystem
        Get
            Return Haupt.clADwinTimer.ADwinDevice
        End Get
    End Property

    ''' <summary>The error list (UCOutputFenster of the output pane).</summary>
    Public ReadOnly Property Ausgabe As ADbasic6.UCOutputFenster
        Get
            Return CType(Wert(Wert(Haupt, "UcAusgaben"), "OutputFenster"), ADbasic6.UCOutputFenster)
        End Get
    End Property

    Public Function Ausgabezeilen() As List(Of String)
        Return Ausgabe.InfoListe.Zeilen.Select(Function(z) z.Originalzeile).ToList()
    End Function

    ''' <summary>Lets the program run (timers, device reads) until Bedingung holds or the time is up.</summary>
    Public Shared Function Warten(ByVal Bedingung As Func(Of Boolean), Optional ByVal Sekunden As Integer = 10) As Boolean
        Dim Ende As Date = Now.AddSeconds(Sekunden)
        Do
            Application.DoEvents()
            If Bedingung() Then Return True
            Threading.Thread.Sleep(20)
        Loop While Now < Ende
        Return Bedingung()
    End Function

    ''' <summary>
    ''' Writes an ADbasic source with the IDE's file header (process number, delay, priority; a
    ''' process number of 0 makes a library) and
    ''' opens it in an editor window of the IDE, as File - Open does.
    ''' </summary>
    Public Function Oeffnen(ByVal Name As String, ByVal Prozessnummer As Integer, ByVal Delay As Integer, ByVal ParamArray Zeilen As String()) As ADbasic6.FEditorFenster
        Dim Datei As String = Path.Combine(Ordner, Name)
        Dim Kopf As String() = {
            "'<ADbasic Header, Headerversion 001.001>",
            If(Prozessnummer > 0, "' Process_Number                 = " & Prozessnummer, "' Lib_File                       = Yes"),
            "' Initial_Processdelay           = " & Delay,
            "' Eventsource                    = Timer",
            "' Control_long_Delays_for_Stop   = No",
            "' Priority                       = High",
            "' Version                        = 1",
            "' ADbasic_Version                = 6.0.0",
            "' Optimize                       = Yes",
            "' Optimize_Level                 = 1",
            "' Stacksize                      = 1000",
            "' Info_Last_Save                 = TEST  TEST\test",
            "'<Header End>"}
        File.WriteAllLines(Datei, Kopf.Concat(Zeilen).ToArray(), Text.Encoding.GetEncoding("ISO-8859-1"))
        Dim Fenster As ADbasic6.FEditorFenster = Haupt.neues_Editorfenster(Datei, True)
        Assert.NotNull(Fenster)
        Fenster.Activate()
        Application.DoEvents()
        Return Fenster
    End Function

    ''' <summary>Boots the device through Build - Boot ADwin (boot file from the settings' folder).</summary>
    Public Sub Booten()
        Haupt.ExAktionen(ADbasic6.FHauptform.eExAction.Boot)
        Assert.Equal("ADwin is booted", CType(Wert(Haupt, "ToolStripStatusLabel"), ToolStripItem).Text)
    End Sub

    ''' <summary>
    ''' Options - Compiler as a user fills it in: system, processor and device number, then OK.
    ''' Returns what the dialog showed before (system, processor, device number) for Zuruecksetzen.
    ''' </summary>
    Public Function Optionen_waehlen(ByVal System As String, ByVal Prozessor As String, ByVal Geraet As Integer) As Object()
        Dim Vorher As Object() = {CType(Wert(Optionen, "ComboBoxSystem"), ComboBox).Text, CType(Wert(Optionen, "ComboBoxProcessor"), ComboBox).Text, If(Optionen.shtDeviceNo > 0, CInt(Optionen.shtDeviceNo), 1)}
        Dim Alt As Func(Of Form, Boolean) = Antwort
        Antwort = Function(F As Form)
                      If Not TypeOf F Is ADbasic6.FCompilerOptions Then Return Alt IsNot Nothing AndAlso Alt(F)
                      CType(Wert(F, "ComboBoxSystem"), ComboBox).Text = System
                      Dim Liste As ComboBox = CType(Wert(F, "ComboBoxProcessor"), ComboBox)
                      Liste.SelectedIndex = Liste.FindStringExact(Prozessor)
                      CType(Wert(F, "DeviceComboBox1"), AlreVia.ADtools.DeviceComboBox).SetDeviceNumber(Geraet)
                      F.BeginInvoke(New MethodInvoker(AddressOf CType(Wert(F, "ButtonOK"), Button).PerformClick))
                      Return True
                  End Function
        Try
            Haupt.OptionsAktionen(ADbasic6.FHauptform.eOptionsAction.Compiler)
        Finally
            Antwort = Alt
        End Try
        Return Vorher
    End Function

    Public Sub Zuruecksetzen(ByVal Vorher As Object())
        Optionen_waehlen(CStr(Vorher(0)), CStr(Vorher(1)), CInt(Vorher(2)))
    End Sub

    ''' <summary>Sets the licensed state (full licence) for this test's own call; Dispose puts the previous state back.</summary>
    Public Sub Lizenziert()
        Dim Lizenz As Object = Standardinstanz(Of Object)("FLizenz")
        Lizenzstand = LizenzFelder.Select(Function(n) Wert(Lizenz, n)).ToArray()
        Dim Neu As Object() = {"Test", False, False, True}
        For i As Integer = 0 To LizenzFelder.Length - 1
            Setzen(Lizenz, LizenzFelder(i), Neu(i))
        Next
    End Sub
    Private Shared ReadOnly LizenzFelder As String() = {"Lizenzkey", "Version2", "Version3", "blnKeyIstGueltig"}
    Private Lizenzstand As Object()

    Public Sub Dispose() Implements IDisposable.Dispose
        Wache.Stop()
        If Lizenzstand IsNot Nothing Then
            For i As Integer = 0 To LizenzFelder.Length - 1
                Setzen(Standardinstanz(Of Object)("FLizenz"), LizenzFelder(i), Lizenzstand(i))
            Next
        End If
        For Each F As Form In Haupt.MdiChildren
            If TypeOf F Is ADbasic6.FEditorFenster AndAlso CType(F, ADbasic6.FEditorFenster).DateiInfo.DateiNameMitPfad().StartsWith(Ordner) Then
                CType(F, ADbasic6.FEditorFenster).DateiInfo.Geaendert = False
                F.Close()
            End If
        Next
        Application.DoEvents()
        Threading.SynchronizationContext.SetSynchronizationContext(AlterKontext)
        Programmwache.Start()
        Try
            Directory.Delete(Ordner, True)
        Catch ex As IOException
        End Try
    End Sub
End Class
