' Extends the QWhale syntax editor so that code-completion hints are drawn by a custom syntax
' paint. MySyntaxEdit creates MyCodeCompletionBox and MyCodeCompletionHint. The hint's popup
' control is a MyCompletionHint, which creates a MyHintSyntaxPaint. Before each popup,
' ShowCodeCompletionHint passes the editor's current lexer to that paint. The paint's PrepareData
' then turns each hint string into display text plus a per-character colour array.
Imports QWhale.Common

Namespace ADbasic6
Public Class MyHintSyntaxPaint
    Inherits QWhale.Editor.CodeCompletion.HintSyntaxPaint

    Dim FontOriginal As New Font("Microsoft Sans Serif", 8.25)
    Dim FontADwin As New Font("Courier New", 10)

    Public AdwinParser As AdwinParser

    Public Sub New(ByVal Painter As IPainter, ByVal control As Control)
        MyBase.New(Painter, control)
    End Sub

    Public Overrides Function PrepareData(ByVal state As Integer, ByVal style As FontStyle, ByRef s As String, ByRef colorData() As Short) As Boolean
        Try

            ' The font is chosen before any other check, so it stays set even when the method
            ' returns False.
            painter.Font = If(TypeOf Lexer Is AdwinParser, FontADwin, FontOriginal)

            If s = String.Empty Then
                Return False
            End If

            ' A leading ChrW(1) marks text that carries its own colour codes; other text is either
            ' a shortcut line or is coloured by the AdwinParser.
            If (s(0) <> ChrW(1)) Then
                If (s.IndexOf("Shortcut:") >= 0) Then
                    ' ReDim gives a zero-filled array, one entry per character, so the whole
                    ' shortcut line gets colour index 0.
                    ReDim colorData(s.Length - 1)
                    painter.Font = FontOriginal
                    Return True
                End If

                If TypeOf Lexer Is AdwinParser Then
                    CType(Lexer, AdwinParser).FormatOutlineHint(s, colorData)
                    Return True
                Else
                    Return False
                End If
            Else
                s = s.Remove(0, 1)
                ' The payload is one third visible text and two thirds two-digit codes. For
                ' example "ab0102" has length 6, so n=2: colorData(0) is parsed from "01" to 1,
                ' colorData(1) from "02" to 2, and s becomes "ab". A code that fails to parse
                ' leaves 0.
                Dim vergleichslaenge As Integer = CInt(s.Length / 3)
                ReDim colorData(vergleichslaenge - 1)

                For i As Integer = 0 To vergleichslaenge - 1
                    Short.TryParse(s.Substring(i * 2 + vergleichslaenge, 2), colorData(i))
                Next

                s = s.Substring(0, vergleichslaenge)

                Return True
            End If

        Catch ex As Exception
            ' Wenn Exceptions passieren, wird eine Farbinfo zurückgegeben, die das ganze Hint schwarz anzeigt
            Return False
        End Try
    End Function
End Class


Public Class MyCompletionHint
    Inherits QWhale.Editor.CodeCompletion.CompletionHint

    Protected Overrides Function CreateSyntaxPaint(ByVal painter As IPainter) As QWhale.Editor.CodeCompletion.HintSyntaxPaint
        Return New MyHintSyntaxPaint(painter, Me)
    End Function
End Class


Public Class MyCodeCompletionHint
    Inherits QWhale.Editor.CodeCompletion.CodeCompletionHint

    'Stop the ScrollWheel Up/Down seeing the text in CCHint change.
    Protected Overrides Function CreatePopupControl() As System.Windows.Forms.Control
        Dim result As New MyCompletionHint()
        AddHandler result.MouseWheel, AddressOf DoMouseWheel
        Return result
    End Function

    Public Sub New(ByVal owner As QWhale.Editor.ISyntaxEdit)
        MyBase.New(owner)

        ' Gives the hint the editor's lexer at construction; ShowCodeCompletionHint sets it again
        ' each time, in case the lexer has changed since.
        Hint.SyntaxPaint.Lexer = owner.Lexer
    End Sub
