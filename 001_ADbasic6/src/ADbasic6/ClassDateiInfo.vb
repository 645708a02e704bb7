' Holds the per-file settings of an ADbasic source opened in an editor window and moves them
' between the file header and the editor. Datei_Laden detects one of two header styles from the
' first character (an asterisk block or an apostrophe block) and feeds each header line to the
' matching Scanne… method. It then loads the remaining text into the window's SyntaxEdit and
' restores bookmarks and folds. Datei_SpeichernAls writes the header in the chosen style, followed
' by the editor text. The setting properties raise the Geaendert flag whenever their value
' actually changes, and StatusBar_Aktualisieren mirrors the settings in the status strip. The last
' write time captured on load and save lets Hat_sich_die_Quelldatei_geaendert detect outside
' edits.
Imports System.IO
Imports QWhale.Syntax

Namespace ADbasic6
Public Class ClassDateiInfo
    ''' <summary>
    ''' Kind of file being edited; ADbasic4 marks a process file whose header uses the asterisk
    ''' block, so it can be written back in that style, and LIB is set from a Lib_File = Yes header
    ''' entry.
    ''' </summary>
    Public Enum eDateityp
        BAS
        INC
        ADbasic4
        [LIB]
        Unbekannt
        ''' <summary>Other names of BAS (a process source file) used by the build and process options.</summary>
        ABP = BAS
        ADbasic2_Bas = BAS
    End Enum

    Private _Dateiname As String = ""
    ''' <summary>
    ''' Writing this field directly bypasses the Pfad setter, so the parser's path is not updated.
    ''' </summary>
    Public _Pfad As String = ""
    ''' <summary>
    ''' Number of lines Datei_Laden consumed while scanning the header, reset to zero at the start
    ''' of each load.
    ''' </summary>
    Public AnzahlHeaderZeilen As Integer = 0
    Private pDateityp As eDateityp = eDateityp.BAS
    ''' <summary>
    ''' Window whose SyntaxEdit, parser and status strip this object reads and updates; most members
    ''' dereference it, so it has to be set through the constructor taking a window.
    ''' </summary>
    Dim EditorFenster As FEditorFenster
    ''' <summary>
    ''' Delimiter line of the asterisk header: Datei_Laden stops reading header lines when it meets
    ''' it, and Datei_SpeichernAls writes it before and after the settings.
    ''' </summary>
    Const HeaderString As String = "****************************************"
    ''' <summary>
    ''' Written as two three-digit numbers in the first line of the apostrophe header, e.g. 1 and 1
    ''' give "Headerversion 001.001".
    ''' </summary>
    Public Const HeaderVersion As Integer = 1
    Public Const HeaderKompatibilitaetsVersion As Integer = 1

    Private pGeaendert As Boolean = False
    ''' <summary>
    ''' Dirty flag that also reports the editor's own Modified state, so typing in the window counts
    ''' as a change. The setter compares against this combined value, so assigning False while only
    ''' the editor is modified still clears the editor flag; on any real change the tab caption is
    ''' refreshed through ReitertextEintragen.
    ''' </summary>
    Public Property Geaendert() As Boolean
        Get
            If EditorFenster Is Nothing = False Then
                Return pGeaendert Or EditorFenster.SyntaxEdit.Modified
            Else
                Return pGeaendert
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.Geaendert <> value Then
                pGeaendert = value
                If EditorFenster Is Nothing = False Then
                    If value = False Then
                        EditorFenster.SyntaxEdit.Modified = False
                    End If
                    EditorFenster.ReitertextEintragen()
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' True only when the file on disk now has a different UTC write time than the one recorded by
    ''' the last load or resetting save; an empty path, a missing file or an error reading the time
    ''' all give False.
    ''' </summary>
    Public Function Hat_sich_die_Quelldatei_geaendert() As Boolean
        If Pfad = "" Then Return False
        Dim Quelldateiname As String = DateiNameMitPfad()
        If Not FileExists(Quelldateiname) Then Return False
        Try
            Dim LastWriteTime As DateTime = System.IO.File.GetLastWriteTimeUtc(Quelldateiname)
            Return (LastWriteTime <> letzteSpeicherZeit)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' UTC write time captured after loading and after saving; if reading the time fails it keeps
    ''' its previous value.
    ''' </summary>
    Dim letzteSpeicherZeit As System.DateTime
    Private Sub letzteSpeicherZeit_derDatei_ermitteln(ByVal Dateiname As String)
        Try
            letzteSpeicherZeit = System.IO.File.GetLastWriteTimeUtc(Dateiname)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Used for both the reader and the writer, so text read without a byte order mark is written
    ''' back in the same single-byte encoding.
    ''' </summary>
    Private Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("iso8859-1")


    ''' <summary>
    ''' Raised by the DateiTyp setter only when the type actually changes, with the editor window as
    ''' sender.
    ''' </summary>
    Public Event DateiTyp_hat_sich_Geaendert(ByVal Sender As FEditorFenster, ByVal Dateityp As eDateityp)


    ''' <summary>
    ''' A Nothing value is ignored; otherwise the path is also handed to the window's parser.
    ''' </summary>
    Public Property Pfad() As String
        Get
            Return _Pfad
        End Get
        Set(ByVal value As String)
            If value IsNot Nothing Then
                _Pfad = value
                EditorFenster.Parser.Pfad = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Mirrors the name into the window's parser as well; unlike Pfad, no check for Nothing is
    ''' made.
    ''' </summary>
    Public Property Dateiname() As String
        Get
            Return _Dateiname
        End Get
        Set(ByVal value As String)
            _Dateiname = value
            EditorFenster.Parser.Filename = value
        End Set
    End Property

    Public Property DateiTyp() As eDateityp
        Get
            Return pDateityp
        End Get
        Set(ByVal value As eDateityp)
            If pDateityp <> value Then
                pDateityp = value
                RaiseEvent DateiTyp_hat_sich_Geaendert(EditorFenster, value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' Binds the settings to a window and fills its status strip at once; passing Nothing leaves
    ''' the object unbound, like the parameterless constructor.
    ''' </summary>
    Public Sub New(ByVal EditorFenster As FEditorFenster)
        If EditorFenster Is Nothing = False Then
            Me.EditorFenster = EditorFenster
            StatusBar_Aktualisieren()
        End If
    End Sub

    ''' <summary>
    ''' Creates an object without an editor window; members that reach EditorFenster (Pfad,
    ''' Dateiname, loading, saving, status strip) need one.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

