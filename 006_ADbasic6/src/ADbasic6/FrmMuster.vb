' Form that paints a header onto its upper tool strip: the form icon if enabled, the form Text in
' bold, then Beschreibung in regular weight beside it. The constructor gives both strips and the
' context menu custom renderers, and the properties just store values the Paint handler reads.
Option Strict On
Option Explicit On
Imports System.ComponentModel

Namespace ADbasic6
Public Class FrmMuster


    Public ReadOnly Property ToolStripOben() As ToolStrip
        Get
            Return Me.TspOben
        End Get
    End Property

    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        TspOben.Renderer = New ClassRendererToolstripOben
        TspUnten.Renderer = New ClassRendererToolstripUnten
        CmspOben.Renderer = New ClassMenuRenderer
        ' Keeps the strip at its designed size instead of sizing to its items.
        TspOben.AutoSize = False

    End Sub

    Public Property Beschreibung() As String
        Get
            Return strBeschreibung
        End Get
        Set(ByVal value As String)
            strBeschreibung = value
        End Set
    End Property

    Private Sub ToolStripOben_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles TspOben.Paint
        Dim intStartpunkt As Integer = 0
        If Me.blnIconAnzeigen = True Then
            e.Graphics.DrawIcon(Me.Icon, New Rectangle(4, 4, 16, 16))
            intStartpunkt = 16
        End If

        Using fntFett As New Font(Me.Font, FontStyle.Bold), fntNormal As New Font(Me.Font, FontStyle.Regular)
        e.Graphics.DrawString(Me.Text, fntFett, Brushes.Black, 6 + intStartpunkt, 6)

        ' Description starts after the bold text: with the icon shown and text 50 px wide, it
        ' lands at 10+16+50=76.
        intStartpunkt += CInt(e.Graphics.MeasureString(Me.Text, fntFett).Width)

        e.Graphics.DrawString(Me.Beschreibung, fntNormal, Brushes.Black, 10 + intStartpunkt, 6)
        End Using


    End Sub

    <DefaultValue(True)> _
    Public Property IconAnzeigen() As Boolean
        Get
            Return blnIconAnzeigen
        End Get
        Set(ByVal value As Boolean)
            blnIconAnzeigen = value
        End Set
    End Property

    Private blnIconAnzeigen As Boolean = True
    <DefaultValue("")> _
    Private strBeschreibung As String = ""

End Class
End Namespace
