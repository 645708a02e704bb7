' Supplies ToolStrip renderers that paint the application's strips and menus with gradients from
' white to ADwinRenderFarbe or to system colours. cADwinRendererKopf draws a bold header strip
' whose buttons look like tabs, filling only the checked one; it casts every button it paints to
' ClassExToolSTripButton and stores each painted image rectangle into it. The menu renderers give
' drop-down menus a white face with a 25-pixel gradient strip on the left.
' ClassRendererToolstripUnten draws a lower strip with its light edge on top instead of at the
' bottom.
Option Explicit On
Option Strict On

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace ADbasic6
Public Class cADwinRendererKopf
	Inherits ToolStripRenderer

	Public Shared OverFlowButton As Image = Nothing

	Public Sub New()
	End Sub

	Protected Overrides Sub Initialize(ByVal toolStrip As ToolStrip)
		toolStrip.Font = New System.Drawing.Font(toolStrip.Font, FontStyle.Bold)
		MyBase.Initialize(toolStrip)
	End Sub

	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
		' The gradient spans twice the strip height, so inside the strip it only gets halfway to
		' ADwinRenderFarbe.
		Dim gb As New LinearGradientBrush(New PointF(0, 0), New PointF(0, e.AffectedBounds.Height * 2), Color.White, ADwinRenderFarbe)
		e.Graphics.FillRectangle(gb, e.AffectedBounds)
		Dim r As RectangleF = CType(e.AffectedBounds, RectangleF)
		' The bottom 3 pixels become a light band topped by a dark line, the base the tab outlines
		' stand on.
		e.Graphics.FillRectangle(New SolidBrush(SystemColors.ControlLightLight), 0, r.Height - 3, r.Width, r.Height)
		e.Graphics.DrawLine(New Pen(SystemColors.ControlDark), 0, r.Height - 3, r.Width, r.Height - 3)
		MyBase.OnRenderToolStripBackground(e)
	End Sub


	Protected Overrides Sub OnRenderItemImage(ByVal e As ToolStripItemImageRenderEventArgs)
		If TypeOf e.Item Is ClassExToolSTripButton Then
			Dim btn As ClassExToolSTripButton = CType(e.Item, ClassExToolSTripButton)
			btn.ImageRect = e.ImageRectangle
		End If
		MyBase.OnRenderItemImage(e)
	End Sub

	''' <summary>
	''' For height 25 and width 80 the tab outline runs (0,25), (0,13), (7,6), (12,1), (77,1),
	''' (79,3), (79,25): sloped on the left, nearly square on the right. Only a checked tab is
	''' filled; every tab gets the outline.
	''' </summary>
	Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
		MyBase.OnRenderButtonBackground(e)
		Dim r As RectangleF = CType(e.Item.Bounds, RectangleF)
		Dim b As ClassExToolSTripButton = CType(e.Item, ClassExToolSTripButton)
		Dim gb As New LinearGradientBrush(New PointF(0, 0), New PointF(0, 25), Color.White, SystemColors.ControlLight)

		Dim iHeight As Integer = CInt(r.Height)

		Dim gp As New GraphicsPath
		If Not CType(e.Item, Windows.Forms.ToolStripButton).IsOnOverflow Then
			Dim Punkte() As Point = New Point() _
			 {New Point(0, iHeight), New Point(0, iHeight - 12), _
			  New Point(7, iHeight - 19), New Point(12, 1), New Point(CInt(r.Width) - 3, 1), _
			  New Point(CInt(r.Width) - 1, 3), New Point(CInt(r.Width) - 1, CInt(r.Height))}
			gp.AddPolygon(Punkte)
			' Closes the region along the bottom edge so the fill reaches the strip's base line.
			gp.AddLine(0, r.Height, r.Width, r.Height)
			Dim Reg As New Region(gp)

			If b.Checked Then
				e.Graphics.FillRegion(gb, Reg)
			End If

			e.Graphics.DrawLines(New Pen(SystemColors.ControlDark), Punkte)
		Else
			' On the overflow drop-down the button is a rectangle with one-pixel cut corners
			' instead of a tab.
			Dim lWidth As Integer = CInt(r.Width)
			Dim Punkte() As Point = New Point() _
			 {New Point(0, 1), New Point(0, iHeight - 2), _
			  New Point(1, iHeight - 1), New Point(lWidth - 2, iHeight - 1), _
			  New Point(lWidth - 1, iHeight - 1), New Point(lWidth - 1, 1), _
			  New Point(lWidth - 2, 0), _
			  New Point(1, 0), New Point(0, 1)}
			gp.AddPolygon(Punkte)
			Dim reg As New Region(gp)

			If b.Checked Then
				e.Graphics.FillRegion(gb, reg)
			End If

			e.Graphics.DrawLines(New Pen(SystemColors.ControlDark), Punkte)
		End If

	End Sub

	''' <summary>
	''' Unchecked tabs get grey regular text while the checked one keeps the bold strip font;
	''' NoPrefix shows "&amp;" literally instead of as a mnemonic.
	''' </summary>
	Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
		Dim b As ClassExToolSTripButton = CType(e.Item, ClassExToolSTripButton)
		If Not b.Checked Then
			e.TextColor = Color.FromArgb(255, 100, 100, 100)
			e.TextFont = New Font(e.TextFont, FontStyle.Regular)
		End If
		e.TextFormat = TextFormatFlags.HorizontalCenter Or TextFormatFlags.NoPrefix Or TextFormatFlags.VerticalCenter
		MyBase.OnRenderItemText(e)
	End Sub
	Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
		' The shared OverFlowButton image if one is set, otherwise a bold "v".
		If OverFlowButton IsNot Nothing Then
			e.Graphics.DrawImage(OverFlowButton, New PointF(0, 5))
		Else
			e.Graphics.DrawString("v", New Font("Microsoft Sans Serif", 10, FontStyle.Bold), Brushes.Black, 0, 0)
		End If
		MyBase.OnRenderOverflowButtonBackground(e)
	End Sub
End Class

Public Class cADwinRendererMenu
	Inherits ToolStripSystemRenderer
	Public Sub New()
	End Sub


	''' <summary>
	''' The gradient is defined over 50 pixels but painted in a 25-pixel strip, so it ends halfway
	''' toward ADwinRenderFarbe; strips other than drop-down menus get flat Control colour.
	''' </summary>
	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
		MyBase.OnRenderToolStripBackground(e)
		If TypeOf e.ToolStrip Is ToolStripDropDownMenu Then
			Dim gb As New LinearGradientBrush(New PointF(0, 0), New PointF(50, 0), Color.White, ADwinRenderFarbe)
			Dim r As RectangleF = CType(e.AffectedBounds, RectangleF)
			e.Graphics.FillRectangle(Brushes.White, r)
			r.Width = 25
			e.Graphics.FillRectangle(gb, r)
		Else
			Dim sb As New SolidBrush(SystemColors.Control)
			e.Graphics.FillRectangle(sb, e.AffectedBounds)

		End If
	End Sub

	Protected Overrides Sub OnRenderSeparator(ByVal e As ToolStripSeparatorRenderEventArgs)
		Using p As New Pen(SystemColors.ControlDark)
			' Starts at x = 30, past the 25-pixel strip, at half the item height.
			Dim p1 As New Point(30, e.Item.Height \ 2)
			Dim p2 As New Point(e.Item.Width - 1, e.Item.Height \ 2)
			e.Graphics.DrawLine(p, p1, p2)
		End Using
	End Sub

End Class


''' <summary>
''' Same background as cADwinRendererMenu, but separators keep the system drawing.
''' </summary>
Public Class ClassMenuRenderer
	Inherits ToolStripSystemRenderer
	Public Sub New()
	End Sub

	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
		MyBase.OnRenderToolStripBackground(e)
		If TypeOf e.ToolStrip Is ToolStripDropDownMenu Then
			Dim gb As New LinearGradientBrush(New PointF(0, 0), New PointF(50, 0), Color.White, ADwinRenderFarbe)
			Dim r As RectangleF = CType(e.AffectedBounds, RectangleF)
			e.Graphics.FillRectangle(Brushes.White, r)
			r.Width = 25
			e.Graphics.FillRectangle(gb, r)
		Else
			Dim sb As New SolidBrush(SystemColors.Control)
			e.Graphics.FillRectangle(sb, e.AffectedBounds)

		End If
	End Sub

