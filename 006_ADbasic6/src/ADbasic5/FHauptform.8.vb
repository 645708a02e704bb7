' Holds part of the main form's behaviour: process start, stop and delay commands, the toolbar box
' for the process delay, printing of the active editor, F1 help lookup, drag and drop, layout
' reset and a few diagnostics. Every path into the delay box (Enter key, Leave, Validating) ends
' in Delay_Prufen_und_Setzen, which checks the value and hands it to SetADwinProcessDelay. Context
' help takes the word at the cursor, may add a system prefix, hashes it with BerechneMD5 and
' passes it to Hilfe_Topic. If a popup fails, FensterHilfe_Aufrufen falls back to the
' HLP_Hauptform topic. Printing copies the active editor's parser, source, selection and outlining
' into the shared PrintEditFenster and restores the editor's drawing state in a Finally block.
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.UI
Imports QWhale.Syntax
Imports System.IO.Path

Namespace ADbasic5
Partial Public Class FHauptform

#Region "  Prozess starten  "

    ''' <summary>
    ''' Returns at once unless the init check passes. The ClassTiCo wraps the timer's ADwin object
    ''' and uses the module address from the compiler options. Only the FalscherTreiber result
    ''' raises a message; every other result of Start_Process_TiCo is ignored.
    ''' </summary>
    Sub StartADwinProcess(ByVal ProcessNo As Integer)
        If Not ADwin_ist_fuer_Tico_initialisiert() Then Exit Sub
        Dim Start As New ClassTiCo(clADwinTimer.ADwin)
        Start.ModulNr = FCompilerOptions.intModulAddress
        Select Case Start.Start_Process_TiCo(ProcessNo)
            Case ClassTiCo.retTyp.FalscherTreiber
                Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
        End Select
    End Sub

#End Region

#Region "  Prozess stoppen  "

    ''' <summary>
    ''' Same path as StartADwinProcess, with Stop_Process_TiCo as the call: an init guard, the
    ''' module address from the compiler options, and a message only for FalscherTreiber.
    ''' </summary>
    Sub StopADwinProcess(ByVal ProcessNo As Integer)
        If Not ADwin_ist_fuer_Tico_initialisiert() Then Exit Sub
        Dim Stopp As New ClassTiCo(clADwinTimer.ADwin)
        Stopp.ModulNr = FCompilerOptions.intModulAddress
        Select Case Stopp.Stop_Process_TiCo(ProcessNo)
            Case ClassTiCo.retTyp.FalscherTreiber
                Fehlermeldung(eFehlermeldung.Falscher_TiCoTreiber, "")
        End Select
    End Sub

#End Region

#Region "  set Delay  "

    ''' <summary>
    ''' Unlike start and stop, this runs no init check. Any exception from building the ClassTiCo,
    ''' setting the delay or reading back is shown in a message box. AllesLesen runs only when
    ''' Set_Delay_TiCo returned without throwing.
    ''' </summary>
    Sub SetADwinProcessDelay(ByVal ProcessNo As Integer, ByVal value As Integer)
        Try
            Dim setDelay As New ClassTiCo(clADwinTimer.ADwin)
            setDelay.ModulNr = FCompilerOptions.intModulAddress
            setDelay.Set_Delay_TiCo(ProcessNo, value)
            clADwinTimer.AllesLesen()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub

#End Region

