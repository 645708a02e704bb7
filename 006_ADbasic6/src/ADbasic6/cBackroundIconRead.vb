' Loads the icon Windows associates with a file path on a BackgroundWorker thread and, when done,
' shows it as a bitmap on a toolbar button and, if one is given, on a menu item. The work starts
' in the constructor. A cDaten object carries the path, the target controls and the result from
' DoWork to RunWorkerCompleted.
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms.ToolStripMenuItem
Imports System.Windows.Forms.ToolStripButton
Namespace ADbasic6
Public Class cBackroundIconRead
    Private WithEvents BW As System.ComponentModel.BackgroundWorker

    Sub New(ByVal Pfad As String, ByVal TSB As ToolStripButton, Optional ByVal TSM As ToolStripMenuItem = Nothing)
        BW = New System.ComponentModel.BackgroundWorker
        BW.RunWorkerAsync(New cDaten(Pfad, TSB, TSM))
    End Sub

    Private Sub BW_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BW.DoWork
        Dim Daten As cDaten = e.Argument
        Try
            ' Any exception, such as from a missing file or a bad path, is caught below and leaves
            ' Img as Nothing, so the targets keep their current image.
            Dim Icon As Icon = Icon.ExtractAssociatedIcon(Daten.Pfad)
            If Not Icon Is Nothing Then
                Daten.Img = Icon.ToBitmap
                ' ToBitmap returns a new Bitmap, so the icon can be released here while the bitmap
                ' is still used.
                Icon.Dispose()
            End If
        Catch ex As Exception
        End Try
        e.Result = Daten
    End Sub

    Public Class cDaten
        Public Pfad As String
        Public TSB As ToolStripButton
        Public TSM As ToolStripMenuItem
        Public Img As Image
        Public Sub New(ByVal Pfad As String, ByVal TSB As ToolStripButton, ByVal TSM As ToolStripMenuItem)
            Me.Pfad = Pfad
            Me.TSB = TSB
            Me.TSM = TSM
            Img = Nothing
        End Sub
    End Class

    Private Sub BW_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BW.RunWorkerCompleted
        Dim Daten As cDaten = e.Result
        ' This runs through the synchronization context that RunWorkerAsync captured, such as the
        ' UI thread, so the controls can be set here.
        If Not Daten.Img Is Nothing Then
            Daten.TSB.Image = Daten.Img
            If Not Daten.TSM Is Nothing Then Daten.TSM.Image = Daten.Img
        End If
    End Sub

End Class
End Namespace
