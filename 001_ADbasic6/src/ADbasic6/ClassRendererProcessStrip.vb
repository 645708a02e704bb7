' Paints tool strips with a flat control-colored background on top of the system renderer's
' background, and draws no border.
Namespace ADbasic6
Public Class ClassRendererProcessStrip
  Inherits System.Windows.Forms.ToolStripSystemRenderer

  Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
    MyBase.OnRenderToolStripBackground(e)
    Dim rc As RectangleF
    rc = e.AffectedBounds
    ' The fill reaches two pixels below the affected bounds, so the strip's bottom edge gets the
    ' control color too.
    rc.Height += 2
    e.Graphics.FillRectangle(Drawing.SystemBrushes.Control, rc)
  End Sub
  Protected Overrides Sub OnRenderToolStripBorder(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
    'Die Umrandung entfernen
  End Sub
End Class
End Namespace