#Region "Toolbar Process Delay"
    
    ''' <summary>
    ''' A pending Escape skips the check. e.Cancel is never set, so focus can always leave the box,
    ''' whatever was typed.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_Validating(ByVal sender As Object, _
         ByVal e As System.ComponentModel.CancelEventArgs) Handles ToolStripTextBoxProcessDelay.Validating
        If ToolStripTextBoxProcessDelay.ESC_Gedrueckt Then Exit Sub
        Delay_Prufen_und_Setzen()
    End Sub


    ''' <summary>
    ''' Uses the process number of the active editor window's file. The delay variable is handed to
    ''' IsProcessDelayValid, and the value left there is what gets sent when the check passes.
    ''' </summary>
    Private Sub Delay_Prufen_und_Setzen()
        Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster
        Dim delay As Integer
        If IsProcessDelayValid(EF.DateiInfo.Processnumber, delay) Then
            SetADwinProcessDelay(EF.DateiInfo.Processnumber, delay)
        End If
    End Sub
    
    ''' <summary>
    ''' Key value 13 is Enter. It applies the delay without leaving the box, and SelectAll lets the
    ''' next typing replace the whole value. Leaving the box later runs the check again through
    ''' Leave and Validating.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_KeyDown(ByVal sender As Object, _
              ByVal e As System.Windows.Forms.KeyEventArgs) Handles ToolStripTextBoxProcessDelay.KeyDown
        If e.KeyValue = 13 Then
            Delay_Prufen_und_Setzen()
            ToolStripTextBoxProcessDelay.SelectAll()
        End If
    End Sub

    ''' <summary>
    ''' The yellow background marks the box while it has focus. Leave puts the window colour back.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.Enter
        ToolStripTextBoxProcessDelay.BackColor = Color.Yellow
    End Sub


    ''' <summary>
    ''' The colour is restored even when Escape was pressed, so the highlight never stays. The value
    ''' is applied only without Escape.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.Leave
        ToolStripTextBoxProcessDelay.BackColor = SystemColors.Window
        If ToolStripTextBoxProcessDelay.ESC_Gedrueckt Then Exit Sub
        Delay_Prufen_und_Setzen()
    End Sub

    ''' <summary>
    ''' Enabled state drives the background: Window when editable, Control when disabled, matching
    ''' Disable_Delayanzeige and Enable_Delayanzeige.
    ''' </summary>
    Private Sub ToolStripTextBoxProcessDelay_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripTextBoxProcessDelay.EnabledChanged
        If ToolStripTextBoxProcessDelay.Enabled Then
            ToolStripTextBoxProcessDelay.BackColor = SystemColors.Window
        Else
            ToolStripTextBoxProcessDelay.BackColor = SystemColors.Control
        End If
    End Sub

    ''' <summary>
    ''' Moves focus straight on to the standard toolbar, so this control never keeps keyboard focus.
    ''' </summary>
    Private Sub ToolStripTextBoxDeviceNo_Enter(ByVal sender As Object, ByVal e As System.EventArgs)
        ToolStripStandard.Focus()
    End Sub

#End Region

    ''' <summary>
    ''' The dialog's owner is the topmost visible form, so it opens above it. The build and project
    ''' menus are rebuilt once the dialog closes.
    ''' </summary>
    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        FAboutBox.ShowDialog(oberstes_Fenster)
        BuildMenusEinstellen()
        ProjectMenusEinstellen()
    End Sub

    ''' <summary>
    ''' Setting the Checked flags also shows the editor and tools toolbars through their
    ''' CheckedChanged handlers. The panels are emptied before redocking, so no window is docked
    ''' twice. After the three bottom dockings, FPar's panel is brought to the front.
    ''' </summary>
    Private Sub RestoreDefaultLayoutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RestoreDefaultLayoutToolStripMenuItem.Click
        ToolStripStandard.Visible = True
        MenuItemStandardToolbar.Checked = True
        StatusStrip.Visible = True
        MenuItemStatusBar.Checked = True
        MenuItemADtoolsToolbar.Checked = True
        MenuItemEditorToolbar.Checked = True
        classUcDockManager.PanelsLeeren()
        classUcDockManager.Docken(FProject, ClassUcDockManager.enuDockTyp.Oben)
        classUcDockManager.Docken(FPar, ClassUcDockManager.enuDockTyp.Unten)
        classUcDockManager.Docken(FProcess, ClassUcDockManager.enuDockTyp.Unten)
        classUcDockManager.Docken(FRegister, ClassUcDockManager.enuDockTyp.Unten)
        UcAusgaben.StandardLayOut_Setzen()
        FPar.PanMain.BringToFront()
    End Sub

