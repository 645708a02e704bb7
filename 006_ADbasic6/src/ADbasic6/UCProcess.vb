Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Threading

Namespace ADbasic6
Public Class UCProcess

    Public Event SetProcessDelay(ByVal ProcessNo As Integer, ByVal value As Integer)
    Public Event StartPressed(ByVal ProcessNo As Integer)
    Public Event StopPressed(ByVal ProcessNo As Integer)
    Private Reset_Eventcount As Boolean = False
    Private Old_Eventcount As Integer = 0
    Private Last_Eventcount As Integer

    Private intProzessnr As Integer

    Public Function ActiveLostEvents() As Boolean
        ' This is false while the icon is greyed after a reset.
        ActiveLostEvents = TSLEventLost.Visible And TSLEventLost.Enabled 'controls are visible for debug
    End Function

    Public Property ProzessNr() As Integer
        Get
            Return intProzessnr
        End Get
        Set(ByVal Value As Integer)
            intProzessnr = Value
            ' For example, process 3 shows as "3:".
            ToolStripLabelNr.Text = Value.ToString & ":"
        End Set
    End Property

    Public Sub Groessen_an_DPIFaktor_anpassen()
        'Enumerator
        'http://msdn.microsoft.com/de-de/library/system.collections.ienumerable.aspx
        'Initial the enumerator by calling GetEnumerator. 
        'Call MoveNext to advance to the next object in the collection, if one is available. 
        'Detect when the collection ends by checking the true/false return value of MoveNext. 
        'Get the current object in the collection by the read-only Current Property. 
        'If you modify the collection contents during enumeration, it has unpredictable results. 
        'There is no Lock and Synchronize mechanism on this. If you need to change the document contents, 
        'save the changes to a temporary collection, end the enumeration, and then apply those changes.

        Dim iEnumerator As System.Collections.IEnumerator
        iEnumerator = Me.ToolStrip1.Items.GetEnumerator()
        Dim Item As ToolStripItem
        ' Each call multiplies the current sizes again, and New already calls this once.
        Do While iEnumerator.MoveNext()
            Item = CType(iEnumerator.Current, ToolStripItem)
            Item.Width = Mit_DPIFaktor_umrechnen(Item.Width)
            Item.Height = Mit_DPIFaktor_umrechnen(Item.Height)
        Loop
    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        'Breite und Höhe der Elemente an DPI anpassen
        Groessen_an_DPIFaktor_anpassen()

        'Das Process-Renderer Strip übernehmen
        Me.ToolStrip1.Renderer = New ClassRendererProcessStrip

        ' Add any initialization after the InitializeComponent() call.
        Me.Enabled = False 'no Start while nothing is compiled

    End Sub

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

    Private Sub tstbDelay_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tstbDelay.KeyDown
        If e.KeyValue = Keys.Enter Then
            Delay_Pruefen_und_Setzen()
            tstbDelay.SelectAll()
        End If
    End Sub

    Public Sub Delay_Pruefen_und_Setzen()
        Dim i As Integer

        If IsProcessDelayValid(ProzessNr, i) Then
            RaiseEvent SetProcessDelay(ProzessNr, i)
        End If
    End Sub

    Public Function IsProcessDelayValid(ByVal ProcessNo As Integer, ByRef Wert As Integer) As Boolean
        Try
            Wert = Integer.Parse(tstbDelay.Text)
            Return True
        Catch ex As Exception
            ' On a parse failure the box reverts its text, Wert keeps its incoming value, and no
            ' event is raised.
            tstbDelay.Undo()
            Return False
        End Try

    End Function


    ''' <summary>
    ''' Validating never sets e.Cancel, so focus can always leave. After Enter, leaving the box can
    ''' raise SetProcessDelay again with the same value.
    ''' </summary>
    Private Sub tstbDelay_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles tstbDelay.Validating
        'Zunächst bei gedrückter  ESC-Taste keinen Wert übergeben
        If tstbDelay.ESC_Gedrueckt Then Exit Sub

        Delay_Pruefen_und_Setzen()
    End Sub

    Private Sub ToolStripButtonStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonStart.Click
        RaiseEvent StartPressed(ProzessNr)
    End Sub

    Private Sub ToolStripButtonStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripButtonStop.Click
        RaiseEvent StopPressed(ProzessNr)
    End Sub

    Private Sub ToolStrip1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStrip1.MouseEnter

    End Sub

    Public Sub IconStackTest(ByVal An As Boolean)
    End Sub

    ''' <summary>
    ''' Setzen der Icons in der Toolstrip
    ''' </summary>
    ''' <param name="DebugGruen">Icon debug mode green</param>
    ''' <param name="DebugRot">Icon debug mode red</param>
    ''' <param name="Timing">timing analysis</param>
    ''' <param name="Stacktest">stack test</param>
    ''' <param name="Fehlertext">Fehlermeldung aus dem Prozess, falls ein Fehler einen zum Programmiermodus führt und über den Watchdog eine Fehlermeldung empfangen wurde</param>
    ''' <returns>Breite der Icons – die Breite wird dann zur Berechnung der Verschiebung der Objekte Dauer, Watchdog, Status benötigt</returns>
    Public Function Icons_Anzeigen(ByVal DebugGruen As Boolean, ByVal DebugRot As Boolean, ByVal Timing As Boolean, ByVal Stacktest As Boolean, ByVal Eventcounter As Integer, Optional ByVal Fehlertext As String = "") As Integer
        TSLDebugGruen.Visible = DebugGruen
        TSLDebugRot.Visible = DebugRot
        TSLTimingInformation.Visible = Timing
        TSLStackTest.Visible = Stacktest
        ' A zero count hides both the icon and the counter.
        TSLEventLost.Visible = Eventcounter <> 0

        TSLLostEventsCounter.Visible = Eventcounter <> 0
        TSLLostEventsCounter.Text = Eventcounter.ToString
        Last_Eventcount = Eventcounter

        ' After a Reset from the menu, the lost-event icon and counter stay greyed while the
        ' reported count equals the snapshot taken at that moment. The first different count
        ' re-enables them and ends the reset. For example, reset at 5, then updates of 5, 5, 7
        ' show disabled, disabled, enabled.
        If Reset_Eventcount Then
            If Old_Eventcount = Eventcounter Then
                TSLEventLost.Enabled = False
            Else
                TSLEventLost.Enabled = True
                Reset_Eventcount = False
            End If
        End If
        TSLLostEventsCounter.Enabled = TSLEventLost.Enabled

        ' An empty Fehlertext keeps the previous red tooltip rather than clearing it.
        If Not Fehlertext = "" Then TSLDebugRot.ToolTipText = TSLDebugGruen.ToolTipText & Chr(13) & "Debug Error: " & Fehlertext
        ' The sum is in icon units: each flag icon counts 1, and the lost-event icon with its
        ' counter counts 6. For example, debug green, timing and lost events give 1 + 1 + 6 = 8.
        Dim B As Integer
        If TSLStackTest.Visible Then B += 1
        If TSLDebugGruen.Visible Then B += 1
        If TSLDebugRot.Visible Then B += 1
        If TSLTimingInformation.Visible Then B += 1
        If TSLEventLost.Visible Then B += 6
        Return B
    End Function

    Private Sub ContextMenuStrip1_Click(sender As Object, e As EventArgs) Handles CM.Click
        Reset_Eventcount = True
        ' Take a snapshot of the last count shown, so Icons_Anzeigen can tell when new events are
        ' lost.
        Old_Eventcount = Last_Eventcount
    End Sub

    Private Sub TSLEventLost_MouseUp(sender As Object, e As EventArgs) Handles TSLEventLost.MouseUp
        CM.Show(Me.ToolStrip1, TSLEventLost.Bounds.X + 8, TSLEventLost.Bounds.Y + 8)
    End Sub

End Class
End Namespace
