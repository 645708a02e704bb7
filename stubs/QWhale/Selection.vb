' Stand-in for the outside syntax-editor component: QWhale.Editor.Selection, the selection of an
' editor with clipboard, indent, comment and smart-format commands. Written from the IDE's calls.
Imports QWhale.Syntax
Imports QWhale.Editor.TextSource

Namespace QWhale.Editor

    ''' <summary>The selection runs from an anchor to the caret (Source.Position).</summary>
    Public Class Selection
        Private ReadOnly _owner As SyntaxEdit
        Private _anchor As Point
        Private _updateCount As Integer

        Public Property Options As SelectionOptions
        Public Property InActiveBackColor As Color = SystemColors.ControlLight
        Public Property InActiveForeColor As Color = SystemColors.ControlText

        Friend Sub New(owner As SyntaxEdit)
            _owner = owner
        End Sub

        Private ReadOnly Property Src As TextSource.TextSource
            Get
                Return _owner.Source
            End Get
        End Property

        Friend Sub ResetAnchor()
            _anchor = Src.Position
            _owner.Invalidate()
        End Sub

        Friend Sub MoveCaret(p As Point, extend As Boolean)
            Src.Position = p
            If Not extend Then _anchor = Src.Position
            _owner.MakeVisible(Src.Position)
            Src.Notify(NotifyState.SelectionChanged)
            _owner.Invalidate()
        End Sub

        Friend Sub SetSelection(a As Point, b As Point)
            _anchor = Src.ValidPosition(a)
            Src.Position = b
            Src.Notify(NotifyState.SelectionChanged)
            _owner.Invalidate()
        End Sub

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Src.ValidPosition(_anchor) = Src.Position
            End Get
        End Property

        Friend Function GetRange(ByRef a As Point, ByRef b As Point) As Boolean
            a = Src.ValidPosition(_anchor) : b = Src.Position
            If b.Y < a.Y OrElse (b.Y = a.Y AndAlso b.X < a.X) Then
                Dim t As Point = a : a = b : b = t
            End If
            Return a <> b
        End Function

        Public ReadOnly Property StartPoint As Point
            Get
                Dim a, b As Point
                GetRange(a, b)
                Return a
            End Get
        End Property

        Public ReadOnly Property EndPoint As Point
            Get
                Dim a, b As Point
                GetRange(a, b)
                Return b
            End Get
        End Property

        Public ReadOnly Property SelectedCount As Integer
            Get
                Return SelectedText.Length
            End Get
        End Property

        Public Property SelectedText As String
            Get
                Dim a, b As Point
                If Not GetRange(a, b) Then Return ""
                Return Src.GetText(a, b)
            End Get
            Set(value As String)
                Dim a, b As Point
                GetRange(a, b)
                Dim e As Point = Src.ReplaceText(a, b, value)
                Src.Position = e
                _anchor = e
                _owner.MakeVisible(e)
            End Set
        End Property

        ''' <summary>Selection as a rectangle of text coordinates: X, Y = start column and line, Right, Bottom = end.</summary>
        Public Property SelectionRect As Rectangle
            Get
                Dim a, b As Point
                GetRange(a, b)
                Return Rectangle.FromLTRB(a.X, a.Y, b.X, b.Y)
            End Get
            Set(value As Rectangle)
                SetSelection(New Point(value.Left, value.Top), New Point(value.Right, value.Bottom))
            End Set
        End Property

        ''' <summary>The selection's first line as a client rectangle.</summary>
        Public Function SelectionToScreen() As Rectangle
            Dim a, b As Point
            GetRange(a, b)
            Dim p1 As Point = _owner.TextToScreen(a)
            Dim p2 As Point = _owner.TextToScreen(If(a.Y = b.Y, b, New Point(Src.Lines(a.Y).Length, a.Y)))
            Return New Rectangle(p1.X, p1.Y, Math.Max(1, p2.X - p1.X), _owner.Painter.FontHeight)
        End Function

        Public Sub BeginUpdate()
            _updateCount += 1
        End Sub

        Public Sub EndUpdate()
            If _updateCount > 0 Then _updateCount -= 1
            _owner.Invalidate()
        End Sub

#Region "Editing"
        Public ReadOnly Property CanCopy As Boolean
            Get
                Return Not IsEmpty
            End Get
        End Property
        Public ReadOnly Property CanCut As Boolean
            Get
                Return Not IsEmpty AndAlso Not Src.ReadOnly
            End Get
        End Property
        Public ReadOnly Property CanPaste As Boolean
            Get
                Try
                    Return Not Src.ReadOnly AndAlso Clipboard.ContainsText
                Catch
                    Return False
                End Try
            End Get
        End Property

        Public Sub Copy()
            If IsEmpty Then Return
            Try
                Clipboard.SetText(SelectedText)
            Catch
            End Try
        End Sub

        Public Sub Cut()
            If Not CanCut Then Return
            Copy()
            Delete()
        End Sub

        Public Sub Paste()
            If Src.ReadOnly Then Return
            Dim t As String = Nothing
            Try
                If Clipboard.ContainsText Then t = Clipboard.GetText
            Catch
            End Try
            If Not String.IsNullOrEmpty(t) Then InsertString(t)
        End Sub

        Public Sub Delete()
            If IsEmpty OrElse Src.ReadOnly Then Return
            SelectedText = ""
        End Sub

        Public Sub Clear()
            _anchor = Src.Position
            _owner.Invalidate()
        End Sub

        Public Sub SelectAll()
            Dim y As Integer = Src.Lines.Count - 1
            SetSelection(New Point(0, 0), New Point(Src.Lines(y).Length, y))
        End Sub

        Friend Sub SelectLines(first As Integer, last As Integer)
            If last + 1 < Src.Lines.Count Then
                SetSelection(New Point(0, first), New Point(0, last + 1))
            Else
                SetSelection(New Point(0, first), New Point(Src.Lines(last).Length, last))
            End If
        End Sub

        Friend Sub SelectWord()
            Dim p As Point = Src.Position
            Dim l, r As Integer
            If Src.Lines.GetWord(Src.Lines(p.Y), p.X, l, r) OrElse Src.Lines.GetWord(Src.Lines(p.Y), p.X - 1, l, r) Then
                SetSelection(New Point(l, p.Y), New Point(r + 1, p.Y))
            End If
        End Sub

        ''' <summary>Extends the selection by the line above the caret.</summary>
        Public Sub SelectLineUp()
            Dim p As Point = Src.Position
            If IsEmpty Then _anchor = p
            MoveCaret(New Point(p.X, Math.Max(0, p.Y - 1)), True)
        End Sub

        ''' <summary>Replaces the selection by s (inserts at the caret).</summary>
        Public Sub InsertString(s As String)
            If Src.ReadOnly Then Return
            SelectedText = s
        End Sub

        ''' <summary>Breaks the line at the caret; the new line gets the parser's indent.</summary>
        Public Sub NewLine()
            If Src.ReadOnly Then Return
            Src.BeginUpdate()
            Try
                InsertString(Src.LineTerminator)
                Dim y As Integer = Src.Position.Y
                Dim p As SyntaxParser = _owner.Parser
                Dim indent As Integer = -1
                If p IsNot Nothing AndAlso (p.Options And (SyntaxOptions.AutoIndent Or SyntaxOptions.SmartIndent)) <> 0 Then
                    Try
                        indent = p.GetSmartIndent(y, True)
                        If indent >= 0 Then indent *= _owner.TabSize
                    Catch
                        indent = -1
                    End Try
                End If
                If indent < 0 AndAlso y > 0 Then
                    Dim prev As String = Src.Lines(y - 1)
                    indent = prev.Length - prev.TrimStart.Length
                End If
                If indent > 0 Then
                    Dim s As String = Src.Lines(y)
                    Dim lead As Integer = s.Length - s.TrimStart.Length
                    Src.ReplaceText(New Point(0, y), New Point(lead, y), New String(" "c, indent))
                    Src.Position = New Point(indent, y)
                    _anchor = Src.Position
                End If
            Finally
                Src.EndUpdate()
            End Try
        End Sub

        Private Sub SelectedLineRange(ByRef first As Integer, ByRef last As Integer)
            Dim a, b As Point
            GetRange(a, b)
            first = a.Y
            last = b.Y
            If b.X = 0 AndAlso b.Y > a.Y Then last -= 1
        End Sub

        ''' <summary>Applies f to every selected line (the caret line without a selection) as one undo step.</summary>
        Private Sub ForLines(f As Func(Of String, String))
            If Src.ReadOnly Then Return
            Dim first, last As Integer
            SelectedLineRange(first, last)
            Dim hadSel As Boolean = Not IsEmpty
            Src.BeginUpdate()
            Try
                For y As Integer = first To last
                    Dim s As String = Src.Lines(y)
                    Dim n As String = f(s)
                    If n <> s Then Src.ReplaceText(New Point(0, y), New Point(s.Length, y), n)
                Next
            Finally
                Src.EndUpdate()
            End Try
            If hadSel Then SelectLines(first, last)
        End Sub

        Public Sub Indent()
            Dim ind As String = If(Src.Lines.UseSpaces, New String(" "c, _owner.TabSize), ControlChars.Tab)
            ForLines(Function(s) If(s.Length = 0, s, ind & s))
        End Sub

        Public Sub UnIndent()
            Dim ts As Integer = _owner.TabSize
            ForLines(Function(s)
                         If s.StartsWith(ControlChars.Tab) Then Return s.Substring(1)
                         Dim n As Integer = 0
                         While n < ts AndAlso n < s.Length AndAlso s(n) = " "c
                             n += 1
                         End While
                         Return s.Substring(n)
                     End Function)
        End Sub

        Private Function CommentString() As String
            Dim p As SyntaxParser = _owner.Parser
            Return If(p IsNot Nothing, p.GetSingleLineComment, "//")
        End Function

        ''' <summary>Puts the comment string before every selected line, at the smallest indent of them.</summary>
        Public Sub CommentSelection()
            Dim c As String = CommentString()
            Dim first, last As Integer
            SelectedLineRange(first, last)
            Dim ind As Integer = Integer.MaxValue
            For y As Integer = first To last
                Dim t As String = Src.Lines(y)
                If t.Trim.Length > 0 Then ind = Math.Min(ind, t.Length - t.TrimStart.Length)
            Next
            If ind = Integer.MaxValue Then ind = 0
            ForLines(Function(s) If(s.Length >= ind, s.Substring(0, ind) & c & s.Substring(ind), c & s))
        End Sub

        Public Sub UncommentSelection()
            Dim c As String = CommentString()
            ForLines(Function(s)
                         Dim t As String = s.TrimStart
                         If t.StartsWith(c) Then Return s.Substring(0, s.Length - t.Length) & t.Substring(c.Length)
                         Return s
                     End Function)
        End Sub

        ''' <summary>
        ''' Reparses the text, indents every line as the parser's GetSmartIndent says and applies the
        ''' changes its SmartFormatLine lists; one undo step.
        ''' </summary>
        Public Sub SmartFormatDocument()
            Dim p As SyntaxParser = _owner.Parser
            If p Is Nothing Then Return
            Try
                p.ReparseText()
            Catch
            End Try
            If Src.ReadOnly Then Return
            Dim smart As Boolean = (p.Options And (SyntaxOptions.SmartIndent Or SyntaxOptions.AutoIndent)) <> 0
            Dim caret As Point = Src.Position
            Dim anchor As Point = _anchor
            Dim hadSel As Boolean = Not IsEmpty
            Dim ts As Integer = _owner.TabSize
            ' The formatting undoes together with the change it follows.
            Src.BeginUpdate(True)
            Try
                For y As Integer = 0 To Src.Lines.Count - 1
                    Dim s As String = Src.Lines(y)
                    Dim n As String = s
                    If smart AndAlso s.Trim.Length > 0 Then
                        Dim level As Integer = -1
                        Try
                            level = p.GetSmartIndent(y, True)
                        Catch
                        End Try
                        If level >= 0 Then n = New String(" "c, level * ts) & s.TrimStart
                    End If
                    If n.Length > 0 Then
                        Dim data As Short()
                        If n = s Then
                            data = Src.GetColors(y)
                        Else
                            data = New Short(n.Length - 1) {}
                            p.ParseText(0, y, n, data)
                        End If
                        Dim ops As New TextUndoList
                        Try
                            p.SmartFormatLine(y, n, data, ops)
                        Catch
                            ops.Clear()
                        End Try
                        If ops.Count > 0 Then n = ApplyOps(n, ops)
                    End If
                    If n <> s Then
                        If y = caret.Y Then caret.X = Math.Max(0, caret.X + (n.Length - n.TrimStart.Length) - (s.Length - s.TrimStart.Length))
                        Src.ReplaceText(New Point(0, y), New Point(s.Length, y), n)
                    End If
                Next
            Finally
                Src.EndUpdate()
            End Try
            Src.Position = caret
            ' A selection stays selected (the lines keep their numbers), e.g. a block just commented.
            _anchor = If(hadSel, Src.ValidPosition(anchor), Src.Position)
            _owner.Invalidate()
        End Sub

        ''' <summary>Applies the changes of a line from the last to the first, so earlier starts stay valid.</summary>
        Private Shared Function ApplyOps(s As String, ops As ITextUndoList) As String
            Dim l As New List(Of TextUndo)
            For Each o As Object In ops
                If TypeOf o Is TextUndo Then l.Add(DirectCast(o, TextUndo))
            Next
            Dim idx As New List(Of Integer)
            For i As Integer = 0 To l.Count - 1
                idx.Add(i)
            Next
            idx.Sort(Function(a, b) If(l(a).Start <> l(b).Start, l(b).Start.CompareTo(l(a).Start), b.CompareTo(a)))
            For Each i As Integer In idx
                Dim u As TextUndo = l(i)
                If u.Start < 0 OrElse u.Start > s.Length Then Continue For
                Dim len As Integer = Math.Min(u.Len, s.Length - u.Start)
                s = s.Substring(0, u.Start) & u.Text & s.Substring(u.Start + len)
            Next
            Return s
        End Function
#End Region
    End Class

End Namespace
