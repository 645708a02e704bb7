Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FPinbelegung
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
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
End Namespace
