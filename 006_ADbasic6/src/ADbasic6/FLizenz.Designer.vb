Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FLizenz
    Inherits ADbasic6.FMuster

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
    Me.Label2 = New System.Windows.Forms.Label()
    Me.TBLizens = New System.Windows.Forms.TextBox()
    Me.Label1 = New System.Windows.Forms.Label()
    Me.ButtonCancel = New System.Windows.Forms.Button()
    Me.ButtonOK = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'Label2
    '
    Me.Label2.AutoSize = True
    Me.Label2.Location = New System.Drawing.Point(11, 66)
    Me.Label2.Name = "Label2"
    Me.Label2.Size = New System.Drawing.Size(64, 13)
    Me.Label2.TabIndex = 22
    Me.Label2.Text = "Licensekey:"
    '
    'TBLizens
    '
    Me.TBLizens.Location = New System.Drawing.Point(81, 63)
    Me.TBLizens.Name = "TBLizens"
    Me.TBLizens.Size = New System.Drawing.Size(156, 20)
    Me.TBLizens.TabIndex = 21
    '
    'Label1
    '
    Me.Label1.Location = New System.Drawing.Point(10, 12)
    Me.Label1.Name = "Label1"
    Me.Label1.Size = New System.Drawing.Size(227, 48)
    Me.Label1.TabIndex = 20
    Me.Label1.Text = "Please enter the license key:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Without license key A" & _
        "Dbasic starts in demo" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "mode and cannot make binary files."
    '
    'ButtonCancel
    '
    Me.ButtonCancel.CausesValidation = False
    Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.ButtonCancel.Location = New System.Drawing.Point(162, 89)
    Me.ButtonCancel.Name = "ButtonCancel"
    Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
    Me.ButtonCancel.TabIndex = 19
    Me.ButtonCancel.Text = "&Cancel"
    Me.ButtonCancel.UseVisualStyleBackColor = True
    '
    'ButtonOK
    '
    Me.ButtonOK.Location = New System.Drawing.Point(81, 89)
    Me.ButtonOK.Name = "ButtonOK"
    Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
    Me.ButtonOK.TabIndex = 18
    Me.ButtonOK.Text = "&OK"
    Me.ButtonOK.UseVisualStyleBackColor = True
    '
    'FLizenz
    '
    Me.AcceptButton = Me.ButtonOK
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.CancelButton = Me.ButtonCancel
    Me.ClientSize = New System.Drawing.Size(248, 123)
    Me.Controls.Add(Me.Label2)
    Me.Controls.Add(Me.TBLizens)
    Me.Controls.Add(Me.Label1)
    Me.Controls.Add(Me.ButtonCancel)
    Me.Controls.Add(Me.ButtonOK)
    Me.Name = "FLizenz"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "Licensekey"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents Label2 As System.Windows.Forms.Label
  Friend WithEvents TBLizens As System.Windows.Forms.TextBox
  Friend WithEvents Label1 As System.Windows.Forms.Label
  Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
End Class
End Namespace
