Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports QWhale.Editor
Imports QWhale.Common
Imports QWhale.Syntax
Imports QWhale.Editor.CodeCompletion
Imports QWhale.Syntax.CodeCompletion
Imports System.Drawing
Imports QWhale.Syntax.Lexer
Imports ADbasic5.AlreVia

Namespace ADbasic5
Public Class MySyntaxEdit
    Inherits SyntaxEdit

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)

        ' Drops the editor's own find (Ctrl+F) and replace (Ctrl+H) bindings from its key list.
        Me.KeyList.Remove(Keys.F Or Keys.Control)
        Me.KeyList.Remove(Keys.H Or Keys.Control)

    End Sub

    '/// <summary>
    '/// Creates a new instance of the CodeCompletionBox control.
    '/// </summary>
    '/// <returns>The new Code completion box.</returns>
    Protected Overrides Function CreateCodeCompletionBox() As ICodeCompletionBox
        Return New MyCodeCompletionBox(Me)
    End Function

    '/// <summary>
    '/// Creates a new instance of the code completion hint control.
    '/// </summary>
    '/// <returns>The new code completion hint.</returns>
    Protected Overrides Function CreateCodeCompletionHint() As ICodeCompletionHint
        Return New MyCodeCompletionHint(Me)
    End Function


    '/// <summary>
    '/// Show the code completion hint.
    '/// </summary>
    '/// <param name="provider">The code completion data provider.</param>
    '/// <param name="startPoint">The start point for auto complete.</param>
    '/// <param name="endPoint">The end point for auto complete.</param>
    '/// <param name="displayPoint">The return position of the hint.</param>
    '/// <param name="keepActive">Keeps the hint active (no filtering).</param>
    '/// <param name="acceptOnTab">Accept the completion when tab is pressed.</param>
    '/// <param name="lexer">The lexer to be used for coloring.</param>
    Protected Overrides Sub ShowCodeCompletionHint(ByVal provider As ICodeCompletionProvider, _
                                                   ByVal pt As Point, _
                                                   ByVal startPoint As Point, _
                                                   ByVal endPoint As Point, _
                                                   ByVal displayPoint As Point, _
                                                   ByVal keepActive As Boolean, _
                                                   ByVal acceptOnTab As Boolean, _
                                                   ByVal lexer As QWhale.Syntax.Lexer.ILexer)

        Dim h As ICodeCompletionHint = Me.CodeCompletionHint
        ' This cast chain holds only because CreateCodeCompletionHint builds MyCodeCompletionHint,
        ' whose popup is MyCompletionHint painting with MyHintSyntaxPaint. Any other hint type
        ' throws InvalidCastException.
        CType(CType(CType(h, ICodeCompletionWindow).PopupControl, MyCompletionHint).SyntaxPaint, MyHintSyntaxPaint).AlreviaParser = TryCast(Me.Lexer, AlreviaParser)
        ' Hint colouring follows the editor's current lexer, the same one given to the paint
        ' object above.
        CType(h, ISyntaxPaint).Lexer = Me.Lexer
        CType(h, ICodeCompletionWindow).Provider = provider
        CType(h, ICodeCompletionWindow).StartPos = startPoint
        CType(h, ICodeCompletionWindow).DisplayPos = displayPoint
        CType(h, ICodeCompletionWindow).EndPos = endPoint

        ' Each flag is either set or cleared on every call, so a value left by an earlier call on
        ' the same hint does not persist.
        If keepActive Then
            CType(h, ICodeCompletionWindow).CompletionFlags = CType(h, ICodeCompletionWindow).CompletionFlags Or CodeCompletionFlags.KeepActive
        Else
            CType(h, ICodeCompletionWindow).CompletionFlags = CType(h, ICodeCompletionWindow).CompletionFlags And Not CodeCompletionFlags.KeepActive
        End If

        If acceptOnTab Then
            CType(h, ICodeCompletionWindow).CompletionFlags = CType(h, ICodeCompletionWindow).CompletionFlags Or CodeCompletionFlags.AcceptTabEnter
        Else
            CType(h, ICodeCompletionWindow).CompletionFlags = CType(h, ICodeCompletionWindow).CompletionFlags And Not CodeCompletionFlags.AcceptTabEnter
        End If

        ' Five pixels down, so the popup opens just below the given point.
        CType(h, ICodeCompletionWindow).PopupAt(New Point(pt.X, pt.Y + 5))

    End Sub


    '/// <summary>
    '/// Gets or sets the lexer to be used for syntax highlighting.
    '/// </summary>
    Public Shadows Property AlreViaParser() As AlreviaParser
        Get
            Return Lexer
        End Get
        Set(ByVal value As AlreviaParser)
            ' This shares storage with Lexer, so setting it also changes the lexer that hint
            ' painting checks.
            Lexer = value
        End Set
    End Property

End Class
End Namespace
