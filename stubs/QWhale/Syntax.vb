' Stand-in for the outside syntax-editor component, namespaces QWhale.Syntax and
' QWhale.Syntax.Lexer: the lexer engine that runs the lexer procedures a parser registers, the
' token stream its parse walks, styles, outline ranges and the smart-format undo records.
' Written from the calls of AdwinParser, ClassSmartFormat and the IDE.
Imports System.ComponentModel
Imports QWhale.Common
Imports QWhale.Syntax.Lexer
Imports QWhale.Syntax.CodeCompletion

Namespace QWhale.Syntax

    <Flags()> Public Enum SyntaxOptions
        None = 0
        Outline = 1
        SmartIndent = 2
        CodeCompletion = 4
        SyntaxErrors = 8
        QuickInfoTips = 16
        AutoIndent = 32
    End Enum

    Public Enum CodeCompletionType
        None
        ListMembers
        ParameterInfo
        QuickInfo
        CodeSnippets
    End Enum

    Public NotInheritable Class SyntaxConsts
        Private Sub New()
        End Sub
        Public Const DefaultCompletionDelay As Integer = 500
    End Class

    ''' <summary>A foldable range; Visible False means it is collapsed.</summary>
    Public Class OutlineRange
        Implements IRange
        Public Property StartPoint As Point Implements IRange.StartPoint
        Public Property EndPoint As Point Implements IRange.EndPoint
        Public Property Level As Integer
        Public Property DisplayText As String
        Public Property Visible As Boolean = True

        Public Sub New(startPoint As Point, endPoint As Point, level As Integer, displayText As String)
            Me.StartPoint = startPoint
            Me.EndPoint = endPoint
            Me.Level = level
            Me.DisplayText = displayText
        End Sub
    End Class

    Public Class SyntaxError
        Public Property Position As Point
        Public Property Description As String = ""
        Public Sub New()
        End Sub
    End Class

    ''' <summary>One change of a line: Len characters at Start are replaced by Text.</summary>
    Public Class TextUndo
        Public Start As Integer
        Public Len As Integer
        Public Text As String
        Public Sub New(start As Integer, len As Integer, text As String)
            Me.Start = start
            Me.Len = len
            Me.Text = If(text, "")
        End Sub
    End Class

    Public Interface ITextUndoList
        Inherits IList
    End Interface

    Public Class TextUndoList
        Inherits ArrayList
        Implements ITextUndoList
    End Class

    ''' <summary>The lines a parser reads.</summary>
    Public Interface ISyntaxStrings
        ReadOnly Property Count As Integer
        Default ReadOnly Property Item(index As Integer) As String
        ''' <summary>Takes the colour codes (style + 1 per character) the parse found for a line.</summary>
        Sub SetColorData(index As Integer, data As Short())
    End Interface

    Public Class CodeCompletionArgs
        Inherits EventArgs
        Public CompletionType As CodeCompletionType = CodeCompletionType.None
        Public StartPosition As Point
        Public EndPosition As Point
        Public Interval As Integer = SyntaxConsts.DefaultCompletionDelay
        Public KeyChar As Char = ChrW(0)
        Public Lexer As ILexer
        Public NeedShow As Boolean
        Public Provider As ICodeCompletionProvider
        Public SelIndex As Integer = -1
        Public ToolTip As Boolean
    End Class

    ''' <summary>
    ''' Parser base: a lexer with a token stream over Strings (Reset, NextToken, Token, Eof), the
    ''' hooks the editor calls (outline, smart indent, smart format, completion) and its options.
    ''' </summary>
    Public Class SyntaxParser
        Inherits QWhale.Syntax.Lexer.Lexer

        Private _eof As Boolean = True
        Private _lineColors As Short()
        Private _options As SyntaxOptions
        Private _snippets As CodeSnippets
        Private _strings As ISyntaxStrings

        Public Property AutoIndentChars As Char() = New Char() {}
        Public Property CodeCompletionChars As Char() = New Char() {}
        Public Property CodeCompletionStopChars As Char() = New Char() {}
        Public Property CaseSensitive As Boolean = False
        Public Property SyntaxTree As Object
        Public Property Parameters As Object

        Public Sub New()
            MyBase.New()
            ResetOptions()
            ResetCodeCompletionChars()
            ResetCodeCompletionStopChars()
            ResetAutoIndentChars()
        End Sub

        Public Property Options As SyntaxOptions
            Get
                Return _options
            End Get
            Set(value As SyntaxOptions)
                _options = value
            End Set
        End Property

        Public ReadOnly Property CodeSnippets As CodeSnippets
            Get
                If _snippets Is Nothing Then _snippets = New CodeSnippets
                Return _snippets
            End Get
        End Property

        ''' <summary>The lines of the text the parser belongs to (set by the editor).</summary>
        Public Property Strings As ISyntaxStrings
            Get
                Return _strings
            End Get
            Set(value As ISyntaxStrings)
                _strings = value
            End Set
        End Property

        Public ReadOnly Property Eof As Boolean
            Get
                Return _eof
            End Get
        End Property

        Public Overridable Sub ResetOptions()
            _options = SyntaxOptions.None
        End Sub
        Public Overridable Sub ResetCodeCompletionChars()
            CodeCompletionChars = New Char() {}
        End Sub
        Public Overridable Sub ResetCodeCompletionStopChars()
            CodeCompletionStopChars = New Char() {}
        End Sub
        Public Overridable Sub ResetAutoIndentChars()
            AutoIndentChars = New Char() {}
        End Sub

#Region "Token stream"
        ''' <summary>Goes back to the start of the text; the first NextToken reads the first token.</summary>
        Public Overridable Sub Reset()
            FlushLineColors()
            lineIndex = 0
            currentPos = 0
            SetToken(-1, 0, 0, "")
            _eof = (_strings Is Nothing) OrElse _strings.Count = 0
            source = If(_eof, "", _strings(0))
            If Not _eof Then _lineColors = New Short(source.Length - 1) {}
            State = 0
        End Sub

        ''' <summary>Reads the next token of the text, across line ends; empty lines give none.</summary>
        Public Function NextToken() As Integer
            If _strings Is Nothing OrElse _eof Then
                _eof = True
                Return -1
            End If
            Do While currentPos >= source.Length
                FlushLineColors()
                lineIndex += 1
                If lineIndex >= _strings.Count Then
                    _eof = True
                    SetToken(-1, 0, _strings.Count, "")
                    Return -1
                End If
                source = If(_strings(lineIndex), "")
                currentPos = 0
                _lineColors = New Short(source.Length - 1) {}
            Loop
            Dim start As Integer = currentPos
            Dim tok As Integer = LexToken()
            If _lineColors IsNot Nothing Then
                Dim code As Short = CShort(GetLexerStyle(tok) + 1)
                For i As Integer = start To Math.Min(currentPos, _lineColors.Length) - 1
                    _lineColors(i) = code
                Next
            End If
            Return tok
        End Function

        Private Sub FlushLineColors()
            If _lineColors IsNot Nothing AndAlso _strings IsNot Nothing AndAlso lineIndex < _strings.Count Then
                _strings.SetColorData(lineIndex, _lineColors)
            End If
            _lineColors = Nothing
        End Sub
#End Region

#Region "Hooks the editor calls"
        ''' <summary>Parses the whole text again and tells the editor to take the new outlines and colours.</summary>
        Public Overridable Sub ReparseText()
            ' This stub's ReparseText does not lex the text again. It only passes the colour codes
            ' pending for the current line to Strings and raises Notification. The public QWhale
            ' parser's ReparseText parses the whole text again, as the summary above says. So
            ' here, fresh colours and outlines come only from what a derived parser's override
            ' does before or after calling this base.
            FlushLineColors()
            Notify()
        End Sub

        ''' <summary>Fills ranges with the outline ranges of the text; returns their count.</summary>
        Public Overridable Function Outline(ranges As IList(Of IRange)) As Integer
            ranges.Clear()
            Return 0
        End Function

        ''' <summary>Indent level of a line, -1 to leave it; the base keeps the previous line's level.</summary>
        Public Overridable Function GetSmartIndent(index As Integer, autoIndent As Boolean) As Integer
            If _strings Is Nothing OrElse index <= 0 OrElse index > _strings.Count Then Return 0
            Dim prev As String = _strings(index - 1)
            Return (prev.Length - prev.TrimStart().Length)
        End Function

        ''' <summary>Adds the changes that format a line to operations; returns their count.</summary>
        Public Overridable Function SmartFormatLine(index As Integer, text As String, textData As Short(), operations As ITextUndoList) As Integer
            Return If(operations Is Nothing, 0, operations.Count)
        End Function

        Public Overridable Function IsContentDivider(index As Integer) As Boolean
            Return False
        End Function

        Public Overridable Function GetSingleLineComment() As String
            Return "//"
        End Function

        ''' <summary>The completion the editor asked for (typed stop/start characters give None).</summary>
        Public Function GetCompletionType(e As CodeCompletionArgs) As CodeCompletionType
            Return e.CompletionType
        End Function

        Public Overridable Sub CodeCompletion(text As String, textData As Short(), position As Point, e As CodeCompletionArgs)
            e.CompletionType = GetCompletionType(e)
            If e.CompletionType = CodeCompletionType.CodeSnippets Then e.Provider = CodeSnippets
            e.NeedShow = e.Provider IsNot Nothing AndAlso e.Provider.Count > 0
        End Sub

        Public Overridable Function CreateRepository() As ICodeCompletionRepository
            Return New ReflectionRepository(CaseSensitive, SyntaxTree)
        End Function