#Region "Druckevorschau"

    ''' <summary>
    ''' Returns when no MDI child is active. All editor state changed for printing is restored in
    ''' Finally, even when printing or the preview throws.
    ''' </summary>
    Private Sub doPrint(ByVal Preview As Boolean)
        If Me.ActiveMdiChild Is Nothing Then Return
        Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster
        Try
            ' Custom drawing is switched off while printing; the Finally block switches it back
            ' on.
            EF.SyntaxEdit.ADwinParser._BenutzeCustomDraw = False
            ' The print range is read from the print window's own printer settings, so the last
            ' chosen range (e.g. Selection) decides whether only selected text is prepared.
            Dim PrintOnlySelected As Boolean = (PrintEditFenster.SyntaxEdit.Printing.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.Selection)
            EF.SyntaxEdit.ADwinParser.Drucken_einschalten(PrintOnlySelected)
            ' The print window shares the active editor's parser and source, so it prints the
            ' current text with the same highlighting.
            PrintEditFenster.SyntaxEdit.ADwinParser = EF.SyntaxEdit.ADwinParser
            PrintEditFenster.SyntaxEdit.Source = EF.SyntaxEdit.Source
            PrintEditFenster.SyntaxEdit.Selection = EF.SyntaxEdit.Selection
            PrintEditFenster.SyntaxEdit.Outlining.Assign(EF.SyntaxEdit.Outlining)
            ' Collapsed outline ranges are copied over too, so folded blocks look in print as they
            ' do in the editor.
            Dim LinesList As New List(Of IRange)
            CType(EF.SyntaxEdit.DisplayLines, ICollapsable).GetOutlineRanges(LinesList)
            CType(PrintEditFenster.SyntaxEdit.DisplayLines, ICollapsable).SetOutlineRanges(LinesList)

            ' The footer gets the full file path; SetzeDruckEinstellungen shortens it before use.
            SetzeDruckEinstellungen(PrintEditFenster, Combine(EF.DateiInfo.Pfad, EF.DateiInfo.Dateiname))
            If Preview Then

                PrintEditFenster.SyntaxEdit.Printing.PrintPreviewDialog.ShowIcon = False
                PrintEditFenster.SyntaxEdit.Printing.PrintPreviewDialog.WindowState = FormWindowState.Maximized
                PrintEditFenster.SyntaxEdit.Printing.ExecutePrintPreviewDialog()

            Else

                PrintEditFenster.SyntaxEdit.Printing.Print()

            End If
        Finally
            ' Drucken_ausschalten reverses Drucken_einschalten. Notify on the lexer follows, after
            ' drawing is turned back on.
            EF.SyntaxEdit.ADwinParser.BenutzeCustomDraw = True
            EF.SyntaxEdit.ADwinParser.Drucken_ausschalten()
            CType(EF.SyntaxEdit.ADwinParser, QWhale.Syntax.Lexer.Lexer).Notify()
        End Try
    End Sub

    ''' <summary>
    ''' Writes header, footer, options, margin and font onto the given window's printing object. The
    ''' font size comes from the settings combo box, so non-numeric text there makes CInt throw.
    ''' </summary>
    Private Sub SetzeDruckEinstellungen(ByRef EF As FEditorFenster, ByVal Datei As String)

        With EF.SyntaxEdit.Printing
            ' The left header text is used only when the header option is checked; otherwise it is
            ' empty. The right header always shows the current date and time.
            .Header.LeftText = If(FSettings.cbPrintHeader.Checked, FSettings.tbHeaderText.Text, "")
            .Header.RightText = Now.ToString
            .Header.FontColor = Color.Black
            ' The path is shortened with a font at the print size, so the 600 width fits the
            ' printed footer. Using disposes that font right after measuring.
            Using PrintFont As New Font(EF.SyntaxEdit.Font.FontFamily, CInt(FSettings.CobFontsize.Text), EF.SyntaxEdit.Font.Style)
                Datei = PathShorten(Datei, 600, PrintFont)
            End Using
            .Footer.LeftText = Datei
            .Footer.FontColor = Color.Black


            ' Five options are always on; four more are added by flags. Example: a Selection range
            ' with syntax and colour checked and line numbers off gives PageNumbers, UseHeader,
            ' DisplayProgress, WordWrap, UseFooter, PrintSelection, UseSyntax and UseColors. Each
            ' If returns 0 when its condition fails, which leaves the Or unchanged.
            .Options = PrintOptions.PageNumbers Or PrintOptions.UseHeader Or PrintOptions.DisplayProgress Or PrintOptions.WordWrap Or PrintOptions.UseFooter _
                            Or _
                            If(EF.SyntaxEdit.Printing.PrinterSettings.PrintRange = Drawing.Printing.PrintRange.Selection, PrintOptions.PrintSelection, 0) _
                            Or _
                            If(FSettings.cbPrintSyntax.Checked, PrintOptions.UseSyntax, 0) _
                            Or _
                            If(FSettings.cbPrintLinenumbers.Checked, PrintOptions.LineNumbers, 0) _
                            Or _
                            If(FSettings.cbPrintColor.Checked, PrintOptions.UseColors, 0)

            ' With colour printing off, the gutter's line numbers are forced to black.
            If Not FSettings.cbPrintColor.Checked Then EF.SyntaxEdit.Gutter.LineNumbersForeColor = Color.Black

            ' Page margins in System.Drawing.Printing are in hundredths of an inch, so 80 gives
            ' 0.8 inch on the left.
            .PrintDocument.PrinterSettings.DefaultPageSettings.Margins.Left = 80


        End With

        ' The print window's editor font keeps its family and style but takes the size from the
        ' settings.
        EF.SyntaxEdit.Font = New Font(EF.SyntaxEdit.Font.FontFamily, CInt(FSettings.CobFontsize.Text), EF.SyntaxEdit.Font.Style)
    End Sub

