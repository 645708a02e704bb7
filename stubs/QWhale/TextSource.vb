' Stand-in for the outside syntax-editor component, namespace QWhale.Editor.TextSource: the text
' of an editor as lines, with undo/redo, caret position, bookmarks, line styles, state
' notifications and the search options. Written from the IDE's calls.
Imports QWhale.Syntax

Namespace QWhale.Editor.TextSource

    <Flags()> Public Enum SearchOptions
        None = 0
        MatchCase = 1
        MatchWholeWord = 2
        MatchWholeWorld = 2
        UseRegularExpressions = 4
        RegularExpression = 4
        SearchUp = 8
        SearchHiddenText = 16
        EntireScope = 32
        SelectionOnly = 64
        FindTextAtCursor = 128
        PromptOnReplace = 256
        BackwardsSearch = 512
        XMLCommentIncluded = 1024
        LoopAll = 2048
    End Enum

    <Flags()> Public Enum NavigateOptions
        None = 0
        BeyondEol = 1
        BacklitMatched = 4
    End Enum

    <Flags()> Public Enum BracesOptions
        None = 0
        Highlight = 1
    End Enum

    ''' <summary>What changed, reported by SourceStateChanged.</summary>
    <Flags()> Public Enum NotifyState
        None = 0
        PositionChanged = 1
        CountChanged = 2
        BlockChanged = 4
        SelectionChanged = 8
        ModifiedChanged = 16
        UndoChanged = 64
        Edit = 65536
        Outline = 131072
        CenterLine = 262144
    End Enum

    Public Class BookMark
        Public Property Line As Integer
        Public Property [Char] As Integer
        Public Property Index As Integer
        Public Sub New(line As Integer, [char] As Integer, index As Integer)
            Me.Line = line
            Me.Char = [char]
            Me.Index = index
        End Sub
        Public ReadOnly Property Position As Point
            Get
                Return New Point([Char], Line)
            End Get
        End Property
    End Class

    Public Class BookMarks
        Inherits List(Of BookMark)
        Public Sub SetBookMark(bm As BookMark)
            RemoveAll(Function(b) b.Line = bm.Line)
            Add(bm)
            Sort(Function(a, b) a.Line.CompareTo(b.Line))
        End Sub
        Public Sub ToggleBookMark(position As Point)
            If RemoveAll(Function(b) b.Line = position.Y) = 0 Then SetBookMark(New BookMark(position.Y, position.X, Integer.MaxValue))
        End Sub
        Friend Function FindBookMark(line As Integer) As BookMark
            Return Find(Function(b) b.Line = line)
        End Function
    End Class

    Public Interface ILineStyle
        Property Line As Integer
        Property Index As Integer
    End Interface

    Public Class LineStyle
        Implements ILineStyle
        Public Property Line As Integer Implements ILineStyle.Line
        Public Property Index As Integer Implements ILineStyle.Index
        Public Sub New(line As Integer, index As Integer)
            Me.Line = line
            Me.Index = index
        End Sub
    End Class

    ''' <summary>The line styles set on lines of a text (one per line).</summary>
    Public Class LineStyles
        Inherits List(Of LineStyle)
        Friend Owner As TextSource

        Public Sub SetLineStyle(line As Integer, index As Integer)
            Dim ls As LineStyle = Find(Function(l) l.Line = line)
            If ls IsNot Nothing AndAlso ls.Index = index Then Return
            RemoveAll(Function(l) l.Line = line)
            Add(New LineStyle(line, index))
            Owner?.Invalidate()
        End Sub
        Public Sub RemoveLineStyle(line As Integer)
            If RemoveAll(Function(l) l.Line = line) > 0 Then Owner?.Invalidate()
        End Sub
        Public Sub ToggleLineStyle(line As Integer, index As Integer)
            If RemoveAll(Function(l) l.Line = line AndAlso l.Index = index) = 0 Then
                SetLineStyle(line, index)
            Else
                Owner?.Invalidate()
            End If
        End Sub
        Public Sub GetLineStyles(line As Integer, list As IList(Of ILineStyle))
            For Each l As LineStyle In Me
                If l.Line = line Then list.Add(l)
            Next
        End Sub
        Friend Function GetLineStyle(line As Integer) As Integer
            Dim ls As LineStyle = Find(Function(l) l.Line = line)
            Return If(ls Is Nothing, -1, ls.Index)
        End Function
        Public Shadows Sub Clear()
            MyBase.Clear()
            Owner?.Invalidate()
        End Sub
    End Class

    ''' <summary>The lines of a text (what the editor's Lines and Strings give).</summary>
    Public Class SyntaxStrings
        Implements ISyntaxStrings, IEnumerable(Of String)
        Private ReadOnly _owner As TextSource
        Public Property UseSpaces As Boolean
        Public Property TabStops As Integer() = New Integer() {4}

        Friend Sub New(owner As TextSource)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer Implements ISyntaxStrings.Count
            Get
                Return _owner.LineList.Count
            End Get
        End Property

        Default Public Property Item(index As Integer) As String
            Get
                Return _owner.LineList(index)
            End Get
            Set(value As String)
                _owner.ReplaceText(New Point(0, index), New Point(_owner.LineList(index).Length, index), value)
            End Set
        End Property

        Private ReadOnly Property ItemRO(index As Integer) As String Implements ISyntaxStrings.Item
            Get
                Return _owner.LineList(index)
            End Get
        End Property

        Public Sub SetColorData(index As Integer, data As Short()) Implements ISyntaxStrings.SetColorData
            _owner.SetColors(index, data)
        End Sub

        Public Sub Add(s As String)
            Dim n As Integer = Count
            If n = 1 AndAlso _owner.LineList(0) = "" AndAlso Not _owner.FirstLineUsed Then
                _owner.FirstLineUsed = True
                Item(0) = s
            Else
                _owner.FirstLineUsed = True
                _owner.InsertText(New Point(_owner.LineList(n - 1).Length, n - 1), _owner.LineTerminator & s)
            End If
        End Sub

        Public Sub Clear()
            _owner.Text = ""
            _owner.FirstLineUsed = False
        End Sub

        ''' <summary>Inserts a line before index (index = Count appends).</summary>
        Public Sub Insert(index As Integer, s As String)
            If index >= Count Then
                Add(s)
            Else
                _owner.FirstLineUsed = True
                _owner.InsertText(New Point(0, index), s & _owner.LineTerminator)
            End If
        End Sub

        Public Sub RemoveAt(index As Integer)
            If index < 0 OrElse index >= Count Then Return
            If index < Count - 1 Then
                _owner.DeleteText(New Point(0, index), New Point(0, index + 1))
            ElseIf index > 0 Then
                _owner.DeleteText(New Point(_owner.LineList(index - 1).Length, index - 1), New Point(_owner.LineList(index).Length, index))
            Else
                Item(0) = ""
            End If
        End Sub

        Public Property Text As String
            Get
                Return _owner.Text
            End Get
            Set(value As String)
                _owner.Text = value
            End Set
        End Property

        ''' <summary>Bounds (inclusive) of the word of letters, digits and '_' at pos of text.</summary>
        Public Function GetWord(text As String, pos As Integer, ByRef left As Integer, ByRef right As Integer) As Boolean
            left = pos : right = pos
            If text Is Nothing OrElse pos < 0 OrElse pos >= text.Length OrElse Not IsWordChar(text(pos)) Then Return False
            While left > 0 AndAlso IsWordChar(text(left - 1))
                left -= 1
            End While
            While right < text.Length - 1 AndAlso IsWordChar(text(right + 1))
                right += 1
            End While
            Return True
        End Function

        Friend Shared Function IsWordChar(c As Char) As Boolean
            Return Char.IsLetterOrDigit(c) OrElse c = "_"c
        End Function

        ''' <summary>The word at pt, or at the character before it; "" when there is none.</summary>
        Public Function GetTextAt(pt As Point) As String
            If pt.Y < 0 OrElse pt.Y >= Count Then Return ""
            Dim s As String = Item(pt.Y)
            Dim l, r As Integer
            If GetWord(s, pt.X, l, r) OrElse GetWord(s, pt.X - 1, l, r) Then Return s.Substring(l, r - l + 1)
            Return ""
        End Function

        ''' <summary>Style index of the lexer at pt, -1 when not coloured.</summary>
        Public Function GetLexStyle(pt As Point) As Integer
            If pt.Y < 0 OrElse pt.Y >= Count Then Return -1
            Dim c As Short() = _owner.GetColors(pt.Y)
            If c Is Nothing OrElse pt.X < 0 OrElse pt.X >= c.Length Then Return -1
            Return c(pt.X) - 1
        End Function

        Public Function GetEnumerator() As IEnumerator(Of String) Implements IEnumerable(Of String).GetEnumerator
            Return _owner.LineList.ToList.GetEnumerator
        End Function
        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Interface ITextSource
        ReadOnly Property BookMarks As BookMarks
        ReadOnly Property Lines As SyntaxStrings
        Property Text As String
        Property Position As Point
    End Interface

    ''' <summary>
    ''' Text as a list of lines with per-line colour codes, undo/redo, caret, bookmarks and line
    ''' styles. Changes made between BeginUpdate and EndUpdate are one undo step and one notification.
    ''' </summary>
    Public Class TextSource
        Implements ITextSource

        Friend ReadOnly LineList As New List(Of String) From {""}
        Private ReadOnly _colors As New List(Of Short()) From {Nothing}
        Friend FirstLineUsed As Boolean

        Private Class UndoRecord
            Public Start As Point
            Public OldText As String
            Public NewText As String
            Public Group As Integer
            Public PosBefore As Point
        End Class
        Private ReadOnly _undo As New List(Of UndoRecord)
        Private ReadOnly _redo As New List(Of UndoRecord)
        Private _group As Integer
        Private _updateCount As Integer
        Private _pending As NotifyState
        Private _position As Point
        Private _modified As Boolean
        Private _inUndo As Boolean

        Public ReadOnly Property Lines As SyntaxStrings Implements ITextSource.Lines
        Public ReadOnly Property BookMarks As New BookMarks Implements ITextSource.BookMarks
        Public ReadOnly Property LineStyles As New LineStyles
        Public Property LineTerminator As String = vbCrLf
        Public Property NavigateOptions As NavigateOptions
        Public Property [ReadOnly] As Boolean
        Public Property Lexer As QWhale.Syntax.Lexer.ILexer

        ''' <summary>Raised with what changed (after EndUpdate when inside an update).</summary>
        Public Event StateChanged(sender As Object, state As NotifyState)

        Public Sub New()
            Lines = New SyntaxStrings(Me)
            LineStyles.Owner = Me
        End Sub

