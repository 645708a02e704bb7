''' <summary>
''' The browser's tab strip: a ToolStrip that acts on the first click even while its window is
''' not active (WM_MOUSEACTIVATE answered with MA_ACTIVATE instead of MA_ACTIVATEANDEAT).
''' </summary>
Public Class ToolStripEx
    Inherits System.Windows.Forms.ToolStrip

    Private Const WM_MOUSEACTIVATE As Integer = &H21
    Private Const MA_ACTIVATEANDEAT As Integer = 2
    Private Const MA_ACTIVATE As Integer = 1

    Public Sub New()
        MyBase.New()
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        If m.Msg = WM_MOUSEACTIVATE AndAlso m.Result = CType(MA_ACTIVATEANDEAT, IntPtr) Then
            m.Result = CType(MA_ACTIVATE, IntPtr)
        End If
    End Sub
End Class
