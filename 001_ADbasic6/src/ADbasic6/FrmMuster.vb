' Form with a custom-painted top tool strip that shows an optional icon, the form's text in bold,
' and a description in regular weight beside it. The constructor assigns custom renderers, and the
' paint handler reads the icon flag and description on every repaint.
Imports System.ComponentModel

Namespace ADbasic6
Public Class FrmMuster
  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    Call InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    Me.TspOben.Renderer = New ADbasic6.ClassRendererToolstripOben
    Me.TspUnten.Renderer = New ADbasic6.ClassRendererToolstripUnten
    Me.CmspOben.Renderer = New ADbasic6.ClassMenuRenderer
    TspOben.AutoSize = False
  End Sub

  Private Sub ToolStripOben_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TspOben.Paint
    Dim p As Integer = 0
    ' The icon occupies x 4 to 20, so the title starts at 22 with the icon and at 6 without it.
    If blnIconAnzeigen Then
      e.Graphics.DrawIcon(Me.Icon, New Rectangle(4, 4, 16, 16))
      p = 16
    End If
    ' Both fonts are created and disposed on every paint.
    Using fntFett As New Font(Me.Font, FontStyle.Bold), fntNormal As New Font(Me.Font, FontStyle.Regular)
      e.Graphics.DrawString(Me.Text, fntFett, Brushes.Black, (p + 6), 6)
      ' Example: with the icon and an 80-pixel-wide title, the description lands at 16 + 80 + 10 =
      ' 106.
      p += CInt(e.Graphics.MeasureString(Me.Text, fntFett).Width())
      e.Graphics.DrawString(Beschreibung, fntNormal, Brushes.Black, (p + 10), 6)
    End Using
  End Sub

  ''' <summary>
  ''' Matches the field initializer, so the designer does not store the default.
  ''' </summary>
  <DefaultValue(True)> Public Property IconAnzeigen() As Boolean
    Get
      Return blnIconAnzeigen
    End Get
    Set(ByVal value As Boolean)
      blnIconAnzeigen = value
    End Set
  End Property
  Private blnIconAnzeigen As Boolean = True

  Public Property Beschreibung() As String
    Get
      Return strBeschreibung
    End Get
    Set(ByVal value As String)
      strBeschreibung = value
    End Set
  End Property
  <DefaultValue("")> Private strBeschreibung As String = ""

  Public ReadOnly Property ToolStripOben() As ToolStrip
    Get
      Return TspOben
    End Get
  End Property
End Class
End Namespace
