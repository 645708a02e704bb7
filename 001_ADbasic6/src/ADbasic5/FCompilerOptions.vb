' Presents and persists compiler target settings (system type, processor, memory value, device
' number and several option flags), kept in public fields and mirrored into per-user registry
' keys. The constructor fills the system combo box, then LoadSettings reads the registry and
' Check_Settings validates the device number and pushes the field values into the controls.
' Choosing a system refills the processor list and re-evaluates whether the load-standard option
' may be enabled. ButtonOK_Click copies the controls back into the fields, writes them to the
' registry and warns when the device's interface type does not suit the chosen system or
' processor. Einstellungen_merken and Einstellungen_Zuruecklesen take and restore an in-memory
' snapshot, while the two flag properties write the registry as soon as their value changes.
Imports Microsoft.Win32
Namespace ADbasic5
Public Class FCompilerOptions

#Region " Public "
    ''' <summary>
    ''' The numeric values are what is stored under the registry value ADwinSystem and what
    ''' ButtonOK_Click and the interface checks compare as plain literals, so a change here needs
    ''' the same change there.
    ''' </summary>
    Enum eADwinSystem
        unbekannt = 0
        Pro = 1000
        Gold = 2000
        L16 = 3000
        Card = 4000
        GoldII = 5000
        ProII = 6000
    End Enum
    ''' <summary>
    ''' Starts at 3000 (L16) so that a missing registry key leaves that system selected;
    ''' intProcessor likewise defaults to 9.
    ''' </summary>
    Public intADwinSystem As Integer = 3000
    Public intProcessor As Integer = 9
    Public intSpeicher As Integer = 0
    ''' <summary>
    ''' -1 means no device chosen yet; Check_DeviceNo then substitutes the first device found.
    ''' </summary>
    Public shtDeviceNo As Short = -1
    ''' <summary>
    ''' Benutzer moechte Device nicht benutzen (Dialog)
    ''' </summary>
    Public blnDoNotUseDevice As Boolean = False
    Public blnAutostart As Boolean = True
    Public blnLoadStandard As Boolean = True
    Public blnRemember As Boolean = True

    ''' <summary>
    ''' Returns the stored integer code as the enum; a code outside the enum's members comes back
    ''' unchanged as an undefined value.
    ''' </summary>
    Public ReadOnly Property ADwinSystem() As eADwinSystem
        Get
            Return intADwinSystem
        End Get
    End Property

    Private blnDebugMode As Boolean = False
    ''' <summary>
    ''' Only a real change writes to the registry, and SaveRegistryCompSettings then writes every
    ''' field's current value, not just this flag.
    ''' </summary>
    Public Property Debug_Mode() As Boolean
        Get
            Return blnDebugMode
        End Get
        Set(ByVal Value As Boolean)
            If Value <> blnDebugMode Then
                blnDebugMode = Value
                SaveRegistryCompSettings()
            End If
        End Set
    End Property

    Private blnTimingAnalyser As Boolean = False
    ''' <summary>
    ''' Same write-on-change rule as Debug_Mode.
    ''' </summary>
    Public Property Timing_Analyzer() As Boolean
        Get
            Return blnTimingAnalyser
        End Get
        Set(ByVal Value As Boolean)
            If Value <> blnTimingAnalyser Then
                blnTimingAnalyser = Value
                SaveRegistryCompSettings()
            End If
        End Set
    End Property

#End Region '/ Public