#End Region

    ''' <summary>
    ''' The dock layout is saved before the check, so it is stored even when closing is cancelled.
    ''' If PruefeGeandert returns False, closing stops and the file tabs are rebuilt through
    ''' DateiReiter_Erzeugen.
    ''' </summary>
    Private Sub FHauptform_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        classUcDockManager.SaveLayoutToRegistry()
        If Not FProject.PruefeGeandert Then e.Cancel = True
        If e.Cancel Then DateiReiter_Erzeugen()
    End Sub

    ''' <summary>
    ''' Walks down nested container controls to the innermost active control. It returns Nothing
    ''' when a level has no active control.
    ''' </summary>
    Private Function getActiveControl(ByVal Control As ContainerControl) As Object
        If TypeOf Control.ActiveControl Is System.Windows.Forms.ContainerControl Then
            Return getActiveControl(CType(Control.ActiveControl, ContainerControl))
        Else
            Return Control.ActiveControl
        End If
    End Function

#Region "Untermenüs ein und Ausschalten"

    ''' <summary>
    ''' Only direct ToolStripMenuItem entries change; separators and other item types are skipped,
    ''' and nested submenus are not visited.
    ''' </summary>
    Private Sub Untermenues_AnAbschalten(ByVal Menu As ToolStripMenuItem, ByVal Enable As Boolean)
        Dim obj As Object
        For Each obj In Menu.DropDownItems
            If TypeOf obj Is ToolStripMenuItem Then
                CType(obj, ToolStripMenuItem).Enabled = Enable
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same rule for a context menu: only its direct ToolStripMenuItem items are enabled or
    ''' disabled.
    ''' </summary>
    Private Sub Untermenues_AnAbschalten(ByVal Menu As ContextMenuStrip, ByVal Enable As Boolean)
        Dim obj As Object
        For Each obj In Menu.Items
            If TypeOf obj Is ToolStripMenuItem Then
                CType(obj, ToolStripMenuItem).Enabled = Enable
            End If
        Next
    End Sub


#End Region

#Region "Drag and Drop"

    Private Sub FHauptform_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragOver
        ' Is the File Drop format present in this data object?
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Retrieve the file path from the data object
            ' and convert the object to a string array. 
            Dim obj As System.Array = e.Data.GetData(DataFormats.FileDrop, False)
            ' The first existing file ending in .BAS, .INC or .TBP sets Copy and stops the loop;
            ' the check ignores case through ToUpper. Example: dropping "a.txt" and "b.bas" gives
            ' Copy. If no file qualifies, the effect stays as it was and the drop is refused.
            Dim Datei As String
            For Each Datei In obj
                If FileExists(Datei) Then
                    Dim Extension As String = IO.Path.GetExtension(Datei).ToUpper
                    If Extension = ".BAS" Or Extension = ".INC" Or Extension = ".TBP" Then
                        e.Effect = DragDropEffects.Copy
                        Exit Sub
                    End If
                End If
            Next
        End If
    End Sub

    Private Sub FHauptform_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles Me.DragDrop
        ' Is the File Drop format present in this data object?
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            ' Retrieve the file path from the data object
            ' and convert the object to a string array. 
            Dim obj As System.Array = e.Data.GetData(DataFormats.FileDrop, False)

            ' The form is activated before opening, so opened files appear in front. Each dropped
            ' path goes to Datei_Typabhaengig_Oeffnen, whatever its extension.
            Activate()
            Dim Datei As String
            For Each Datei In obj
                FDatei.Datei_Typabhaengig_Oeffnen(Datei)
            Next
            
        End If
    End Sub

#End Region

#Region "  Help  "

    ''' <summary>
    ''' Opens a fixed help topic for the output window through FensterHilfe_Aufrufen, which falls
    ''' back to the main topic.
    ''' </summary>
    Private Sub OutputFenster_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        FensterHilfe_Aufrufen(20300)
    End Sub

    ''' <summary>
    ''' Opens a fixed help topic for the debug window.
    ''' </summary>
    Private Sub UcDebugFenster1_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        FensterHilfe_Aufrufen(131286)
    End Sub

    ''' <summary>
    ''' Help on the standard toolbar opens a topic only while the delay box has focus; otherwise F1
    ''' there does nothing.
    ''' </summary>
    Private Sub ToolStripStandard_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles ToolStripStandard.HelpRequested
        If ToolStripTextBoxProcessDelay.Focused Then
            FensterHilfe_Aufrufen(66696)
        End If
    End Sub

    ''' <summary>
    ''' Opens a fixed help topic for the find dialog.
    ''' </summary>
    Private Sub Editor_Find(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        FensterHilfe_Aufrufen(131212)
    End Sub

    ''' <summary>
    ''' Serves both the menu item and the toolbar button. It opens the HTML Help index of the
    ''' language-specific help file, with no owner window.
    ''' </summary>
    Private Sub IndexToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IndexToolStripMenuItem.Click, HelpToolStripButton.Click
        HTMLHelp_BaseCall(System.IntPtr.Zero, Hilfedatei, eHtmlHelp.HH_DISPLAY_INDEX, 0)
    End Sub

    ''' <summary>
    ''' Opens the help file's table of contents.
    ''' </summary>
    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        HTMLHelp_BaseCall(System.IntPtr.Zero, Hilfedatei, eHtmlHelp.HH_DISPLAY_TOC, 0)
    End Sub

    Private Sub SearchToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchToolStripMenuItem.Click
    End Sub

    ''' <summary>
    ''' The help file sits in the folder of TiCoBasicCompilerExe. German is chosen when the German
    ''' option is checked; any other setting gives English.
    ''' </summary>
    Function Hilfedatei() As String
        Dim Dir As String = GetDirectoryName(TiCoBasicCompilerExe)
        If FSettings.rbDeutsch.Checked Then
            Return Combine(Dir, "ticobasic_ger.chm")
        Else
            Return Combine(Dir, "ticobasic_eng.chm")
        End If

    End Function

    ''' <summary>
    ''' The index call with the original text runs first; its return value is overwritten. Only the
    ''' popup result, looked up by the hashed id, decides whether the keyword-not-found topic is
    ''' shown.
    ''' </summary>
    Public Sub Hilfe_Topic(ByVal OriginalText As String, ByVal MD5 As Integer)
        Dim Datei As String = Hilfedatei()
        Dim ret As Long = HTMLHelp_BaseCall_String(System.IntPtr.Zero, Datei, eHtmlHelp.HH_DISPLAY_INDEX, OriginalText)
        ret = HTMLHelp_BaseCall(System.IntPtr.Zero, Datei, eHtmlHelp.HH_DISPLAY_TEXT_POPUP, MD5)
        If ret = 0 Then FensterHilfe_Aufrufen(eHtmlFensterID.HLP_Keyword_nicht_in_Hilfe)
    End Sub

    ''' <summary>
    ''' If the popup for the ID fails (return 0), the main form topic is shown instead. The result
    ''' of that second call is not checked.
    ''' </summary>
    Sub FensterHilfe_Aufrufen(ByVal ID As Integer)
        Dim Datei As String = Hilfedatei()
        Dim ret As Integer = HTMLHelp_BaseCall(System.IntPtr.Zero, Datei, eHtmlHelp.HH_DISPLAY_TEXT_POPUP, ID)
        ' Wenn irgend was daneben geht gleich auf die Index Seite des ADwin
        ' Mit den AD -Tools
        If ret = 0 Then
            HTMLHelp_BaseCall(System.IntPtr.Zero, Datei, eHtmlHelp.HH_DISPLAY_TEXT_POPUP, eHtmlFensterID.HLP_Hauptform)
        End If
    End Sub

    ''' <summary>
    ''' Help for the active editor: the close call on CodeCompletionHint shuts its hint first. A
    ''' non-blank selection is used as is; otherwise the word at the cursor is looked up. Without an
    ''' editor, or when the editor lacks focus, a fixed topic is shown.
    ''' </summary>
    Private Sub HelpToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpToolStripMenuItem.Click
        If Me.ActiveMdiChild IsNot Nothing Then
            Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster
            EF.SyntaxEdit.CodeCompletionHint.Close(False)
            If EF.ContainsFocus Then
                Dim Suchtext As String
                If EF.SyntaxEdit.Selection.SelectedText.Trim <> "" Then
                    Suchtext = EF.SyntaxEdit.Selection.SelectedText
                Else 'Wort unter dem Cursor suchen
                    Suchtext = ""
                    Dim start As Integer
                    Dim ende As Integer
                    ' When GetWord finds no word at the cursor column, the column moves one left,
                    ' so a cursor just past a word still finds it. If the found word is only
                    ' blank, it also moves left, unless already at column 0.
                    Dim check As Integer = EF.SyntaxEdit.Position.X
                    Dim li As String = EF.SyntaxEdit.Lines(EF.SyntaxEdit.Position.Y)
                    If Not EF.SyntaxEdit.Lines.GetWord(li, check, start, ende) Then
                        check -= 1
                    Else
                        If li.Substring(start, ende - start + 1).Trim() = "" Then
                            If Not check <= 0 Then
                                check -= 1
                            End If
                        End If

                    End If

                    If EF.SyntaxEdit.Lines.GetWord(li, check, start, ende) Then
                        Suchtext = li.Substring(start, ende - start + 1)
                        ' A "#" is joined to the word after it, and a word preceded by "#" gets it
                        ' added in front. Example: "#Include" becomes the search text from either
                        ' side of the "#".
                        If Suchtext = "#" Then
                            If EF.SyntaxEdit.Lines.GetWord(li, check + 1, start, ende) Then
                                Suchtext &= li.Substring(start, ende - start + 1)
                            End If
                        ElseIf start > 0 Then
                            If li(start - 1) = "#" Then
                                Suchtext = "#" & Suchtext
                            End If
                        End If
                    End If

                End If

                ' Nothing usable found: topic id 0 is requested. If that fails,
                ' FensterHilfe_Aufrufen's fallback shows the main topic.
                If Suchtext.Trim = "" Then
                    FensterHilfe_Aufrufen(0)
                    Exit Sub
                End If

                Dim suchtextOriginal As String = Suchtext
                Debug.WriteLine("OriginalText: " & Suchtext)
                With EF.Parser
                    ' A system declaration gets a prefix for the chosen system. Example: "Par" on
                    ' GoldII becomes "G2_Par". Other systems keep the text unchanged.
                    If .Suche_System_Declaration(Suchtext, EF.SyntaxEdit.Source.Position.Y) Then
                        Select Case FCompilerOptions.ADwinSystem
                            Case FCompilerOptions.eADwinSystem.GoldII
                                Suchtext = "G2_" & Suchtext

                            Case FCompilerOptions.eADwinSystem.ProII
                                Suchtext = "P_" & Suchtext

                        End Select
                    End If
                End With

                Dim TextMD5 As String = Suchtext & " "
                Debug.WriteLine("T           : " & TextMD5)
                Dim ht As HelpNavigator = HelpNavigator.TableOfContents
                ' The unprefixed text goes to the index; the prefixed text is hashed into the
                ' numeric popup id.
                Hilfe_Topic(suchtextOriginal, BerechneMD5(Suchtext))
            Else
                FensterHilfe_Aufrufen(131201)
            End If
        Else
            FensterHilfe_Aufrufen(131201)
        End If
    End Sub

    ''' <summary>
    ''' Builds an HTML Help URL of the form file::/topic&gt;window. Example: on GoldII in German the
    ''' result is the German .chm path plus "::/TiCoBasic_Gold2-Alpha_ger.htm&gt;INSTLST". Command 0
    ''' is HH_DISPLAY_TOPIC. If it fails, the main form topic is shown.
    ''' </summary>
    Public Sub Hilfe_2Fenster(ByVal Text As String)

        If FSettings.rbDeutsch.Checked Then
            Dim Ret As Long = HTMLHelp_BaseCall(System.IntPtr.Zero, Hilfedatei & Text & "ger.htm>INSTLST", 0, 0)
            If Ret = 0 Then
                FensterHilfe_Aufrufen(eHtmlFensterID.HLP_Hauptform)
            End If
        Else
            Dim Ret As Long = HTMLHelp_BaseCall(System.IntPtr.Zero, Hilfedatei & Text & "eng.htm>INSTLST", 0, 0)
            If Ret = 0 Then
                FensterHilfe_Aufrufen(eHtmlFensterID.HLP_Hauptform)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only GoldII and ProII have an alphabetical list; for other systems the click does nothing,
    ''' and HilfeMenues_einstellen disables the item.
    ''' </summary>
    Private Sub InstructionAlphabetToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InstructionAlphabetToolStripMenuItem.Click
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII
                Hilfe_2Fenster("::/TiCoBasic_Gold2-Alpha_")

            Case FCompilerOptions.eADwinSystem.ProII
                Hilfe_2Fenster("::/TiCoBasic_Pro-Alpha_")

        End Select
    End Sub

    ''' <summary>
    ''' Same system split as the alphabetical list, but for the topic-ordered pages.
    ''' </summary>
    Private Sub InstructionByTopicToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles InstructionByTopicToolStripMenuItem.Click
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII
                Hilfe_2Fenster("::/TiCoBasic_Gold2-Thema_")

            Case FCompilerOptions.eADwinSystem.ProII
                Hilfe_2Fenster("::/TiCoBasic_Pro-Thema_")

        End Select
    End Sub

    ''' <summary>
    ''' The module list exists only for ProII, which matches HilfeMenues_einstellen enabling it only
    ''' there.
    ''' </summary>
    Private Sub ModulListToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModulListToolStripMenuItem.Click
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.ProII
                Hilfe_2Fenster("::/TiCoBasic_Pro-ModulUebers_")
        End Select
    End Sub

    ''' <summary>
    ''' Enables the help entries to match the pages above: both instruction lists for GoldII and
    ''' ProII, the module list only for ProII, and everything off for any other system.
    ''' </summary>
    Sub HilfeMenues_einstellen()
        Select Case FCompilerOptions.ADwinSystem
            Case FCompilerOptions.eADwinSystem.GoldII
                Me.InstructionAlphabetToolStripMenuItem.Enabled = True
                Me.InstructionByTopicToolStripMenuItem.Enabled = True
                Me.ModulListToolStripMenuItem.Enabled = False

            Case FCompilerOptions.eADwinSystem.ProII
                Me.InstructionAlphabetToolStripMenuItem.Enabled = True
                Me.InstructionByTopicToolStripMenuItem.Enabled = True
                Me.ModulListToolStripMenuItem.Enabled = True

            Case Else
                Me.InstructionAlphabetToolStripMenuItem.Enabled = False
                Me.InstructionByTopicToolStripMenuItem.Enabled = False
                Me.ModulListToolStripMenuItem.Enabled = False

        End Select
    End Sub

