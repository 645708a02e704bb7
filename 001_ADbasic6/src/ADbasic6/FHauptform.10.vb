' Part of the main form that turns the active editor file into compiled output and handles related
' toolbar, print, help, drag-and-drop and layout commands. BinDateiErstellen saves pending edits,
' picks a target file from the build type and processor setting, and runs project pre-build, the
' compiler, message collection and post-build in that order. For a plain compile it also loads the
' result into the device and may start it. The process-delay toolbar box parses its text and
' writes the value to the device process of the active editor. Help commands work out a keyword at
' the caret and pass it, with fallback pages, to the help viewer over IPC.
Imports System.IO
Imports QWhale.Common
Imports QWhale.Syntax
Imports QWhale.Editor


Namespace ADbasic6
Partial Public Class FHauptform
	Inherits System.Windows.Forms.Form

#Region "BinDatiErstellen"

	''' <summary>
	''' Sichert wenn notwendig die Datei, aktualisiert die die Outauteinstellungen und versucht aus der aktuellen Datei eine Bin Datei zu erzeugen
	''' </summary>
	''' <param name="Editor">Zu übersetzendes Editorfenster</param>
	''' <returns>True, wenn erfolgreich</returns>
	''' <remarks></remarks>
	Public Function BinDateiErstellen(ByVal Editor As ADbasic6.FEditorFenster, ByVal OutputLoeschen As Boolean, ByVal TypErstellung As eTypErstellung, Optional ByVal ADwinCLib As Boolean = False) As Boolean
		' Each early GoTo Fertig skips the final assignment from RueckGabe, so the function then
		' returns False unless it was already set; the Finally block still runs on those exits.
		Dim Datei As String = ""
		Dim EF As FEditorFenster = Nothing
		Dim Ext As String = ""
		' Maps a process number to one suffix character: index 10 gives 'A' and index 15 gives
		' 'E', so Processnumber must lie in 0 to 15 or the lookup throws.
		Dim ProcessNamen() As Char = " 1234567890ABCDE".ToCharArray()
		Dim RueckGabe As Boolean = True
		Dim Zieldatei As String = ""
		Dim BuildGestartet As Boolean = False

		Const Save_Success As Boolean = True

		Try
			If Editor Is Nothing Then GoTo Fertig

			EF = Editor
			' Include files are never built on their own, so the call ends here and returns False.
			If EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then GoTo Fertig

			AlleFehler_Loeschen(False)

			Geaenderte_Includes_Speichern()
			' Include files are saved first so the compiler reads the current text of every
			' included file, not only the main file.
			If Geaenderte_Bas_Datei_Speichern(EF) = Not Save_Success Then
				BinDateiErstellen = False
				GoTo Fertig
			End If

			' A direct compile only accepts ABP and ADbasic4 files, and MakeLib only accepts LIB
			' files; any other pairing returns False without calling the compiler.
			If TypErstellung = eTypErstellung.Compile Then
				If EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.ABP And EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.ADbasic4 Then
					BinDateiErstellen = False
					GoTo Fertig
				End If
			End If

			If TypErstellung = eTypErstellung.MakeLib Then
				If EF.DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.LIB Then
					BinDateiErstellen = False
					GoTo Fertig
				End If
			End If

			If EF.DateiInfo.Pfad = "" Then
				BinDateiErstellen = False
				GoTo Fertig
			End If

			' Worked example: with intProcessor = &H79, MakeLib gives ".1.LIC" and the other types
			' give ".TC1" plus the process character, so process 1 gives ".TC11". With
			' intProcessor 9 and process 10 the result is ".T9A".
			If TypErstellung = eTypErstellung.MakeLib Then
				If FCompilerOptions.intProcessor = &H79 Then
					Ext = ".1.LIC"
				Else
					Ext = ".LI" & Hex(FCompilerOptions.intProcessor)
				End If
			Else
				Ext = ".T" & (If(FCompilerOptions.intProcessor = &H79, "C1", Hex(FCompilerOptions.intProcessor))) & CStr(ProcessNamen(EF.DateiInfo.Processnumber))
			End If

			' A compile only loads the file into the device, so the target goes to the temp folder
			' and is deleted in the Finally block; bin and lib output goes next to the source
			' file.
			If TypErstellung = eTypErstellung.Compile Then
				Zieldatei = IO.Path.Combine(My.Computer.FileSystem.SpecialDirectories.Temp, Path.ChangeExtension(Path.GetFileName(EF.DateiInfo.DateiNameMitPfad), Ext))
			Else
				Zieldatei = Path.ChangeExtension(EF.DateiInfo.DateiNameMitPfad(), Ext)
			End If

			Datei = EF.DateiInfo.DateiNameMitPfad()

			' Marks from the previous build are removed before new compiler messages are
			' collected.
			EF.Parser.Unmark_All()

			' Pre-build runs only when the output is cleared and the file belongs to the project.
			' The Finally runs the matching post-build under the same test once the pre-build has
			' passed, and a failed post-build turns the result False. CreateCallTreeInfoFile has
			' neither step.
			If OutputLoeschen Then
				CompilerOutput_Loeschen()
				If FProject.IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad()) Then
					Select Case TypErstellung
						Case eTypErstellung.Compile
							If Not FProject.PreBuild(UcAusgaben.OutputFenster, "C") Then
								BinDateiErstellen = False
								GoTo Fertig
							End If
						Case eTypErstellung.MakeBin
							If Not FProject.PreBuild(UcAusgaben.OutputFenster, "MB") Then
								BinDateiErstellen = False
								GoTo Fertig
							End If
						Case eTypErstellung.MakeLib
							If Not FProject.PreBuild(UcAusgaben.OutputFenster, "ML") Then
								BinDateiErstellen = False
								GoTo Fertig
							End If
					End Select
				End If
			End If

			' From here on the Finally block may run the post-build step, because the pre-build
			' either passed or was not required.
			BuildGestartet = True

			Select Case TypErstellung
				Case eTypErstellung.CreateCallTreeInfoFile
					UcAusgaben.OutputFenster.NeueZeile("Compile: " & Datei, True, True)
				Case eTypErstellung.Compile
					UcAusgaben.OutputFenster.NeueZeile("Compile: " & Datei, True, True)
				Case eTypErstellung.MakeBin
					UcAusgaben.OutputFenster.NeueZeile("Create Bin File: " & Zieldatei, True, True)
				Case eTypErstellung.MakeLib
					UcAusgaben.OutputFenster.NeueZeile("Create Lib File: " & Zieldatei, True, True)
			End Select


			Select Case TypErstellung
				Case eTypErstellung.MakeBin, eTypErstellung.Compile
					Pruefe_Simulink_RTW_zu_LIC(True)
			End Select

			' Side files of an earlier build for the same target are removed, so messages
			' collected later come only from this run.
			ADbasic_Zusatzdateien_Loeschen(Zieldatei)

			Dim sAinfo As New List(Of String)

			' A compiler that did not run (missing, cancelled, failed) builds nothing: its messages are shown.
			If Not FCompiler.ADbasic_Comiler_aufrufen(EF, sAinfo, TypErstellung = eTypErstellung.Compile, TypErstellung, Zieldatei, ADwinCLib) Then
				Compilertext_ausgeben(sAinfo)
				BinDateiErstellen = False
				GoTo Fertig
			End If

			' Call-tree info gets a second compiler run with a ".xxx" target beside the source;
			' its result is not checked.
			If TypErstellung = eTypErstellung.CreateCallTreeInfoFile Then
				FCompiler.ADbasic_Comiler_aufrufen(EF, sAinfo, False, eTypErstellung.CreateCallTreeInfoFile, Path.ChangeExtension(EF.DateiInfo.DateiNameMitPfad(), ".xxx"), False)
			End If

			' A False result from message collection leads on to the follow-up actions; True makes
			' the result False and nothing is loaded or written.
			If Not ADbasic_Compiler_Meldungen_Abholen(Zieldatei, Datei, sAinfo, EF.DateiInfo.DateiNameMitPfad) Then
				Select Case TypErstellung
					Case eTypErstellung.MakeLib
						LIB_Infodatei_erzeugen(Zieldatei, EF)
					Case eTypErstellung.Compile
						If Not FCompilerOptions.blnDoNotUseDevice Then
							Try
								' The device process is stopped before the new binary is loaded
								' into it; Cancel in that dialog ends the build with False.
								If FStopAndWaitForStop.StopAndWait(CShort(EF.DateiInfo.Processnumber), clADwinTimer.ADwinDevice) = Windows.Forms.DialogResult.Cancel Then
									RueckGabe = False
									GoTo Fertig
								End If

								' Device errors while loading or starting are reported, but they
								' leave RueckGabe True.
								clADwinTimer.ADwinDevice.Processes.Load(Zieldatei, 1)

								If FCompilerOptions.blnAutostart Then
									StartADwinProcess(EF.DateiInfo.Processnumber)
								End If

							Catch ex As AlreVia.Driver.ADwinSystemException
								ADwinFehlermeldung(ex, "Compile", Me)
							Catch ex As Exception
								Fehlermeldung(ex, Me)
							End Try
						End If
				End Select
			Else
				RueckGabe = False
			End If

		Finally

			' Applies the same test as the pre-build, so post-build only runs when pre-build ran
			' and passed or was not reached because the file is outside the project.
			If BuildGestartet AndAlso OutputLoeschen AndAlso Editor IsNot Nothing Then
				If FProject.IstDieDateiImProjekt(Editor.DateiInfo.DateiNameMitPfad()) Then
					Select Case TypErstellung
						Case eTypErstellung.Compile
							If Not FProject.PostBuild(UcAusgaben.OutputFenster, "C") Then
								RueckGabe = False
							End If
						Case eTypErstellung.MakeBin
							If Not FProject.PostBuild(UcAusgaben.OutputFenster, "MB") Then
								RueckGabe = False
							End If
						Case eTypErstellung.MakeLib
							If Not FProject.PostBuild(UcAusgaben.OutputFenster, "ML") Then
								RueckGabe = False
							End If
					End Select
				End If
			End If

			' Side files are kept only when the compiler is set to external output.
			If Not FCompiler.isExtOutput() Then
				ADbasic_Zusatzdateien_Loeschen(Zieldatei)
			End If


			If TypErstellung = eTypErstellung.Compile Then
				If FileExists(Zieldatei) Then File.Delete(Zieldatei)
			End If
		End Try

		BinDateiErstellen = RueckGabe
