' Shows an About dialog that fills its labels from the assembly information when it loads, asks
' FCompiler for the compiler version, and shows the license state read from FLizenz.
' Lizens_Anzeigen builds each license line as '#'-separated fields. The shared Label_Paint handler
' then draws those fields as columns in place of the normal label text. Changing the license opens
' the FLizenz dialog modally and then rebuilds the same labels, so the dialog reflects the new key
' at once.
Namespace ADbasic5
Public NotInheritable Class FAboutBox

    Private Sub AboutBox1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Initialisiere die AboutBox zu Anzeige der Applikations-Informationen dynamisch zur Laufzeit.
        '  Die Anpassungen werden für den Assembly-Informations-Dialog der Applikation durchgeführt:
        ' Projekt | Eigenschaften | Anwendung | Assembly-Informationen

        ' Titel des Fensters ermitteln
        Dim ApplicationTitle As String
        ' If no title is set, the window caption falls back to the assembly name without its
        ' extension.
        If My.Application.Info.Title <> "" Then
            ApplicationTitle = My.Application.Info.Title
        Else
            ApplicationTitle = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
        End If
        Me.Text = String.Format("About {0}", ApplicationTitle)
        ' Beschriftung an das Layout anpassen
        Me.LabelProductName.Text = My.Application.Info.ProductName
        Me.LabelVersion.Text = String.Format("Version {0}", My.Application.Info.Version.ToString)
        Me.LabelCopyright.Text = My.Application.Info.Copyright
        Me.LabelCompanyName.Text = My.Application.Info.CompanyName
        Me.LabelDescription.Text = My.Application.Info.Description
        ' Logo laden
        Me.LogoPictureBox.Image = My.Resources.TiCoBasic_AboutScreen
        'Compiler Version laden
        Dim Compiler_Kurzbezeichnung As String = ""
        ' The label uses the text in Compiler_Kurzbezeichnung only when Version_Auslesen returns
        ' True; otherwise it reports that no compiler was found.
        If FCompiler.Version_Auslesen(Compiler_Kurzbezeichnung) Then
            Me.LabelCompilerVersion.Text = "Compiler Version " & Compiler_Kurzbezeichnung
        Else
            Me.LabelCompilerVersion.Text = "Compiler not found !"
        End If
        'Lizens ermitteln und anzeigen
        Lizens_Anzeigen()
    End Sub

    Private Sub OKButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub


    ''' <summary>
    ''' Runs both on load and after the license dialog closes, so it first hides the online-help
    ''' link and shows it again only for a limited ADbasic license.
    ''' </summary>
    Private Sub Lizens_Anzeigen()
        'Lizens ermitteln und anzeigen
        With FLizenz
            Me.LinkLabelOnlineHelp.Visible = False
            ' Padding with spaces keeps Substring(0, 10) from throwing on short keys: "ABC" plus
            ' 11 spaces is 14 characters and yields "ABC" followed by 7 spaces, while longer keys
            ' are cut to their first 10 characters.
            Me.LabelLicense.Text = "License key: " & (.Lizenzkey & "           ").Substring(0, 10)
            If Not .Lizenzkey.StartsWith("Demomode") Then Me.LabelLicense.Text &= "******"
            'Gültig für ADbasic
            Dim ADbasicText As String = "ADbasic:#"
            If .Gueltig_fuer_ADbasic Then
                ADbasicText &= "Yes"
                If .Version2 Or .Version3 Then
                    'Nicht die Vollversion gekauft
                    ADbasicText &= "#limited version " & .Gueltig_fuer_ADbasic_Version
                    With Me.LinkLabelOnlineHelp
                        ' Places the link inside the right end of the ADbasic label, 2 pixels from
                        ' its right edge and 2 pixels below its top.
                        .Left = Me.LabelLicenseADbasic.Right - .Width - 2
                        .Top = Me.LabelLicenseADbasic.Top + 2
                        .Visible = True
                    End With
                End If
            Else
                ADbasicText &= "No"
            End If
            Me.LabelLicenseADbasic.Text = ADbasicText

            'Gültig für TiCobasic
            Me.LabelLicenseTiCobasic.Text = "TiCoBasic:#" & If(.Gueltig_fuer_TiCoBasic, "Yes", "No")

            'Gültig für ADlab
            Me.LabelLicenseMatlab.Text = "ADlab:#" & If(.Gueltig_fuer_ADlab, "Yes", "No")

            'Lizenzlaufzeit
            Dim Lizenz_Info As String = ""
            If .Demomode Then
                Lizenz_Info = "Unlicensed copy (demo mode)"
            Else
                Lizenz_Info = "Non-expiring license"
            End If

            ' This check comes after the demo check on purpose, so any test key replaces the demo
            ' or non-expiring text.
            If .Testkey Then
                If .Gueltiger_Testkey Then
                    'Testkey gültig
                    Lizenz_Info = "Evaluation license. The license key expires " & .Gueltiger_Testkey_Laufzeit
                Else
                    Lizenz_Info = "Evaluation license has expired"
                End If
            End If
            Me.LabelLicenseTestkey.Text = Lizenz_Info
        End With

        Me.ActiveControl = Me.BOK
    End Sub

    Private Sub BLizensAendern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLizensAendern.Click
        With FLizenz
            ' After the modal dialog closes, the labels are rebuilt so they show the changed
            ' license.
            .ShowDialog(FHauptform.oberstes_Fenster)
        End With
        'Die geänderte Lizens anzeigen
        Lizens_Anzeigen()
    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131172)
    End Sub

    Private Sub LinkLabelOnlineHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabelOnlineHelp.LinkClicked
        FHauptform.FensterHilfe_Aufrufen(131219)
    End Sub

    ''' <summary>
    ''' All four labels are painted with the ADbasic label's back color, so they share one
    ''' background.
    ''' </summary>
    Private Sub Label_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles LabelLicenseMatlab.Paint, LabelLicenseADbasic.Paint, LabelLicenseTestkey.Paint, LabelLicenseTiCobasic.Paint
        'Text auflisten
        Dim Label As Label = CType(sender, Label)
        e.Graphics.FillRectangle(New SolidBrush(Me.LabelLicenseADbasic.BackColor), e.ClipRectangle)
        ' Fields go to x = 2, 60, then 100, and any further fields also go to 100. For example,
        ' "ADbasic:#Yes#limited version 2" draws its three parts at 2, 60 and 100.
        Dim Records() As String = Label.Text.Split(New Char() {"#"c})
        Dim Spaltenbreite As Integer = 2
        For Each Record As String In Records
            e.Graphics.DrawString(Record, Label.Font, New SolidBrush(Color.Black), Spaltenbreite, 2)
            ' The 60 check must come before the 2 check. In the other order, the first field would
            ' move the column from 2 through 60 to 100 in a single pass.
            If Spaltenbreite = 60 Then
                Spaltenbreite = 100
            End If
            If Spaltenbreite = 2 Then Spaltenbreite = 60
        Next Record
    End Sub

End Class
End Namespace
