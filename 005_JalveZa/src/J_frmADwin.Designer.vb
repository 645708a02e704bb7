Imports JKomponente

Partial Public Class J_frmADwin

    Private Function Neu(Of T As {Control, New})(ByVal parent As Control, ByVal strName As String, ByVal strText As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As T
        Dim c As New T
        c.Name = strName
        c.Text = strText
        c.SetBounds(x, y, w, h)
        parent.Controls.Add(c)
        Return c
    End Function

    Private Function Zahlfeld(ByVal parent As Control, ByVal strName As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal min As Integer, ByVal max As Integer, ByVal wert As Integer) As J_Numeric
        Dim n As J_Numeric = Neu(Of J_Numeric)(parent, strName, "", x, y, w, 20)
        n.Minimum = min
        n.Maximum = max
        n.IntegerWert = wert
        Return n
    End Function

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "J_frmADwin"
        Me.Text = "Create - Settings"
        Me.Englisch = True
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(620, 560)

        grpSystem = Neu(Of GroupBox)(Me, "grpSystem", "ADwin system", 8, 8, 300, 80)
        J_CmbADwinSystem = Neu(Of J_ComboBox)(grpSystem, "J_CmbADwinSystem", "", 10, 20, 180, 21)
        J_CmbADwinSystem.DropDownStyle = ComboBoxStyle.DropDownList
        J_CmbADwinSystem.Items.AddRange(New Object() {strADwinProIAktiv, strADwinProIIAktiv, strADwinGoldIAktiv, strADwinGoldIIAktiv, strADwinLightaktiv, strSimulink})
        J_CmbADwinSystem.SelectedItem = strADwinProIIAktiv
        lblBaudrate = Neu(Of Label)(grpSystem, "lblBaudrate", "Baud rate:", 10, 50, 80, 20)
        J_NmbBaudrate = Zahlfeld(grpSystem, "J_NmbBaudrate", 100, 48, 90, 10000, 1000000, 500000)
        J_NmbBaudrate.Increment = 1000

        grpKanal = Neu(Of GroupBox)(Me, "grpKanal", "CAN channel (module, can_no)", 8, 94, 300, 190)
        J_rdbcan_noFixed = Neu(Of J_RadioButton)(grpKanal, "J_rdbcan_noFixed", "Fixed: module and channel in the code", 10, 18, 280, 22)
        J_rdbcan_noFlexible = Neu(Of J_RadioButton)(grpKanal, "J_rdbcan_noFlexible", "Flexible: passed as parameters", 10, 40, 280, 22)
        J_rdbcan_noMultible = Neu(Of J_RadioButton)(grpKanal, "J_rdbcan_noMultible", "Multiple: every channel of the modules", 10, 62, 280, 22)
        J_rdbcan_noFlexible.Checked = True
        lblModuladresse = Neu(Of Label)(grpKanal, "lblModuladresse", "Module address:", 10, 96, 150, 20)
        J_nmbModuladresse = Zahlfeld(grpKanal, "J_nmbModuladresse", 170, 94, 70, 1, 255, 1)
        lblKanalnummer = Neu(Of Label)(grpKanal, "lblKanalnummer", "CAN channel (can_no):", 10, 124, 150, 20)
        J_nmbKanalnummer = Zahlfeld(grpKanal, "J_nmbKanalnummer", 170, 122, 70, 1, 2, 1)
        lblAnzCANModule = Neu(Of Label)(grpKanal, "lblAnzCANModule", "Number of CAN modules:", 10, 152, 150, 20)
        J_nmbAnzCANModule = Zahlfeld(grpKanal, "J_nmbAnzCANModule", 170, 150, 70, 1, 15, 1)

        grpMessagebox = Neu(Of GroupBox)(Me, "grpMessagebox", "Message boxes", 316, 8, 296, 94)
        J_rtbMessageboxFest = Neu(Of J_RadioButton)(grpMessagebox, "J_rtbMessageboxFest", "Fixed: one box per message (max. 15)", 10, 18, 280, 22)
        J_rtbMessageboxUebergeben = Neu(Of J_RadioButton)(grpMessagebox, "J_rtbMessageboxUebergeben", "Passed as parameters", 10, 40, 280, 22)
        J_rtnMessageboxDynamisch = Neu(Of J_RadioButton)(grpMessagebox, "J_rtnMessageboxDynamisch", "Dynamic: message administration process", 10, 62, 280, 22)
        J_rtbMessageboxUebergeben.Checked = True

        grpDaten = Neu(Of GroupBox)(Me, "grpDaten", "Data and names", 316, 108, 296, 176)
        J_ChbDatenglobal = Neu(Of J_CheckBox)(grpDaten, "J_ChbDatenglobal", "Signal data global in a DATA array", 10, 18, 280, 22)
        lblSpeicherData = Neu(Of Label)(grpDaten, "lblSpeicherData", "DATA array number:", 28, 44, 130, 20)
        J_nmbSpeicherData = Zahlfeld(grpDaten, "J_nmbSpeicherData", 170, 42, 70, 1, 200, 1)
        J_chbOhneUnit = Neu(Of J_CheckBox)(grpDaten, "J_chbOhneUnit", "Function names without unit", 10, 68, 280, 22)
        J_chbMitKanalunterscheidung = Neu(Of J_CheckBox)(grpDaten, "J_chbMitKanalunterscheidung", "Channel suffix on the administration functions", 10, 92, 280, 22)
        pnlKanalunterscheidung = Neu(Of Panel)(grpDaten, "pnlKanalunterscheidung", "", 24, 116, 266, 54)
        J_trbKanalunterscheidungNummer = Neu(Of J_RadioButton)(pnlKanalunterscheidung, "J_trbKanalunterscheidungNummer", "Module and channel number", 0, 0, 260, 22)
        J_trbKanalunterscheidungName = Neu(Of J_RadioButton)(pnlKanalunterscheidung, "J_trbKanalunterscheidungName", "Name:", 0, 26, 70, 22)
        J_TbxName = Neu(Of J_TextBox)(pnlKanalunterscheidung, "J_TbxName", "", 74, 26, 150, 20)
        J_trbKanalunterscheidungNummer.Checked = True

        grpBeispiel = Neu(Of GroupBox)(Me, "grpBeispiel", "Example (first selected signal)", 8, 290, 604, 226)
        Dim strTitel() As String = {"Unit:", "Message:", "Signal:", "Init:", "Send:", "Read:", "Write:", "Copy:"}
        Dim lbl(7) As J_Label
        For i As Integer = 0 To 7
            Neu(Of Label)(grpBeispiel, "lblBeispiel" & i.ToString, strTitel(i), 10, 20 + i * 25, 70, 20)
            lbl(i) = Neu(Of J_Label)(grpBeispiel, "", "---", 80, 20 + i * 25, 514, 20)
            lbl(i).Merken = False
            lbl(i).AutoEllipsis = True
            lbl(i).BorderStyle = BorderStyle.FixedSingle
        Next
        J_Lbl_unit = lbl(0) : J_Lbl_unit.Name = "J_Lbl_unit"
        J_Lbl_Message = lbl(1) : J_Lbl_Message.Name = "J_Lbl_Message"
        J_Lbl_Signal = lbl(2) : J_Lbl_Signal.Name = "J_Lbl_Signal"
        J_Lbl_BeispielInit = lbl(3) : J_Lbl_BeispielInit.Name = "J_Lbl_BeispielInit"
        J_Lbl_BeispielSend = lbl(4) : J_Lbl_BeispielSend.Name = "J_Lbl_BeispielSend"
        J_Lbl_BeispielRead = lbl(5) : J_Lbl_BeispielRead.Name = "J_Lbl_BeispielRead"
        J_Lbl_BeispielWrite = lbl(6) : J_Lbl_BeispielWrite.Name = "J_Lbl_BeispielWrite"
        J_Lbl_BeispielCopy = lbl(7) : J_Lbl_BeispielCopy.Name = "J_Lbl_BeispielCopy"

        Me.Speicherung = J_Form.enumSpeicherung.mitSetup
        Me.ResumeLayout(False)
    End Sub

End Class
