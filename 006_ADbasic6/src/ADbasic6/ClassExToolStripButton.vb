' A tab button in a tool strip, tied to one editor window. Its checked state swaps between two
' shared images, and a left click inside ImageRect closes the window instead of acting as a normal
' click.
Imports System.Drawing.Color
Imports System.Windows.Forms

Namespace ADbasic6
Public Class ClassExToolSTripButton
    Inherits Windows.Forms.ToolStripButton

    Public ImageRect As Rectangle
    Private _EditorFenster As FEditorFenster
    ''' <summary>
    ''' Shared by all tabs and assigned from outside; imageDisabled should be set before any tab is
    ''' built, because the constructor shows it.
    ''' </summary>
    Public Shared imageEnabled As Image
    Public Shared imageDisabled As Image

    Public ReadOnly Property Editorfenster() As FEditorFenster
        Get
            Return _EditorFenster
        End Get
    End Property


    Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
        MyBase.OnCheckedChanged(e)
        If Me.Checked Then
            Me.Image = imageEnabled
        Else
            Me.Image = imageDisabled
        End If
    End Sub

    ''' <summary>
    ''' A close click skips the base handler, so that release does not go through the button's
    ''' normal mouse-up handling.
    ''' </summary>
    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = MouseButtons.Left AndAlso ImageRect.Contains(e.X, e.Y) AndAlso Not _EditorFenster Is Nothing Then
            _EditorFenster.Close()
        Else
            MyBase.OnMouseUp(e)
        End If
    End Sub

    Public MouseOnImage As Boolean = False

    Public Sub Update_ReiterText()
        If Not Editorfenster Is Nothing Then
            Editorfenster.ReitertextEintragen()
        End If
    End Sub

    ''' <summary>
    ''' Registers this button as the window's Reiter, so EditorFenster must not be Nothing.
    ''' </summary>
    Sub New(ByVal EditorFenster As FEditorFenster)
        MyBase.New
        _EditorFenster = EditorFenster
        _EditorFenster.Reiter = Me
        Me.Image = imageDisabled
        Me.TextImageRelation = TextImageRelation.TextBeforeImage
    End Sub

End Class
End Namespace
