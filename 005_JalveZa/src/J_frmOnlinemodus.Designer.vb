Imports JKomponente

Partial Public Class J_frmOnlinemodus

    Private Function Neu(Of T As {Control, New})(ByVal parent As Control, ByVal strName As String, ByVal strText As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As T
        Dim c As New T
        c.Name = strName
        c.Text = strText
        c.SetBounds(x, y, w, h)
        parent.Controls.Add(c)
        Return c
    End Function

    ' A labelled number field.
    Private Function Zahlfeld(ByVal parent As Control, ByVal strName As String, ByVal strText As String, ByVal y As Integer, ByVal min As Integer, ByVal max As Integer, ByVal wert As Integer) As J_Numeric
        Neu(Of Label)(parent, "lbl" & strName, strText, 10, y + 2, 160, 20)
        Dim n As J_Numeric = Neu(Of J_Numeric)(parent, strName, "", 175, y, 100, 20)
        n.Minimum = min
        n.Maximum = max
        n.IntegerWert = wert
        Return n
    End Function

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.Name = "J_frmOnlinemodus"
        Me.Text = "Busmonitor - Settings"
        Me.Englisch = True
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ClientSize = New Size(600, 380)

        J_ChbOnlineZulassen = Neu(Of J_CheckBox)(Me, "J_ChbOnlineZulassen", "Allow the bus monitor", 12, 8, 300, 22)

        grpGeraet = Neu(Of GroupBox)(Me, "grpGeraet", "ADwin system", 8, 34, 584, 160)
        Neu(Of Label)(grpGeraet, "lblSystem", "System:", 10, 22, 60, 20)
        J_CmbADwinSystem = Neu(Of J_ComboBox)(grpGeraet, "J_CmbADwinSystem", "", 75, 20, 120, 21)
        J_CmbADwinSystem.DropDownStyle = ComboBoxStyle.DropDownList
        J_CmbADwinSystem.Items.AddRange(New Object() {strADwinProIAktiv, strADwinProIIAktiv, strADwinGoldIAktiv, strADwinGoldIIAktiv, strADwinLightaktiv})
        J_CmbADwinSystem.SelectedItem = strADwinProIIAktiv
        Neu(Of Label)(grpGeraet, "lblDevice", "Device no. (hex):", 210, 22, 100, 20)
        J_CmbDevice = Neu(Of J_ComboBox)(grpGeraet, "J_CmbDevice", "", 315, 20, 70, 21)
        J_CmbDevice.Items.AddRange(New Object() {"1", "150", "151"})
        J_CmbDevice.Text = "150"
        Neu(Of Label)(grpGeraet, "lblProzessor", "Processor:", 400, 22, 70, 20)
        J_CmbProzessor = Neu(Of J_ComboBox)(grpGeraet, "J_CmbProzessor", "", 475, 20, 70, 21)
        J_CmbProzessor.DropDownStyle = ComboBoxStyle.DropDownList
        J_CmbProzessor.Items.AddRange(New Object() {"T9", "T10", "T11"})
        J_CmbProzessor.SelectedItem = "T11"
        Neu(Of Label)(grpGeraet, "lblADbasic", "ADbasic folder (compiler):", 10, 54, 160, 20)
        J_drsADBasicDirectory = Neu(Of J_DirectorySelect)(grpGeraet, "J_drsADBasicDirectory", "", 175, 52, 400, 22)
        J_drsADBasicDirectory.Beschreibung = "ADbasic folder (ADbasicCompiler.exe)"
        J_ChbAutoBoot = Neu(Of J_CheckBox)(grpGeraet, "J_ChbAutoBoot", "Boot the ADwin system before loading", 10, 84, 300, 22)
        Neu(Of Label)(grpGeraet, "lblBtl", "Boot file folder (.btl):", 10, 116, 160, 20)
        J_drsBtlDirectory = Neu(Of J_DirectorySelect)(grpGeraet, "J_drsBtlDirectory", "", 175, 114, 400, 22)
        J_drsBtlDirectory.Beschreibung = "Folder of the boot files (adwin*.btl)"

        grpCAN = Neu(Of GroupBox)(Me, "grpCAN", "CAN bus", 8, 200, 290, 130)
        J_NmbBaudrate = Zahlfeld(grpCAN, "J_NmbBaudrate", "Baud rate:", 22, 10000, 1000000, 500000)
        J_NmbBaudrate.Increment = 1000
        J_nmbModuladresse = Zahlfeld(grpCAN, "J_nmbModuladresse", "Module address:", 52, 1, 255, 1)
        J_nmbKanalnummer = Zahlfeld(grpCAN, "J_nmbKanalnummer", "CAN channel (can_no):", 82, 1, 2, 1)

        grpProzess = Neu(Of GroupBox)(Me, "grpProzess", "Monitor process", 304, 200, 288, 130)
        J_nmbProzessnummer = Zahlfeld(grpProzess, "J_nmbProzessnummer", "Process number:", 20, 1, 10, 1)
        J_nmbSpeicherData = Zahlfeld(grpProzess, "J_nmbSpeicherData", "DATA array messages:", 46, 1, 200, 1)
        J_nmbLongData = Zahlfeld(grpProzess, "J_nmbLongData", "DATA array Long values:", 72, 1, 200, 2)
        J_nmbFloatData = Zahlfeld(grpProzess, "J_nmbFloatData", "DATA array Float values:", 98, 1, 200, 3)

        Me.Speicherung = J_Form.enumSpeicherung.mitSetup
        Me.ResumeLayout(False)
    End Sub

End Class
