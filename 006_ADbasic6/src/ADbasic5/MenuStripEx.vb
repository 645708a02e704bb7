Imports System.Windows.Forms

Namespace ADbasic5
Public Class MenuStripEx
  Inherits MenuStrip

  Private Const WM_MOUSEACTIVATE As UInt32 = &H21
  Private Const MA_ACTIVATE As UInt32 = 1
  Private Const MA_ACTIVATEANDEAT As UInt32 = 2
  Private Const MA_NOACTIVATE As UInt32 = 3
  Private Const MA_NOACTIVATEANDEAT As UInt32 = 4

  Protected Overrides Sub OnItemAdded(ByVal e As System.Windows.Forms.ToolStripItemEventArgs)
    MyBase.OnItemAdded(e)
    ' Matches on the type name returned by ToString, which hides the merged MDI system menu item.
    If e.Item.ToString = "System.Windows.Forms.MdiControlStrip+SystemMenuItem" Then
      e.Item.Visible = False
    End If

  End Sub
  Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
    ' The base handler runs first, so m.Result already holds its answer before it is rewritten
    ' below.
    MyBase.WndProc(m)

    ' this Message appears if you move Mousepointer over an non-active MDI-Child
    If m.Msg = WM_MOUSEACTIVATE And m.Result = MA_ACTIVATEANDEAT Then
      ' it is just cosmetic but It seems the the Menustrip 
      ' Text should not be drawn gray if a 
      ' child-form is non active
      m.Result = MA_ACTIVATE
    End If

  End Sub

End Class
End Namespace
