Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSuche
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.LBSuche = New System.Windows.Forms.ListBox
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.CBGanzeWoerter = New System.Windows.Forms.CheckBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TBSuche = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LBSuche
        '
        Me.LBSuche.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBSuche.FormattingEnabled = True
        Me.LBSuche.Location = New System.Drawing.Point(0, 56)
        Me.LBSuche.Name = "LBSuche"
        Me.LBSuche.Size = New System.Drawing.Size(379, 314)
        Me.LBSuche.TabIndex = 4
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.CBGanzeWoerter)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 370)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(379, 27)
        Me.Panel2.TabIndex = 5
        '
        'CBGanzeWoerter
        '
        Me.CBGanzeWoerter.AutoSize = True
        Me.CBGanzeWoerter.Location = New System.Drawing.Point(10, 5)
        Me.CBGanzeWoerter.Name = "CBGanzeWoerter"
        Me.CBGanzeWoerter.Size = New System.Drawing.Size(85, 17)
        Me.CBGanzeWoerter.TabIndex = 0
        Me.CBGanzeWoerter.Text = "whole words"
        Me.CBGanzeWoerter.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.TBSuche)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(379, 56)
        Me.Panel1.TabIndex = 3
        '
        'TBSuche
        '
        Me.TBSuche.Dock = System.Windows.Forms.DockStyle.Top
        Me.TBSuche.Location = New System.Drawing.Point(3, 3)
        Me.TBSuche.Name = "TBSuche"
        Me.TBSuche.Size = New System.Drawing.Size(373, 20)
        Me.TBSuche.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(264, 26)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "The search accepts only the following characters: " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "0-9 / A-Z / - (minus) / umlauts and [sp" & _
            "ace] as delimiter."
        '
        'ucSuche
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LBSuche)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ucSuche"
        Me.Size = New System.Drawing.Size(379, 397)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LBSuche As System.Windows.Forms.ListBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents CBGanzeWoerter As System.Windows.Forms.CheckBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TBSuche As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
