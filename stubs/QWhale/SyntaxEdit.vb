' Stand-in for the outside syntax-editor component: QWhale.Editor.SyntaxEdit, the editor control.
' It draws the lines of its TextSource in the lexer's colours (with the CustomDraw hook), the
' gutter with line numbers, bookmarks and outline buttons, line styles and the selection, and
' handles caret, selection, keys, mouse, clipboard, undo, search, go to line, load and save, and
' code completion through the parser's overrides. Written from the IDE's calls.
Imports System.ComponentModel
Imports System.IO
Imports System.Text.RegularExpressions
Imports QWhale.Common
Imports QWhale.Syntax
Imports QWhale.Syntax.CodeCompletion
Imports QWhale.Editor.TextSource
Imports QWhale.Editor.CodeCompletion

Namespace QWhale.Editor

    ''' <summary>Scroll bars of the editor; they hand the keyboard focus back to it.</summary>
    Friend Class EditVScrollBar
        Inherits VScrollBar
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Parent?.Focus()
        End Sub
    End Class

    Friend Class EditHScrollBar
        Inherits HScrollBar
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Parent?.Focus()
        End Sub
    End Class

    Public Class SyntaxEdit
        Inherits Control
        Implements ISyntaxEdit

        Private _source As TextSource.TextSource
        Private _lexer As QWhale.Syntax.Lexer.ILexer
        Private _selection As Selection
        Private ReadOnly _painter As New Painter
        Private ReadOnly _vs As New EditVScrollBar
        Private ReadOnly _hs As New EditHScrollBar
        Private _top As Integer
        Private _left As Integer
        Private _visible As New List(Of Integer)
        Private _visibleDirty As Boolean = True
        Private _borderStyle As EditBorderStyle = EditBorderStyle.Fixed3D
        Private _box As ICodeCompletionBox
        Private _hint As ICodeCompletionHint
        Private ReadOnly _parseTimer As New Timer With {.Interval = 400}
        Private ReadOnly _completionTimer As New Timer
        Private ReadOnly _hoverTimer As New Timer
        Private _hoverPoint As New Point(-1, -1)
        Private _hoverWord As New Point(-1, -1)
        Private _completionChar As Char
        Private _mouseSelecting As Boolean
        Private _lastQuickInfo As New Point(-1, -1)
        Private _searchDialog As Form
        Private _painting As Boolean

        Public ReadOnly Property Gutter As New Gutter
        Public ReadOnly Property Braces As New Braces
        Public ReadOnly Property LineSeparator As New LineSeparator
        Public ReadOnly Property Scrolling As New Scrolling
        Public ReadOnly Property EditMargin As New EditMargin
        Public ReadOnly Property SyntaxPaint As New SyntaxPaint
        Public ReadOnly Property LineStyles As New LineStyleDefs
        Public ReadOnly Property Outlining As New Outlining
        Public ReadOnly Property DisplayLines As DisplayStrings
        Public ReadOnly Property Printing As EditPrinting
        ''' <summary>Key bindings of the editor's own commands; removing one leaves that key to the form.</summary>
        Public ReadOnly Property KeyList As New Dictionary(Of Keys, Action)
        ''' <summary>The second keys of the two-key commands that start with Ctrl+K (bookmarks, code snippets).</summary>
        Public ReadOnly Property ChordKeyList As New Dictionary(Of Keys, Action)
        Private _chord As Boolean
        Public Property AutoCorrectDelimiters As Char() = New Char() {}
        Public Property AutoCorrection As Boolean
        Public Property UseDefaultMenu As Boolean = True
        Public Property SearchOptions As SearchOptions
        Public Property CodeCompletionFlags As CodeCompletionFlags

        Public Event ModifiedChanged As EventHandler
        Public Event SourceStateChanged(sender As Object, e As NotifyEventArgs)
        Public Event CustomDraw(sender As Object, e As CustomDrawEventArgs)

        Public Sub New()
            MyBase.New()
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
            DisplayLines = New DisplayStrings(Me)
            Printing = New EditPrinting(Me)
            Gutter.Owner = Me
            Outlining.Owner = Me
            _selection = New Selection(Me)
            BackColor = SystemColors.Window
            Cursor = Cursors.IBeam
            Font = New Font("Courier New", 10)
            _vs.Dock = DockStyle.Right
            _hs.Dock = DockStyle.Bottom
            _vs.Cursor = Cursors.Default
            _hs.Cursor = Cursors.Default
            Controls.Add(_vs)
            Controls.Add(_hs)
            AddHandler _vs.ValueChanged, Sub() SetTop(_vs.Value)
            AddHandler _hs.ValueChanged, Sub()
                                             _left = _hs.Value
                                             Invalidate()
                                         End Sub
            AddHandler _parseTimer.Tick, AddressOf ParseTimer_Tick
            AddHandler _completionTimer.Tick, AddressOf CompletionTimer_Tick
            AddHandler _hoverTimer.Tick, AddressOf HoverTimer_Tick
            AllowDrop = True
            Source = New TextSource.TextSource
            InitKeyList()
        End Sub

        Public Sub New(container As IContainer)
            Me.New()
            If container IsNot Nothing Then container.Add(Me)
        End Sub

        Private Sub InitKeyList()
            KeyList(Keys.Control Or Keys.F) = Sub() ShowSearchDialog()
            KeyList(Keys.Control Or Keys.H) = Sub() ShowSearchDialog()
            KeyList(Keys.F3) = Sub() FindNext()
            KeyList(Keys.Shift Or Keys.F3) = Sub() FindPrevious()
            KeyList(Keys.Control Or Keys.G) = Sub() DisplayGotoLineDialog(FindForm())
            KeyList(Keys.Control Or Keys.Z) = Sub() Source.Undo()
            KeyList(Keys.Control Or Keys.Y) = Sub() Source.Redo()
            KeyList(Keys.Control Or Keys.C) = Sub() Selection.Copy()
            KeyList(Keys.Control Or Keys.Insert) = Sub() Selection.Copy()
            KeyList(Keys.Control Or Keys.X) = Sub() Selection.Cut()
            KeyList(Keys.Shift Or Keys.Delete) = Sub() Selection.Cut()
            KeyList(Keys.Control Or Keys.V) = Sub() Selection.Paste()
            KeyList(Keys.Shift Or Keys.Insert) = Sub() Selection.Paste()
            KeyList(Keys.Control Or Keys.A) = Sub() Selection.SelectAll()
            KeyList(Keys.Control Or Keys.Space) = Sub() RunCompletion(CodeCompletionType.ListMembers, ChrW(0))
            KeyList(Keys.Control Or Keys.Shift Or Keys.Space) = Sub() RunCompletion(CodeCompletionType.ParameterInfo, ChrW(0))
            KeyList(Keys.Control Or Keys.K) = Sub() _chord = True
            ChordKeyList(Keys.K) = Sub()
                                       _source.BookMarks.ToggleBookMark(_source.Position)
                                       Invalidate()
                                   End Sub
            ChordKeyList(Keys.N) = Sub() GotoBookMark(True)
            ChordKeyList(Keys.P) = Sub() GotoBookMark(False)
            ChordKeyList(Keys.X) = Sub() CodeSnippets()
        End Sub

        ''' <summary>Moves to the next (or previous) bookmark, round the end of the text.</summary>
        Private Sub GotoBookMark(forward As Boolean)
            Dim marks As BookMarks = _source.BookMarks
            If marks.Count = 0 Then Return
            Dim y As Integer = _source.Position.Y
            ' The list is kept in line order (BookMarks.SetBookMark).
            Dim target As Integer = If(forward, marks(0).Line, marks(marks.Count - 1).Line)
            For i As Integer = 0 To marks.Count - 1
                Dim l As Integer = marks(If(forward, i, marks.Count - 1 - i)).Line
                If (forward AndAlso l > y) OrElse (Not forward AndAlso l < y) Then
                    target = l
                    Exit For
                End If
            Next
            MoveToLine(target)
        End Sub

