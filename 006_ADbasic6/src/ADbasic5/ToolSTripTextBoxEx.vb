' A tool strip text box that records whether the last command key was Escape. On Escape it clears
' the owning form's active control, so focus leaves the box; entering the box resets the flag.
Imports System.Windows.Forms

Namespace ADbasic5
Public Class ToolSTripTextBoxEx
  Inherits ToolStripTextBox

  Private Const WM_KEYDOWN As UInt32 = &H100
  Private Const VK_ESC As UInt32 = &H1B

  Public ESC_Gedrueckt As Boolean = False
  Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)
    ESC_Gedrueckt = False
    MyBase.OnEnter(e)
  End Sub

  Protected Overrides Function ProcessCmdKey(ByRef m As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
    MyBase.ProcessCmdKey(m, keyData)
    ' Only the latest key counts, so any key after Escape clears the flag.
    ESC_Gedrueckt = (keyData = Keys.Escape)
    ' Exceptions here, e.g. when the box has no owner, are ignored.
    Try
      'die nächste Anweisung Sorgt dafür, dass der
      'MenuStrip wieder normal verwendet, werden kann
      If keyData = Keys.Escape Then Me.Owner.FindForm.ActiveControl = Nothing

    Catch ex As Exception

    End Try

  End Function

End Class
End Namespace
