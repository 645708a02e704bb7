Imports JKomponente

''' <summary>
''' Options › Create…: the settings of the generated include (target system, CAN channel, message
''' boxes, baud rate, DATA array, function names). The values belong to the program's setup
''' (Speicherung mitSetup), so init.set and every saved .set carry them. The example box shows the
''' functions that Quellcode_erstellen writes for the first selected signal with these settings.
''' </summary>
Partial Public Class J_frmADwin
    Inherits J_Form

    ''' <summary>
    ''' WithEvents is what lets the Handles clauses of Einstellung_Geaendert attach to these
    ''' controls.
    ''' </summary>
    Friend WithEvents grpSystem As GroupBox
    Friend WithEvents J_CmbADwinSystem As J_ComboBox
    Friend WithEvents lblBaudrate As Label
    Friend WithEvents J_NmbBaudrate As J_Numeric
    Friend WithEvents grpKanal As GroupBox
    Friend WithEvents J_rdbcan_noFixed As J_RadioButton
    Friend WithEvents J_rdbcan_noFlexible As J_RadioButton
    Friend WithEvents J_rdbcan_noMultible As J_RadioButton
    Friend WithEvents lblModuladresse As Label
    Friend WithEvents J_nmbModuladresse As J_Numeric
    Friend WithEvents lblKanalnummer As Label
    Friend WithEvents J_nmbKanalnummer As J_Numeric
    Friend WithEvents lblAnzCANModule As Label
    Friend WithEvents J_nmbAnzCANModule As J_Numeric
    Friend WithEvents grpMessagebox As GroupBox
    Friend WithEvents J_rtbMessageboxFest As J_RadioButton
    Friend WithEvents J_rtbMessageboxUebergeben As J_RadioButton
    Friend WithEvents J_rtnMessageboxDynamisch As J_RadioButton
    Friend WithEvents grpDaten As GroupBox
    Friend WithEvents J_ChbDatenglobal As J_CheckBox
    Friend WithEvents lblSpeicherData As Label
    Friend WithEvents J_nmbSpeicherData As J_Numeric
    Friend WithEvents J_chbOhneUnit As J_CheckBox
    Friend WithEvents J_chbMitKanalunterscheidung As J_CheckBox
    Friend WithEvents pnlKanalunterscheidung As Panel
    Friend WithEvents J_trbKanalunterscheidungNummer As J_RadioButton
    Friend WithEvents J_trbKanalunterscheidungName As J_RadioButton
    Friend WithEvents J_TbxName As J_TextBox
    Friend WithEvents grpBeispiel As GroupBox
    Friend WithEvents J_Lbl_unit As J_Label
    Friend WithEvents J_Lbl_Message As J_Label
    Friend WithEvents J_Lbl_Signal As J_Label
    Friend WithEvents J_Lbl_BeispielInit As J_Label
    Friend WithEvents J_Lbl_BeispielSend As J_Label
    Friend WithEvents J_Lbl_BeispielRead As J_Label
    Friend WithEvents J_Lbl_BeispielWrite As J_Label
    Friend WithEvents J_Lbl_BeispielCopy As J_Label

    ''' <summary>
    ''' This stays True while InitializeComponent sets control values. The change events raised then
    ''' must not run Freigaben or code generation on controls that are not fully built yet.
    ''' </summary>
    Private blnInit As Boolean = True

    Public Sub New()
        InitializeComponent()
        blnInit = False
        ' Sets the enabled states once from the values the controls have after construction.
        Freigaben()
    End Sub

    ''' <summary>Enables the fields that the chosen system and modes use.</summary>
    Private Sub Freigaben()
        ' The system is compared by its displayed text. Text matching none of the Pro or Gold
        ' constants disables the channel group, and only the Simulink text disables the message
        ' box group.
        Dim strSystem As String = J_CmbADwinSystem.Text
        Dim blnPro As Boolean = (strSystem = strADwinProIAktiv Or strSystem = strADwinProIIAktiv)
        Dim blnGold As Boolean = (strSystem = strADwinGoldIAktiv Or strSystem = strADwinGoldIIAktiv)
        grpKanal.Enabled = blnPro Or blnGold
        grpMessagebox.Enabled = (strSystem <> strSimulink)
        ' Module address needs a Pro system and no multiple mode, channel number needs only no
        ' multiple mode, and module count needs Pro with multiple mode. For a Gold system in fixed
        ' mode, only the channel number is enabled.
        J_nmbModuladresse.Enabled = blnPro And Not J_rdbcan_noMultible.Checked
        J_nmbKanalnummer.Enabled = Not J_rdbcan_noMultible.Checked
        J_nmbAnzCANModule.Enabled = blnPro And J_rdbcan_noMultible.Checked
        ' The message administration process of the dynamic mode works on the global DATA array.
        If J_rtnMessageboxDynamisch.Checked Then J_ChbDatenglobal.Checked = True
        J_ChbDatenglobal.Enabled = Not J_rtnMessageboxDynamisch.Checked
        J_chbMitKanalunterscheidung.Enabled = (blnPro Or blnGold)
        ' The panel needs the checkbox to be both enabled and checked. Switching to a system other
        ' than Pro or Gold therefore disables the panel even when the box stays checked.
        pnlKanalunterscheidung.Enabled = J_chbMitKanalunterscheidung.Enabled And J_chbMitKanalunterscheidung.Checked
        ' A disabled panel also disables its children in WinForms, so this setting only counts
        ' while the panel is enabled.
        J_TbxName.Enabled = J_trbKanalunterscheidungName.Checked
    End Sub

    ''' <summary>Fills the example box from the first selected signal, or "---" without one.</summary>
    Friend Sub BeispielAktualisieren()
        ' Same guard as in Einstellung_Geaendert, because this Friend method can also be called
        ' from outside the form.
        If blnInit Then Exit Sub
        ' All eight labels are reset first, so a label the generator does not fill shows "---"
        ' rather than the text of a previous setting.
        For Each l As J_Label In New J_Label() {J_Lbl_unit, J_Lbl_Message, J_Lbl_Signal, J_Lbl_BeispielInit, J_Lbl_BeispielSend, J_Lbl_BeispielRead, J_Lbl_BeispielWrite, J_Lbl_BeispielCopy}
            l.Text = "---"
        Next
        ' With no main form or no selected rows, every label keeps "---".
        If main.frmMain Is Nothing OrElse main.frmMain.tSelection.Rows.Count = 0 Then Exit Sub
        Try
            main.frmMain.Quellcode_erstellen("Beispiel.inc", False, True)
        Catch ex As Exception
            ' A generation error is shown in the example box instead of leaving the event handler,
            ' so an unusable combination of settings is visible at once.
            J_Lbl_BeispielInit.Text = ex.Message
        End Try
    End Sub

    Private Sub Einstellung_Geaendert(ByVal sender As Object, ByVal e As EventArgs) Handles J_CmbADwinSystem.SelectedIndexChanged, J_CmbADwinSystem.TextChanged, J_rdbcan_noFixed.CheckedChanged, J_rdbcan_noFlexible.CheckedChanged, J_rdbcan_noMultible.CheckedChanged, J_rtbMessageboxFest.CheckedChanged, J_rtbMessageboxUebergeben.CheckedChanged, J_rtnMessageboxDynamisch.CheckedChanged, J_ChbDatenglobal.CheckedChanged, J_chbOhneUnit.CheckedChanged, J_chbMitKanalunterscheidung.CheckedChanged, J_trbKanalunterscheidungName.CheckedChanged, J_TbxName.TextChanged, J_nmbModuladresse.ValueChanged, J_nmbKanalnummer.ValueChanged, J_nmbAnzCANModule.ValueChanged, J_nmbSpeicherData.ValueChanged, J_NmbBaudrate.ValueChanged
        If blnInit Then Exit Sub
        Freigaben()
        ' While the form is hidden, only the enabled states follow the settings; the example is
        ' filled at Shown.
        If Me.Visible Then BeispielAktualisieren()
    End Sub

    Private Sub J_frmADwin_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        ' Values set while the form was hidden, for example from a loaded setup, skipped the
        ' example update, so both steps run again when the form appears.
        Freigaben()
        BeispielAktualisieren()
    End Sub

End Class