#Region "State"
        Public Property State As NotifyState
            Get
                Return _pending
            End Get
            Set(value As NotifyState)
                Notify(value)
            End Set
        End Property

        Friend Sub Notify(s As NotifyState)
            _pending = _pending Or s
            If _updateCount = 0 Then
                Dim p As NotifyState = _pending
                _pending = NotifyState.None
                RaiseEvent StateChanged(Me, p)
            End If
        End Sub

        Friend Sub Invalidate()
            Notify(NotifyState.BlockChanged)
        End Sub

        Public Sub BeginUpdate()
            BeginUpdate(False)
        End Sub

        ''' <summary>joinLast: the changes until EndUpdate undo together with the last undo step.</summary>
        Friend Sub BeginUpdate(joinLast As Boolean)
            If _updateCount = 0 Then
                If joinLast AndAlso _undo.Count > 0 Then
                    _group = _undo(_undo.Count - 1).Group
                Else
                    _group += 1
                End If
            End If
            _updateCount += 1
        End Sub

        Public Sub EndUpdate()
            If _updateCount > 0 Then _updateCount -= 1
            If _updateCount = 0 AndAlso _pending <> NotifyState.None Then Notify(NotifyState.None)
        End Sub

        Public Property Modified As Boolean
            Get
                Return _modified
            End Get
            Set(value As Boolean)
                If _modified <> value Then
                    _modified = value
                    Notify(NotifyState.ModifiedChanged)
                End If
            End Set
        End Property

        Public Property Position As Point Implements ITextSource.Position
            Get
                Return _position
            End Get
            Set(value As Point)
                value = ValidPosition(value)
                If value <> _position Then
                    _position = value
                    Notify(NotifyState.PositionChanged)
                End If
            End Set
        End Property

        Friend Function ValidPosition(p As Point) As Point
            Dim y As Integer = Math.Max(0, Math.Min(p.Y, LineList.Count - 1))
            Dim x As Integer = Math.Max(0, Math.Min(p.X, LineList(y).Length))
            Return New Point(x, y)
        End Function

        ''' <summary>Asks the lexer to colour and parse the text again.</summary>
        Public Sub FormatText()
            For i As Integer = 0 To _colors.Count - 1
                _colors(i) = Nothing
            Next
            Notify(NotifyState.BlockChanged)
        End Sub
