' Holds the settings of one source file shown in an editor window and moves them between disk and
' that window. Datei_Laden looks at the first character of the file. A star-prefixed header or an
' apostrophe-prefixed "Name = Value" header is read line by line into the setting properties, and
' the rest of the stream goes to the editor. Datei_SpeichernAls always writes the apostrophe
' header before the editor text, so a file loaded with a star header gets an apostrophe header on
' its next save. Each setting property sets Geaendert only on a real change, and that flag
' refreshes the tab text. The UTC write time cached at load and save lets
' Hat_sich_die_Quelldatei_geaendert notice changes made outside the editor.
Imports System.IO


Namespace ADbasic5
Public Class ClassDateiInfo

    Private _Dateiname As String = ""
    ''' <summary>
    ''' Writing this public field directly skips the forwarding to EditorFenster.Parser that the
    ''' Pfad property does.
    ''' </summary>
    Public _Pfad As String = ""


    ''' <summary>
    ''' Number of header lines consumed by the last Datei_Laden, counting the first line and the end
    ''' marker; reset to 0 at the start of each load.
    ''' </summary>
    Public AnzahlHeaderZeilen As Integer = 0

    ''' <summary>
    ''' Datei_Laden picks BAS or INC from the file extension, while LIB is set by a Lib_File = Yes
    ''' entry in the apostrophe header.
    ''' </summary>
    Public Enum eDateityp
        BAS = 0
        INC = 1
        [LIB] = 2
        Unbekannt = 3
    End Enum
    ''' <summary>
    ''' Starts as BAS, so a file with another extension and no Lib_File entry keeps BAS or whatever
    ''' type was set before.
    ''' </summary>
    Private pDateityp As eDateityp = eDateityp.BAS

    ''' <summary>
    ''' Stays Nothing with the parameterless constructor; the Pfad and Dateiname setters, loading,
    ''' saving, bookmark, folding and status-bar code all dereference it.
    ''' </summary>
    Private EditorFenster As FEditorFenster


    ''' <summary>
    ''' A line equal to these 40 asterisks ends the star-prefixed header in Datei_Laden.
    ''' </summary>
    Private Const HeaderString As String = "****************************************"
    ''' <summary>
    ''' Both numbers are written into the first header line, each formatted with three digits,
    ''' giving 001.001.
    ''' </summary>
    Public Const HeaderVersion As Integer = 1
    Public Const HeaderKompatibilitaetsVersion As Integer = 1


    Private pGeaendert As Boolean = False
    Public Property Geaendert As Boolean
        Get
            ' True if either the own flag or the editor's Modified flag is set, so typing in the
            ' editor marks the file changed without touching pGeaendert.
            If EditorFenster IsNot Nothing Then
                Return pGeaendert Or EditorFenster.SyntaxEdit.Modified
            Else
                Return pGeaendert
            End If
        End Get
        Set(ByVal value As Boolean)
            ' Compares against the combined getter, so assigning True while the editor already
            ' reports a change does nothing, and assigning False clears both flags and refreshes
            ' the tab text.
            If Geaendert <> value Then
                pGeaendert = value
                If EditorFenster IsNot Nothing Then
                    If Not value Then EditorFenster.SyntaxEdit.Modified = False
                    EditorFenster.ReitertextEintragen()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' funktion um zu erkennen, ob sich die quelldatei geändert hat
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Hat_sich_die_Quelldatei_geaendert() As Boolean
        ' Without a path no file location is known, so no outside change is reported.
        If Pfad = "" Then Return False
        Dim Dateiname As String = DateiNameMitPfad()
        If FileExists(Dateiname) Then
            Try
                ' achtung, wir machen hier UTC!
                Dim letzteSpeicherZeit_quelle As DateTime = File.GetLastWriteTimeUtc(Dateiname)
                ' Any difference, earlier or later, counts as a change; the reference is the time
                ' cached at load or after a save that reset the modified flag.
                Return Not (letzteSpeicherZeit_quelle = letzteSpeicherZeit)
            Catch ex As Exception
                ' Errors while reading the time, such as the file vanishing after the existence
                ' check, are reported as no change.
                Return False
            End Try
        Else
            ' Datei existiert nicht
            Return False
        End If
    End Function

    ''' <summary>
    ''' UTC last-write time of the file as seen at the last load or resetting save; it holds the
    ''' default DateTime until then.
    ''' </summary>
    Private letzteSpeicherZeit As DateTime
    ''' <summary>
    ''' stellt fest, wann sich die datei geaendert hat und legt dies fest
    ''' in der letzteSpeicherZeit
    ''' </summary>
    ''' <param name="Dateiname"></param>
    ''' <remarks>
    ''' wird für das feststellen benötigt, ob sich die datei durch ein anderes
    ''' Programm verändert hat
    ''' </remarks>
    Private Sub letzteSpeicherZeit_derDatei_ermitteln(ByVal Dateiname As String)
        Try
            ' On failure the previous value is kept, so later comparisons use the older time.
            letzteSpeicherZeit = File.GetLastWriteTimeUtc(Dateiname)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Raised by the DateiTyp setter only on a real change, with the editor window as sender.
    ''' </summary>
    Public Event DateiTyp_hat_sich_Geaendert(ByVal Sender As FEditorFenster, ByVal Dateityp As eDateityp)
    ''' <summary>
    ''' ISO-8859-1 gives one character per byte; the same encoding is used when reading and writing
    ''' header and source.
    ''' </summary>
    Private Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("iso8859-1")


    Public Property Pfad As String
        Get
            Return _Pfad
        End Get
        Set(ByVal value As String)
            ' A Nothing value is ignored, leaving both the stored path and the parser unchanged.
            If value Is Nothing Then Return
            _Pfad = value
            ' Keeps the editor's parser in step with the stored path.
            EditorFenster.Parser.Pfad = value
        End Set
    End Property
    Public Property Dateiname As String
        Get
            Return _Dateiname
        End Get
        Set(ByVal value As String)
            _Dateiname = value
            ' Also mirrors the name into the parser; unlike Pfad, Nothing is stored as given.
            EditorFenster.Parser.Filename = value
        End Set
    End Property


    Public Property DateiTyp As eDateityp
        Get
            Return pDateityp
        End Get
        Set(ByVal value As eDateityp)
            ' The event fires only when the type really changes, so repeated assignments during
            ' loading and saving stay silent.
            If pDateityp <> value Then
                pDateityp = value
                RaiseEvent DateiTyp_hat_sich_Geaendert(EditorFenster, value)
            End If
        End Set
    End Property

#Region "Parameter"

    ''' <summary>
    ''' Fills the status bar from the default settings right away, so the window shows values before
    ''' any file is loaded.
    ''' </summary>
    Public Sub New(ByVal EditorFenster As FEditorFenster)

        If EditorFenster IsNot Nothing Then
            Me.EditorFenster = EditorFenster
            ' initialisieres von den daten auf Editfenster
            StatusBar_Aktualisieren()
        End If
    End Sub
    ''' <summary>
    ''' Creates default settings only; no window is attached and no status bar is refreshed.
    ''' </summary>
    Public Sub New()

    End Sub

    '#####################################################################
    '## Definitionen für ADbasic 4.x
    '#####################################################################

    Private pProcessnumber As Integer = 1
    ''' <summary>
    ''' Star-header prefixes consist of an asterisk, a tab, a space and the name with "="; ScanADb4
    ''' matches them only at the very start of a line.
    ''' </summary>
    Private ProcessnumberText As String = "*" & vbTab & " Prozeßnummer ="
    Public Property Processnumber As Integer
        Get
            Return pProcessnumber
        End Get
        Set(ByVal value As Integer)
            If pProcessnumber <> value Then
                pProcessnumber = value
                Geaendert = True
            End If
        End Set
    End Property
    Private pDelay As Integer = 1000
    Private DelayText As String = "*" & vbTab & " Delay ="
    Public Property Delay As Integer
        Get
            Return pDelay
        End Get
        Set(ByVal value As Integer)
            ' Zero and negative delays are ignored and the old value stays.
            If value > 0 Then
                If pDelay <> value Then
                    pDelay = value
                    Geaendert = True
                End If
            End If
        End Set
    End Property

    Private pEventsource As Integer = 0
    Private EventsourceText As String = "*" & vbTab & " Eventsource ="
    Public Property Eventsource As Integer
        Get
            Return pEventsource
        End Get
        Set(ByVal value As Integer)
            ' Values outside 0..3 are stored as 0, which the header writer and the status bar show
            ' as Timer.
            If value < 0 Or value > 3 Then value = 0
            If pEventsource <> value Then
                pEventsource = value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to 256. The Text field is the "Source=" prefix inside a tabbed star-header event
    ''' line, and the Hex flag is handed to ParseHexDezZahl when reading and HexDezNachText when
    ''' writing.
    ''' </summary>
    Private pTiCoSource As Integer = &H100
    Public TiCoSourceHex As Boolean = True
    Public TiCoSourceText As String = "Source"
    Public Property TiCoSource As Integer
        Get
            Return pTiCoSource
        End Get
        Set(ByVal value As Integer)
            If pTiCoSource <> value Then
                pTiCoSource = value
                Geaendert = True
            End If
        End Set
    End Property

    Private pTiCoMask As Integer = 1
    Public TiCoMaskHex As Boolean = True
    Public TiCoMaskText As String = "Mask"
    Public Property TiCoMask As Integer
        Get
            Return pTiCoMask
        End Get
        Set(ByVal value As Integer)
            If pTiCoMask <> value Then
                pTiCoMask = value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike source and mask, the value defaults to decimal (TiCoValueHex False).
    ''' </summary>
    Private pTiCoValue As Integer = 0
    Public TiCoValueHex As Boolean = False
    Public TiCoValueText As String = "Value"
    Public Property TiCoValue As Integer
        Get
            Return pTiCoValue
        End Get
        Set(ByVal value As Integer)
            If pTiCoValue <> value Then
                pTiCoValue = value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' 3 and 6 are the sums 1+2 and 4+2 of their single parts. The apostrophe header stores the
    ''' member name, the star header the number.
    ''' </summary>
    Public Enum eTiCoOperation
        less = 1
        less_or_equal = 3
        equal = 2
        greater = 4
        greater_or_equal = 6
        not_equal = 8
    End Enum

    Private pTiCoOperation As eTiCoOperation = eTiCoOperation.less
    ''' <summary>
    ''' Prefix of the fifth tab field in a star-header event line.
    ''' </summary>
    Public TiCoOperationText As String = "Option"
    Public Property TiCoOperation As eTiCoOperation
        Get
            Return pTiCoOperation
        End Get
        Set(ByVal value As eTiCoOperation)
            If pTiCoOperation <> value Then
                pTiCoOperation = value
                Geaendert = True
            End If
        End Set
    End Property

    Private pNumberOfLoops As Integer = 0
    Private NumberOfLoopsText As String = "*" & vbTab & " Number of Loops ="
    Public Property NumberOfLoops As Integer
        Get
            Return pNumberOfLoops
        End Get
        Set(ByVal value As Integer)
            If pNumberOfLoops <> value Then
                pNumberOfLoops = value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' True means high priority; the low level is written and used only when this is False.
    ''' </summary>
    Private pPrioritaetHi As Boolean = True
    Private PrioritaetHiText As String = "*" & vbTab & " Priorität ="
    Public Property PrioritaetHi As Boolean
        Get
            Return pPrioritaetHi
        End Get
        Set(ByVal value As Boolean)
            If pPrioritaetHi <> value Then
                pPrioritaetHi = value
                Geaendert = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Read from the text after "Level " in the star header and from Priority_Low_Level in the
    ''' apostrophe header.
    ''' </summary>
    Private pPrioritaetLowLevel As Integer = 1
    '*	Priorität = 0	level 1
    Private PrioritaetLowLevelText As String = "Level "
    Public Property PrioritaetLowLevel As Integer
        Get
            Return pPrioritaetLowLevel
        End Get
        Set(ByVal value As Integer)
            If pPrioritaetLowLevel <> value Then
                pPrioritaetLowLevel = value
                Geaendert = True
            End If
        End Set
    End Property

    Private pVersion As Integer = 1
    Private VersionText As String = "*" & vbTab & " Version ="
    Public Property Version As Integer
        Get
            Return pVersion
        End Get
        Set(ByVal value As Integer)
            If pVersion <> value Then
                pVersion = value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written for LIB and BAS headers alike, shown in the status bar only when istT12() returns
    ''' true.
    ''' </summary>
    Private pStacksize As Integer = 100
    Private StacksizeText As String = "*" & vbTab & " Stacksize ="
    Public Property Stacksize As Integer
        Get
            Return pStacksize
        End Get
        Set(ByVal value As Integer)
            If pStacksize <> value Then
                pStacksize = value
                Geaendert = True
            End If
        End Set
    End Property


    Private pFaststop As Boolean = False
    Private FaststopText As String = "*" & vbTab & " FastStop ="
    Public Property Faststop As Boolean
        Get
            Return pFaststop
        End Get
        Set(ByVal value As Boolean)
            If pFaststop <> value Then
                pFaststop = value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Filled from the star header's version line and never written back; the apostrophe header
    ''' writes GetIDEVersion instead.
    ''' </summary>
    Public IDEVersion As String = ""
    Private ADBasicVersionText As String = "*" & vbTab & " AdbasicVersion ="

    ''' <summary>
    ''' Kept as the text read from the star header; no writer in this class outputs it.
    ''' </summary>
    Public ATSRAM As String = "0"
    Private ATSRAMText As String = "*" & vbTab & " ATSRAM ="

    '#####################################################################
    '## Definitionen für ADbasic 5.x, nachfolfer zu tico 4
    '#####################################################################

    Private pOptimize As Boolean = True
    ''' <summary>
    ''' In the star header this follows from OPT_LEVEL (level above 0); the apostrophe header has
    ''' its own Yes/No entry.
    ''' </summary>
    Public Property Optimize As Boolean
        Get
            Return pOptimize
        End Get
        Set(ByVal value As Boolean)
            If pOptimize <> value Then
                pOptimize = value
                Geaendert = True
            End If
        End Set
    End Property

    Private pOpt_Level As Integer = 1
    Private Opt_LevelText As String = "*" & vbTab & " OPT_LEVEL ="
    Public Property Opt_Level As Integer
        Get
            Return pOpt_Level
        End Get
        Set(ByVal value As Integer)
            ' The allowed range depends on istT12(): 0..5 when it returns true, else 0..2.
            ' Anything outside falls back to 1, so 4 becomes 1 when istT12() is false.
            If istT12() Then
                If value < 0 Or value > 5 Then value = 1
            Else
                If value < 0 Or value > 2 Then value = 1
            End If
            If pOpt_Level <> value Then
                pOpt_Level = value
                Geaendert = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Levels 4 and 5 are shown by name. When istT12() is false they show as invalid, which happens
    ''' if the level was stored while istT12() returned true.
    ''' </summary>
    Public Function Opt_LevelToString() As String
        If istT12() Then
            Select Case Opt_Level
                Case 4 : Return "fast"
                Case 5 : Return "size"
                Case Else : Return Opt_Level.ToString
            End Select
        Else
            Select Case Opt_Level
                Case 4 : Return "invalid"
                Case 5 : Return "invalid"
                Case Else : Return Opt_Level.ToString
            End Select
        End If
    End Function
    ' sp was wie 4 wird so geparsed, dass es als invalid endet mit ausgaben, 
    ' was mindestens als compiles hinweis richtig ist 
    Public Function StringToOpt_Level(ByVal Text As String) As Integer
        Dim t As String = Text.Trim

        ' Inverse of Opt_LevelToString for the names fast and size; any other text goes to
        ' Integer.Parse, which throws on non-numeric input.
        If t = "fast" Then Return 4
        If t = "size" Then Return 5
        Return Integer.Parse(Text.Trim)
    End Function

    ''' <summary>
    ''' Only read from the star header's SAVECOMPIL line; the apostrophe header neither reads nor
    ''' writes it.
    ''' </summary>
    Private pSaveCompil As Boolean = False
    Private SaveCompilText As String = "*" & vbTab & " SAVECOMPIL ="
    Public Property SaveCompil As Boolean
        Get
            Return pSaveCompil
        End Get
        Set(ByVal value As Boolean)
            If pSaveCompil <> value Then
                pSaveCompil = value
                Geaendert = True
            End If
        End Set
    End Property

    '#####################################################################
    '## Methoden für Tico 4 Format
    '#####################################################################

    Private Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As String) As Boolean
        ' Matches only when the prefix sits at index 0, and the value is the rest of the line
        ' trimmed. With the Delay prefix, a line ending "Delay = 500" yields "500". On no match
        ' Wert is left untouched.
        Dim i As Integer = Zeile.IndexOf(Text)
        If i = 0 Then
            Zeile = Zeile.Remove(0, Text.Length)
            Wert = Zeile.Trim
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' A parse failure returns False. Callers pass properties ByRef, so Visual Basic writes the
    ''' value back through the setter after the call. The setter's checks and Geaendert then apply,
    ''' and an unchanged value is filtered by its equality test.
    ''' </summary>
    Private Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Integer) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, Text, s) Then
            Try
                Wert = Integer.Parse(s.Trim())
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
    Private Function ScanADb4EventSource(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Integer) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, Text, s) Then
            Try
                ' TICo Eventsource passt 
                '* Eventsource =	0		Source=258		Mask=1	Value=0		Option=0
                'Und nicht !!!
                '* Eventsource =	0
                '* Tico Source = 258
                '* Mask = 1
                '* Value = 0
                '* Option = 0
                Dim t() As String = s.Split(vbTab)
                ' Five tab fields carry event source, source, mask, value and option in that
                ' order. For example, 0, Source=258, Mask=1, Value=0 and Option=1 give Eventsource
                ' 0, TiCoSource 258, TiCoMask 1, TiCoValue 0 and TiCoOperation less. Any other
                ' field count is read as a plain event-source number.
                If t.GetLength(0) = 5 Then
                    Wert = Integer.Parse(t(0))
                    ' Each field is applied only if it starts with its prefix, and the properties
                    ' are set at once, so a later parse error still leaves the earlier fields
                    ' assigned.
                    If t(1).IndexOf(TiCoSourceText & "=") = 0 Then TiCoSource = Integer.Parse(t(1).Remove(0, (TiCoSourceText & "=").Length))
                    If t(2).IndexOf(TiCoMaskText & "=") = 0 Then TiCoMask = Integer.Parse(t(2).Remove(0, (TiCoMaskText & "=").Length))
                    If t(3).IndexOf(TiCoValueText & "=") = 0 Then TiCoValue = Integer.Parse(t(3).Remove(0, (TiCoValueText & "=").Length))
                    If t(4).IndexOf(TiCoOperationText & "=") = 0 Then
                        Dim ts As String = t(4).Remove(0, (TiCoOperationText & "=").Length)
                        ' The number becomes the enum value directly, for example 6 gives
                        ' greater_or_equal.
                        TiCoOperation = Integer.Parse(ts)
                    End If
                Else
                    Wert = Integer.Parse(s.Trim())
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
    Private Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Boolean) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, Text, s) Then
            Try
                ' Only the exact text 1 is true; 0, empty or any other text gives false.
                Wert = (s.Trim = "1")
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
    Private Function ScanPrioADb4(ByVal Zeile As String) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, PrioritaetHiText, s) Then
            '* Priorität = 0	High
            'oder
            '* Priorität = 1	level 1
            Try
                ' A "Level " marker means low priority with that level. For "1", tab, "Level 3" j
                ' is 2, the remainder "3" becomes the level, and PrioritaetHi is set False.
                ' Without the marker, 0 means high and any other value low.
                Dim j As Integer = s.IndexOf(PrioritaetLowLevelText)
                If j >= 0 Then
                    s = s.Remove(0, PrioritaetLowLevelText.Length + j)
                    PrioritaetLowLevel = Integer.Parse(s.Trim())
                    PrioritaetHi = False
                Else
                    PrioritaetHi = (s.Trim() = "0")
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the prefix, one space and the value in the form the matching ScanADb4 reads back;
    ''' Boolean is written as 1 or 0.
    ''' </summary>
    Private Sub SchreibeADb4(ByVal SR As StreamWriter, ByVal Text As String, ByRef Wert As Integer)
        SR.WriteLine(Text & " " & Wert.ToString)
    End Sub
    Private Sub SchreibeADb4(ByVal SR As StreamWriter, ByVal Text As String, ByRef Wert As String)
        SR.WriteLine(Text & " " & Wert)
    End Sub
    Private Sub SchreibeADb4(ByVal SR As StreamWriter, ByVal Text As String, ByRef Wert As Boolean)
        SR.WriteLine(Text & " " & If(Wert, "1", "0").ToString())
    End Sub
    ''' <summary>
    ''' Mirrors ScanPrioADb4: high is written as 0, low as 1 followed by a tab and "Level n".
    ''' </summary>
    Private Sub SchreibePrioADb4(ByVal SR As StreamWriter)
        If PrioritaetHi Then
            SR.WriteLine(PrioritaetHiText & " 0")
        Else
            SR.WriteLine(PrioritaetHiText & " 1" & vbTab & PrioritaetLowLevelText & PrioritaetLowLevel.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Each prefix is tried in turn and the first match ends the call; a line with no known prefix
    ''' changes nothing. Exceptions from any parse or setter are swallowed, so one bad line does not
    ''' stop the header loop in Datei_Laden.
    ''' </summary>
    Public Sub ScanneEinstellungen_ADbasic4Format(ByVal Zeile As String)
        Try
            If ScanADb4(Zeile, ProcessnumberText, Processnumber) Then
                Return
            End If
            If ScanADb4(Zeile, DelayText, Delay) Then
                Return
            End If
            If ScanADb4EventSource(Zeile, EventsourceText, Eventsource) Then
                Return
            End If
            If ScanADb4(Zeile, NumberOfLoopsText, NumberOfLoops) Then
                Return
            End If
            If ScanPrioADb4(Zeile) Then
                Return
            End If
            If ScanADb4(Zeile, VersionText, Version) Then
                Return
            End If
            If ScanADb4(Zeile, FaststopText, Faststop) Then
                Return
            End If
            If ScanADb4(Zeile, ADBasicVersionText, IDEVersion) Then
                Return
            End If
            If ScanADb4(Zeile, ATSRAMText, ATSRAM) Then
                Return
            End If

            If ScanADb4(Zeile, Opt_LevelText, Opt_Level) Then
                ' The star header has no separate optimize flag, so level 0 turns optimization off
                ' and any higher level turns it on.
                Optimize = Opt_Level > 0
                Return

            End If

            If ScanADb4(Zeile, SaveCompilText, SaveCompil) Then Return

        Catch ex As Exception

        End Try
    End Sub

    '#####################################################################
    '## Methoden für Tico 5 Format
    '#####################################################################

    Function GetIDEVersion() As String
        Dim v As System.Version = My.Application.Info.Version
        Return v.Major.ToString & "." & v.Minor.ToString & "." & v.Build.ToString
    End Function
    Public Sub Setze_Bookmarks(Bookmarks As List(Of Integer))
        ' Entries are zero-based line numbers as written by Markierungen_Schreiben; numbers at or
        ' beyond the current line count are skipped, so a shorter file gets no bookmarks past its
        ' end.
        For Each i As Integer In Bookmarks
            If i < EditorFenster.SyntaxEdit.Source.Lines.Count Then
                EditorFenster.SyntaxEdit.Source.BookMarks.Add(New QWhale.Editor.TextSource.BookMark(i, 0, Integer.MaxValue))
            End If
        Next
    End Sub
    Public Sub Setze_Foldings(Foldings As List(Of Integer))
        Dim FR As New List(Of QWhale.Common.IRange)()

        ' The inner loop stops at the first range starting after the wanted line, which relies on
        ' the ranges coming ordered by start line.
        CType(EditorFenster.SyntaxEdit.Outlining, QWhale.Editor.ICollapsable).GetOutlineRanges(FR)
        If Foldings.Count = 0 Then Return

        For Each i As Integer In Foldings
            For Each r As QWhale.Syntax.OutlineRange In FR
                If r.StartPoint.Y = i - 1 Then
                    r.Visible = False
                    Exit For
                ElseIf r.StartPoint.Y > i - 1 Then
                    Exit For
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Handles one apostrophe-prefixed "Name = Value" line. Datei_Laden has already lowercased it,
    ''' and both parts are lowercased and trimmed again here, so padding and letter case do not
    ''' matter.
    ''' </summary>
    Public Function ScanneEinstellungen_ADbasic5Format(ByVal Zeile As String, ByVal Bookmarks As List(Of Integer), ByVal Foldings As List(Of Integer)) As Boolean
        ' Any parse error is swallowed, so a malformed value leaves its setting as it was and
        ' loading goes on with the next header line.
        Try
            ' mindstens 1 Zeichen + vorne einsprechen 'Name = Wert
            If Zeile.Length < 1 Then Return False
            If Zeile(0) <> "'" Then Return False
            Zeile = Zeile.Remove(0, 1)
            ' Splits on every "=", so a line with a second "=" has three parts and is ignored. "'
            ' Process_Number = 3" gives process_number and 3.
            Dim s() As String = Zeile.Split("=")
            If s.GetLength(0) <> 2 Then Return False
            s(0) = s(0).ToLower.Trim
            s(1) = s(1).ToLower.Trim
            Select Case s(0)
                Case "lib_file"
                    ' Only yes switches to LIB; no or a missing entry leaves the type taken from
                    ' the extension.
                    If s(1) = "yes" Then
                        DateiTyp = eDateityp.LIB
                    End If
                Case "process_number"
                    Processnumber = Integer.Parse(s(1))
                Case "initial_processdelay"
                    Delay = Integer.Parse(s(1))
                Case "eventsource"
                    ' Unknown names leave Eventsource unchanged.
                    Select Case s(1)
                        Case "timer"
                            Eventsource = 0
                        Case "extern", "external"
                            Eventsource = 1
                        Case "none"
                            Eventsource = 2
                        Case "master"
                            Eventsource = 3
                        Case Else
                    End Select
                Case "extern_address", "external_address"
                    TiCoSource = ParseHexDezZahl(s(1), TiCoSourceHex)
                Case "extern_mask", "external_mask"
                    TiCoMask = ParseHexDezZahl(s(1), TiCoMaskHex)
                Case "extern_value", "external_value"
                    TiCoValue = ParseHexDezZahl(s(1), TiCoValueHex)
                Case "extern_operation", "external_operation"
                    ' Enum.Parse accepts the lowercase member names that TiCoOperation.ToString
                    ' writes, as well as numbers; an unknown name throws and ends processing of
                    ' this line.
                    TiCoOperation = [Enum].Parse(GetType(eTiCoOperation), s(1))
                Case "number_of_loops"
                    NumberOfLoops = Integer.Parse(s(1))
                Case "control_long_delays_for_stop"
                    Faststop = s(1) = "yes"
                Case "priority"
                    PrioritaetHi = s(1) = "high"
                Case "priority_low_level"
                    PrioritaetLowLevel = Integer.Parse(s(1))
                Case "version"
                    Version = Integer.Parse(s(1))
                Case "optimize"
                    Optimize = (s(1) = "yes")
                Case "optimize_level"
                    Opt_Level = Integer.Parse(s(1))
                Case "stacksize"
                    Stacksize = Integer.Parse(s(1))
                ' Bookmarks and foldings can span several header lines because the writers start a
                ' new line after 200 characters; each line's numbers are appended to the caller's
                ' list.
                Case "bookmarks"
                    Dim b() As String = s(1).Split(",")
                    For Each i As String In b
                        Bookmarks.Add(Integer.Parse(i))
                    Next
                Case "foldings"
                    Dim f() As String = s(1).Split(",")
                    For Each i As String In f
                        Foldings.Add(Integer.Parse(i))
                    Next
                Case Else
            End Select
        Catch ex As Exception

        End Try
    End Function

    Private Sub Schreibe_Einstellung(ByVal Sr As StreamWriter, ByVal Einstellung As String, ByVal Wert As String)
        ' Pads the name to 30 characters, which the reader trims away. Stacksize 100 becomes an
        ' apostrophe, a space, "Stacksize" plus 21 spaces, then " = 100".
        Sr.WriteLine("' " & Einstellung.PadRight(30) & " = " & Wert)
    End Sub

    Private Sub Markierungen_Schreiben(ByVal SR As StreamWriter)
        Dim s As String = ""
        ' Collects zero-based bookmark lines into a comma list. Once the list passes 200
        ' characters it is written and a new Bookmarks line begins, and the reader joins all these
        ' lines into one list.
        For Each bm As QWhale.Editor.TextSource.IBookMark In EditorFenster.SyntaxEdit.Source.BookMarks
            Dim bmm As QWhale.Editor.TextSource.BookMark = CType(bm, QWhale.Editor.TextSource.BookMark)
            If s <> "" Then s &= ","
            s &= bmm.Line.ToString
            If s.Length > 200 Then
                ' zuviele dinge werden einfach zu überlaufen
                Schreibe_Einstellung(SR, "Bookmarks", s)
                s = ""
            End If
        Next
        If s <> "" Then Schreibe_Einstellung(SR, "Bookmarks", s)
    End Sub
    Private Sub Folding_Schreiben(ByVal SR As StreamWriter)
        Dim s As String = ""
        Dim FR As New List(Of QWhale.Common.IRange)()
        CType(EditorFenster.SyntaxEdit.Outlining, QWhale.Editor.ICollapsable).GetOutlineRanges(FR)

        ' Only collapsed ranges (Visible False) are stored, one-based, which Setze_Foldings undoes
        ' by subtracting 1.
        For Each fo As QWhale.Syntax.OutlineRange In FR
            If fo.Visible = False Then
                If s <> "" Then s &= ","
                s &= CStr(fo.StartPoint.Y + 1)
                If s.Length > 200 Then
                    ' zuviele dinge werden einfach zu überlaufen
                    Schreibe_Einstellung(SR, "Foldings", s)
                    s = ""
                End If
            End If
        Next
        If s <> "" Then Schreibe_Einstellung(SR, "Foldings", s)
    End Sub

    ''' <summary>
    ''' The version line always comes first, and the Finally block always appends bookmarks,
    ''' foldings and the end marker. Only the settings between them depend on the type passed in,
    ''' not on the stored DateiTyp.
    ''' </summary>
    Public Sub Einstellungen_Schreiben_ADbasic5Format(ByVal SR As StreamWriter, ByVal DateiTyp As ClassDateiInfo.eDateityp)
        ' Vesion hin Schreiben, um unterstützung zu erkennen
        SR.WriteLine("'<TiCoBasic Header, Headerversion " & HeaderVersion.ToString("000") & "." & HeaderKompatibilitaetsVersion.ToString("000") & ">")

        Try

            Select Case DateiTyp
                Case eDateityp.INC
                    ' Als INC erstellte Dateien enthalten keine Headerinformationen mehr
                    Return
                ' LIB files store only optimization, stack size and the Lib_File marker that makes
                ' the reader switch the type to LIB.
                Case eDateityp.LIB
                    If Optimize Then
                        Schreibe_Einstellung(SR, "Optimize", "Yes")
                        Schreibe_Einstellung(SR, "Optimize_Level", Opt_Level.ToString)
                    Else
                        Schreibe_Einstellung(SR, "Optimize", "No")
                    End If
                    Schreibe_Einstellung(SR, "Stacksize", Stacksize.ToString)
                    Schreibe_Einstellung(SR, "Lib_File", "Yes")
                    Return
                Case Else
                    ' BAS and every other type except INC and LIB get the full process settings.
                    Schreibe_Einstellung(SR, "Process_Number", Processnumber.ToString)
                    Schreibe_Einstellung(SR, "Initial_Processdelay", Delay.ToString)

                    ' Timer is also the fallback, though the Eventsource setter keeps the value
                    ' within 0..3.
                    Dim s As String = "Timer"
                    Select Case Eventsource
                        Case 0
                            s = "Timer"
                        Case 1
                            s = "External"
                        Case 2
                            s = "None"
                        Case 3
                            s = "Master"
                    End Select
                    Schreibe_Einstellung(SR, "Eventsource", s)
                    ' The trigger address, mask, value and operation are written only for the
                    ' External source.
                    If s = "External" Then
                        Schreibe_Einstellung(SR, "External_Address", HexDezNachText(TiCoSource, TiCoSourceHex))
                        Schreibe_Einstellung(SR, "External_Mask", HexDezNachText(TiCoMask, TiCoMaskHex))
                        Schreibe_Einstellung(SR, "External_Value", HexDezNachText(TiCoValue, TiCoValueHex))
                        Schreibe_Einstellung(SR, "External_Operation", TiCoOperation.ToString())
                    End If
                    If PrioritaetHi Then
                        Schreibe_Einstellung(SR, "Priority", "High")
                    Else
                        Schreibe_Einstellung(SR, "Priority", "Low")
                        Schreibe_Einstellung(SR, "Priority_Low_Level", PrioritaetLowLevel.ToString)
                    End If
                    Schreibe_Einstellung(SR, "Version", Version.ToString)
                    Schreibe_Einstellung(SR, "Stacksize", Stacksize.ToString)
                    Schreibe_Einstellung(SR, "Control_long_Delays_for_Stop", If(Faststop, "Yes", "No"))
                    Schreibe_Einstellung(SR, "Number_of_Loops", NumberOfLoops.ToString)

                    Schreibe_Einstellung(SR, "TiCoBasic_Version", GetIDEVersion())

                    ' muss hier wegen Projektmanager setting immer geschrieben werden
                    If Optimize Then
                        Schreibe_Einstellung(SR, "Optimize", "Yes")
                        Schreibe_Einstellung(SR, "Optimize_Level", Opt_Level.ToString)
                    Else
                        Schreibe_Einstellung(SR, "Optimize", "No")
                    End If
                    Try
                        ' An error while reading machine or user name only skips this entry and
                        ' does not abort the header.
                        Schreibe_Einstellung(SR, "Info_Last_Save", My.Computer.Name & "  " & My.User.Name)
                    Catch ex As Exception

                    End Try
            End Select

        Finally
            ' Runs even after the INC and LIB Return statements, so every header ends with the
            ' marker that stops the header loop in Datei_Laden.
            Markierungen_Schreiben(SR)
            Folding_Schreiben(SR)
            SR.WriteLine("'<Header End>")
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Reads the header and, unless NurHeader is set, the source text into the editor. The first
    ''' character picks the path: "*" for the star header, an apostrophe for the "Name = Value"
    ''' header, anything else for plain source.
    ''' </summary>
    Public Sub Datei_Laden(ByVal Dateiname As String, ByVal NurHeader As Boolean)
        ' Cached before opening, so a later Hat_sich_die_Quelldatei_geaendert compares against
        ' this load.
        letzteSpeicherZeit_derDatei_ermitteln(Dateiname)

        AnzahlHeaderZeilen = 0
        Dim SR As New StreamReader(Dateiname, Encoding, True)

        ' Only .BAS and .INC set the type; other extensions keep the current type until a Lib_File
        ' entry changes it.
        Dim Extension As String = Path.GetExtension(Dateiname).ToUpper
        If Extension = ".BAS" Then DateiTyp = eDateityp.BAS
        If Extension = ".INC" Then DateiTyp = eDateityp.INC

        Dim Foldings As New List(Of Integer)()

        Try
            Dim SourcePosition As Long = SR.BaseStream.Position
            ' Peek reads the next character without consuming it and returns -1 at end of stream,
            ' so an empty file takes the plain branch.
            If SR.Peek = Asc("*") Then
                ' wenn erstes char sternchen dann ADb4 einstellungen
                Dim Zeile As String = SR.ReadLine()
                AnzahlHeaderZeilen += 1
                Do While SR.Peek = Asc("*")
                    Zeile = SR.ReadLine()
                    AnzahlHeaderZeilen += 1
                    ScanneEinstellungen_ADbasic4Format(Zeile)
                    If Zeile = HeaderString Then Exit Do
                    If SR.EndOfStream Then Exit Do
                Loop
                If Not NurHeader Then
                    ' Rest der datei ist dann die source datei
                    EditorFenster.SyntaxEdit.LoadStream(SR)
                End If
            ElseIf SR.Peek = Asc("'") Then
                Dim Bookmarks As List(Of Integer) = New List(Of Integer)()

                ' quelldatei ließt sich von vorn nach hinten
                Dim Zeile As String = SR.ReadLine.ToLower
                AnzahlHeaderZeilen += 1
                Dim ersterDurchlauf As Boolean = True
                ' Searched for in the lowercased first line. For INC files a shorter marker is
                ' used, which also matches inside the longer marker that the header writer
                ' produces.
                Dim t As String = "<TiCoBasic Header, Headerversion".ToLower()
                If DateiTyp = eDateityp.INC Then
                    ' es kann halt nur das inc zum selben sein können
                    ' oder eben sogar fehlen, für frechgist 
                    t = "basic Header, Headerversion".ToLower()
                End If
                Dim Versions_i As Integer = Zeile.ToLower.IndexOf(t.ToLower)
                ' The marker follows the apostrophe, so a found marker has an index of at least 1,
                ' while -1 leads to the no-header branch.
                If Versions_i > 0 Then
                    Dim Versionsnummer As String = Zeile.Substring(Versions_i + t.Length)
                    ' Drops the closing ">" so " 001.001>" becomes "001.001", then splits it into
                    ' major and minor.
                    Versionsnummer = Versionsnummer.Replace(">", "").Trim
                    Dim VersionsnummerA() As String = Versionsnummer.Split(".")
                    If VersionsnummerA.GetLength(0) = 2 Then
                        If Integer.Parse(VersionsnummerA(0)) <> HeaderVersion Then

                        End If
                    End If
                    ' Each following apostrophe line goes to the "Name = Value" scanner until the
                    ' end marker or end of file; the lines are lowercased, so the marker is
                    ' compared in lowercase.
                    Do While SR.Peek = Asc("'")
                        Zeile = SR.ReadLine.ToLower
                        AnzahlHeaderZeilen += 1
                        ScanneEinstellungen_ADbasic5Format(Zeile, Bookmarks, Foldings)
                        If Zeile = "'<Header End>".ToLower Then Exit Do ' letzte zeile
                        If SR.EndOfStream Then Exit Do
                    Loop
                Else
                    ' keine besonderen header info und datei von anfang lesen!
                    SR.Close()

                    ' The first line was already consumed by ReadLine, so a fresh reader gives the
                    ' editor the whole file, that comment line included.
                    SR = New StreamReader(Dateiname, Encoding)
                End If
                If Not NurHeader Then
                    ' Rest der datei ist dann die source datei
                    EditorFenster.SyntaxEdit.LoadStream(SR)
                    ' Bookmarks are applied right after loading, while foldings wait for the
                    ' Finally block.
                    Setze_Bookmarks(Bookmarks)
                End If
            Else
                If Not NurHeader Then
                    ' Rest der datei ist dann die source DATEI
                    EditorFenster.SyntaxEdit.LoadStream(SR)
                End If
            End If
        Finally
            ' das flush wichitg da sonst nicht gesaved er sache gesperrrt
            SR.Close()
            SR.Dispose()
            ' Tabs in the loaded text become as many spaces as the first tab stop, so a stop of 4
            ' turns each tab into 4 spaces.
            If Not NurHeader Then
                ' TAB -> Spaces
                Dim s As String = New String(" "c, EditorFenster.SyntaxEdit.Lines.TabStops(0))
                EditorFenster.SyntaxEdit.Source.Text = EditorFenster.SyntaxEdit.Source.Text.Replace(vbTab, s)
                ' wenn was gefolded ist dann foldings setzen, achtung muss geschehen
                ' nachdem LoadStream auf Aufruf nach dem content load alles resetzed
                If Foldings.Count > 0 Then Setze_Foldings(Foldings)
            End If
            ' Comes last, so the tab replacement and foldings do not leave the freshly loaded file
            ' marked as changed: a False here also clears the editor's Modified flag.
            Geaendert = False

        End Try
    End Sub

    ''' <summary>
    ''' Refuses read-only files and optionally keeps a .BAK copy, then overwrites the file with the
    ''' header for the given type followed by the editor text.
    ''' </summary>
    Public Function Datei_SpeichernAls(ByVal Dateiname As String, ByVal DateiTyp As eDateityp, Optional ByVal Modified_zuruecksetzen As Boolean = True) As Boolean
        If FileExists(Dateiname) Then
            ' prüfen ob datei nicht schreib geschützt ist
            Dim Finfo As New FileInfo(Dateiname)
            ' FileAttributes.ReadOnly = 1
            If CInt(Finfo.Attributes And FileAttributes.ReadOnly) > 0 Then
                ' Reports the read-only file and returns False without writing anything.
                Fehlermeldung(eFehlermeldung.Datei_ist_Schreibgeschuetzt, Dateiname)
                Return False
            End If
            If FSettings.CreateBAKFiles Then
                ' ChangeExtension replaces the extension, so prog.bas becomes prog.BAK; the old
                ' backup is deleted first because File.Copy does not overwrite.
                Dim Bak As String = System.IO.Path.ChangeExtension(Dateiname, ".BAK")
                File.Delete(Bak)
                File.Copy(Dateiname, Bak)
            End If
        End If

        ' Append is False, so the file is truncated and rewritten in ISO-8859-1.
        Dim SR As New StreamWriter(Dateiname, False, Encoding)
        Try
            ' Header first, so the next Datei_Laden finds it on the first line.
            Einstellungen_Schreiben_ADbasic5Format(SR, DateiTyp)
            EditorFenster.SyntaxEdit.SaveStream(SR)

            If Modified_zuruecksetzen Then
                EditorFenster.DateiInfo.Geaendert = False
            End If
        Finally
            SR.Close()
        End Try
        ' The stored type follows the type just written, raising DateiTyp_hat_sich_Geaendert if it
        ' differs.
        Me.DateiTyp = DateiTyp

        If Modified_zuruecksetzen Then
            ' Without the reset the cached time stays old, so Hat_sich_die_Quelldatei_geaendert
            ' will then report this save as a change.
            letzteSpeicherZeit_derDatei_ermitteln(Dateiname)
        End If

        Return True
    End Function


    ''' <summary>
    ''' Initialisiert  und aktualisiert die Statusbar
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StatusBar_Aktualisieren()
        ' wegen vereinfacherung
        With EditorFenster
            ' wenn keine datie vorhanden oder bas dann tico specific anzeige bar anzeigen
            For Each TSI As ToolStripItem In EditorFenster.StatusStrip.Items
                ' Everything is made visible first and then hidden per file type, so switching
                ' from LIB back to BAS brings all items back.
                TSI.Visible = True
            Next

            ' als vorbereitung auf dynamisch anzeigen der ide sachen iim reiter editfeld
            .TSLStacksize.Visible = False
            .TSLStacksizeWert.Visible = False

            Select Case DateiTyp
                Case eDateityp.BAS
                    ' Values outside 0..3 would leave the previous text, but the Eventsource
                    ' setter keeps the value within that range.
                    Select Case Eventsource
                        Case 0
                            .TSLEvent.Text = "Timer"
                        Case 1
                            .TSLEvent.Text = "External"
                        Case 2
                            .TSLEvent.Text = "None"
                        Case 3
                            .TSLEvent.Text = "Master"
                    End Select
                    .TSLInitialDelay.Text = Delay.ToString
                    .TSLProcess.Text = Processnumber.ToString
                    .TSLPrioritaet.Text = If(PrioritaetHi, "High", "Low")
                    ' The stack size is shown only when istT12() returns true.
                    If istT12() Then
                        .TSLStacksize.Visible = True
                        .TSLStacksizeWert.Visible = True
                        .TSLStacksizeWert.Text = Stacksize.ToString
                    End If
                    ' Shows the level or its name fast or size, or Off when optimization is
                    ' disabled.
                    .TSLOptimize.Text = If(Optimize, Opt_LevelToString(), "Off")

                    .StatusStrip.Visible = True
                Case eDateityp.INC
                    ' INC files carry no process settings, so the whole strip is hidden.
                    .StatusStrip.Visible = False
                Case eDateityp.LIB
                    ' LIB files show only the optimize value and its caption.
                    For Each TSI As ToolStripItem In EditorFenster.StatusStrip.Items
                        TSI.Visible = False
                    Next
                    .TSLOptimize.Visible = True
                    .TSSLOptimize.Visible = True
                    .TSLOptimize.Text = If(Optimize, Opt_LevelToString(), "Off")
                    .StatusStrip.Visible = True

            End Select
        End With
    End Sub
    ''' <summary>
    ''' Joins path and name with a backslash, and an empty path yields the bare name: "src" and
    ''' "a.bas" give "src\a.bas".
    ''' </summary>
    Public Function DateiNameMitPfad() As String
        Dim Pre As String = ""
        If Pfad <> "" Then Pre = Pfad & "\"
        Return Pre & Dateiname
    End Function

End Class
End Namespace
