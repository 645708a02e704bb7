' Holds one source file in a syntax editor and keeps its name, path, type and modified state in a
' DateiInfo object, which is shown on a tab button and in the window caption. Loading and saving
' go through DateiInfo. A FileSystemWatcher on the file's directory offers a reload when the file
' changes on disk, and saves switch it off around the write. The parser and editor are linked in
' both directions, and the parser's include-open requests are passed on as an event that carries
' this window. RTF export writes the editor text as RTF, with characters above 0x7F escaped as hex
' codes.
Imports System.IO


Namespace ADbasic6
Public Class FEditorFenster

  ''' <summary>
  ''' Created in the constructor; ReitertextEintragen dereferences it, so a tab must not be assigned
  ''' before construction finishes.
  ''' </summary>
  Public DateiInfo As ADbasic6.ClassDateiInfo

  Public Parser As New ADbasic6.AdwinParser

  Private _Reiter As ToolStripButton
  Public FensterIstSichtbar As Boolean = True

  Private LastYPos As Integer = 0
  Public  imProjekt As Boolean = False
  ''' <summary>
  ''' Re-entry guard for the Changed handler, because the modal reload question lets further Changed
  ''' events arrive while it is open.
  ''' </summary>
  Private FileWatcherImEvent As Boolean = False


  ''' <summary>
  ''' Raised by doOpenInclude with the parser's file, include lists and processor, plus this window
  ''' so receivers know which editor asked.
  ''' </summary>
  Public Event eventOpenInclude(ByVal Editorfenster As FEditorFenster, ByVal Datei As String,
                                ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur),
                                ByVal Prozessor As String)

  ''' <summary>
  ''' Assigning a tab immediately fills in its text and tooltip from DateiInfo.
  ''' </summary>
  Public Property Reiter() As ToolStripButton
    Get
      Return _Reiter
    End Get
    Set
      _Reiter = Value
      ReitertextEintragen()
    End Set
  End Property


  Private Sub SyntaxEdit_ModifiedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SyntaxEdit.ModifiedChanged
    ReitertextEintragen()
  End Sub

  ''' <summary>
  ''' Example: a modified LIB file test.lib gives "  test.lib*  " followed by " (Lib)". The tooltip
  ''' shows the full path only when a path is known. Does nothing while no tab is assigned.
  ''' </summary>
  Sub ReitertextEintragen()
    If _Reiter Is Nothing Then Exit Sub

    If DateiInfo.Geaendert Then
      _Reiter.Text = "  " + DateiInfo.Dateiname + "*  "
    Else
      _Reiter.Text = "  " + DateiInfo.Dateiname + "  "
    End If

    If DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
      _Reiter.Text += " (Lib)"
    End If

    If DateiInfo.Pfad <> "" Then
      _Reiter.ToolTipText = DateiInfo.DateiNameMitPfad()
    Else
      _Reiter.ToolTipText = DateiInfo.Dateiname
    End If
  End Sub

  ''' <summary>
  ''' Passes the status strip label sizes and the strip's image size to the DPI conversion helpers,
  ''' so layout matches the screen scaling.
  ''' </summary>
  Private Sub Groessen_an_DPIFaktor_anpassen()
    Mit_DPIFaktor_umrechnen(TSLEvent.Size)
    Mit_DPIFaktor_umrechnen(TSLInitialDelay.Size)
    Mit_DPIFaktor_umrechnen(TSLProcess.Size)
    Mit_DPIFaktor_umrechnen(TSLPrioritaet.Size)
    Mit_DPIFaktor_umrechnen(TSLOptimize.Size)
    Mit_DPIFaktor_umrechnen(TSLStacksizeWert.Size)

    'auch den Bilderspeicher des Status-Strips skalieren:
    Mit_DPIFaktor_umrechnen_beide(StatusStrip.ImageScalingSize)
  End Sub

  ''' <summary>
  ''' Invisible windows skip all UI setup (maximize, indentation, snippets, completion), but the
  ''' parser link and the include handler are always set up.
  ''' </summary>
  Public Sub New(ByVal wirdSichtbar As Boolean)
    InitializeComponent()
    Groessen_an_DPIFaktor_anpassen()

    Me.FensterIstSichtbar = wirdSichtbar
    DateiInfo = New ClassDateiInfo(Me)


    ' T11 gives Delay 3000 and T12 or later gives 10000. The modified flag is cleared after each
    ' assignment so a new window does not start out marked as changed.
    If FCompilerOptions.intProcessor = FCompilerOptions.eProcessor.T11 Then
      DateiInfo.Delay = 3000
      DateiInfo.Geaendert = False

    End If
    If FCompilerOptions.intProcessor >= FCompilerOptions.eProcessor.T12 Then
      DateiInfo.Delay = 10000
      DateiInfo.Geaendert = False
    End If
    If wirdSichtbar Then
      Me.WindowState = FormWindowState.Maximized
      SyntaxEdit.Lines.UseSpaces = True
      SyntaxEdit.Lines.TabStops = New Integer() {2}
    End If

    ' Two-way link: the editor uses this parser and the parser writes back into this editor.
    SyntaxEdit.ADwinParser = Parser
    Parser.Syntaxedit = SyntaxEdit

    If wirdSichtbar Then
      'Hier default einstellen
      Parser.Options = QWhale.Syntax.SyntaxOptions.SmartIndent

      SyntaxEdit.Printing.Header.FontColor = Color.Black
      SyntaxEdit.Printing.Footer.FontColor = Color.Black

      If FileExists(CodeSnippetsDatei) Then
        Parser.CodeSnippets.LoadFile(CodeSnippetsDatei)
      End If
    End If

    AddHandler Parser.eventOpenInclude, AddressOf doOpenInclude

    If wirdSichtbar Then
      'Codevervollständigung einschalten
      SyntaxEdit.CodeCompletionHint.CompletionFlags = SyntaxEdit.CodeCompletionHint.CompletionFlags And Not (QWhale.Editor.CodeCompletion.CodeCompletionFlags.DisableCompletion)


      SyntaxEdit.NavigateOptions = SyntaxEdit.NavigateOptions Or QWhale.Editor.TextSource.NavigateOptions.BacklitMatched
      ' Characters that trigger auto-correct: CR, tab, '(', '=', space, '<', '>' and '['.
      Dim c As Char() = {Chr(13), Chr(9), "("c, "="c, " "c, "<"c, ">"c, Chr(91)}
      SyntaxEdit.AutoCorrectDelimiters = c

      SyntaxEdit.Selection.Options = SyntaxEdit.Selection.Options Or QWhale.Editor.SelectionOptions.MiniToolBar
    End If
  End Sub

  Private Sub doOpenInclude(ByVal Datei As String, ByVal Includeliste As System.Collections.Generic.List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur), ByVal Prozessor As String)
    RaiseEvent eventOpenInclude(Me, Datei, Includeliste, IncludeStrukturListe, Prozessor)
  End Sub


  ''' <summary>
  ''' Splits a full path into name and directory, then refreshes the caption and status bar and
  ''' re-arms the watcher for the new location.
  ''' </summary>
  Sub Infos_Setzen(ByVal Dateiname As String)
    DateiInfo.Dateiname = System.IO.Path.GetFileName(Dateiname)
    DateiInfo.Pfad = System.IO.Path.GetDirectoryName(Dateiname)
    Me.Text = DateiInfo.Dateiname
    DateiInfo.StatusBar_Aktualisieren()
    Filewatcher_einstellen()
  End Sub

  Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    Me.Close()
  End Sub


  Public Sub MarkError(ByVal ZeileNr As Integer)
    Parser.Mark_Error(ZeileNr)
  End Sub


  ''' <summary>
  ''' The parser is detached while the old lines are cleared and reattached before DateiInfo loads
  ''' the content. The Finally block runs even if loading throws: it formats visible windows,
  ''' refreshes the infos and re-arms the watcher.
  ''' </summary>
  Sub Datei_Laden(ByVal Dateiname As String, ByVal NurHeader As Boolean, ByVal BleibtUnsichtbar As Boolean)
    Try
      SyntaxEdit.ADwinParser = Nothing
      SyntaxEdit.Lines.Clear()
      Infos_Setzen(Dateiname)
      SyntaxEdit.ADwinParser = Parser

      DateiInfo.Datei_Laden(Dateiname, NurHeader)
    Finally
      If BleibtUnsichtbar = False Then
        SyntaxEdit.Selection.SmartFormatDocument()
      End If
      Infos_Setzen(Dateiname)
      Filewatcher_einstellen()
    End Try
  End Sub

  ''' <summary>
  ''' Saves under the current path and type and resets the modified flag.
  ''' </summary>
  Function Datei_Speichern() As Boolean
    Return Datei_SpeichernAls(DateiInfo.DateiNameMitPfad(),
                              DateiInfo.DateiTyp,
                              True)
  End Function

  ''' <summary>
  ''' Writes the ADbasic4 format directly, without the conversion question that Datei_SpeichernAls
  ''' asks. Infos_Setzen re-arms the watcher afterwards.
  ''' </summary>
  Sub Datei_SpeichernAlsADbasic4(ByVal Dateiname As String)
    Filewatcher_Ausschalten()
    DateiInfo.Datei_SpeichernAls(Dateiname, ClassDateiInfo.eDateityp.ADbasic4, True)
    Infos_Setzen(Dateiname)
  End Sub

  Function Datei_SpeichernAls(ByVal Dateiname As String ,
                              ByVal DateiTyp As ClassDateiInfo.eDateityp ,
                              Optional ByVal Modified_zuruecksetzen As Boolean = True) As Boolean

    ' Choosing Cancel returns False before anything is written. Otherwise the file is stored as
    ' BAS instead.
    If DateiTyp = ClassDateiInfo.eDateityp.ADbasic4 Then
      If FrageDialog(eFrage.ADbasic4_als_ADbasic5_Speichern, "") = DialogResult.Cancel Then Return False
      DateiTyp = ClassDateiInfo.eDateityp.BAS
    End If
    ' The watcher is switched off so that our own write does not trigger the reload question. It
    ' is switched on again afterwards: by Infos_Setzen when the modified flag is reset, directly
    ' after a copy to another file. A copy over the window's own file (the scan's INC swap) leaves
    ' it off until the scan has put the file back.
    Filewatcher_Ausschalten()
    If DateiInfo.Datei_SpeichernAls(Dateiname, DateiTyp, Modified_zuruecksetzen) Then
      ' Alles wurde gespeichert, also kann die Anzeige wieder updated werden

      If Modified_zuruecksetzen Then
        Infos_Setzen(Dateiname)
      ElseIf Not String.Equals(Dateiname, DateiInfo.DateiNameMitPfad(), StringComparison.OrdinalIgnoreCase) Then
        Filewatcher_einstellen()
      End If
    Else
      ' A failed save leaves the window's file unchanged, so the watcher is re-armed before
      ' returning False.
      Filewatcher_einstellen()
      Return False
    End If

    Return True


  End Function

  Private Sub FEditorFenster_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Deactivate

  End Sub

  ''' <summary>
  ''' Also clears the filter and notify filter. Exceptions, including those after the watcher has
  ''' been destroyed, are swallowed.
  ''' </summary>
  Sub Filewatcher_Ausschalten()
    Try
      FSW.EnableRaisingEvents = False
      FSW.Filter = ""
      FSW.NotifyFilter = 0
    Catch ex As System.Exception

    End Try
  End Sub


  ''' <summary>
  ''' After this FSW is Nothing, so later calls to the other watcher methods throw inside their Try
  ''' blocks and are silently ignored.
  ''' </summary>
  Sub Filewatcher_Zerstoeren()
    Try
      FSW.EnableRaisingEvents = False
      FSW.Dispose()
      FSW = Nothing
    Catch ex As System.Exception

    End Try
  End Sub

  ''' <summary>
  ''' Disabling comes first, so a blank path (an unsaved file) leaves the watcher off. Otherwise it
  ''' reacts only to write-time or creation-time changes of this one file name.
  ''' </summary>
  Sub Filewatcher_einstellen()
    Try
      FSW.EnableRaisingEvents = False

      If DateiInfo.Pfad.Trim = "" Then Exit Sub
      FSW.Path = DateiInfo.Pfad
      FSW.Filter = DateiInfo.Dateiname
      FSW.NotifyFilter = System.IO.NotifyFilters.LastWrite Or System.IO.NotifyFilters.CreationTime
      FSW.EnableRaisingEvents = True

    Catch ex As System.Exception

    End Try
  End Sub

  Private Sub FEditorFenster_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
    ' Skipped while disposing. Otherwise the matching project entry is selected and the text is
    ' reparsed.
    If Me.Disposing = True Then Exit Sub
    FProject.Select_Eintrag(Me)
    Parser.ReparseText()
  End Sub

  Private Sub FileSystemWatcher1_Changed(ByVal sender As System.Object,
                                         ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Changed
    If FileWatcherImEvent Then Exit Sub
    FileWatcherImEvent = True
    Try
      ' Hidden windows ignore outside changes, and their watcher stays armed.
      If Me.Visible Then
        ' Off during the question so the user's answer and any reload are not interrupted by more
        ' events.
        Filewatcher_Ausschalten()
        If MessageBox.Show(Me,
                           "The file > " + DateiInfo.DateiNameMitPfad() + " < was modified outside of " + Programmname +
                           "." + vbCr + "Reload ?",
                           Programmname,
                           MessageBoxButtons.YesNo,
                           MessageBoxIcon.Question) = DialogResult.Yes Then
          ' Datei_Laden re-arms the watcher itself. The call below re-arms it again when the user
          ' declines.
          Datei_Laden(DateiInfo.DateiNameMitPfad(), False, False)
        End If
        Filewatcher_einstellen()
      Else
      End If
    Finally
      FileWatcherImEvent = False
    End Try
  End Sub


  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

  End Sub

  Private Sub FEditorFenster_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Me.Focus()
  End Sub

  Public Sub RTFSpeichern(ByVal Datei As String)
    Try
      ' Custom drawing is off during export and is restored in the outer Finally, even if writing
      ' fails.
      Parser.BenutzeCustomDraw = False

      Dim ms As New System.IO.MemoryStream()
      SyntaxEdit.SaveStream(ms, New QWhale.Editor.Serialization.RtfExport)


      Dim bytes As Byte() = ms.ToArray()
      ' The exported bytes are read back as UTF-8 so that non-ASCII characters become single chars
      ' again.
      Dim s As String = System.Text.Encoding.UTF8.GetString(bytes)


      Dim sWriter As StreamWriter
      sWriter = New StreamWriter(Datei)
      Try

      ' Declares code page 1252 in the header, matching the \' escapes written below.
      s = s.Replace("\rtf1\ansi", "\rtf1\ansicpg1252\uc1")

      Dim Z As Integer = 0

      ' Writes one character at a time. For example, with code page 1252, 'ä' has Asc 228 and is
      ' written as \'E4.
      Do Until Z = s.Length
        Dim k As Char = CChar(s.Substring(Z, 1))
        If Asc(k) > &H7F Then
          sWriter.Write("\'" + Hex(Asc(k)))
        Else
          sWriter.Write(k)
        End If

        Z += 1
      Loop

      Finally
        sWriter.Close()
      End Try
    Finally
      Parser.BenutzeCustomDraw = True
    End Try
  End Sub


  Public Sub Export_als_RTF()
    Dim SaveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
    SaveFileDialog1.Filter = "RTF files (*.rtf)|*.rtf"

    ' Nothing is written if the dialog is cancelled.
    If SaveFileDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
      Dim Datei As String = SaveFileDialog1.FileName

      RTFSpeichern(Datei)
    End If
  End Sub


  Public Sub Export_als_RTF_mit_gleichem_Dateinamen()

    ' Example: prog.bas in a folder is exported to prog.rtf in the same folder, overwriting any
    ' existing file.
    Dim Datei = System.IO.Path.ChangeExtension(DateiInfo.DateiNameMitPfad(), ".rtf")

    RTFSpeichern(Datei)
  End Sub

  Private Sub FEditorFenster_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    ' Releases the watcher so no change events reach a closed window.
    Filewatcher_Zerstoeren()
  End Sub
End Class

End Namespace