#End Region

#Region " Layout merken "

    ''' <summary>
    ''' Toolbar visibility always follows the check mark; RestoreDefaultLayout relies on this to
    ''' show the toolbars.
    ''' </summary>
    Private Sub MenuItemStandardToolbar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemStandardToolbar.CheckedChanged
        ToolStripStandard.Visible = MenuItemStandardToolbar.Checked
    End Sub

    Private Sub MenuItemEditorToolbar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemEditorToolbar.CheckedChanged
        ToolStripEditor.Visible = MenuItemEditorToolbar.Checked
    End Sub

    ''' <summary>
    ''' The status bar is shown or hidden from the same check-mark pattern.
    ''' </summary>
    Private Sub MenuItemStatusBar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemStatusBar.CheckedChanged
        StatusStrip.Visible = MenuItemStatusBar.Checked
    End Sub

#End Region

#Region "Adbasic -Tools Toolbar einschalten"
    ''' <summary>
    ''' The tools toolbar follows its menu check mark in the same way.
    ''' </summary>
    Private Sub MenuItemADtoolsToolbar_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemADtoolsToolbar.CheckedChanged
        ToolStripADTools.Visible = MenuItemADtoolsToolbar.Checked
    End Sub
#End Region

#Region "MouseDoubleClick  "

    ''' <summary>
    ''' Only double-clicks on a status item count. The device, processor and system labels open the
    ''' compiler options; the position label opens Go to Line. Empty space is ignored.
    ''' </summary>
    Private Sub StatusStrip_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StatusStrip.MouseDoubleClick
        Dim item As Object = StatusStrip.GetItemAt(e.Location)
        If item Is Nothing Then Exit Sub
        If item Is ToolStripStatusLabelDeviceNo _
        Or item Is ToolStripStatusLabelProzessor _
        Or item Is ToolStripStatusLabelSystem Then
            ActionOptionsCompiler.Execute()
        End If

        If item Is TSSLPos Then
            ActionGotoLine.Execute()
        End If
    End Sub

