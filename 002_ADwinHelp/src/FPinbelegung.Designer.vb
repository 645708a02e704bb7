<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPinbelegung
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.WB1 = New System.Windows.Forms.WebBrowser
        Me.SuspendLayout()
        '
        'WB1
        '
        Me.WB1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.WB1.Location = New System.Drawing.Point(0, 0)
        Me.WB1.MinimumSize = New System.Drawing.Size(20, 20)
        Me.WB1.Name = "WB1"
        Me.WB1.Size = New System.Drawing.Size(483, 469)
        Me.WB1.TabIndex = 0
        '
        'FPinbelegung
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(483, 469)
        Me.Controls.Add(Me.WB1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "FPinbelegung"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "pinout"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents WB1 As System.Windows.Forms.WebBrowser
End Class
