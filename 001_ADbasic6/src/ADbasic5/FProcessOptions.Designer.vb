Namespace ADbasic5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FProcessOptions
    Inherits FMuster

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TBInitialDelay = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.TBVersion = New System.Windows.Forms.TextBox
        Me.DreiDLinie2 = New ADbasic5.DreiDLinie
        Me.BAbbruch = New System.Windows.Forms.Button
        Me.BOK = New System.Windows.Forms.Button
        Me.DreiDLinie1 = New ADbasic5.DreiDLinie
        Me.GBProcess = New System.Windows.Forms.GroupBox
        Me.RBProcess15 = New System.Windows.Forms.RadioButton
        Me.RBProcess11 = New System.Windows.Forms.RadioButton
        Me.RBProcess13 = New System.Windows.Forms.RadioButton
        Me.RBProcess10 = New System.Windows.Forms.RadioButton
        Me.RBProcess12 = New System.Windows.Forms.RadioButton
        Me.RBProcess1 = New System.Windows.Forms.RadioButton
        Me.RBProcess14 = New System.Windows.Forms.RadioButton
        Me.RBProcess9 = New System.Windows.Forms.RadioButton
        Me.RBProcess8 = New System.Windows.Forms.RadioButton
        Me.RBProcess2 = New System.Windows.Forms.RadioButton
        Me.RBProcess7 = New System.Windows.Forms.RadioButton
        Me.RBProcess4 = New System.Windows.Forms.RadioButton
        Me.RBProcess6 = New System.Windows.Forms.RadioButton
        Me.RBProcess5 = New System.Windows.Forms.RadioButton
        Me.RBProcess3 = New System.Windows.Forms.RadioButton
        Me.GBSource = New System.Windows.Forms.GroupBox
        Me.RBEventSourceNone = New System.Windows.Forms.RadioButton
        Me.RBEventSourceTimer = New System.Windows.Forms.RadioButton
        Me.RBEventSourceExternal = New System.Windows.Forms.RadioButton
        Me.GBPriority = New System.Windows.Forms.GroupBox
        Me.PPriorityLevel = New System.Windows.Forms.Panel
        Me.CBPriorityLevel = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.RBPrioLo = New System.Windows.Forms.RadioButton
        Me.RBPrioHi = New System.Windows.Forms.RadioButton
        Me.GBOptimize = New System.Windows.Forms.GroupBox
        Me.LDebugMode = New System.Windows.Forms.Label
        Me.POptimizeLevel = New System.Windows.Forms.Panel
        Me.CBOptimizeLevel = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.RBOptimizeNo = New System.Windows.Forms.RadioButton
        Me.RBOptimizeYes = New System.Windows.Forms.RadioButton
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel
        Me.RadioButton1 = New System.Windows.Forms.RadioButton
        Me.RadioButton2 = New System.Windows.Forms.RadioButton
        Me.GBControlLongDelay = New System.Windows.Forms.GroupBox
        Me.RBLongDelayYes = New System.Windows.Forms.RadioButton
        Me.RBLongDelayNo = New System.Windows.Forms.RadioButton
        Me.TBNumberOfLoops = New System.Windows.Forms.TextBox
        Me.LNumberOfLoops = New System.Windows.Forms.Label
        Me.PAllgemein = New System.Windows.Forms.Panel
        Me.TBStacksize = New System.Windows.Forms.TextBox
        Me.LStacksize = New System.Windows.Forms.Label
        Me.GBProcess.SuspendLayout()
        Me.GBSource.SuspendLayout()
        Me.GBPriority.SuspendLayout()
        Me.PPriorityLevel.SuspendLayout()
        Me.GBOptimize.SuspendLayout()
        Me.POptimizeLevel.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        Me.GBControlLongDelay.SuspendLayout()
        Me.PAllgemein.SuspendLayout()
        Me.SuspendLayout()
        '
        'TBInitialDelay
        '
        Me.TBInitialDelay.Location = New System.Drawing.Point(136, 15)
        Me.TBInitialDelay.Name = "TBInitialDelay"
        Me.TBInitialDelay.Size = New System.Drawing.Size(93, 20)
        Me.TBInitialDelay.TabIndex = 2
        Me.TBInitialDelay.Text = "1000"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(5, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(100, 13)
        Me.Label5.TabIndex = 1
        Me.Label5.Text = "Initial Processdelay:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 44)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(45, 13)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Version:"
        '
        'TBVersion
        '
        Me.TBVersion.Location = New System.Drawing.Point(136, 41)
        Me.TBVersion.Name = "TBVersion"
        Me.TBVersion.Size = New System.Drawing.Size(93, 20)
        Me.TBVersion.TabIndex = 4
        Me.TBVersion.Text = "1"
        '
        'DreiDLinie2
        '
        Me.DreiDLinie2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.DreiDLinie2.Location = New System.Drawing.Point(0, 94)
        Me.DreiDLinie2.Name = "DreiDLinie2"
        Me.DreiDLinie2.Size = New System.Drawing.Size(248, 10)
        Me.DreiDLinie2.TabIndex = 7
        Me.DreiDLinie2.Text = "DreiDLinie2"
        '
        'BAbbruch
        '
        Me.BAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BAbbruch.CausesValidation = False
        Me.BAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BAbbruch.Location = New System.Drawing.Point(173, 110)
        Me.BAbbruch.Name = "BAbbruch"
        Me.BAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.BAbbruch.TabIndex = 9
        Me.BAbbruch.Text = "&Cancel"
        Me.BAbbruch.UseVisualStyleBackColor = True
        '
        'BOK
        '
        Me.BOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BOK.Location = New System.Drawing.Point(92, 110)
        Me.BOK.Name = "BOK"
        Me.BOK.Size = New System.Drawing.Size(75, 23)
        Me.BOK.TabIndex = 8
        Me.BOK.Text = "&OK"
        Me.BOK.UseVisualStyleBackColor = True
        '
        'DreiDLinie1
        '
        Me.DreiDLinie1.Location = New System.Drawing.Point(0, -1)
        Me.DreiDLinie1.Name = "DreiDLinie1"
        Me.DreiDLinie1.Size = New System.Drawing.Size(248, 10)
        Me.DreiDLinie1.TabIndex = 0
        Me.DreiDLinie1.Text = "DreiDLinie1"
        '
        'GBProcess
        '
        Me.GBProcess.Controls.Add(Me.RBProcess15)
        Me.GBProcess.Controls.Add(Me.RBProcess11)
        Me.GBProcess.Controls.Add(Me.RBProcess13)
        Me.GBProcess.Controls.Add(Me.RBProcess10)
        Me.GBProcess.Controls.Add(Me.RBProcess12)
        Me.GBProcess.Controls.Add(Me.RBProcess1)
        Me.GBProcess.Controls.Add(Me.RBProcess14)
        Me.GBProcess.Controls.Add(Me.RBProcess9)
        Me.GBProcess.Controls.Add(Me.RBProcess8)
        Me.GBProcess.Controls.Add(Me.RBProcess2)
        Me.GBProcess.Controls.Add(Me.RBProcess7)
        Me.GBProcess.Controls.Add(Me.RBProcess4)
        Me.GBProcess.Controls.Add(Me.RBProcess6)
        Me.GBProcess.Controls.Add(Me.RBProcess5)
        Me.GBProcess.Controls.Add(Me.RBProcess3)
        Me.GBProcess.Location = New System.Drawing.Point(11, 11)
        Me.GBProcess.Name = "GBProcess"
        Me.GBProcess.Padding = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.GBProcess.Size = New System.Drawing.Size(247, 89)
        Me.GBProcess.TabIndex = 0
        Me.GBProcess.TabStop = False
        Me.GBProcess.Text = "Process"
        '
        'RBProcess15
        '
        Me.RBProcess15.AutoSize = True
        Me.RBProcess15.Location = New System.Drawing.Point(183, 65)
        Me.RBProcess15.Name = "RBProcess15"
        Me.RBProcess15.Size = New System.Drawing.Size(37, 17)
        Me.RBProcess15.TabIndex = 14
        Me.RBProcess15.Text = "15"
        Me.RBProcess15.UseVisualStyleBackColor = True
        '
        'RBProcess11
        '
        Me.RBProcess11.AutoSize = True
        Me.RBProcess11.Location = New System.Drawing.Point(9, 65)
        Me.RBProcess11.Name = "RBProcess11"
        Me.RBProcess11.Size = New System.Drawing.Size(37, 17)
        Me.RBProcess11.TabIndex = 10
        Me.RBProcess11.Text = "11"
        Me.RBProcess11.UseVisualStyleBackColor = True
        '
        'RBProcess13
        '
        Me.RBProcess13.AutoSize = True
        Me.RBProcess13.Location = New System.Drawing.Point(97, 65)
        Me.RBProcess13.Name = "RBProcess13"
        Me.RBProcess13.Size = New System.Drawing.Size(37, 17)
        Me.RBProcess13.TabIndex = 12
        Me.RBProcess13.Text = "13"
        Me.RBProcess13.UseVisualStyleBackColor = True
        '
        'RBProcess10
        '
        Me.RBProcess10.AutoSize = True
        Me.RBProcess10.Location = New System.Drawing.Point(183, 42)
        Me.RBProcess10.Name = "RBProcess10"
        Me.RBProcess10.Size = New System.Drawing.Size(37, 17)
        Me.RBProcess10.TabIndex = 9
        Me.RBProcess10.Text = "10"
        Me.RBProcess10.UseVisualStyleBackColor = True
        '
        'RBProcess12
        '
        Me.RBProcess12.AutoSize = True
        Me.RBProcess12.Location = New System.Drawing.Point(54, 65)
        Me.RBProcess12.Name = "RBProcess12"
        Me.RBProcess12.Size = New System.Drawing.Size(37, 17)
        Me.RBProcess12.TabIndex = 11
        Me.RBProcess12.Text = "12"
        Me.RBProcess12.UseVisualStyleBackColor = True
        '
        'RBProcess1
        '
        Me.RBProcess1.AutoSize = True
        Me.RBProcess1.Checked = True
        Me.RBProcess1.Location = New System.Drawing.Point(9, 19)
        Me.RBProcess1.Name = "RBProcess1"
        Me.RBProcess1.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess1.TabIndex = 0
        Me.RBProcess1.TabStop = True
        Me.RBProcess1.Text = "1"
        Me.RBProcess1.UseVisualStyleBackColor = True
        '
        'RBProcess14
        '
        Me.RBProcess14.AutoSize = True
        Me.RBProcess14.Location = New System.Drawing.Point(140, 65)
        Me.RBProcess14.Name = "RBProcess14"
        Me.RBProcess14.Size = New System.Drawing.Size(37, 17)
        Me.RBProcess14.TabIndex = 13
        Me.RBProcess14.Text = "14"
        Me.RBProcess14.UseVisualStyleBackColor = True
        '
        'RBProcess9
        '
        Me.RBProcess9.AutoSize = True
        Me.RBProcess9.Location = New System.Drawing.Point(140, 42)
        Me.RBProcess9.Name = "RBProcess9"
        Me.RBProcess9.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess9.TabIndex = 8
        Me.RBProcess9.Text = "9"
        Me.RBProcess9.UseVisualStyleBackColor = True
        '
        'RBProcess8
        '
        Me.RBProcess8.AutoSize = True
        Me.RBProcess8.Location = New System.Drawing.Point(97, 42)
        Me.RBProcess8.Name = "RBProcess8"
        Me.RBProcess8.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess8.TabIndex = 7
        Me.RBProcess8.Text = "8"
        Me.RBProcess8.UseVisualStyleBackColor = True
        '
        'RBProcess2
        '
        Me.RBProcess2.AutoSize = True
        Me.RBProcess2.Location = New System.Drawing.Point(54, 19)
        Me.RBProcess2.Name = "RBProcess2"
        Me.RBProcess2.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess2.TabIndex = 1
        Me.RBProcess2.Text = "2"
        Me.RBProcess2.UseVisualStyleBackColor = True
        '
        'RBProcess7
        '
        Me.RBProcess7.AutoSize = True
        Me.RBProcess7.Location = New System.Drawing.Point(54, 42)
        Me.RBProcess7.Name = "RBProcess7"
        Me.RBProcess7.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess7.TabIndex = 6
        Me.RBProcess7.Text = "7"
        Me.RBProcess7.UseVisualStyleBackColor = True
        '
        'RBProcess4
        '
        Me.RBProcess4.AutoSize = True
        Me.RBProcess4.Location = New System.Drawing.Point(140, 19)
        Me.RBProcess4.Name = "RBProcess4"
        Me.RBProcess4.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess4.TabIndex = 3
        Me.RBProcess4.Text = "4"
        Me.RBProcess4.UseVisualStyleBackColor = True
        '
        'RBProcess6
        '
        Me.RBProcess6.AutoSize = True
        Me.RBProcess6.Location = New System.Drawing.Point(9, 42)
        Me.RBProcess6.Name = "RBProcess6"
        Me.RBProcess6.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess6.TabIndex = 5
        Me.RBProcess6.Text = "6"
        Me.RBProcess6.UseVisualStyleBackColor = True
        '
        'RBProcess5
        '
        Me.RBProcess5.AutoSize = True
        Me.RBProcess5.Location = New System.Drawing.Point(183, 19)
        Me.RBProcess5.Name = "RBProcess5"
        Me.RBProcess5.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess5.TabIndex = 4
        Me.RBProcess5.Text = "5"
        Me.RBProcess5.UseVisualStyleBackColor = True
        '
        'RBProcess3
        '
        Me.RBProcess3.AutoSize = True
        Me.RBProcess3.Location = New System.Drawing.Point(97, 19)
        Me.RBProcess3.Name = "RBProcess3"
        Me.RBProcess3.Size = New System.Drawing.Size(31, 17)
        Me.RBProcess3.TabIndex = 2
        Me.RBProcess3.Text = "3"
        Me.RBProcess3.UseVisualStyleBackColor = True
        '
        'GBSource
        '
        Me.GBSource.Controls.Add(Me.RBEventSourceNone)
        Me.GBSource.Controls.Add(Me.RBEventSourceTimer)
        Me.GBSource.Controls.Add(Me.RBEventSourceExternal)
        Me.GBSource.Location = New System.Drawing.Point(11, 106)
        Me.GBSource.Name = "GBSource"
        Me.GBSource.Padding = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.GBSource.Size = New System.Drawing.Size(247, 45)
        Me.GBSource.TabIndex = 1
        Me.GBSource.TabStop = False
        Me.GBSource.Text = "Eventsource"
        '
        'RBEventSourceNone
        '
        Me.RBEventSourceNone.Location = New System.Drawing.Point(161, 19)
        Me.RBEventSourceNone.Name = "RBEventSourceNone"
        Me.RBEventSourceNone.Size = New System.Drawing.Size(70, 17)
        Me.RBEventSourceNone.TabIndex = 2
        Me.RBEventSourceNone.Text = "None"
        Me.RBEventSourceNone.UseVisualStyleBackColor = True
        '
        'RBEventSourceTimer
        '
        Me.RBEventSourceTimer.Checked = True
        Me.RBEventSourceTimer.Location = New System.Drawing.Point(9, 18)
        Me.RBEventSourceTimer.Name = "RBEventSourceTimer"
        Me.RBEventSourceTimer.Size = New System.Drawing.Size(70, 17)
        Me.RBEventSourceTimer.TabIndex = 0
        Me.RBEventSourceTimer.TabStop = True
        Me.RBEventSourceTimer.Text = "Timer"
        Me.RBEventSourceTimer.UseVisualStyleBackColor = True
        '
        'RBEventSourceExternal
        '
        Me.RBEventSourceExternal.Location = New System.Drawing.Point(85, 19)
        Me.RBEventSourceExternal.Name = "RBEventSourceExternal"
        Me.RBEventSourceExternal.Size = New System.Drawing.Size(70, 17)
        Me.RBEventSourceExternal.TabIndex = 1
        Me.RBEventSourceExternal.Text = "External"
        Me.RBEventSourceExternal.UseVisualStyleBackColor = True
        '
        'GBPriority
        '
        Me.GBPriority.Controls.Add(Me.PPriorityLevel)
        Me.GBPriority.Controls.Add(Me.RBPrioLo)
        Me.GBPriority.Controls.Add(Me.RBPrioHi)
        Me.GBPriority.Location = New System.Drawing.Point(11, 157)
        Me.GBPriority.Name = "GBPriority"
        Me.GBPriority.Padding = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.GBPriority.Size = New System.Drawing.Size(247, 72)
        Me.GBPriority.TabIndex = 2
        Me.GBPriority.TabStop = False
        Me.GBPriority.Text = "Priority"
        '
        'PPriorityLevel
        '
        Me.PPriorityLevel.Controls.Add(Me.CBPriorityLevel)
        Me.PPriorityLevel.Controls.Add(Me.Label1)
        Me.PPriorityLevel.Location = New System.Drawing.Point(77, 19)
        Me.PPriorityLevel.Name = "PPriorityLevel"
        Me.PPriorityLevel.Size = New System.Drawing.Size(162, 47)
        Me.PPriorityLevel.TabIndex = 2
        '
        'CBPriorityLevel
        '
        Me.CBPriorityLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBPriorityLevel.FormattingEnabled = True
        Me.CBPriorityLevel.Items.AddRange(New Object() {"-10", "-9", "-8", "-7", "-6", "-5", "-4", "-3", "-2", "-1", "0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10"})
        Me.CBPriorityLevel.Location = New System.Drawing.Point(60, 22)
        Me.CBPriorityLevel.Name = "CBPriorityLevel"
        Me.CBPriorityLevel.Size = New System.Drawing.Size(93, 21)
        Me.CBPriorityLevel.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(16, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(33, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Level"
        '
        'RBPrioLo
        '
        Me.RBPrioLo.AutoSize = True
        Me.RBPrioLo.Location = New System.Drawing.Point(9, 42)
        Me.RBPrioLo.Name = "RBPrioLo"
        Me.RBPrioLo.Size = New System.Drawing.Size(45, 17)
        Me.RBPrioLo.TabIndex = 1
        Me.RBPrioLo.Text = "Low"
        Me.RBPrioLo.UseVisualStyleBackColor = True
        '
        'RBPrioHi
        '
        Me.RBPrioHi.AutoSize = True
        Me.RBPrioHi.Checked = True
        Me.RBPrioHi.Location = New System.Drawing.Point(9, 19)
        Me.RBPrioHi.Name = "RBPrioHi"
        Me.RBPrioHi.Size = New System.Drawing.Size(47, 17)
        Me.RBPrioHi.TabIndex = 0
        Me.RBPrioHi.TabStop = True
        Me.RBPrioHi.Text = "High"
        Me.RBPrioHi.UseVisualStyleBackColor = False
        '
        'GBOptimize
        '
        Me.GBOptimize.Controls.Add(Me.LDebugMode)
        Me.GBOptimize.Controls.Add(Me.POptimizeLevel)
        Me.GBOptimize.Controls.Add(Me.RBOptimizeNo)
        Me.GBOptimize.Controls.Add(Me.RBOptimizeYes)
        Me.GBOptimize.Location = New System.Drawing.Point(11, 286)
        Me.GBOptimize.Name = "GBOptimize"
        Me.GBOptimize.Size = New System.Drawing.Size(247, 98)
        Me.GBOptimize.TabIndex = 4
        Me.GBOptimize.TabStop = False
        Me.GBOptimize.Text = "Optimize"
        '
        'LDebugMode
        '
        Me.LDebugMode.AutoSize = True
        Me.LDebugMode.Location = New System.Drawing.Point(6, 69)
        Me.LDebugMode.Name = "LDebugMode"
        Me.LDebugMode.Size = New System.Drawing.Size(240, 26)
        Me.LDebugMode.TabIndex = 3
        Me.LDebugMode.Text = "Info: compilation will be made with Optimize ""No"" " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "         because ""Debug Mode"" is en" & _
            "abled."
        Me.LDebugMode.Visible = False
        '
        'POptimizeLevel
        '
        Me.POptimizeLevel.Controls.Add(Me.CBOptimizeLevel)
        Me.POptimizeLevel.Controls.Add(Me.Label2)
        Me.POptimizeLevel.Location = New System.Drawing.Point(75, 19)
        Me.POptimizeLevel.Name = "POptimizeLevel"
        Me.POptimizeLevel.Size = New System.Drawing.Size(164, 47)
        Me.POptimizeLevel.TabIndex = 2
        '
        'CBOptimizeLevel
        '
        Me.CBOptimizeLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBOptimizeLevel.FormattingEnabled = True
        Me.CBOptimizeLevel.Items.AddRange(New Object() {"1", "2"})
        Me.CBOptimizeLevel.Location = New System.Drawing.Point(60, 19)
        Me.CBOptimizeLevel.Name = "CBOptimizeLevel"
        Me.CBOptimizeLevel.Size = New System.Drawing.Size(93, 21)
        Me.CBOptimizeLevel.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(17, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Level"
        '
        'RBOptimizeNo
        '
        Me.RBOptimizeNo.AutoSize = True
        Me.RBOptimizeNo.Checked = True
        Me.RBOptimizeNo.Location = New System.Drawing.Point(9, 19)
        Me.RBOptimizeNo.Name = "RBOptimizeNo"
        Me.RBOptimizeNo.Size = New System.Drawing.Size(39, 17)
        Me.RBOptimizeNo.TabIndex = 0
        Me.RBOptimizeNo.TabStop = True
        Me.RBOptimizeNo.Text = "No"
        Me.RBOptimizeNo.UseVisualStyleBackColor = False
        '
        'RBOptimizeYes
        '
        Me.RBOptimizeYes.AutoSize = True
        Me.RBOptimizeYes.Location = New System.Drawing.Point(9, 42)
        Me.RBOptimizeYes.Name = "RBOptimizeYes"
        Me.RBOptimizeYes.Size = New System.Drawing.Size(43, 17)
        Me.RBOptimizeYes.TabIndex = 1
        Me.RBOptimizeYes.Text = "Yes"
        Me.RBOptimizeYes.UseVisualStyleBackColor = True
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.ColumnCount = 5
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.RadioButton1, 0, 0)
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(200, 100)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(3, 3)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(31, 17)
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "1"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(163, 26)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(34, 17)
        Me.RadioButton2.TabIndex = 9
        Me.RadioButton2.Text = "10"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'GBControlLongDelay
        '
        Me.GBControlLongDelay.Controls.Add(Me.RBLongDelayYes)
        Me.GBControlLongDelay.Controls.Add(Me.RBLongDelayNo)
        Me.GBControlLongDelay.Location = New System.Drawing.Point(11, 235)
        Me.GBControlLongDelay.Name = "GBControlLongDelay"
        Me.GBControlLongDelay.Padding = New System.Windows.Forms.Padding(6, 3, 3, 3)
        Me.GBControlLongDelay.Size = New System.Drawing.Size(247, 45)
        Me.GBControlLongDelay.TabIndex = 3
        Me.GBControlLongDelay.TabStop = False
        Me.GBControlLongDelay.Text = "Control long  Delays for Stop"
        '
        'RBLongDelayYes
        '
        Me.RBLongDelayYes.Location = New System.Drawing.Point(85, 19)
        Me.RBLongDelayYes.Name = "RBLongDelayYes"
        Me.RBLongDelayYes.Size = New System.Drawing.Size(70, 17)
        Me.RBLongDelayYes.TabIndex = 1
        Me.RBLongDelayYes.Text = "Yes"
        Me.RBLongDelayYes.UseVisualStyleBackColor = True
        '
        'RBLongDelayNo
        '
        Me.RBLongDelayNo.Checked = True
        Me.RBLongDelayNo.Location = New System.Drawing.Point(9, 19)
        Me.RBLongDelayNo.Name = "RBLongDelayNo"
        Me.RBLongDelayNo.Size = New System.Drawing.Size(70, 17)
        Me.RBLongDelayNo.TabIndex = 0
        Me.RBLongDelayNo.TabStop = True
        Me.RBLongDelayNo.Text = "No"
        Me.RBLongDelayNo.UseVisualStyleBackColor = True
        '
        'TBNumberOfLoops
        '
        Me.TBNumberOfLoops.Location = New System.Drawing.Point(136, 67)
        Me.TBNumberOfLoops.Name = "TBNumberOfLoops"
        Me.TBNumberOfLoops.Size = New System.Drawing.Size(93, 20)
        Me.TBNumberOfLoops.TabIndex = 6
        Me.TBNumberOfLoops.Text = "0"
        '
        'LNumberOfLoops
        '
        Me.LNumberOfLoops.AutoSize = True
        Me.LNumberOfLoops.Location = New System.Drawing.Point(5, 70)
        Me.LNumberOfLoops.Name = "LNumberOfLoops"
        Me.LNumberOfLoops.Size = New System.Drawing.Size(91, 13)
        Me.LNumberOfLoops.TabIndex = 5
        Me.LNumberOfLoops.Text = "Number of Loops:"
        '
        'PAllgemein
        '
        Me.PAllgemein.AutoSize = True
        Me.PAllgemein.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PAllgemein.Controls.Add(Me.BAbbruch)
        Me.PAllgemein.Controls.Add(Me.BOK)
        Me.PAllgemein.Controls.Add(Me.DreiDLinie2)
        Me.PAllgemein.Controls.Add(Me.TBStacksize)
        Me.PAllgemein.Controls.Add(Me.LStacksize)
        Me.PAllgemein.Controls.Add(Me.TBNumberOfLoops)
        Me.PAllgemein.Controls.Add(Me.LNumberOfLoops)
        Me.PAllgemein.Controls.Add(Me.Label5)
        Me.PAllgemein.Controls.Add(Me.Label6)
        Me.PAllgemein.Controls.Add(Me.TBVersion)
        Me.PAllgemein.Controls.Add(Me.TBInitialDelay)
        Me.PAllgemein.Controls.Add(Me.DreiDLinie1)
        Me.PAllgemein.Location = New System.Drawing.Point(10, 391)
        Me.PAllgemein.Margin = New System.Windows.Forms.Padding(0)
        Me.PAllgemein.Name = "PAllgemein"
        Me.PAllgemein.Size = New System.Drawing.Size(251, 136)
        Me.PAllgemein.TabIndex = 13
        '
        'TBStacksize
        '
        Me.TBStacksize.Location = New System.Drawing.Point(136, 84)
        Me.TBStacksize.Name = "TBStacksize"
        Me.TBStacksize.Size = New System.Drawing.Size(93, 20)
        Me.TBStacksize.TabIndex = 6
        Me.TBStacksize.Text = "100"
        '
        'LStacksize
        '
        Me.LStacksize.AutoSize = True
        Me.LStacksize.Location = New System.Drawing.Point(5, 87)
        Me.LStacksize.Name = "LStacksize"
        Me.LStacksize.Size = New System.Drawing.Size(56, 13)
        Me.LStacksize.TabIndex = 5
        Me.LStacksize.Text = "Stacksize:"
        '
        'FProcessOptions
        '
        Me.AcceptButton = Me.BOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.CancelButton = Me.BAbbruch
        Me.ClientSize = New System.Drawing.Size(269, 535)
        Me.Controls.Add(Me.PAllgemein)
        Me.Controls.Add(Me.GBControlLongDelay)
        Me.Controls.Add(Me.GBOptimize)
        Me.Controls.Add(Me.GBSource)
        Me.Controls.Add(Me.GBPriority)
        Me.Controls.Add(Me.GBProcess)
        Me.Name = "FProcessOptions"
        Me.Text = "Process Options"
        Me.GBProcess.ResumeLayout(False)
        Me.GBProcess.PerformLayout()
        Me.GBSource.ResumeLayout(False)
        Me.GBPriority.ResumeLayout(False)
        Me.GBPriority.PerformLayout()
        Me.PPriorityLevel.ResumeLayout(False)
        Me.PPriorityLevel.PerformLayout()
        Me.GBOptimize.ResumeLayout(False)
        Me.GBOptimize.PerformLayout()
        Me.POptimizeLevel.ResumeLayout(False)
        Me.POptimizeLevel.PerformLayout()
        Me.TableLayoutPanel5.ResumeLayout(False)
        Me.TableLayoutPanel5.PerformLayout()
        Me.GBControlLongDelay.ResumeLayout(False)
        Me.PAllgemein.ResumeLayout(False)
        Me.PAllgemein.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TBInitialDelay As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TBVersion As System.Windows.Forms.TextBox
    Friend WithEvents DreiDLinie2 As ADbasic5.DreiDLinie
    Friend WithEvents BAbbruch As System.Windows.Forms.Button
    Friend WithEvents BOK As System.Windows.Forms.Button
    Friend WithEvents DreiDLinie1 As ADbasic5.DreiDLinie
    Friend WithEvents GBProcess As System.Windows.Forms.GroupBox
    Friend WithEvents RBProcess1 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess10 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess3 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess9 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess8 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess4 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess7 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess5 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess6 As System.Windows.Forms.RadioButton
    Friend WithEvents GBSource As System.Windows.Forms.GroupBox
    Friend WithEvents RBEventSourceTimer As System.Windows.Forms.RadioButton
    Friend WithEvents RBEventSourceExternal As System.Windows.Forms.RadioButton
    Friend WithEvents GBPriority As System.Windows.Forms.GroupBox
    Friend WithEvents RBPrioHi As System.Windows.Forms.RadioButton
    Friend WithEvents RBPrioLo As System.Windows.Forms.RadioButton
    Friend WithEvents CBPriorityLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GBOptimize As System.Windows.Forms.GroupBox
    Friend WithEvents RBOptimizeYes As System.Windows.Forms.RadioButton
    Friend WithEvents CBOptimizeLevel As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RBOptimizeNo As System.Windows.Forms.RadioButton
    Friend WithEvents TableLayoutPanel5 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess12 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess11 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess13 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess15 As System.Windows.Forms.RadioButton
    Friend WithEvents RBProcess14 As System.Windows.Forms.RadioButton
    Friend WithEvents RBEventSourceNone As System.Windows.Forms.RadioButton
    Friend WithEvents PPriorityLevel As System.Windows.Forms.Panel
    Friend WithEvents POptimizeLevel As System.Windows.Forms.Panel
    Friend WithEvents GBControlLongDelay As System.Windows.Forms.GroupBox
    Friend WithEvents RBLongDelayYes As System.Windows.Forms.RadioButton
    Friend WithEvents RBLongDelayNo As System.Windows.Forms.RadioButton
    Friend WithEvents TBNumberOfLoops As System.Windows.Forms.TextBox
    Friend WithEvents LNumberOfLoops As System.Windows.Forms.Label
    Friend WithEvents PAllgemein As System.Windows.Forms.Panel
    Friend WithEvents TBStacksize As System.Windows.Forms.TextBox
    Friend WithEvents LStacksize As System.Windows.Forms.Label
    Friend WithEvents LDebugMode As System.Windows.Forms.Label
End Class
End Namespace
