Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmMuster
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.CmspOben = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TsmiEindockenOben = New System.Windows.Forms.ToolStripMenuItem
        Me.TsmiEindockenUnten = New System.Windows.Forms.ToolStripMenuItem
        Me.PanMain = New ADbasic6.PanelEx
        Me.PanClient = New System.Windows.Forms.Panel
        Me.TspUnten = New System.Windows.Forms.ToolStrip
        Me.TspOben = New System.Windows.Forms.ToolStrip
        Me.CmspOben.SuspendLayout()
        Me.PanMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'CmspOben
        '
        Me.CmspOben.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmiEindockenOben, Me.TsmiEindockenUnten})
        Me.CmspOben.Name = "ContextMenuStrip"
        Me.CmspOben.Size = New System.Drawing.Size(178, 48)
        '
        'TsmiEindockenOben
        '
        Me.TsmiEindockenOben.Name = "TsmiEindockenOben"
        Me.TsmiEindockenOben.Size = New System.Drawing.Size(177, 22)
        Me.TsmiEindockenOben.Text = "Dock at the top"
        '
        'TsmiEindockenUnten
        '
        Me.TsmiEindockenUnten.Name = "TsmiEindockenUnten"
        Me.TsmiEindockenUnten.Size = New System.Drawing.Size(177, 22)
        Me.TsmiEindockenUnten.Text = "Dock at the bottom"
        '
        'PanMain
        '
        Me.PanMain.Controls.Add(Me.PanClient)
        Me.PanMain.Controls.Add(Me.TspUnten)
        Me.PanMain.Controls.Add(Me.TspOben)
        Me.PanMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanMain.Location = New System.Drawing.Point(0, 0)
        Me.PanMain.Name = "PanMain"
        Me.PanMain.Size = New System.Drawing.Size(237, 249)
        Me.PanMain.TabIndex = 0
        '
        'PanClient
        '
        Me.PanClient.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanClient.Location = New System.Drawing.Point(0, 25)
        Me.PanClient.Name = "PanClient"
        Me.PanClient.Size = New System.Drawing.Size(237, 224)
        Me.PanClient.TabIndex = 2
        '
        'TspUnten
        '
        Me.TspUnten.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TspUnten.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TspUnten.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.TspUnten.Location = New System.Drawing.Point(0, 249)
        Me.TspUnten.Name = "TspUnten"
        Me.TspUnten.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TspUnten.Size = New System.Drawing.Size(237, 0)
        Me.TspUnten.TabIndex = 1
        Me.TspUnten.Text = "ToolStrip1"
        '
        'TspOben
        '
        Me.TspOben.ContextMenuStrip = Me.CmspOben
        Me.TspOben.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TspOben.Location = New System.Drawing.Point(0, 0)
        Me.TspOben.Name = "TspOben"
        Me.TspOben.Padding = New System.Windows.Forms.Padding(80, 0, 1, 0)
        Me.TspOben.Size = New System.Drawing.Size(237, 25)
        Me.TspOben.TabIndex = 0
        Me.TspOben.Text = "ToolStrip1"
        '
        'FrmMuster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(237, 249)
        Me.Controls.Add(Me.PanMain)
        Me.KeyPreview = True
        Me.Name = "FrmMuster"
        Me.ShowInTaskbar = False
        Me.Text = "FMuster"
        Me.TopMost = True
        Me.CmspOben.ResumeLayout(False)
        Me.PanMain.ResumeLayout(False)
        Me.PanMain.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents CmspOben As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TsmiEindockenOben As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TsmiEindockenUnten As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TspUnten As System.Windows.Forms.ToolStrip
    Public WithEvents PanMain As ADbasic6.PanelEx
    Public WithEvents PanClient As System.Windows.Forms.Panel
    Friend WithEvents TspOben As System.Windows.Forms.ToolStrip
End Class
End Namespace
