Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FCompilerOptions
    Inherits ADbasic6.FMuster

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ComboBoxSystem = New System.Windows.Forms.ComboBox
        Me.ComboBoxProcessor = New System.Windows.Forms.ComboBox
        Me.CheckBoxLoadStandard = New System.Windows.Forms.CheckBox
        Me.CheckBoxAutostart = New System.Windows.Forms.CheckBox
        Me.CheckBoxRemember = New System.Windows.Forms.CheckBox
        Me.ButtonOK = New System.Windows.Forms.Button
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.DreiDLinie1 = New ADbasic6.DreiDLinie
        Me.DreiDLinie2 = New ADbasic6.DreiDLinie
        Me.CheckBoxDoNotUse = New System.Windows.Forms.CheckBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.DeviceComboBox1 = New AlreVia.ADtools.DeviceComboBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(11, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(44, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "System:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(11, 35)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(57, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Processor:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(11, 64)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(64, 13)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Device No.:"
        '
        'ComboBoxSystem
        '
        Me.ComboBoxSystem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxSystem.FormattingEnabled = True
        Me.ComboBoxSystem.Location = New System.Drawing.Point(101, 5)
        Me.ComboBoxSystem.Name = "ComboBoxSystem"
        Me.ComboBoxSystem.Size = New System.Drawing.Size(120, 21)
        Me.ComboBoxSystem.TabIndex = 1
        '
        'ComboBoxProcessor
        '
        Me.ComboBoxProcessor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboBoxProcessor.FormattingEnabled = True
        Me.ComboBoxProcessor.Items.AddRange(New Object() {"T2", "T4", "T5", "T8", "T9", "T10", "T11"})
        Me.ComboBoxProcessor.Location = New System.Drawing.Point(101, 32)
        Me.ComboBoxProcessor.Name = "ComboBoxProcessor"
        Me.ComboBoxProcessor.Size = New System.Drawing.Size(120, 21)
        Me.ComboBoxProcessor.TabIndex = 3
        '
        'CheckBoxLoadStandard
        '
        Me.CheckBoxLoadStandard.AutoSize = True
        Me.CheckBoxLoadStandard.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBoxLoadStandard.Location = New System.Drawing.Point(14, 129)
        Me.CheckBoxLoadStandard.Name = "CheckBoxLoadStandard"
        Me.CheckBoxLoadStandard.Size = New System.Drawing.Size(144, 17)
        Me.CheckBoxLoadStandard.TabIndex = 9
        Me.CheckBoxLoadStandard.Text = "Load Standardprocesses"
        Me.CheckBoxLoadStandard.UseVisualStyleBackColor = True
        '
        'CheckBoxAutostart
        '
        Me.CheckBoxAutostart.AutoSize = True
        Me.CheckBoxAutostart.Location = New System.Drawing.Point(14, 152)
        Me.CheckBoxAutostart.Name = "CheckBoxAutostart"
        Me.CheckBoxAutostart.Size = New System.Drawing.Size(68, 17)
        Me.CheckBoxAutostart.TabIndex = 10
        Me.CheckBoxAutostart.Text = "Autostart"
        Me.CheckBoxAutostart.UseVisualStyleBackColor = True
        '
        'CheckBoxRemember
        '
        Me.CheckBoxRemember.AutoSize = True
        Me.CheckBoxRemember.Location = New System.Drawing.Point(14, 175)
        Me.CheckBoxRemember.Name = "CheckBoxRemember"
        Me.CheckBoxRemember.Size = New System.Drawing.Size(134, 17)
        Me.CheckBoxRemember.TabIndex = 11
        Me.CheckBoxRemember.Text = "Remember Device No."
        Me.CheckBoxRemember.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ButtonOK.Location = New System.Drawing.Point(65, 227)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 12
        Me.ButtonOK.Text = "&OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.CausesValidation = False
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(146, 227)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 13
        Me.ButtonCancel.Text = "&Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'DreiDLinie1
        '
        Me.DreiDLinie1.Location = New System.Drawing.Point(12, 108)
        Me.DreiDLinie1.Name = "DreiDLinie1"
        Me.DreiDLinie1.Size = New System.Drawing.Size(209, 15)
        Me.DreiDLinie1.TabIndex = 14
        Me.DreiDLinie1.Text = "DreiDLinie1"
        '
        'DreiDLinie2
        '
        Me.DreiDLinie2.Location = New System.Drawing.Point(11, 198)
        Me.DreiDLinie2.Name = "DreiDLinie2"
        Me.DreiDLinie2.Size = New System.Drawing.Size(210, 15)
        Me.DreiDLinie2.TabIndex = 15
        Me.DreiDLinie2.Text = "DreiDLinie2"
        '
        'CheckBoxDoNotUse
        '
        Me.CheckBoxDoNotUse.AutoSize = True
        Me.CheckBoxDoNotUse.Location = New System.Drawing.Point(14, 92)
        Me.CheckBoxDoNotUse.Name = "CheckBoxDoNotUse"
        Me.CheckBoxDoNotUse.Size = New System.Drawing.Size(157, 17)
        Me.CheckBoxDoNotUse.TabIndex = 8
        Me.CheckBoxDoNotUse.Text = "Do Not Access The Device"
        Me.CheckBoxDoNotUse.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(195, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(26, 13)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Hex"
        '
        'DeviceComboBox1
        '
        Me.DeviceComboBox1.ItemHeight = 18
        Me.DeviceComboBox1.Location = New System.Drawing.Point(101, 59)
        Me.DeviceComboBox1.Name = "DeviceComboBox1"
        Me.DeviceComboBox1.Size = New System.Drawing.Size(88, 24)
        Me.DeviceComboBox1.TabIndex = 17
        '
        'FCompilerOptions
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoSize = True
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(232, 261)
        Me.Controls.Add(Me.DeviceComboBox1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.CheckBoxDoNotUse)
        Me.Controls.Add(Me.DreiDLinie2)
        Me.Controls.Add(Me.DreiDLinie1)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.CheckBoxRemember)
        Me.Controls.Add(Me.CheckBoxAutostart)
        Me.Controls.Add(Me.CheckBoxLoadStandard)
        Me.Controls.Add(Me.ComboBoxProcessor)
        Me.Controls.Add(Me.ComboBoxSystem)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Name = "FCompilerOptions"
        Me.Text = "Compiler Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBoxSystem As System.Windows.Forms.ComboBox
    Friend WithEvents ComboBoxProcessor As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxLoadStandard As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxAutostart As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxRemember As System.Windows.Forms.CheckBox
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents DreiDLinie1 As ADbasic6.DreiDLinie
    Friend WithEvents DreiDLinie2 As ADbasic6.DreiDLinie
    Friend WithEvents CheckBoxDoNotUse As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DeviceComboBox1 As AlreVia.ADtools.DeviceComboBox

End Class
End Namespace
