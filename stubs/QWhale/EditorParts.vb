' Stand-in for the outside syntax-editor component, namespace QWhale.Editor (option enums, the
' parts of the editor the IDE sets: gutter, margins, braces, outlining, line styles, custom draw,
' search settings) and QWhale.Editor.CodeCompletion. Written from the IDE's calls.
Imports QWhale.Common
Imports QWhale.Syntax
Imports QWhale.Editor.TextSource

Namespace QWhale.Editor.CodeCompletion
    <Flags()> Public Enum CodeCompletionFlags
        None = 0
        KeepActive = 1
        AcceptOnTab = 2
        DisableCompletion = 4
    End Enum

    Public Interface ICodeCompletionHint
        Property Lexer As QWhale.Syntax.Lexer.ILexer
        Property Provider As QWhale.Syntax.CodeCompletion.ICodeCompletionProvider
        Property StartPos As Point
        Property EndPos As Point
        Property DisplayPos As Point
        Property CompletionFlags As CodeCompletionFlags
        ReadOnly Property PopupControl As Control
        ReadOnly Property Visible As Boolean
        Sub PopupAt(pt As Point)
        Sub Close(accept As Boolean)
    End Interface
End Namespace

Namespace QWhale.Editor

    <Flags()> Public Enum GutterOptions
        None = 0
        PaintLineNumbers = 1
        PaintBookMarks = 2
        PaintLinesOnGutter = 8
        PaintLineModificators = 16
    End Enum

    <Flags()> Public Enum LineStyleOptions
        None = 0
        BeyondEol = 1
    End Enum

    <Flags()> Public Enum SelectionOptions
        None = 0
        MiniToolBar = 4096
    End Enum

    <Flags()> Public Enum SeparatorOptions
        None = 0
        SeparateContent = 16
    End Enum

    ''' <summary>Print options; Options = 454 plus the bits of the IDE's print settings.</summary>
    <Flags()> Public Enum PrintOptions
        None = 0
        LineNumbers = 1
        PageNumbers = 2
        UseHeader = 4
        PrintSelection = 8
        UseColors = 16
        UseSyntax = 32
        UseFooter = 64
        WordWrap = 128
        DisplayProgress = 256
    End Enum

    <Flags()> Public Enum ScrollingOptions
        None = 0
        AllowSplitHorz = 1
        AllowSplitVert = 2
        SmoothScroll = 4
    End Enum

    Public Enum DrawStage
        Before
        Start
        After
    End Enum

    <Flags()> Public Enum DrawState
        None = 0
        Background = 1
        Selected = 2
        Text = 4
        Gutter = 8
    End Enum

    ''' <summary>What is being drawn: display line, start column, colour code (style + 1) and text.</summary>
    Public Class DrawInfo
        Public Line As Integer
        Public [Char] As Integer
        Public Style As Integer
        Public Text As String = ""
    End Class

    Public Class CustomDrawEventArgs
        Inherits EventArgs
        Public Property DrawInfo As New DrawInfo
        Public Property DrawStage As DrawStage
        Public Property DrawState As DrawState
        Public Property Painter As IPainter
    End Class

    Public Class NotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Property State As NotifyState
        Public Sub New(state As NotifyState)
            Me.State = state
        End Sub
    End Class

    Public Interface ISyntaxEdit
        Property Lexer As QWhale.Syntax.Lexer.ILexer
        Property Source As TextSource.TextSource
        Property Position As Point
    End Interface

    Public Interface ICollapsable
        Sub GetOutlineRanges(ranges As IList(Of IRange))
        Sub SetOutlineRanges(ranges As IList(Of IRange))
    End Interface

    Public Interface ICodeCompletionBox
        Property DropDownCount As Integer
        ReadOnly Property Visible As Boolean
        Sub Close(accept As Boolean)
    End Interface

    Public Class Gutter
        Friend Owner As Control
        Private _options As GutterOptions = GutterOptions.PaintBookMarks
        Private _width As Integer = 20
        Public Property LineNumbersLeftIndent As Integer = 4
        Public Property LineNumbersRightIndent As Integer = 2
        Public Property LineNumbersForeColor As Color = Color.Teal
        Public Property Options As GutterOptions
            Get
                Return _options
            End Get
            Set(value As GutterOptions)
                _options = value
                Owner?.Invalidate()
            End Set
        End Property
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Owner?.Invalidate()
            End Set
        End Property
    End Class

    Public Class Braces
        Public Property BracesOptions As BracesOptions
        Public Property ForeColor As Color = Color.Maroon
    End Class

    Public Class LineSeparator
        Public Property Options As SeparatorOptions
        Public Property LineColor As Color = Color.Silver
    End Class

    Public Class Scrolling
        Public Property Options As ScrollingOptions
    End Class

    Public Class EditMargin
        Public Property ColumnsVisible As Boolean
        Public Property ColumnPositions As Integer() = New Integer() {80}
        Public Property ColumnColor As Color = Color.Silver
    End Class

    Public Class SyntaxPaint
        Public Property DrawColumnsIndent As Boolean
        Public Property Lexer As QWhale.Syntax.Lexer.ILexer
    End Class

    ''' <summary>A line style definition: colours a whole line (see Source.LineStyles).</summary>
    Public Class LineStyleDef
        Public Property Name As String
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property PenColor As Color
        Public Property ImageIndex As Integer
        Public Property Options As LineStyleOptions
    End Class

    Public Class LineStyleDefs
        Inherits List(Of LineStyleDef)
        ''' <summary>Adds a style and returns its index.</summary>
        Public Function AddLineStyle(name As String, foreColor As Color, backColor As Color, penColor As Color, imageIndex As Integer, options As LineStyleOptions) As Integer
            Add(New LineStyleDef With {.Name = name, .ForeColor = foreColor, .BackColor = backColor, .PenColor = penColor, .ImageIndex = imageIndex, .Options = options})
            Return Count - 1
        End Function
    End Class

    ''' <summary>Options and history of the search dialog, shared between dialogs.</summary>
    Public Class SearchSettings
        Public Property SearchOptions As SearchOptions
        Public Property ClearBookmarks As Boolean
        Public ReadOnly Property SearchList As New List(Of String)
        Public ReadOnly Property ReplaceList As New List(Of String)
    End Class

    ''' <summary>The outline ranges of an editor and their collapsed state.</summary>
    Public Class Outlining
        Implements ICollapsable
        Friend Owner As SyntaxEdit
        Friend Ranges As New List(Of OutlineRange)
        Private _allow As Boolean

        Public Property AllowOutlining As Boolean
            Get
                Return _allow
            End Get
            Set(value As Boolean)
                _allow = value
                Owner?.OutlineChanged()
            End Set
        End Property

        Public Sub GetOutlineRanges(ranges As IList(Of IRange)) Implements ICollapsable.GetOutlineRanges
            Owner?.EnsureParsed()
            ranges.Clear()
            For Each r As OutlineRange In Me.Ranges
                ranges.Add(r)
            Next
        End Sub

        ''' <summary>Takes new ranges; a range that starts on the line of a collapsed one stays collapsed.</summary>
        Public Sub SetOutlineRanges(ranges As IList(Of IRange)) Implements ICollapsable.SetOutlineRanges
            Dim collapsed As New HashSet(Of Integer)
            For Each r As OutlineRange In Me.Ranges
                If Not r.Visible Then collapsed.Add(r.StartPoint.Y)
            Next
            Dim l As New List(Of OutlineRange)
            For Each ir As IRange In ranges
                Dim r As OutlineRange = TryCast(ir, OutlineRange)
                If r Is Nothing Then r = New OutlineRange(ir.StartPoint, ir.EndPoint, 0, "...")
                If r.EndPoint.Y <= r.StartPoint.Y Then Continue For
                If collapsed.Contains(r.StartPoint.Y) Then r.Visible = False
                l.Add(r)
            Next
            l.Sort(Function(a, b) If(a.StartPoint.Y <> b.StartPoint.Y, a.StartPoint.Y.CompareTo(b.StartPoint.Y), b.EndPoint.Y.CompareTo(a.EndPoint.Y)))
            Me.Ranges = l
            Owner?.OutlineChanged()
        End Sub

        Public Sub Assign(source As Outlining)
            _allow = source._allow
            Ranges = New List(Of OutlineRange)(source.Ranges)
            Owner?.OutlineChanged()
        End Sub

        ''' <summary>The innermost range that starts on line, or Nothing.</summary>
        Friend Function RangeAt(line As Integer) As OutlineRange
            Dim found As OutlineRange = Nothing
            For Each r As OutlineRange In Ranges
                If r.StartPoint.Y = line Then found = r
            Next
            Return found
        End Function

        Public Sub Collapse(line As Integer)
            Dim r As OutlineRange = RangeAt(line)
            If r IsNot Nothing Then
                r.Visible = False
                Owner?.OutlineChanged()
            End If
        End Sub

        ''' <summary>Collapses or expands the innermost range around the caret line.</summary>
        Public Sub ToggleOutlining()
            If Owner Is Nothing Then Return
            Dim y As Integer = Owner.Position.Y
            Dim best As OutlineRange = Nothing
            For Each r As OutlineRange In Ranges
                If r.StartPoint.Y <= y AndAlso r.EndPoint.Y >= y Then
                    If best Is Nothing OrElse r.StartPoint.Y >= best.StartPoint.Y Then best = r
                End If
            Next
            If best IsNot Nothing Then
                best.Visible = Not best.Visible
                If Not best.Visible Then Owner.Position = New Point(0, best.StartPoint.Y)
                Owner.OutlineChanged()
            End If
        End Sub

        ''' <summary>True when the line is hidden inside a collapsed range.</summary>
        Friend Function IsHidden(line As Integer) As Boolean
            If Not _allow Then Return False
            For Each r As OutlineRange In Ranges
                If Not r.Visible AndAlso line > r.StartPoint.Y AndAlso line <= r.EndPoint.Y Then Return True
            Next
            Return False
        End Function
    End Class

    ''' <summary>The lines as shown: collapsed outline ranges show only their first line.</summary>
    Public Class DisplayStrings
        Implements ICollapsable
        Private ReadOnly _owner As SyntaxEdit
        Friend Sub New(owner As SyntaxEdit)
            _owner = owner
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return _owner.VisibleLines.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As String
            Get
                Dim l As Integer = _owner.TextLineOf(index)
                Return If(l < 0, "", _owner.Source.Lines(l))
            End Get
        End Property
        ''' <summary>Text position (column, line) of a display position.</summary>
        Public Function DisplayPointToPoint(x As Integer, y As Integer) As Point
            Return New Point(x, _owner.TextLineOf(y))
        End Function
        Public Sub GetOutlineRanges(ranges As IList(Of IRange)) Implements ICollapsable.GetOutlineRanges
            _owner.Outlining.GetOutlineRanges(ranges)
        End Sub
        Public Sub SetOutlineRanges(ranges As IList(Of IRange)) Implements ICollapsable.SetOutlineRanges
            _owner.Outlining.SetOutlineRanges(ranges)
        End Sub
    End Class

End Namespace
