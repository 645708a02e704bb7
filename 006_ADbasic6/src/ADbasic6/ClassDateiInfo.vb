' Keeps the settings that belong to one source file open in an editor window: path, name and file
' type, process options (number, delay, event source with external trigger values, priority,
' loops, version, optimisation, stack size), and a modified flag. Datei_Laden picks the header
' format from the first character of the file: '*' lines go through
' ScanneEinstellungen_ADbasic4Format, apostrophe lines through ScanneEinstellungen_ADbasic5Format
' together with bookmarks and foldings, and the rest of the stream is loaded into the editor.
' Datei_SpeichernAls writes the apostrophe format followed by the editor text. Most property
' setters set Geaendert on a real change, which refreshes the window's tab text. The write time
' recorded on load and save lets Hat_sich_die_Quelldatei_geaendert detect outside changes.
Imports ADbasic6.ModulGlobal
Imports System.IO
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.TextSource
Imports QWhale.Syntax
Imports DWORD = System.UInt64

Namespace ADbasic6
Public Class ClassDateiInfo
    ''' <summary>
    ''' Holds the bare file name; DateiNameMitPfad joins it with Pfad when the full path is needed.
    ''' </summary>
    Private _Dateiname As String = ""
    Public _Pfad As String = ""
    ''' <summary>
    ''' Reset to zero by Datei_Laden, then counts every line the header loop consumes, including the
    ''' first line and the terminating line.
    ''' </summary>
    Public AnzahlHeaderZeilen As Integer = 0     'Ermittelt, wieviele zeilen der Headerverbrauchen
    Private pDateityp As eDateityp = eDateityp.BAS
    Private EditorFenster As FEditorFenster
    ''' <summary>
    ''' A star-format header line exactly equal to this ends the header loop in Datei_Laden; the
    ''' apostrophe branch there uses a local variable of the same name instead.
    ''' </summary>
    Private Const HeaderString As String = "****************************************"

    Public Const HeaderVersion As Integer = 1               'Kennzeichnet die Schreibweise des Headers in der Datei
    Public Const HeaderKompatibilitaetsVersion As Integer = 1
    ''' <summary>
    ''' Local part of the modified state; the Geaendert getter ORs it with the editor's own Modified
    ''' flag.
    ''' </summary>
    Private pGeaendert As Boolean = False
    ''' <summary>
    ''' Holds a UTC time because both the recording and the comparison use GetLastWriteTimeUtc; it
    ''' stays at the default Date value until the first successful load or save.
    ''' </summary>
    Private letzteSpeicherZeit As Date  ' Ermittelt die Zeit, an der zuletzt die Datei geändert wurde.
    ''' <summary>
    ''' Single-byte Latin-1 is used both for reading and for writing, so text outside that character
    ''' set cannot be saved as itself.
    ''' </summary>
    Private Encoding As System.Text.Encoding = Text.Encoding.GetEncoding("iso8859-1")

#Region "Geaendert Property"
    ''' <summary>
    ''' Reports a change when either the local flag or the editor's Modified flag is set; without a
    ''' window only the local flag counts.
    ''' </summary>
    Public Property Geaendert() As Boolean
        Get
            ' Wenn Fensterinformation vorhanden, nicht das Sourcefile abfragen, da man sonst 2x speichern muss.
            If EditorFenster IsNot Nothing Then Return pGeaendert Or EditorFenster.SyntaxEdit.Modified

            ' Sonst nur lokales Flag auswerten, denn es gibt keine weiteren Quellen.
            Return pGeaendert
        End Get
        Set(ByVal Value As Boolean)
            ' Compares against the combined getter rather than the field. Setting True while the
            ' editor is already modified therefore changes nothing, and setting False while only
            ' the editor is modified still clears it.
            If Geaendert <> Value Then
                pGeaendert = Value
                If EditorFenster IsNot Nothing Then
                    ' Only a reset is pushed to the editor; a True value is carried by the local
                    ' flag alone.
                    If Value = False Then EditorFenster.SyntaxEdit.Modified = False
                    Call EditorFenster.ReitertextEintragen()
                End If
            End If
        End Set
    End Property
#End Region
    ''' <summary>
    ''' Returns True only when Pfad is set, the file exists and its UTC write time differs from the
    ''' time stored at the last load or save. A missing file or a failing query yields False. If no
    ''' time was ever recorded, any existing file reports as changed.
    ''' </summary>
    Public Function Hat_sich_die_Quelldatei_geaendert() As Boolean
        If Pfad = "" Then Return False
        Dim Dateiname As String = DateiNameMitPfad()
        If FileExists(Dateiname) Then
            Dim DateiNeu As Date
            Try
                DateiNeu = System.IO.File.GetLastWriteTimeUtc(Dateiname)
                Return DateiNeu <> letzteSpeicherZeit
            Catch ex As Exception
                Return False
            End Try
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Failures are swallowed, so the previously stored time is kept.
    ''' </summary>
    Private Sub letzteSpeicherZeit_derDatei_ermitteln(ByVal Dateiname As String)
        Try

            letzteSpeicherZeit = System.IO.File.GetLastWriteTimeUtc(Dateiname)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Raised by the DateiTyp setter only on an actual change; the sender is Nothing when the
    ''' parameterless constructor was used.
    ''' </summary>
    Public Event DateiTyp_hat_sich_Geaendert(Sender As FEditorFenster, Dateityp As eDateityp)

#Region "Pfad, DateiName, Dateityp"
    ''' <summary>
    ''' A Nothing value is ignored. Any other value is also passed on to the window's parser, so the
    ''' setter needs EditorFenster to be set.
    ''' </summary>
    Public Property Pfad() As String
        Get
            Return _Pfad
        End Get
        Set(ByVal Value As String)
            If Value IsNot Nothing Then
                _Pfad = Value
                EditorFenster.Parser.Pfad = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unlike Pfad, there is no Nothing check here; the value goes straight to the window's parser,
    ''' which also needs EditorFenster.
    ''' </summary>
    Public Property Dateiname() As String
        Get
            Return _Dateiname
        End Get
        Set(ByVal Value As String)
            _Dateiname = Value

            EditorFenster.Parser.Filename = Value
        End Set
    End Property
    ''' <summary>
    ''' The status bar is filled with the default settings at construction. Later property changes
    ''' do not refresh it, so StatusBar_Aktualisieren has to be called again after loading.
    ''' </summary>
    Sub New(ByVal EditorFenster As FEditorFenster)
        If EditorFenster IsNot Nothing Then
            Me.EditorFenster = EditorFenster
            StatusBar_Aktualisieren()
        End If
    End Sub
    Public Enum eDateityp
        BAS = 0
        INC = 1
        [LIB] = 2
        Unbekannt = 3
    End Enum
    Public Property DateiTyp() As eDateityp
        Get
                Return pDateityp
            End Get
            Set(Value As eDateityp)
                If pDateityp <> Value Then
                    pDateityp = Value
                    RaiseEvent DateiTyp_hat_sich_Geaendert(EditorFenster, Value)
                End If
            End Set
        End Property
#End Region


    ''' <summary>
    ''' Leaves EditorFenster as Nothing. Geaendert still works, but the Pfad and Dateiname setters,
    ''' loading, saving, bookmarks and the status bar all dereference the window.
    ''' </summary>
    Public Sub New()
    End Sub
    Private pProcessnumber As Integer = 1
    ''' <summary>
    ''' Prefix searched for at position 0 of a star header line: "*&lt;Tab&gt; Prozeßnummer = 3"
    ''' yields 3 after the prefix is removed and the rest is trimmed.
    ''' </summary>
    Private ProcessnumberText As String = String.Concat("*", ControlChars.Tab, " Prozeßnummer =")
    ''' <summary>
    ''' Any integer is accepted without a range check.
    ''' </summary>
    Public Property Processnumber() As Integer
        Get
            Return pProcessnumber
        End Get
        Set(ByVal Value As Integer)
            If pProcessnumber <> Value Then
                pProcessnumber = Value
                Geaendert = True
            End If
        End Set
    End Property
    Private pDelay As Integer = 1000
    Private DelayText As String = String.Concat("*", ControlChars.Tab, " Delay =")
    Public Property Delay() As Integer
        Get
            Return pDelay
        End Get
        Set(ByVal Value As Integer)
            ' Zero and negative values are ignored silently: a header value of 0 keeps the
            ' previous delay, 1000 by default.
            If Value > 0 AndAlso pDelay <> Value Then
                pDelay = Value
                Geaendert = True
            End If
        End Set
    End Property
    Private pEventsource As Integer = 0
    Private EventsourceText As String = String.Concat("*", ControlChars.Tab, " Eventsource =")
    Public Property Eventsource() As Integer
        Get
            Return pEventsource
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are turned into 0 rather than rejected, e.g. 7 becomes 0. The
            ' header readers map 0 Timer, 1 External, 2 None and 3 Master.
            If Value < 0 Or Value > 3 Then Value = 0
            If pEventsource <> Value Then
                pEventsource = Value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Defaults to &amp;H100 = 256. The Hex flag travels with the value into ParseHexDezZahl and
    ''' HexDezNachText. The Text field is the key used inside the star-format Eventsource line.
    ''' </summary>
    Private pTiCoSource As Integer = &H100
    Public TiCoSourceHex As Boolean = True
    Public TiCoSourceText As String = "Source"
    Public Property TiCoSource() As Integer
        Get
            Return pTiCoSource
        End Get
        Set(ByVal Value As Integer)
            If pTiCoSource <> Value Then
                pTiCoSource = Value
                Geaendert = True
            End If
        End Set
    End Property
    Private pTiCoMask As Integer = 1
    Public TiCoMaskHex As Boolean = True
    Public TiCoMaskText As String = "Mask"
    Public Property TiCoMask() As Integer
        Get
            Return pTiCoMask
        End Get
        Set(ByVal Value As Integer)
            If pTiCoMask <> Value Then
                pTiCoMask = Value
                Geaendert = True
            End If
        End Set
    End Property

    Private pTiCoValue As Integer = 0
    Public TiCoValueHex As Boolean = False
    Public TiCoValueText As String = "Value"
    Public Property TiCoValue() As Integer
        Get
            Return pTiCoValue
        End Get
        Set(ByVal Value As Integer)
            If pTiCoValue <> Value Then
                pTiCoValue = Value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' The combined members equal the sums of the single ones: 3 = less 1 + equal 2, and 6 = equal
    ''' 2 + greater 4. The apostrophe header stores the member name; the star header stores the
    ''' number.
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
    Public TiCoOperationText As String = "Option"
    Public Property TiCoOperation() As eTiCoOperation
        Get
            Return pTiCoOperation
        End Get
        Set(ByVal Value As eTiCoOperation)
            If pTiCoOperation <> Value Then
                pTiCoOperation = Value
                Geaendert = True
            End If
        End Set
    End Property

    Private pNumberOfLoops As Integer = 0
    Private NumberOfLoopsText As String = String.Concat("*", ControlChars.Tab, " Number of Loops =")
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
    ''' <summary>
    ''' In the star format "0" means high priority, while low priority is written as "1", a tab and
    ''' "Level n".
    ''' </summary>
    Private PrioritaetHiText As String = String.Concat("*", ControlChars.Tab, " Priorität =")
    Public Property PrioritaetHi() As Boolean
        Get
            Return pPrioritaetHi
        End Get
        Set(ByVal Value As Boolean)
            If pPrioritaetHi <> Value Then
                pPrioritaetHi = Value
                Geaendert = True
            End If
        End Set
    End Property
    Private pPrioritaetLowLevel As Integer = 1
    Private PrioritaetLowLevelText As String = "Level "
    Public Property PrioritaetLowLevel() As Integer
        Get
            Return pPrioritaetLowLevel
        End Get
        Set(ByVal Value As Integer)
            If pPrioritaetLowLevel <> Value Then
                pPrioritaetLowLevel = Value
                Geaendert = True
            End If
        End Set
    End Property

    Private pVersion As Integer = 1
    Private VersionText As String = String.Concat("*", ControlChars.Tab, " Version =")
    Public Property Version() As Integer
        Get
            Return pVersion
        End Get
        Set(ByVal Value As Integer)
            If pVersion <> Value Then
                pVersion = Value
                Geaendert = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Written to the header only for LIB files.
    ''' </summary>
    Private pStacksize As Integer = 1000
    Private StacksizeText As String = String.Concat("*", ControlChars.Tab, " Stacksize =")
    Public Property Stacksize() As Integer
        Get
            Return pStacksize
        End Get
        Set(ByVal Value As Integer)
            If pStacksize <> Value Then
                pStacksize = Value
                Geaendert = True
            End If
        End Set
    End Property


    Private pFaststop As Boolean = False
    Private FaststopText As String = String.Concat("*", ControlChars.Tab, " FastStop =")
    Public Property Faststop() As Boolean
        Get
            Return pFaststop
        End Get
        Set(ByVal Value As Boolean)
            If pFaststop <> Value Then
                pFaststop = Value
                Geaendert = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filled only from the star header key AdbasicVersion. The apostrophe writer emits
    ''' TiCoBasic_Version from GetIDEVersion instead, and its reader has no case for that key.
    ''' </summary>
    Public IDEVersion As String = ""
    Private ADBasicVersionText As String = "*" & ControlChars.Tab & " AdbasicVersion ="

    ''' <summary>
    ''' Kept as the raw text from the star header, without parsing.
    ''' </summary>
    Public ATSRAM As String = "0"
    Private ATSRAMText As String = "*" & ControlChars.Tab & " ATSRAM ="

    ''' <summary>
    ''' Optimize and the level are separate settings. The star reader derives Optimize from the
    ''' level, while the apostrophe format stores both keys.
    ''' </summary>
    Private pOptimize As Boolean = True
    Private pOpt_Level As Integer = 1
    Private Opt_LevelText As String = "*" & ControlChars.Tab & " OPT_LEVEL ="
    Private pSaveCompil As Boolean = False
    Private SaveCompilText As String = "*" & ControlChars.Tab & " SAVECOMPIL ="

    Property Optimize() As Boolean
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
    ''' <summary>
    ''' The allowed range depends on istT12() at the time the value is set: 0..5 for T12 and 0..2
    ''' otherwise. Any value outside it becomes 1, e.g. 4 on a non-T12 target becomes 1.
    ''' </summary>
    Property Opt_Level() As Integer
        Get
            Return pOpt_Level
        End Get
        Set(ByVal Value As Integer)
            If istT12() Then
                If Value < 0 Or Value > 5 Then Value = 1
            Else
                If Value < 0 Or Value > 2 Then Value = 1
            End If
            If pOpt_Level <> Value Then
                pOpt_Level = Value
                Geaendert = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' For T12, 4 maps to "fast", 5 to "size", and other levels map to the number, prefixed "Level
    ''' " on request; level 2 with MitLevelText gives "Level 2". On other targets 4 and 5 give
    ''' "invalid" (possible if the target changed after the level was set), and MitLevelText is
    ''' ignored.
    ''' </summary>
    Function Opt_LevelToString(Optional ByVal MitLevelText As Boolean = False) As String
        If istT12() Then
            Select Case Opt_Level
                Case 4
                    Return "fast"
                Case 5
                    Return "size"
                Case Else
                    If MitLevelText = False Then
                        Return Opt_Level.ToString
                    Else
                        Return "Level " & Opt_Level.ToString
                    End If
            End Select
        Else
            Select Case Opt_Level
                Case 4
                    Return "invalid"
                Case 5
                    Return "invalid"
                Case Else
                    Return Opt_Level.ToString
            End Select
        End If
    End Function
    ''' <summary>
    ''' Reverses "fast" and "size"; any other text must be a plain integer. "Level 2" makes
    ''' Int32.Parse throw a FormatException, and Nothing throws before the Select.
    ''' </summary>
    Function StringToOpt_Level(Text As String) As Integer
        Select Case Text.Trim
            Case "fast"
                Return 4
            Case "size"
                Return 5
            Case Else
                Return Int32.Parse(Text.Trim)
        End Select
    End Function

    Property SaveCompil() As Boolean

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
#Region "Lesen der Header"
    ''' <summary>
    ''' Matches only when Text starts at index 0. On a match, Wert receives the rest of the line,
    ''' trimmed, so the space the writers put after the prefix disappears.
    ''' </summary>
    Private Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As String) As Boolean
        If Zeile.IndexOf(Text) = 0 Then
            Zeile = Zeile.Remove(0, Text.Length)
            Wert = Zeile.Trim
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' If the text after the prefix is not an integer, returns False and leaves Wert unchanged. The
    ''' caller then goes on testing the remaining prefixes, none of which match that line.
    ''' </summary>
    Private Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Integer) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, Text, s) Then
            Try
                Wert = Int32.Parse(s.Trim)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' After the prefix the value is either a bare number ("0") or five tab-separated fields, e.g.
    ''' "1&lt;Tab&gt;Source=256&lt;Tab&gt;Mask=1&lt;Tab&gt;Value=0&lt;Tab&gt;Option=1". Field 0 is
    ''' the event source; a field is skipped when its key does not match. With any other field
    ''' count, only field 0 is used.
    ''' </summary>
    Private Function ScanADb4EventSource(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Integer) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, Text, s) Then
            Try
                Dim split As String() = s.Split(ControlChars.Tab)
                If split.GetLength(0) = 5 Then
                    Wert = Int32.Parse(split(0))
                    If split(1).IndexOf(TiCoSourceText & "=") = 0 Then
                        ' Parsed as decimal here, whatever the Hex flags say. If a later field
                        ' fails to parse, values set from earlier fields remain.
                        TiCoSource = Int32.Parse(split(1).Remove(0, (TiCoSourceText & "=").Length))
                    End If
                    If split(2).IndexOf(TiCoMaskText & "=") = 0 Then
                        TiCoMask = Int32.Parse(split(2).Remove(0, (TiCoMaskText & "=").Length))
                    End If
                    If split(3).IndexOf(TiCoValueText & "=") = 0 Then
                        TiCoValue = Int32.Parse(split(3).Remove(0, (TiCoValueText & "=").Length))
                    End If
                    If split(4).IndexOf(TiCoOperationText & "=") = 0 Then
                        Dim sop As String = split(4).Remove(0, (TiCoOperationText & "=").Length)

                        ' The integer is converted to eTiCoOperation without checking that it
                        ' names a member.
                        TiCoOperation = Int32.Parse(sop)
                    End If
                End If
                Wert = Int32.Parse(split(0).Trim)
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Only an exact "1" gives True. Any other text, "yes" included, gives False but still counts
    ''' as a match.
    ''' </summary>
    Private Function ScanADb4(ByVal Zeile As String, ByVal Text As String, ByRef Wert As Boolean) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, Text, s) Then

            Try
                Wert = s.Trim = "1"
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' If "Level " appears after the prefix, everything up to and including it is removed:
    ''' "1&lt;Tab&gt;Level 3" has i = 2, removing 2 + 6 = 8 characters leaves "3", so the level is 3
    ''' and the priority low. Without it, "0" means high and anything else low.
    ''' </summary>
    Private Function ScanPrioADb4(ByVal Zeile As String) As Boolean
        Dim s As String = ""
        If ScanADb4(Zeile, PrioritaetHiText, s) Then
            Try
                Dim i As Integer = s.IndexOf(PrioritaetLowLevelText)
                If i >= 0 Then
                    s = s.Remove(0, PrioritaetLowLevelText.Length + i)
                    PrioritaetLowLevel = Int32.Parse(s.Trim)
                    PrioritaetHi = False
                Else
                    PrioritaetHi = s.Trim = "0"
                End If
            Catch ex As Exception
                Return False
            End Try
            Return True
        End If
        Return False
    End Function
#End Region
#Region "Schreiben der Header"
    ''' <summary>
    ''' Each writer puts a space between prefix and value; ScanADb4 trims it away again on reading.
    ''' </summary>
    Private Sub SchreibeADb4(ByVal SR As StreamWriter, ByVal Text As String, ByRef Wert As Integer)
        SR.WriteLine(Text & " " & Wert.ToString)
    End Sub
    Private Sub SchreibeADb4(ByVal SR As StreamWriter, ByVal Text As String, ByRef Wert As String)
        SR.WriteLine(Text & " " & Wert)
    End Sub
    Private Sub SchreibeADb4(ByVal SR As StreamWriter, ByVal Text As String, ByRef Wert As Boolean)
        ' Writes "1"/"0", matching the reader's check for "1".
        SR.WriteLine(Text & " " & If(Wert, "1", "0").ToString)
    End Sub
    ''' <summary>
    ''' Mirrors ScanPrioADb4: "0" for high, otherwise "1", a tab and "Level n".
    ''' </summary>
    Private Sub SchreibePrioADb4(ByVal SR As StreamWriter)
        If PrioritaetHi Then
            SR.WriteLine(PrioritaetHiText & " 0")
        Else
            SR.WriteLine(PrioritaetHiText & " 1" & ControlChars.Tab & PrioritaetLowLevelText & PrioritaetLowLevel.ToString)
        End If
    End Sub
#End Region
#Region "Auswertung der ADbasic4Einstellungen"
    ''' <summary>
    ''' The prefixes are tried in a fixed order and the first match ends the call. Properties passed
    ''' ByRef are copied in and written back through their setters when each call returns. Their
    ''' setters ignore unchanged values, so a line that does not match leaves nothing marked. Any
    ''' exception ends processing of the line quietly.
    ''' </summary>
    Public Sub ScanneEinstellungen_ADbasic4Format(ByVal Zeile As String)
        Try
            If ScanADb4(Zeile, ProcessnumberText, Processnumber) Then Exit Sub
            If ScanADb4(Zeile, DelayText, Delay) Then Exit Sub
            If ScanADb4EventSource(Zeile, EventsourceText, Eventsource) Then Exit Sub
            If ScanADb4(Zeile, NumberOfLoopsText, NumberOfLoops) Then Exit Sub
            If ScanPrioADb4(Zeile) Then Exit Sub
            If ScanADb4(Zeile, VersionText, Version) Then Exit Sub
            If ScanADb4(Zeile, FaststopText, Faststop) Then Exit Sub
            ' IDEVersion and ATSRAM are plain fields, so reading them does not set Geaendert.
            If ScanADb4(Zeile, ADBasicVersionText, IDEVersion) Then Exit Sub
            If ScanADb4(Zeile, ATSRAMText, ATSRAM) Then Exit Sub
            ' The scanned level has already passed the Opt_Level range check by the time Optimize
            ' is derived: "OPT_LEVEL = 0" gives Optimize False, and any positive level gives True.
            If ScanADb4(Zeile, Opt_LevelText, Opt_Level) Then
                Optimize = Opt_Level > 0
                Exit Sub
            End If
            If ScanADb4(Zeile, SaveCompilText, SaveCompil) Then Exit Sub
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Built from the Major, Minor and Build parts of the application's version; the revision part
    ''' is left out.
    ''' </summary>
    Function GetIDEVersion() As String
        Dim vers As System.Version = My.Application.Info.Version
        Return vers.Major.ToString & "." & vers.Minor.ToString & "." & vers.Build.ToString
    End Function
    ''' <summary>
    ''' Entries at or beyond the current line count are skipped, so this must run after the editor
    ''' text is loaded.
    ''' </summary>
    Public Sub Setze_Bookmarks(Bookmarks As List(Of Integer))
        For Each bm As Integer In Bookmarks
            If bm < EditorFenster.SyntaxEdit.Source.Lines.Count Then
                EditorFenster.SyntaxEdit.Source.BookMarks.Add(New BookMark(bm, 0, Integer.MaxValue))
            End If
        Next
    End Sub

    Public Sub Setze_Foldings(Foldings As List(Of Integer))
        Dim ol As New List(Of IRange)
        EditorFenster.SyntaxEdit.Outlining.GetOutlineRanges(ol)
        If Foldings.Count = 0 Then Exit Sub
        For Each f As Integer In Foldings
            For Each llist As OutlineRange In ol
                If DirectCast(llist, Range).StartPoint.Y = f - 1 Then
                    llist.Visible = False
                    Exit For
                ElseIf DirectCast(llist, Range).StartPoint.Y > f - 1 Then
                    Exit For
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' A settings line must start with an apostrophe and split into exactly two parts on "="; a
    ''' value containing "=" is rejected. Key and value are lowercased and trimmed, so "'
    ''' Process_Number = 3" gives key "process_number" and value "3". Unknown keys return True
    ''' without effect, and parse failures return False.
    ''' </summary>
    Function ScanneEinstellungen_ADbasic5Format(ByVal Zeile As String, Bookmarks As List(Of Integer), ByVal Foldings As List(Of Integer)) As Boolean
        Try
            If Zeile.Length < 1 Then Return False
            If Zeile(0) <> "'" Then Return False
            Zeile = Zeile.Remove(0, 1)

            Dim Inhalt() As String = Zeile.Split("=")
            If Inhalt.GetLength(0) <> 2 Then Return False
            Inhalt(0) = Inhalt(0).ToLower.Trim
            Inhalt(1) = Inhalt(1).ToLower.Trim
            Select Case Inhalt(0)
                Case "lib_file"
                    ' Only "yes" changes the type, to LIB; any other value keeps the type taken
                    ' from the file extension.
                    If Inhalt(1) = "yes" Then
                        DateiTyp = eDateityp.LIB
                    End If
                Case "process_number"
                    Processnumber = Int32.Parse(Inhalt(1))
                Case "initial_processdelay"
                    Delay = Int32.Parse(Inhalt(1))
                Case "eventsource"
                    ' An unrecognised name leaves Eventsource unchanged.
                    Select Case Inhalt(1)
                        Case "timer"
                            Eventsource = 0
                        Case "extern", "external"
                            Eventsource = 1
                        Case "none"
                            Eventsource = 2
                        Case "master"
                            Eventsource = 3
                    End Select
                Case "extern_address", "external_address"
                    TiCoSource = ParseHexDezZahl(Inhalt(1), TiCoSourceHex)
                Case "extern_mask", "external_mask"
                    TiCoMask = ParseHexDezZahl(Inhalt(1), TiCoMaskHex)
                Case "extern_value", "external_value"
                    TiCoValue = ParseHexDezZahl(Inhalt(1), TiCoValueHex)
                Case "extern_operation", "external_operation"
                    ' Enum.Parse is case-sensitive by default. The value has been lowercased, and
                    ' the member names are lowercase as written by ToString, so names round-trip.
                    ' A numeric string is also accepted.
                    TiCoOperation = [Enum].Parse(GetType(eTiCoOperation), Inhalt(1))
                Case "number_of_loops"
                    NumberOfLoops = Int32.Parse(Inhalt(1))
                Case "control_long_delays_for_stop"
                    Faststop = Inhalt(1) = "yes"
                Case "priority"
                    PrioritaetHi = Inhalt(1) = "high"
                Case "priority_low_level"
                    PrioritaetLowLevel = Int32.Parse(Inhalt(1))
                Case "version"
                    Version = Int32.Parse(Inhalt(1))
                Case "optimize"
                    Optimize = Inhalt(1) = "yes"
                Case "optimize_level"
                    Opt_Level = Int32.Parse(Inhalt(1))
                Case "stacksize"
                    Stacksize = Int32.Parse(Inhalt(1))
                ' Comma-separated line numbers are appended, so several Bookmarks lines (the
                ' writer splits long lists) add up. A bad entry throws and stops this line, but
                ' the entries added before it stay in the list.
                Case "bookmarks"
                    Dim splitBookmars As String() = Inhalt(1).Split(",")
                    For Each l As String In splitBookmars
                        Bookmarks.Add(Int32.Parse(l))

                    Next
                ' Same handling as bookmarks; the numbers are 1-based start lines of collapsed
                ' ranges.
                Case "foldings"
                    Dim splitBookmars As String() = Inhalt(1).Split(",")
                    For Each l As String In splitBookmars
                        Foldings.Add(Int32.Parse(l))

                    Next

            End Select
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

#Region "Schreiben der einstellung"
    ''' <summary>
    ''' The key is padded to 30 characters, e.g. "' Version" followed by spaces, then " = 1"; the
    ''' reader trims the padding away.
    ''' </summary>
    Private Sub Schreibe_Einstellung(ByVal Sr As StreamWriter, ByVal Einstellung As String, ByVal Wert As String)
        Sr.WriteLine("' " & Einstellung.PadRight(30) & " = " & Wert)
    End Sub
    ''' <summary>
    ''' Once the collected text grows past 200 characters it is written as its own Bookmarks line
    ''' and started again. bm.Line is written unchanged and read back as is by Setze_Bookmarks.
    ''' </summary>
    Private Sub Markierungen_Schreiben(ByVal SR As StreamWriter)
        Dim s As String = ""
        For Each bm As BookMark In EditorFenster.SyntaxEdit.Source.BookMarks
            If s <> "" Then s &= ","
            s &= bm.Line.ToString
            If s.Length > 200 Then
                Schreibe_Einstellung(SR, "Bookmarks", s)
                s = ""
            End If
        Next
        If s <> "" Then
            Schreibe_Einstellung(SR, "Bookmarks", s)
        End If
    End Sub
    Private Sub Folding_Schreiben(ByVal SR As StreamWriter)
        Dim s As String = ""
        Dim ol As New List(Of IRange)
        EditorFenster.SyntaxEdit.Outlining.GetOutlineRanges(ol)
        For Each llist As OutlineRange In ol
            If llist.Visible = False Then
                If s <> "" Then s &= ","
                ' The +1 makes the numbers 1-based; Setze_Foldings undoes it with f - 1.
                s &= (DirectCast(llist, Range).StartPoint.Y + 1)
                If s.Length > 200 Then
                    Schreibe_Einstellung(SR, "Foldings", s)
                    s = ""
                End If
            End If
        Next
        If s <> "" Then
            Schreibe_Einstellung(SR, "Foldings", s)
        End If
    End Sub
    ''' <summary>
    ''' INC files get no settings. LIB files get optimisation, stack size and the Lib_File flag.
    ''' Every other type gets the full process settings. The Finally block writes bookmarks,
    ''' foldings and the end marker even if a setting throws, so the reader's loop still finds its
    ''' terminator.
    ''' </summary>
    Sub Einstellungen_Schreiben_ADbasic5Format(ByVal SR As StreamWriter, ByVal DateiTyp As eDateityp)
        ' 1.ToString("000") gives "001", so the line ends "Headerversion 001.001>"; Datei_Laden
        ' splits "001.001" on "." and parses the first part as 1.
        SR.WriteLine("'<TiCoBasic Header, Headerversion " & 1.ToString("000") & "." & 1.ToString("000") & ">")
        Try
            Dim s As String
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
                ' Covers BAS and Unbekannt alike.
                Case Else ' BAS
                    Schreibe_Einstellung(SR, "Process_Number", Processnumber.ToString)
                    Schreibe_Einstellung(SR, "Initial_Processdelay", Delay.ToString)
                    s = "Timer"
                    Select Case Eventsource
                        Case 0 : s = "Timer"
                        Case 1 : s = "External"
                        Case 2 : s = "None"
                        Case 3 : s = "Master"
                    End Select
                    Schreibe_Einstellung(SR, "Eventsource", s)
                    ' The external trigger values are written only for an External event source.
                    If s = "External" Then
                        Schreibe_Einstellung(SR, "External_Address", HexDezNachText(TiCoSource, TiCoSourceHex))
                        Schreibe_Einstellung(SR, "External_Mask", HexDezNachText(TiCoMask, TiCoMaskHex))
                        Schreibe_Einstellung(SR, "External_Value", HexDezNachText(TiCoValue, TiCoValueHex))
                        Schreibe_Einstellung(SR, "External_Operation", TiCoOperation.ToString)
                    End If
                    If PrioritaetHi Then
                        Schreibe_Einstellung(SR, "Priority", "High")
                    Else
                        Schreibe_Einstellung(SR, "Priority", "Low")
                        Schreibe_Einstellung(SR, "Priority_Low_Level", PrioritaetLowLevel.ToString)
                    End If
                    Schreibe_Einstellung(SR, "Version", Version.ToString)
                    Schreibe_Einstellung(SR, "Number_Of_Loops", NumberOfLoops.ToString)
                    Schreibe_Einstellung(SR, "Control_Long_Delays_For_Stop", If(Faststop, "Yes", "No"))
                    Schreibe_Einstellung(SR, "TiCoBasic_Version", GetIDEVersion)

                    If Optimize Then
                        Schreibe_Einstellung(SR, "Optimize", "Yes")
                        Schreibe_Einstellung(SR, "Optimize_Level", Opt_Level.ToString)
                    Else
                        Schreibe_Einstellung(SR, "Optimize", "No")
                    End If
                    Try
                        ' A failure to read the machine or user name is ignored so the save can go
                        ' on.
                        Schreibe_Einstellung(SR, "Info_Last_Save", My.Computer.Name & "  " & My.User.Name)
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
    ''' Records the write time first, then sets the type from the extension; only .BAS and .INC
    ''' change it, and LIB comes only from the Lib_File key. With NurHeader set, the settings are
    ''' read but the editor text is left untouched.
    ''' </summary>
    Sub Datei_Laden(ByVal Dateiname As String, ByVal NurHeader As Boolean)
        letzteSpeicherZeit_derDatei_ermitteln(Dateiname)
        AnzahlHeaderZeilen = 0
        ' With byte-order-mark detection on, a BOM at the start overrides the Latin-1 default.
        Dim SR As StreamReader = New StreamReader(Dateiname, Encoding, True)
        Dim s As String = Path.GetExtension(Dateiname).ToUpper
        Select Case s
            Case ".BAS" : DateiTyp = eDateityp.BAS
            Case ".INC" : DateiTyp = eDateityp.INC
        End Select


        Dim VerwendeteHeaderVersion As Integer
        Dim Foldings As List(Of Integer) = New List(Of Integer)
        Try
            Dim PosStart As Long = SR.BaseStream.Position
            ' Peek returns the next character code without consuming it. The first star line is
            ' consumed without being scanned; only the lines after it are passed to the settings
            ' scanner.
            If SR.Peek = Asc("*") Then
                Dim ZeileHeaderInhalt As String = SR.ReadLine
                AnzahlHeaderZeilen += 1
                While SR.Peek = Asc("*") 'Prüfen, ob eine Zeile folgende Einstellungen hat
                    ZeileHeaderInhalt = SR.ReadLine
                    AnzahlHeaderZeilen += 1
                    Call ScanneEinstellungen_ADbasic4Format(ZeileHeaderInhalt)

                    ' The loop also stops at the first line not starting with '*'. The editor then
                    ' loads only what follows, so header lines never appear in the editor text.
                    If ZeileHeaderInhalt = HeaderString Then Exit While
                    If SR.EndOfStream Then Exit While
                End While
                If NurHeader = False Then
                    EditorFenster.SyntaxEdit.LoadStream(SR)
                End If
            ElseIf SR.Peek = Asc("'") Then
                Dim Bookmarks As List(Of Integer) = New List(Of Integer)
                Dim ZeileHeaderInhalt As String = SR.ReadLine.ToLower
                AnzahlHeaderZeilen += 1
                Dim HeaderString As String = "<TiCoBasic Header, Headerversion".ToLower
                ' The INC marker is shorter. It also matches the written header: in "'<ticobasic
                ' header, headerversion" it is found at index 6.
                If DateiTyp = eDateityp.INC Then HeaderString = "basic Header, Headerversion".ToLower
                Dim Pos_Start As Integer = ZeileHeaderInhalt.ToLower.IndexOf(HeaderString.ToLower)
                ' The marker must not start at index 0; in written files the apostrophe sits at 0,
                ' so "<ticobasic" is found at index 1.
                If Pos_Start > 0 Then
                    ' The text after the marker, " 001.001>", loses the ">" and the spaces and
                    ' splits into "001" and "001".
                    Dim VersionInhalt() As String = ZeileHeaderInhalt.Substring(Pos_Start + HeaderString.Length).Replace(">", "").Trim.Split(".")
                    If VersionInhalt.GetLength(0) = 2 Then
                        VerwendeteHeaderVersion = Int32.Parse(VersionInhalt(0))
                    End If
                    ' Each following apostrophe line is lowercased and scanned until "'<header
                    ' end>" or the end of the stream.
                    While SR.Peek = Asc("'") 'Prüfen, ob eine Zeile folgende Einstellungen hat
                        ZeileHeaderInhalt = SR.ReadLine.ToLower
                        AnzahlHeaderZeilen += 1
                        Call ScanneEinstellungen_ADbasic5Format(ZeileHeaderInhalt, Bookmarks, Foldings)
                        If ZeileHeaderInhalt = "'<Header End>".ToLower Then Exit While
                        If SR.EndOfStream Then Exit While
                    End While
                Else
                    ' Without the marker the first line was an ordinary comment, so the file is
                    ' reopened from the start to keep that line in the editor text.
                    SR.Close()
                    SR = New StreamReader(Dateiname, Encoding)
                End If
                If NurHeader = False Then
                    EditorFenster.SyntaxEdit.LoadStream(SR)
                    ' Bookmarks are applied after loading because Setze_Bookmarks drops lines
                    ' beyond the loaded count.
                    Setze_Bookmarks(Bookmarks)
                End If
            ElseIf NurHeader = False Then
                EditorFenster.SyntaxEdit.LoadStream(SR)

            End If

        Finally
            SR.Close()
            SR.Dispose()
            If NurHeader = False Then
                ' Every tab is replaced by as many spaces as the first tab stop, whatever its
                ' column; with a stop of 4, each tab becomes four spaces. Foldings are applied
                ' only after this replacement.
                Dim Tabulator As String = Space(EditorFenster.SyntaxEdit.Lines.TabStops(0))
                EditorFenster.SyntaxEdit.Source.Text = EditorFenster.SyntaxEdit.Source.Text.Replace(vbTab, Tabulator)
                If Foldings.Count > 0 Then
                    Setze_Foldings(Foldings)
                End If
            End If
            ' Runs even when loading throws, and the exception still propagates. Setters called
            ' during header scanning marked the file as changed; this reset clears both the local
            ' flag and the editor flag.
            Geaendert = False
        End Try
    End Sub

    ''' <summary>
    ''' A read-only target shows an error and returns False. Otherwise an optional .BAK copy of the
    ''' existing file is made, the header and editor text are written, and DateiTyp is updated,
    ''' raising its event if it changed. Write exceptions propagate instead of returning False.
    ''' </summary>
    Function Datei_SpeichernAls(ByVal Dateiname As String, ByVal DateiTyp As eDateityp, Optional ByVal Modified_zuruecksetzen As Boolean = True) As Boolean
        If FileExists(Dateiname) Then
            Dim DateiInfo As FileInfo
            DateiInfo = New FileInfo(Dateiname)
            If (DateiInfo.Attributes And FileAttributes.ReadOnly) > 0 Then
                Fehlermeldung(eFehlermeldung.Datei_ist_Schreibgeschuetzt, Dateiname)
                Return False
            End If
            If FSettings.CreateBAKFiles Then
                Dim BAKName As String = System.IO.Path.ChangeExtension(Dateiname, ".BAK")
                ' File.Delete does not throw when the file is absent, so the first backup still
                ' works.
                System.IO.File.Delete(BAKName)
                System.IO.File.Copy(Dateiname, BAKName)
            End If
        End If

        ' False means the file is overwritten, not appended to.
        Dim SR As StreamWriter = New StreamWriter(Dateiname, False, Encoding)
        Try
            Call Einstellungen_Schreiben_ADbasic5Format(SR, DateiTyp)
            EditorFenster.SyntaxEdit.SaveStream(SR)
            If Modified_zuruecksetzen Then
                EditorFenster.DateiInfo.Geaendert = False
            End If
        Finally
            SR.Close()
        End Try
        Me.DateiTyp = DateiTyp
        ' When the flag is False the old time is kept, so Hat_sich_die_Quelldatei_geaendert will
        ' report this save as an outside change.
        If Modified_zuruecksetzen Then letzteSpeicherZeit_derDatei_ermitteln(Dateiname)
        Return True
    End Function

    Sub StatusBar_Aktualisieren()
        With EditorFenster
            ' All items are made visible first, so that switching from LIB back to BAS undoes the
            ' hiding below; the stack size items stay hidden for every type.
            For Each s As ToolStripItem In EditorFenster.StatusStrip.Items
                s.Visible = True
            Next
            .TSLStacksize.Visible = False
            .TSLStacksizeWert.Visible = False
            Select Case DateiTyp
                Case eDateityp.BAS

                    Select Case Eventsource
                        Case 0
                            .TSLEvent.Text = "Timer"
                            ' Image indexes 3, 4 and 6 pick the icons for Timer, External and
                            ' Master; None shows no image.
                            .TSLEvent.Image = .IL.Images(3)
                        Case 1
                            .TSLEvent.Text = "External"
                            .TSLEvent.Image = .IL.Images(4)
                        Case 2
                            .TSLEvent.Text = "None"
                            .TSLEvent.Image = Nothing
                        Case 3
                            .TSLEvent.Text = "Master"
                            .TSLEvent.Image = .IL.Images(6)
                    End Select
                    .TSLInitialDelay.Text = Delay.ToString
                    .TSLProcess.Text = Processnumber.ToString
                    .TSLPrioritaet.Text = If(PrioritaetHi, "High", "Low")
                    .TSLPrioritaet.ForeColor = If(PrioritaetHi, Color.Red, Color.Blue)
                    istT12()
                    .TSLOptimize.Text = If(Optimize, Opt_LevelToString(True), "No")
                    .StatusStrip.Visible = True
                Case eDateityp.INC
                    .StatusStrip.Visible = False
                Case eDateityp.LIB
                    For Each s As ToolStripItem In EditorFenster.StatusStrip.Items
                        s.Visible = False
                    Next
                    .TSLOptimize.Visible = True
                    .TSSLOptimize.Visible = True

                    ' LIB shows "Off" and the level without the "Level " prefix, whereas BAS shows
                    ' "No" and the prefixed form.
                    .TSLOptimize.Text = If(Optimize, Opt_LevelToString(False), "Off")
                    .StatusStrip.Visible = True
            End Select
        End With

    End Sub
    ''' <summary>
    ''' Joins with a backslash only when Pfad is not empty: "D:\Proj" and "a.bas" give
    ''' "D:\Proj\a.bas", and an empty Pfad gives just "a.bas".
    ''' </summary>
    Function DateiNameMitPfad() As String
        Dim s As String = ""
        If Pfad <> "" Then s = Pfad & "\"
        s &= Dateiname
        Return s
    End Function

End Class

End Namespace
