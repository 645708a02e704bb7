' Fills the About dialog with application details, the runtime and compiler versions and the
' current license state, and lets the user change the license. The Load handler sets the fixed
' texts, asks FCompiler for its version and then calls Lizens_Anzeigen, which turns FLizenz flags
' into label texts. The change-license button reopens the license dialog and calls Lizens_Anzeigen
' again, so the labels show the new key. The license labels hold '#'-separated text, which
' Label_Paint draws as columns instead of the normal label rendering.
Option Strict On
Imports System.IO
Namespace ADbasic6

Public NotInheritable Class FAboutBox

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Set the title of the form.
        Dim applicationTitle As String
        ' An empty assembly title falls back to the assembly name without its extension, so the
        ' caption never reads just "About ".
        If My.Application.Info.Title <> "" Then
            applicationTitle = My.Application.Info.Title
        Else
            applicationTitle = Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", applicationTitle)
        ' Initialize all of the text displayed on the About Box.
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.LabelDescription.Text = My.Application.Info.Description
        Me.LDotnet.Text = ".NET Version:  " + Environment.Version.ToString

        Me.LogoPictureBox.Image = My.Resources.TiCoBasic_AboutScreen

        Dim Versionstext As String = ""
        ' Version_Auslesen fills Versionstext through its ByRef argument and reports success in
        ' its return value.
        If ADbasic6.FCompiler.Version_Auslesen(Versionstext, False) Then
            Me.LabelCompilerVersion.Text = "Compiler Version: " & Versionstext
        Else
            Me.LabelCompilerVersion.Text = "Compiler not found !"
        End If
        Me.LabelCompilerVersionT12.Visible = False

        Lizens_Anzeigen()

    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    Private Sub Lizens_Anzeigen()
        With ADbasic6.FLizenz

            Me.LinkLabelOnlineHelp.Visible = False
            ' The key is padded with ten spaces before Substring(0, 10), so a key shorter than ten
            ' characters does not throw; for example "ABC" becomes "ABC" followed by seven spaces.
            Me.LabelLicense.Text = "License key: " & (.Lizenzkey & "           ").Substring(0, 10)
            ' Keys that start with "Demomode" are shown as they are, while any other key gets
            ' "******" after its first ten characters.
            If Not .Lizenzkey.StartsWith("Demomode") Then
                Me.LabelLicense.Text &= "******"
            End If

            ' The '#' marks column breaks for Label_Paint, giving up to three columns: name,
            ' Yes/No and the limited-version note.
            Dim ADbasicText As String = "ADbasic:#"
            If .Gueltig_fuer_ADbasic Then
                ADbasicText &= "Yes"
                If (.Version2 Or .Version3) Then
                    ADbasicText &= "#limited version " & .Gueltig_fuer_ADbasic_Version
                    With Me.LinkLabelOnlineHelp
                        ' The help link is placed inside the right edge of the ADbasic label, 2
                        ' pixels from that edge and 2 pixels below its top, next to the
                        ' limited-version note.
                        .Left = Me.LabelLicenseADbasic.Right - .Width - 2
                        .Top = Me.LabelLicenseADbasic.Top + 2
                        .Visible = True
                    End With
                End If

            Else
                ADbasicText &= "No"
            End If
            Me.LabelLicenseADbasic.Text = ADbasicText
            Me.LabelLicenseTiCobasic.Text = "TiCoBasic:#" & If(.Gueltig_fuer_TiCoBasic, "Yes", "No")
            Me.LabelLicenseMatlab.Text = "ADlab:#" & If(.Gueltig_fuer_ADlab, "Yes", "No")


            Me.LabelLicenseSimulink.Text = "ADsim:#"
            Dim simulinktext As String = ""
            If .Gueltig_fuer_ADsim_T11 Then
                simulinktext &= "T11 "
            End If
            If .Gueltig_fuer_ADsim_T12 Then
                simulinktext &= "T12 "
            End If
            If .Gueltig_fuer_ADsim_T121 Then
                simulinktext &= "T12.1 "
            End If
            ' Each entry ends with a space, so after Trim the spaces are separators only. For
            ' example "T11 T12.1 " becomes "T11 T12.1" and then "T11, T12.1".
            simulinktext = simulinktext.Trim
            If simulinktext = "" Then
                Me.LabelLicenseSimulink.Text &= "No"
            Else
                Me.LabelLicenseSimulink.Text &= simulinktext.Replace(" ", ", ")
            End If

            Me.LabelLicenseAdwinC.Text = "ADwinC:#" & If(.Gueltig_fuer_ADwinC, "Yes", "No")

            Dim Testkeytext As String = ""

            If .Demomode Then
                Testkeytext = "Unlicensed copy (demo mode)"
            Else
                Testkeytext = "Non-expiring license"
            End If
            ' Test-key status is checked after the demo/non-expiring text and replaces it, so an
            ' evaluation key always shows its own status.
            If .Testkey Then
                If .Gueltiger_Testkey Then
                    Testkeytext = "Evaluation license. The license key expires " & .Gueltiger_Testkey_Laufzeit
                Else
                    Testkeytext = "Evaluation license has expired"
                End If
            End If
            Me.LabelLicenseTestkey.Text = Testkeytext

        End With
        Me.ActiveControl = Me.BOK
    End Sub

    Private Sub BLizensAendern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLizensAendern.Click
        ADbasic6.FLizenz.ShowDialog(ADbasic6.FHauptform.oberstes_Fenster)
        ' Refreshes the labels after the modal license dialog closes, since the key may have
        ' changed.
        Lizens_Anzeigen()
    End Sub
    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ADbasic6.FHauptform.FensterHilfe_Aufrufen(HilfeID.fmnu_about)
    End Sub

    Private Sub LinkLabelOnlineHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelOnlineHelp.LinkClicked
        ADbasic6.FHauptform.FensterHilfe_Aufrufen(HilfeID.fmnu_limited_edition)
    End Sub


    Private Sub Label_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LabelLicenseADbasic.Paint, LabelLicenseTestkey.Paint, LabelLicenseMatlab.Paint, LabelLicenseSimulink.Paint, LabelLicenseTiCobasic.Paint, LabelLicenseAdwinC.Paint
        Dim L As Label = CType(sender, Label)
        ' The whole clip area is cleared with the ADbasic label's back color, so all six labels
        ' share one background.
        e.Graphics.FillRectangle(New SolidBrush(Me.LabelLicenseADbasic.BackColor), e.ClipRectangle)
        Dim Texte() As String = L.Text.Split("#"c)
        Dim x As Integer = 2
        Dim i As Integer = 0
        For Each Text As String In Texte
            ' Column 0 is drawn at x 2, column 1 at 60 and column 2 at 100, each converted by
            ' Mit_DPIFaktor_umrechnen. A fourth part or later one keeps the last x and is drawn
            ' over column 2.
            Select Case i
                Case 0
                    x = Mit_DPIFaktor_umrechnen(2)
                Case 1
                    x = Mit_DPIFaktor_umrechnen(60)
                Case 2
                    x = Mit_DPIFaktor_umrechnen(100)
            End Select
            i += 1
            e.Graphics.DrawString(Text, L.Font, New SolidBrush(Color.Black), x, 2)
        Next
    End Sub
End Class
End Namespace
