' Polls an ADwin system on a WinForms timer and hands each snapshot to the owner form. Each 200 ms
' tick starts a background read of the CPU's parameters, workload, free memory and process states
' into the one shared ClassADwinDaten, unless a read is still pending. When the read finishes, its
' callback marshals onto the owner form's thread. There, Neue_Daten is raised on success; on
' failure the timer is stopped and the shutdown and error events are raised.
' ADwin_DatenLesenTaskAktiv is the guard between ticks and reads, and ClassADwinDaten also formats
' the float parameters for display.
Imports AlreVia.Driver
Imports ADbasic6

Namespace ADbasic6
Public Class ClassADwinTimer
#Region "Public Events"
    ''' <summary>
    ''' Raised when the timer goes from on to off, either through the Timer_ist_an setter or after a
    ''' failed read.
    ''' </summary>
    Public Event Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
    ''' <summary>
    ''' Carries lastTimerErrorMessage, the message kept from the failed read.
    ''' </summary>
    Public Event Timer_error(ByVal Sender As ClassADwinTimer, ByVal errorMessage As String)
    ''' <summary>
    ''' Every raise passes the same ADwinDaten instance, so receivers hold an object that the next
    ''' read overwrites in place.
    ''' </summary>
    Public Event Neue_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinDaten)

#End Region

    Private BesitzerForm As Form
    Public ADwinDevice As New ADwinSystem()

    Private Durchgangszaehler As Integer
    Private IntTransferArr(100) As Integer

    Private Timer As System.Windows.Forms.Timer
    ''' <summary>
    ''' The setter raises Timer_hat_sich_abgeschaltet only on a real on-to-off change; setting False
    ''' while already off raises nothing.
    ''' </summary>
    Public Property Timer_ist_an() As Boolean
        Get
            Return Timer.Enabled
        End Get
        Set(ByVal value As Boolean)
            Dim war_an As Boolean = Timer.Enabled

            Durchgangszaehler = 10

            Timer.Enabled = value
            If Not value = war_an Then
                If Not value Then
                    RaiseEvent Timer_hat_sich_abgeschaltet(Me)
                End If
            End If
        End Set
    End Property


    Public cTiCo As New ClassTiCo(ADwinDevice, BesitzerForm)


    Public ADwinDaten As New ClassADwinDaten

    ''' <summary>
    ''' Written on the worker thread by ADwinDaten_lesen and read on the UI thread after the Invoke
    ''' in the callback.
    ''' </summary>
    Private lastTimerErrorMessage As String = ""

    Public Enum eDatenErgebnis
        DatenGelesen
        DatenNichtGelesen
        Fehler
        FalscherTreiber
    End Enum
    ''' <summary>
    ''' Starts as DatenGelesen, the enum's default value, and keeps the outcome of the latest read
    ''' until the next one overwrites it.
    ''' </summary>
    Private ErgebnisADwinDaten_lesen As eDatenErgebnis

    ''' <summary>
    ''' Set True right after BeginInvoke in Timer_Tick and cleared in the completion handler's
    ''' Finally, both on the UI thread; while it is True, ticks start no new read, so reads never
    ''' overlap.
    ''' </summary>
    Private ADwin_DatenLesenTaskAktiv As Boolean = False
    ''' <summary>
    ''' BeginInvoke on this delegate runs ADwinDaten_lesen on a thread-pool thread and then calls
    ''' AdwinDaten_gelesen_Callback on that thread.
    ''' </summary>
    Private Delegate Sub ADwinDaten_lesen_Task(ByVal DeviceNo As Integer, ByVal ModulNr As Integer)


#Region "Public Enumerations"

    Public Enum eTiCoTriggerTyp
        Timer
        Extern
        None
        ADwinCPU
    End Enum
