Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FBootloader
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
        Me.BClose = New System.Windows.Forms.Button()
        Me.BLoad = New System.Windows.Forms.Button()
        Me.BEnable = New System.Windows.Forms.Button()
        Me.BDisable = New System.Windows.Forms.Button()
        Me.DreiDLinie1 = New ADbasic6.DreiDLinie()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LEnabled = New System.Windows.Forms.Label()
        Me.DreiDLinie2 = New ADbasic6.DreiDLinie()
        Me.LFile = New System.Windows.Forms.Label()
        Me.PB = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'BClose
        '
        Me.BClose.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BClose.Location = New System.Drawing.Point(232, 162)
        Me.BClose.Name = "BClose"
        Me.BClose.Size = New System.Drawing.Size(75, 23)
        Me.BClose.TabIndex = 5
        Me.BClose.Text = "&Close"
        Me.BClose.UseVisualStyleBackColor = True
        '
        'BLoad
        '
        Me.BLoad.Location = New System.Drawing.Point(12, 12)
        Me.BLoad.Name = "BLoad"
        Me.BLoad.Size = New System.Drawing.Size(128, 23)
        Me.BLoad.TabIndex = 7
        Me.BLoad.Text = "Load Bootloader..."
        Me.BLoad.UseVisualStyleBackColor = True
        '
        'BEnable
        '
        Me.BEnable.Enabled = False
        Me.BEnable.Location = New System.Drawing.Point(181, 111)
        Me.BEnable.Name = "BEnable"
        Me.BEnable.Size = New System.Drawing.Size(126, 23)
        Me.BEnable.TabIndex = 8
        Me.BEnable.Text = "Enable Bootloader"
        Me.BEnable.UseVisualStyleBackColor = True
        '
        'BDisable
        '
        Me.BDisable.Location = New System.Drawing.Point(12, 111)
        Me.BDisable.Name = "BDisable"
        Me.BDisable.Size = New System.Drawing.Size(130, 23)
        Me.BDisable.TabIndex = 9
        Me.BDisable.Text = "Disable Bootloader"
        Me.BDisable.UseVisualStyleBackColor = True
        '
        'DreiDLinie1
        '
        Me.DreiDLinie1.Location = New System.Drawing.Point(12, 41)
        Me.DreiDLinie1.Name = "DreiDLinie1"
        Me.DreiDLinie1.Size = New System.Drawing.Size(295, 13)
        Me.DreiDLinie1.TabIndex = 10
        Me.DreiDLinie1.Text = "DreiDLinie1"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(139, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "The Bootloader is currently :"
        '
        'LEnabled
        '
        Me.LEnabled.AutoSize = True
        Me.LEnabled.Location = New System.Drawing.Point(157, 57)
        Me.LEnabled.Name = "LEnabled"
        Me.LEnabled.Size = New System.Drawing.Size(46, 13)
        Me.LEnabled.TabIndex = 12
        Me.LEnabled.Text = "Enabled"
        '
        'DreiDLinie2
        '
        Me.DreiDLinie2.Location = New System.Drawing.Point(12, 140)
        Me.DreiDLinie2.Name = "DreiDLinie2"
        Me.DreiDLinie2.Size = New System.Drawing.Size(295, 13)
        Me.DreiDLinie2.TabIndex = 13
        Me.DreiDLinie2.Text = "DreiDLinie2"
        '
        'LFile
        '
        Me.LFile.AutoSize = True
        Me.LFile.Location = New System.Drawing.Point(12, 80)
        Me.LFile.Name = "LFile"
        Me.LFile.Size = New System.Drawing.Size(10, 13)
        Me.LFile.TabIndex = 14
        Me.LFile.Text = "-"
        '
        'PB
        '
        Me.PB.Location = New System.Drawing.Point(17, 162)
        Me.PB.Name = "PB"
        Me.PB.Size = New System.Drawing.Size(209, 23)
        Me.PB.TabIndex = 15
        Me.PB.Visible = False
        '
        'FBootloader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(318, 196)
        Me.Controls.Add(Me.PB)
        Me.Controls.Add(Me.BEnable)
        Me.Controls.Add(Me.LFile)
        Me.Controls.Add(Me.BClose)
        Me.Controls.Add(Me.LEnabled)
        Me.Controls.Add(Me.BLoad)
        Me.Controls.Add(Me.DreiDLinie2)
        Me.Controls.Add(Me.DreiDLinie1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.BDisable)
        Me.Name = "FBootloader"
        Me.Text = "Bootloader"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BClose As System.Windows.Forms.Button
    Friend WithEvents BLoad As System.Windows.Forms.Button
    Friend WithEvents BEnable As System.Windows.Forms.Button
    Friend WithEvents BDisable As System.Windows.Forms.Button
    Friend WithEvents DreiDLinie1 As ADbasic6.DreiDLinie
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LEnabled As System.Windows.Forms.Label
    Friend WithEvents DreiDLinie2 As ADbasic6.DreiDLinie
    Friend WithEvents LFile As System.Windows.Forms.Label
    Friend WithEvents PB As System.Windows.Forms.ProgressBar

End Class
End Namespace
