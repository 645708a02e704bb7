' A completion box that overrides CreateCodeHint so that the box builds a MyCodeCompletionHint for
' its owner editor.
Imports System.Windows.Forms
Imports QWhale.Editor
Imports QWhale.Common
Imports QWhale.Editor.CodeCompletion

Namespace ADbasic5
Public Class MyCodeCompletionBox
    Inherits CodeCompletionBox
   
    Protected Overrides Function CreateCodeHint(ByVal edit As ISyntaxEdit) As ICodeCompletionHint

        Return New MyCodeCompletionHint(edit)

    End Function


    Public Sub New(ByVal owner As ISyntaxEdit)

        MyBase.New(owner)


    End Sub

End Class

End Namespace
