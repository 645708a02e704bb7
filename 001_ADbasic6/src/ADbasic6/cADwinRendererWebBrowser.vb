' Implements a tabbed web-browser strip in which each ClassBrowserButton owns a WebBrowser and
' shows it docked in the parent control while checked, detaching it when unchecked. A button built
' with a Nothing parent becomes the right-aligned add-tab button, which has no browser. The
' renderer draws the tab shapes and records each button's image rectangle while painting, so
' OnMouseUp can tell a click on the close image (raising doClose) from any other left click
' (raising doCheck). The shared imageEnabled and imageDisabled images should be assigned before
' enable_Closebox is set, because the close test compares the current Image by reference with
' imageEnabled.
Imports System.IO
Imports System.Resources
Imports System.ComponentModel
Namespace ADbasic6
Public Class ClassBrowserButton
    Inherits System.Windows.Forms.ToolStripButton
    ''' <summary>
    ''' Until the renderer has painted the image once this rectangle is empty, so no click can count
    ''' as a close click.
    ''' </summary>
    Public ImageRect As Rectangle 'Leider Position nicht immer gleich. Daher wird das Feld im Renderer bei OnRenderItemImage gesetzt.
    Private _WB As WebBrowser
    Public Shared imageEnabled As Image
    Public Shared imageDisabled As Image
    Public MouseOnImage As Boolean = False
    Private _enable_Closebox As Boolean
    Private BrowserParent As Control

    Public Event doClose(ByVal sender As ClassBrowserButton)
    Public Event doCheck(ByVal sender As ClassBrowserButton)

    ''' <summary>
    ''' Only the constructor path taken for a Nothing parent sets right alignment, so this
    ''' identifies the add-tab button.
    ''' </summary>
    Public Function isPlusButton() As Boolean
        Return Me.Alignment = ToolStripItemAlignment.Right
    End Function

    ReadOnly Property Webbrowser() As WebBrowser
        Get
            Return _WB
        End Get
    End Property
    ''' <summary>
    ''' Checking moves the browser into BrowserParent and fills it; unchecking removes it from any
    ''' parent, so only checked tabs show their page.
    ''' </summary>
    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        MyBase.OnCheckedChanged(e)
        If Me.Checked = True Then
            _WB.Parent = BrowserParent
            _WB.Visible = True
            _WB.Dock = DockStyle.Fill
        Else
            _WB.Parent = Nothing
            _WB.Visible = False
        End If
    End Sub
    Property enable_Closebox() As Boolean
        Get
            Return _enable_Closebox
        End Get
        Set(ByVal value As Boolean)
            _enable_Closebox = value
            ' The chosen image decides whether close clicks work, since OnMouseUp accepts them
            ' only while Image is imageEnabled.
            If value Then Me.Image = imageEnabled Else Me.Image = imageDisabled
        End Set
    End Property
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Dim doClose As Boolean = False
            ' With the close box disabled the image is imageDisabled, so even clicks on it fall
            ' through to doCheck.
            If ImageRect.Contains(e.X, e.Y) AndAlso (Me.Image Is imageEnabled) Then
                doClose = True
            End If
            If doClose Then
                RaiseEvent doClose(Me)
            Else
                RaiseEvent doCheck(Me)
            End If
        End If
        MyBase.OnMouseUp(e)
    End Sub
    Public Sub Update_ReiterText()
        If _WB IsNot Nothing Then
            ' Two spaces pad the text; a 30-character title gives 32 characters, more than 23, so
            ' the text becomes the first 20 characters (2 spaces plus 18 title characters),
            ' trimmed, then "...", while the tooltip keeps the full title.
            Dim Title As String = "  " + _WB.Document.Title
            Me.ToolTipText = Title
            If Title.Length > 23 Then
                Title = Title.Substring(0, 20).TrimEnd() + "..."
            End If
            Me.Text = Title
        End If
    End Sub
    ''' <summary>
    ''' With a Nothing parent, Exit Sub skips storing the parent and setting Checked, so the add-tab
    ''' button has no browser and starts unchecked.
    ''' </summary>
    Sub New(ByVal BrowserParent As Control)
        If BrowserParent Is Nothing Then
            Me.Alignment = ToolStripItemAlignment.Right
            Me.Text = "" ''Plus Wird bei Autosize falsch berucksichtigt
            Me.ToolTipText = "add new Tab"
            Me.Image = My.Resources.Plus3
            Me.ImageTransparentColor = Color.Fuchsia
            Exit Sub
        Else
            _WB = New WebBrowser
            _WB.Tag = Me
            AddHandler _WB.Navigated, AddressOf WB_Navigated
            Me.Text = "  >new<"
            Me.ToolTipText = Me.Text
        End If
        Me.BrowserParent = BrowserParent
        ' Setting Checked runs OnCheckedChanged, which needs BrowserParent, already assigned
        ' above, so the new page shows at once.
        Me.Checked = True
        Me.TextImageRelation = TextImageRelation.TextBeforeImage
    End Sub

    Private Sub WB_Navigated(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatedEventArgs)
        Update_ReiterText()
    End Sub
