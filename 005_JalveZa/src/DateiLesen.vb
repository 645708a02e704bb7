Imports System.Globalization
Imports System.Text.RegularExpressions

''' <summary>
''' Reads a CAN database (.dbc text) into the Quellfelder classes: one QuellUnit per node of BU_
''' (and per other sender named by a BO_), the node's messages (BO_) with their signals (SG_),
''' comments (CM_) and signal value types (SIG_VALTYPE_). The reader takes the place of the Windows
''' library GINDBC.dll (gin_dll.GINDBC_ReadDBCfile).
''' </summary>
Public Module DateiLesen

    ''' <summary>The file read last, at index 0 (Lese_CANDb clears the list first).</summary>
    Public Candbfiles As New ArrayList

    ''' <summary>
    ''' Groups: 1 decimal id, 2 message name, 3 DLC, 4 sender. For "BO_ 100 Speed: 8 ECU1" this
    ''' gives id 100, Speed, 8, ECU1.
    ''' </summary>
    Private ReadOnly rxBO As New Regex("^BO_\s+(\d+)\s+(\w+)\s*:\s*(\d+)\s+(\S+)")
    ''' <summary>
    ''' Groups: 1 name, 2 multiplexer mark ("M", or "m" plus digits with an optional "M"), 3 start
    ''' bit, 4 length, 5 byte order, 6 sign, 7 factor, 8 offset, 9 minimum, 10 maximum, 11 unit.
    ''' Nothing after the unit is required or captured.
    ''' </summary>
    Private ReadOnly rxSG As New Regex("^SG_\s+(\w+)\s*(M|m\d+M?)?\s*:\s*(\d+)\|(\d+)@([01])([+-])\s*\(\s*([^,\s]+)\s*,\s*([^)\s]+)\s*\)\s*\[\s*([^|\s]+)\s*\|\s*([^\]\s]+)\s*\]\s*""([^""]*)""")
    ''' <summary>
    ''' Groups 1-2 are a BU_ node, 3-4 a BO_ id, 5-7 an SG_ id and signal, and 8-9 an EV_ name.
    ''' Group 10 is the quoted text, in which a backslash escapes the next character. With no
    ''' prefix, only group 10 is set.
    ''' </summary>
    Private ReadOnly rxCM As New Regex("^CM_\s+(?:(BU_)\s+(\w+)\s+|(BO_)\s+(\d+)\s+|(SG_)\s+(\d+)\s+(\w+)\s+|(EV_)\s+(\w+)\s+)?""((?:[^""\\]|\\.)*)""\s*;", RegexOptions.Singleline)
    ''' <summary>
    ''' Groups: 1 message id as decimal text, 2 signal name, 3 value type digit.
    ''' </summary>
    Private ReadOnly rxValTyp As New Regex("^SIG_VALTYPE_\s+(\d+)\s+(\w+)\s*:?\s*([0-3])\s*;")

    Private Function Zahl(ByVal s As String) As Double
        ' Double.Parse throws on text the regex let through that is not a number, and that
        ' exception leaves Lese_CANDb uncaught.
        Return Double.Parse(s, NumberStyles.Float, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Reads strDatei into a new Quellfile (strFileName = strDatei as given) and puts it at
    ''' arlDateien(0). Returns 0, or -1 when the file cannot be read (the Quellfile is then empty).
    ''' </summary>
    Public Function Lese_CANDb(ByVal strDatei As String, ByRef arlDateien As ArrayList) As Integer
        Dim qFile As New Quellfelder.Quellfile
        qFile.strFileName = strDatei
        ' Because arlDateien is ByRef, a Nothing list is replaced by a new one that the caller
        ' sees.
        If arlDateien Is Nothing Then arlDateien = New ArrayList
        arlDateien.Clear()
        ' The Quellfile is added before the read, so after a failed read arlDateien(0) still holds
        ' it with its file name and no units.
        arlDateien.Add(qFile)

        Dim strText As String
        Try
            ' System.Text.Encoding.Default is the system's default code page on the .NET
            ' Framework, not UTF-8.
            strText = IO.File.ReadAllText(strDatei, System.Text.Encoding.Default)
        Catch ex As Exception
            Return -1
        End Try

        ' Units and Messages index the parsed objects by node name and by id text, so later CM_
        ' and SIG_VALTYPE_ lines can find them. A CM_ or SIG_VALTYPE_ line that comes before its
        ' BU_ or BO_ finds nothing and is ignored.
        Dim Units As New Dictionary(Of String, Quellfelder.QuellUnit)(StringComparer.Ordinal)
        Dim Messages As New Dictionary(Of String, Quellfelder.QuellMessage)(StringComparer.Ordinal)
        ' The message that following SG_ lines belong to. It is reset by every BO_ line and by
        ' every unindented line that matches no keyword.
        Dim aktMessage As Quellfelder.QuellMessage = Nothing
        ' After CRLF becomes LF, any stray CR is left at a line end and is removed by the Trim
        ' below.
        Dim Zeilen() As String = strText.Replace(vbCrLf, vbLf).Split(CChar(vbLf))
        Dim i As Integer = 0

        While i < Zeilen.Length
            Dim strZeile As String = Zeilen(i).Trim
            ' i already points at the next line, so Zeilen(i - 1) further down is the current line
            ' before trimming.
            i += 1
            If strZeile.StartsWith("BU_") AndAlso strZeile.Contains(":") Then
                ' "BU_: ECU1 ECU2" gives units ECU1 and ECU2 in that order. A name listed twice
                ' still gives one unit, because Unit looks it up first.
                For Each strNode As String In strZeile.Substring(strZeile.IndexOf(":"c) + 1).Split(New Char() {" "c, vbTab(0)}, StringSplitOptions.RemoveEmptyEntries)
                    Unit(qFile, Units, strNode)
                Next
            ElseIf strZeile.StartsWith("BO_ ") Then
                Dim m As Match = rxBO.Match(strZeile)
                ' Reset before matching, so the SG_ lines of a malformed BO_ are not attached to
                ' the previous message.
                aktMessage = Nothing
                If m.Success Then
                    ' Long rather than Integer, because ids with bit 31 set, such as 2147484672,
                    ' exceed the Integer range.
                    Dim lngId As Long = Long.Parse(m.Groups(1).Value, CultureInfo.InvariantCulture)
                    aktMessage = New Quellfelder.QuellMessage
                    ' strId keeps the full id, bit 31 included, in canonical decimal form.
                    ' References to it must match that text: a SIG_VALTYPE_ naming "0100" does not
                    ' find message 100.
                    aktMessage.strId = lngId.ToString(CultureInfo.InvariantCulture)
                    aktMessage.VectorId = CInt(lngId And gin_dll.Vector_ID_Mask)
                    aktMessage.MsgName = m.Groups(2).Value
                    ' The DLC is capped at 255 so that CByte cannot overflow. Digits beyond the
                    ' Integer range still make CInt throw.
                    aktMessage.DLC = CByte(Math.Min(255, CInt(m.Groups(3).Value)))
                    ' Bit 31 of the id marks an extended (29 bit) identifier.
                    aktMessage.MessageFrameFormat = If((lngId And &H80000000L) <> 0, 1, 0)
                    aktMessage.Unit = m.Groups(4).Value
                    aktMessage.Comment = ""
                    Unit(qFile, Units, aktMessage.Unit).arlMessage.Add(aktMessage)
                    ' A second BO_ with the same id replaces the entry used for comment and type
                    ' lookups, but the first message stays in its unit's list.
                    Messages(aktMessage.strId) = aktMessage
                End If
            ElseIf strZeile.StartsWith("SG_ ") Then
                Dim m As Match = rxSG.Match(strZeile)
                ' An SG_ line before any BO_, or after a reset of aktMessage, is dropped.
                If m.Success AndAlso aktMessage IsNot Nothing Then
                    Dim s As New Quellfelder.QuellSignal
                    s.SigName = m.Groups(1).Value
                    If m.Groups(2).Value.StartsWith("m") Then
                        s.ModeDependent = 1
                        ' Substring(1) removes the "m" and TrimEnd removes a trailing "M", so
                        ' "m12M" gives 12. A plain "M" marks the multiplexor itself and leaves
                        ' ModeDependent unchanged.
                        s.ModeValue = CInt(m.Groups(2).Value.Substring(1).TrimEnd("M"c))
                    End If
                    s.SBit = CInt(m.Groups(3).Value)
                    s.bits = CInt(m.Groups(4).Value)
                    ' The byte order digit of the file: 0 Motorola, 1 Intel.
                    s.Motorola = CByte(m.Groups(5).Value)
                    ' This type can be replaced later by a SIG_VALTYPE_ line for float or double.
                    s.Typ = If(m.Groups(6).Value = "-", gin_dll.DBCsignaltypes.DST_Signed, gin_dll.DBCsignaltypes.DST_Unsigned)
                    s.Factor = Zahl(m.Groups(7).Value)
                    s.Offset = Zahl(m.Groups(8).Value)
                    s.SignalMinValue = Zahl(m.Groups(9).Value)
                    s.SignalMaxValue = Zahl(m.Groups(10).Value)
                    s.Unitstr = m.Groups(11).Value
                    aktMessage.arlSignals.Add(s)
                    aktMessage.SignalCount = aktMessage.arlSignals.Count
                End If
            ElseIf strZeile.StartsWith("CM_ ") Then
                ' A comment runs on over further lines until its closing quote and semicolon.
                Dim strCM As String = strZeile
                ' Following lines are appended untrimmed until the text matches, and i moves past
                ' them so they are not parsed again. A comment that never closes swallows the rest
                ' of the file.
                While Not rxCM.IsMatch(strCM) AndAlso i < Zeilen.Length
                    strCM &= vbLf & Zeilen(i)
                    i += 1
                End While
                Dim m As Match = rxCM.Match(strCM)
                If m.Success Then
                    ' Only escaped quotes are unescaped; any other backslash sequence stays as
                    ' written.
                    Dim strKommentar As String = m.Groups(10).Value.Replace("\""", """")
                    ' Only node and message comments are stored. SG_, EV_ and general comments
                    ' match the regex but are dropped, as are comments on unknown names or ids.
                    If m.Groups(1).Success AndAlso Units.ContainsKey(m.Groups(2).Value) Then
                        Units(m.Groups(2).Value).strComment = strKommentar
                    ElseIf m.Groups(3).Success AndAlso Messages.ContainsKey(m.Groups(4).Value) Then
                        Messages(m.Groups(4).Value).Comment = strKommentar
                    End If
                End If
            ElseIf strZeile.StartsWith("SIG_VALTYPE_ ") Then
                Dim m As Match = rxValTyp.Match(strZeile)
                If m.Success AndAlso Messages.ContainsKey(m.Groups(1).Value) Then
                    For Each s As Quellfelder.QuellSignal In Messages(m.Groups(1).Value).arlSignals
                        ' 1: IEEE float, 2: IEEE double.
                        If s.SigName = m.Groups(2).Value AndAlso m.Groups(3).Value <> "0" Then
                            s.Typ = If(m.Groups(3).Value = "1", gin_dll.DBCsignaltypes.DST_Float, gin_dll.DBCsignaltypes.DST_Double)
                        End If
                    Next
                End If
            ElseIf Not Zeilen(i - 1).StartsWith(" ") AndAlso Not Zeilen(i - 1).StartsWith(vbTab) Then
                aktMessage = Nothing
            End If
        End While
        ' 0 is returned even when no line matched any element.
        Return 0
    End Function

    ''' <summary>
    ''' Looks up the unit by name or creates it. A new unit is also appended to qFile.arlUnit, so
    ''' units keep the order in which the file first names them.
    ''' </summary>
    Private Function Unit(ByVal qFile As Quellfelder.Quellfile, ByVal Units As Dictionary(Of String, Quellfelder.QuellUnit), ByVal strName As String) As Quellfelder.QuellUnit
        Dim u As Quellfelder.QuellUnit = Nothing
        If Not Units.TryGetValue(strName, u) Then
            u = New Quellfelder.QuellUnit
            u.BusUnitName = strName
            u.strComment = ""
            Units(strName) = u
            qFile.arlUnit.Add(u)
        End If
        Return u
    End Function

End Module
