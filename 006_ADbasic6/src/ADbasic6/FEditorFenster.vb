' Hosts one source file in a syntax editor window, with its own AdwinParser wired to the editor in
' both directions and a ClassDateiInfo that does the reading, writing and status bar work.
' Loading, saving and the tab caption all go through DateiInfo, and Infos_Setzen keeps the tab,
' window title, status bar and file watcher in step with its name and path. The watcher FSW
' watches only that one file and offers a reload on outside changes. It is switched off around the
' window's own saves and disposed when the form closes. The text can also be exported as RTF with
' non-ASCII characters escaped.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Text
Imports QWhale.Common
Imports QWhale.Dialogs
Imports QWhale.Diagnostics
Imports QWhale.Editor
Imports QWhale.Editor.CodeCompletion
Imports QWhale.Syntax
Imports QWhale.Syntax.Controls

Imports ADbasic6.ModulGlobal

Namespace ADbasic6
Public Class FEditorFenster
    Inherits Form
    ''' <summary>
    ''' Created in the constructor with this form as owner; its name, path, type and modified flag
    ''' drive the tab caption, title and watcher.
    ''' </summary>
    Public DateiInfo As ClassDateiInfo
    Public Parser As New AdwinParser

    ''' <summary>
    ''' Tab button for this window; while it is Nothing, ReitertextEintragen changes nothing.
    ''' </summary>
    Private _Reiter As ToolStripButton
    Public FensterIstSichtbar As Boolean = True
    Dim LastYPos As Integer = 0

    Public imProjekt As Boolean = False
    ''' <summary>
    ''' Reentrancy guard for the Changed handler, set while its reload question is being handled.
    ''' </summary>
    Private FileWatcherImEvent As Boolean = False

    ''' <summary>
    ''' Assigning a tab refreshes its caption at once, so a new tab shows the current name and
    ''' modified mark.
    ''' </summary>
    Public Property Reiter() As ToolStripButton
        Get
            Return _Reiter
        End Get
        Set(ByVal value As ToolStripButton)
            _Reiter = value
            ReitertextEintragen()
        End Set
    End Property

    ''' <summary>
    ''' Fires when the editor's modified flag flips, so the asterisk in the tab follows edits and
    ''' saves.
    ''' </summary>
    Private Sub SyntaxEdit_ModifiedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SyntaxEdit.ModifiedChanged
        ReitertextEintragen()
    End Sub

    ''' <summary>
    ''' A modified prog.bas gives the caption "  prog.bas*  ", and a library file gets " (Lib)"
    ''' appended. The tooltip joins path and name with a backslash, or shows only the name while the
    ''' file has no path.
    ''' </summary>
    Public Sub ReitertextEintragen()
        If Not _Reiter Is Nothing Then
            If DateiInfo.Geaendert Then
                _Reiter.Text = "  " & DateiInfo.Dateiname & "*  "
            Else
                _Reiter.Text = "  " & DateiInfo.Dateiname & "  "
            End If
            If DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                _Reiter.Text &= " (Lib)"
            End If
            If DateiInfo.Pfad <> "" Then
                _Reiter.ToolTipText = DateiInfo.Pfad & "\" & DateiInfo.Dateiname
            Else
                _Reiter.ToolTipText = DateiInfo.Dateiname
            End If
        End If
    End Sub

#Region "Eventhandling"
    ''' <summary>
    ''' Must run after InitializeComponent, because it rescales the status strip labels and image
    ''' size that the designer code has just created.
    ''' </summary>
    Private Sub Groessen_an_DPIFaktor_anpassen()
        Mit_DPIFaktor_umrechnen(TSLEvent.Size)
        Mit_DPIFaktor_umrechnen(TSLInitialDelay.Size)
        Mit_DPIFaktor_umrechnen(TSLProcess.Size)
        Mit_DPIFaktor_umrechnen(TSLPrioritaet.Size)
        Mit_DPIFaktor_umrechnen(TSLOptimize.Size)
        Mit_DPIFaktor_umrechnen(TSLStacksizeWert.Size)
        Mit_DPIFaktor_umrechnen_beide(StatusStrip.ImageScalingSize)
    End Sub

    ''' <summary>
    ''' With wirdSichtbar False the window gets no maximizing, tab width, code completion, print
    ''' colours, snippets or autocorrect setup. The parser link and the include event are set up in
    ''' both cases.
    ''' </summary>
    Public Sub New(ByVal wirdSichtbar As Boolean)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Groessen_an_DPIFaktor_anpassen()

        FensterIstSichtbar = wirdSichtbar


        DateiInfo = New ClassDateiInfo(Me)
        If wirdSichtbar Then
            WindowState = FormWindowState.Maximized

            Me.SyntaxEdit.Lines.UseSpaces = True
            Me.SyntaxEdit.Lines.TabStops = New Integer() {2}

        End If
        ' Datei_Laden relies on this link, detaching and reattaching the parser through
        ' SyntaxEdit.ADwinParser.
        SyntaxEdit.ADwinParser = Parser
        Parser.Syntaxedit = Me.SyntaxEdit
        If wirdSichtbar Then
            Parser.Options = SyntaxOptions.CodeCompletion
            Me.SyntaxEdit.Printing.Header.FontColor = Color.Black
            Me.SyntaxEdit.Printing.Footer.FontColor = Color.Black

            If FileExists(CodeSnippetsDatei) Then
                Parser.CodeSnippets.LoadFile(CodeSnippetsDatei)
            End If
        End If
        AddHandler Parser.eventOpenInclude, AddressOf doOpenInclude

        If wirdSichtbar Then
            Me.SyntaxEdit.CodeCompletionHint.CompletionFlags = Me.SyntaxEdit.CodeCompletionHint.CompletionFlags And (Not CodeCompletionFlags.AndSelectText)
            Me.SyntaxEdit.NavigateOptions = Me.SyntaxEdit.NavigateOptions Or NavigateOptions.PartialHome
            Dim akiDelimiters As Char() = {Chr(13), Chr(9), "("c, "="c, " "c, "<"c, ">"c, "["c}
            Me.SyntaxEdit.AutoCorrectDelimiters = akiDelimiters 'und dann ist hinter dem Delimiter wieder ein Leerzeichen: '(', '=', '<', '>' und '['.
            Me.SyntaxEdit.Selection.Options = Me.SyntaxEdit.Selection.Options Or SelectionOptions.AutoclearSelection
        End If

    End Sub
#End Region

#Region "Datei-Load Save"
    Public Event eventOpenInclude(ByVal Editorfenster As FEditorFenster, ByVal Datei As String, ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur), ByVal Prozessor As String)
    ''' <summary>
    ''' Re-raises the parser's include request with this window added as first argument, so the
    ''' handler knows which editor asked.
    ''' </summary>
    Private Sub doOpenInclude(ByVal Datei As String, ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur), ByVal Prozessor As String)
        RaiseEvent eventOpenInclude(Me, Datei, Includeliste, IncludeStrukturListe, Prozessor)
    End Sub