End Class
Public Class cADwinRendererWebBrowser
    Inherits ToolStripRenderer
    Public Shared OverFlowButton As Image = Nothing
    Protected Overrides Sub Initialize(ByVal toolStrip As System.Windows.Forms.ToolStrip)
        ' Items are bold by default; OnRenderItemText switches unchecked tabs back to regular.
        toolStrip.Font = New Font(toolStrip.Font, FontStyle.Bold)
        MyBase.Initialize(toolStrip)
    End Sub
    Protected Overrides Sub OnRenderToolStripBackground(ByVal e As System.Windows.Forms.ToolStripRenderEventArgs)
        ' The gradient runs over twice the strip height, so only the upper half of the
        ' white-to-colour blend is visible.
        Dim Lineargradientbrush As New Drawing2D.LinearGradientBrush(New PointF(0, 0), New PointF(0, e.AffectedBounds.Height * 2), Color.White, ADwinRenderFarbe)
        e.Graphics.FillRectangle(Lineargradientbrush, e.AffectedBounds)

        Dim Bounds = CType(e.AffectedBounds, RectangleF)
        ' A 3-pixel band at the bottom is filled light, with a dark line along its top edge.
        e.Graphics.FillRectangle(New SolidBrush(SystemColors.ControlLightLight), 0, Bounds.Height - 3, Bounds.Width, Bounds.Height)
        e.Graphics.DrawLine(New Pen(SystemColors.ControlDark), 0, Bounds.Height - 3, Bounds.Width, Bounds.Height - 3)
        MyBase.OnRenderToolStripBackground(e)
    End Sub
    Protected Overrides Sub OnRenderItemImage(ByVal e As System.Windows.Forms.ToolStripItemImageRenderEventArgs)
        If TypeOf e.Item Is ClassBrowserButton Then
            Dim btn As ClassBrowserButton = CType(e.Item, ClassBrowserButton)
            ' Stored on every paint, because the image position can vary and OnMouseUp needs it
            ' for the close hit test.
            btn.ImageRect = e.ImageRectangle
        End If
        MyBase.OnRenderItemImage(e)
    End Sub
    Protected Overrides Sub OnRenderButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        MyBase.OnRenderButtonBackground(e)

        Dim Bounds = CType(e.Item.Bounds, RectangleF)
        Dim Lineargradientbrush As New Drawing2D.LinearGradientBrush(New PointF(0, 0), New PointF(0, 25), Color.White, SystemColors.ControlLight)
        Dim Hohe As Integer = Bounds.Height
        Dim path As New Drawing2D.GraphicsPath()
        ' Every button on this strip is expected to be a ClassBrowserButton; for any other button
        ' type this cast fails.
        Dim b As ClassBrowserButton = CType(e.Item, ClassBrowserButton)
        If b.isPlusButton Then
            Return
        End If
        If Not b.IsOnOverflow Then
            ' Tab outline with a slanted left edge; for a height of 25 the points are (0,25),
            ' (0,13), (7,6), (12,1), then across the top and down the right side. Only the checked
            ' tab gets the gradient fill, while every tab gets the outline.
            Dim points0 As Point() = New Point() {
                New Point(0, Hohe),
                New Point(0, Hohe - 12),
                New Point(7, Hohe - 19),
                New Point(12, 1),
                New Point(CInt(Bounds.Width) - 3, 1),
                New Point(CInt(Bounds.Width) - 1, 3),
                New Point(CInt(Bounds.Width) - 1, Bounds.Height)
            }
            path.AddPolygon(points0)
            path.AddLine(0, Bounds.Height, Bounds.Width, Bounds.Height)

            Dim Region As New Region(path)
            If b.Checked Then e.Graphics.FillRegion(Lineargradientbrush, Region)
            e.Graphics.DrawLines(New Pen(SystemColors.ControlDark), points0)
        Else
            ' Items moved into the overflow menu get a plain rectangle with cut corners instead of
            ' the tab shape.
            Dim Breite As Integer = Bounds.Width
            Dim points0 As Point() = New Point() {
                New Point(0, 1),
                New Point(0, Hohe - 2),
                New Point(1, Hohe - 1),
                New Point(Breite - 2, Hohe - 1),
                New Point(Breite - 1, Hohe - 1),
                New Point(Breite - 1, 1),
                New Point(Breite - 2, 0),
                New Point(1, 0),
                New Point(0, 1)
            }
            path.AddPolygon(points0)
            Dim Region As New Region(path)
            If b.Checked Then e.Graphics.FillRegion(Lineargradientbrush, Region)
            e.Graphics.DrawLines(New Pen(SystemColors.ControlDark), points0)
        End If

    End Sub
    Protected Overrides Sub OnRenderItemText(ByVal e As System.Windows.Forms.ToolStripItemTextRenderEventArgs)
        Dim b As ClassBrowserButton = CType(e.Item, ClassBrowserButton)
        If Not b.Checked Then
            ' Unchecked tabs get grey text in a regular font, so the checked tab stands out in
            ' bold.
            e.TextColor = Color.FromArgb(0, 100, 100, 100)
            e.TextFont = New Font(e.TextFont, FontStyle.Regular)
        End If
        ' NoPrefix makes an "&" in a page title show literally instead of marking a mnemonic.
        e.TextFormat = TextFormatFlags.HorizontalCenter + TextFormatFlags.VerticalCenter + TextFormatFlags.NoPrefix
        MyBase.OnRenderItemText(e)
    End Sub
    Protected Overrides Sub OnRenderOverflowButtonBackground(ByVal e As System.Windows.Forms.ToolStripItemRenderEventArgs)
        If OverFlowButton IsNot Nothing Then
            ' The image is drawn 5 pixels down; without one a bold "v" is drawn instead.
            e.Graphics.DrawImage(OverFlowButton, New PointF(0, 5))
        Else
            e.Graphics.DrawString("v", New Font("Microsoft Sans Serif", 10, FontStyle.Bold), Brushes.Black, 0, 0)
        End If
        MyBase.OnRenderOverflowButtonBackground(e)
    End Sub
End Class
End Namespace
