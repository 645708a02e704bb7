Namespace ADbasic6
''' <summary>
''' ToolStrip of the main window and of the process strips. Like MenuStripEx, the first click on
''' an inactive window reaches the button instead of only activating the window.
''' </summary>
Public Class ToolStripEx
    Inherits ToolStrip

    Private Const WM_MOUSEACTIVATE As UInteger = &H21
    Private Const MA_ACTIVATE As UInteger = 1
    Private Const MA_ACTIVATEANDEAT As UInteger = 2

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If (m.Msg = WM_MOUSEACTIVATE) And (m.Result = MA_ACTIVATEANDEAT) Then
            m.Result = MA_ACTIVATE
        End If
    End Sub

End Class
End Namespace
