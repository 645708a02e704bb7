' Loads the icon associated with a file on a background thread and puts it on a toolbar button
' and, if one is given, a menu item. The constructor packs the inputs into a cDaten and starts the
' worker; DoWork fills in Img, and RunWorkerCompleted applies it.
Option Strict On

Namespace ADbasic6
''' <summary> Klasse zum Lesen eines Icons im Hintergrund </summary>
Public Class cBackroundIconRead


	Sub New(ByVal Pfad As String, ByVal TSB As ToolStripButton, Optional ByVal TSM As ToolStripMenuItem = Nothing)
		'Argumente zusammenstelen
		Dim A As New cDaten(Pfad, TSB, TSM)
		BW.RunWorkerAsync(A)
	End Sub

	''' <summary>
	''' The field initializer runs before the constructor body, so BW already exists when
	''' RunWorkerAsync is called.
	''' </summary>
	Private WithEvents BW As New System.ComponentModel.BackgroundWorker

	Private Sub BW_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BW.DoWork
		Dim A As cDaten = CType(e.Argument, cDaten) 'Argument
		Try
			Dim I As Icon = Icon.ExtractAssociatedIcon(A.Pfad)
			If I IsNot Nothing Then
				A.Img = I.ToBitmap
				I.Dispose()
			End If

		Catch ex As Exception
			'Fehler beim Lesen des Icons
		End Try
		' The result is set even after an exception, so the completed handler always gets the
		' cDaten, with Img left as Nothing on failure.
		e.Result = A
	End Sub

	Private Sub BW_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BW.RunWorkerCompleted
		Dim A As cDaten = CType(e.Result, cDaten)
		If Not A.Img Is Nothing Then
			A.TSB.Image = A.Img
			If A.TSM IsNot Nothing Then
				A.TSM.Image = A.Img
			End If
		End If
	End Sub

	''' <summary> Klasse zum Übertragen der Parameter und Ergebnisse </summary>
	Public Class cDaten
		Public Pfad As String
		Public TSB As ToolStripButton
		Public TSM As ToolStripMenuItem
		Public Img As Image

		Public Sub New(ByVal Pfad As String, ByVal TSB As ToolStripButton, ByVal TSM As ToolStripMenuItem)
			Me.Pfad = Pfad
			Me.TSB = TSB
			Me.TSM = TSM
			Me.Img = Nothing
		End Sub
	End Class
End Class
End Namespace
