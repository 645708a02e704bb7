Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FEditorFenster
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FEditorFenster))
        Me.FSW = New System.IO.FileSystemWatcher()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSLEvent = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSLInitialDelay = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSLProcess = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel7 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSLPrioritaet = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSSLOptimize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSLOptimize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.TSLStacksize = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSLStacksizeWert = New System.Windows.Forms.ToolStripStatusLabel()
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.SyntaxEdit = New ADbasic6.MySyntaxEdit(Me.components)
        CType(Me.FSW, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'FSW
        '
        Me.FSW.EnableRaisingEvents = True
        Me.FSW.NotifyFilter = System.IO.NotifyFilters.LastWrite
        Me.FSW.SynchronizingObject = Me
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMenuItem1.Image = My.Resources.Debug
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem1.Text = "ToolStripMenuItem1"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripMenuItem2.Image = My.Resources.DebugRot
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem2.Text = "ToolStripMenuItem2"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(183, 22)
        Me.ToolStripMenuItem3.Text = "Global"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(45, 20)
        Me.ToolStripStatusLabel1.Text = "  Event:"
        '
        'TSLEvent
        '
        Me.TSLEvent.AutoSize = False
        Me.TSLEvent.BackColor = System.Drawing.SystemColors.Control
        Me.TSLEvent.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.TSLEvent.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.TSLEvent.Name = "TSLEvent"
        Me.TSLEvent.Size = New System.Drawing.Size(70, 20)
        Me.TSLEvent.Text = "-"
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(116, 20)
        Me.ToolStripStatusLabel3.Text = "  Initial Processdelay:"
        '
        'TSLInitialDelay
        '
        Me.TSLInitialDelay.AutoSize = False
        Me.TSLInitialDelay.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.TSLInitialDelay.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.TSLInitialDelay.Name = "TSLInitialDelay"
        Me.TSLInitialDelay.Size = New System.Drawing.Size(80, 20)
        Me.TSLInitialDelay.Text = "-"
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(30, 20)
        Me.ToolStripStatusLabel5.Text = "  Pr.:"
        '
        'TSLProcess
        '
        Me.TSLProcess.AutoSize = False
        Me.TSLProcess.BackColor = System.Drawing.SystemColors.Control
        Me.TSLProcess.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.TSLProcess.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.TSLProcess.Name = "TSLProcess"
        Me.TSLProcess.Size = New System.Drawing.Size(20, 20)
        Me.TSLProcess.Text = "-"
        '
        'ToolStripStatusLabel7
        '
        Me.ToolStripStatusLabel7.Name = "ToolStripStatusLabel7"
        Me.ToolStripStatusLabel7.Size = New System.Drawing.Size(54, 20)
        Me.ToolStripStatusLabel7.Text = "  Priority:"
        '
        'TSLPrioritaet
        '
        Me.TSLPrioritaet.AutoSize = False
        Me.TSLPrioritaet.BackColor = System.Drawing.SystemColors.Control
        Me.TSLPrioritaet.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.TSLPrioritaet.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.TSLPrioritaet.Name = "TSLPrioritaet"
        Me.TSLPrioritaet.Size = New System.Drawing.Size(40, 20)
        Me.TSLPrioritaet.Text = "-"
        '
        'TSSLOptimize
        '
        Me.TSSLOptimize.Name = "TSSLOptimize"
        Me.TSSLOptimize.Size = New System.Drawing.Size(64, 20)
        Me.TSSLOptimize.Text = "  Optimize:"
        '
        'TSLOptimize
        '
        Me.TSLOptimize.AutoSize = False
        Me.TSLOptimize.BackColor = System.Drawing.SystemColors.Control
        Me.TSLOptimize.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.TSLOptimize.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.TSLOptimize.Name = "TSLOptimize"
        Me.TSLOptimize.Size = New System.Drawing.Size(70, 20)
        Me.TSLOptimize.Text = "-"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.TSLEvent, Me.ToolStripStatusLabel3, Me.TSLInitialDelay, Me.ToolStripStatusLabel5, Me.TSLProcess, Me.ToolStripStatusLabel7, Me.TSLPrioritaet, Me.TSSLOptimize, Me.TSLOptimize, Me.TSLStacksize, Me.TSLStacksizeWert})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 353)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(777, 25)
        Me.StatusStrip.SizingGrip = False
        Me.StatusStrip.TabIndex = 1
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'TSLStacksize
        '
        Me.TSLStacksize.Name = "TSLStacksize"
        Me.TSLStacksize.Size = New System.Drawing.Size(63, 20)
        Me.TSLStacksize.Text = "  Stacksize:"
        '
        'TSLStacksizeWert
        '
        Me.TSLStacksizeWert.AutoSize = False
        Me.TSLStacksizeWert.BackColor = System.Drawing.SystemColors.Control
        Me.TSLStacksizeWert.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.All
        Me.TSLStacksizeWert.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.TSLStacksizeWert.Name = "TSLStacksizeWert"
        Me.TSLStacksizeWert.Size = New System.Drawing.Size(80, 20)
        Me.TSLStacksizeWert.Text = "-"
        '
        'IL
        '
        Me.IL.ImageStream = CType(resources.GetObject("IL.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL.TransparentColor = System.Drawing.Color.Fuchsia
        Me.IL.Images.SetKeyName(0, "BuilderDialog_moveup.bmp")
        Me.IL.Images.SetKeyName(1, "BuilderDialog_movedown.bmp")
        Me.IL.Images.SetKeyName(2, "VSProject_cab.bmp")
        Me.IL.Images.SetKeyName(3, "Control_Timer.bmp")
        Me.IL.Images.SetKeyName(4, "VSObject_Event.bmp")
        Me.IL.Images.SetKeyName(5, "VSObject_Library.bmp")
        Me.IL.Images.SetKeyName(6, "BuilderDialog_movedown.bmp")
        '
        'SyntaxEdit
        '
        Me.SyntaxEdit.ADwinParser = Nothing
        Me.SyntaxEdit.BackColor = System.Drawing.SystemColors.Window
        Me.SyntaxEdit.BorderStyle = CType(0, QWhale.Common.EditBorderStyle)
        Me.SyntaxEdit.Braces.BracesOptions = CType(1, QWhale.Editor.TextSource.BracesOptions)
        Me.SyntaxEdit.Braces.ForeColor = System.Drawing.Color.Maroon
        Me.SyntaxEdit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SyntaxEdit.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SyntaxEdit.Font = New System.Drawing.Font("Courier New", 10.0!)
        Me.SyntaxEdit.Gutter.LineNumbersLeftIndent = 18
        Me.SyntaxEdit.Gutter.LineNumbersRightIndent = 3
        Me.SyntaxEdit.Gutter.Options = CType(27, QWhale.Editor.GutterOptions)
        Me.SyntaxEdit.Gutter.Width = 45
        Me.SyntaxEdit.LineSeparator.Options = CType(16, QWhale.Editor.SeparatorOptions)
        Me.SyntaxEdit.Location = New System.Drawing.Point(0, 0)
        Me.SyntaxEdit.Name = "SyntaxEdit"
        Me.SyntaxEdit.Outlining.AllowOutlining = True
        Me.SyntaxEdit.Printing.AllowedOptions = CType(511, QWhale.Editor.PrintOptions)
        Me.SyntaxEdit.Scrolling.Options = CType(7, QWhale.Editor.ScrollingOptions)
        Me.SyntaxEdit.Selection.InActiveBackColor = System.Drawing.SystemColors.Highlight
        Me.SyntaxEdit.Selection.InActiveForeColor = System.Drawing.SystemColors.HighlightText
        Me.SyntaxEdit.Size = New System.Drawing.Size(777, 353)
        Me.SyntaxEdit.SyntaxPaint.DrawColumnsIndent = True
        Me.SyntaxEdit.TabIndex = 0
        Me.SyntaxEdit.Text = ""
        Me.SyntaxEdit.UseDefaultMenu = False
        '
        'FEditorFenster
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(777, 378)
        Me.Controls.Add(Me.SyntaxEdit)
        Me.Controls.Add(Me.StatusStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FEditorFenster"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "FClient"
        CType(Me.FSW, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents SyntaxEdit As ADbasic6.MySyntaxEdit
    Friend WithEvents FSW As System.IO.FileSystemWatcher
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLEvent As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLInitialDelay As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLProcess As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel7 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLPrioritaet As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSSLOptimize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLOptimize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLStacksize As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSLStacksizeWert As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents IL As System.Windows.Forms.ImageList
End Class

End Namespace
