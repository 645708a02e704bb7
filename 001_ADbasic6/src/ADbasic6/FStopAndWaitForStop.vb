Imports AlreVia.Driver

Namespace ADbasic6
''' <summary>
''' Stops a process on the device and waits until the device reports it stopped. The dialog is
''' shown only while the process is still stopping; Cancel stops waiting.
''' </summary>
Public Class FStopAndWaitForStop

    Private ADwinDevice As ADwinSystem
    Private ProcessNo As Short
    Private Fehler As Exception

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' OK when the process has stopped or was not running, Cancel when the user stops waiting.
    ''' Errors of the device reach the caller.
    ''' </summary>
    Public Function StopAndWait(ByVal ProcessNo As Short, ByVal ADwinDevice As ADwinSystem) As DialogResult
        If Not Laeuft(ADwinDevice, ProcessNo) Then Return Windows.Forms.DialogResult.OK
        ADwinDevice.Processes(ProcessNo).Stop()
        If Not Laeuft(ADwinDevice, ProcessNo) Then Return Windows.Forms.DialogResult.OK

        Me.ADwinDevice = ADwinDevice
        Me.ProcessNo = ProcessNo
        Fehler = Nothing
        LText.Text = "Waiting for process " & ProcessNo & " to stop ..."
        Dim Ergebnis As DialogResult = Me.ShowDialog(FHauptform.oberstes_Fenster)
        If Fehler IsNot Nothing Then Throw Fehler
        Return Ergebnis
    End Function

    ''' <summary>
    ''' A process that is running or still stopping counts as running.
    ''' </summary>
    Private Shared Function Laeuft(ByVal ADwinDevice As ADwinSystem, ByVal ProcessNo As Short) As Boolean
        Dim Status As ProcessStatus = ADwinDevice.Processes(ProcessNo).Info.Status
        Return Status = ProcessStatus.Running OrElse Status = ProcessStatus.TryingToStop
    End Function

    Private Sub FStopAndWaitForStop_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TWarten.Start()
    End Sub

    Private Sub FStopAndWaitForStop_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        TWarten.Stop()
    End Sub

    Private Sub TWarten_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TWarten.Tick
        Try
            If Not Laeuft(ADwinDevice, ProcessNo) Then
                TWarten.Stop()
                Me.DialogResult = Windows.Forms.DialogResult.OK
            End If
        Catch ex As Exception
            ' The error is thrown again by StopAndWait once the dialog is closed.
            TWarten.Stop()
            Fehler = ex
            Me.DialogResult = Windows.Forms.DialogResult.Abort
        End Try
    End Sub

End Class
End Namespace
