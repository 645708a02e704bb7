<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FHilfeInfo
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
        Me.BAbbruch = New System.Windows.Forms.Button
        Me.LInfo = New System.Windows.Forms.Label
        Me.TBInfo = New System.Windows.Forms.TextBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BAbbruch
        '
        Me.BAbbruch.Location = New System.Drawing.Point(12, 7)
        Me.BAbbruch.Name = "BAbbruch"
        Me.BAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.BAbbruch.TabIndex = 0
        Me.BAbbruch.Text = "Abbruch"
        Me.BAbbruch.UseVisualStyleBackColor = True
        '
        'LInfo
        '
        Me.LInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.LInfo.Location = New System.Drawing.Point(0, 0)
        Me.LInfo.Name = "LInfo"
        Me.LInfo.Size = New System.Drawing.Size(553, 61)
        Me.LInfo.TabIndex = 1
        Me.LInfo.Text = "-"
        '
        'TBInfo
        '
        Me.TBInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TBInfo.Location = New System.Drawing.Point(0, 61)
        Me.TBInfo.Multiline = True
        Me.TBInfo.Name = "TBInfo"
        Me.TBInfo.ReadOnly = True
        Me.TBInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TBInfo.Size = New System.Drawing.Size(553, 229)
        Me.TBInfo.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BAbbruch)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 290)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(553, 35)
        Me.Panel1.TabIndex = 3
        '
        'FHilfeInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 325)
        Me.ControlBox = False
        Me.Controls.Add(Me.TBInfo)
        Me.Controls.Add(Me.LInfo)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "FHilfeInfo"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "HilfeInfo"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents BAbbruch As System.Windows.Forms.Button
    Friend WithEvents LInfo As System.Windows.Forms.Label
    Friend WithEvents TBInfo As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
