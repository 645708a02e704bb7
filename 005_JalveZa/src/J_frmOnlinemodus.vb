Imports JKomponente

''' <summary>
''' Options › Busmonitor…: whether the bus monitor may run, the ADwin device (hex device number,
''' processor, boot file folder, auto boot), the CAN channel and baud rate it listens on, the
''' process number and DATA arrays of the monitor process, and the ADbasic folder whose compiler
''' builds it. The values belong to the program's setup (Speicherung mitSetup).
''' </summary>
Partial Public Class J_frmOnlinemodus
    Inherits J_Form

    Friend WithEvents J_ChbOnlineZulassen As J_CheckBox
    Friend WithEvents grpGeraet As GroupBox
    Friend WithEvents J_CmbADwinSystem As J_ComboBox
    Friend WithEvents J_CmbDevice As J_ComboBox
    Friend WithEvents J_CmbProzessor As J_ComboBox
    Friend WithEvents J_ChbAutoBoot As J_CheckBox
    Friend WithEvents J_drsBtlDirectory As J_DirectorySelect
    Friend WithEvents J_drsADBasicDirectory As J_DirectorySelect
    Friend WithEvents grpCAN As GroupBox
    Friend WithEvents J_NmbBaudrate As J_Numeric
    Friend WithEvents J_nmbModuladresse As J_Numeric
    Friend WithEvents J_nmbKanalnummer As J_Numeric
    Friend WithEvents grpProzess As GroupBox
    Friend WithEvents J_nmbProzessnummer As J_Numeric
    Friend WithEvents J_nmbSpeicherData As J_Numeric
    Friend WithEvents J_nmbLongData As J_Numeric
    Friend WithEvents J_nmbFloatData As J_Numeric

    Private blnInit As Boolean = True

    Public Sub New()
        InitializeComponent()
        blnInit = False
        Freigaben()
    End Sub

    Private Sub Freigaben()
        If blnInit Then Exit Sub
        grpGeraet.Enabled = J_ChbOnlineZulassen.Checked
        grpCAN.Enabled = J_ChbOnlineZulassen.Checked
        grpProzess.Enabled = J_ChbOnlineZulassen.Checked
        J_nmbModuladresse.Enabled = (J_CmbADwinSystem.Text = strADwinProIAktiv Or J_CmbADwinSystem.Text = strADwinProIIAktiv)
        J_drsBtlDirectory.Enabled = J_ChbAutoBoot.Checked
    End Sub

    Private Sub Einstellung_Geaendert(ByVal sender As Object, ByVal e As EventArgs) Handles J_ChbOnlineZulassen.CheckedChanged, J_ChbAutoBoot.CheckedChanged, J_CmbADwinSystem.SelectedIndexChanged
        Freigaben()
    End Sub

    ' The device number is hex text (e.g. 150 for &H150); other text is refused on OK.
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim n As Integer
        If Not Integer.TryParse(J_CmbDevice.Text, Globalization.NumberStyles.HexNumber, Nothing, n) OrElse n < 1 OrElse n > &H7FFF Then
            MsgBox("The device number must be a hexadecimal number, e.g. 150.", MsgBoxStyle.OkOnly, "Error")
            Me.DialogResult = DialogResult.None
        End If
    End Sub

End Class