Fertig:
	End Function
#End Region

#Region "DelaySetzen"

#Region "ProcessDelay"
	''' <summary>
	''' The value comes from the toolbar text box, not from ProcessNo; if the text cannot be parsed,
	''' Undo restores the previous text and False is returned.
	''' </summary>
	Public Function IsProcessDelayValid(ByVal ProcessNo As Integer, ByRef Wert As Integer) As Boolean
		Try
			Wert = Integer.Parse(ToolStripTextBoxProcessDelay.Text)
			Return True
		Catch ex As Exception
			ToolStripTextBoxProcessDelay.Undo()
			Return False
		End Try
	End Function

	''' <summary>
	''' Any error from the device or from the refresh that follows is shown in a message box and
	''' does not propagate to the caller.
	''' </summary>
	Public Sub StartADwinProcess(ByVal ProcessNo As Integer)
		Try
			clADwinTimer.ADwinDevice.Processes(CShort(ProcessNo)).Start()
			clADwinTimer.AllesLesen()
		Catch ex As Exception
			MsgBox(ex.Message.ToString)
		End Try
	End Sub

	Public Sub StopADwinProcess(ByVal ProcessNo As Integer)
		Try
			clADwinTimer.ADwinDevice.Processes(CShort(ProcessNo)).Stop()
			clADwinTimer.AllesLesen()
		Catch ex As Exception
			MsgBox(ex.Message.ToString)
		End Try
	End Sub

	Public Sub SetADwinProcessDelay(ByVal ProcessNo As Integer, ByVal value As Integer)
		Try
			clADwinTimer.ADwinDevice.Processes(CShort(ProcessNo)).Delay = value
			clADwinTimer.AllesLesen()
		Catch ex As Exception
			MsgBox(ex.Message.ToString)
		End Try
	End Sub

	''' <summary>
	''' When the box reports that ESC was pressed, validation and leaving focus apply no delay.
	''' </summary>
	Private Sub ToolStripTextBoxProcessDelay_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ToolStripTextBoxProcessDelay.Validating
		If ToolStripTextBoxProcessDelay.ESC_Gedrueckt Then Exit Sub

		Delay_Prufen_und_Setzen()
	End Sub

	''' <summary>
	''' The parsed delay lands in ProcessNo and is sent to the process number of the active editor
	''' file.
	''' </summary>
	Private Sub Delay_Prufen_und_Setzen()
		Dim ProcessNo As Integer
		Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster
		If IsProcessDelayValid(EF.DateiInfo.Processnumber, ProcessNo) Then
			SetADwinProcessDelay(EF.DateiInfo.Processnumber, ProcessNo)
		End If
	End Sub

	Private Sub ToolStripTextBoxProcessDelay_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBoxProcessDelay.KeyDown
		' Enter applies the delay at once and selects the text so the next value can be typed over
		' it.
		If e.KeyValue = 13 Then
			Delay_Prufen_und_Setzen()
			ToolStripTextBoxProcessDelay.SelectAll()
		End If
	End Sub

	Private Sub ToolStripTextBoxProcessDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.Enter
		ToolStripTextBoxProcessDelay.BackColor = Color.Yellow
	End Sub

	Private Sub ToolStripTextBoxProcessDelay_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.Leave
		ToolStripTextBoxProcessDelay.BackColor = SystemColors.Window
		If ToolStripTextBoxProcessDelay.ESC_Gedrueckt Then Exit Sub
		Delay_Prufen_und_Setzen()
	End Sub

	Private Sub ToolStripTextBoxProcessDelay_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.EnabledChanged
		If ToolStripTextBoxProcessDelay.Enabled Then
			ToolStripTextBoxProcessDelay.BackColor = SystemColors.Window
		Else
			ToolStripTextBoxProcessDelay.BackColor = SystemColors.Control
		End If
	End Sub
#End Region

#Region "DeviceNo Eingabe"

	''' <summary>
	''' Focus moves straight to the standard toolbar, so this box never keeps focus.
	''' </summary>
	Private Sub ToolStripTextBoxDeviceNo_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
		ToolStripStandard.Focus()
	End Sub

