' Stand-in for the outside syntax-editor component: the code completion box (a list of what the
' parser provides, inserted on Enter/Tab/double click) and the hint windows (parameter info and
' quick info, coloured through HintSyntaxPaint.PrepareData), namespace QWhale.Editor. Written
' from the calls and overrides in the IDE (MyCodeCompletionBox, MyCodeCompletionHint,
' MyCompletionHint, MyHintSyntaxPaint).
Imports QWhale.Common
Imports QWhale.Syntax.CodeCompletion
Imports QWhale.Editor.CodeCompletion

Namespace QWhale.Editor

    ''' <summary>Turns a hint text into colour codes and draws it.</summary>
    Public Class HintSyntaxPaint
        Protected painter As IPainter
        Protected ReadOnly control As Control
        Public Property Lexer As QWhale.Syntax.Lexer.ILexer

        Public Sub New(painter As IPainter, control As Control)
            Me.painter = painter
            Me.control = control
        End Sub

        ''' <summary>
        ''' Prepares s for drawing; returns True when colorData holds a colour code (style + 1) per
        ''' character of s. The base colours nothing.
        ''' </summary>
        Public Overridable Function PrepareData(state As Integer, style As FontStyle, ByRef s As String, ByRef colorData As Short()) As Boolean
            Return False
        End Function

        ''' <summary>Size and drawing of a hint text, line by line.</summary>
        Friend Function Layout(text As String, ByRef s As String, ByRef data As Short()) As Size
            s = If(text, "")
            data = Nothing
            Dim colored As Boolean
            Try
                colored = PrepareData(0, FontStyle.Regular, s, data)
            Catch
                colored = False
            End Try
            If Not colored Then data = Nothing
            Dim lines As String() = s.Replace(vbCrLf, vbLf).Split(ChrW(10))
            Dim w As Integer = 0
            For Each l As String In lines
                w = Math.Max(w, l.Length)
            Next
            Dim p As Painter = TryCast(painter, Painter)
            Dim cw As Integer = If(p IsNot Nothing, p.FontWidth, 8), lh As Integer = If(p IsNot Nothing, p.FontHeight, 16)
            Return New Size(w * cw + 8, lines.Length * lh + 6)
        End Function

        Friend Sub Draw(g As Graphics, s As String, data As Short())
            Dim p As Painter = TryCast(painter, Painter)
            If p Is Nothing Then Return
            p.Graphics = g
            Dim x As Integer = 4, y As Integer = 3
            Dim cw As Integer = p.FontWidth, lh As Integer = p.FontHeight
            Dim styles = If(Lexer IsNot Nothing, Lexer.Scheme.Styles, Nothing)
            For i As Integer = 0 To s.Length - 1
                Dim c As Char = s(i)
                If c = ChrW(13) Then Continue For
                If c = ChrW(10) Then
                    x = 4 : y += lh
                    Continue For
                End If
                Dim code As Integer = If(data IsNot Nothing AndAlso i < data.Length, data(i), 0)
                If styles IsNot Nothing AndAlso code > 0 AndAlso code - 1 < styles.Count Then
                    p.TextColor = styles(code - 1).ForeColor
                    p.FontStyle = styles(code - 1).FontStyle
                Else
                    p.TextColor = SystemColors.InfoText
                    p.FontStyle = FontStyle.Regular
                End If
                p.DrawText(c.ToString, x, y)
                x += cw
            Next
            p.Graphics = Nothing
        End Sub
    End Class

    ''' <summary>The window of a hint.</summary>
    Public Class CompletionHint
        Inherits Control
        Private ReadOnly _paint As HintSyntaxPaint
        Private _text As String = ""
        Private _data As Short()

        Public Sub New()
            SetStyle(ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.UserPaint, True)
            SetStyle(ControlStyles.Selectable, False)
            BackColor = SystemColors.Info
            Visible = False
            _paint = CreateSyntaxPaint(New Painter)
        End Sub

        Protected Overridable Function CreateSyntaxPaint(painter As IPainter) As HintSyntaxPaint
            Return New HintSyntaxPaint(painter, Me)
        End Function

        Public ReadOnly Property SyntaxPaint As HintSyntaxPaint
            Get
                Return _paint
            End Get
        End Property

        ''' <summary>Sets the text and sizes the window to it.</summary>
        Public Sub SetHintText(text As String)
            Size = _paint.Layout(text, _text, _data)
            Invalidate()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            _paint.Draw(e.Graphics, _text, _data)
            e.Graphics.DrawRectangle(SystemPens.InfoText, 0, 0, Width - 1, Height - 1)
        End Sub
    End Class

    ''' <summary>Shows the text of a provider (quick info, parameter info) below the caret.</summary>
    Public Class CodeCompletionHint
        Implements ICodeCompletionHint
        Protected ReadOnly Owner As ISyntaxEdit
        Private ReadOnly _popup As Control

        Public Property Lexer As QWhale.Syntax.Lexer.ILexer Implements ICodeCompletionHint.Lexer
        Public Property Provider As ICodeCompletionProvider Implements ICodeCompletionHint.Provider
        Public Property StartPos As Point Implements ICodeCompletionHint.StartPos
        Public Property EndPos As Point Implements ICodeCompletionHint.EndPos
        Public Property DisplayPos As Point Implements ICodeCompletionHint.DisplayPos
        Public Property CompletionFlags As CodeCompletionFlags Implements ICodeCompletionHint.CompletionFlags
        Public Property SelIndex As Integer

        Public Sub New(owner As ISyntaxEdit)
            Me.Owner = owner
            _popup = CreatePopupControl()
            Dim c As Control = TryCast(owner, Control)
            If c IsNot Nothing Then c.Controls.Add(_popup)
            _popup.Visible = False
            AddHandler _popup.MouseDown, Sub() Close(False)
        End Sub

        Protected Overridable Function CreatePopupControl() As Control
            Return New CompletionHint
        End Function

        Public ReadOnly Property PopupControl As Control Implements ICodeCompletionHint.PopupControl
            Get
                Return _popup
            End Get
        End Property

        Public ReadOnly Property Hint As CompletionHint
            Get
                Return TryCast(_popup, CompletionHint)
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean Implements ICodeCompletionHint.Visible
            Get
                Return _popup.Visible
            End Get
        End Property

        ''' <summary>Scrolls the shown item of a hint with several items.</summary>
        Public Sub DoMouseWheel(sender As Object, e As MouseEventArgs)
            If Provider Is Nothing OrElse Provider.Count < 2 Then Return
            SelIndex = (SelIndex + If(e.Delta < 0, 1, Provider.Count - 1)) Mod Provider.Count
            ShowText()
        End Sub

        Private Sub ShowText()
            If Hint Is Nothing OrElse Provider Is Nothing OrElse Provider.Count = 0 Then Return
            Hint.SyntaxPaint.Lexer = Lexer
            Hint.SetHintText(Provider.GetDescription(Math.Max(0, Math.Min(SelIndex, Provider.Count - 1))))
        End Sub

        Public Sub PopupAt(pt As Point) Implements ICodeCompletionHint.PopupAt
            If Provider Is Nothing OrElse Provider.Count = 0 Then Return
            SelIndex = 0
            ShowText()
            Dim parent As Control = _popup.Parent
            If parent IsNot Nothing Then
                If pt.X + _popup.Width > parent.ClientSize.Width Then pt.X = Math.Max(0, parent.ClientSize.Width - _popup.Width)
                If pt.Y + _popup.Height > parent.ClientSize.Height Then pt.Y = Math.Max(0, pt.Y - _popup.Height - 24)
            End If
            _popup.Location = pt
            _popup.Visible = True
            _popup.BringToFront()
        End Sub

        Public Sub Close(accept As Boolean) Implements ICodeCompletionHint.Close
            _popup.Visible = False
        End Sub
    End Class

    ''' <summary>A list that never takes the keyboard focus from the editor.</summary>
    Friend Class PopupList
        Inherits ListBox
        Public Sub New()
            SetStyle(ControlStyles.Selectable, False)
        End Sub
        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            If Parent IsNot Nothing Then Parent.Focus()
        End Sub
    End Class

    ''' <summary>The list of a completion, with the description of the selected item in a hint beside it.</summary>
    Public Class CodeCompletionBox
        Implements ICodeCompletionBox
        Protected ReadOnly Owner As ISyntaxEdit
        Private ReadOnly _list As New PopupList
        Private _provider As ICodeCompletionProvider
        Private _start As Point
        Private _end As Point
        Private _codeHint As ICodeCompletionHint
        Private ReadOnly _shown As New List(Of Integer)
        Public Property DropDownCount As Integer = 10 Implements ICodeCompletionBox.DropDownCount

        Public Sub New(owner As ISyntaxEdit)
            Me.Owner = owner
            _list.Visible = False
            _list.IntegralHeight = True
            _list.DrawMode = DrawMode.OwnerDrawFixed
            _list.TabStop = False
            Dim c As Control = TryCast(owner, Control)
            If c IsNot Nothing Then
                _list.Font = c.Font
                c.Controls.Add(_list)
            End If
            AddHandler _list.DrawItem, AddressOf DrawItem
            AddHandler _list.DoubleClick, Sub() Close(True)
            AddHandler _list.SelectedIndexChanged, Sub() ShowDescription()
        End Sub

        Protected Overridable Function CreateCodeHint(edit As ISyntaxEdit) As ICodeCompletionHint
            Return New CodeCompletionHint(edit)
        End Function

        Private ReadOnly Property CodeHint As ICodeCompletionHint
            Get
                If _codeHint Is Nothing Then _codeHint = CreateCodeHint(Owner)
                Return _codeHint
            End Get
        End Property

        Public ReadOnly Property Visible As Boolean Implements ICodeCompletionBox.Visible
            Get
                Return _list.Visible
            End Get
        End Property

        Friend Sub Show(provider As ICodeCompletionProvider, pt As Point, startPoint As Point, endPoint As Point, selIndex As Integer)
            _provider = provider
            _start = startPoint
            _end = endPoint
            Dim c As Control = TryCast(Owner, Control)
            Dim w As Integer = 120
            Using g As Graphics = _list.CreateGraphics
                For i As Integer = 0 To provider.Count - 1
                    w = Math.Max(w, CInt(g.MeasureString(provider.GetDisplayText(i), _list.Font).Width) + 24)
                Next
            End Using
            _list.ItemHeight = Math.Max(16, _list.Font.Height + 2)
            _list.Width = Math.Min(w, If(c IsNot Nothing, Math.Max(120, c.ClientSize.Width - 20), w))
            _list.Height = _list.ItemHeight * Math.Min(Math.Max(1, DropDownCount), Math.Max(1, provider.Count)) + 4
            If c IsNot Nothing AndAlso pt.Y + _list.Height > c.ClientSize.Height Then pt.Y = Math.Max(0, pt.Y - _list.Height - 20)
            If c IsNot Nothing AndAlso pt.X + _list.Width > c.ClientSize.Width Then pt.X = Math.Max(0, c.ClientSize.Width - _list.Width)
            _list.Location = pt
            _shown.Clear()
            Filter()
            If _list.Items.Count = 0 Then Return
            If selIndex >= 0 Then
                Dim k As Integer = _shown.IndexOf(selIndex)
                If k >= 0 Then _list.SelectedIndex = k
            End If
            _list.Visible = True
            _list.BringToFront()
            ShowDescription()
        End Sub

        ''' <summary>Fills the list the first time, then selects the first item that starts with the word typed since.</summary>
        Friend Sub Filter()
            Dim edit As SyntaxEdit = TryCast(Owner, SyntaxEdit)
            If _provider Is Nothing OrElse edit Is Nothing Then Return
            Dim pos As Point = edit.Position
            If pos.Y <> _start.Y OrElse pos.X < _start.X Then
                Close(False)
                Return
            End If
            If _shown.Count <> _provider.Count Then
                _list.BeginUpdate()
                _list.Items.Clear()
                _shown.Clear()
                For i As Integer = 0 To _provider.Count - 1
                    _shown.Add(i)
                    _list.Items.Add(_provider.GetDisplayText(i))
                Next
                _list.EndUpdate()
            End If
            If _list.Items.Count = 0 Then Return
            Dim line As String = edit.Lines(pos.Y)
            Dim typed As String = line.Substring(_start.X, Math.Min(pos.X, line.Length) - _start.X).Trim
            Dim sel As Integer = -1
            If typed <> "" Then
                For i As Integer = 0 To _provider.Count - 1
                    If _provider.GetInsertText(i).StartsWith(typed, StringComparison.OrdinalIgnoreCase) OrElse _provider.GetDisplayText(i).StartsWith(typed, StringComparison.OrdinalIgnoreCase) Then
                        sel = i
                        Exit For
                    End If
                Next
            End If
            _list.SelectedIndex = Math.Max(0, sel)
        End Sub

        Private Sub DrawItem(sender As Object, e As DrawItemEventArgs)
            If e.Index < 0 Then Return
            e.DrawBackground()
            Dim idx As Integer = _shown(e.Index)
            Dim img As ImageList = _provider.Images
            Dim ii As Integer = _provider.GetImageIndex(idx)
            Dim x As Integer = e.Bounds.X + 2
            If img IsNot Nothing AndAlso ii >= 0 AndAlso ii < img.Images.Count Then
                img.Draw(e.Graphics, x, e.Bounds.Y + (e.Bounds.Height - img.ImageSize.Height) \ 2, ii)
            End If
            x += 18
            Using b As New SolidBrush(e.ForeColor)
                e.Graphics.DrawString(_list.Items(e.Index).ToString, e.Font, b, x, e.Bounds.Y + 1)
            End Using
        End Sub

        Private Sub ShowDescription()
            If Not _list.Visible OrElse _list.SelectedIndex < 0 Then
                If _codeHint IsNot Nothing Then _codeHint.Close(False)
                Return
            End If
            Dim idx As Integer = _shown(_list.SelectedIndex)
            Dim d As String = _provider.GetDescription(idx)
            If String.IsNullOrEmpty(d) Then
                CodeHint.Close(False)
                Return
            End If
            Dim q As New QuickInfo With {.Text = d}
            CodeHint.Lexer = Owner.Lexer
            CodeHint.Provider = q
            CodeHint.PopupAt(New Point(_list.Right + 2, _list.Top))
        End Sub

        ''' <summary>Keys while the box is open; True when the box used the key.</summary>
        Friend Function HandleKey(k As Keys) As Boolean
            Select Case k
                Case Keys.Down
                    If _list.SelectedIndex < _list.Items.Count - 1 Then _list.SelectedIndex += 1
                Case Keys.Up
                    If _list.SelectedIndex > 0 Then _list.SelectedIndex -= 1
                Case Keys.PageDown
                    _list.SelectedIndex = Math.Min(_list.Items.Count - 1, _list.SelectedIndex + DropDownCount)
                Case Keys.PageUp
                    _list.SelectedIndex = Math.Max(0, _list.SelectedIndex - DropDownCount)
                Case Keys.Enter, Keys.Tab
                    Close(True)
                Case Keys.Escape
                    Close(False)
                Case Else
                    Return False
            End Select
            Return True
        End Function

        ''' <summary>Closes the box; accept inserts the selected item over the typed word.</summary>
        Public Sub Close(accept As Boolean) Implements ICodeCompletionBox.Close
            If Not _list.Visible Then Return
            Dim sel As Integer = _list.SelectedIndex
            _list.Visible = False
            If _codeHint IsNot Nothing Then _codeHint.Close(False)
            Dim edit As SyntaxEdit = TryCast(Owner, SyntaxEdit)
            If accept AndAlso sel >= 0 AndAlso edit IsNot Nothing AndAlso _provider IsNot Nothing Then
                Dim t As String = _provider.GetInsertText(_shown(sel))
                Dim pos As Point = edit.Position
                Dim e As Point = pos
                If _end.Y = pos.Y AndAlso _end.X > e.X Then e.X = Math.Min(_end.X, edit.Lines(pos.Y).Length)
                Dim a As New Point(Math.Min(_start.X, pos.X), pos.Y)
                Dim endPos As Point = edit.Source.ReplaceText(a, e, t)
                edit.Position = endPos
            End If
            edit?.Focus()
        End Sub
    End Class

End Namespace
