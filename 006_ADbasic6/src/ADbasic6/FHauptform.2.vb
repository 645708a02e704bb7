Imports ADbasic.COM
Imports ADbasic.Types
Imports ADbasic.Base
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Syntax


Namespace ADbasic6
Partial Public Class FHauptform
	Inherits System.Windows.Forms.Form

#Region "Designer Definitions"
#End Region

	''' <summary>
	''' Umleitung einer Textmeldung in ein neues Editfenster
	''' </summary>
	''' <param name="Parameter">PN1..PN10 = Nummer des Prozesses, an den das Ergebnis geschickt werden soll.
	''' PL ... Prozessoren auf niedriger Priorität umschalten.
	'''  	    <br/>ET = eingebundene ADwin-Ereignisquelle Nr 0 (FINISH) verwenden,
	''' EE = eingebundene ADwin-Ereignisquelle Nr 1 (EVENT) verwenden,
	''' EN = Sofort Starten.
	''' </param>
	Public Sub OpenInNewEditor(ByVal Text As String, ByVal Parameter As String)


		' If the parameter string is not valid (AllesOK is False), no editor window is opened and
		' the text is silently discarded.
		Dim ExampleParameter As New ADbasic.cExamplesParameter(Parameter)

		If ExampleParameter.AllesOK Then
			''Create new Editor and fill with Text
			Dim ED As FEditorFenster = neues_Editorfenster("", True, False)
			ED.SyntaxEdit.Text = Text
			' Priority is high by default; only an explicit PL switches the example to low
			' priority.
			ED.DateiInfo.PrioritaetHi = Not ExampleParameter.istInDenParametern("PL")

			' Only PN1 to PN10 are checked, and the lowest matching number wins. If none is given,
			' Processnumber keeps whatever value the new editor window already had.
			For i As Integer = 1 To 10
				If ExampleParameter.istInDenParametern("PN" & i.ToString) Then
					ED.DateiInfo.Processnumber = i
					Exit For
				End If
			Next
			' These checks are not exclusive. When several event-source flags are present, the
			' last one wins, so EN beats EE, which beats ET. With none of them, Eventsource is
			' left unchanged.
			If ExampleParameter.istInDenParametern("ET") Then ED.DateiInfo.Eventsource = 0
			If ExampleParameter.istInDenParametern("EE") Then ED.DateiInfo.Eventsource = 1
			If ExampleParameter.istInDenParametern("EN") Then ED.DateiInfo.Eventsource = 2
			' This runs after all DateiInfo values are set, so the status bar shows the final
			' process number, priority and event source.
			ED.DateiInfo.StatusBar_Aktualisieren()
		End If
	End Sub


	Public Sub Open_Example(ByVal Text As String, ByVal Parameter As String)
		' Callers may be on a worker thread, and a form must only be touched on its own UI thread.
		' Invoke runs the call there and blocks the caller until the editor has been filled.
		If Me.InvokeRequired Then
			Me.Invoke(New Open_Example_Delegate(AddressOf Open_Example), Text, Parameter)
		Else
			OpenInNewEditor(Text, Parameter)
		End If
	End Sub

	Public ReadOnly Property PrintEditFenster() As FEditorFenster
		Get
			' The window is created on first access and then reused, so settings made on it by
			' earlier print or export jobs carry over to later ones.
			If _PrintEditFenster Is Nothing Then
				_PrintEditFenster = neues_Editorfenster("", False, False) 'Nur zum Drucken Wichtig: Name nicht ändern!!!
				' The page range is preset to the first page only.
				_PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.ToPage = 1
				_PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.FromPage = 1
				_PrintEditFenster.SyntaxEdit.Printing.AllowedOptions = CType(8, QWhale.Editor.PrintOptions)
				_PrintEditFenster.SyntaxEdit.Name = "SyntaxEditPrintEditFenster"
			End If
			Return _PrintEditFenster
		End Get
	End Property


End Class
End Namespace