#End Region

#End Region

#Region "Information about ..."
	Private Sub AboutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
		' After the dialog closes, the build, project and Simulink controls have their state
		' applied again.
		FAboutBox.ShowDialog(oberstes_Fenster())
		BuildMenusEinstellen()
		ProjectMenusEinstellen()
		Simulink_Bedienelemente_einstellen()
	End Sub
#End Region

#Region "ToolBars und Windows zurücksetzen"

#Region "Restore default toolbars and windows"

	Private Sub RestoreDefaultLayoutToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RestoreDefaultLayoutToolStripMenuItem.Click
		ToolStripStandard.Visible = True
		MenuItemStandardToolbar.Checked = True
		StatusStrip.Visible = True
		MenuItemStatusBar.Checked = True
		MenuItemADtoolsToolbar.Checked = True
		MenuItemEditorToolbar.Checked = True
		MIADsimToolbar.Checked = True

		' Panels are emptied first, so the docking calls that follow start from an empty layout.
		classUcDockManager.PanelsLeeren()
		classUcDockManager.Docken(FProject, ClassUcDockManager.enuDockTyp.Oben)
		classUcDockManager.Docken(FPar, ClassUcDockManager.enuDockTyp.Unten)
		classUcDockManager.Docken(FProcess, ClassUcDockManager.enuDockTyp.Unten)

		UcAusgaben.StandardLayOut_Setzen()

		FPar.PanMain.BringToFront()

	End Sub

