' A form that shows one control per process and keeps them in step with status snapshots from a
' timer object. The constructor disposes the fifth through tenth process controls, collects the
' remaining process controls into UCProcesses and gives every panel control a fixed, DPI-scaled
' width. Each snapshot passed to Neue_ADwin_Daten updates every control's labels, buttons, delay
' box and icons. It then widens all controls alike, using the highest icon level and whether any
' process reports lost events. When the timer switches off, every control is disabled.
Imports AlreVia.Driver

Namespace ADbasic6
Public Class FProcess

    ''' <summary>
    ''' Filled once in the constructor and walked by both timer handlers, so its order is the
    ''' panel's control order.
    ''' </summary>
    Public UCProcesses As New List(Of UCProcess)

    ''' <summary>
    ''' Base control width, scaled for DPI. Level and lost-event padding are added on top of it
    ''' during each update.
    ''' </summary>
    Private UCBreite As Int16 = Mit_DPIFaktor_umrechnen(235)
    ''' <summary>
    ''' Recomputed from scratch on every snapshot; true as soon as any one process control reports
    ''' active lost events.
    ''' </summary>
    Public ActiveLostEvents As Boolean = False

#Region "Neue_ADwin_Daten"
    Public Sub Neue_ADwin_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)

        ' Largest value returned by Icons_Anzeigen across the loaded processes. Each step adds 18
        ' scaled pixels, so level 2 gives 235 plus 36, both scaled.
        Dim level As Integer = 0

        ' Cleared first so the flag reflects only the current snapshot, not earlier ones.
        ActiveLostEvents = False
        For Each Process As UCProcess In UCProcesses
            Dim pnr As Integer = Process.ProzessNr
            If Daten.ProcessLoaded(pnr) Then
                Process.Enabled = True
                ' Status values other than these three leave the label and buttons as they were.
                If Daten.ProcessStatus(pnr) = ProcessStatus.ProcessStopped Then
                    Process.ToolStripLabel2.Text = "stopped"
                    Process.ToolSTripRunIcon.Visible = False
                    Process.ToolStripButtonStart.Enabled = True
                    Process.ToolStripButtonStop.Enabled = False
                ElseIf Daten.ProcessStatus(pnr) = ProcessStatus.ProcessReady Then
                    Process.ToolStripLabel2.Text = "running"
                    Process.ToolSTripRunIcon.Visible = True
                    Process.ToolStripButtonStart.Enabled = False
                    Process.ToolStripButtonStop.Enabled = True
                ElseIf Daten.ProcessStatus(pnr) = ProcessStatus.ProcessError Then
                    Process.ToolStripLabel2.Text = "???"
                    Process.ToolSTripRunIcon.Visible = True
                    Process.ToolStripButtonStart.Enabled = True
                    Process.ToolStripButtonStop.Enabled = True
                End If
                Process.ToolStripLabelNr.ForeColor = If(Daten.ProcessHigh(pnr), Color.Red, Color.Blue)

                ' A yellow box is skipped entirely, so neither its text nor its ReadOnly state is
                ' overwritten by this update.
                If Process.tstbDelay.BackColor <> Color.Yellow Then
                    ' Made read-only first; only the Timer trigger type unlocks it and shows the
                    ' delay value.
                    Process.tstbDelay.ReadOnly = True
                    Select Case Daten.TiCoTriggerTyp(pnr)
                        Case ClassADwinTimer.eTiCoTriggerTyp.Timer
                            Process.tstbDelay.ReadOnly = False
                            Process.tstbDelay.Text = Daten.Globaldelay(Process.ProzessNr).ToString
                        Case ClassADwinTimer.eTiCoTriggerTyp.Extern
                            Process.tstbDelay.Text = "EXTERN"
                        Case ClassADwinTimer.eTiCoTriggerTyp.None
                            Process.tstbDelay.Text = "NONE"
                        Case ClassADwinTimer.eTiCoTriggerTyp.ADwinCPU
                            Process.tstbDelay.Text = "-"
                    End Select
                End If
                If Daten.MitDebugInformation(pnr) Then
                    ' A non-zero debug code is looked up as text and passed with the second flag
                    ' set. Zero sets the first flag instead.
                    If Not Daten.DebugInfo(pnr) = 0 Then
                        Dim DebugString As String
                        DebugString = FHauptform.UcAusgaben.DebugFenster.Suche_DebugError(Daten.DebugInfo(pnr))
                        level = Math.Max(level, Process.Icons_Anzeigen(False, True, Daten.MitTimingInformation(pnr), Daten.MitStackTest(pnr), Daten.T12LostEvents(pnr), DebugString))
                    Else
                        level = Math.Max(level, Process.Icons_Anzeigen(True, False, Daten.MitTimingInformation(pnr), Daten.MitStackTest(pnr), Daten.T12LostEvents(pnr), ""))
                    End If
                Else
                    level = Math.Max(level, Process.Icons_Anzeigen(False, False, Daten.MitTimingInformation(pnr), Daten.MitStackTest(pnr), Daten.T12LostEvents(pnr), ""))
                End If
            Else
                ' The return value is ignored here, so unloaded processes never raise the shared
                ' level.
                Process.Icons_Anzeigen(False, False, False, False, 0, "")
                Process.ToolStripLabel2.Text = "---"
                Process.ToolSTripRunIcon.Visible = False
                Process.Enabled = False
                Process.tstbDelay.Text = ""
            End If
            ' The placeholder icon stands in whenever the run icon is hidden.
            Process.ToolStripLeerIcon.Visible = Not Process.ToolSTripRunIcon.Visible
            If Process.ActiveLostEvents() Then ActiveLostEvents = True
        Next

        ' A second pass is needed because level and ActiveLostEvents are final only after every
        ' process is seen. Every control gets the same width.
        For Each Process As UCProcess In UCProcesses
            Process.Width = UCBreite + level * Mit_DPIFaktor_umrechnen(18)
            If ActiveLostEvents Then
                Process.Width += Mit_DPIFaktor_umrechnen(10)
            End If
        Next
        LImReset.Visible = Daten.TiCoImReset
    End Sub
