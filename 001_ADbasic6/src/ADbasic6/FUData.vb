' Adapts the code-editor control so that completion hints can show text from the ADwin parser in a
' monospaced font with per-character colours. MySyntaxEdit creates MyCodeCompletionBox and
' MyCodeCompletionHint. Their popup is a MyCompletionHint, whose CreateSyntaxPaint returns a
' MyHintSyntaxPaint. Each time a hint is shown, ShowCodeCompletionHint hands the editor's lexer
' down that chain, and PrepareData reads it to choose the font and decode the colours. The casts
' in ShowCodeCompletionHint rely on this chain of factory overrides.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Imports QWhale.Editor.CodeCompletion
Imports QWhale.Editor
Imports QWhale.Syntax

Namespace ADbasic6
Module ModulExtensions
    <System.Runtime.CompilerServices.Extension()>
    Public Function ActiveMdiEditorFenster(F As Form) As FEditorFenster
        ' Returns the active MDI child, converted to FEditorFenster; it is Nothing when no child
        ' is active.
        Return F.ActiveMdiChild
    End Function
End Module
End Namespace
Namespace ADbasic6
Public Class MyHintSyntaxPaint
    Inherits HintSyntaxPaint

    Dim FontOriginal As New Font("Microsoft Sans Serif", 8.25F)
    Dim FontADwin As New Font("Courier New", 10)

    Public Sub New(ByVal Painter As QWhale.Common.IPainter, ByVal control As Control)
        MyBase.New(Painter, control)
    End Sub

    Public AdwinParser As AdwinParser

    Public Overrides Function PrepareData(ByVal state As Integer, ByVal style As System.Drawing.FontStyle, ByRef s As String, ByRef colorData() As Short) As Boolean
        Try
            ' The font follows the lexer's type: Courier New for the ADwin parser, otherwise the
            ' original sans-serif font.
            painter.Font = If(TypeOf (Lexer) Is AdwinParser, FontADwin, FontOriginal)
            If s = String.Empty Then
                Return False
            ElseIf s(0) = Chr(1) Then
                ' Text after the Chr(1) marker holds N visible characters followed by N two-digit
                ' colour codes. For example, Chr(1)+"ab0102" becomes "ab" with colours 1 and 2.
                s = s.Remove(0, 1)
                Dim Breite = CInt(s.Length / 3)
                ReDim colorData(Breite - 1)
                Dim S2 = ""
                For i = 0 To Breite - 1
                    S2 = s.Substring(i * 2 + Breite, 2)
                    ' A code that does not parse leaves that entry at 0.
                    Short.TryParse(S2, colorData(i))
                Next
                s = s.Substring(0, Breite)
                Return True
            Else
                If s.IndexOf("Shortcut:") >= 0 Then
                    ' Zeile mit Shortcuts
                    ReDim colorData(s.Length - 1)
                    painter.Font = FontOriginal
                    Return True
                ElseIf TypeOf Lexer Is AdwinParser Then
                    ' The parser fills the text and colours of any other line when it is the
                    ' active lexer; with any other lexer the line is left to the base painting.
                    CType(Lexer, AdwinParser).FormatOutlineHint(s, colorData)
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            ' Any exception during decoding is reported as "not prepared", so the hint falls back
            ' to the base painting.
            Return False
        End Try
    End Function

End Class

Public Class MyCompletionHint
    Inherits CompletionHint

    Public Sub New()
    End Sub

    Protected Overrides Function CreateSyntaxPaint(ByVal painter As QWhale.Common.IPainter) As HintSyntaxPaint
        Return New MyHintSyntaxPaint(painter, Me)
    End Function
End Class

Public Class MyCodeCompletionHint
    Inherits CodeCompletionHint

    Protected Overrides Function CreatePopupControl() As Control
        Dim V As CompletionHint = New MyCompletionHint
        ' Mouse-wheel events on the popup are forwarded to the base hint's DoMouseWheel handler.
        AddHandler CType(V, Control).MouseWheel, AddressOf DoMouseWheel
        Return V
    End Function

    Public Sub New(owner As QWhale.Editor.ISyntaxEdit)
        MyBase.New(owner)
        ' Copies the editor's lexer into the hint painter so that the TypeOf Lexer test in
        ' PrepareData matches the editor.
        MyBase.Hint.SyntaxPaint.Lexer = owner.Lexer
    End Sub
End Class

Public Class MyCodeCompletionBox
    Inherits CodeCompletionBox

    Protected Overrides Function CreateCodeHint(edit As QWhale.Editor.ISyntaxEdit) As QWhale.Editor.CodeCompletion.ICodeCompletionHint
        Return New MyCodeCompletionHint(edit)
    End Function

    Public Sub New(ByVal owner As QWhale.Editor.ISyntaxEdit)
        MyBase.New(owner)
    End Sub
End Class

Public Class MySyntaxEdit
    Inherits QWhale.Editor.SyntaxEdit

    Property ADwinParser As AdwinParser
        Get
            Return Lexer
        End Get
        Set(value As AdwinParser)
            Lexer = value
        End Set
    End Property

    Public Sub New(ByVal container As IContainer)
        MyBase.New(container)
        ' Removes Ctrl+F and Ctrl+H from the editor's key bindings so that the editor itself no
        ' longer handles them.
        KeyList.Remove(Keys.Control Or Keys.F)
        KeyList.Remove(Keys.Control Or Keys.H)
    End Sub

    Protected Overrides Function CreateCodeCompletionBox() As ICodeCompletionBox
        Return New MyCodeCompletionBox(Me)
    End Function
    Protected Overrides Function CreateCodeCompletionHint() As ICodeCompletionHint
        Return New MyCodeCompletionHint(Me)
    End Function

    Protected Overrides Sub ShowCodeCompletionHint(ByVal provider As QWhale.Syntax.CodeCompletion.ICodeCompletionProvider, ByVal pt As System.Drawing.Point, ByVal startPoint As System.Drawing.Point, ByVal endPoint As System.Drawing.Point, ByVal displayPoint As System.Drawing.Point, ByVal keepActive As Boolean, ByVal acceptOnTab As Boolean, ByVal hintLexer As QWhale.Syntax.Lexer.ILexer)
        Dim hint = CodeCompletionHint
        ' These casts hold because CreatePopupControl and CreateSyntaxPaint always build
        ' MyCompletionHint and MyHintSyntaxPaint.
        CType(CType(hint.PopupControl, MyCompletionHint).SyntaxPaint, MyHintSyntaxPaint).AdwinParser = CType(Lexer, AdwinParser)
        hint.Lexer = Lexer
        hint.Provider = provider
        hint.StartPos = startPoint
        hint.DisplayPos = displayPoint
        hint.EndPos = endPoint
        ' The hint object is reused, so each flag is explicitly set or cleared on every call
        ' rather than left from a previous popup.
        If keepActive Then
            hint.CompletionFlags = hint.CompletionFlags Or CodeCompletionFlags.KeepActive
        Else
            hint.CompletionFlags = hint.CompletionFlags And (Not CodeCompletionFlags.KeepActive)
        End If
        If acceptOnTab Then
            hint.CompletionFlags = hint.CompletionFlags Or CodeCompletionFlags.AcceptOnTab
        Else
            hint.CompletionFlags = hint.CompletionFlags And (Not CodeCompletionFlags.AcceptOnTab)
        End If
        ' The hint opens 5 pixels below the requested point.
        hint.PopupAt(New Point(pt.X, pt.Y + 5))
    End Sub

End Class

End Namespace