#End Region

#Region "Colours"
        Friend Sub SetColors(index As Integer, data As Short())
            If index >= 0 AndAlso index < _colors.Count AndAlso data IsNot Nothing AndAlso data.Length = LineList(index).Length Then _colors(index) = data
        End Sub

        ''' <summary>Colour codes of a line lexed now, with all declarations the last parse found.</summary>
        Friend Function LexColors(index As Integer) As Short()
            Dim s As String = LineList(index)
            Dim c As Short() = New Short(Math.Max(0, s.Length) - 1) {}
            If Lexer IsNot Nothing AndAlso s.Length > 0 Then
                Try
                    Lexer.ParseText(0, index, s, c)
                Catch
                End Try
            End If
            Return c
        End Function

        ''' <summary>Colour codes of a line (style + 1 per character), lexed when not known yet.</summary>
        Friend Function GetColors(index As Integer) As Short()
            If index < 0 OrElse index >= LineList.Count Then Return Nothing
            Dim c As Short() = _colors(index)
            If c Is Nothing OrElse c.Length <> LineList(index).Length Then
                Dim s As String = LineList(index)
                c = New Short(Math.Max(0, s.Length) - 1) {}
                If Lexer IsNot Nothing AndAlso s.Length > 0 Then
                    Try
                        Lexer.ParseText(0, index, s, c)
                    Catch
                    End Try
                End If
                _colors(index) = c
            End If
            Return c
        End Function
