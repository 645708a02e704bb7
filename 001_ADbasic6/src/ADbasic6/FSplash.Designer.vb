Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FSplash
    Inherits System.Windows.Forms.Form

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
        Me.LProduct = New System.Windows.Forms.Label
        Me.LVersion = New System.Windows.Forms.Label
        Me.LCopyright = New System.Windows.Forms.Label
        Me.LLaden = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LProduct
        '
        Me.LProduct.BackColor = System.Drawing.Color.Transparent
        Me.LProduct.Font = New System.Drawing.Font("Microsoft Sans Serif", 24.0!, System.Drawing.FontStyle.Bold)
        Me.LProduct.Location = New System.Drawing.Point(20, 40)
        Me.LProduct.Name = "LProduct"
        Me.LProduct.Size = New System.Drawing.Size(400, 44)
        Me.LProduct.TabIndex = 0
        Me.LProduct.Text = "ADbasic"
        '
        'LVersion
        '
        Me.LVersion.BackColor = System.Drawing.Color.Transparent
        Me.LVersion.Location = New System.Drawing.Point(24, 96)
        Me.LVersion.Name = "LVersion"
        Me.LVersion.Size = New System.Drawing.Size(396, 20)
        Me.LVersion.TabIndex = 1
        Me.LVersion.Text = "Version"
        '
        'LCopyright
        '
        Me.LCopyright.BackColor = System.Drawing.Color.Transparent
        Me.LCopyright.Location = New System.Drawing.Point(24, 120)
        Me.LCopyright.Name = "LCopyright"
        Me.LCopyright.Size = New System.Drawing.Size(396, 20)
        Me.LCopyright.TabIndex = 2
        Me.LCopyright.Text = "Copyright"
        '
        'LLaden
        '
        Me.LLaden.BackColor = System.Drawing.Color.Transparent
        Me.LLaden.Location = New System.Drawing.Point(24, 210)
        Me.LLaden.Name = "LLaden"
        Me.LLaden.Size = New System.Drawing.Size(396, 20)
        Me.LLaden.TabIndex = 3
        Me.LLaden.Text = "Loading ..."
        '
        'FSplash
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.BackgroundImage = My.Resources.ADbasic6Splash
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(440, 250)
        Me.Controls.Add(Me.LProduct)
        Me.Controls.Add(Me.LVersion)
        Me.Controls.Add(Me.LCopyright)
        Me.Controls.Add(Me.LLaden)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FSplash"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FSplash"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LProduct As System.Windows.Forms.Label
    Friend WithEvents LVersion As System.Windows.Forms.Label
    Friend WithEvents LCopyright As System.Windows.Forms.Label
    Friend WithEvents LLaden As System.Windows.Forms.Label
End Class
End Namespace