End Class


Public Class MyCodeCompletionBox
    Inherits QWhale.Editor.CodeCompletion.CodeCompletionBox

    Protected Overrides Function CreateCodeHint(ByVal edit As QWhale.Editor.ISyntaxEdit) As QWhale.Editor.CodeCompletion.ICodeCompletionHint
        Return New MyCodeCompletionHint(edit)
    End Function

    Public Sub New(ByVal owner As QWhale.Editor.ISyntaxEdit)
        MyBase.new(owner)
    End Sub
End Class


Public Class MySyntaxEdit
    Inherits QWhale.Editor.SyntaxEdit

    ''' <summary>
    ''' The getter uses CType, so reading it throws InvalidCastException while the editor's lexer is
    ''' some other lexer type.
    ''' </summary>
    Public Property ADwinParser() As AdwinParser
        Get
            Return CType(Lexer, AdwinParser)
        End Get
        Set(ByVal value As AdwinParser)
            Lexer = value
        End Set
    End Property

    Public Sub New(ByVal container As System.ComponentModel.IContainer)
        MyBase.New(container)

        ' Unbinds Ctrl+F and Ctrl+H from the editor's built-in key list.
        KeyList.Remove(Keys.Control Or Keys.F)
        KeyList.Remove(Keys.Control Or Keys.H)
    End Sub

    Protected Overrides Function CreateCodeCompletionBox() As QWhale.Editor.CodeCompletion.ICodeCompletionBox

        Return New MyCodeCompletionBox(Me)
    End Function

    Protected Overrides Function CreateCodeCompletionHint() As QWhale.Editor.CodeCompletion.ICodeCompletionHint

        Return New MyCodeCompletionHint(Me)
    End Function

    Protected Overrides Sub ShowCodeCompletionHint(ByVal provider As QWhale.Syntax.CodeCompletion.ICodeCompletionProvider, _
                                                   ByVal pt As System.Drawing.Point, _
                                                   ByVal startPoint As System.Drawing.Point, _
                                                   ByVal endPoint As System.Drawing.Point, _
                                                   ByVal displayPoint As System.Drawing.Point, _
                                                   ByVal keepActive As Boolean, _
                                                   ByVal acceptOnTab As Boolean, _
                                                   ByVal lexer As QWhale.Syntax.Lexer.ILexer)

        With CodeCompletionHint
            ' The cast holds because MyCodeCompletionHint.CreatePopupControl always creates a
            ' MyCompletionHint. TryCast stores Nothing when the lexer is not an AdwinParser.
            CType(CType(.PopupControl, MyCompletionHint).SyntaxPaint, MyHintSyntaxPaint).AdwinParser = TryCast(Me.Lexer, AdwinParser)
            ' Must happen before PopupAt so that PrepareData tests the current lexer when the hint
            ' is painted.
            CType(.PopupControl, MyCompletionHint).SyntaxPaint.Lexer = Me.Lexer
            .Provider = provider
            .StartPos = startPoint
            .DisplayPos = displayPoint
            .EndPos = endPoint
            ' Each flag is set or cleared explicitly so that bits left over from the previous
            ' showing do not carry over.
            If keepActive Then
                .CompletionFlags = .CompletionFlags Or QWhale.Editor.CodeCompletion.CodeCompletionFlags.KeepActive
            Else
                .CompletionFlags = .CompletionFlags And (Not QWhale.Editor.CodeCompletion.CodeCompletionFlags.KeepActive)
            End If
            If acceptOnTab Then
                .CompletionFlags = .CompletionFlags Or QWhale.Editor.CodeCompletion.CodeCompletionFlags.AcceptOnTab
            Else
                .CompletionFlags = .CompletionFlags And (Not QWhale.Editor.CodeCompletion.CodeCompletionFlags.AcceptOnTab)
            End If

            'Verhindern, das der Box im Textfenster liegt -> Flackern wenn man seinen Text ummacht.
            .PopupAt(New Point(pt.X, pt.Y + 5))
        End With

    End Sub

End Class
End Namespace