#End Region

#Region "Text"
        Public Property Text As String Implements ITextSource.Text
            Get
                Return String.Join(LineTerminator, LineList)
            End Get
            Set(value As String)
                Dim last As Integer = LineList.Count - 1
                BeginUpdate()
                Try
                    ReplaceText(New Point(0, 0), New Point(LineList(last).Length, last), If(value, ""))
                    Position = New Point(0, 0)
                Finally
                    EndUpdate()
                End Try
            End Set
        End Property

        ''' <summary>Text between two positions (a before b).</summary>
        Friend Function GetText(a As Point, b As Point) As String
            a = ValidPosition(a) : b = ValidPosition(b)
            If a.Y = b.Y Then Return LineList(a.Y).Substring(a.X, Math.Max(0, b.X - a.X))
            Dim sb As New System.Text.StringBuilder(LineList(a.Y).Substring(a.X))
            For y As Integer = a.Y + 1 To b.Y - 1
                sb.Append(LineTerminator).Append(LineList(y))
            Next
            sb.Append(LineTerminator).Append(LineList(b.Y).Substring(0, b.X))
            Return sb.ToString
        End Function

        ''' <summary>End position of text inserted at start.</summary>
        Friend Shared Function EndOf(start As Point, text As String) As Point
            Dim parts As String() = Common.StringItem.Split(text)
            If parts.Length = 1 Then Return New Point(start.X + parts(0).Length, start.Y)
            Return New Point(parts(parts.Length - 1).Length, start.Y + parts.Length - 1)
        End Function

        Friend Function InsertText(pos As Point, text As String) As Point
            Return ReplaceText(pos, pos, text)
        End Function

        Friend Function DeleteText(a As Point, b As Point) As String
            Dim old As String = GetText(a, b)
            ReplaceText(a, b, "")
            Return old
        End Function

        ''' <summary>Replaces the text between a and b (a before b) by text; returns the end of the new text.</summary>
        Friend Function ReplaceText(a As Point, b As Point, text As String) As Point
            a = ValidPosition(a) : b = ValidPosition(b)
            If b.Y < a.Y OrElse (b.Y = a.Y AndAlso b.X < a.X) Then
                Dim t As Point = a : a = b : b = t
            End If
            text = If(text, "")
            Dim old As String = GetText(a, b)
            If old = text Then Return EndOf(a, text)
            If Not _inUndo Then
                Dim last As UndoRecord = If(_undo.Count > 0, _undo(_undo.Count - 1), Nothing)
                If _updateCount = 0 AndAlso old = "" AndAlso text.Length = 1 AndAlso Char.IsLetterOrDigit(text(0)) AndAlso last IsNot Nothing AndAlso
                   last.OldText = "" AndAlso last.NewText.Length > 0 AndAlso Char.IsLetterOrDigit(last.NewText(last.NewText.Length - 1)) AndAlso
                   last.NewText.IndexOf(ChrW(10)) < 0 AndAlso EndOf(last.Start, last.NewText) = a Then
                    ' Letters typed one after another are one undo step.
                    last.NewText &= text
                Else
                    If _updateCount = 0 Then _group += 1
                    _undo.Add(New UndoRecord With {.Start = a, .OldText = old, .NewText = text, .Group = _group, .PosBefore = _position})
                End If
                _redo.Clear()
            End If
            Dim head As String = LineList(a.Y).Substring(0, a.X)
            Dim tail As String = LineList(b.Y).Substring(b.X)
            Dim parts As String() = Common.StringItem.Split(text)
            Dim removed As Integer = b.Y - a.Y
            LineList.RemoveRange(a.Y, removed + 1)
            _colors.RemoveRange(a.Y, removed + 1)
            parts(0) = head & parts(0)
            Dim endPos As New Point(parts(parts.Length - 1).Length, a.Y + parts.Length - 1)
            parts(parts.Length - 1) &= tail
            LineList.InsertRange(a.Y, parts)
            _colors.InsertRange(a.Y, New Short(parts.Length - 1)() {})
            Dim delta As Integer = parts.Length - 1 - removed
            If delta <> 0 Then ShiftLines(a.Y, removed, delta)
            FirstLineUsed = True
            Modified = True
            If _position.Y >= LineList.Count OrElse _position.X > LineList(Math.Min(_position.Y, LineList.Count - 1)).Length Then _position = ValidPosition(_position)
            Notify(NotifyState.Edit Or If(delta <> 0, NotifyState.CountChanged, NotifyState.None) Or NotifyState.UndoChanged)
            Return endPos
        End Function

        ''' <summary>Keeps bookmarks and line styles on their lines after lines were added or removed.</summary>
        Private Sub ShiftLines(firstLine As Integer, removed As Integer, delta As Integer)
            Dim lastOld As Integer = firstLine + removed
            For Each bm As BookMark In BookMarks.ToArray
                If bm.Line > lastOld Then
                    bm.Line += delta
                ElseIf bm.Line > firstLine AndAlso delta < 0 AndAlso bm.Line > firstLine + removed + delta Then
                    BookMarks.Remove(bm)
                End If
            Next
            For Each ls As LineStyle In LineStyles.ToArray
                If ls.Line > lastOld Then
                    ls.Line += delta
                ElseIf ls.Line > firstLine AndAlso delta < 0 AndAlso ls.Line > firstLine + removed + delta Then
                    LineStyles.Remove(ls)
                End If
            Next
        End Sub