#Region "Text, source and lexer"
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Source As TextSource.TextSource Implements ISyntaxEdit.Source
            Get
                Return _source
            End Get
            Set(value As TextSource.TextSource)
                If value Is Nothing OrElse value Is _source Then Return
                If _source IsNot Nothing Then RemoveHandler _source.StateChanged, AddressOf Source_StateChanged
                _source = value
                AddHandler _source.StateChanged, AddressOf Source_StateChanged
                AttachLexer()
                _visibleDirty = True
                Invalidate()
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Lexer As QWhale.Syntax.Lexer.ILexer Implements ISyntaxEdit.Lexer
            Get
                Return _lexer
            End Get
            Set(value As QWhale.Syntax.Lexer.ILexer)
                If value Is _lexer Then Return
                Dim old As QWhale.Syntax.Lexer.Lexer = TryCast(_lexer, QWhale.Syntax.Lexer.Lexer)
                If old IsNot Nothing Then RemoveHandler old.Notification, AddressOf Lexer_Notification
                _lexer = value
                Dim nl As QWhale.Syntax.Lexer.Lexer = TryCast(_lexer, QWhale.Syntax.Lexer.Lexer)
                If nl IsNot Nothing Then AddHandler nl.Notification, AddressOf Lexer_Notification
                SyntaxPaint.Lexer = value
                AttachLexer()
                If _lexer IsNot Nothing Then _parseTimer.Start()
                Invalidate()
            End Set
        End Property

        Private Sub AttachLexer()
            If _source Is Nothing Then Return
            _source.Lexer = _lexer
            Dim p As SyntaxParser = TryCast(_lexer, SyntaxParser)
            If p IsNot Nothing Then p.Strings = _source.Lines
            _source.FormatText()
        End Sub

        Friend ReadOnly Property Parser As SyntaxParser
            Get
                Return TryCast(_lexer, SyntaxParser)
            End Get
        End Property

        Public ReadOnly Property Lines As SyntaxStrings
            Get
                Return _source.Lines
            End Get
        End Property

        Public ReadOnly Property Strings As SyntaxStrings
            Get
                Return _source.Lines
            End Get
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Overrides Property Text As String
            Get
                If _source Is Nothing Then Return ""
                Return _source.Text
            End Get
            Set(value As String)
                If _source Is Nothing Then Return
                _source.Text = value
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Modified As Boolean
            Get
                Return _source.Modified
            End Get
            Set(value As Boolean)
                _source.Modified = value
            End Set
        End Property

        Public Property [ReadOnly] As Boolean
            Get
                Return _source.ReadOnly
            End Get
            Set(value As Boolean)
                _source.ReadOnly = value
            End Set
        End Property

        Public Property NavigateOptions As NavigateOptions
            Get
                Return _source.NavigateOptions
            End Get
            Set(value As NavigateOptions)
                _source.NavigateOptions = value
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Selection As Selection
            Get
                Return _selection
            End Get
            Set(value As Selection)
                If value IsNot Nothing Then _selection = value
            End Set
        End Property

        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property Position As Point Implements ISyntaxEdit.Position
            Get
                Return _source.Position
            End Get
            Set(value As Point)
                _source.Position = value
                _selection.ResetAnchor()
                MakeVisible(_source.Position)
            End Set
        End Property

        Public ReadOnly Property Painter As IPainter
            Get
                Return _painter
            End Get
        End Property

        Public Property BorderStyle As EditBorderStyle
            Get
                Return _borderStyle
            End Get
            Set(value As EditBorderStyle)
                _borderStyle = value
                Invalidate()
            End Set
        End Property

        Public Overrides Property Font As Font
            Get
                Return MyBase.Font
            End Get
            Set(value As Font)
                MyBase.Font = value
                _painter.Font = value
                UpdateScrollBars()
                Invalidate()
            End Set
        End Property

        Private Sub Source_StateChanged(sender As Object, state As NotifyState)
            If (state And (NotifyState.Edit Or NotifyState.CountChanged)) <> 0 Then
                _visibleDirty = True
                _parseTimer.Stop()
                _parseTimer.Start()
            End If
            If (state And NotifyState.ModifiedChanged) <> 0 Then RaiseEvent ModifiedChanged(Me, EventArgs.Empty)
            If (state And NotifyState.PositionChanged) <> 0 Then
                If (state And NotifyState.CenterLine) <> 0 Then CenterLine(_source.Position.Y)
                If _hint IsNot Nothing AndAlso _hint.Visible AndAlso _hint.StartPos.Y <> _source.Position.Y Then _hint.Close(False)
            End If
            UpdateScrollBars()
            Invalidate()
            RaiseEvent SourceStateChanged(Me, New NotifyEventArgs(state))
        End Sub

        Private Sub Lexer_Notification(sender As Object, e As EventArgs)
            TakeOutlines()
            Invalidate()
        End Sub

        ''' <summary>After an edit, the parser parses the text again and its outlines are taken.</summary>
        Private Sub ParseTimer_Tick(sender As Object, e As EventArgs)
            _parseTimer.Stop()
            Dim p As SyntaxParser = Parser
            If p Is Nothing OrElse IsDisposed Then Return
            Try
                p.ReparseText()
            Catch
            End Try
            TakeOutlines()
            Invalidate()
        End Sub

        ''' <summary>Parses now when an edit is still waiting for its parse.</summary>
        Friend Sub EnsureParsed()
            If _parseTimer.Enabled Then ParseTimer_Tick(Me, EventArgs.Empty)
        End Sub

        Private Sub TakeOutlines()
            Dim p As SyntaxParser = Parser
            If p Is Nothing Then Return
            If Not Outlining.AllowOutlining AndAlso (p.Options And SyntaxOptions.Outline) = 0 Then Return
            Dim l As New List(Of IRange)
            Try
                p.Outline(l)
            Catch
                Return
            End Try
            Outlining.SetOutlineRanges(l)
        End Sub

        Friend Sub OutlineChanged()
            _visibleDirty = True
            UpdateScrollBars()
            Invalidate()
        End Sub
#End Region

