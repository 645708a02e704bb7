Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FStopAndWaitForStop
    Inherits ADbasic6.FMuster

    'Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.LText = New System.Windows.Forms.Label
        Me.PBWarten = New System.Windows.Forms.ProgressBar
        Me.ButtonCancel = New System.Windows.Forms.Button
        Me.TWarten = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'LText
        '
        Me.LText.AutoSize = True
        Me.LText.Location = New System.Drawing.Point(11, 11)
        Me.LText.Name = "LText"
        Me.LText.Size = New System.Drawing.Size(180, 13)
        Me.LText.TabIndex = 0
        Me.LText.Text = "Waiting for process to stop ..."
        '
        'PBWarten
        '
        Me.PBWarten.Location = New System.Drawing.Point(11, 34)
        Me.PBWarten.Name = "PBWarten"
        Me.PBWarten.Size = New System.Drawing.Size(260, 16)
        Me.PBWarten.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.PBWarten.TabIndex = 1
        '
        'ButtonCancel
        '
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(196, 60)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 2
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'TWarten
        '
        Me.TWarten.Interval = 100
        '
        'FStopAndWaitForStop
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(282, 94)
        Me.ControlBox = False
        Me.Controls.Add(Me.LText)
        Me.Controls.Add(Me.PBWarten)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Name = "FStopAndWaitForStop"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Stop Process"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LText As System.Windows.Forms.Label
    Friend WithEvents PBWarten As System.Windows.Forms.ProgressBar
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents TWarten As System.Windows.Forms.Timer
End Class
End Namespace
