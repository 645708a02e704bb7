' Two toolstrip renderers paint over the system background after the base renderer has drawn it.
' The first gives ordinary strips a vertical gradient from white to ADwinRenderFarbe, and gives
' dropdown menus a white fill with a narrow gradient band on the left. The second fills the strip
' with the system control colour and draws no border.
Option Strict On
Imports System.Drawing.Drawing2D

Namespace ADbasic6
Public Class ClassRendererToolstripOben
    Inherits ToolStripSystemRenderer

    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        MyBase.OnRenderToolStripBackground(e)
        Dim farb As LinearGradientBrush
        If Not TypeOf (e.ToolStrip) Is ToolStripDropDownMenu Then
            farb = New LinearGradientBrush(New PointF(0, 0), New PointF(0, 50), Color.White, ADwinRenderFarbe)
            e.Graphics.FillRectangle(farb, e.AffectedBounds)
        Else
            farb = New LinearGradientBrush(New PointF(0, 0), New PointF(50, 0), Color.White, ADwinRenderFarbe)
            Dim Los As RectangleF = e.AffectedBounds
            e.Graphics.FillRectangle(Brushes.White, Los)
            ' The brush spans 50 pixels, so this 25-pixel band only fades halfway toward
            ' ADwinRenderFarbe.
            Los.Width = 25
            e.Graphics.FillRectangle(farb, Los)
        End If
        farb.Dispose()
    End Sub
End Class
#Region "Renderer für die ProcessStrip rechst vom Code"
Public Class ClassRendererProcessStrip
    Inherits ToolStripSystemRenderer
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        MyBase.OnRenderToolStripBackground(e)
        Dim los As RectangleF = e.AffectedBounds
        ' The fill reaches two pixels below the affected bounds.
        los.Height = los.Height + 2
        e.Graphics.FillRectangle(SystemBrushes.Control, los)
    End Sub
    Protected Overrides Sub OnRenderToolStripBorder(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        'das wars, das erzeugt die rechte Linie nicht mehr
    End Sub
End Class
#End Region
End Namespace
