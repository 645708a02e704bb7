Namespace ADbasic5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FAboutBox
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents LabelProductName As System.Windows.Forms.Label
    Friend WithEvents LabelVersion As System.Windows.Forms.Label
    Friend WithEvents LabelCompanyName As System.Windows.Forms.Label
    Friend WithEvents LabelCopyright As System.Windows.Forms.Label

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LogoPictureBox = New System.Windows.Forms.PictureBox
        Me.LabelProductName = New System.Windows.Forms.Label
        Me.LabelVersion = New System.Windows.Forms.Label
        Me.LabelCopyright = New System.Windows.Forms.Label
        Me.LabelCompanyName = New System.Windows.Forms.Label
        Me.LabelLicense = New System.Windows.Forms.Label
        Me.BLizensAendern = New System.Windows.Forms.Button
        Me.BOK = New System.Windows.Forms.Button
        Me.LabelCompilerVersion = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LabelLicenseTestkey = New System.Windows.Forms.Label
        Me.LabelLicenseMatlab = New System.Windows.Forms.Label
        Me.LabelLicenseTiCobasic = New System.Windows.Forms.Label
        Me.LabelLicenseADbasic = New System.Windows.Forms.Label
        Me.LabelDescription = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.LinkLabelOnlineHelp = New System.Windows.Forms.LinkLabel
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.DreiDLinie1 = New ADbasic5.DreiDLinie
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'LogoPictureBox
        '
        Me.LogoPictureBox.Location = New System.Drawing.Point(7, 9)
        Me.LogoPictureBox.Name = "LogoPictureBox"
        Me.LogoPictureBox.Size = New System.Drawing.Size(193, 247)
        Me.LogoPictureBox.TabIndex = 0
        Me.LogoPictureBox.TabStop = False
        '
        'LabelProductName
        '
        Me.LabelProductName.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelProductName.Location = New System.Drawing.Point(0, 0)
        Me.LabelProductName.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.LabelProductName.Name = "LabelProductName"
        Me.LabelProductName.Size = New System.Drawing.Size(284, 21)
        Me.LabelProductName.TabIndex = 0
        Me.LabelProductName.Text = "ADbasic 5.0"
        Me.LabelProductName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelVersion
        '
        Me.LabelVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelVersion.Location = New System.Drawing.Point(0, 21)
        Me.LabelVersion.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.LabelVersion.Name = "LabelVersion"
        Me.LabelVersion.Size = New System.Drawing.Size(284, 21)
        Me.LabelVersion.TabIndex = 0
        Me.LabelVersion.Text = "Version 0.001 beta"
        Me.LabelVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCopyright
        '
        Me.LabelCopyright.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelCopyright.Location = New System.Drawing.Point(0, 42)
        Me.LabelCopyright.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.LabelCopyright.Name = "LabelCopyright"
        Me.LabelCopyright.Size = New System.Drawing.Size(284, 21)
        Me.LabelCopyright.TabIndex = 0
        Me.LabelCopyright.Text = "Copyright 2006"
        Me.LabelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelCompanyName
        '
        Me.LabelCompanyName.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelCompanyName.Location = New System.Drawing.Point(0, 63)
        Me.LabelCompanyName.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.LabelCompanyName.Name = "LabelCompanyName"
        Me.LabelCompanyName.Size = New System.Drawing.Size(284, 21)
        Me.LabelCompanyName.TabIndex = 0
        Me.LabelCompanyName.Text = "Example Instruments Inc."
        Me.LabelCompanyName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLicense
        '
        Me.LabelLicense.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelLicense.Location = New System.Drawing.Point(3, 35)
        Me.LabelLicense.Name = "LabelLicense"
        Me.LabelLicense.Size = New System.Drawing.Size(275, 19)
        Me.LabelLicense.TabIndex = 1
        Me.LabelLicense.Text = "Licensed by:"
        Me.LabelLicense.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BLizensAendern
        '
        Me.BLizensAendern.Location = New System.Drawing.Point(3, 13)
        Me.BLizensAendern.Name = "BLizensAendern"
        Me.BLizensAendern.Size = New System.Drawing.Size(112, 24)
        Me.BLizensAendern.TabIndex = 4
        Me.BLizensAendern.Text = "Change License..."
        Me.BLizensAendern.UseVisualStyleBackColor = True
        '
        'BOK
        '
        Me.BOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BOK.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BOK.Location = New System.Drawing.Point(411, 14)
        Me.BOK.Name = "BOK"
        Me.BOK.Size = New System.Drawing.Size(75, 23)
        Me.BOK.TabIndex = 3
        Me.BOK.Text = "&OK"
        '
        'LabelCompilerVersion
        '
        Me.LabelCompilerVersion.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelCompilerVersion.Location = New System.Drawing.Point(0, 84)
        Me.LabelCompilerVersion.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.LabelCompilerVersion.Name = "LabelCompilerVersion"
        Me.LabelCompilerVersion.Size = New System.Drawing.Size(284, 21)
        Me.LabelCompilerVersion.TabIndex = 3
        Me.LabelCompilerVersion.Text = "Compiler"
        Me.LabelCompilerVersion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.LabelDescription)
        Me.Panel2.Controls.Add(Me.LabelCompilerVersion)
        Me.Panel2.Controls.Add(Me.LabelCompanyName)
        Me.Panel2.Controls.Add(Me.LabelCopyright)
        Me.Panel2.Controls.Add(Me.LabelVersion)
        Me.Panel2.Controls.Add(Me.LabelProductName)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(205, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(284, 262)
        Me.Panel2.TabIndex = 1
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LinkLabelOnlineHelp)
        Me.GroupBox1.Controls.Add(Me.LabelLicenseMatlab)
        Me.GroupBox1.Controls.Add(Me.LabelLicenseTiCobasic)
        Me.GroupBox1.Controls.Add(Me.LabelLicenseADbasic)
        Me.GroupBox1.Controls.Add(Me.Panel4)
        Me.GroupBox1.Controls.Add(Me.LabelLicense)
        Me.GroupBox1.Controls.Add(Me.LabelLicenseTestkey)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 136)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(281, 120)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Licenses"
        '
        'LabelLicenseTestkey
        '
        Me.LabelLicenseTestkey.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelLicenseTestkey.Location = New System.Drawing.Point(3, 16)
        Me.LabelLicenseTestkey.Name = "LabelLicenseTestkey"
        Me.LabelLicenseTestkey.Size = New System.Drawing.Size(275, 19)
        Me.LabelLicenseTestkey.TabIndex = 8
        Me.LabelLicenseTestkey.Text = "Testkey"
        Me.LabelLicenseTestkey.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLicenseMatlab
        '
        Me.LabelLicenseMatlab.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelLicenseMatlab.Location = New System.Drawing.Point(3, 98)
        Me.LabelLicenseMatlab.Name = "LabelLicenseMatlab"
        Me.LabelLicenseMatlab.Size = New System.Drawing.Size(275, 19)
        Me.LabelLicenseMatlab.TabIndex = 7
        Me.LabelLicenseMatlab.Text = "Matlab"
        Me.LabelLicenseMatlab.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLicenseTiCobasic
        '
        Me.LabelLicenseTiCobasic.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelLicenseTiCobasic.Location = New System.Drawing.Point(3, 79)
        Me.LabelLicenseTiCobasic.Name = "LabelLicenseTiCobasic"
        Me.LabelLicenseTiCobasic.Size = New System.Drawing.Size(275, 19)
        Me.LabelLicenseTiCobasic.TabIndex = 6
        Me.LabelLicenseTiCobasic.Text = "TiCobasic"
        Me.LabelLicenseTiCobasic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelLicenseADbasic
        '
        Me.LabelLicenseADbasic.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelLicenseADbasic.Location = New System.Drawing.Point(3, 60)
        Me.LabelLicenseADbasic.Name = "LabelLicenseADbasic"
        Me.LabelLicenseADbasic.Size = New System.Drawing.Size(275, 19)
        Me.LabelLicenseADbasic.TabIndex = 5
        Me.LabelLicenseADbasic.Text = "ADbasic#Yes#Version: 5.0"
        Me.LabelLicenseADbasic.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LabelDescription
        '
        Me.LabelDescription.Dock = System.Windows.Forms.DockStyle.Top
        Me.LabelDescription.Location = New System.Drawing.Point(0, 105)
        Me.LabelDescription.Margin = New System.Windows.Forms.Padding(6, 0, 3, 0)
        Me.LabelDescription.Name = "LabelDescription"
        Me.LabelDescription.Size = New System.Drawing.Size(284, 21)
        Me.LabelDescription.TabIndex = 5
        Me.LabelDescription.Text = "Description"
        Me.LabelDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.LogoPictureBox)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(489, 262)
        Me.Panel1.TabIndex = 2
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.DreiDLinie1)
        Me.Panel3.Controls.Add(Me.BOK)
        Me.Panel3.Controls.Add(Me.BLizensAendern)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(3, 265)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(489, 40)
        Me.Panel3.TabIndex = 3
        '
        'LinkLabelOnlineHelp
        '
        Me.LinkLabelOnlineHelp.AutoSize = True
        Me.LinkLabelOnlineHelp.Location = New System.Drawing.Point(191, 54)
        Me.LinkLabelOnlineHelp.Name = "LinkLabelOnlineHelp"
        Me.LinkLabelOnlineHelp.Size = New System.Drawing.Size(78, 13)
        Me.LinkLabelOnlineHelp.TabIndex = 9
        Me.LinkLabelOnlineHelp.TabStop = True
        Me.LinkLabelOnlineHelp.Text = "see online help"
        Me.LinkLabelOnlineHelp.Visible = False
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(3, 54)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(275, 6)
        Me.Panel4.TabIndex = 10
        '
        'DreiDLinie1
        '
        Me.DreiDLinie1.Dock = System.Windows.Forms.DockStyle.Top
        Me.DreiDLinie1.Location = New System.Drawing.Point(0, 0)
        Me.DreiDLinie1.Name = "DreiDLinie1"
        Me.DreiDLinie1.Size = New System.Drawing.Size(489, 10)
        Me.DreiDLinie1.TabIndex = 4
        Me.DreiDLinie1.Text = "DreiDLinie1"
        '
        'FAboutBox
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(495, 308)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel3)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FAboutBox"
        Me.Padding = New System.Windows.Forms.Padding(3)
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About ADbasic 5.0"
        CType(Me.LogoPictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LogoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents LabelLicense As System.Windows.Forms.Label
    Friend WithEvents BLizensAendern As System.Windows.Forms.Button
    Friend WithEvents BOK As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LabelCompilerVersion As System.Windows.Forms.Label
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents LabelDescription As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelLicenseTestkey As System.Windows.Forms.Label
    Friend WithEvents LabelLicenseMatlab As System.Windows.Forms.Label
    Friend WithEvents LabelLicenseTiCobasic As System.Windows.Forms.Label
    Friend WithEvents LabelLicenseADbasic As System.Windows.Forms.Label
    Friend WithEvents DreiDLinie1 As ADbasic5.DreiDLinie
    Friend WithEvents LinkLabelOnlineHelp As System.Windows.Forms.LinkLabel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel

End Class
End Namespace