#End Region

#Region "Public Methods"
    ''' <summary>
    ''' A full path such as ...\prog.bas is split into Dateiname prog.bas and its directory. The
    ''' title and status bar are then updated, and the watcher is re-aimed at the new file.
    ''' </summary>
    Public Sub Infos_Setzen(ByVal Dateiname As String)
        DateiInfo.Dateiname = IO.Path.GetFileName(Dateiname)
        DateiInfo.Pfad = IO.Path.GetDirectoryName(Dateiname)
        Me.Text = DateiInfo.Dateiname
        DateiInfo.StatusBar_Aktualisieren()
        Filewatcher_einstellen()
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Close()
    End Sub

    Public Sub MarkError(ByVal ZeileNr As Integer)
        Parser.Mark_Error(ZeileNr)

    End Sub

    ''' <summary>
    ''' The parser is detached while the editor lines are cleared and the name is set, then
    ''' reattached before DateiInfo reads the file. The Finally block runs even when loading throws,
    ''' so title, tab and watcher still point at the requested file while the exception propagates.
    ''' Visible loads are also smart-formatted there.
    ''' </summary>
    Public Sub Datei_Laden(ByVal Dateiname As String, ByVal NurHeader As Boolean, ByVal BleibtUnsichtbar As Boolean)
        Try
            Me.SyntaxEdit.ADwinParser = Nothing

            Me.SyntaxEdit.Lines.Clear()

            Infos_Setzen(Dateiname)

            SyntaxEdit.ADwinParser = Parser
            DateiInfo.Datei_Laden(Dateiname, NurHeader)
        Finally
            If Not BleibtUnsichtbar Then
                Me.SyntaxEdit.Selection.SmartFormatDocument()
            End If

            Infos_Setzen(Dateiname)
            Filewatcher_einstellen()
        End Try
    End Sub

    ''' <summary>
    ''' Saves under the current path and type and passes on the result, False when the save was
    ''' cancelled or failed.
    ''' </summary>
    Public Function Datei_Speichern() As Boolean 'False bei Abbruch
        Return Datei_SpeichernAls(DateiInfo.Pfad & "\" & DateiInfo.Dateiname, DateiInfo.DateiTyp)
    End Function

    Public Function Datei_SpeichernAls(ByVal Dateiname As String, ByVal DateiTyp As ClassDateiInfo.eDateityp, Optional ByVal Modified_zuruecksetzen As Boolean = True) As Boolean 'False bei Abbruch
        ' The watcher is off so this save does not raise the reload question. On success it is
        ' switched back on through Infos_Setzen, or directly after a copy to another file with
        ' Modified_zuruecksetzen False. A copy over the own file (the scan's INC swap) leaves it off.
        Filewatcher_Ausschalten()

        If DateiInfo.Datei_SpeichernAls(Dateiname, DateiTyp, Modified_zuruecksetzen) Then
            If Modified_zuruecksetzen Then
                Infos_Setzen(Dateiname)
            ElseIf Not String.Equals(Dateiname, DateiInfo.DateiNameMitPfad, StringComparison.OrdinalIgnoreCase) Then
                Filewatcher_einstellen()
            End If
        Else
            ' A cancelled or failed save leaves the old file in place, so it is watched again
            ' before returning False.
            Filewatcher_einstellen()
            Return False
        End If
        Return True
    End Function


    Private Sub FEditorFenster_Deactivate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Deactivate
    End Sub

    ''' <summary>
    ''' Events, filter and notify filter are all cleared. Any exception is swallowed, for example
    ''' once Filewatcher_Zerstoeren has set FSW to Nothing.
    ''' </summary>
    Public Sub Filewatcher_Ausschalten()
        Try
            FSW.EnableRaisingEvents = False
            FSW.Filter = ""
            FSW.NotifyFilter = CType(0, IO.NotifyFilters)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Called from FormClosed. Afterwards FSW is Nothing, so later calls to the other watcher
    ''' methods end in their empty Catch blocks.
    ''' </summary>
    Public Sub Filewatcher_Zerstoeren()
        Try
            FSW.EnableRaisingEvents = False
            FSW.Dispose()
            FSW = Nothing
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Events are disabled first, so the watcher never runs while Path and Filter change. A file
    ''' with no path stays unwatched. The filter is the bare file name, so only that file raises
    ''' events, on a change of write or creation time.
    ''' </summary>
    Public Sub Filewatcher_einstellen()
        Try
            FSW.EnableRaisingEvents = False
            If DateiInfo.Pfad.Trim = "" Then Exit Sub
            FSW.Path = DateiInfo.Pfad
            FSW.Filter = DateiInfo.Dateiname
            FSW.NotifyFilter = IO.NotifyFilters.LastWrite Or IO.NotifyFilters.CreationTime
            FSW.EnableRaisingEvents = True

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' When focus leaves the window, the project list selects this file's entry and the parser
    ''' reparses the text; this is skipped during disposal.
    ''' </summary>
    Private Sub FEditorFenster_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Leave
        If Not Me.Disposing Then
            FProject.Select_Eintrag(Me)
            Parser.ReparseText()
        End If
    End Sub

    ''' <summary>
    ''' Only a visible window asks; in a hidden one the change is ignored and the watcher stays on.
    ''' </summary>
    Private Sub FileSystemWatcher1_Changed(ByVal sender As System.Object, ByVal e As System.IO.FileSystemEventArgs) Handles FSW.Changed
        If FileWatcherImEvent Then Exit Sub
        FileWatcherImEvent = True
        Try
            If Me.Visible Then
                ' The watcher stays off while the modal question and any reload run. It is set up
                ' again whatever the answer.
                Filewatcher_Ausschalten()
                If MessageBox.Show(Me, "The file > " & DateiInfo.DateiNameMitPfad() & " < was modified outside of " & Programmname & "." & vbCr & "Reload ?", Programmname, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' The reload reads the whole file (NurHeader False) and smart-formats it.
                    Datei_Laden(DateiInfo.DateiNameMitPfad(), False, False)
                End If
                Filewatcher_einstellen()
            End If
        Finally
            FileWatcherImEvent = False
        End Try
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub FEditorFenster_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Focus()
    End Sub

    
#End Region

#Region "Export"
    ''' <summary>
    ''' Custom drawing is off during the export and is always switched back on in Finally. The
    ''' StreamWriter overwrites Datei.
    ''' </summary>
    Public Sub RTFSpeichern(ByVal Datei As String)
        Try
            Parser.BenutzeCustomDraw = False

            Dim ms As New IO.MemoryStream
            Me.SyntaxEdit.SaveStream(ms, New Serialization.RtfExport)
            Dim barr As Byte() = ms.ToArray
            Dim Stri As String = Encoding.UTF8.GetString(barr)
            Using w As New IO.StreamWriter(Datei)
            ' The header is changed to declare code page 1252 with a one-byte Unicode skip. Each
            ' character above 127 is written as \' plus the hex of its Asc value, so on a system
            ' with ANSI code page 1252, ä gives Asc 228 and \'E4.
            Dim Stri2 As String = Stri.Replace("\rtf1\ansi", "\rtf1\ansicpg1252\uc1")
            For Each c As Char In Stri2
                If Asc(c) > 127 Then
                    w.Write("\'" & Hex(Asc(c)))
                Else
                    w.Write(c)
                End If
            Next
            w.Close()
            End Using
        Finally
            Parser.BenutzeCustomDraw = True
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling the dialog writes nothing.
    ''' </summary>
    Public Sub Export_als_RTF()

        Dim SaveFileDialog1 As New SaveFileDialog
        SaveFileDialog1.Filter = "RTF files (*.rtf)|*.rtf"

        If SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            RTFSpeichern(SaveFileDialog1.FileName)
        End If
    End Sub
    ''' <summary>
    ''' Writes next to the source with only the extension swapped, so prog.bas becomes prog.rtf,
    ''' overwriting any existing file of that name.
    ''' </summary>
    Public Sub Export_als_RTF_mit_gleichem_Dateinamen()

        Dim Datei As String = IO.Path.ChangeExtension(DateiInfo.DateiNameMitPfad(), ".rtf")
        RTFSpeichern(Datei)
    End Sub

    ''' <summary>
    ''' Disposes the watcher so that no Changed event reaches a closed form.
    ''' </summary>
    Private Sub FEditorFenster_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Filewatcher_Zerstoeren()
    End Sub

#End Region


End Class
End Namespace