#Region "Display lines"
        Friend ReadOnly Property VisibleLines As List(Of Integer)
            Get
                If _visibleDirty Then
                    _visibleDirty = False
                    Dim l As New List(Of Integer)(_source.Lines.Count)
                    Dim hideTo As Integer = -1
                    Dim starts As New Dictionary(Of Integer, Integer)
                    If Outlining.AllowOutlining Then
                        For Each r As OutlineRange In Outlining.Ranges
                            If Not r.Visible Then
                                Dim e As Integer = 0
                                starts.TryGetValue(r.StartPoint.Y, e)
                                starts(r.StartPoint.Y) = Math.Max(e, r.EndPoint.Y)
                            End If
                        Next
                    End If
                    For i As Integer = 0 To _source.Lines.Count - 1
                        If i > hideTo Then
                            l.Add(i)
                            Dim e As Integer
                            If starts.TryGetValue(i, e) Then hideTo = e
                        End If
                    Next
                    _visible = l
                End If
                Return _visible
            End Get
        End Property

        Friend Function TextLineOf(displayLine As Integer) As Integer
            Dim v = VisibleLines
            If displayLine < 0 OrElse v.Count = 0 Then Return 0
            If displayLine >= v.Count Then Return v(v.Count - 1)
            Return v(displayLine)
        End Function

        Friend Function DisplayLineOf(textLine As Integer) As Integer
            Dim v = VisibleLines
            Dim i As Integer = v.BinarySearch(textLine)
            If i < 0 Then i = Math.Max(0, (Not i) - 1)
            Return i
        End Function

        Private ReadOnly Property LineHeight As Integer
            Get
                Return _painter.FontHeight
            End Get
        End Property

        Private ReadOnly Property TextLeft As Integer
            Get
                Return Gutter.Width + If(Outlining.AllowOutlining, 12, 0) + 4
            End Get
        End Property

        Private ReadOnly Property VisibleRows As Integer
            Get
                Return Math.Max(1, (ClientSize.Height - If(_hs.Visible, _hs.Height, 0)) \ LineHeight)
            End Get
        End Property

        Private Sub SetTop(v As Integer)
            v = Math.Max(0, Math.Min(v, Math.Max(0, VisibleLines.Count - 1)))
            If v <> _top Then
                _top = v
                If _hint IsNot Nothing AndAlso _hint.Visible Then _hint.Close(False)
                If _box IsNot Nothing AndAlso _box.Visible Then _box.Close(False)
                If _vs.Value <> Math.Min(v, _vs.Maximum) Then _vs.Value = Math.Min(v, _vs.Maximum)
                Invalidate()
            End If
        End Sub

        Private Sub UpdateScrollBars()
            If _source Is Nothing Then Return
            Dim n As Integer = VisibleLines.Count
            _vs.Maximum = Math.Max(0, n - 1 + VisibleRows - 1)
            _vs.LargeChange = VisibleRows
            _vs.SmallChange = 1
            If _top > n - 1 Then SetTop(n - 1)
            Dim maxLen As Integer = 0
            For Each s As String In _source.LineList
                If s.Length > maxLen Then maxLen = s.Length
            Next
            Dim cols As Integer = Math.Max(1, (ClientSize.Width - TextLeft - _vs.Width) \ _painter.FontWidth)
            _hs.Maximum = Math.Max(0, maxLen + cols - 1)
            _hs.LargeChange = cols
        End Sub

        ''' <summary>Scrolls so that the text position is shown.</summary>
        Friend Sub MakeVisible(p As Point)
            If Not IsHandleCreated AndAlso _source Is Nothing Then Return
            If Outlining.IsHidden(p.Y) Then
                For Each r As OutlineRange In Outlining.Ranges
                    If Not r.Visible AndAlso p.Y > r.StartPoint.Y AndAlso p.Y <= r.EndPoint.Y Then r.Visible = True
                Next
                OutlineChanged()
            End If
            Dim d As Integer = DisplayLineOf(p.Y)
            If d < _top Then
                SetTop(d)
            ElseIf d >= _top + VisibleRows Then
                SetTop(d - VisibleRows + 1)
            End If
            Dim cols As Integer = Math.Max(1, (ClientSize.Width - TextLeft - _vs.Width) \ _painter.FontWidth)
            If p.X < _left Then
                _hs.Value = Math.Max(0, p.X - 4)
            ElseIf p.X >= _left + cols Then
                _hs.Value = Math.Min(_hs.Maximum, p.X - cols + 4)
            End If
        End Sub

        Private Sub CenterLine(line As Integer)
            SetTop(DisplayLineOf(line) - VisibleRows \ 2)
        End Sub

        ''' <summary>Client point to (column, display line).</summary>
        Public Function ScreenToDisplay(x As Integer, y As Integer) As Point
            Dim row As Integer = _top + Math.Max(0, y) \ LineHeight
            Dim col As Integer = _left + Math.Max(0, (x - TextLeft + _painter.FontWidth \ 2)) \ _painter.FontWidth
            Return New Point(col, row)
        End Function

        ''' <summary>Client point to a text position.</summary>
        Friend Function ScreenToText(x As Integer, y As Integer) As Point
            Dim d As Point = ScreenToDisplay(x, y)
            Return _source.ValidPosition(New Point(d.X, TextLineOf(d.Y)))
        End Function

        ''' <summary>Text position to the client point of its top left corner.</summary>
        Friend Function TextToScreen(p As Point) As Point
            Return New Point(TextLeft + (p.X - _left) * _painter.FontWidth, (DisplayLineOf(p.Y) - _top) * LineHeight)
        End Function
#End Region

