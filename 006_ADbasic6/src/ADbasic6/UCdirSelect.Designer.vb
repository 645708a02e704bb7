Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCdirSelect
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lbldir = New System.Windows.Forms.Label
        Me.lblText = New System.Windows.Forms.Label
        Me.Button = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lbldir
        '
        Me.lbldir.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbldir.BackColor = System.Drawing.SystemColors.Control
        Me.lbldir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbldir.Location = New System.Drawing.Point(3, 16)
        Me.lbldir.Name = "lbldir"
        Me.lbldir.Size = New System.Drawing.Size(320, 22)
        Me.lbldir.TabIndex = 11
        Me.lbldir.Text = "C:\ADwin\"
        Me.lbldir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblText
        '
        Me.lblText.AutoSize = True
        Me.lblText.Location = New System.Drawing.Point(0, 0)
        Me.lblText.Name = "lblText"
        Me.lblText.Size = New System.Drawing.Size(75, 13)
        Me.lblText.TabIndex = 10
        Me.lblText.Text = "BTL-Directory:"
        '
        'Button
        '
        Me.Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button.Image = My.Resources.Resources.FolderBrowser
        Me.Button.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button.Location = New System.Drawing.Point(329, 16)
        Me.Button.Name = "Button"
        Me.Button.Size = New System.Drawing.Size(28, 22)
        Me.Button.TabIndex = 12
        Me.Button.Tag = "3"
        Me.Button.UseVisualStyleBackColor = True
        '
        'UCdirSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Button)
        Me.Controls.Add(Me.lbldir)
        Me.Controls.Add(Me.lblText)
        Me.Name = "UCdirSelect"
        Me.Size = New System.Drawing.Size(359, 41)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button As System.Windows.Forms.Button
    Friend WithEvents lbldir As System.Windows.Forms.Label
    Friend WithEvents lblText As System.Windows.Forms.Label

End Class
End Namespace