End Class

Public Class ClassRendererToolstripUnten
	Inherits ToolStripRenderer
	Public Sub New()
	End Sub

	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
		' Mirror of the header strip: the gradient runs down to Control, with the light band and
		' dark line at the top, from y 0 to 2.
		Dim gb As New LinearGradientBrush(New PointF(0, 0), New PointF(0, e.AffectedBounds.Height), Color.White, SystemColors.Control)
		e.Graphics.FillRectangle(gb, e.AffectedBounds)
		Dim r As RectangleF = CType(e.AffectedBounds, RectangleF)
		e.Graphics.FillRectangle(New SolidBrush(SystemColors.ControlLightLight), 0, 0, r.Width, 2)
		e.Graphics.DrawLine(New Pen(SystemColors.ControlDark), 0, 2, r.Width, 2)
		MyBase.OnRenderToolStripBackground(e)
	End Sub

	Protected Overrides Sub OnRenderButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
		MyBase.OnRenderButtonBackground(e)
		Dim r As RectangleF = e.Item.Bounds

		' Both states share one outline, open at the top with two-pixel cuts at the bottom
		' corners, since DrawLines does not close it. Only checked buttons get the filled region,
		' whose path adds the top edge.
		If CType(e.Item, ToolStripButton).Checked Then
			Dim Punkte() As Point = New Point() _
			 {New Point(0, 1), New Point(0, CInt(r.Height) - 3), New Point(2, CInt(r.Height) - 1), _
			  New Point(CInt(r.Width) - 3, CInt(r.Height) - 1), _
			  New Point(CInt(r.Width) - 1, CInt(r.Height) - 3), New Point(CInt(r.Width) - 1, 1)}
			Dim gp As New GraphicsPath()
			gp.AddPolygon(Punkte)
			gp.AddLine(0, 0, r.Width, 0)
			Dim Region As New Region(gp)
			Dim gb As New LinearGradientBrush(New PointF(0, 0), New PointF(0, 18), Color.White, SystemColors.ControlLight)
			e.Graphics.FillRegion(gb, Region)
			e.Graphics.DrawLines(New Pen(SystemColors.ControlDark), Punkte)
		Else
			Dim Punkte() As Point = New Point() _
			 {New Point(0, 1), New Point(0, CInt(r.Height) - 3), New Point(2, CInt(r.Height) - 1), _
			  New Point(CInt(r.Width) - 3, CInt(r.Height) - 1), _
			  New Point(CInt(r.Width) - 1, CInt(r.Height) - 3), New Point(CInt(r.Width) - 1, 1)}
			Dim gp As New GraphicsPath()
			gp.AddPolygon(Punkte)
			e.Graphics.DrawLines(New Pen(SystemColors.ControlDark), Punkte)
		End If
	End Sub
End Class

Public Class ClassRendererToolstripOben
	Inherits ToolStripSystemRenderer

	Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
		MyBase.OnRenderToolStripBackground(e)

		' Non-menu strips get a vertical gradient fixed at 50 pixels whatever their height;
		' drop-downs get the white face and 25-pixel strip of the menu renderers, with each brush
		' disposed by Using.
		If Not TypeOf e.ToolStrip Is ToolStripDropDownMenu Then
			Using gb As New LinearGradientBrush(New PointF(0, 0), New PointF(0, 50), Color.White, ADwinRenderFarbe)
				e.Graphics.FillRectangle(gb, e.AffectedBounds)
			End Using
		Else
			Using gb As New LinearGradientBrush(New PointF(0, 0), New PointF(50, 0), Color.White, ADwinRenderFarbe)
				Dim r As RectangleF = CType(e.AffectedBounds, RectangleF)
				e.Graphics.FillRectangle(Brushes.White, r)
				r.Width = 25
				e.Graphics.FillRectangle(gb, r)
			End Using
		End If
	End Sub
End Class
End Namespace
