' Shows one UCProcess panel per device process and refreshes each from the data snapshots that
' ClassADwinTimer delivers. The constructor collects the panels into UCProcesses and gives every
' client control the base width UCBreite. Neue_ADwin_Daten then sets each panel's status text,
' buttons, delay box and icons. It sizes all panels to one shared width, which depends on the
' widest icon row and on ActiveLostEvents. Timer_hat_sich_abgeschaltet disables every panel when
' the timer stops.
Option Explicit On
Option Strict On
Imports System.Drawing
Imports System.Collections.Generic
Imports ADbasic6
Imports AlreVia.Driver
Namespace ADbasic6
Public Class FProcess
    Inherits ADbasic6.FrmMuster

    ''' <summary>
    ''' Filled once in the constructor with every UCProcess directly inside PanClient; both handlers
    ''' iterate this list rather than the controls.
    ''' </summary>
    Public UCProcesses As New List(Of UCProcess)

    ''' <summary>
    ''' Base panel width, passed through Mit_DPIFaktor_umrechnen; each update adds icon width on top
    ''' of it.
    ''' </summary>
    Private UCBreite As Short = CShort(Mit_DPIFaktor_umrechnen(235))

    Public Sub Neue_ADwin_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        Dim MaxAnzLetzteIconReihe As Int32 = 0
        ' Cleared first so the flag reflects only this snapshot; any panel reporting active lost
        ' events sets it again inside the loop.
        ActiveLostEvents = False
        For Each MNeu As UCProcess In UCProcesses
            ' ProzessNr indexes every per-process array of the snapshot.
            Dim MNr As Int32 = MNeu.ProzessNr
            If Daten.ProcessLoaded(MNr) Then
                MNeu.Enabled = True
                If Daten.ProcessStatus(MNr) = ProcessStatus.ProcessStopped Then
                    MNeu.ToolStripLabel2.Text = "stopped"
                    MNeu.ToolSTripRunIcon.Visible = False
                    MNeu.ToolStripButtonStart.Enabled = True
                    MNeu.ToolStripButtonStop.Enabled = False
                ElseIf Daten.ProcessStatus(MNr) = ProcessStatus.ProcessRunning Then
                    MNeu.ToolStripLabel2.Text = "running"
                    MNeu.ToolSTripRunIcon.Visible = True
                    MNeu.ToolStripButtonStart.Enabled = False
                    MNeu.ToolStripButtonStop.Enabled = True
                ElseIf Daten.ProcessStatus(MNr) = ProcessStatus.ProcessWait Then
                    MNeu.ToolStripLabel2.Text = "???"
                    MNeu.ToolSTripRunIcon.Visible = True
                    MNeu.ToolStripButtonStart.Enabled = True
                    MNeu.ToolStripButtonStop.Enabled = True
                End If
                MNeu.ToolStripLabelNr.ForeColor = If(Daten.ProcessHigh(MNr), Color.Red, Color.Blue)
                ' A yellow delay box is skipped, so its current text is not overwritten by the
                ' device value.
                If MNeu.tstbDelay.BackColor <> Color.Yellow Then
                    ' With an external trigger the box shows EXTERN and cannot be edited;
                    ' otherwise it shows the editable global delay.
                    If Daten.TriggerExtern(MNr) = True Then
                        MNeu.tstbDelay.Text = "EXTERN"
                        MNeu.tstbDelay.ReadOnly = True
                    Else
                        MNeu.tstbDelay.ReadOnly = False
                        MNeu.tstbDelay.Text = (Daten.Globaldelay(MNeu.ProzessNr)).ToString
                    End If
                End If
                ' Icons_Anzeigen returns a count that is folded into the running maximum; a debug
                ' error text is looked up only when DebugInfo is nonzero.
                If Daten.MitDebugInformation(MNr) Then
                    If Daten.DebugInfo(MNr) <> 0 Then
                        Dim A As String = FHauptform.UcAusgaben.DebugFenster.Suche_DebugError(Daten.DebugInfo(MNr))
                        MaxAnzLetzteIconReihe = Math.Max(MaxAnzLetzteIconReihe, MNeu.Icons_Anzeigen(False, True, Daten.MitTimingInformation(MNr), Daten.MitStackTest(MNr), Daten.T12LostEvents(MNr), A))
                    Else
                        MaxAnzLetzteIconReihe = Math.Max(MaxAnzLetzteIconReihe, MNeu.Icons_Anzeigen(True, False, Daten.MitTimingInformation(MNr), Daten.MitStackTest(MNr), Daten.T12LostEvents(MNr), ""))
                    End If
                Else
                    MaxAnzLetzteIconReihe = Math.Max(MaxAnzLetzteIconReihe, MNeu.Icons_Anzeigen(False, False, Daten.MitTimingInformation(MNr), Daten.MitStackTest(MNr), Daten.T12LostEvents(MNr), ""))
                End If
            Else 'nicht geladen:
                ' For an unloaded process the returned count is discarded, so it never widens the
                ' panels.
                MNeu.Icons_Anzeigen(False, False, False, False, 0, "")
                MNeu.ToolStripLabel2.Text = "---"
                MNeu.ToolSTripRunIcon.Visible = False
                MNeu.Enabled = False
                MNeu.tstbDelay.Text = ""
            End If
            ' The empty icon is shown exactly when the run icon is hidden.
            MNeu.ToolStripLeerIcon.Visible = Not (MNeu.ToolSTripRunIcon.Visible)

            If MNeu.ActiveLostEvents() Then ActiveLostEvents = True
        Next
        For Each ob As UCProcess In UCProcesses
            ' All panels get the same width, e.g. a maximum of 3 gives UCBreite plus three scaled
            ' 18s, plus a scaled 10 when ActiveLostEvents is set.
            ob.Width = UCBreite + (MaxAnzLetzteIconReihe * Mit_DPIFaktor_umrechnen(18))
            If ActiveLostEvents Then
                ob.Width += Mit_DPIFaktor_umrechnen(10)
            End If
        Next
    End Sub
    Public Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
        For Each MNeu As UCProcess In UCProcesses
            MNeu.Enabled = False
        Next
        LImReset.Visible = False
    End Sub

    Public ActiveLostEvents As Boolean = False
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        If FProcessOptions.blnADwinSuper Then
            ' The split panel and five extra panels appear only when FProcessOptions.blnADwinSuper
            ' is set; the collection loop below does not check Visible.
            Panel_Split.Visible = True
            UcProcess11.Visible = True
            UcProcess12.Visible = True
            UcProcess13.Visible = True
            UcProcess14.Visible = True
            UcProcess15.Visible = True
        End If
        LImReset.Dispose()
        For Each C As Control In PanClient.Controls
            If TypeOf C Is UCProcess Then
                UCProcesses.Add(CType(C, UCProcess))
            End If
        Next
        ' Undocking lets the fixed and later computed widths take effect.
        For Each mycontrol As Control In PanClient.Controls
            mycontrol.Dock = DockStyle.None
            mycontrol.Width = UCBreite
        Next
        ' Both toolbars get their image sizes scaled the same way.
        Mit_DPIFaktor_umrechnen_beide(TspOben.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(TspUnten.ImageScalingSize)
    End Sub

    Private Sub PanMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(20100)
    End Sub


    ''' <summary>
    ''' Walks ActiveControl down through nested ContainerControls and returns the innermost one; a
    ''' non-container or Nothing is returned as is.
    ''' </summary>
    Private Function getActiveControl(ByVal Control As ContainerControl) As Object
        If Not (TypeOf Control.ActiveControl Is ContainerControl) Then
            Return Control.ActiveControl
        End If
        Return getActiveControl(CType(Control.ActiveControl, ContainerControl))
    End Function

End Class
End Namespace