#Region " Declarations "

    ''' <summary>
    ''' Processor names offered per system; the system change handler picks one to refill the
    ''' processor box, and ButtonOK_Click turns the chosen name into a number by dropping its first
    ''' character.
    ''' </summary>
    Private strCardProcList() As String = New String() {"T2", "T4", "T5", "T8", "T9"}
    Private strLight16ProcList() As String = New String() {"T9"}
    Private strGoldProcList() As String = New String() {"T9"}
    Private strProProcList() As String = New String() {"T4", "T5", "T8", "T9", "T10"}
    Private strGoldIIProcList() As String = New String() {"T11"}
    ''' <summary>
    ''' Filled in the constructor; it must hold a list before LoadSettings runs, otherwise selecting
    ''' the Pro II entry leaves the processor box unchanged.
    ''' </summary>
    Private strProIIProcList() As String

#End Region '/ Declarations

    ''' <summary>
    ''' Snapshot store for Einstellungen_merken and Einstellungen_Zuruecklesen, keyed by control or
    ''' field name.
    ''' </summary>
    Private HTSave As New Hashtable

    Public Sub New()
        InitializeComponent()
        strProIIProcList = New String() {"T11", "T12"}
        ' These exact strings are matched by Check_Settings, ButtonOK_Click and the change
        ' handler, so their spelling must stay in step.
        With ComboBoxSystem
            .Items.Clear()
            .Items.Add("ADwin-Pro")
            .Items.Add("ADwin-Pro II")
            .Items.Add("ADwin-Gold")
            .Items.Add("ADwin-Gold II")
            .Items.Add("ADwin-Light-16")
            .Items.Add("ADwin-Card")
        End With
        ' Runs last because Check_Settings selects system entries by text and needs the list
        ' already filled.
        LoadSettings()
    End Sub

    Public Sub Check_Settings()
        Try
            ' wenn moeglich alle angeschlossenen Geraete auslesen
            ' und DeviceNo auf Ihre Richtigkeit ueberpruefen, wenn nicht
            ' Link addresse nehmen 
            Check_DeviceNo()
            ' Example: a stored Pro system (1000) with processor 12 is shown as ProII (6000),
            ' whose list contains T12, while the Pro list stops at T10.
            If intADwinSystem = CInt(eADwinSystem.Pro) And intProcessor > 11 Then intADwinSystem = eADwinSystem.ProII
            ' Setting the system box's text selects the matching entry, so its processor list is
            ' in place before the processor is chosen below.
            Select Case intADwinSystem
                Case eADwinSystem.Pro
                    ComboBoxSystem.Text = "ADwin-Pro"
                Case eADwinSystem.L16
                    ComboBoxSystem.Text = "ADwin-Light-16"
                Case eADwinSystem.Gold
                    ComboBoxSystem.Text = "ADwin-Gold"
                Case eADwinSystem.Card
                    ComboBoxSystem.Text = "ADwin-Card"
                Case eADwinSystem.GoldII
                    ComboBoxSystem.Text = "ADwin-Gold II"
                Case eADwinSystem.ProII
                    ComboBoxSystem.Text = "ADwin-Pro II"
            End Select
            ' FindString matches by prefix, e.g. processor 9 gives "T9"; a number missing from the
            ' current list yields -1 and leaves no processor selected.
            ComboBoxProcessor.SelectedIndex = ComboBoxProcessor.FindString("T" & intProcessor.ToString)
            ' Called directly so the load-standard check box is re-evaluated even when the index
            ' did not change and the event did not fire.
            ComboBoxProcessor_SelectedIndexChanged(ComboBoxProcessor, Nothing)
            ' Without remembering the device number, the dialog starts with the device unused.
            If blnRemember = False Then blnDoNotUseDevice = True
            CheckBoxDoNotUse.Checked = blnDoNotUseDevice
            CheckBoxAutostart.Checked = blnAutostart
            CheckBoxLoadStandard.Checked = blnLoadStandard
            CheckBoxRemember.Checked = blnRemember
            ' With no devices listed, the do-not-use box is forced on and locked so it cannot be
            ' cleared.
            If DeviceBox1.Items.Count = 0 Then
                CheckBoxDoNotUse.Checked = True
                CheckBoxDoNotUse.Enabled = False
            End If
        Catch ex As Exception
            ' Any failure falls back to the first system entry.
            ComboBoxSystem.SelectedIndex = 0
        End Try
    End Sub

    ''' <summary>
    ''' Laed alle Compilereinstellungen vom Register und prueft auf Gueltigkeit
    ''' </summary>
    Private Sub LoadSettings()
        ' Registry values are loaded first so Check_Settings validates and displays what was
        ' stored; any exception is swallowed and the field defaults remain.
        Try
            LoadRegistryCompSettings()
            Check_Settings()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Example: "T11" becomes 11; the selected name must be one letter followed by digits.
        intProcessor = CInt(Me.ComboBoxProcessor.SelectedItem.ToString.Substring(1)) ' . eg T11 -> 11 
        shtDeviceNo = DeviceBox1.DeviceNo

        ' Verbindungstyp ermitteln
        Dim intOldConnectionType As DeviceBox.eDeviceTyp = DeviceBox1.DeviceType

        ' The connection type was read before saving; the codes assigned below equal the
        ' eADwinSystem values.
        Select Case ComboBoxSystem.Text
            Case "ADwin-Pro"
                intADwinSystem = 1000
            Case "ADwin-Light-16"
                intADwinSystem = 3000
            Case "ADwin-Gold"
                intADwinSystem = 2000
            Case "ADwin-Gold II"
                intADwinSystem = 5000
            Case "ADwin-Card"
                intADwinSystem = 4000
            Case "ADwin-Pro II"
                intADwinSystem = 6000
        End Select
        blnDoNotUseDevice = CheckBoxDoNotUse.Checked
        blnAutostart = CheckBoxAutostart.Checked
        blnLoadStandard = CheckBoxLoadStandard.Checked
        blnRemember = CheckBoxRemember.Checked

        ' The settings are written before the compatibility check, so a mismatch only produces a
        ' warning and the stored values stay as chosen.
        SaveRegistryCompSettings()

        ' Pruefen, ob Deviceausgewahl zu Prozessor passt
        ' sonst Hinweis ausgeben und Einstellung nicht verwenden
        Select Case intOldConnectionType
            ' USB passes only for Gold (2000) and L16 (3000); for example Card (4000) on a USB
            ' device warns.
            Case DeviceBox.eDeviceTyp.USB, DeviceBox.eDeviceTyp.USB_Nicht_Bereit
                If intADwinSystem <> 2000 And intADwinSystem <> 3000 Then
                    MessageBox.Show("The interface typ (USB) of the selected Device No does not fit to the setting of Processor / System.", _
                    "Warning", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Case DeviceBox.eDeviceTyp.Link
                ' Link passes for Card, Gold and Pro; for example GoldII (5000) warns.
                If intADwinSystem <> 4000 And intADwinSystem <> 2000 And intADwinSystem <> 1000 Then
                    MessageBox.Show("The interface typ (Link) of the selected Device No does not fit to the setting of Processor / System.", _
                    "Warning", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Case DeviceBox.eDeviceTyp.TCPIP
                ' TCP/IP warns only for processors below 9, e.g. T8; T9 and later pass whatever
                ' the system.
                If intProcessor < 9 Then
                    MessageBox.Show("The interface typ (TCP/IP) of the selected Device No does not fit to the setting of Processor / System.", _
                    "Warning", _
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Disabling the device box also disables autostart and greys its colors; this runs on user
    ''' clicks and whenever Check_Settings changes Checked.
    ''' </summary>
    Private Sub CheckBoxBoxDoNotUse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxDoNotUse.CheckedChanged
        DeviceBox1.Enabled = Not CType(sender, CheckBox).Checked
        If DeviceBox1.Enabled = False Then
            DeviceBox1.BackColor = System.Drawing.SystemColors.Control
            DeviceBox1.ForeColor = System.Drawing.SystemColors.ControlDark
        Else
            DeviceBox1.BackColor = System.Drawing.SystemColors.Window
            DeviceBox1.ForeColor = System.Drawing.SystemColors.WindowText
        End If
        CheckBoxAutostart.Enabled = DeviceBox1.Enabled
    End Sub

    Private Sub EnableDisableLoadStandard()
        ' Enabled only for T9 on a system other than Pro: Gold with T9 is enabled, Pro with T9 is
        ' not, and the GoldII and ProII lists never offer T9.
        CheckBoxLoadStandard.Enabled = ComboBoxProcessor.Text = "T9" And Not ComboBoxSystem.Text = "ADwin-Pro"
    End Sub

    Private Sub Check_DeviceNo()
        ' Static local, so the error messages appear only on the first call for this form
        ' instance, while later calls still correct the number silently.
        Static blnFirstTime As Boolean = True
        DeviceBox1.Devices_lesen()
        If DeviceBox1.Items.Count = 0 Then
            ' With no devices the device is marked unused and the stored number is kept.
            blnDoNotUseDevice = True
            If blnFirstTime Then Fehlermeldung(eFehlermeldung.KeineDeviceNo, "")

        Else
            ' -1 (never stored) takes the first listed device.
            If shtDeviceNo = -1 Then
                shtDeviceNo = DeviceBox1.GetFirstDeviceNo
            End If
            DeviceBox1.DeviceNo_Setzen(shtDeviceNo)
            ' If the box reports a different number after being asked to select the stored one,
            ' that number is reported in hex and replaced by the box's number; skipped when the
            ' device is marked unused.
            If blnDoNotUseDevice = False AndAlso shtDeviceNo <> CShort(DeviceBox1.DeviceNo) Then
                If blnFirstTime Then Fehlermeldung(eFehlermeldung.DeviceNoUngueltig, shtDeviceNo.ToString("X"))
                shtDeviceNo = DeviceBox1.DeviceNo
            End If
        End If
        blnFirstTime = False
    End Sub

#Region " Register "
    ''' <summary>
    ''' Laed alle Einstellungen aus der Registry
    ''' </summary>
    Private Sub LoadRegistryCompSettings()
        Try
            Dim objReg As RegistryKey

            ' Each key is optional; a missing key or value keeps the field's current value, and
            ' any exception ends loading with whatever was read so far.
            objReg = Registry.CurrentUser.OpenSubKey("Software\Contoso Instruments\ADwin\Prozessor")
            If Not objReg Is Nothing Then
                intADwinSystem = CType(objReg.GetValue("ADwinSystem", intADwinSystem), Integer)
                ' The registry holds a list index, not the processor number; an absent value uses
                ' index 4, which maps to 9.
                intProcessor = GetProcessorNo(CType(objReg.GetValue("Prozessor", 4), Integer))
                intSpeicher = CType(objReg.GetValue("IBOARDSIZE", intSpeicher), Integer)
                objReg.Close()
            End If

            objReg = Registry.CurrentUser.OpenSubKey("Software\Contoso Instruments\ADwin\Addressen")
            If Not objReg Is Nothing Then
                shtDeviceNo = CShort(objReg.GetValue("Linkaddresse", shtDeviceNo))
                ' 0 in Linkaddresse marks the device unused; the real number then comes from
                ' LinkaddresseAlt, matching how SaveRegistryCompSettings writes both.
                If shtDeviceNo = 0 Then
                    shtDeviceNo = CType(objReg.GetValue("LinkaddresseAlt", shtDeviceNo), Short)
                    blnDoNotUseDevice = True
                End If
                objReg.Close()
            End If

            objReg = Registry.CurrentUser.OpenSubKey("Software\Contoso Instruments\ADwin\Autostart")
            If Not objReg Is Nothing Then
                ' Stored inverted, 0 meaning on: stored 0 gives CBool False, and "= False" turns
                ' that into True. The default is the current flag encoded the same way, so an
                ' absent value keeps it.
                blnAutostart = CBool(objReg.GetValue("Autostart", If(blnAutostart, 0, 1))) = False
                objReg.Close()
            End If

            objReg = Registry.CurrentUser.OpenSubKey("Software\Contoso Instruments\ADwin\Option")
            If Not objReg Is Nothing Then
                ' Bootmode uses the same inverted 0/1 encoding for blnLoadStandard.
                blnLoadStandard = CBool(objReg.GetValue("Bootmode", If(blnLoadStandard, 0, 1))) = False
                blnRemember = CBool(objReg.GetValue("Remember_devicno", blnRemember))
                blnDebugMode = CBool(objReg.GetValue("Save_Compil", blnDebugMode))
                blnTimingAnalyser = CBool(objReg.GetValue("TimingAnalyser", blnTimingAnalyser))
                objReg.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SaveRegistryCompSettings()
        Dim objReg As RegistryKey
        ' CreateSubKey opens or creates each key; unlike loading, no exception is caught here.
        objReg = Registry.CurrentUser.CreateSubKey("Software\Contoso Instruments\ADwin\Prozessor")
        If Not objReg Is Nothing Then
            objReg.SetValue("ADwinSystem", intADwinSystem)
            ' Extra 1/0 value, 1 only when the system is Card.
            objReg.SetValue("ADwinGold", If(intADwinSystem = eADwinSystem.Card, 1, 0))
            ' Written as a string; loading converts it back with CType to Integer.
            objReg.SetValue("IBOARDSIZE", intSpeicher.ToString)
            ' Writes the index form; e.g. processor 11 is stored as 6.
            objReg.SetValue("Prozessor", GetProcessorIndex(intProcessor))
            objReg.Close()
        End If

        objReg = Registry.CurrentUser.CreateSubKey("Software\Contoso Instruments\ADwin\Addressen")
        If Not objReg Is Nothing Then
            ' Without remembering, both address values keep whatever they held before.
            If blnRemember Then
                objReg.SetValue("LinkaddresseAlt", CInt(shtDeviceNo))
                ' Example: device 5 marked unused writes LinkaddresseAlt 5 and Linkaddresse 0,
                ' which loading turns back into 5 with the device unused.
                objReg.SetValue("Linkaddresse", If(blnDoNotUseDevice = False, shtDeviceNo, 0))
            End If
            objReg.Close()
        End If

        objReg = Registry.CurrentUser.CreateSubKey("Software\Contoso Instruments\ADwin\Autostart")
        If Not objReg Is Nothing Then
            ' Inverted as on loading: autostart on is written as 0.
            objReg.SetValue("Autostart", If(blnAutostart, 0, 1))
            objReg.Close()
        End If

        objReg = Registry.CurrentUser.CreateSubKey("Software\Contoso Instruments\ADwin\Option")
        If Not objReg Is Nothing Then
            objReg.SetValue("Bootmode", If(blnLoadStandard, 0, 1))
            objReg.SetValue("Remember_devicno", If(blnRemember, 1, 0))
            objReg.SetValue("Save_Compil", If(blnDebugMode, 1, 0))
            objReg.SetValue("TimingAnalyser", If(blnTimingAnalyser, 1, 0))
            objReg.Close()
        End If
    End Sub

    ''' <summary>
    ''' Inverse of GetProcessorIndex; an index outside 0 to 7 falls through the Select and returns
    ''' 0, the Integer default.
    ''' </summary>
    Private Function GetProcessorNo(ByVal Index As Integer) As Integer
        Select Case Index
            Case 2 : Return 2
            Case 1 : Return 4
            Case 3 : Return 5
            Case 0 : Return 8
            Case 4 : Return 9
            Case 5 : Return 10
            Case 6 : Return 11
            Case 7 : Return 12
        End Select
    End Function

    ''' <summary>
    ''' Inverse of GetProcessorNo; numbers other than 2, 4, 5 and 8 to 12 return 0, which reads back
    ''' as processor 8.
    ''' </summary>
    Private Function GetProcessorIndex(ByVal Number As Integer) As Integer
        Select Case Number
            Case 2 : Return 2
            Case 4 : Return 1
            Case 5 : Return 3
            Case 8 : Return 0
            Case 9 : Return 4
            Case 10 : Return 5
            Case 11 : Return 6
            Case 12 : Return 7
        End Select
    End Function
#End Region

    ''' <summary>
    ''' Converts a memory label to its stored value; unknown labels give 0, the same value as "64
    ''' KB".
    ''' </summary>
    Private Function GetMemVal(ByVal strMem As String) As Integer
        Select Case strMem
            Case "64 KB" : Return 0
            Case "512 KB" : Return 80000
            Case "1 MB" : Return 100000
            Case "2 MB" : Return 200000
            Case "4 MB" : Return 400000
            Case "8 MB" : Return 800000
            Case "16 MB" : Return 1000000
            Case "32 MB" : Return 2000000
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' Reverse of GetMemVal; unknown values give "1 MB", e.g. 300000 becomes "1 MB", which
    ''' GetMemVal maps to 100000, so such a value does not survive a round trip.
    ''' </summary>
    Private Function GetMemString(ByVal intVal As Integer) As String
        Select Case intVal
            Case 0 : Return "64 KB"
            Case 80000 : Return "512 KB"
            Case 100000 : Return "1 MB"
            Case 200000 : Return "2 MB"
            Case 400000 : Return "4 MB"
            Case 800000 : Return "8 MB"
            Case 1000000 : Return "16 MB"
            Case 2000000 : Return "32 MB"
        End Select
        Return "1 MB"
    End Function

    ''' <summary>
    ''' Replaces CB's items with Liste while keeping the previous choice if it exists there; e.g. T9
    ''' on Pro stays T9 when switching to Gold but falls back to T11 for GoldII.
    ''' </summary>
    Private Sub SetComboList(ByRef Liste() As String, ByRef CB As ComboBox)
        Dim strText As String, strTemp As String

        ' Default-Wert
        If CB.SelectedIndex = -1 Then CB.SelectedIndex = 0

        ' The old text must be read before the list is cleared.
        strTemp = CB.SelectedItem.ToString
        CB.Items.Clear()
        For Each strText In Liste
            CB.Items.Add(strText)
        Next strText
        ' FindString matches by prefix, so the old entry is found by its leading text.
        CB.SelectedIndex = CB.FindString(strTemp)

        If CB.SelectedIndex < 0 Then CB.SelectedIndex = 0
    End Sub

#Region " Change Events "

    Private Sub ComboBoxSystem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSystem.SelectedIndexChanged
        Dim strList() As String = Nothing
        Select Case CType(sender, ComboBox).SelectedItem.ToString
            Case "ADwin-Pro" : strList = strProProcList
            Case "ADwin-Gold" : strList = strGoldProcList
            Case "ADwin-Light-16" : strList = strLight16ProcList
            Case "ADwin-Card" : strList = strCardProcList
            Case "ADwin-Gold II" : strList = strGoldIIProcList
            Case "ADwin-Pro II" : strList = strProIIProcList
        End Select
        ' A name not covered above leaves strList Nothing and the processor list untouched; the
        ' load-standard state is updated either way.
        If strList IsNot Nothing Then SetComboList(strList, ComboBoxProcessor)
        EnableDisableLoadStandard()
    End Sub

    Private Sub ComboBoxProcessor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxProcessor.SelectedIndexChanged
        EnableDisableLoadStandard()
    End Sub

#End Region

    ''' <summary>
    ''' Copies the items into a string array, so each item must be a String; Hashtable.Add throws on
    ''' a repeated key, which is why Einstellungen_merken clears the table first.
    ''' </summary>
    Private Sub ComboBox_Merken(ByVal CB As ComboBox)
        Dim strItems(CB.Items.Count - 1) As String
        Dim Counter As Int32 = 0
        For Each strObj As String In CB.Items
            strItems(Counter) = strObj
            Counter += 1
        Next
        HTSave.Add(CB.Name & "Items", strItems)
        HTSave.Add(CB.Name & "Text", CB.Text)
    End Sub

    Private Sub ComboBox_Zuruecklesen(ByVal CB As ComboBox)
        CB.Items.Clear()
        ' Requires a prior Einstellungen_merken for this control.
        CB.Items.AddRange(CType(HTSave(CB.Name & "Items"), String()))
        CB.Text = CType(HTSave(CB.Name & "Text"), String)
    End Sub
    ''' <summary>
    ''' Snapshot of the current dialog state so that Einstellungen_Zuruecklesen can undo edits made
    ''' since.
    ''' </summary>
    Public Sub Einstellungen_merken()
        HTSave.Clear()
        ComboBox_Merken(Me.ComboBoxSystem)
        ComboBox_Merken(Me.ComboBoxProcessor)

        HTSave.Add("CheckBoxDoNotUse", CheckBoxDoNotUse.Checked)
        HTSave.Add("CheckBoxAutostart", CheckBoxAutostart.Checked)
        HTSave.Add("CheckBoxLoadStandard", CheckBoxLoadStandard.Checked)
        HTSave.Add("CheckBoxRemember", CheckBoxRemember.Checked)

        HTSave.Add("intADwinSystem", intADwinSystem)
        HTSave.Add("intProcessor", intProcessor)
        HTSave.Add("intSpeicher", intSpeicher)
        HTSave.Add("shtDeviceNo", shtDeviceNo)
        HTSave.Add("blnDoNotUseDevice", blnDoNotUseDevice)
        HTSave.Add("blnLoadStandard", blnLoadStandard)
        HTSave.Add("blnRemember", blnRemember)
    End Sub

    Public Sub Einstellungen_Zuruecklesen()
        ' The system box is restored before the processor box, so any list rebuilt from the system
        ' selection is replaced by the saved processor list and text.
        ComboBox_Zuruecklesen(Me.ComboBoxSystem)
        ComboBox_Zuruecklesen(Me.ComboBoxProcessor)

        CheckBoxDoNotUse.Checked = CType(HTSave("CheckBoxDoNotUse"), Boolean)
        CheckBoxAutostart.Checked = CType(HTSave("CheckBoxAutostart"), Boolean)
        CheckBoxLoadStandard.Checked = CType(HTSave("CheckBoxLoadStandard"), Boolean)
        CheckBoxRemember.Checked = CType(HTSave("CheckBoxRemember"), Boolean)

        intADwinSystem = CType(HTSave("intADwinSystem"), Integer)
        intProcessor = CType(HTSave("intProcessor"), Integer)
        intSpeicher = CType(HTSave("intSpeicher"), Integer)
        shtDeviceNo = CType(HTSave("shtDeviceNo"), Short)
        blnDoNotUseDevice = CType(HTSave("blnDoNotUseDevice"), Boolean)
        blnLoadStandard = CType(HTSave("blnLoadStandard"), Boolean)
        blnRemember = CType(HTSave("blnRemember"), Boolean)

        ' Pushes the restored number back into the device box, which otherwise still shows the
        ' last selection.
        DeviceBox1.DeviceNo_Setzen(shtDeviceNo)
    End Sub

    Sub setzeProzessoreinstellung(ByVal SyntaxEdit As MySyntaxEdit)
        ' Der Parser kann T2, T4 und T5 nicht unterscheiden
        Select Case ComboBoxProcessor.Text
            Case "T2", "T4", "T5", "T8"
                ' For example "T8" becomes "TR", while "T11" passes through unchanged.
                SyntaxEdit.ADwinParser.Prozessor = "TR"
            Case Else
                SyntaxEdit.ADwinParser.Prozessor = ComboBoxProcessor.Text
        End Select
    End Sub

    Private Sub FCompilerOptions_HelpRequested(sender As System.Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' Opens this dialog's help through the main form with a fixed topic number.
        My.Forms.FHauptform.FensterHilfe_Aufrufen(131211)
    End Sub
End Class
End Namespace
