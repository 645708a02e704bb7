Namespace ADbasic5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCompiler : Inherits FMuster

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
        Me.ProgressBar = New System.Windows.Forms.ProgressBar
        Me.BCancel = New System.Windows.Forms.Button
        Me.LProzent = New System.Windows.Forms.Label
        Me.BackgroundWorker = New System.ComponentModel.BackgroundWorker
        Me.SuspendLayout()
        '
        'ProgressBar
        '
        Me.ProgressBar.Location = New System.Drawing.Point(11, 29)
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.Size = New System.Drawing.Size(338, 23)
        Me.ProgressBar.TabIndex = 0
        '
        'BCancel
        '
        Me.BCancel.Location = New System.Drawing.Point(274, 58)
        Me.BCancel.Name = "BCancel"
        Me.BCancel.Size = New System.Drawing.Size(75, 23)
        Me.BCancel.TabIndex = 1
        Me.BCancel.Text = "Cancel"
        Me.BCancel.UseVisualStyleBackColor = True
        '
        'LProzent
        '
        Me.LProzent.AutoSize = True
        Me.LProzent.Location = New System.Drawing.Point(170, 8)
        Me.LProzent.Name = "LProzent"
        Me.LProzent.Size = New System.Drawing.Size(24, 13)
        Me.LProzent.TabIndex = 3
        Me.LProzent.Text = "0 %"
        '
        'BackgroundWorker
        '
        Me.BackgroundWorker.WorkerReportsProgress = True
        Me.BackgroundWorker.WorkerSupportsCancellation = True
        '
        'FCompiler
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(360, 92)
        Me.ControlBox = False
        Me.Controls.Add(Me.LProzent)
        Me.Controls.Add(Me.BCancel)
        Me.Controls.Add(Me.ProgressBar)
        Me.Name = "FCompiler"
        Me.Text = "Compiler"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents BCancel As System.Windows.Forms.Button
    Friend WithEvents LProzent As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker As System.ComponentModel.BackgroundWorker
End Class
End Namespace