#Region "Einstellungen des ADbasic-Auftrages"
#Region "Inhalte für den Header der *.BAS, *.INC und *.LIB-Datei"

    Private pProcessnumber As Integer = 1
    ''' <summary>
    ''' Each of these *Text fields is the exact prefix of one asterisk header line: it is looked for
    ''' at the start of a line when reading and written followed by a space and the value when
    ''' saving.
    ''' </summary>
    Private ProcessnumberText As String = "*" & vbTab & " Prozeßnummer ="
    Public Property Processnumber() As Integer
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
    Public Property Delay() As Integer
        Get
            Return pDelay
        End Get
        Set(ByVal value As Integer)
            ' Zero or negative delays are ignored and the previous value is kept.
            If value > 0 Then
                If pDelay <> value Then
                    pDelay = value
                    Geaendert = True
                End If
            End If
        End Set
    End Property


    Private pEventsource As Integer = 0
    ''' <summary>
    ''' 0 = Timer.
    ''' 1 = External.
    ''' 2 = None.
    ''' </summary>
    Private EventsourceText As String = "*" & vbTab & " Eventsource ="
    Public Property Eventsource() As Integer
        Get
            Return pEventsource
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range values fall back to 0 (Timer), e.g. -1 or 3 are stored as 0.
            If value < 0 Or value > 2 Then value = 0
            If pEventsource <> value Then
                pEventsource = value
                Geaendert = True
            End If
        End Set
    End Property

    Private pNumberOfLoops As Integer = 0
    Private NumberOfLoopsText As String = "*" & vbTab & " Number of Loops ="
    Public Property NumberOfLoops() As Integer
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


    Private pPrioritaetHi As Boolean = True
    Private PrioritaetHiText As String = "*" & vbTab & " Priorität ="
    ''' <summary>
    ''' True means high priority; the asterisk header writes this as 0, and low as 1 followed by the
    ''' level.
    ''' </summary>
    Public Property PrioritaetHi() As Boolean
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


    Private pPrioritaetLowLevel As Integer = 1
    ''' <summary>
    ''' Marker inside the asterisk header's priority value that introduces the low-priority level,
    ''' as in "1", a tab, then "Level 3".
    ''' </summary>
    Private PrioritaetLowLevelText As String = "Level "
    Public Property PrioritaetLowLevel() As Integer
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
    Public Property Version() As Integer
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

    Private pStacksize As Integer = 1000
    Private StacksizeText As String = "*" & vbTab & " Stacksize ="
    ''' <summary>
    ''' Written only to apostrophe headers, and shown in the status strip only on T12.
    ''' </summary>
    Public Property Stacksize() As Integer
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
    Public Property Faststop() As Boolean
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


    'Diese Einstellungen werden im Header gespeichert, sind aber ohne Bedeutung.
    Public IDEVersion As String = ""
    ''' <summary>
    ''' The version read from a header lands in IDEVersion, but saving always writes GetIDEVersion,
    ''' so a saved file carries the running application's version.
    ''' </summary>
    Private ADBasicVersionText As String = "*" & vbTab & " AdbasicVersion ="
    Public ATSRAM As String = "0"
    Private ATSRAMText As String = "*" & vbTab & " ATSRAM ="
#End Region

#Region "nur in ADbasic 6 implentiert"
    'Kompilierung
    Private pOptimize As Boolean = True
    ''' <summary>
    ''' The asterisk header has no separate flag for this, so Optimize is written there as level 0
    ''' and rebuilt on load as Opt_Level &gt; 0.
    ''' </summary>
    Public Property Optimize() As Boolean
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
    ''' <summary>
    ''' Werte sind zulässig: 0 ... 2
    ''' T12 Werte sind auch 4 (fast) und 5 (size) zulässig.
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Opt_Level() As Integer
        Get
            Return pOpt_Level
        End Get
        Set(ByVal value As Integer)
            ' The allowed range depends on istT12(); any value outside it becomes 1, e.g. 4 on a
            ' non-T12 target gives 1, while on T12 4 and 5 are kept.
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
    ''' Text for the status strip: on T12, 4 and 5 become "fast" and "size" and other levels can
    ''' carry a "Level " prefix; elsewhere 4 and 5 read "invalid" and the prefix flag has no effect.
    ''' </summary>
    Public Function Opt_LevelToString(Optional ByVal MitLevelText As Boolean = False) As String
        If istT12() Then
            Select Case Opt_Level
                Case 4 : Return "fast"
                Case 5 : Return "size"
                Case Else
                    If MitLevelText Then Return "Level " & Opt_Level.ToString
                    Return Opt_Level.ToString
            End Select
        Else
            Select Case Opt_Level
                Case 4 : Return "invalid"
                Case 5 : Return "invalid"
            End Select
            Return Opt_Level.ToString
        End If
    End Function

    ''' <summary>
    ''' Inverse of Opt_LevelToString for the named levels; any other text goes to Integer.Parse,
    ''' which throws on non-numeric input such as "Level 2".
    ''' </summary>
    Public Function StringToOpt_Level(ByVal Text As String) As Integer
        Select Case Text.Trim
            Case "fast" : Return 4
            Case "size" : Return 5
        End Select
        Return Integer.Parse(Text.Trim)
    End Function


    Private pSaveCompil As Boolean = False
    Private SaveCompilText As String = "*" & vbTab & " SAVECOMPIL ="
    Public Property SaveCompil() As Boolean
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

#End Region

    ''' <summary>
    ''' Matches only when Text stands at the very start of the line; what follows it, trimmed,
    ''' becomes Wert. For a Delay line ending in "= 1000" and DelayText, the value is "1000".
    ''' </summary>
    Private Overloads Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As String) As Boolean
        Dim Index As Integer = Zeile.IndexOf(Text)
        If Index = 0 Then
            Zeile = Zeile.Remove(0, Text.Length)
            Wert = Zeile.Trim
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' A line with the right prefix but a non-numeric value returns False and leaves Wert
    ''' unchanged.
    ''' </summary>
    Private Overloads Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Integer) As Boolean
        Dim Temp As String = ""
        If ScanADb4(Zeile, Text, Temp) = True Then
            Try
                Wert = Integer.Parse(Temp.Trim)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Parses like the integer ScanADb4; range handling happens in the Eventsource setter when the
    ''' ByRef value is written back.
    ''' </summary>
    Private Overloads Function ScanADb4EventSource(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Integer) As Boolean
        Dim Temp As String = ""
        If ScanADb4(Zeile, Text, Temp) = True Then
            Try
                Wert = Integer.Parse(Temp.Trim)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Only the exact text "1" reads as True; any other value, including "yes", gives False.
    ''' </summary>
    Private Overloads Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Boolean) As Boolean
        Dim Temp As String = ""
        If ScanADb4(Zeile, Text, Temp) = True Then
            Try
                Wert = (Temp.Trim = "1")
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The priority line holds either "0" for high, or "1" followed by "Level n" for low. For "1",
    ''' a tab and "Level 3", everything up to and including "Level " is removed, 3 becomes
    ''' PrioritaetLowLevel and PrioritaetHi is set False; without the marker, only the exact value
    ''' "0" gives high.
    ''' </summary>
    Private Function ScanPrioADb4(ByVal Zeile As String) As Boolean
        Dim Temp As String = ""
        If ScanADb4(Zeile, PrioritaetHiText, Temp) = True Then
            Try
                Dim Index As Integer
                Index = Temp.IndexOf(PrioritaetLowLevelText)
                If Index >= 0 Then
                    Temp = Temp.Remove(0, PrioritaetLowLevelText.Length + Index)
                    PrioritaetLowLevel = Integer.Parse(Temp.Trim)
                    PrioritaetHi = False
                    Return True
                End If
                PrioritaetHi = (Temp.Trim = "0")
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' The ByRef parameters are only read; the value follows the prefix after one space, which
    ''' ScanADb4 trims away on reading.
    ''' </summary>
    Private Overloads Sub SchreibeADb4(ByVal SR As System.IO.StreamWriter, ByVal Text As String, ByRef Wert As Integer)
        SR.WriteLine(Text & " " & Wert.ToString)
    End Sub

    Private Overloads Sub SchreibeADb4(ByVal SR As System.IO.StreamWriter, ByVal Text As String, ByRef Wert As String)
        SR.WriteLine(Text & " " & Wert)
    End Sub


    Private Overloads Sub SchreibeADb4(ByVal SR As System.IO.StreamWriter, ByVal Text As String, ByRef Wert As Boolean)
        SR.WriteLine(Text & " " & IIf(Wert = True, "1", "0").ToString)
    End Sub

    ''' <summary>
    ''' Inverse of ScanPrioADb4: " 0" for high, or " 1", a tab, "Level " and the level for low.
    ''' </summary>
    Private Sub SchreibePrioADb4(ByVal SR As System.IO.StreamWriter)
        If PrioritaetHi = True Then
            SR.WriteLine(PrioritaetHiText & " 0")
        Else
            SR.WriteLine(PrioritaetHiText & " 1" & vbTab & PrioritaetLowLevelText & PrioritaetLowLevel.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Tries each known prefix in turn and stops at the first match; a line that matches none is
    ''' ignored. Properties are passed ByRef, so Visual Basic writes the result back through each
    ''' setter, which applies its range checks and raises Geaendert; an exception thrown inside a
    ''' setter ends up in the outer Catch.
    ''' </summary>
    Public Sub ScanneEinstellungen_ADbasic4Format(ByVal Zeile As String)
        Try
            If ScanADb4(Zeile, ProcessnumberText, Processnumber) = True Then Exit Sub
            If ScanADb4(Zeile, DelayText, Delay) = True Then Exit Sub
            If ScanADb4EventSource(Zeile, EventsourceText, Eventsource) = True Then Exit Sub
            If ScanADb4(Zeile, NumberOfLoopsText, NumberOfLoops) = True Then Exit Sub
            If ScanPrioADb4(Zeile) = True Then Exit Sub
            If ScanADb4(Zeile, VersionText, Version) = True Then Exit Sub
            If ScanADb4(Zeile, FaststopText, Faststop) = True Then Exit Sub
            'Diese Einstellungen werden nicht für das Kompilieren oder Checken des Codes benötigt
            If ScanADb4(Zeile, ADBasicVersionText, IDEVersion) = True Then Exit Sub
            If ScanADb4(Zeile, ATSRAMText, ATSRAM) = True Then Exit Sub
            ' The asterisk header stores only a level, so Optimize is derived from it: 0 means
            ' off, e.g. a value of 2 turns optimizing on at level 2.
            If ScanADb4(Zeile, Opt_LevelText, Opt_Level) = True Then
                Optimize = (Opt_Level > 0)
                Exit Sub
            End If
            If ScanADb4(Zeile, SaveCompilText, SaveCompil) = True Then Exit Sub
        Catch ex As Exception

        End Try
    End Sub

    Public Function GetIDEVersion() As String
        Dim V As System.Version = My.Application.Info.Version
        Return V.Major.ToString & "." & V.Minor.ToString & "." & V.Build.ToString
    End Function


    ''' <summary>
    ''' Writes the settings in the same order the scanner tests them; Stacksize is not part of this
    ''' format, and a disabled Optimize is written as level 0.
    ''' </summary>
    Public Sub Einstellungen_Schreiben_ADbasic4Format(ByVal SR As System.IO.StreamWriter)
        SchreibeADb4(SR, ProcessnumberText, Processnumber)
        SchreibeADb4(SR, DelayText, Delay)
        SchreibeADb4(SR, EventsourceText, Eventsource)
        SchreibeADb4(SR, NumberOfLoopsText, NumberOfLoops)
        SchreibePrioADb4(SR)
        SchreibeADb4(SR, VersionText, Version)
        SchreibeADb4(SR, FaststopText, Faststop)
        SchreibeADb4(SR, ADBasicVersionText, GetIDEVersion)
        SchreibeADb4(SR, ATSRAMText, ATSRAM)
        SchreibeADb4(SR, Opt_LevelText, If(Optimize, Opt_Level, 0))
        SchreibeADb4(SR, SaveCompilText, SaveCompil)
    End Sub

    ''' <summary>
    ''' Bookmark numbers are used directly as zero-based line indexes of the editor; entries at or
    ''' beyond the loaded line count are skipped.
    ''' </summary>
    Public Sub Setze_Bookmarks(ByVal Bookmarks As List(Of Integer))
        For Each I As Integer In Bookmarks
            If I < EditorFenster.SyntaxEdit.Source.Lines.Count Then
                'Nur setzen, wenn die Zeile in der Quelldatei auch vorhanden ist.
                EditorFenster.SyntaxEdit.Source.BookMarks.Add(New QWhale.Editor.TextSource.BookMark(I, 0, Integer.MaxValue))
            End If
        Next
    End Sub


    ''' <summary>
    ''' Folding numbers are one-based start lines as written by Folding_Schreiben; each is matched
    ''' to the outline range starting on that number minus one, which is then collapsed. The inner
    ''' loop stops once a range starts past the target, so it expects ranges in ascending start
    ''' order, and Datei_Laden calls this only after the text is final.
    ''' </summary>
    Public Sub Setze_Foldings(ByVal Foldings As List(Of Integer))
        Dim Folding As Integer

        Dim Ranges As New List(Of QWhale.Common.IRange)
        EditorFenster.SyntaxEdit.Outlining.GetOutlineRanges(Ranges)
        If Foldings.Count = 0 Then Exit Sub

        For Each Folding In Foldings
            For Each Range As QWhale.Syntax.OutlineRange In Ranges
                If Range.StartPoint.Y = Folding - 1 Then
                    Range.Visible = False
                    Exit For
                End If
                If Range.StartPoint.Y > Folding - 1 Then Exit For
            Next
        Next
    End Sub

    ''' <summary>
    ''' Parses one lower-cased header line of the form "' key = value": the leading apostrophe is
    ''' dropped and the rest must split into exactly two parts at "=". For a process_number line
    ''' with value 3, Processnumber becomes 3. Bookmarks and foldings are appended to the caller's
    ''' lists, so several such lines add up. Unknown keys are ignored, parse errors are swallowed,
    ''' and the result is False on every path.
    ''' </summary>
    Public Function ScanneEinstellungen_ADbasic5Format(ByVal Zeile As String, ByVal Bookmarks As List(Of Integer), ByVal Foldings As List(Of Integer)) As Boolean
        Try
            If Zeile.Length < 1 Then Return Nothing
            If Zeile(0) <> "'" Then Return Nothing

            Zeile = Zeile.Remove(0, 1)
            Dim Zerlegt() As String = Zeile.Split("=")
            ' A value that itself contains "=" also fails this check, and the line is skipped.
            If Zerlegt.GetLength(0) <> 2 Then Return Nothing
            Zerlegt(0) = Zerlegt(0).ToLower.Trim
            Zerlegt(1) = Zerlegt(1).ToLower.Trim
            Select Case Zerlegt(0)
                Case "lib_file"
                    ' Only "yes" changes the type; "no" leaves the type taken from the file
                    ' extension.
                    If Zerlegt(1) = "yes" Then DateiTyp = eDateityp.LIB
                Case "process_number" : Processnumber = Integer.Parse(Zerlegt(1))
                Case "initial_processdelay" : Delay = Integer.Parse(Zerlegt(1))
                Case "eventsource"
                    ' Both "extern" and "external" mean 1; unknown words leave Eventsource
                    ' unchanged.
                    Select Case Zerlegt(1)
                        Case "timer" : Eventsource = 0
                        Case "extern" : Eventsource = 1
                        Case "external" : Eventsource = 1
                        Case "none" : Eventsource = 2
                    End Select
                Case "number_of_loops" : NumberOfLoops = Integer.Parse(Zerlegt(1))
                Case "control_long_delays_for_stop" : Faststop = (Zerlegt(1) = "yes")
                Case "priority" : PrioritaetHi = (Zerlegt(1) = "high")
                Case "priority_low_level" : PrioritaetLowLevel = Integer.Parse(Zerlegt(1))
                Case "version" : Version = Integer.Parse(Zerlegt(1))
                Case "optimize" : Optimize = (Zerlegt(1) = "yes")
                Case "optimize_level" : Opt_Level = Integer.Parse(Zerlegt(1))
                Case "stacksize" : Stacksize = Integer.Parse(Zerlegt(1))
                Case "bookmarks"
                    Dim Texte() As String = Zerlegt(1).Split(",")
                    For Each T As String In Texte
                        Bookmarks.Add(Integer.Parse(T))
                    Next
                Case "foldings"
                    Dim Texte() As String = Zerlegt(1).Split(",")
                    For Each T As String In Texte
                        Foldings.Add(Integer.Parse(T))
                    Next
            End Select
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Pads the key to 30 characters before " = ", so every apostrophe header entry lines up; the
    ''' reader trims the padding away.
    ''' </summary>
    Private Sub Schreibe_Einstellung(ByVal Sr As StreamWriter, ByVal Einstellung As String, ByVal Wert As String)
        Sr.WriteLine("' " & Einstellung.PadRight(30) & " = " & Wert)
    End Sub

    ''' <summary>
    ''' Joins bookmark line numbers with commas and starts a new Bookmarks line once the text passes
    ''' 200 characters, so long lists spread over several header lines that the reader appends
    ''' together.
    ''' </summary>
    Private Sub Markierungen_Schreiben(ByVal SR As StreamWriter)
        Dim Bookmarks As String = ""
        For Each B As QWhale.Editor.TextSource.BookMark In EditorFenster.SyntaxEdit.Source.BookMarks
            If Bookmarks <> "" Then Bookmarks += ","
            Bookmarks += B.Line.ToString
            'Nach mehr als 200 Zeichen initiieren wir eine neue Zeile (mehr als 218 Zeichen sind in ADbasic bekannt)
            If Bookmarks.Length > 200 Then
                Schreibe_Einstellung(SR, "Bookmarks", Bookmarks)
                Bookmarks = ""
            End If
        Next

        'einstellungen in die Datei schreiben, nur so, wie es ADbasic kennt.
        If Bookmarks <> "" Then
            Schreibe_Einstellung(SR, "Bookmarks", Bookmarks)
        End If
    End Sub

    ''' <summary>
    ''' Collects only collapsed outline ranges and writes their start lines one-based (StartPoint.Y
    ''' + 1), which Setze_Foldings converts back; the same 200-character split applies.
    ''' </summary>
    Private Sub Folding_Schreiben(ByVal SR As System.IO.StreamWriter)
        Dim Foldings As String = ""
        Dim Ranges As New List(Of QWhale.Common.IRange)
        EditorFenster.SyntaxEdit.Outlining.GetOutlineRanges(Ranges)

        For Each Range As QWhale.Syntax.OutlineRange In Ranges
            If Range.Visible = False Then
                If Foldings <> "" Then Foldings += ","
                Foldings += (Range.StartPoint.Y + 1).ToString
                'Nach mehr als 200 Zeichen initiieren wir eine neue Zeile (mehr als 218 Zeichen sind in ADbasic bekannt)
                If Foldings.Length > 200 Then
                    Schreibe_Einstellung(SR, "Foldings", Foldings)
                    Foldings = ""
                End If
            End If
        Next

        'einstellungen in die Datei schreiben, nur so, wie es ADbasic kennt.
        If Foldings <> "" Then
            Schreibe_Einstellung(SR, "Foldings", Foldings)
        End If
    End Sub

    ''' <summary>
    ''' The header always begins with the version line and, through Finally, ends with bookmarks,
    ''' foldings and the end marker even if writing a setting fails. INC files get no settings, LIB
    ''' files only optimizing, stack size and the Lib_File flag, and all other types the full
    ''' process set. Keys are written in mixed case and matched lower-cased on reading.
    ''' </summary>
    Public Sub Einstellungen_Schreiben_ADbasic5Format(ByVal SR As StreamWriter, ByVal DateiTyp As ClassDateiInfo.eDateityp)
        SR.WriteLine("'<ADbasic Header, Headerversion " & HeaderVersion.ToString("000") & "." & HeaderKompatibilitaetsVersion.ToString("000") & ">")
        Try
            Select Case DateiTyp
                Case eDateityp.INC
                Case eDateityp.LIB
                    If Optimize Then
                        Schreibe_Einstellung(SR, "Optimize", "Yes")
                        Schreibe_Einstellung(SR, "Optimize_Level", Opt_Level.ToString)
                    Else
                        Schreibe_Einstellung(SR, "Optimize", "No")
                    End If
                    Schreibe_Einstellung(SR, "Stacksize", Stacksize.ToString)
                    Schreibe_Einstellung(SR, "Lib_File", "Yes")
                Case Else
                    Schreibe_Einstellung(SR, "Process_Number", Processnumber.ToString)
                    Schreibe_Einstellung(SR, "Initial_Processdelay", Delay.ToString)
                    Dim S As String = "Timer"
                    Select Case Eventsource
                        Case 0 : S = "Timer"
                        Case 1 : S = "External"
                        Case 2 : S = "None"
                    End Select
                    Schreibe_Einstellung(SR, "Eventsource", S)
                    ' Zero loops is left out; when the key is missing on reading, NumberOfLoops
                    ' keeps its current value.
                    If NumberOfLoops <> 0 Then
                        Schreibe_Einstellung(SR, "Number_of_Loops", NumberOfLoops.ToString)
                    End If
                    Schreibe_Einstellung(SR, "Control_long_Delays_for_Stop", If(Faststop, "Yes", "No"))
                    If PrioritaetHi = True Then
                        Schreibe_Einstellung(SR, "Priority", "High")
                    Else
                        Schreibe_Einstellung(SR, "Priority", "Low")
                        Schreibe_Einstellung(SR, "Priority_Low_Level", PrioritaetLowLevel.ToString)
                    End If
                    Schreibe_Einstellung(SR, "Version", Version.ToString)
                    Schreibe_Einstellung(SR, "ADbasic_Version", GetIDEVersion())

                    If Optimize Then
                        Schreibe_Einstellung(SR, "Optimize", "Yes")
                        Schreibe_Einstellung(SR, "Optimize_Level", Opt_Level.ToString)
                    Else
                        Schreibe_Einstellung(SR, "Optimize", "No")
                    End If
                    Schreibe_Einstellung(SR, "Stacksize", Stacksize.ToString)
                    Try
                        ' Informational only: the reader has no case for this key, and a failure
                        ' to read the machine or user name simply omits the line.
                        Schreibe_Einstellung(SR, "Info_Last_Save", My.Computer.Name + "  " + My.User.Name)
                    Catch ex As Exception
                    End Try
            End Select
        Finally
            Markierungen_Schreiben(SR)
            Folding_Schreiben(SR)
            SR.WriteLine("'<Header End>")
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Records the write time first, then takes the type from the extension; other extensions keep
    ''' the current type. The first character decides the format: an asterisk starts the old header,
    ''' an apostrophe a possible new header, anything else means no header. With NurHeader only the
    ''' settings are read and the editor text is left alone.
    ''' </summary>
    Public Sub Datei_Laden(ByVal Dateiname As String, ByVal NurHeader As Boolean)
        letzteSpeicherZeit_derDatei_ermitteln(Dateiname)
        AnzahlHeaderZeilen = 0
        Dim Reader As New System.IO.StreamReader(Dateiname, Encoding, True)
        Select Case System.IO.Path.GetExtension(Dateiname).ToUpper
            Case ".BAS"
                DateiTyp = eDateityp.BAS
            Case ".INC"
                DateiTyp = eDateityp.INC
        End Select
        Dim Foldings As New List(Of Integer)
        Try
            Dim Zeile As String
            Dim pos As Long = Reader.BaseStream.Position
            If Reader.Peek = Asc("*"c) Then
                ' The first asterisk line is consumed without scanning; later lines starting with
                ' "*" are scanned until the delimiter line, a line not starting with "*", or end
                ' of file, leaving the reader at the first code line for LoadStream.
                Zeile = Reader.ReadLine
                AnzahlHeaderZeilen += 1
                Do
                    If Reader.Peek <> Asc("*"c) Then Exit Do
                    Zeile = Reader.ReadLine
                    AnzahlHeaderZeilen += 1
                    ScanneEinstellungen_ADbasic4Format(Zeile)
                    If Zeile = HeaderString Then Exit Do
                Loop Until Reader.EndOfStream = True
                If NurHeader = False Then EditorFenster.SyntaxEdit.LoadStream(Reader)
                ' A BAS file with an asterisk header is switched to ADbasic4, so its type records
                ' the header style.
                If DateiTyp = eDateityp.BAS Then DateiTyp = eDateityp.ADbasic4
            ElseIf Reader.Peek = Asc("'"c) Then
                Dim Bookmarks As New List(Of Integer)
                ' Header lines are lower-cased, so the key matching in
                ' ScanneEinstellungen_ADbasic5Format and the end-marker check ignore case.
                Zeile = Reader.ReadLine.ToLower
                AnzahlHeaderZeilen += 1

                Dim Text As String = "<ADbasic Header, Headerversion".ToLower
                ' INC files match a shorter text. A match must start after index 0, which the
                ' leading apostrophe allows for a real header: in "'<adbasic header, headerversion
                ' 001.001>" the text is found at index 1.
                If DateiTyp = eDateityp.INC Then Text = "basic Header, Headerversion".ToLower
                Dim Startpos As Integer = (Zeile.ToLower.IndexOf(Text.ToLower))
                If Startpos > 0 Then
                    Dim Versionstext As String = Zeile.Substring(Startpos + Text.Length)
                    Versionstext = Versionstext.Replace(">", "").Trim
                    Dim Zerlegt() As String = Versionstext.Split(".")
                    If Zerlegt.GetLength(0) = 2 Then
                        If Integer.Parse(Zerlegt(0)) <> HeaderVersion Then
                        End If
                    End If
                    Do
                        If Reader.Peek <> Asc("'"c) Then Exit Do
                        Zeile = Reader.ReadLine.ToLower
                        AnzahlHeaderZeilen += 1
                        ScanneEinstellungen_ADbasic5Format(Zeile, Bookmarks, Foldings)
                        If Zeile = "'<Header End>".ToLower Then Exit Do
                    Loop Until Reader.EndOfStream = True
                Else
                    ' The first line was already consumed as a candidate header, so the file is
                    ' reopened to load it in full as plain code.
                    Reader.Close()
                    Reader = New System.IO.StreamReader(Dateiname, Encoding)
                End If

                If NurHeader = False Then
                    EditorFenster.SyntaxEdit.LoadStream(Reader)
                    ' Bookmarks are set only after the text is loaded, since Setze_Bookmarks
                    ' checks them against the line count.
                    Setze_Bookmarks(Bookmarks)
                End If
            Else
                If NurHeader = False Then EditorFenster.SyntaxEdit.LoadStream(Reader)
            End If
        Finally
            ' Closing in Finally releases the file even when loading throws.
            Reader.Close()
            Reader.Dispose()
            If NurHeader = False Then
                ' Each tab is replaced by as many spaces as the editor's first tab stop, e.g. a
                ' tab stop of 4 turns each tab into four spaces; foldings are applied only after
                ' this replacement.
                Dim s As New String(" "c, EditorFenster.SyntaxEdit.Lines.TabStops(0))
                EditorFenster.SyntaxEdit.Source.Text = EditorFenster.SyntaxEdit.Source.Text.Replace(ControlChars.Tab, s)
                If Foldings.Count > 0 Then Setze_Foldings(Foldings)
            End If
            ' Reading the settings went through the property setters, which set Geaendert;
            ' clearing it here, together with the editor's Modified flag, makes a freshly loaded
            ' file appear unchanged.
            Geaendert = False
        End Try
    End Sub

    ''' <summary>
    ''' Returns False only when an existing target is read-only. Otherwise, after an optional
    ''' backup, it writes the header in the style given by DateiTyp and then the editor text, and
    ''' adopts that type. When Modified_zuruecksetzen is set, it also clears the dirty flag and
    ''' records the new write time. I/O errors are not caught here and reach the caller.
    ''' </summary>
    Public Function Datei_SpeichernAls(ByVal Dateiname As String, ByVal DateiTyp As eDateityp, Optional ByVal Modified_zuruecksetzen As Boolean = True) As Boolean
        If FileExists(Dateiname) Then
            Dim FileInfo As New System.IO.FileInfo(Dateiname)

            If (FileInfo.Attributes And FileAttributes.ReadOnly) > 0 Then
                Fehlermeldung(eFehlermeldung.Datei_ist_Schreibgeschuetzt, Dateiname)
                Return False
            End If

            If FSettings.CreateBAKFiles = True Then
                ' The backup replaces the extension, e.g. "x.bas" gives "x.BAK"; an older backup
                ' is deleted first because File.Copy does not overwrite.
                Dim BAKFileName As String = System.IO.Path.ChangeExtension(Dateiname, ".BAK")
                System.IO.File.Delete(BAKFileName)
                System.IO.File.Copy(Dateiname, BAKFileName)
            End If
        End If


        ' ADbasic4 keeps the asterisk layout of delimiter, settings, delimiter, then code, which
        ' is what Datei_Laden expects.
        If DateiTyp = eDateityp.ADbasic4 Then
            Dim Writer As New System.IO.StreamWriter(Dateiname, False, Me.Encoding)
            Try
                Writer.WriteLine(HeaderString)
                Einstellungen_Schreiben_ADbasic4Format(Writer)
                Writer.WriteLine(HeaderString)
                EditorFenster.SyntaxEdit.SaveStream(Writer)
                If Modified_zuruecksetzen = True Then EditorFenster.DateiInfo.Geaendert = False
            Finally
                Writer.Close()
            End Try
        Else
            Dim Writer As New System.IO.StreamWriter(Dateiname, False, Me.Encoding)
            Try
                Einstellungen_Schreiben_ADbasic5Format(Writer, DateiTyp)
                EditorFenster.SyntaxEdit.SaveStream(Writer)
                If Modified_zuruecksetzen = True Then EditorFenster.DateiInfo.Geaendert = False
            Finally
                Writer.Close()
            End Try
        End If
        ' Set after writing; if the type differs, DateiTyp_hat_sich_Geaendert is raised.
        Me.DateiTyp = DateiTyp
        If Modified_zuruecksetzen = True Then
            ' Recorded after the writer is closed, so the time matches the finished file and
            ' Hat_sich_die_Quelldatei_geaendert does not report this save as an outside change.
            letzteSpeicherZeit_derDatei_ermitteln(Dateiname)
        End If
        Return True
    End Function

    ''' <summary>
    ''' Makes every status item visible and hides the stack size, then adjusts by type. Process
    ''' files show event source, delay, process number, priority (red for high, blue for low) and
    ''' optimize level, with stack size only on T12. INC files hide the strip, and LIB files show
    ''' only the optimize items.
    ''' </summary>
    Public Sub StatusBar_Aktualisieren()
        With EditorFenster
            For Each I As ToolStripItem In EditorFenster.StatusStrip.Items
                I.Visible = True
            Next
            .TSLStacksize.Visible = False
            .TSLStacksizeWert.Visible = False
            Select Case Me.DateiTyp
                Case eDateityp.ADbasic4, eDateityp.BAS
                    Select Case Eventsource
                        Case 0 : .TSLEvent.Text = "Timer" : .TSLEvent.Image = .IL.Images(3)
                        Case 1 : .TSLEvent.Text = "External" : .TSLEvent.Image = .IL.Images(4)
                        Case 2 : .TSLEvent.Text = "None" : .TSLEvent.Image = Nothing
                    End Select
                    .TSLInitialDelay.Text = Delay.ToString
                    .TSLProcess.Text = Processnumber.ToString

                    .TSLPrioritaet.Text = If(PrioritaetHi = True, "High", "Low")
                    .TSLPrioritaet.ForeColor = If(PrioritaetHi = True, Color.Red, Color.Blue)

                    If istT12() Then
                        .TSLStacksize.Visible = True
                        .TSLStacksizeWert.Visible = True
                        .TSLStacksizeWert.Text = Stacksize.ToString
                    End If
                    .TSLOptimize.Text = If(Optimize, Opt_LevelToString(True), "No")
                    .StatusStrip.Visible = True
                Case eDateityp.INC
                    .StatusStrip.Visible = False
                Case ClassDateiInfo.eDateityp.LIB
                    For Each I As ToolStripItem In EditorFenster.StatusStrip.Items
                        I.Visible = False
                    Next

                    .TSLOptimize.Visible = True
                    .TSSLOptimize.Visible = True
                    .TSLOptimize.Text = If(Optimize, Opt_LevelToString(False), "Off")
                    .StatusStrip.Visible = True
            End Select
        End With
    End Sub
    ''' <summary>
    ''' Gibt den Dateinamen einschließlich des ggfs. vorhandenen Pfades zurück
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DateiNameMitPfad() As String
        Dim Result As String = ""
        ' An empty path gives just the file name. "C:\Prog" and "a.bas" give "C:\Prog\a.bas"
        ' (with this system's separator).
        If Pfad <> "" Then Result = Pfad + IO.Path.DirectorySeparatorChar
        Result += Dateiname
        Return Result
    End Function
End Class
End Namespace