#End Region
    End Class

End Namespace

Namespace QWhale.Syntax.Lexer

    Public Delegate Function LexerProc() As Integer

    Public Interface ILexStyle
        Property Name As String
        Property ForeColor As Color
        Property BackColor As Color
        Property FontStyle As FontStyle
        Property PlainText As Boolean
        Sub Assign(source As ILexStyle)
    End Interface

    Public Class LexStyle
        Implements ILexStyle
        Public Property Name As String = "" Implements ILexStyle.Name
        Public Property ForeColor As Color = Color.Black Implements ILexStyle.ForeColor
        Public Property BackColor As Color = Color.Empty Implements ILexStyle.BackColor
        Public Property FontStyle As FontStyle = FontStyle.Regular Implements ILexStyle.FontStyle
        Public Property PlainText As Boolean Implements ILexStyle.PlainText
        Public Sub Assign(source As ILexStyle) Implements ILexStyle.Assign
            Name = source.Name
            ForeColor = source.ForeColor
            BackColor = source.BackColor
            FontStyle = source.FontStyle
            PlainText = source.PlainText
        End Sub
    End Class

    Public Class LexStyles
        Inherits List(Of ILexStyle)
        Public Function FindLexStyle(name As String) As ILexStyle
            For Each s As ILexStyle In Me
                If String.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase) Then Return s
            Next
            Return Nothing
        End Function
    End Class

    Public Class LexScheme
        Public ReadOnly Property Styles As New LexStyles
        Public Property FileType As String = ""
    End Class

    Public Interface ILexer
        ReadOnly Property Scheme As LexScheme
        Function ParseText(state As Integer, line As Integer, text As String, ByRef colorData As Short()) As Integer
    End Interface

    ''' <summary>
    ''' Lexer engine: per state, one procedure per start character (a later registration wins) and
    ''' one for all other characters. Each procedure advances currentPos over source and returns its
    ''' token; GetLexerStyle turns the token into a style index.
    ''' </summary>
    Public Class Lexer
        Inherits Component
        Implements ILexer

        Protected source As String = ""
        Protected currentPos As Integer
        Protected lineIndex As Integer

        Private ReadOnly _procs As New Dictionary(Of Integer, Dictionary(Of Char, LexerProc))
        Private ReadOnly _default As New Dictionary(Of Integer, LexerProc)
        Private ReadOnly _scheme As New LexScheme
        Private _token As Integer = -1
        Private _tokenString As String = ""
        Private _position As Point
        Private _lexing As Boolean

        Public Property State As Integer

        ''' <summary>Raised by Notify: the text's colours or outlines must be drawn again.</summary>
        Public Event Notification As EventHandler

        Public Sub Notify()
            RaiseEvent Notification(Me, EventArgs.Empty)
        End Sub

        Public Sub New()
            InitStyles()
            InitLexer()
            InitLanguage()
        End Sub

        Public ReadOnly Property Scheme As LexScheme Implements ILexer.Scheme
            Get
                Return _scheme
            End Get
        End Property

        Public ReadOnly Property Token As Integer
            Get
                Return _token
            End Get
        End Property

        ''' <summary>Text of the current token; while a lexer procedure runs, the text read so far.</summary>
        Public ReadOnly Property TokenString As String
            Get
                If _lexing Then
                    Dim st As Integer = Math.Min(_position.X, source.Length)
                    Return source.Substring(st, Math.Max(0, Math.Min(currentPos, source.Length) - st))
                End If
                Return _tokenString
            End Get
        End Property

        ''' <summary>Start of the current token: X = column, Y = line.</summary>
        Public ReadOnly Property CurrentPosition As Point
            Get
                Return _position
            End Get
        End Property

        Protected Sub SetToken(token As Integer, x As Integer, y As Integer, text As String)
            _token = token
            _position = New Point(x, y)
            _tokenString = text
        End Sub

        Protected Overridable Sub InitStyles()
        End Sub
        Protected Overridable Sub InitLexer()
            _procs.Clear()
            _default.Clear()
        End Sub
        Protected Overridable Sub InitLanguage()
        End Sub

        Protected Overridable Function GetLexerStyle(token As Integer) As Integer
            Return token
        End Function

        Public Sub AddStyle(name As String, foreColor As Color)
            AddStyle(name, foreColor, FontStyle.Regular, False)
        End Sub
        Public Sub AddStyle(name As String, foreColor As Color, fontStyle As FontStyle, plainText As Boolean)
            Dim s As New LexStyle
            s.Name = name
            s.ForeColor = If(foreColor = Color.Empty, Color.Black, foreColor)
            s.FontStyle = fontStyle
            s.PlainText = plainText
            _scheme.Styles.Add(s)
        End Sub

        Private Function Table(state As Integer) As Dictionary(Of Char, LexerProc)
            Dim t As Dictionary(Of Char, LexerProc) = Nothing
            If Not _procs.TryGetValue(state, t) Then
                t = New Dictionary(Of Char, LexerProc)
                _procs(state) = t
            End If
            Return t
        End Function

        ''' <summary>The procedure for every character that has no procedure of its own.</summary>
        Public Sub RegisterLexerProc(state As Integer, proc As LexerProc)
            _default(state) = proc
        End Sub
        Public Sub RegisterLexerProc(state As Integer, ch As Char, proc As LexerProc)
            Table(state)(ch) = proc
        End Sub
        Public Sub RegisterLexerProc(state As Integer, chars As Char(), proc As LexerProc)
            Dim t = Table(state)
            For Each c As Char In chars
                t(c) = proc
            Next
        End Sub
        Public Sub RegisterLexerProc(state As Integer, fromChar As Char, toChar As Char, proc As LexerProc)
            Dim t = Table(state)
            For c As Integer = AscW(fromChar) To AscW(toChar)
                t(ChrW(c)) = proc
            Next
        End Sub

        ''' <summary>Lexes the token at currentPos of source on line lineIndex.</summary>
        Protected Function LexToken() As Integer
            Dim start As Integer = currentPos
            Dim ch As Char = source(currentPos)
            Dim proc As LexerProc = Nothing
            Dim t As Dictionary(Of Char, LexerProc) = Nothing
            If Not (_procs.TryGetValue(State, t) AndAlso t.TryGetValue(ch, proc)) Then
                _default.TryGetValue(State, proc)
            End If
            SetToken(-1, start, lineIndex, "")
            Dim tok As Integer
            If proc Is Nothing Then
                currentPos += 1
                tok = 0
            Else
                _lexing = True
                Try
                    tok = proc.Invoke()
                Finally
                    _lexing = False
                End Try
            End If
            If currentPos <= start Then currentPos = start + 1
            Dim e As Integer = Math.Min(currentPos, source.Length)
            SetToken(tok, start, lineIndex, source.Substring(start, e - start))
            Return tok
        End Function

        ''' <summary>
        ''' Colours one line: colorData gets style + 1 for every character (0 = not coloured).
        ''' Returns the lexer state at the end of the line.
        ''' </summary>
        Public Function ParseText(state As Integer, line As Integer, text As String, ByRef colorData As Short()) As Integer Implements ILexer.ParseText
            Dim sSource As String = source, sPos As Integer = currentPos, sLine As Integer = lineIndex
            Dim sTok As Integer = _token, sStr As String = _tokenString, sPt As Point = _position, sState As Integer = Me.State, sLex As Boolean = _lexing
            Try
                text = If(text, "")
                If colorData Is Nothing OrElse colorData.Length < text.Length Then ReDim Preserve colorData(text.Length - 1)
                source = text
                currentPos = 0
                lineIndex = line
                Me.State = state
                While currentPos < text.Length
                    Dim start As Integer = currentPos
                    Dim tok As Integer = LexToken()
                    Dim code As Short = CShort(GetLexerStyle(tok) + 1)
                    For i As Integer = start To Math.Min(currentPos, text.Length) - 1
                        colorData(i) = code
                    Next
                End While
                Return Me.State
            Finally
                source = sSource : currentPos = sPos : lineIndex = sLine
                _token = sTok : _tokenString = sStr : _position = sPt : Me.State = sState : _lexing = sLex
            End Try
        End Function

        ''' <summary>Moves over an identifier: the first character and the letters, digits and '_' after it.</summary>
        Public Sub LexIdent()
            If currentPos < source.Length Then currentPos += 1
            While currentPos < source.Length AndAlso (Char.IsLetterOrDigit(source(currentPos)) OrElse source(currentPos) = "_"c)
                currentPos += 1
            End While
        End Sub

        ''' <summary>Moves over a decimal number with an optional fraction.</summary>
        Public Sub LexNum()
            While currentPos < source.Length AndAlso Char.IsDigit(source(currentPos))
                currentPos += 1
            End While
            If currentPos + 1 < source.Length AndAlso source(currentPos) = "."c AndAlso Char.IsDigit(source(currentPos + 1)) Then
                currentPos += 1
                While currentPos < source.Length AndAlso Char.IsDigit(source(currentPos))
                    currentPos += 1
                End While
            End If
        End Sub

        Public Sub LexSpace()
            While currentPos < source.Length AndAlso (source(currentPos) = " "c OrElse source(currentPos) = ControlChars.Tab)
                currentPos += 1
            End While
        End Sub
    End Class

End Namespace
