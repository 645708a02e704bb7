' A completion hint that uses a MyCompletionHint as its popup and routes that popup's mouse-wheel
' events to DoMouseWheel. On construction it copies the owner editor's lexer into the hint's
' syntax painter.
Imports System.Windows.Forms
Imports QWhale.Editor
Imports QWhale.Common
Imports QWhale.Editor.CodeCompletion

Namespace ADbasic5

Public Class MyCodeCompletionHint
    Inherits CodeCompletionHint

    Protected Overrides Function CreatePopupControl() As Control

        Dim h As New MyCompletionHint
        AddHandler h.MouseWheel, AddressOf DoMouseWheel
        Return h

    End Function

    Public Sub New(ByVal owner As ISyntaxEdit)

        MyBase.New(owner)
        Me.Hint.SyntaxPaint.Lexer = owner.Lexer

    End Sub

End Class

End Namespace
