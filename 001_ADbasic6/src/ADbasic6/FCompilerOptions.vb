' Dialog form holding the compiler and target-device options: system code, processor number,
' memory code, device number and several flags. On construction it fills the system list, reads
' stored values from the current user's registry and pushes them into the controls through
' Check_Settings. Choosing a system refills the processor list, and the processor and system
' together decide whether the load-standard box is enabled. ButtonOK_Click copies the controls
' back into the fields, writes everything to the registry and warns when the device's connection
' type does not fit. Einstellungen_merken and Einstellungen_Zuruecklesen keep an in-memory
' snapshot in HTSave, and a restore must follow a save.
Imports Microsoft.Win32

Namespace ADbasic6
Public Class FCompilerOptions

    ''' <summary>Processor types as numbers of intProcessor (T121 is stored as 121).</summary>
    Public Enum eProcessor
        T9 = 9
        T10 = 10
        T11 = 11
        T12 = 12
        T121 = 121
    End Enum

#Region "Felder"
    ' TiCo module address and TiCo processor, kept by the project settings (TiCoBasic itself runs as
    ' its own program).
    Public intModulAddress As Integer = 1
    Public ComboBoxTiCo As New ComboBox With {.Text = "TiCo1"}
    ''' <summary>
    ''' System code as used by eADwinSystem (1000, 2000, … 8000); ButtonOK_Click and Check_Settings
    ''' translate it to and from the system combo text.
    ''' </summary>
    Public intADwinSystem As Integer = 3000
    ''' <summary>
    ''' Processor number without the "T", with T12.1 held as 121; the registry stores a list index
    ''' instead, converted by GetProcessorNo and GetProcessorIndex.
    ''' </summary>
    Public intProcessor As Integer = 9
    ''' <summary>
    ''' Memory code written to the registry as a string under IBOARDSIZE; GetMemVal and GetMemString
    ''' map it to and from size labels.
    ''' </summary>
    Public intSpeicher As Integer = 0
    ''' <summary>
    ''' -1 means no device number chosen yet; Check_DeviceNo skips the invalid-number message for
    ''' that value.
    ''' </summary>
    Public shtDeviceNo As Short = -1
    Public blnDoNotUseDevice As Boolean = False
    Public blnAutostart As Boolean = True
    Public blnLoadStandard As Boolean = True
    Public blnRemember As Boolean = True
    ''' <summary>
    ''' The next three flags are written to the registry by their property setters as soon as they
    ''' change, not only on OK.
    ''' </summary>
    Private blnDebugMode As Boolean = False
    Private blnTimingAnalyser As Boolean = False
    Private blnStackTest As Boolean = False

    ''' <summary>
    ''' Per-system processor lists handed to SetComboList when the system selection changes; items
    ''' must keep the "T&lt;number&gt;" form that ButtonOK_Click parses.
    ''' </summary>
    Private strCardProcList() As String = New String() {"T2", "T4", "T5", "T8", "T9"}
    Private strLight16ProcList() As String = New String() {"T9"}
    Private strGoldProcList() As String = New String() {"T9"}
    Private strProProcList() As String = New String() {"T4", "T5", "T8", "T9", "T10"}
    Private strGoldIIProcList() As String = New String() {"T11"}
    ''' <summary>
    ''' Filled in the constructor before LoadSettings runs, because the system-change handler reads
    ''' it; while it is Nothing that handler leaves the processor list unchanged.
    ''' </summary>
    Private strProIIProcList As String()
    Private strAdwinXList() As String = New String() {"T12.1"}
    Private strGoldIIIProcList() As String = New String() {"T12"}
#End Region

#Region "Speichern und Zurücklesen"
    ''' <summary>
    ''' In-memory snapshot of controls and fields, keyed by control name plus "Items"/"Text" or by
    ''' field name.
    ''' </summary>
    Private HTSave As New Collections.Hashtable

    ''' <summary>
    ''' Copies every item and the current text of a combo into HTSave; Hashtable.Add throws on an
    ''' existing key, so HTSave must be cleared before the same combo is stored again.
    ''' </summary>
    Private Sub ComboBox_Merken(ByVal CB As System.Windows.Forms.ComboBox)
        Dim StrRetWert(CB.Items.Count - 1) As String
        Dim i As Integer = 0
        For Each strGelesen As String In CB.Items
            StrRetWert(i) = strGelesen
            i += 1
        Next
        HTSave.Add(CB.Name & "Items", StrRetWert)
        HTSave.Add(CB.Name & "Text", CB.Text)
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the snapshot; the keys must have been written by ComboBox_Merken,
    ''' otherwise AddRange receives Nothing and throws.
    ''' </summary>
    Private Sub ComboBox_Zuruecklesen(ByVal CB As System.Windows.Forms.ComboBox)
        CB.Items.Clear()
        CB.Items.AddRange(CType(HTSave(CB.Name & "Items"), String()))
        CB.Text = CType(HTSave(CB.Name & "Text"), String)
    End Sub

    Public Sub Einstellungen_merken()
        ' Clearing first lets the following Add calls succeed on a repeated save.
        HTSave.Clear()

        ComboBox_Merken(ComboBoxSystem)
        ComboBox_Merken(ComboBoxProcessor)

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

    ''' <summary>
    ''' Puts back what Einstellungen_merken stored; calling it without a prior save fails in
    ''' ComboBox_Zuruecklesen.
    ''' </summary>
    Public Sub Einstellungen_Zuruecklesen()
        ComboBox_Zuruecklesen(ComboBoxSystem)
        ComboBox_Zuruecklesen(ComboBoxProcessor)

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
        ' The device combo is not part of the snapshot, so it is re-pointed at the restored device
        ' number.
        DeviceComboBox1.SetDeviceNumber(CInt(shtDeviceNo))
    End Sub
#End Region

    Public Enum eADwinSystem
        unbekannt = 0
        Pro = 1000
        Gold = 2000
        L16 = 3000
        Card = 4000
        GoldII = 5000
        ProII = 6000
        X = 7000
        GoldIII = 8000
    End Enum

    ''' <summary>
    ''' Casts the raw code; a code not listed in eADwinSystem still casts and simply has no named
    ''' member.
    ''' </summary>
    Public ReadOnly Property ADwinSystem() As eADwinSystem
        Get
            ADwinSystem = CType(intADwinSystem, eADwinSystem)
        End Get
    End Property

    Public Property Debug_Mode() As Boolean
        Get
            Debug_Mode = blnDebugMode
        End Get
        Set(ByVal blnWert As Boolean)
            ' Writes only on a real change, and then SaveRegistryCompSettings stores all current
            ' fields, not just this flag.
            If blnWert <> blnDebugMode Then
                blnDebugMode = blnWert
                SaveRegistryCompSettings()
            End If
        End Set
    End Property

    Public Property Timing_Analyzer() As Boolean
        Get
            Timing_Analyzer = blnTimingAnalyser
        End Get
        Set(ByVal blnWert As Boolean)
            If blnWert <> blnTimingAnalyser Then
                blnTimingAnalyser = blnWert
                SaveRegistryCompSettings()
            End If
        End Set
    End Property
    Public Property Stack_Test() As Boolean
        Get
            Stack_Test = blnStackTest
        End Get
        Set(ByVal blnWert As Boolean)
            If blnWert <> blnStackTest Then
                blnStackTest = blnWert
                SaveRegistryCompSettings()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pushes the fields into the controls. Setting the system text first selects that item and
    ''' fires ComboBoxSystem_SelectedIndexChanged, which loads the matching processor list; only
    ''' after that can the processor be found in the list.
    ''' </summary>
    Public Sub Check_Settings()
        Try
            Call Check_DeviceNo()

            ' A Pro system with processor 12 or 121 is switched to code 6000, because the Pro list
            ' holds no T12 entries.
            If intADwinSystem = 1000 And intProcessor > 11 Then intADwinSystem = 6000

            Select Case intADwinSystem
                Case 1000
                    ComboBoxSystem.Text = "ADwin-Pro"
                Case 3000
                    ComboBoxSystem.Text = "ADwin-Light-16"
                Case 2000
                    ComboBoxSystem.Text = "ADwin-Gold"
                Case 4000
                    ComboBoxSystem.Text = "ADwin-Card"
                Case 5000
                    ComboBoxSystem.Text = "ADwin-Gold II"
                Case 6000
                    ComboBoxSystem.Text = "ADwin-Pro II"
                Case 7000
                    ComboBoxSystem.Text = "ADwin-X"
                Case 8000
                    ComboBoxSystem.Text = "ADwin-Gold III"
            End Select

            ' Example: intProcessor 12 searches "T12", 121 searches "T12.1"; FindString matches by
            ' prefix, and -1 clears the selection.
            If intProcessor = 121 Then
                ComboBoxProcessor.SelectedIndex = ComboBoxProcessor.FindString("T12.1")
            Else
                ComboBoxProcessor.SelectedIndex = ComboBoxProcessor.FindString("T" & intProcessor.ToString)
            End If
            ' Called directly because the enable state of the load-standard box must follow even
            ' when the index did not change.
            ComboBoxProcessor_SelectedIndexChanged(ComboBoxProcessor, Nothing)

            ' When the device number is not to be remembered, the dialog starts with the device
            ' unused.
            If blnRemember = False Then Me.blnDoNotUseDevice = True
            CheckBoxDoNotUse.Checked = Me.blnDoNotUseDevice
            CheckBoxAutostart.Checked = Me.blnAutostart
            CheckBoxLoadStandard.Checked = Me.blnLoadStandard
            CheckBoxRemember.Checked = Me.blnRemember
            ' With no configured devices the do-not-use box is forced on and locked.
            If DeviceComboBox1.Items.Count = 0 Then
                CheckBoxDoNotUse.Checked = True
                CheckBoxDoNotUse.Enabled = False
            End If
        Catch ex As Exception
            ' Any failure while applying the settings falls back to the first system entry.
            ComboBoxSystem.SelectedIndex = 0
        End Try
    End Sub

    ''' <summary>
    ''' Errors from reading or applying settings are swallowed, leaving the field defaults in place.
    ''' </summary>
    Private Sub LoadSettings()
        Try
            LoadRegistryCompSettings()
            Check_Settings()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Processor text back to a number: "T12.1" gives 121, otherwise the "T" is cut off, e.g.
        ' "T10" gives 10.
        If ComboBoxProcessor.SelectedItem.ToString = "T12.1" Then
            intProcessor = 121
        Else
            intProcessor = CInt(ComboBoxProcessor.SelectedItem.ToString.Substring(1))
        End If
        shtDeviceNo = CShort(DeviceComboBox1.DeviceNumber)

        ' Read before the fields are saved, so that the compatibility check below uses the device
        ' chosen in this dialog.
        Dim DevConTyp As AlreVia.Driver.DeviceConnectionType = DeviceComboBox1.GetConnectionType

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
            Case "ADwin-X"
                intADwinSystem = 7000
            Case "ADwin-Gold III"
                intADwinSystem = 8000
        End Select
        blnDoNotUseDevice = CheckBoxDoNotUse.Checked
        blnAutostart = CheckBoxAutostart.Checked
        blnLoadStandard = CheckBoxLoadStandard.Checked
        blnRemember = CheckBoxRemember.Checked

        ' Settings are saved before the checks, so a warning below does not prevent the save.
        SaveRegistryCompSettings()

        ' USB fits only processor 9, Link only the systems 1000, 2000 and 4000, TCP only
        ' processors from 9 up; 121 counts as above 9.
        Select Case DevConTyp
            Case AlreVia.Driver.DeviceConnectionType.USB, AlreVia.Driver.DeviceConnectionType.USB2
                If Me.intProcessor <> 9 Then
                    MessageBox.Show("The interface typ (USB) of the selected Device No does not fit to the setting of Processor / System.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Case AlreVia.Driver.DeviceConnectionType.Link
                If Me.intADwinSystem <> 4000 And Me.intADwinSystem <> 2000 And Me.intADwinSystem <> 1000 Then
                    MessageBox.Show("The interface typ (Link) of the selected Device No does not fit to the setting of Processor / System.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Case AlreVia.Driver.DeviceConnectionType.TCP
                If Me.intProcessor < 9 Then
                    MessageBox.Show("The interface typ (TCP/IP) of the selected Device No does not fit to the setting of Processor / System.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
        End Select
    End Sub

    Private Sub CheckBoxBoxDoNotUse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBoxDoNotUse.CheckedChanged
        ' Device selection and autostart are only editable while the device is in use.
        DeviceComboBox1.Enabled = Not CType(sender, CheckBox).Checked
        CheckBoxAutostart.Enabled = DeviceComboBox1.Enabled
    End Sub

    Private Sub EnableDisableLoadStandard()
        ' Enabled only for processor T9 on any system other than the Pro entry.
        CheckBoxLoadStandard.Enabled = (ComboBoxProcessor.Text = "T9") And (ComboBoxSystem.Text <> "ADwin-Pro")
    End Sub

    ''' <summary>
    ''' Checks the stored device number against the configured devices. The Static flag is true only
    ''' on the first call, so the messages appear at most once per run, while the corrections still
    ''' happen on every call.
    ''' </summary>
    Private Sub Check_DeviceNo()
        Static strTest As Boolean = True
        Dim Devices As Collections.ObjectModel.Collection(Of Integer) = AlreVia.Driver.ADwinSystem.ConfiguredDevices
        If Devices.Count = 0 Then
            blnDoNotUseDevice = True
            If strTest Then Fehlermeldung(eFehlermeldung.KeineDeviceNo, "")
        Else
            ' The combo may not hold the requested number; its resulting DeviceNumber is compared
            ' below.
            DeviceComboBox1.SetDeviceNumber(CInt(shtDeviceNo))

            If Not blnDoNotUseDevice Then
                If shtDeviceNo <> CShort(DeviceComboBox1.DeviceNumber) Then
                    ' The rejected number is shown in hex; afterwards the field takes the number
                    ' the combo actually selected.
                    If shtDeviceNo <> -1 Then If strTest Then Fehlermeldung(eFehlermeldung.DeviceNoUngueltig, shtDeviceNo.ToString("X"))
                    shtDeviceNo = CShort(DeviceComboBox1.DeviceNumber)
                End If
            End If
        End If
        strTest = False
    End Sub

    Private Sub LoadRegistryCompSettings()
        Try
            ' Each subkey is optional; a missing key or value leaves the current field value as
            ' the default.
            Dim RegKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Prozessor")

            If Not (RegKey Is Nothing) Then
                ' Werte aus Basisverzeichnis
                intADwinSystem = CType(RegKey.GetValue("ADwinSystem", intADwinSystem), Int32)
                ' The registry holds a list index, with 4 as default; example: missing value → 4 →
                ' GetProcessorNo → 9.
                intProcessor = GetProcessorNo(CType(RegKey.GetValue("Prozessor", 4), Integer))
                intSpeicher = CType(RegKey.GetValue("IBOARDSIZE", intSpeicher), Int32)

                RegKey.Close()
            End If

            RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Addressen")

            If Not (RegKey Is Nothing) Then
                ' Werte aus Basisverzeichnis
                shtDeviceNo = CType(RegKey.GetValue("Linkaddresse", shtDeviceNo), Short)
                ' A stored 0 marks the device as unused; the real number is then read from
                ' LinkaddresseAlt.
                If shtDeviceNo = 0 Then
                    shtDeviceNo = CType(RegKey.GetValue("LinkaddresseAlt", shtDeviceNo), Short)
                    blnDoNotUseDevice = True
                End If

                RegKey.Close()
            End If

            RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Autostart")

            If Not (RegKey Is Nothing) Then
                ' Werte aus Basisverzeichnis
                blnAutostart = (CType(RegKey.GetValue("Autostart", If(blnAutostart, 0, 1)), Boolean) = False)
                RegKey.Close()
            End If

            RegKey = Registry.CurrentUser.OpenSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Option")

            If Not (RegKey Is Nothing) Then
                ' Werte aus Basisverzeichnis
                blnLoadStandard = (CType(RegKey.GetValue("Bootmode", If(blnLoadStandard, 0, 1)), Boolean) = False)
                blnRemember = (CType(RegKey.GetValue("Remember_devicno", blnRemember), Boolean))
                blnDebugMode = (CType(RegKey.GetValue("Save_Compil", blnDebugMode), Boolean))
                blnTimingAnalyser = (CType(RegKey.GetValue("TimingAnalyser", blnTimingAnalyser), Boolean))
                blnStackTest = (CType(RegKey.GetValue("StackTest", blnStackTest), Boolean))
                RegKey.Close()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes all fields; unlike loading, registry errors here are not caught and reach the caller.
    ''' </summary>
    Private Sub SaveRegistryCompSettings()
        Dim RegKey As RegistryKey

        RegKey = Registry.CurrentUser.CreateSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Prozessor")
        If Not (RegKey Is Nothing) Then
            RegKey.SetValue("ADwinSystem", intADwinSystem)
            ' 1 only for system code 4000, otherwise 0.
            RegKey.SetValue("ADwinGold", If(intADwinSystem = 4000, 1, 0))
            RegKey.SetValue("IBOARDSIZE", intSpeicher.ToString)
            RegKey.SetValue("Prozessor", GetProcessorIndex(intProcessor))
            RegKey.Close()
        End If

        RegKey = Registry.CurrentUser.CreateSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Addressen")
        If Not (RegKey Is Nothing) Then
            ' With remember off the address values are left as they were.
            If blnRemember = True Then
                RegKey.SetValue("LinkaddresseAlt", CInt(shtDeviceNo))
                ' LinkaddresseAlt always keeps the real number, while Linkaddresse gets 0 when the
                ' device is unused, which LoadRegistryCompSettings reads back as do-not-use.
                RegKey.SetValue("Linkaddresse", If(blnDoNotUseDevice, 0, CInt(shtDeviceNo)))
            End If
            RegKey.Close()
        End If

        RegKey = Registry.CurrentUser.CreateSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Autostart")
        If Not (RegKey Is Nothing) Then
            RegKey.SetValue("Autostart", If(blnAutostart = True, 0, 1))
            RegKey.Close()
        End If

        RegKey = Registry.CurrentUser.CreateSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Option")
        If Not (RegKey Is Nothing) Then
            RegKey.SetValue("Bootmode", If(blnLoadStandard = True, 0, 1))
            RegKey.SetValue("Remember_devicno", If(blnRemember = True, 1, 0))
            RegKey.SetValue("Save_Compil", If(blnDebugMode = True, 1, 0))
            RegKey.SetValue("TimingAnalyser", If(blnTimingAnalyser = True, 1, 0))
            RegKey.SetValue("StackTest", If(blnStackTest = True, 1, 0))
            RegKey.Close()
        End If
    End Sub

    ''' <summary>
    ''' Inverse of GetProcessorIndex; an index not listed falls through and returns 0.
    ''' </summary>
    Private Function GetProcessorNo(ByVal Index As Integer) As Integer
        Select Case Index
            Case 2 : Return 2 '"T2"
            Case 1 : Return 4 '"T4"
            Case 3 : Return 5 '"T5"
            Case 0 : Return 8 '"T8"
            Case 4 : Return 9 '"T9"
            Case 5 : Return 10 '"T10"
            Case 6 : Return 11 '"T11"
            Case 7 : Return 12 '"T12"
            Case 8 : Return 121 '"T12.1"
        End Select
    End Function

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
            Case 121 : Return 8
        End Select
    End Function

    ''' <summary>
    ''' Size label to memory code; an unknown label returns 0, the same as "64 KB".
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
    End Function

    ''' <summary>
    ''' Inverse of GetMemVal; any unknown code gives "1 MB".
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
    ''' Replaces the combo's items with Liste while keeping the current choice when it appears
    ''' there; example: "T12.1" is not found in {"T11","T12"}, so the first item, "T11", is
    ''' selected.
    ''' </summary>
    Private Sub SetComboList(ByRef Liste() As String, ByRef CB As ComboBox)
        ' Ensures there is a selected item to remember before the list is cleared.
        If CB.SelectedIndex = -1 Then CB.SelectedIndex = 0
        Dim strAkt As String = CB.SelectedItem.ToString
        CB.Items.Clear()
        For Each Wert As String In Liste
            CB.Items.Add(Wert)
        Next
        CB.SelectedIndex = CB.FindString(strAkt)
        If CB.SelectedIndex < 0 Then CB.SelectedIndex = 0
    End Sub

    Private Sub ComboBoxSystem_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxSystem.SelectedIndexChanged
        Dim Liste() As String = Nothing
        Select Case CType(sender, ComboBox).SelectedItem.ToString
            Case "ADwin-Pro" : Liste = strProProcList
            Case "ADwin-Gold" : Liste = strGoldProcList
            Case "ADwin-Light-16" : Liste = strLight16ProcList
            Case "ADwin-Card" : Liste = strCardProcList
            Case "ADwin-Gold II" : Liste = strGoldIIProcList
            Case "ADwin-Gold III" : Liste = strGoldIIIProcList
            Case "ADwin-Pro II" : Liste = strProIIProcList
            Case "ADwin-X" : Liste = strAdwinXList
        End Select
        ' Unmatched system text or a Nothing list leaves the processor list as is.
        If Liste IsNot Nothing Then SetComboList(Liste, ComboBoxProcessor)
        EnableDisableLoadStandard()
    End Sub
    Private Sub ComboBoxProcessor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxProcessor.SelectedIndexChanged
        EnableDisableLoadStandard()
    End Sub

    Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Item height is scaled by Mit_DPIFaktor_umrechnen after the designer has created the
        ' control.
        DeviceComboBox1.ItemHeight = Mit_DPIFaktor_umrechnen(18)
        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        strProIIProcList = New String() {"T11", "T12"}

        Dim cb As ComboBox = Me.ComboBoxSystem

        ' Adding items does not change the selection, so the processor list is only filled once
        ' LoadSettings sets the system text.
        cb.Items.Clear()
        cb.Items.Add("ADwin-Pro")
        cb.Items.Add("ADwin-Pro II")
        cb.Items.Add("ADwin-Gold")
        cb.Items.Add("ADwin-Gold II")
        cb.Items.Add("ADwin-Gold III")
        cb.Items.Add("ADwin-Light-16")
        cb.Items.Add("ADwin-Card")
        cb.Items.Add("ADwin-X")

        cb = Nothing

        ' Must run last, after the lists and combo items exist.
        LoadSettings()
    End Sub

    Public Sub setzeProzessoreinstellung(ByVal SyntaxEdit As ADbasic6.MySyntaxEdit)
        Dim k As String
        k = ComboBoxProcessor.Text
        ' The four older processors share the "TR" parser setting; every other choice is passed as
        ' its combo text, e.g. "T12.1".
        If k = "T2" OrElse k = "T4" OrElse k = "T5" OrElse k = "T8" Then
            SyntaxEdit.ADwinParser.Prozessor = "TR"
        Else
            SyntaxEdit.ADwinParser.Prozessor = ComboBoxProcessor.Text
        End If

    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Opens the help window with this dialog's fixed topic number.
        FHauptform.FensterHilfe_Aufrufen(131211)
    End Sub
End Class
End Namespace
