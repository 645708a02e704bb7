Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FFehler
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
    Me.P1 = New System.Windows.Forms.Panel
    Me.LFehler = New System.Windows.Forms.Label
    Me.PictureBox1 = New System.Windows.Forms.PictureBox
    Me.P3 = New System.Windows.Forms.Panel
    Me.LHinweis = New System.Windows.Forms.Label
    Me.TBFehler = New System.Windows.Forms.TextBox
    Me.P2 = New System.Windows.Forms.Panel
    Me.BClipboard = New System.Windows.Forms.Button
    Me.BDetails = New System.Windows.Forms.Button
    Me.BOK = New System.Windows.Forms.Button
    Me.DreiDLinie1 = New ADbasic6.DreiDLinie
    Me.P1.SuspendLayout()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.P3.SuspendLayout()
    Me.P2.SuspendLayout()
    Me.SuspendLayout()
    '
    'P1
    '
    Me.P1.Controls.Add(Me.LFehler)
    Me.P1.Controls.Add(Me.PictureBox1)
    Me.P1.Dock = System.Windows.Forms.DockStyle.Top
    Me.P1.Location = New System.Drawing.Point(0, 0)
    Me.P1.Name = "P1"
    Me.P1.Size = New System.Drawing.Size(451, 121)
    Me.P1.TabIndex = 0
    '
    'LFehler
    '
    Me.LFehler.AutoSize = True
    Me.LFehler.Location = New System.Drawing.Point(63, 12)
    Me.LFehler.Name = "LFehler"
    Me.LFehler.Size = New System.Drawing.Size(39, 13)
    Me.LFehler.TabIndex = 1
    Me.LFehler.Text = "Label2"
    '
    'PictureBox1
    '
    Me.PictureBox1.Image = My.Resources.Resources.error3232
    Me.PictureBox1.Location = New System.Drawing.Point(15, 12)
    Me.PictureBox1.Name = "PictureBox1"
    Me.PictureBox1.Size = New System.Drawing.Size(32, 32)
    Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
    Me.PictureBox1.TabIndex = 0
    Me.PictureBox1.TabStop = False
    '
    'P3
    '
    Me.P3.Controls.Add(Me.DreiDLinie1)
    Me.P3.Controls.Add(Me.LHinweis)
    Me.P3.Controls.Add(Me.TBFehler)
    Me.P3.Dock = System.Windows.Forms.DockStyle.Fill
    Me.P3.Location = New System.Drawing.Point(0, 121)
    Me.P3.Name = "P3"
    Me.P3.Size = New System.Drawing.Size(451, 323)
    Me.P3.TabIndex = 1
    '
    'LHinweis
    '
    Me.LHinweis.AutoSize = True
    Me.LHinweis.Location = New System.Drawing.Point(9, 13)
    Me.LHinweis.Name = "LHinweis"
    Me.LHinweis.Size = New System.Drawing.Size(358, 52)
    Me.LHinweis.TabIndex = 3
    Me.LHinweis.Text = "An error occured." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & " " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "If you want to inform us of this error" & _
        ", please copy the error message via the" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "clipboard to your e-mail program and send the e-mail to support@vendor" & _
        ".example"
    '
    'TBFehler
    '
    Me.TBFehler.BackColor = System.Drawing.SystemColors.Control
    Me.TBFehler.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.TBFehler.Location = New System.Drawing.Point(0, 80)
    Me.TBFehler.Multiline = True
    Me.TBFehler.Name = "TBFehler"
    Me.TBFehler.ScrollBars = System.Windows.Forms.ScrollBars.Both
    Me.TBFehler.Size = New System.Drawing.Size(451, 243)
    Me.TBFehler.TabIndex = 1
    '
    'P2
    '
    Me.P2.Controls.Add(Me.BClipboard)
    Me.P2.Controls.Add(Me.BDetails)
    Me.P2.Controls.Add(Me.BOK)
    Me.P2.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.P2.Location = New System.Drawing.Point(0, 444)
    Me.P2.Name = "P2"
    Me.P2.Size = New System.Drawing.Size(451, 40)
    Me.P2.TabIndex = 2
    '
    'BClipboard
    '
    Me.BClipboard.Location = New System.Drawing.Point(12, 5)
    Me.BClipboard.Name = "BClipboard"
    Me.BClipboard.Size = New System.Drawing.Size(122, 23)
    Me.BClipboard.TabIndex = 2
    Me.BClipboard.Text = "Copy to clipboard"
    Me.BClipboard.UseVisualStyleBackColor = True
    '
    'BDetails
    '
    Me.BDetails.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BDetails.Location = New System.Drawing.Point(283, 5)
    Me.BDetails.Name = "BDetails"
    Me.BDetails.Size = New System.Drawing.Size(75, 23)
    Me.BDetails.TabIndex = 1
    Me.BDetails.Text = "Details >>"
    Me.BDetails.UseVisualStyleBackColor = True
    '
    'BOK
    '
    Me.BOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.BOK.DialogResult = System.Windows.Forms.DialogResult.OK
    Me.BOK.Location = New System.Drawing.Point(364, 5)
    Me.BOK.Name = "BOK"
    Me.BOK.Size = New System.Drawing.Size(75, 23)
    Me.BOK.TabIndex = 0
    Me.BOK.Text = "&OK"
    Me.BOK.UseVisualStyleBackColor = True
    '
    'DreiDLinie1
    '
    Me.DreiDLinie1.Dock = System.Windows.Forms.DockStyle.Top
    Me.DreiDLinie1.Location = New System.Drawing.Point(0, 0)
    Me.DreiDLinie1.Name = "DreiDLinie1"
    Me.DreiDLinie1.Size = New System.Drawing.Size(451, 10)
    Me.DreiDLinie1.TabIndex = 4
    Me.DreiDLinie1.Text = "DreiDLinie1"
    '
    'FFehler
    '
    Me.AcceptButton = Me.BOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(451, 484)
    Me.Controls.Add(Me.P3)
    Me.Controls.Add(Me.P1)
    Me.Controls.Add(Me.P2)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "FFehler"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "ADbasic"
    Me.P1.ResumeLayout(False)
    Me.P1.PerformLayout()
    CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
    Me.P3.ResumeLayout(False)
    Me.P3.PerformLayout()
    Me.P2.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents P1 As System.Windows.Forms.Panel
  Friend WithEvents P3 As System.Windows.Forms.Panel
  Friend WithEvents P2 As System.Windows.Forms.Panel
  Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
  Friend WithEvents TBFehler As System.Windows.Forms.TextBox
  Friend WithEvents LFehler As System.Windows.Forms.Label
  Friend WithEvents BDetails As System.Windows.Forms.Button
  Friend WithEvents BOK As System.Windows.Forms.Button
  Friend WithEvents BClipboard As System.Windows.Forms.Button
  Friend WithEvents LHinweis As System.Windows.Forms.Label
  Friend WithEvents DreiDLinie1 As ADbasic6.DreiDLinie
End Class
End Namespace
