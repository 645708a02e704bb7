Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ClassUcDockManager
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ClassUcDockManager))
        Me.SpcContainer = New System.Windows.Forms.SplitContainer
        Me.TspAusblendung = New System.Windows.Forms.ToolStrip
        Me.TsbAusblendung = New System.Windows.Forms.ToolStripButton
        Me.PanKopfleiste = New System.Windows.Forms.Panel
        Me.BtnAusblenden = New System.Windows.Forms.Button
        Me.Iml = New System.Windows.Forms.ImageList(Me.components)
        Me.BtnFenster = New System.Windows.Forms.Button
        Me.PanHaupt = New System.Windows.Forms.Panel
        Me.Tlt = New System.Windows.Forms.ToolTip(Me.components)
        Me.SpcContainer.SuspendLayout()
        Me.TspAusblendung.SuspendLayout()
        Me.PanKopfleiste.SuspendLayout()
        Me.PanHaupt.SuspendLayout()
        Me.SuspendLayout()
        '
        'SpcContainer
        '
        Me.SpcContainer.BackColor = System.Drawing.SystemColors.Control
        Me.SpcContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpcContainer.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SpcContainer.Location = New System.Drawing.Point(0, 0)
        Me.SpcContainer.Name = "SpcContainer"
        Me.SpcContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SpcContainer.Panel1MinSize = 50
        Me.SpcContainer.Panel2MinSize = 50
        Me.SpcContainer.Size = New System.Drawing.Size(247, 335)
        Me.SpcContainer.SplitterDistance = 167
        Me.SpcContainer.TabIndex = 2
        '
        'TspAusblendung
        '
        Me.TspAusblendung.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.TspAusblendung.Dock = System.Windows.Forms.DockStyle.Left
        Me.TspAusblendung.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TspAusblendung.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsbAusblendung})
        Me.TspAusblendung.Location = New System.Drawing.Point(0, 0)
        Me.TspAusblendung.Name = "TspAusblendung"
        Me.TspAusblendung.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TspAusblendung.Size = New System.Drawing.Size(32, 356)
        Me.TspAusblendung.TabIndex = 3
        Me.TspAusblendung.Text = "ToolStrip1"
        '
        'TsbAusblendung
        '
        Me.TsbAusblendung.Image = CType(resources.GetObject("TsbAusblendung.Image"), System.Drawing.Image)
        Me.TsbAusblendung.ImageTransparentColor = System.Drawing.Color.White
        Me.TsbAusblendung.Name = "TsbAusblendung"
        Me.TsbAusblendung.Size = New System.Drawing.Size(29, 69)
        Me.TsbAusblendung.Text = "Toolbox"
        Me.TsbAusblendung.TextDirection = System.Windows.Forms.ToolStripTextDirection.Vertical90
        Me.TsbAusblendung.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.TsbAusblendung.ToolTipText = "Show Toolbox"
        '
        'PanKopfleiste
        '
        Me.PanKopfleiste.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.PanKopfleiste.Controls.Add(Me.BtnAusblenden)
        Me.PanKopfleiste.Controls.Add(Me.BtnFenster)
        Me.PanKopfleiste.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanKopfleiste.Location = New System.Drawing.Point(32, 0)
        Me.PanKopfleiste.Name = "PanKopfleiste"
        Me.PanKopfleiste.Padding = New System.Windows.Forms.Padding(2)
        Me.PanKopfleiste.Size = New System.Drawing.Size(247, 21)
        Me.PanKopfleiste.TabIndex = 4
        '
        'BtnAusblenden
        '
        Me.BtnAusblenden.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnAusblenden.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnAusblenden.ForeColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(186, Byte), Integer))
        Me.BtnAusblenden.ImageIndex = 0
        Me.BtnAusblenden.ImageList = Me.Iml
        Me.BtnAusblenden.Location = New System.Drawing.Point(205, 2)
        Me.BtnAusblenden.Name = "BtnAusblenden"
        Me.BtnAusblenden.Size = New System.Drawing.Size(20, 17)
        Me.BtnAusblenden.TabIndex = 2
        Me.BtnAusblenden.Text = "K"
        Me.Tlt.SetToolTip(Me.BtnAusblenden, "Hide Toolbox")
        Me.BtnAusblenden.UseVisualStyleBackColor = True
        '
        'Iml
        '
        Me.Iml.ImageStream = CType(resources.GetObject("Iml.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.Iml.TransparentColor = System.Drawing.Color.Fuchsia
        Me.Iml.Images.SetKeyName(0, "Pushpin.bmp")
        Me.Iml.Images.SetKeyName(1, "VSProject_form.bmp")
        '
        'BtnFenster
        '
        Me.BtnFenster.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnFenster.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnFenster.ForeColor = System.Drawing.SystemColors.ControlDark
        Me.BtnFenster.ImageIndex = 1
        Me.BtnFenster.ImageList = Me.Iml
        Me.BtnFenster.Location = New System.Drawing.Point(225, 2)
        Me.BtnFenster.Name = "BtnFenster"
        Me.BtnFenster.Size = New System.Drawing.Size(20, 17)
        Me.BtnFenster.TabIndex = 1
        Me.BtnFenster.Text = "F"
        Me.Tlt.SetToolTip(Me.BtnFenster, "Show Toolbox in a separate window")
        Me.BtnFenster.UseVisualStyleBackColor = True
        '
        'PanHaupt
        '
        Me.PanHaupt.Controls.Add(Me.SpcContainer)
        Me.PanHaupt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanHaupt.Location = New System.Drawing.Point(32, 21)
        Me.PanHaupt.Name = "PanHaupt"
        Me.PanHaupt.Size = New System.Drawing.Size(247, 335)
        Me.PanHaupt.TabIndex = 5
        '
        'ClassUcDockManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlDark
        Me.Controls.Add(Me.PanHaupt)
        Me.Controls.Add(Me.PanKopfleiste)
        Me.Controls.Add(Me.TspAusblendung)
        Me.Name = "ClassUcDockManager"
        Me.Size = New System.Drawing.Size(279, 356)
        Me.SpcContainer.ResumeLayout(False)
        Me.TspAusblendung.ResumeLayout(False)
        Me.TspAusblendung.PerformLayout()
        Me.PanKopfleiste.ResumeLayout(False)
        Me.PanHaupt.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SpcContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents TspAusblendung As System.Windows.Forms.ToolStrip
    Friend WithEvents TsbAusblendung As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanKopfleiste As System.Windows.Forms.Panel
    Friend WithEvents BtnAusblenden As System.Windows.Forms.Button
    Friend WithEvents BtnFenster As System.Windows.Forms.Button
    Friend WithEvents Iml As System.Windows.Forms.ImageList
    Friend WithEvents PanHaupt As System.Windows.Forms.Panel
    Friend WithEvents Tlt As System.Windows.Forms.ToolTip
End Class
End Namespace
