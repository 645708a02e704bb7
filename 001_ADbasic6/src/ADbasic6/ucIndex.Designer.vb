Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucIndex
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.LB = New System.Windows.Forms.ListBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.TBSuche = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LB
        '
        Me.LB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LB.FormattingEnabled = True
        Me.LB.Location = New System.Drawing.Point(0, 31)
        Me.LB.Name = "LB"
        Me.LB.Size = New System.Drawing.Size(409, 320)
        Me.LB.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TBSuche)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(3)
        Me.Panel1.Size = New System.Drawing.Size(409, 31)
        Me.Panel1.TabIndex = 4
        '
        'TBSuche
        '
        Me.TBSuche.Dock = System.Windows.Forms.DockStyle.Top
        Me.TBSuche.Location = New System.Drawing.Point(3, 3)
        Me.TBSuche.Name = "TBSuche"
        Me.TBSuche.Size = New System.Drawing.Size(403, 20)
        Me.TBSuche.TabIndex = 0
        '
        'ucIndex
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.LB)
        Me.Controls.Add(Me.Panel1)
        Me.Name = "ucIndex"
        Me.Size = New System.Drawing.Size(409, 351)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LB As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TBSuche As System.Windows.Forms.TextBox
End Class
End Namespace