#Region "Painting"
        Private Function StyleOf(code As Integer) As QWhale.Syntax.Lexer.ILexStyle
            If _lexer Is Nothing OrElse code <= 0 Then Return Nothing
            Dim st = _lexer.Scheme.Styles
            If code - 1 < st.Count Then Return st(code - 1)
            Return Nothing
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            _painting = True
            Try
                PaintText(e)
            Finally
                _painting = False
            End Try
            MyBase.OnPaint(e)
        End Sub

        Private Sub PaintText(e As PaintEventArgs)
            Dim g As Graphics = e.Graphics
            g.Clear(If(BackColor = Color.Empty, SystemColors.Window, BackColor))
            _painter.Graphics = g
            _painter.Font = Font
            Dim lh As Integer = LineHeight, cw As Integer = _painter.FontWidth
            Dim tl As Integer = TextLeft
            Dim width As Integer = ClientSize.Width - If(_vs.Visible, _vs.Width, 0)
            Dim selA As Point, selB As Point
            Dim hasSel As Boolean = _selection.GetRange(selA, selB)
            Dim v = VisibleLines
            Dim parser As SyntaxParser = Me.Parser
            Using gutterBrush As New SolidBrush(Color.FromArgb(240, 240, 240))
                g.FillRectangle(gutterBrush, 0, 0, tl - 4, ClientSize.Height)
            End Using
            For row As Integer = 0 To VisibleRows
                Dim d As Integer = _top + row
                If d >= v.Count Then Exit For
                Dim line As Integer = v(d)
                Dim y As Integer = row * lh
                Dim s As String = _source.Lines(line)
                ' line style
                Dim lsIndex As Integer = _source.LineStyles.GetLineStyle(line)
                Dim lsDef As LineStyleDef = If(lsIndex >= 0 AndAlso lsIndex < LineStyles.Count, LineStyles(lsIndex), Nothing)
                If lsDef IsNot Nothing AndAlso lsDef.BackColor <> Color.Empty Then
                    Using b As New SolidBrush(lsDef.BackColor)
                        Dim w As Integer = If((lsDef.Options And LineStyleOptions.BeyondEol) <> 0, width - tl, Math.Max(cw, (s.Length - _left) * cw))
                        g.FillRectangle(b, tl, y, w, lh)
                    End Using
                End If
                ' selection
                If hasSel AndAlso line >= selA.Y AndAlso line <= selB.Y Then
                    Dim x0 As Integer = If(line = selA.Y, selA.X, 0)
                    Dim x1 As Integer = If(line = selB.Y, selB.X, s.Length + 1)
                    Using b As New SolidBrush(If(Focused, SystemColors.Highlight, _selection.InActiveBackColor))
                        g.FillRectangle(b, tl + (x0 - _left) * cw, y, Math.Max(0, x1 - x0) * cw, lh)
                    End Using
                End If
                ' text in runs of one colour code
                Dim colors As Short() = _source.GetColors(line)
                Dim i As Integer = 0
                While i < s.Length
                    Dim code As Integer = If(colors IsNot Nothing AndAlso i < colors.Length, colors(i), 0)
                    Dim sel As Boolean = hasSel AndAlso IsInside(New Point(i, line), selA, selB)
                    Dim j As Integer = i + 1
                    While j < s.Length AndAlso If(colors IsNot Nothing AndAlso j < colors.Length, colors(j), 0) = code AndAlso (hasSel AndAlso IsInside(New Point(j, line), selA, selB)) = sel
                        j += 1
                    End While
                    If j > _left Then
                        Dim st = StyleOf(code)
                        _painter.TextColor = If(st IsNot Nothing, st.ForeColor, ForeColor)
                        _painter.FontStyle = If(st IsNot Nothing, st.FontStyle, FontStyle.Regular)
                        _painter.BackColor = Color.Empty
                        If lsDef IsNot Nothing AndAlso lsDef.ForeColor <> Color.Empty Then _painter.TextColor = lsDef.ForeColor
                        Dim ce As New CustomDrawEventArgs With {.DrawStage = DrawStage.Start, .DrawState = DrawState.Background Or DrawState.Text Or If(sel, DrawState.Selected, DrawState.None), .Painter = _painter}
                        ce.DrawInfo.Line = d
                        ce.DrawInfo.Char = i
                        ce.DrawInfo.Style = code
                        ce.DrawInfo.Text = s.Substring(i, j - i)
                        RaiseEvent CustomDraw(Me, ce)
                        If sel AndAlso Focused Then _painter.TextColor = SystemColors.HighlightText
                        Dim a As Integer = Math.Max(i, _left)
                        _painter.DrawText(s.Substring(a, j - a), tl + (a - _left) * cw, y)
                    End If
                    i = j
                End While
                _painter.FontStyle = FontStyle.Regular
                ' collapsed marker
                Dim rng As OutlineRange = If(Outlining.AllowOutlining, Outlining.RangeAt(line), Nothing)
                If rng IsNot Nothing AndAlso Not rng.Visible Then
                    Dim x As Integer = tl + (s.Length + 1 - _left) * cw
                    Dim txt As String = If(String.IsNullOrEmpty(rng.DisplayText), "...", rng.DisplayText)
                    If txt.Length > 40 Then txt = "..."
                    g.DrawRectangle(Pens.Gray, x - 1, y, txt.Length * cw + 2, lh - 1)
                    _painter.TextColor = Color.Gray
                    _painter.DrawText(txt, x, y)
                End If
                ' content divider
                If parser IsNot Nothing AndAlso LineSeparator.Options <> SeparatorOptions.None Then
                    Dim div As Boolean
                    Try
                        div = parser.IsContentDivider(line)
                    Catch
                    End Try
                    If div Then
                        Using pen As New Pen(LineSeparator.LineColor)
                            g.DrawLine(pen, tl, y + lh - 1, width, y + lh - 1)
                        End Using
                    End If
                End If
                PaintGutterLine(g, line, y, lh, rng)
            Next
            PaintBraces(g, lh, cw, tl)
            If EditMargin.ColumnsVisible AndAlso EditMargin.ColumnPositions.Length > 0 Then
                Dim x As Integer = tl + (EditMargin.ColumnPositions(0) - _left) * cw
                Using pen As New Pen(EditMargin.ColumnColor)
                    g.DrawLine(pen, x, 0, x, ClientSize.Height)
                End Using
            End If
            ' caret
            If Focused Then
                Dim c As Point = TextToScreen(_source.Position)
                If c.Y >= 0 AndAlso c.X >= tl Then g.FillRectangle(Brushes.Black, c.X, c.Y, 2, lh)
            End If
            If _borderStyle <> EditBorderStyle.None Then ControlPaint.DrawBorder(g, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            _painter.Graphics = Nothing
        End Sub

        ''' <summary>With BracesOptions set, the bracket at the caret and its partner are drawn in Braces.ForeColor.</summary>
        Private Sub PaintBraces(g As Graphics, lh As Integer, cw As Integer, tl As Integer)
            If Braces.BracesOptions = BracesOptions.None Then Return
            Dim p As Point = _source.Position
            Dim s As String = _source.Lines(p.Y)
            Dim a As Point = New Point(-1, -1)
            If p.X < s.Length AndAlso "()[]".IndexOf(s(p.X)) >= 0 Then
                a = p
            ElseIf p.X > 0 AndAlso p.X - 1 < s.Length AndAlso "()[]".IndexOf(s(p.X - 1)) >= 0 Then
                a = New Point(p.X - 1, p.Y)
            End If
            If a.X < 0 Then Return
            Dim b As Point = MatchingBrace(a)
            If b.X < 0 Then Return
            For Each q As Point In New Point() {a, b}
                If Outlining.IsHidden(q.Y) Then Continue For
                Dim c As Point = TextToScreen(q)
                If c.Y < 0 OrElse c.X < tl Then Continue For
                Using br As New SolidBrush(Color.FromArgb(220, 220, 220))
                    g.FillRectangle(br, c.X, c.Y, cw, lh)
                End Using
                _painter.Graphics = g
                _painter.TextColor = Braces.ForeColor
                _painter.FontStyle = FontStyle.Bold
                _painter.DrawText(_source.Lines(q.Y)(q.X).ToString, c.X, c.Y)
                _painter.FontStyle = FontStyle.Regular
            Next
        End Sub

        Private Function MatchingBrace(a As Point) As Point
            Dim open As Char = _source.Lines(a.Y)(a.X)
            Dim pairs As String = "()[]"
            Dim k As Integer = pairs.IndexOf(open)
            Dim other As Char = pairs(k Xor 1)
            Dim dirn As Integer = If(k Mod 2 = 0, 1, -1)
            Dim depth As Integer = 0
            Dim y As Integer = a.Y, x As Integer = a.X
            Dim steps As Integer = 0
            While steps < 20000
                Dim s As String = _source.Lines(y)
                If x >= 0 AndAlso x < s.Length Then
                    If s(x) = open Then
                        depth += 1
                    ElseIf s(x) = other Then
                        depth -= 1
                        If depth = 0 Then Return New Point(x, y)
                    End If
                End If
                x += dirn
                steps += 1
                If x < 0 OrElse x >= s.Length Then
                    y += dirn
                    If y < 0 OrElse y >= _source.Lines.Count OrElse Math.Abs(y - a.Y) > 200 Then Exit While
                    x = If(dirn > 0, 0, _source.Lines(y).Length - 1)
                End If
            End While
            Return New Point(-1, -1)
        End Function

        Private Sub PaintGutterLine(g As Graphics, line As Integer, y As Integer, lh As Integer, rng As OutlineRange)
            If (Gutter.Options And GutterOptions.PaintLineNumbers) <> 0 Then
                Dim n As String = (line + 1).ToString
                Using b As New SolidBrush(Gutter.LineNumbersForeColor)
                    Dim sz As SizeF = g.MeasureString(n, Font)
                    g.DrawString(n, Font, b, Gutter.Width - Gutter.LineNumbersRightIndent - sz.Width, y)
                End Using
            End If
            If _source.BookMarks.FindBookMark(line) IsNot Nothing Then
                g.FillRectangle(Brushes.SteelBlue, 2, y + 2, 8, lh - 4)
            End If
            If rng IsNot Nothing Then
                Dim x As Integer = Gutter.Width + 1
                Dim top As Integer = y + (lh - 9) \ 2
                g.FillRectangle(Brushes.White, x, top, 8, 8)
                g.DrawRectangle(Pens.Gray, x, top, 8, 8)
                g.DrawLine(Pens.Black, x + 2, top + 4, x + 6, top + 4)
                If Not rng.Visible Then g.DrawLine(Pens.Black, x + 4, top + 2, x + 4, top + 6)
            End If
        End Sub

        Friend Shared Function IsInside(p As Point, a As Point, b As Point) As Boolean
            If p.Y < a.Y OrElse p.Y > b.Y Then Return False
            If p.Y = a.Y AndAlso p.X < a.X Then Return False
            If p.Y = b.Y AndAlso p.X >= b.X Then Return False
            Return True
        End Function

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            UpdateScrollBars()
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            Invalidate()
        End Sub

        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e)
            ' A quick-info tip goes when the editor does, e.g. when the search dialog opens.
            If _hint IsNot Nothing AndAlso _hint.Visible AndAlso TypeOf _hint.Provider Is QuickInfo Then _hint.Close(False)
            Invalidate()
        End Sub
#End Region

#Region "Mouse"
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            If _hint IsNot Nothing AndAlso _hint.Visible Then _hint.Close(False)
            If _box IsNot Nothing AndAlso _box.Visible Then _box.Close(False)
            Dim p As Point = ScreenToText(e.X, e.Y)
            If e.Button = MouseButtons.Left Then
                If Outlining.AllowOutlining AndAlso e.X >= Gutter.Width AndAlso e.X < TextLeft Then
                    Dim r As OutlineRange = Outlining.RangeAt(p.Y)
                    If r IsNot Nothing Then
                        r.Visible = Not r.Visible
                        OutlineChanged()
                    End If
                ElseIf e.X < Gutter.Width Then
                    _selection.SelectLines(p.Y, p.Y)
                Else
                    If (ModifierKeys And Keys.Shift) <> 0 Then
                        _selection.MoveCaret(p, True)
                    Else
                        Position = p
                    End If
                    If e.Clicks = 2 Then _selection.SelectWord()
                    _mouseSelecting = True
                End If
            ElseIf e.Button = MouseButtons.Right Then
                If Not _selection.IsEmpty AndAlso IsInside(p, _selection.StartPoint, _selection.EndPoint) Then
                ElseIf e.X >= TextLeft Then
                    Position = p
                End If
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If _mouseSelecting AndAlso e.Button = MouseButtons.Left Then
                _selection.MoveCaret(ScreenToText(e.X, e.Y), True)
            ElseIf e.Button = MouseButtons.None AndAlso e.X >= TextLeft Then
                ' Resting the mouse on a word shows its quick info (parser option QuickInfoTips).
                Dim p As Point = ScreenToText(e.X - _painter.FontWidth \ 2, e.Y)
                If p <> _hoverPoint Then
                    _hoverPoint = p
                    If _hoverWord.Y >= 0 AndAlso _hint IsNot Nothing AndAlso _hint.Visible AndAlso TypeOf _hint.Provider Is QuickInfo Then
                        If p.Y <> _hoverWord.Y OrElse p.X < _hoverWord.X OrElse p.X >= _hoverWord.X + Math.Max(1, GetWordLength(p)) Then _hint.Close(False)
                    End If
                    _hoverTimer.Stop()
                    _hoverTimer.Interval = SyntaxConsts.DefaultCompletionDelay
                    _hoverTimer.Start()
                End If
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Private Function GetWordLength(p As Point) As Integer
            Dim l, r As Integer
            If _source.Lines.GetWord(_source.Lines(p.Y), p.X, l, r) Then Return r - l + 1
            Return 0
        End Function

        Private Sub HoverTimer_Tick(sender As Object, e As EventArgs)
            _hoverTimer.Stop()
            Dim p As SyntaxParser = Parser
            If p Is Nothing OrElse (p.Options And SyntaxOptions.QuickInfoTips) = 0 OrElse Not Focused Then Return
            If _box IsNot Nothing AndAlso _box.Visible Then Return
            If Not ClientRectangle.Contains(PointToClient(MousePosition)) Then Return
            Dim hp As Point = _hoverPoint
            If hp.Y < 0 OrElse hp.Y >= _source.Lines.Count Then Return
            Dim l, r As Integer
            If Not _source.Lines.GetWord(_source.Lines(hp.Y), hp.X, l, r) Then Return
            If _hint IsNot Nothing AndAlso _hint.Visible AndAlso _hoverWord = New Point(l, hp.Y) Then Return
            _hoverWord = New Point(l, hp.Y)
            RunCompletion(CodeCompletionType.QuickInfo, ChrW(0), New Point(r + 1, hp.Y))
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _mouseSelecting = False
            MyBase.OnMouseUp(e)
            If e.Button = MouseButtons.Right AndAlso ContextMenuStrip Is Nothing AndAlso UseDefaultMenu Then DefaultMenu().Show(Me, e.Location)
        End Sub

        Private _defaultMenu As ContextMenuStrip

        ''' <summary>The editor's own menu: undo, redo, clipboard and select all.</summary>
        Private Function DefaultMenu() As ContextMenuStrip
            If _defaultMenu Is Nothing Then
                _defaultMenu = New ContextMenuStrip
                Dim add = Sub(t As String, a As Action, en As Func(Of Boolean))
                              Dim it As New ToolStripMenuItem(t)
                              AddHandler it.Click, Sub() a()
                              it.Tag = en
                              _defaultMenu.Items.Add(it)
                          End Sub
                add("Undo", Sub() _source.Undo(), Function() _source.CanUndo)
                add("Redo", Sub() _source.Redo(), Function() _source.CanRedo)
                _defaultMenu.Items.Add(New ToolStripSeparator)
                add("Cut", Sub() _selection.Cut(), Function() _selection.CanCut)
                add("Copy", Sub() _selection.Copy(), Function() _selection.CanCopy)
                add("Paste", Sub() _selection.Paste(), Function() _selection.CanPaste)
                add("Delete", Sub() _selection.Delete(), Function() _selection.CanCut)
                _defaultMenu.Items.Add(New ToolStripSeparator)
                add("Select All", Sub() _selection.SelectAll(), Function() True)
                AddHandler _defaultMenu.Opening, Sub()
                                                     For Each it As ToolStripItem In _defaultMenu.Items
                                                         Dim en = TryCast(it.Tag, Func(Of Boolean))
                                                         If en IsNot Nothing Then it.Enabled = en()
                                                     Next
                                                 End Sub
            End If
            Return _defaultMenu
        End Function

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            SetTop(_top - Math.Sign(e.Delta) * 3)
            MyBase.OnMouseWheel(e)
        End Sub
#End Region

#Region "Keys"
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Tab, Keys.Enter, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Escape
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        ''' <summary>Shortcut keys of the items of the editor's context menu run those items.</summary>
        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, keyData As Keys) As Boolean
            If ContextMenuStrip IsNot Nothing AndAlso RunShortcut(ContextMenuStrip.Items, keyData) Then Return True
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Shared Function RunShortcut(items As ToolStripItemCollection, keyData As Keys) As Boolean
            For Each it As ToolStripItem In items
                Dim mi As ToolStripMenuItem = TryCast(it, ToolStripMenuItem)
                If mi Is Nothing Then Continue For
                If mi.ShortcutKeys = keyData AndAlso keyData <> Keys.None AndAlso mi.Enabled Then
                    mi.PerformClick()
                    Return True
                End If
                If mi.HasDropDownItems AndAlso RunShortcut(mi.DropDownItems, keyData) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Every character is typed into the text, none is a mnemonic of the form.</summary>
        Protected Overrides Function IsInputChar(charCode As Char) As Boolean
            Return True
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            ' The open completion box takes its keys first, as a popup window would.
            If _box IsNot Nothing AndAlso _box.Visible AndAlso DirectCast(_box, CodeCompletionBox).HandleKey(e.KeyData) Then
                e.Handled = True
                e.SuppressKeyPress = True
                Return
            End If
            MyBase.OnKeyDown(e)
            If e.Handled Then Return
            If e.KeyCode = Keys.Escape AndAlso _hint IsNot Nothing AndAlso _hint.Visible Then
                _hint.Close(False)
                e.Handled = True
                Return
            End If
            Dim act As Action = Nothing
            ' The key after Ctrl+K (with or without Ctrl) ends the two-key command; it is not typed.
            If _chord AndAlso e.KeyCode <> Keys.ControlKey AndAlso e.KeyCode <> Keys.ShiftKey AndAlso e.KeyCode <> Keys.Menu Then
                _chord = False
                If ChordKeyList.TryGetValue(e.KeyCode, act) Then act.Invoke()
                e.Handled = True
                e.SuppressKeyPress = True
                Return
            End If
            If KeyList.TryGetValue(e.KeyData, act) Then
                act.Invoke()
                e.Handled = True
                e.SuppressKeyPress = True
                Return
            End If
            Dim shift As Boolean = e.Shift
            Dim p As Point = _source.Position
            Dim handled As Boolean = True
            Select Case e.KeyCode
                Case Keys.Left
                    If e.Control Then
                        _selection.MoveCaret(WordLeft(p), shift)
                    ElseIf p.X > 0 Then
                        _selection.MoveCaret(New Point(p.X - 1, p.Y), shift)
                    ElseIf p.Y > 0 Then
                        Dim y As Integer = TextLineOf(DisplayLineOf(p.Y) - 1)
                        _selection.MoveCaret(New Point(_source.Lines(y).Length, y), shift)
                    End If
                Case Keys.Right
                    If e.Control Then
                        _selection.MoveCaret(WordRight(p), shift)
                    ElseIf p.X < _source.Lines(p.Y).Length Then
                        _selection.MoveCaret(New Point(p.X + 1, p.Y), shift)
                    ElseIf DisplayLineOf(p.Y) < VisibleLines.Count - 1 Then
                        _selection.MoveCaret(New Point(0, TextLineOf(DisplayLineOf(p.Y) + 1)), shift)
                    End If
                Case Keys.Up
                    MoveRows(-1, shift)
                Case Keys.Down
                    MoveRows(1, shift)
                Case Keys.PageUp
                    MoveRows(-VisibleRows, shift)
                Case Keys.PageDown
                    MoveRows(VisibleRows, shift)
                Case Keys.Home
                    If e.Control Then
                        _selection.MoveCaret(New Point(0, 0), shift)
                    Else
                        Dim s As String = _source.Lines(p.Y)
                        Dim ind As Integer = s.Length - s.TrimStart.Length
                        _selection.MoveCaret(New Point(If(p.X = ind, 0, ind), p.Y), shift)
                    End If
                Case Keys.End
                    If e.Control Then
                        Dim y As Integer = _source.Lines.Count - 1
                        _selection.MoveCaret(New Point(_source.Lines(y).Length, y), shift)
                    Else
                        _selection.MoveCaret(New Point(_source.Lines(p.Y).Length, p.Y), shift)
                    End If
                Case Keys.Back
                    If Not [ReadOnly] Then
                        If Not _selection.IsEmpty Then
                            _selection.Delete()
                        ElseIf p.X > 0 OrElse p.Y > 0 Then
                            Dim a As Point = If(p.X > 0, New Point(p.X - 1, p.Y), New Point(_source.Lines(p.Y - 1).Length, p.Y - 1))
                            _source.DeleteText(a, p)
                            Position = a
                        End If
                    End If
                Case Keys.Delete
                    If Not [ReadOnly] Then
                        If Not _selection.IsEmpty Then
                            _selection.Delete()
                        ElseIf p.X < _source.Lines(p.Y).Length Then
                            _source.DeleteText(p, New Point(p.X + 1, p.Y))
                        ElseIf p.Y < _source.Lines.Count - 1 Then
                            _source.DeleteText(p, New Point(0, p.Y + 1))
                        End If
                    End If
                Case Keys.Enter
                    If Not [ReadOnly] Then _selection.NewLine()
                Case Keys.Tab
                    If Not [ReadOnly] Then
                        If Not _selection.IsEmpty AndAlso _selection.StartPoint.Y <> _selection.EndPoint.Y Then
                            If shift Then _selection.UnIndent() Else _selection.Indent()
                        ElseIf Not shift Then
                            If _source.Lines.UseSpaces Then
                                Dim ts As Integer = TabSize
                                _selection.InsertString(New String(" "c, ts - (p.X Mod ts)))
                            Else
                                _selection.InsertString(ControlChars.Tab)
                            End If
                        End If
                    End If
                Case Else
                    handled = False
            End Select
            If handled Then
                e.Handled = True
                e.SuppressKeyPress = (e.KeyCode <> Keys.Enter OrElse True)
            End If
        End Sub

        Friend ReadOnly Property TabSize As Integer
            Get
                Dim t As Integer() = _source.Lines.TabStops
                Return If(t IsNot Nothing AndAlso t.Length > 0 AndAlso t(0) > 0, t(0), 4)
            End Get
        End Property

        Private Sub MoveRows(n As Integer, shift As Boolean)
            Dim p As Point = _source.Position
            Dim d As Integer = Math.Max(0, Math.Min(VisibleLines.Count - 1, DisplayLineOf(p.Y) + n))
            Dim y As Integer = TextLineOf(d)
            _selection.MoveCaret(New Point(Math.Min(p.X, _source.Lines(y).Length), y), shift)
        End Sub

        Private Function WordLeft(p As Point) As Point
            Dim s As String = _source.Lines(p.Y)
            Dim x As Integer = p.X
            If x = 0 Then Return If(p.Y > 0, New Point(_source.Lines(p.Y - 1).Length, p.Y - 1), p)
            x -= 1
            While x > 0 AndAlso s(x) = " "c
                x -= 1
            End While
            While x > 0 AndAlso SyntaxStrings.IsWordChar(s(x - 1)) AndAlso SyntaxStrings.IsWordChar(s(x))
                x -= 1
            End While
            Return New Point(x, p.Y)
        End Function

        Private Function WordRight(p As Point) As Point
            Dim s As String = _source.Lines(p.Y)
            Dim x As Integer = p.X
            If x >= s.Length Then Return If(p.Y < _source.Lines.Count - 1, New Point(0, p.Y + 1), p)
            If SyntaxStrings.IsWordChar(s(x)) Then
                While x < s.Length AndAlso SyntaxStrings.IsWordChar(s(x))
                    x += 1
                End While
            Else
                x += 1
            End If
            While x < s.Length AndAlso s(x) = " "c
                x += 1
            End While
            Return New Point(x, p.Y)
        End Function

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse [ReadOnly] Then Return
            Dim c As Char = e.KeyChar
            If c < " "c AndAlso c <> ControlChars.Tab Then Return
            If c = ControlChars.Tab Then Return
            If _hint IsNot Nothing AndAlso _hint.Visible AndAlso (_hint.CompletionFlags And CodeCompletionFlags.KeepActive) = 0 AndAlso TypeOf _hint.Provider Is QuickInfo Then _hint.Close(False)
            _selection.InsertString(c.ToString)
            e.Handled = True
            Dim p As SyntaxParser = Parser
            If p Is Nothing Then Return
            If _box IsNot Nothing AndAlso _box.Visible Then
                If SyntaxStrings.IsWordChar(c) OrElse c = "#"c Then
                    DirectCast(_box, CodeCompletionBox).Filter()
                    Return
                End If
                _box.Close(False)
            End If
            If Array.IndexOf(p.CodeCompletionStopChars, c) >= 0 Then
                If _hint IsNot Nothing AndAlso _hint.Visible Then _hint.Close(False)
            ElseIf Array.IndexOf(p.CodeCompletionChars, c) >= 0 Then
                RunCompletion(CodeCompletionType.None, c)
            ElseIf (Char.IsLetter(c) OrElse c = "_"c OrElse c = "#"c) AndAlso (p.Options And SyntaxOptions.CodeCompletion) <> 0 AndAlso (CodeCompletionHint.CompletionFlags And CodeCompletionFlags.DisableCompletion) = 0 Then
                _completionChar = c
                _completionTimer.Stop()
                _completionTimer.Interval = SyntaxConsts.DefaultCompletionDelay
                _completionTimer.Start()
            End If
        End Sub

        Private Sub CompletionTimer_Tick(sender As Object, e As EventArgs)
            _completionTimer.Stop()
            If Not Focused OrElse (_box IsNot Nothing AndAlso _box.Visible) Then Return
            Dim s As String = _source.Lines(_source.Position.Y)
            Dim x As Integer = _source.Position.X
            If x = 0 OrElse x > s.Length OrElse Not (SyntaxStrings.IsWordChar(s(x - 1)) OrElse s(x - 1) = "#"c) Then Return
            RunCompletion(CodeCompletionType.ListMembers, _completionChar)
        End Sub
#End Region

#Region "Code completion"
        <Browsable(False)>
        Public ReadOnly Property CodeCompletionBox As ICodeCompletionBox
            Get
                If _box Is Nothing Then _box = CreateCodeCompletionBox()
                Return _box
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property CodeCompletionHint As ICodeCompletionHint
            Get
                If _hint Is Nothing Then _hint = CreateCodeCompletionHint()
                Return _hint
            End Get
        End Property

        Protected Overridable Function CreateCodeCompletionBox() As ICodeCompletionBox
            Return New CodeCompletionBox(Me)
        End Function

        Protected Overridable Function CreateCodeCompletionHint() As ICodeCompletionHint
            Return New CodeCompletionHint(Me)
        End Function

        ''' <summary>Asks the parser for a completion and shows what it provides.</summary>
        Friend Sub RunCompletion(type As CodeCompletionType, keyChar As Char)
            RunCompletion(type, keyChar, _source.Position)
        End Sub

        ''' <summary>Asks the parser for a completion at pos (the caret, or the end of a word under the mouse).</summary>
        Friend Sub RunCompletion(type As CodeCompletionType, keyChar As Char, pos As Point)
            Dim p As SyntaxParser = Parser
            If p Is Nothing Then Return
            Dim text As String = _source.Lines(pos.Y)
            Dim e As New CodeCompletionArgs With {.CompletionType = type, .KeyChar = keyChar, .StartPosition = pos, .EndPosition = pos, .Lexer = _lexer}
            Try
                p.CodeCompletion(text, _source.GetColors(pos.Y), pos, e)
            Catch ex As Exception
                Return
            End Try
            If Not e.NeedShow OrElse e.Provider Is Nothing OrElse e.Provider.Count = 0 Then Return
            Dim pt As Point = TextToScreen(New Point(pos.X, pos.Y))
            pt.Y += LineHeight
            If e.ToolTip Then
                Dim sp As Point = e.StartPosition
                If sp.X < 0 Then sp.X = pos.X
                ShowCodeCompletionHint(e.Provider, pt, sp, e.EndPosition, pt, e.CompletionType = CodeCompletionType.ParameterInfo, False, e.Lexer)
            Else
                ShowCodeCompletionBox(e.Provider, pt, e.StartPosition, e.EndPosition, e.SelIndex)
            End If
        End Sub

        Protected Overridable Sub ShowCodeCompletionBox(provider As ICodeCompletionProvider, pt As Point, startPoint As Point, endPoint As Point, selIndex As Integer)
            Dim box As CodeCompletionBox = TryCast(CodeCompletionBox, CodeCompletionBox)
            If box Is Nothing Then Return
            box.Show(provider, pt, startPoint, endPoint, selIndex)
        End Sub

        Protected Overridable Sub ShowCodeCompletionHint(provider As ICodeCompletionProvider, pt As Point, startPoint As Point, endPoint As Point, displayPoint As Point, keepActive As Boolean, acceptOnTab As Boolean, hintLexer As QWhale.Syntax.Lexer.ILexer)
            Dim hint = CodeCompletionHint
            hint.Lexer = If(hintLexer, _lexer)
            hint.Provider = provider
            hint.StartPos = startPoint
            hint.EndPos = endPoint
            hint.DisplayPos = displayPoint
            hint.CompletionFlags = If(keepActive, hint.CompletionFlags Or CodeCompletionFlags.KeepActive, hint.CompletionFlags And Not CodeCompletionFlags.KeepActive)
            hint.PopupAt(pt)
        End Sub

        ''' <summary>Shows the declaration info of the word at the caret.</summary>
        Public Sub QuickInfo()
            ' Called while painting (by a CustomDraw handler) it is an automatic tip, which the
            ' parser's QuickInfoTips option allows; each caret position gets one.
            If _painting Then
                Dim p As SyntaxParser = Parser
                If p Is Nothing OrElse (p.Options And SyntaxOptions.QuickInfoTips) = 0 OrElse _lastQuickInfo = _source.Position Then Return
            End If
            If _lastQuickInfo = _source.Position AndAlso _hint IsNot Nothing AndAlso _hint.Visible Then Return
            _lastQuickInfo = _source.Position
            If IsHandleCreated Then
                BeginInvoke(New Action(Sub() RunCompletion(CodeCompletionType.QuickInfo, ChrW(0))))
            End If
        End Sub

        ''' <summary>Shows the list of code snippets.</summary>
        Public Sub CodeSnippets()
            RunCompletion(CodeCompletionType.CodeSnippets, ChrW(0))
        End Sub
#End Region

#Region "Words at the cursor"
        Public Function GetTextAtCursor() As String
            Return _source.Lines.GetTextAt(_source.Position)
        End Function

        Public Function GetTextToSearchAtCursor() As String
            If Not _selection.IsEmpty AndAlso _selection.StartPoint.Y = _selection.EndPoint.Y Then Return _selection.SelectedText
            Return GetTextAtCursor()
        End Function

        Public Function CanSearchSelection(ByRef s As String) As Boolean
            s = _selection.SelectedText
            Return Not _selection.IsEmpty
        End Function
#End Region

#Region "Navigation"
        Public Sub MoveToLine(line As Integer)
            line = Math.Max(0, Math.Min(line, _source.Lines.Count - 1))
            Position = New Point(0, line)
            CenterLine(line)
        End Sub

        Public Function DisplayGotoLineDialog(owner As IWin32Window) As DialogResult
            Using f As New Form, tb As New TextBox, ok As New Button, cancel As New Button, lb As New Label
                f.Text = "Go To Line"
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False : f.MaximizeBox = False
                f.StartPosition = FormStartPosition.CenterParent
                f.ClientSize = New Size(260, 90)
                lb.Text = String.Format("Line number (1 - {0}):", _source.Lines.Count)
                lb.SetBounds(10, 8, 240, 18)
                tb.SetBounds(10, 28, 240, 22)
                tb.Text = (_source.Position.Y + 1).ToString
                ok.Text = "OK" : ok.DialogResult = DialogResult.OK : ok.SetBounds(90, 58, 75, 25)
                cancel.Text = "Cancel" : cancel.DialogResult = DialogResult.Cancel : cancel.SetBounds(175, 58, 75, 25)
                f.Controls.AddRange(New Control() {lb, tb, ok, cancel})
                f.AcceptButton = ok : f.CancelButton = cancel
                Dim r As DialogResult = If(owner Is Nothing, f.ShowDialog(), f.ShowDialog(owner))
                Focus()
                If r = DialogResult.OK Then
                    Dim n As Integer
                    If Integer.TryParse(tb.Text.Trim, n) AndAlso n >= 1 AndAlso n <= _source.Lines.Count Then
                        MoveToLine(n - 1)
                    Else
                        Return DialogResult.Cancel
                    End If
                End If
                Return r
            End Using
        End Function
#End Region

#Region "Load and save"
        Public Sub LoadFile(fileName As String, encoding As System.Text.Encoding)
            Using r As New StreamReader(fileName, encoding, True)
                LoadStream(r)
            End Using
        End Sub

        ''' <summary>Replaces the text by the rest of the reader.</summary>
        Public Sub LoadStream(reader As TextReader)
            Dim t As String = reader.ReadToEnd
            If t.EndsWith(vbCrLf) Then
                t = t.Substring(0, t.Length - 2)
            ElseIf t.EndsWith(vbLf) Then
                t = t.Substring(0, t.Length - 1)
            End If
            _source.Text = t
            _source.ClearUndo()
            _source.Modified = False
            _source.Position = New Point(0, 0)
            _selection.ResetAnchor()
            SetTop(0)
        End Sub

        Public Sub SaveStream(writer As TextWriter)
            For i As Integer = 0 To _source.Lines.Count - 1
                writer.Write(_source.Lines(i))
                If i < _source.Lines.Count - 1 Then writer.Write(_source.LineTerminator)
            Next
            writer.Flush()
        End Sub

        Public Sub SaveStream(stream As Stream, export As Serialization.RtfExport)
            export.Write(Me, stream)
        End Sub
#End Region

#Region "Search"
        Private _findText As String
        Private _findOptions As SearchOptions
        Private _findRegex As Regex
        Private _firstSearch As Boolean = True

        Public ReadOnly Property FirstSearch As Boolean
            Get
                Return _firstSearch
            End Get
        End Property

        Private Function BuildRegex(text As String, options As SearchOptions, expression As Regex) As Regex
            Dim ro As RegexOptions = If((options And SearchOptions.MatchCase) <> 0, RegexOptions.None, RegexOptions.IgnoreCase)
            Dim pat As String
            If (options And SearchOptions.UseRegularExpressions) <> 0 Then
                pat = If(expression IsNot Nothing, expression.ToString, text)
            Else
                pat = Regex.Escape(text)
            End If
            If (options And SearchOptions.MatchWholeWord) <> 0 Then pat = "\b" & pat & "\b"
            Return New Regex(pat, ro)
        End Function

        ''' <summary>The scope to search: the selection with SelectionOnly, else the whole text.</summary>
        Private Sub Scope(options As SearchOptions, ByRef a As Point, ByRef b As Point)
            If (options And SearchOptions.SelectionOnly) <> 0 AndAlso Not _selection.IsEmpty Then
                a = _selection.StartPoint : b = _selection.EndPoint
            Else
                a = New Point(0, 0)
                Dim y As Integer = _source.Lines.Count - 1
                b = New Point(_source.Lines(y).Length, y)
            End If
        End Sub

        Private Function MatchIn(rx As Regex, line As Integer, fromX As Integer, toX As Integer, up As Boolean) As Match
            Dim s As String = _source.Lines(line)
            toX = Math.Min(toX, s.Length)
            Dim found As Match = Nothing
            Dim m As Match = rx.Match(s, 0)
            While m.Success
                If m.Index >= fromX AndAlso m.Index + m.Length <= toX AndAlso m.Length > 0 Then
                    If Not up Then Return m
                    found = m
                End If
                m = m.NextMatch
            End While
            Return found
        End Function

        ''' <summary>Finds from the caret (or the start of the scope with EntireScope the first time), wrapping once.</summary>
        Private Function DoFind(rx As Regex, options As SearchOptions, fromStart As Boolean) As Boolean
            Dim a, b As Point
            Scope(options, a, b)
            Dim up As Boolean = (options And (SearchOptions.SearchUp Or SearchOptions.BackwardsSearch)) <> 0
            Dim p As Point
            If fromStart Then
                p = If(up, b, a)
            ElseIf up Then
                p = If(_selection.IsEmpty, _source.Position, _selection.StartPoint)
            Else
                p = If(_selection.IsEmpty, _source.Position, _selection.EndPoint)
            End If
            If Not IsInside(p, a, b) AndAlso p <> b Then p = If(up, b, a)
            For pass As Integer = 0 To 1
                If Not up Then
                    For y As Integer = If(pass = 0, p.Y, a.Y) To If(pass = 0, b.Y, p.Y)
                        Dim x0 As Integer = If(y = a.Y, a.X, 0)
                        If pass = 0 AndAlso y = p.Y Then x0 = Math.Max(x0, p.X)
                        Dim x1 As Integer = If(y = b.Y, b.X, Integer.MaxValue)
                        If pass = 1 AndAlso y = p.Y Then x1 = Math.Min(x1, p.X + Integer.MaxValue \ 2)
                        Dim m As Match = MatchIn(rx, y, x0, x1, False)
                        If m IsNot Nothing Then Return SelectFound(y, m)
                    Next
                Else
                    For y As Integer = If(pass = 0, p.Y, b.Y) To If(pass = 0, a.Y, p.Y) Step -1
                        Dim x0 As Integer = If(y = a.Y, a.X, 0)
                        Dim x1 As Integer = If(y = b.Y, b.X, Integer.MaxValue)
                        If pass = 0 AndAlso y = p.Y Then x1 = Math.Min(x1, p.X)
                        Dim m As Match = MatchIn(rx, y, x0, x1, True)
                        If m IsNot Nothing Then Return SelectFound(y, m)
                    Next
                End If
            Next
            Return False
        End Function

        Private Function SelectFound(line As Integer, m As Match) As Boolean
            _selection.SetSelection(New Point(m.Index, line), New Point(m.Index + m.Length, line))
            MakeVisible(_source.Position)
            Return True
        End Function

        Public Function Find(text As String, options As SearchOptions, expression As Regex) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            _findText = text
            _findOptions = options And Not SearchOptions.EntireScope
            _findRegex = BuildRegex(text, options, expression)
            Dim fromStart As Boolean = (options And SearchOptions.EntireScope) <> 0
            _firstSearch = False
            Return DoFind(_findRegex, options, fromStart)
        End Function

        Public Function FindNext() As Boolean
            If _findRegex Is Nothing Then Return False
            Return DoFind(_findRegex, _findOptions And Not (SearchOptions.SearchUp Or SearchOptions.BackwardsSearch), False)
        End Function

        Public Function FindPrevious() As Boolean
            If _findRegex Is Nothing Then Return False
            Return DoFind(_findRegex, _findOptions Or SearchOptions.SearchUp, False)
        End Function

        ''' <summary>True when the selection is a hit of the last search; match gets it.</summary>
        Public Function NeedReplaceCurrent(ByRef match As Match) As Boolean
            match = Nothing
            If _findRegex Is Nothing OrElse _selection.IsEmpty Then Return False
            Dim s As String = _selection.SelectedText
            Dim m As Match = _findRegex.Match(s)
            If m.Success AndAlso m.Index = 0 AndAlso m.Length = s.Length Then
                match = m
                Return True
            End If
            Return False
        End Function

        Public Function ReplaceCurrent(replaceWith As String, options As SearchOptions, match As Match) As Boolean
            If _selection.IsEmpty OrElse [ReadOnly] Then Return False
            Dim t As String = If(match IsNot Nothing AndAlso (options And SearchOptions.UseRegularExpressions) <> 0, match.Result(replaceWith), replaceWith)
            _selection.SelectedText = t
            Return True
        End Function

        ''' <summary>Replaces every hit in the scope; finished is True only when the user cancelled a prompt.</summary>
        Public Function ReplaceAll(text As String, replaceWith As String, options As SearchOptions, expression As Regex, ByRef count As Integer, ByRef finished As Boolean) As Boolean
            count = 0
            finished = False
            If String.IsNullOrEmpty(text) OrElse [ReadOnly] Then Return False
            Dim rx As Regex = BuildRegex(text, options, expression)
            _findRegex = rx : _findText = text : _findOptions = options
            Dim a, b As Point
            Scope(options, a, b)
            Dim prompt As Boolean = (options And SearchOptions.PromptOnReplace) <> 0
            Dim isRx As Boolean = (options And SearchOptions.UseRegularExpressions) <> 0
            _source.BeginUpdate()
            Try
                For y As Integer = a.Y To b.Y
                    Dim x As Integer = If(y = a.Y, a.X, 0)
                    Do
                        Dim x1 As Integer = If(y = b.Y, b.X, Integer.MaxValue)
                        Dim m As Match = MatchIn(rx, y, x, x1, False)
                        If m Is Nothing Then Exit Do
                        Dim r As String = If(isRx, m.Result(replaceWith), replaceWith)
                        If prompt Then
                            SelectFound(y, m)
                            Refresh()
                            Select Case MessageBox.Show(FindForm(), "Replace this occurrence?", "Replace", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                                Case DialogResult.Cancel
                                    finished = True
                                    Return count > 0
                                Case DialogResult.No
                                    x = m.Index + m.Length
                                    Continue Do
                            End Select
                        End If
                        _source.ReplaceText(New Point(m.Index, y), New Point(m.Index + m.Length, y), r)
                        If y = b.Y Then b.X += r.Length - m.Length
                        count += 1
                        x = m.Index + Math.Max(1, r.Length)
                    Loop
                Next
            Finally
                _source.EndUpdate()
            End Try
            _firstSearch = False
            Return count > 0
        End Function

        ''' <summary>Sets a bookmark on every line with a hit.</summary>
        Public Function MarkAll(text As String, options As SearchOptions, expression As Regex, clearBookmarks As Boolean) As Boolean
            If String.IsNullOrEmpty(text) Then Return False
            Dim rx As Regex = BuildRegex(text, options, expression)
            If clearBookmarks Then _source.BookMarks.Clear()
            Dim a, b As Point
            Scope(options, a, b)
            Dim any As Boolean
            For y As Integer = a.Y To b.Y
                If MatchIn(rx, y, If(y = a.Y, a.X, 0), If(y = b.Y, b.X, Integer.MaxValue), False) IsNot Nothing Then
                    If _source.BookMarks.FindBookMark(y) Is Nothing Then _source.BookMarks.SetBookMark(New BookMark(y, 0, Integer.MaxValue))
                    any = True
                End If
            Next
            Invalidate()
            Return any
        End Function

        ''' <summary>The editor's own small find dialog (Ctrl+F when the form leaves the key to it).</summary>
        Public ReadOnly Property SearchDialog As Form
            Get
                If _searchDialog Is Nothing OrElse _searchDialog.IsDisposed Then
                    Dim f As New Form With {.Text = StringConsts.DlgSearchCaption, .FormBorderStyle = FormBorderStyle.FixedToolWindow, .ClientSize = New Size(320, 40), .ShowInTaskbar = False}
                    Dim tb As New TextBox
                    tb.SetBounds(8, 9, 210, 22)
                    Dim bt As New Button With {.Text = "Find Next"}
                    bt.SetBounds(226, 8, 86, 24)
                    AddHandler bt.Click, Sub()
                                             If Not Find(tb.Text, SearchOptions, Nothing) Then MessageBox.Show(f, String.Format(StringConsts.StringNotFound, tb.Text))
                                         End Sub
                    f.Controls.Add(tb) : f.Controls.Add(bt)
                    f.AcceptButton = bt
                    _searchDialog = f
                End If
                Return _searchDialog
            End Get
        End Property

        Private Sub ShowSearchDialog()
            Dim f As Form = SearchDialog
            f.Owner = FindForm()
            f.Show()
            f.Activate()
        End Sub
#End Region

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then
                _parseTimer.Dispose()
                _completionTimer.Dispose()
                _hoverTimer.Dispose()
                If _searchDialog IsNot Nothing Then _searchDialog.Dispose()
                If _defaultMenu IsNot Nothing Then _defaultMenu.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub
    End Class

End Namespace