#End Region

#Region "  Scan  "

    ''' <summary>
    ''' Runs the same scan as the parameter window's scan button.
    ''' </summary>
    Private Sub ScanToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScanToolStripMenuItem.Click
        FPar.Scanbutton_doClick()
    End Sub

#End Region

#Region "  Feebeck  "

    ''' <summary>
    ''' Both FeedBack overloads attach the Fensterinfos dump to the error report.
    ''' </summary>
    Public Sub FeedBack(ByVal ex As Exception)
        FFehler.FehlerReport(ex, Fensterinfos)
    End Sub

    Public Sub FeedBack(ByVal Text As String)
        FFehler.FehlerReport(Text, Fensterinfos)
    End Sub

#End Region

#Region "  FormImSichtbarenBereich  "

    ''' <summary>
    ''' Handles both Resize and LocationChanged. Bounds are stored only when not minimized, so a
    ''' minimized window never overwrites the last normal position and size. FormImSichtbarenBereich
    ''' runs on every call.
    ''' </summary>
    Private Sub FHauptform_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize, Me.LocationChanged
        If Me.WindowState <> FormWindowState.Minimized Then
            LastLocation = Me.Location
            LastSize = Me.Size
        End If
        ModulGlobal.FormImSichtbarenBereich(Me)
    End Sub


    ''' <summary>
    ''' Returns the first open form that is both visible and TopMost, or this form when there is
    ''' none. It serves as the owner for dialogs and message boxes.
    ''' </summary>
    Function oberstes_Fenster() As Form
        For Each TestFenster As Form In My.Application.OpenForms
            If TestFenster.Visible And TestFenster.TopMost Then
                Return TestFenster
            End If
        Next
        Return Me
    End Function
#End Region

#Region "  Delay für Oszillodrops und Evaldrops anzeigen  "

    ''' <summary>
    ''' The Tools menu entries are refreshed each time just before the menu opens.
    ''' </summary>
    Private Sub ToolsToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolsToolStripMenuItem.DropDownOpening
        ToolsMenusEinstellen()
    End Sub

