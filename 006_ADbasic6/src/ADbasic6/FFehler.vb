' Builds an error report from runtime and environment settings, the exception details or a given
' text, and the caller's window info, then shows it in a modal dialog. The dialog always opens
' collapsed. A details button switches between the collapsed and expanded heights, and the
' expanded view shows the report text and a clipboard button. The constructor computes both
' heights once, and the resizing code depends on them.
Option Explicit On
Namespace ADbasic6
Public Class FFehler

  Private HGross As Integer
  Private HKlein As Integer
  ''' <summary>
  ''' Current collapsed state. BDetails_Click reads it to toggle.
  ''' </summary>
  Private Fester_ist_klein As Boolean
  Enum eFensterhoehe
    klein
    gross
  End Enum

  ''' <summary>
  ''' Changes the height, caption and clipboard button together so they always match the flag.
  ''' </summary>
  Private Sub Fenstergroesse(ByVal Art As eFensterhoehe)

    If Art = eFensterhoehe.klein Then
      Fester_ist_klein = True
      Me.Height = HKlein
      BDetails.Text = "Details >>"
      BClipboard.Visible = False
    Else
      Fester_ist_klein = False
      Me.Height = HGross
      BDetails.Text = "Details <<"
      BClipboard.Visible = True
    End If

  End Sub

  ' Konstruktor
  Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
    HGross = Me.Height
    ' The collapsed height is the full designer height minus panel P3, so collapsing hides P3
    ' exactly.
    HKlein = HGross - P3.Height
    Icon = ProgrammIcon

  End Sub

  Public Overloads Sub FehlerReport(ByVal Ex As Exception, ByVal Fensterinfo As String)
    Dim Texte As String = SettingsToString()
    Texte &= Ex.Message & vbNewLine
    Texte &= Ex.Source & vbNewLine
    Texte &= Ex.StackTrace & vbNewLine
    Texte &= Ex.TargetSite.ToString & vbNewLine
    Texte &= Fensterinfo

    Anzeigen(Ex.Message, Texte)
  End Sub

  Public Overloads Sub FehlerReport(ByVal ErrorText As String, ByVal Fensterinfo As String)
    Dim Texte As String = SettingsToString() & vbNewLine & ErrorText & vbNewLine
    Texte &= Fensterinfo

    Anzeigen(ErrorText, Texte)
  End Sub

  ''' <summary>
  ''' Text becomes the heading label and Texte fills the details box. The width is reset to 460 and
  ''' then widened to fit the label with a 10 px margin. For example, a label at left 12 with width
  ''' 500 gives a width of 522. ShowDialog blocks until the dialog closes.
  ''' </summary>
  Private Sub Anzeigen(ByVal Text As String, ByVal Texte As String)
    LFehler.Text = Text
    Me.Text = Programmname
    TBFehler.Text = Texte
    Fenstergroesse(eFensterhoehe.klein)
    Me.Width = 460
    If LFehler.Width + LFehler.Left + 10 > Width Then Width = LFehler.Width + LFehler.Left + 10
    Me.ShowDialog()
  End Sub

  Private Function SettingsToString() As String

    Dim Texte As String = ""
    Texte &= "Version : " & My.Application.Info.Version.ToString & vbNewLine
    Texte &= "Environment.UserName = " & System.Environment.UserName & vbNewLine & vbNewLine
    Texte &= "Environment.OSVersion.Platform = " & System.Environment.OSVersion.Platform.ToString & vbNewLine
    Texte &= "Environment.OSVersion.Version = " & System.Environment.OSVersion.Version.ToString & vbNewLine
    Texte &= "Environment.CurrentDirectory = " & System.Environment.CurrentDirectory & vbNewLine
    Texte &= "Environment.GetLogicalDrives = " & String.Join(", ", System.Environment.GetLogicalDrives) & vbNewLine
    Texte &= "Environment.MachineName = " & System.Environment.MachineName & vbNewLine
    Texte &= "Environment.UserDomainName = " & System.Environment.UserDomainName & vbNewLine
    Texte &= "Environment.Version = " & System.Environment.Version.ToString & vbNewLine
    Texte &= "Environment.WorkingSet = " & System.Environment.WorkingSet.ToString & vbNewLine & vbNewLine

    Return Texte
  End Function


  Private Sub BDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDetails.Click
    If Fester_ist_klein Then
      Fenstergroesse(eFensterhoehe.gross)
    Else
      Fenstergroesse(eFensterhoehe.klein)
    End If
  End Sub

  Private Sub BClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BClipboard.Click
    ' Copies the full report, even while the box is collapsed.
    Clipboard.SetDataObject(TBFehler.Text)
  End Sub

  Private Sub LinkLabel1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
    System.Diagnostics.Process.Start("Mailto:support@vendor.example?subject=" & Programmname & " Errormessage")
  End Sub
End Class
End Namespace
