' A completion hint popup that overrides CreateSyntaxPaint to return a MyHintSyntaxPaint, passing
' itself as the control.
Imports System.Windows.Forms
Imports QWhale.Editor
Imports QWhale.Common
Imports QWhale.Syntax
Imports QWhale.Editor.CodeCompletion

Namespace ADbasic5
Public Class MyCompletionHint
    Inherits CompletionHint

    Protected Overrides Function CreateSyntaxPaint(ByVal painter As QWhale.Common.IPainter) As HintSyntaxPaint

        Return New MyHintSyntaxPaint(painter, Me)

    End Function


    Public Sub New()

        MyBase.New()

    End Sub
End Class
End Namespace