#End Region

#Region "  FensterListe  "

    ''' <summary>
    ''' Builds a plain-text dump of all MDI editor windows: the active one is marked " * ", followed
    ''' by visibility and full path, with each include file from the parser indented below.
    ''' </summary>
    Public Function Fensterinfos() As String

        Dim ret As String = ">>> MDI-Windows <<<" & vbNewLine
        For Each EF As FEditorFenster In Me.MdiChildren
            ret &= vbNewLine & If(EF Is Me.ActiveMdiChild, " * ", "   ")
            ret &= "Visible = " & EF.Visible.ToString & "  "
            ret &= EF.DateiInfo.DateiNameMitPfad & vbCr
            For Each s As String In EF.Parser.ArrayListIncludes
                ret &= "      " & s & vbNewLine
            Next
        Next

        Return ret
    End Function


    ''' <summary>
    ''' Shows the window dump above the topmost form.
    ''' </summary>
    Private Sub FensterlisteToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FensterlisteToolStripMenuItem.Click
        MessageBox.Show(oberstes_Fenster, Fensterinfos, "Debug info Fenster", MessageBoxButtons.OK, MessageBoxIcon.Information)

    End Sub

#End Region

    ''' <summary>
    ''' Clears and disables the delay box and its label and empties the frequency text, so no stale
    ''' process data stays visible.
    ''' </summary>
    Private Sub Disable_Delayanzeige()
        ToolStripTextBoxProcessDelay.Enabled = False
        ToolStripTextBoxProcessDelay.Text = ""
        ToolStripLabelProcessDelay.Text = " Process - delay:"
        ToolStripLabelProcessDelay.Enabled = False
        ToolStripLabelFrequenz.Text = ""

    End Sub

    ''' <summary>
    ''' While the delay box is selected, its text and state are left alone so typing is not
    ''' overwritten; only the frequency label is always refreshed. An external trigger shows
    ''' "Extern" read-only; otherwise the global delay is shown and editable.
    ''' </summary>
    Private Sub Enable_Delayanzeige(ByVal Prozessnr As Integer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        If Not ToolStripTextBoxProcessDelay.Selected Then
            ToolStripTextBoxProcessDelay.Enabled = True
            If Daten.TriggerExtern(Prozessnr) Then
                ToolStripTextBoxProcessDelay.Text = "Extern"
                ToolStripTextBoxProcessDelay.ReadOnly = True
            Else
                ToolStripTextBoxProcessDelay.Text = Daten.Globaldelay(Prozessnr).ToString
                ToolStripTextBoxProcessDelay.ReadOnly = False
            End If
            ToolStripLabelProcessDelay.Text = " Process " & Prozessnr.ToString & " delay:"
            ToolStripLabelProcessDelay.Enabled = True
        End If
        ToolStripLabelFrequenz.Text = Daten.FrequenzText(Prozessnr)
    End Sub

#Region "Fehlerliste"

    Private Sub FehlerToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FehlerToolStripMenuItem.Click

    End Sub

    ''' <summary>
    ''' File names are compared case-insensitively. A different file is opened only when it is not
    ''' already open and visible, and only if it exists; otherwise the method returns without
    ''' jumping.
    ''' </summary>
    Public Sub JumpToLine(ByVal Datei As String, ByVal ZeileNr As Integer)
        Dim EF As FEditorFenster = Me.ActiveMdiEditorFenster

        If Datei.ToUpper <> EF.DateiInfo.DateiNameMitPfad.ToUpper Then
            If Not IstDieDateiBereitsOffenUndSIchtbar(Datei) Then
                If Not FileExists(Datei) Then Exit Sub
                neues_Editorfenster(Datei, True, False)
            End If
        End If

        ' The active window is fetched again because opening a file may have changed it.
        EF = Me.ActiveMdiEditorFenster  'NEU aktivieren geht auch nicht
        EF.SyntaxEdit.Focus()
        EF.SyntaxEdit.MoveToLine(ZeileNr - 1)
    End Sub

#End Region

#Region "RTFExport"

    Private Sub RTFExportToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTFExportToolStripMenuItem.Click
        doRTFExport()
    End Sub

    ''' <summary>
    ''' The active editor does its own RTF export; any error is shown in a message box.
    ''' </summary>
    Private Sub doRTFExport()
        Try
            Dim activeForm As FEditorFenster
            activeForm = Me.ActiveMdiEditorFenster
            activeForm.Export_als_RTF()
        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub


    ''' <summary>
    ''' Exports under the same file name. When closing is requested, the changed flag is cleared
    ''' first so the window closes as unchanged. Errors are shown and the window stays open.
    ''' </summary>
    Private Sub doRTFExport_mit_gleichem_Dateinamen(ByVal Dokument_schliessen As Boolean)
        Try
            Dim activeForm As FEditorFenster
            activeForm = Me.ActiveMdiEditorFenster
            activeForm.Export_als_RTF_mit_gleichem_Dateinamen()
            If Dokument_schliessen Then
                activeForm.DateiInfo.Geaendert = False
                activeForm.Close()
            End If

        Catch ex As Exception
            MsgBox(ex.Message.ToString)
        End Try
    End Sub


#End Region


#Region "Application specific Enumerations"
    ''' <summary>
    ''' Members of these enums take implicit values from 0 in declared order, so inserting a member
    ''' shifts the values of all later ones.
    ''' </summary>
    Public Enum eAction
        cut
        copy
        paste
        selectAll
    End Enum
    ''' <summary>
    ''' Editor command identifiers, numbered implicitly from 0 like eAction.
    ''' </summary>
    Public Enum eEditorActions
        BookmarkToggle
        BookmarkVorSpringen
        BookmarkZurueckSpringen
        BookmarkAlleLoeschen

        Comment
        Uncomment
        Region
        DeclarationInfo
        Codesnippets
        Undo
        Redo
        Find
        FindNext
        Replace
        GotoLine
        MarkControlBlock
        UnmarkControlBlock
        AddToProject
        Indent
        Outdent
        ShowAllDeclarations
        Outline
        JumpToDeclaration
        FindPrevious
        FindNextSelected
        FindPreviousSelected
        InsertEditDescription
    End Enum
    ''' <summary>
    ''' Build and run commands, numbered implicitly from 0.
    ''' </summary>
    Public Enum eBuildAction
        Compile
        MakeBin
        MakeLib
        Start
        Stopp
        Reset
    End Enum
    Public Enum eExAction
        Boot
        EnableTimer
    End Enum
#End Region

End Class
End Namespace