#End Region

#End Region

#Region "Print"

	''' <summary>
	''' Printing runs on a separate PrintEditFenster that takes the parser, source, selection and
	''' outlining of the active editor, so folded regions print as they are shown.
	''' </summary>
	Private Sub doPrint(ByVal Preview As Boolean)
		If Me.ActiveMdiChild Is Nothing = True Then Exit Sub
		Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster
		Try
			' Custom draw is turned off while printing; the Finally block turns it back on and
			' notifies the lexer so the editor repaints normally.
			EF.SyntaxEdit.ADwinParser._BenutzeCustomDraw = False

			' The print range is read from the print window's own printer settings and decides
			' whether only the selection is printed.
			Dim OnlySelection As Boolean = PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.PrintRange = Printing.PrintRange.Selection
			EF.SyntaxEdit.ADwinParser.Drucken_einschalten(OnlySelection)

			PrintEditFenster.SyntaxEdit.ADwinParser = EF.SyntaxEdit.ADwinParser
			PrintEditFenster.SyntaxEdit.Source = EF.SyntaxEdit.Source
			PrintEditFenster.SyntaxEdit.Selection = EF.SyntaxEdit.Selection

			PrintEditFenster.SyntaxEdit.Outlining.Assign(EF.SyntaxEdit.Outlining)

			Dim LineRange As List(Of IRange) = New List(Of IRange)
			DirectCast(EF.SyntaxEdit.DisplayLines, ICollapsable).GetOutlineRanges(LineRange)
			DirectCast(PrintEditFenster.SyntaxEdit.DisplayLines, ICollapsable).SetOutlineRanges(LineRange)

			SetzeDruckEinstellungen(PrintEditFenster, Path.Combine(EF.DateiInfo.Pfad, EF.DateiInfo.Dateiname))
			If Preview Then
				PrintEditFenster.SyntaxEdit.Printing.PrintPreviewDialog.ShowIcon = False
				PrintEditFenster.SyntaxEdit.Printing.PrintPreviewDialog.WindowState = FormWindowState.Maximized

				PrintEditFenster.SyntaxEdit.Printing.ExecutePrintPreviewDialog()
			Else
				PrintEditFenster.SyntaxEdit.Printing.Print()
			End If

		Finally
			EF.SyntaxEdit.ADwinParser.BenutzeCustomDraw = True
			EF.SyntaxEdit.ADwinParser.Drucken_ausschalten()
			DirectCast(EF.SyntaxEdit.ADwinParser, Lexer.Lexer).Notify()

		End Try
	End Sub

	''' <summary>
	''' Header, footer, options and font of the given editor's print settings are all derived from
	''' the FSettings controls.
	''' </summary>
	Private Sub SetzeDruckEinstellungen(ByRef EF As FEditorFenster, ByVal Datei As String)

		With EF.SyntaxEdit.Printing
			.Header.LeftText = If(FSettings.cbPrintHeader.Checked, FSettings.tbHeaderText.Text, "")
			.Header.RightText = Now.ToString()

			.Header.FontColor = Color.Black

			' The file path is shortened to fit 600 units in the print font, so the footer
			' measures the same font that is used on paper.
			Using DruckFont As New Font(EF.SyntaxEdit.Font.FontFamily, CInt(FSettings.CobFontsize.Text), EF.SyntaxEdit.Font.Style)
				Datei = PathShorten(Datei, 600, DruckFont)
			End Using

			.Footer.LeftText = Datei

			.Footer.FontColor = Color.Black

			' Base options are combined with one flag per setting: selection-only adds 8, syntax
			' colouring 32, line numbers 1 and colour 16.
			.Options = CType(454 Or
							   If(EF.SyntaxEdit.Printing.PrinterSettings.PrintRange = Printing.PrintRange.Selection, 8, 0) Or
							   If(FSettings.cbPrintSyntax.Checked, 32, 0) Or
							   If(FSettings.cbPrintLinenumbers.Checked, 1, 0) Or
							   If(FSettings.cbPrintColor.Checked, 16, 0), PrintOptions)

			If FSettings.cbPrintColor.Checked = False Then
				EF.SyntaxEdit.Gutter.LineNumbersForeColor = Color.Black
			End If

		End With

		' The editor font takes the print font size, which also sets the size of the printed text.
		EF.SyntaxEdit.Font = New Font(EF.SyntaxEdit.Font.FontFamily, CInt(FSettings.CobFontsize.Text), EF.SyntaxEdit.Font.Style)
	End Sub