#End Region

#Region "Undo"
        Public ReadOnly Property CanUndo As Boolean
            Get
                Return _undo.Count > 0
            End Get
        End Property

        Public ReadOnly Property CanRedo As Boolean
            Get
                Return _redo.Count > 0
            End Get
        End Property

        Public Sub Undo()
            If _undo.Count = 0 Then Return
            Dim g As Integer = _undo(_undo.Count - 1).Group
            _inUndo = True
            BeginUpdate()
            Try
                While _undo.Count > 0 AndAlso _undo(_undo.Count - 1).Group = g
                    Dim r As UndoRecord = _undo(_undo.Count - 1)
                    _undo.RemoveAt(_undo.Count - 1)
                    ReplaceText(r.Start, EndOf(r.Start, r.NewText), r.OldText)
                    _redo.Add(r)
                    Position = r.PosBefore
                End While
            Finally
                EndUpdate()
                _inUndo = False
            End Try
        End Sub

        Public Sub Redo()
            If _redo.Count = 0 Then Return
            Dim g As Integer = _redo(_redo.Count - 1).Group
            _inUndo = True
            BeginUpdate()
            Try
                While _redo.Count > 0 AndAlso _redo(_redo.Count - 1).Group = g
                    Dim r As UndoRecord = _redo(_redo.Count - 1)
                    _redo.RemoveAt(_redo.Count - 1)
                    Position = EndOf(r.Start, r.OldText)
                    Dim e As Point = ReplaceText(r.Start, EndOf(r.Start, r.OldText), r.NewText)
                    _undo.Add(r)
                    Position = e
                End While
            Finally
                EndUpdate()
                _inUndo = False
            End Try
        End Sub

        Friend Sub ClearUndo()
            _undo.Clear()
            _redo.Clear()
        End Sub
#End Region
    End Class

End Namespace
