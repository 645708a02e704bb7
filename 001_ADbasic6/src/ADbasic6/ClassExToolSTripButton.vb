' Editor tab button that switches between two shared images as its checked state changes, and
' closes its editor window when its image area is left-clicked.
Namespace ADbasic6
Public Class ClassExToolSTripButton
  Inherits ToolStripButton

  Private _EditorFenster As FEditorFenster

  ''' <summary>
  ''' imageEnabled and imageDisabled are shared by every button, so they must be assigned before
  ''' buttons are created or checked, or Image becomes Nothing.
  ''' </summary>
  Protected Overrides Sub OnCheckedChanged(ByVal e As System.EventArgs)
    MyBase.OnCheckedChanged(e)
    If Checked Then
      Me.Image = ClassExToolSTripButton.imageEnabled
    Else
      Me.Image = ClassExToolSTripButton.imageDisabled
    End If
  End Sub

  Public ReadOnly Property Editorfenster() As FEditorFenster
    Get
      Return _EditorFenster
    End Get
  End Property

  Public ImageRect As Rectangle

  Public Shared imageEnabled As Image
  Public Shared imageDisabled As Image

  Public MouseOnImage As Boolean = False

  ''' <summary>
  ''' ImageRect is set from outside; a left release inside it closes the window and returns before
  ''' MyBase.OnMouseUp, so MouseUp handlers are not raised for it.
  ''' </summary>
  Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
    If e.Button = Windows.Forms.MouseButtons.Left Then
      If Me.ImageRect.Contains(e.X, e.Y) Then
        If _EditorFenster IsNot Nothing Then
          Me._EditorFenster.Close()
          Return
        End If
      End If
    End If
    MyBase.OnMouseUp(e)
  End Sub

  Public Sub Update_ReiterText()
    If _EditorFenster IsNot Nothing Then
      _EditorFenster.ReitertextEintragen()
    End If
  End Sub

  ''' <summary>
  ''' Registers itself as the window's Reiter, so window and button refer to each other; a Nothing
  ''' window throws here.
  ''' </summary>
  Public Sub New(ByVal EditorFenster As FEditorFenster)
    MyBase.New()
    Me._EditorFenster = EditorFenster
    Me._EditorFenster.Reiter = Me
    Me.Image = ClassExToolSTripButton.imageDisabled
    Me.TextImageRelation = Windows.Forms.TextImageRelation.TextBeforeImage
  End Sub

End Class
End Namespace