#End Region

	Private Sub FHauptform_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
		' When the program was started invisible, closing skips the layout save and the project
		' change check.
		If Unsichtbar_Starten Then Return

		' Docking Layout abspeichern
		classUcDockManager.SaveLayoutToRegistry()

		' When PruefeGeandert returns False the close is cancelled, and the file tabs are then
		' built again.
		If FProject.PruefeGeandert = False Then e.Cancel = True

		If e.Cancel Then
			DateiReiter_Erzeugen()
		End If
	End Sub

#Region "Private Sub setHomeButton"
	''' <summary>
	''' Walks down nested container controls and returns the innermost active control, which can be
	''' Nothing.
	''' </summary>
	Private Function getActiveControl(ByVal Control As ContainerControl) As Object
		If TypeOf Control.ActiveControl Is ContainerControl Then
			Return getActiveControl(DirectCast(Control.ActiveControl, System.Windows.Forms.ContainerControl))
		Else
			Return Control.ActiveControl
		End If
	End Function
#End Region

#Region "Menueeinstellung große delegates"

	''' <summary>
	''' Only ToolStripMenuItem entries change; separators and other item types keep their state.
	''' </summary>
	Private Sub Untermenues_AnAbschalten(ByVal Menu As System.Windows.Forms.ToolStripMenuItem, ByVal Enable As Boolean)
		Dim Item As Object
		For Each Item In Menu.DropDownItems
			If TypeOf (Item) Is ToolStripMenuItem Then
				CType(Item, ToolStripMenuItem).Enabled = Enable
			End If
		Next
	End Sub

	Private Sub Untermenues_AnAbschalten(ByVal Menu As System.Windows.Forms.ContextMenuStrip, ByVal Enable As Boolean)
		Dim Item As Object
		For Each Item In Menu.Items
			If TypeOf (Item) Is ToolStripMenuItem Then
				CType(Item, ToolStripMenuItem).Enabled = Enable
			End If
		Next
	End Sub

#End Region

#Region "Drag and drop Dateien"
	''' <summary>
	''' The Copy effect is set once any dropped path exists and ends in .BAS, .INC or .ABP; if none
	''' does, the effect stays unchanged and the drop is refused.
	''' </summary>
	Private Sub FHauptform_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
		Dim s As Array
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then
			s = CType(e.Data.GetData(DataFormats.FileDrop, False), System.Array)
			For Each F As String In s
				If FileExists(F) Then
					Select Case System.IO.Path.GetExtension(F).ToUpper
						Case ".BAS", ".INC", ".ABP"
							e.Effect = DragDropEffects.Copy
							Exit Sub
						Case Else
							' Kein verarbeitbarer Dateityp gefunden
					End Select
				End If
			Next
		End If
	End Sub

	Private Sub FHauptform_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
		Dim s As Array
		If e.Data.GetDataPresent(DataFormats.FileDrop) Then
			s = CType(e.Data.GetData(DataFormats.FileDrop, False), System.Array)

			Activate()
			' Dies als private Prozedur, damit nicht auf zukunft gesetzt wird.
			For Each F As String In s
				FDatei.Datei_Typabhaengig_Oeffnen(F)
			Next
		End If
	End Sub

	Private Sub OutputFenster_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
		FensterHilfe_Aufrufen(20300)
	End Sub

	Private Sub UcDebugFenster1_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
		FensterHilfe_Aufrufen(131286)
	End Sub

	Private Sub ToolStripStandard_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles ToolStripStandard.HelpRequested
		If ToolStripTextBoxProcessDelay.Focused = True Then
			FensterHilfe_Aufrufen(66696)
		End If
	End Sub

	Private Sub Editor_Find(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
		FensterHilfe_Aufrufen(131212)
	End Sub

#End Region

#Region "Hilfe"
	Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click, HelpToolStripButton.Click
		Dim Helpfile = Hilfedatei()
		IPC_Help.IPC_Hilfe_Reiter_Index_Aufrufen(Helpfile)
	End Sub

	Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
		Dim Helpfile = Hilfedatei()
		IPC_Help.IPC_Hilfe_Reiter_Inhalt_Aufrufen(Helpfile)
	End Sub


	Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
	End Sub

	''' <summary>
	''' The help file sits in the compiler folder, and its language follows the German/English
	''' choice in FSettings.
	''' </summary>
	Public Function Hilfedatei() As String
		Dim ADwinPath = Path.GetDirectoryName(ADbasicCompilerExe)
		If FSettings.rbDeutsch.Checked = True Then
			Return Path.Combine(ADwinPath, "ADbasic_ger.chm")
		Else
			Return Path.Combine(ADwinPath, "ADbasic_eng.chm")
		End If
	End Function

	''' <summary>
	''' The help viewer gets three entries in order: S, then OriginalText, then the fallback page
	''' HilfeseiteMD5Ungueltig.
	''' </summary>
	Public Sub Hilfe_Topic(ByVal OriginalText As String, ByVal S As String)
		Dim Helpfile = Hilfedatei()

		Dim F As IPC_ADwinHelp.IPC_ADwinHelp.cAufr = New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.S,
																  OriginalText)

		Dim Arr(2) As IPC_ADwinHelp.IPC_ADwinHelp.cAufr
		Arr(0) = New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.S, S)
		Arr(1) = New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.S, OriginalText)

		Arr(2) = New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(HilfeseiteMD5Ungueltig)

		IPC_Help.IPC_Hilfe_Aufrufen(Helpfile, Arr)

	End Sub

	Public Sub FensterHilfe_Aufrufen(ByVal ID As Integer)
		Dim Helpfile = Hilfedatei()
		' Requests the page with the given ID, with StandardHilfeSeite as the second entry.
		IPC_Help.IPC_Hilfe_Aufrufen(Helpfile, New IPC_ADwinHelp.IPC_ADwinHelp.cAufr() {New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(ID), New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(StandardHilfeSeite)})

	End Sub

	''' <summary>
	''' Help uses the selected text, or else the word at the caret; with no editor, no focus in the
	''' editor or no word, the start page opens.
	''' </summary>
	Private Sub HelpToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
		If Me.ActiveMdiChild IsNot Nothing Then
			Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster
			' Code Completion abschalten
			EF.SyntaxEdit.CodeCompletionHint.Close(False)

			If EF.ContainsFocus = True Then
				Dim OrginalText As String
				If EF.SyntaxEdit.Selection.SelectedText.Trim <> "" Then
					OrginalText = EF.SyntaxEdit.Selection.SelectedText
				Else
					OrginalText = ""
					Dim HelpTextStart As Integer
					Dim HelpTextEnd As Integer

					' If no word is found at the caret, one step back is tried, which catches a
					' caret placed just after a word's end; a blank word also steps back unless
					' already at column 0.
					Dim p As Integer = EF.SyntaxEdit.Position.X

					Dim sText = EF.SyntaxEdit.Lines.Item(EF.SyntaxEdit.Position.Y)

					If Not EF.SyntaxEdit.Lines.GetWord(sText, p, HelpTextStart, HelpTextEnd) Then
						p -= 1
					Else
						If sText.Substring(HelpTextStart, HelpTextEnd - HelpTextStart + 1).Trim = "" Then
							If p > 0 Then
								p -= 1
							End If
						End If
					End If
					'Ende des Sonderfalles

					' Jetzt das Wort suchen
					If EF.SyntaxEdit.Lines.GetWord(sText, p, HelpTextStart, HelpTextEnd) Then
						OrginalText = sText.Substring(HelpTextStart, HelpTextEnd - HelpTextStart + 1)
						' Keeps directives whole: a lone "#" takes the following word, and a word
						' with "#" just before it gets the "#" put in front, so the caret on
						' "Define" in "#Define" gives "#Define".
						If OrginalText = "#" Then
							If EF.SyntaxEdit.Lines.GetWord(sText, p + 1, HelpTextStart, HelpTextEnd) Then
								OrginalText = OrginalText & sText.Substring(HelpTextStart, HelpTextEnd - HelpTextStart + 1)
							End If
						Else
							If HelpTextStart > 0 Then
								If CStr(sText.Chars(HelpTextStart - 1)) = "#" Then OrginalText = "#" & OrginalText
							End If
						End If
					End If
				End If

				If OrginalText.Trim = "" Then
					FensterHilfe_Aufrufen(IDEStartHilfeSeite)
					Exit Sub
				End If

				Dim S As String = OrginalText

				Debug.WriteLine("OriginalText: " & OrginalText)

				Dim Parser As AdwinParser = EF.Parser

				' A system declaration gets a prefix for the selected system, for example "G2_"
				' for GoldII; Pro and ProII both use "P_".
				If Parser.Suche_System_Declaration(OrginalText, EF.SyntaxEdit.Source.Position.Y) Then
					Select Case FCompilerOptions.ADwinSystem
						Case FCompilerOptions.eADwinSystem.Card
							OrginalText = "C_" & OrginalText
						Case FCompilerOptions.eADwinSystem.Gold
							OrginalText = "G_" & OrginalText
						Case FCompilerOptions.eADwinSystem.L16
							OrginalText = "L_" & OrginalText
						Case FCompilerOptions.eADwinSystem.Pro
							OrginalText = "P_" & OrginalText
						Case FCompilerOptions.eADwinSystem.X
							OrginalText = "X_" & OrginalText
						Case FCompilerOptions.eADwinSystem.GoldIII
							OrginalText = "G3_" & OrginalText
						Case FCompilerOptions.eADwinSystem.GoldII
							OrginalText = "G2_" & OrginalText
						Case FCompilerOptions.eADwinSystem.ProII
							OrginalText = "P_" & OrginalText
					End Select
				End If

				Dim T As String = OrginalText & " "
				Debug.WriteLine("T           : " & T)

				' The plain word goes in as OriginalText and the prefixed word as S, so the
				' prefixed topic is listed first.
				Hilfe_Topic(S, OrginalText)
			Else
				FensterHilfe_Aufrufen(IDEStartHilfeSeite)
			End If
		Else
			FensterHilfe_Aufrufen(IDEStartHilfeSeite)
		End If
	End Sub

	Public Sub Hilfe_2Fenster(ByVal Seite As String)
		Dim Helpfile = Hilfedatei()
		' The language suffix is appended to the page name, so "X" becomes "Xeng.htm" with English
		' selected.
		Seite = Seite & If(FSettings.rbDeutsch.Checked, "ger.htm", "eng.htm")
		IPC_Help.IPC_Hilfe_Aufrufen(Helpfile, New IPC_ADwinHelp.IPC_ADwinHelp.cAufr() {New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(IPC_ADwinHelp.IPC_ADwinHelp.cAufr.etyp.Seite, Seite), New IPC_ADwinHelp.IPC_ADwinHelp.cAufr(StandardHilfeSeite)})
	End Sub

#End Region

End Class
End Namespace