#End Region

#Region "Neue_ADwin_Daten"
    ''' <summary>
    ''' Disables every process control and hides the reset label, but leaves widths unchanged.
    ''' </summary>
    Public Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)

        For Each Process As UCProcess In UCProcesses
            Process.Enabled = False
        Next
        LImReset.Visible = False

    End Sub
#End Region

    Public Sub New()
        InitializeComponent()

        ' Disposing these controls removes them from their parent before the process list is
        ' collected below.
        UcProcess5.Dispose() : UcProcess5 = Nothing
        UcProcess6.Dispose() : UcProcess6 = Nothing
        UcProcess7.Dispose() : UcProcess7 = Nothing
        UcProcess8.Dispose() : UcProcess8 = Nothing
        UcProcess9.Dispose() : UcProcess9 = Nothing
        UcProcess10.Dispose() : UcProcess10 = Nothing
        For Each Control As Control In PanClient.Controls
            If TypeOf Control Is UCProcess Then UCProcesses.Add(Control)
        Next

        ' Applies to every control in the panel, not only process controls.
        For Each Control As Control In PanClient.Controls
            Control.Dock = DockStyle.None
            Control.Width = UCBreite
        Next

        ' Places the reset label 5 pixels below the fourth process control.
        LImReset.Top = CInt(UcProcess4.Top + UcProcess4.Height + 5)

        Mit_DPIFaktor_umrechnen_beide(TspOben.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(TspUnten.ImageScalingSize)
    End Sub

#Region " HelpRequested "

    Private Sub PanMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(20100)
    End Sub

    ''' <summary>
    ''' Recurses through nested containers until the active control is no longer a container.
    ''' Returns Nothing if no control is active.
    ''' </summary>
    Private Function getActiveControl(ByVal Control As ContainerControl) As Object

        If TypeOf Control.ActiveControl Is ContainerControl Then
            Return getActiveControl(Control.ActiveControl)
        Else
            Return Control.ActiveControl
        End If

    End Function

#End Region

End Class
End Namespace
