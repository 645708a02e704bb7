' A toolbar control for one process. It shows the process number and takes a delay entry. Its
' buttons raise start, stop and delay events tagged with that number. The host calls
' Icons_Anzeigen again and again to show status icons and a lost-events counter. A context-menu
' click arms a reset that greys the lost-events icon until the reported count changes.
Namespace ADbasic6
Public Class UCProcess
  Public Function ActiveLostEvents() As Boolean
    ' True only when lost events are shown and no armed reset is holding the count at its old
    ' value.
    Return TSLEventLost.Visible And TSLEventLost.Enabled
  End Function
  Public Property ProzessNr() As Integer
    Get
      Return intProzessnr
    End Get
    Set(ByVal value As Integer)
      intProzessnr = value
      ' The label shows the number followed by a colon, so 3 gives "3:".
      ToolStripLabelNr.Text = value.ToString & ":"
    End Set
  End Property
  Private intProzessnr As Integer
  ''' <summary>
  ''' This runs once in the constructor after InitializeComponent, so every item already exists and
  ''' is scaled only once.
  ''' </summary>
  Sub Groessen_an_DPIFaktor_anpassen()
    For Each TS As ToolStripItem In ToolStrip1.Items
      TS.Width = Mit_DPIFaktor_umrechnen(TS.Width)
      TS.Height = Mit_DPIFaktor_umrechnen(TS.Height)
    Next
  End Sub
Sub New()
  
  ' This call is required by the Windows Form Designer.
  InitializeComponent()

  Groessen_an_DPIFaktor_anpassen()

  'Buttonclasses vertauschen
  ToolStrip1.Renderer = New ClassRendererProcessStrip

  ' The control starts disabled, and the host must enable it.
  Me.Enabled = False
End Sub
''' <summary>
''' Reset state for the lost-events icon: the flag is set by a menu click, and Old_Eventcount is the
''' count seen at that click.
''' </summary>
Private Reset_Eventcount As Boolean = False
Private Old_Eventcount As Integer = 0
Private Last_Eventcount As Integer

#Region "Delay"

#Region "Enter Leave"
  Private Sub tstbDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tstbDelay.Enter

    tstbDelay.BackColor = Color.Yellow

  End Sub

  Private Sub tstbDelay_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tstbDelay.Leave

    tstbDelay.BackColor = SystemColors.Window

  End Sub

  Private Sub tstbDelay_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tstbDelay.EnabledChanged
    If tstbDelay.Enabled Then
      tstbDelay.BackColor = SystemColors.Window
    Else
      tstbDelay.BackColor = SystemColors.Control
    End If
  End Sub
#End Region

  Private Sub tstbDelay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tstbDelay.KeyDown
    ' KeyValue 13 is Enter. Selecting the text afterwards lets the next entry overwrite it.
    If e.KeyValue = 13 Then
      Delay_Pruefen_und_Setzen()
      tstbDelay.SelectAll()
    End If
  End Sub

  Public Sub Delay_Pruefen_und_Setzen()
    Dim intValue As Integer
    If Me.IsProcessDelayValid(Me.ProzessNr, intValue) Then
      RaiseEvent SetProcessDelay(Me.ProzessNr, intValue)
    End If
  End Sub

  ''' <summary>
  ''' Parse failure, as with "abc", undoes the last edit and returns False, so no delay event is
  ''' raised.
  ''' </summary>
  Public Function IsProcessDelayValid(ByVal ProcessNo As Integer, ByRef Wert As Integer) As Boolean

    Try
      Wert = Integer.Parse(Me.tstbDelay.Text)
      Return True
    Catch ex As Exception
      Me.tstbDelay.Undo()
      Return False
    End Try
  End Function

  Private Sub tstbDelay_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tstbDelay.Validating
    ' When the box reports that Escape was pressed, leaving it applies nothing.
    If tstbDelay.ESC_Gedrueckt Then Exit Sub
    Me.Delay_Pruefen_und_Setzen()
  End Sub

  Event SetProcessDelay(ByVal ProcessNo As Integer, ByVal value As Integer)
#End Region

  Private Sub ToolStripButtonStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonStart.Click
    RaiseEvent StartPressed(Me.ProzessNr)
  End Sub

  Event StartPressed(ByVal ProcessNo As Integer)
  Event StopPressed(ByVal ProcessNo As Integer)
  Private Sub ToolStripButtonStop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonStop.Click
    RaiseEvent StopPressed(Me.ProzessNr)
  End Sub

  Private Sub ToolStrip1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseEnter

  End Sub

  Public Sub IconStackTest(ByVal An As Boolean)

  End Sub

  Public Function Icons_Anzeigen(ByVal DebugGruen As Boolean, ByVal DebugRot As Boolean, ByVal Timing As Boolean, ByVal Stacktest As Boolean, ByVal Eventcounter As Integer, Optional ByVal Fehlertext As String = "") As Integer

    TSLDebugGruen.Visible = DebugGruen
    TSLDebugRot.Visible = DebugRot
    TSLTimingInformation.Visible = Timing
    TSLStackTest.Visible = Stacktest

    TSLEventLost.Visible = (Eventcounter <> 0)
    TSLLostEventsCounter.Visible = (Eventcounter <> 0)

    TSLLostEventsCounter.Text = Eventcounter.ToString
    Last_Eventcount = Eventcounter

    ' Example: a click at count 4 stores 4. Later calls with 4 grey the icon, and a call with 5
    ' re-enables it and clears the flag.
    If Reset_Eventcount = True Then
      If Old_Eventcount = Eventcounter Then
        TSLEventLost.Enabled = False
      Else
        TSLEventLost.Enabled = True
        Reset_Eventcount = False
      End If
    End If
    TSLLostEventsCounter.Enabled = TSLEventLost.Enabled

    If Fehlertext <> "" Then
      ' An empty error text leaves the red icon's previous tooltip unchanged.
      TSLDebugRot.ToolTipText = TSLDebugGruen.ToolTipText & Chr(13) & "Debug Error: " & Fehlertext
    End If


    ' Each small icon adds 1, and lost events add 6 for the icon plus the counter. Debug-green
    ' plus lost events gives 7.
    Dim Breite As Integer = 0
    If TSLStackTest.Visible Then Breite += 1
    If TSLDebugGruen.Visible Then Breite += 1
    If TSLDebugRot.Visible Then Breite += 1
    If TSLTimingInformation.Visible Then Breite += 1
    If TSLEventLost.Visible Then Breite += 6

    Return Breite

  End Function

  Private Sub ContextMenuStrip1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CM.Click
    Reset_Eventcount = True
    ' This stores the count from the most recent Icons_Anzeigen call.
    Old_Eventcount = Last_Eventcount
  End Sub

  Private Sub TSLEventLost_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSLEventLost.MouseUp
    ' The menu opens 8 pixels right of and below the icon's top-left corner within the strip.
    CM.Show(Me.ToolStrip1, TSLEventLost.Bounds.X + 8, TSLEventLost.Bounds.Y + 8)
  End Sub
End Class
End Namespace