#End Region

    Public Sub AllesLesen()
        Durchgangszaehler = 10
    End Sub

    ''' <summary>
    ''' The timer is created disabled, so polling starts only once Timer_ist_an is set True; F must
    ''' be a live form, because completions are marshalled through it.
    ''' </summary>
    Sub New(ByVal F As Form)
        BesitzerForm = F
        Timer = New System.Windows.Forms.Timer()
        Timer.Interval = 200
        AddHandler Timer.Tick, AddressOf Timer_Tick
        AlreVia.Driver.Tools.SetExtendedDebugPattern("AdWiN_All")
        ADwinSystem.Language = 1
    End Sub

    ''' <summary>
    ''' Runs on the owner form's thread. If the timer was switched off during the read, the outcome
    ''' is dropped. On Fehler the timer is disabled before the shutdown and error events are raised,
    ''' in that order. DatenNichtGelesen raises nothing. The Finally clears the busy flag even when
    ''' a handler throws, so later ticks can read again.
    ''' </summary>
    Private Sub ADwinDatenLesen_istBeendet()
        Try
            If Timer.Enabled Then
                'Neue_Daten aktivieren
                If ErgebnisADwinDaten_lesen = eDatenErgebnis.DatenGelesen Then
                    RaiseEvent Neue_Daten(Me, ADwinDaten)
                End If
                If ErgebnisADwinDaten_lesen = eDatenErgebnis.Fehler Then
                    Timer.Enabled = False
                    RaiseEvent Timer_hat_sich_abgeschaltet(Me)
                    RaiseEvent Timer_error(Me, lastTimerErrorMessage)
                End If
                If ErgebnisADwinDaten_lesen = eDatenErgebnis.FalscherTreiber Then
                    Timer.Enabled = False
                    Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
                    RaiseEvent Timer_hat_sich_abgeschaltet(Me)
                End If
            End If
        Finally
            ADwin_DatenLesenTaskAktiv = False
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the worker thread. Invoke blocks it until ADwinDatenLesen_istBeendet has finished on
    ''' the UI thread, and any exception from the Invoke is swallowed.
    ''' </summary>
    Private Sub AdwinDaten_gelesen_Callback(ByVal ar As IAsyncResult)
        Try
            Dim inv As New MethodInvoker(AddressOf ADwinDatenLesen_istBeendet)
            Debug.WriteLine("->Invoke")
            BesitzerForm.Invoke(inv)
            Debug.WriteLine("<-Invoke")
        Catch ex As Exception
            'Wenn das Fenster schon zu ist dann ist es normal, wenn es zu einer Exception kommt
        End Try

    End Sub


    ''' <summary>
    ''' DatenNichtGelesen is the one outcome for which the completion handler raises no event.
    ''' </summary>
    Public Sub Fehler_Loeschen()
        ErgebnisADwinDaten_lesen = eDatenErgebnis.DatenNichtGelesen
    End Sub

    ''' <summary>
    ''' Uses its own ADwinSystem set to the given device number instead of the shared ADwinDevice.
    ''' Every path sets ErgebnisADwinDaten_lesen, and any exception is turned into Fehler with its
    ''' message. When isADsimDeskBTL is True, lastTimerErrorMessage is left unchanged, so
    ''' Timer_error carries whatever message is left from earlier.
    ''' </summary>
    Private Sub ADwinDaten_lesen(ByVal DeviceNo As Integer, ByVal ModulNr As Integer)
        Dim myADwin As New ADwinSystem
        myADwin.DeviceNumber = DeviceNo

        'einfachste Kontrolle ob es sich um ein Gerät handelt:
        Try
            If myADwin.isADsimDeskBTL() Then
                ErgebnisADwinDaten_lesen = eDatenErgebnis.Fehler
                Exit Sub
            End If
        Catch ex As Exception
            lastTimerErrorMessage = ex.Message
            ErgebnisADwinDaten_lesen = eDatenErgebnis.Fehler
            Exit Sub
        End Try

        Try
            ErgebnisADwinDaten_lesen = CPU_Daten_lesen(myADwin)
        Catch ex As Exception
            lastTimerErrorMessage = ex.Message
            ErgebnisADwinDaten_lesen = eDatenErgebnis.Fehler
        End Try

    End Sub

    ''' <summary>
    ''' Reads what the ADbasic windows show from the ADwin CPU: Par_1 to Par_80, FPar_1 to FPar_80,
    ''' workload, free memory and the state of processes 1 to 15 (delay, frequency text, priority,
    ''' trigger, debug, timing and stack-test flags, lost events, debug error code).
    ''' </summary>
    Private Function CPU_Daten_lesen(ByVal myADwin As ADwinSystem) As eDatenErgebnis
        With ADwinDaten
            .Processor_Type = myADwin.ProcessorType
            ' FirstArrayIndex.One makes Pars(i) hold Par_i, so index i maps straight to index i of
            ' ADwinDaten; index 0 of the target arrays is never written.
            Dim Pars() As Integer = myADwin.Pars.GetAsArray(FirstArrayIndex.One)
            Dim FPars() As Double = myADwin.FPars.GetAsArrayDouble(FirstArrayIndex.One)
            For i As Integer = 1 To 80
                .Parameter(i) = Pars(i)
                .FParameterDouble(i) = FPars(i)
                ' The Single copy feeds FPar_Darstellung, and the Double copy feeds the two double
                ' formatters.
                .FParameter(i) = CSng(FPars(i))
            Next
            .Auslastung = myADwin.Workload

            ' Only memory types the processor reports are written; the other Mem_ fields keep
            ' their values from earlier reads. The \ is integer division, e.g. 1,049,000 \ 1024 =
            ' 1024.
            For Each Typ As MemoryTypes.Type In myADwin.ProcessorInfo.ValidMemoryTypes
                Select Case Typ
                    Case MemoryTypes.Type.TransputerMemory : .Mem_Transputer = myADwin.GetFreeMemory(Typ)
                    Case MemoryTypes.Type.PM : .Mem_PM = myADwin.GetFreeMemory(Typ)
                    Case MemoryTypes.Type.EM : .Mem_EM = myADwin.GetFreeMemory(Typ)
                    Case MemoryTypes.Type.DM : .Mem_DM = myADwin.GetFreeMemory(Typ)
                    Case MemoryTypes.Type.DX : .Mem_DX = myADwin.GetFreeMemory(Typ)
                    ' T12 and T12.1: CM and UM go to the PM and DX fields, which show them in KiB.
                    Case MemoryTypes.Type.CM : .Mem_PM = myADwin.GetFreeMemory(Typ) \ 1024
                    Case MemoryTypes.Type.UM : .Mem_DX = myADwin.GetFreeMemory(Typ) \ 1024
                End Select
            Next

            ' Cleared first, then set in the loop when any process's DebugInfo is nonzero;
            ' unloaded processes get DebugInfo 0, so they never set it.
            .DebugFehlerVorhanden = False
            For Pro As Integer = 1 To 15
                Dim Info As ProcessInfo = myADwin.Processes(Pro).Info
                .ProcessStatus(Pro) = Info.Status
                ' Other statuses count as not loaded; their flags are zeroed below, while
                ' Globaldelay keeps its value from the last loaded read.
                .ProcessLoaded(Pro) = (Info.Status = ProcessStatus.Stopped Or Info.Status = ProcessStatus.Running Or Info.Status = ProcessStatus.TryingToStop)
                .FrequenzText(Pro) = ""
                If .ProcessLoaded(Pro) Then
                    .Globaldelay(Pro) = myADwin.Processes(Pro).Delay
                    .ProcessHigh(Pro) = (Info.Priority = ProcessPriority.High)
                    .TriggerExtern(Pro) = (Info.TriggerSource = ProcessTriggerSource.External)
                    ' GetValueOrDefault turns an unknown (Nothing) flag into False.
                    .MitDebugInformation(Pro) = Info.HasDebugInfo.GetValueOrDefault
                    .MitTimingInformation(Pro) = Info.HasTimingInfo.GetValueOrDefault
                    .MitStackTest(Pro) = Info.HasStackSizeInfo.GetValueOrDefault
                    .T12LostEvents(Pro) = Info.LostEvents
                    .DebugInfo(Pro) = Info.DebugErrorCode
                    ' Same text as for the TiCo: "≈ frequency    ≈ period" of the process cycle.
                    If Not .TriggerExtern(Pro) AndAlso .Globaldelay(Pro) > 0 Then
                        Try
                            .FrequenzText(Pro) = " ≈ " & Info.Frequency.ToString("0.###") & "    ≈ " & Info.Delay.ToString(AlreVia.Driver.TimeSpan.PrefixFormat.optimal, "0.#####")
                        Catch ex As Exception
                        End Try
                    End If
                Else
                    .ProcessHigh(Pro) = False
                    .TriggerExtern(Pro) = False
                    .MitDebugInformation(Pro) = False
                    .MitTimingInformation(Pro) = False
                    .MitStackTest(Pro) = False
                    .T12LostEvents(Pro) = 0
                    .DebugInfo(Pro) = 0
                End If
                If .DebugInfo(Pro) <> 0 Then .DebugFehlerVorhanden = True
            Next
            ' The timing analyser's words (Data_250, 1 to 165: a marker per process 1 to 10 and a
            ' block of 15 words at process * 15), read while a process has timing information.
            If .MitTimingInformation.Any(Function(Mit) Mit) Then
                myADwin.Datas(250).GetAsInteger(1, 165, .TimingDaten, 1)
            End If
        End With
        ' Failures reach the caller as exceptions, which ADwinDaten_lesen turns into Fehler.
        Return eDatenErgebnis.DatenGelesen
    End Function
    Public Function Lesen_ist_aktiv() As Boolean
        Return ADwin_DatenLesenTaskAktiv
    End Function
    ''' <summary>
    ''' Setting the flag after BeginInvoke still holds: the completion is marshalled to this same UI
    ''' thread and cannot run before this handler returns.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Not ADwin_DatenLesenTaskAktiv Then
            Dim DatenLesenTask As New ADwinDaten_lesen_Task(AddressOf ADwinDaten_lesen)
            DatenLesenTask.BeginInvoke(ADwinDevice.DeviceNumber, FCompilerOptions.intModulAddress, AddressOf AdwinDaten_gelesen_Callback, Nothing)
            ADwin_DatenLesenTaskAktiv = True
        End If
    End Sub

    ''' <summary>
    ''' Arrays are declared one larger than their counts, so indexes 1 to 80 match Par numbers and
    ''' indexes 1 to 15 match process numbers.
    ''' </summary>
    Public Class ClassADwinDaten
        Public Parameter(80) As Integer
        Public FParameter(80) As Single
        ''' <summary>
        ''' Receives the factor computed by the last FPar_Darstellung call for the index; it stays
        ''' -40 until a finite value has been formatted.
        ''' </summary>
        Public FPar_Stellen(80) As Integer  'wie viele Stellen sollen angezeigt werden
        Public FPar_Stellen_Double(80) As Integer
        Public FParameterDouble(80) As Double

        Public Auslastung As Integer
        Public Mem_DM As Integer
        Public Mem_DX As Integer
        Public Mem_EM As Integer
        Public Mem_PM As Integer
        Public Mem_SX As Integer
        Public TiCoFrequenz As Integer
        Public TiCoVorhanden As Boolean
        Public Mem_Transputer As Integer

        Public Globaldelay(15) As Integer
        ''' <summary>
        ''' CPU_Daten_lesen fills it from the process's own frequency and delay.
        ''' </summary>
        Public FrequenzText(15) As String 'Wird berechnet aus Globaldelay und TiCoFrequenz
        Public TriggerExtern(15) As Boolean
        Public ProcessStatus(15) As ProcessStatus
        Public ProcessLoaded(15) As Boolean
        Public T12LostEvents(15) As Integer
        Public ProcessHigh(15) As Boolean
        Public MitTimingInformation(15) As Boolean
        Public MitDebugInformation(15) As Boolean
        Public MitStackTest(15) As Boolean
        Public Processor_Type As ProcessorType
        Public DebugInfo(15) As Integer
        Public DebugFehlerVorhanden As Boolean

        Public TimingDaten(200) As Integer
        Public Registers(14) As Integer

        Public TiCoImReset As Boolean
        Public TiCoTriggerTyp(4) As eTiCoTriggerTyp

        Public Sub New()
            For I As Integer = 0 To 80
                FPar_Stellen(I) = -40
                FPar_Stellen_Double(I) = -40
            Next I
        End Sub

        ''' <summary>
        ''' Faktor = floor(log10 |x|) + 1 sets the decimals. 123.4 gives 3, so "f4" gives
        ''' "123.4000". 0.00123 gives -2, so "f9" gives "0.001230000". Zero takes "f7". Magnitudes
        ''' of 1e6 and up (Faktor 7 or more) or below 1e-5 (Faktor -5 or less) use "E6". Infinity
        ''' and NaN return before the Try, so FPar_Stellen is not updated for them.
        ''' </summary>
        Public Function FPar_Darstellung(ByVal index As Integer) As String
            Dim Faktor As Integer
            Dim fWert As Single


            fWert = FParameter(index)
            If Single.IsInfinity(fWert) Then
                Return "#INF"
            ElseIf Single.IsNaN(fWert) Then
                Return "#NAN"
            End If

            Faktor = FPar_Stellen(index)
            Try
                If (fWert = 0) Then
                    'Auf 0.000000E+000 setzen
                    Faktor = 0
                Else
                    'Ermittle die Anzahl der Ziffern vor dann nach dem Komma
                    Faktor = CInt(Int(Math.Log10(Math.Abs(fWert)))) + 1
                End If


                If Faktor >= 7 Or Faktor < -4 Then
                    Return fWert.ToString("E6")
                Else
                    If Faktor >= 0 Then
                        If Faktor < 7 Then
                            Return fWert.ToString("f" & (7 - Faktor).ToString)
                        Else
                            Return fWert.ToString("f0")
                        End If
                    Else
                        Return fWert.ToString("f" & (Math.Abs(Faktor) + 7).ToString)
                    End If
                End If
            Finally
                'nach den Ergebnissen wieder die Darstellung so wählen, wie es zum Parameter des nächsten Durchlaufs passt!
                FPar_Stellen(index) = Faktor
            End Try

        End Function

        ''' <summary>
        ''' Same rule as FPar_Darstellung for the Double value. It shares FPar_Stellen_Double with
        ''' the 15-digit formatter, so whichever runs last leaves its factor there.
        ''' </summary>
        Public Function FPar_Darstellung_Double_7Stellen(ByVal index As Integer) As String
            Dim Faktor As Integer
            Dim fWert As Double

            fWert = FParameterDouble(index)
            If Double.IsInfinity(fWert) Then
                Return "#INF"
            ElseIf Double.IsNaN(fWert) Then
                Return "#NAN"
            End If

            Faktor = FPar_Stellen_Double(index)

            Try
                If (fWert = 0) Then
                    'Auf 0.000000E+000 setzen
                    Faktor = 0
                Else
                    'Ermittle die Anzahl der Ziffern vor dann nach dem Komma
                    Faktor = CInt(Int(Math.Log10(Math.Abs(fWert)))) + 1
                End If


                If Faktor >= 7 Or Faktor < -4 Then
                    Return fWert.ToString("E6")
                Else
                    If Faktor >= 0 Then
                        If Faktor < 7 Then
                            Return fWert.ToString("f" & (7 - Faktor).ToString)
                        Else
                            Return fWert.ToString("f0")
                        End If
                    Else
                        Return fWert.ToString("f" & (Math.Abs(Faktor) + 7).ToString)
                    End If
                End If
            Finally
                'nach den Ergebnissen wieder die Darstellung so wählen, wie es zum Parameter des nächsten Durchlaufs passt!
                FPar_Stellen_Double(index) = Faktor
            End Try

        End Function

        ''' <summary>
        ''' 15-digit variant: 3.5 gives Faktor 1, so "f14" gives "3.50000000000000". Magnitudes of
        ''' 1e14 and up or below 1e-5 use "E14".
        ''' </summary>
        Public Function FPar_Darstellung_Double_15Stellen(ByVal index As Integer) As String
            Dim Faktor As Integer
            Dim fWert As Double

            fWert = FParameterDouble(index)
            If Double.IsInfinity(fWert) Then
                Return "#INF"
            ElseIf Double.IsNaN(fWert) Then
                Return "#NAN"
            End If

            Faktor = FPar_Stellen_Double(index)

            Try
                If (fWert = 0) Then
                    'Auf 0.000000E+000 setzen
                    Faktor = 0
                Else
                    'Ermittle die Anzahl der Ziffern vor dann nach dem Komma
                    Faktor = CInt(Int(Math.Log10(Math.Abs(fWert)))) + 1
                End If


                If Faktor >= 15 Or Faktor < -4 Then
                    Return fWert.ToString("E14")
                Else
                    If Faktor >= 0 Then
                        If Faktor < 15 Then
                            Return fWert.ToString("f" & (15 - Faktor).ToString)
                        Else
                            Return fWert.ToString("f0")
                        End If
                    Else
                        Return fWert.ToString("f" & (Math.Abs(Faktor) + 15).ToString)
                    End If
                End If
            Finally
                'nach den Ergebnissen wieder die Darstellung so wählen, wie es zum Parameter des nächsten Durchlaufs passt!
                FPar_Stellen_Double(index) = Faktor
            End Try

        End Function


    End Class



End Class
End Namespace
