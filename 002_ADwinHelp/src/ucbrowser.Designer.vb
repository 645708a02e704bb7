<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucBrowser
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucBrowser))
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.TSBPrint = New System.Windows.Forms.ToolStripButton()
        Me.TSBPrintPrevies = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBZurueck = New System.Windows.Forms.ToolStripButton()
        Me.TSBvor = New System.Windows.Forms.ToolStripButton()
        Me.TSBHelpHistory = New System.Windows.Forms.ToolStripButton()
        Me.ILReiter = New System.Windows.Forms.ImageList(Me.components)
        Me.PBrowser = New System.Windows.Forms.Panel()
        Me.TSBrowser = New ADwinHelp.ToolStripEx()
        Me.WBContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSLAufruf = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStrip.SuspendLayout()
        Me.WBContextMenuStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolStrip
        '
        Me.ToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBPrint, Me.TSBPrintPrevies, Me.ToolStripSeparator2, Me.ToolStripButton1, Me.ToolStripSeparator1, Me.TSBZurueck, Me.TSBvor, Me.TSBHelpHistory, Me.TSLAufruf})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Padding = New System.Windows.Forms.Padding(5, 0, 1, 0)
        Me.ToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip.Size = New System.Drawing.Size(626, 25)
        Me.ToolStrip.TabIndex = 4
        Me.ToolStrip.Text = "ToolStrip1"
        '
        'TSBPrint
        '
        Me.TSBPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBPrint.Image = CType(resources.GetObject("TSBPrint.Image"), System.Drawing.Image)
        Me.TSBPrint.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBPrint.Name = "TSBPrint"
        Me.TSBPrint.Size = New System.Drawing.Size(23, 22)
        Me.TSBPrint.Text = "Print..."
        '
        'TSBPrintPrevies
        '
        Me.TSBPrintPrevies.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBPrintPrevies.Image = CType(resources.GetObject("TSBPrintPrevies.Image"), System.Drawing.Image)
        Me.TSBPrintPrevies.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBPrintPrevies.Name = "TSBPrintPrevies"
        Me.TSBPrintPrevies.Size = New System.Drawing.Size(23, 22)
        Me.TSBPrintPrevies.Text = "Printpreview..."
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButton1.Image = CType(resources.GetObject("ToolStripButton1.Image"), System.Drawing.Image)
        Me.ToolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButton1.Text = "synchronize"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSBZurueck
        '
        Me.TSBZurueck.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBZurueck.Image = CType(resources.GetObject("TSBZurueck.Image"), System.Drawing.Image)
        Me.TSBZurueck.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBZurueck.Name = "TSBZurueck"
        Me.TSBZurueck.Size = New System.Drawing.Size(23, 22)
        Me.TSBZurueck.Text = "go back"
        '
        'TSBvor
        '
        Me.TSBvor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBvor.Image = CType(resources.GetObject("TSBvor.Image"), System.Drawing.Image)
        Me.TSBvor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBvor.Name = "TSBvor"
        Me.TSBvor.Size = New System.Drawing.Size(23, 22)
        Me.TSBvor.Text = "go forward"
        '
        'TSBHelpHistory
        '
        Me.TSBHelpHistory.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBHelpHistory.Image = CType(resources.GetObject("TSBHelpHistory.Image"), System.Drawing.Image)
        Me.TSBHelpHistory.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBHelpHistory.Name = "TSBHelpHistory"
        Me.TSBHelpHistory.Size = New System.Drawing.Size(23, 22)
        Me.TSBHelpHistory.Text = "History of help calls"
        Me.TSBHelpHistory.Visible = False
        '
        'ILReiter
        '
        Me.ILReiter.ImageStream = CType(resources.GetObject("ILReiter.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILReiter.TransparentColor = System.Drawing.Color.White
        Me.ILReiter.Images.SetKeyName(0, "CloseEnabled.bmp")
        Me.ILReiter.Images.SetKeyName(1, "")
        Me.ILReiter.Images.SetKeyName(2, "")
        Me.ILReiter.Images.SetKeyName(3, "")
        '
        'PBrowser
        '
        Me.PBrowser.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PBrowser.Location = New System.Drawing.Point(0, 50)
        Me.PBrowser.Name = "PBrowser"
        Me.PBrowser.Size = New System.Drawing.Size(626, 415)
        Me.PBrowser.TabIndex = 6
        '
        'TSBrowser
        '
        Me.TSBrowser.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TSBrowser.Location = New System.Drawing.Point(0, 25)
        Me.TSBrowser.Name = "TSBrowser"
        Me.TSBrowser.Size = New System.Drawing.Size(626, 25)
        Me.TSBrowser.TabIndex = 5
        Me.TSBrowser.Text = "ToolStripEx1"
        '
        'WBContextMenuStrip
        '
        Me.WBContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.ToolStripMenuItem3})
        Me.WBContextMenuStrip.Name = "WBContextMenuStrip"
        Me.WBContextMenuStrip.Size = New System.Drawing.Size(81, 48)
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripMenuItem2.Text = "1"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(80, 22)
        Me.ToolStripMenuItem3.Text = "2"
        '
        'TSLAufruf
        '
        Me.TSLAufruf.Name = "TSLAufruf"
        Me.TSLAufruf.Size = New System.Drawing.Size(0, 22)
        '
        'ucBrowser
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PBrowser)
        Me.Controls.Add(Me.TSBrowser)
        Me.Controls.Add(Me.ToolStrip)
        Me.Name = "ucBrowser"
        Me.Size = New System.Drawing.Size(626, 465)
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.WBContextMenuStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBvor As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBZurueck As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBPrint As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBPrintPrevies As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBrowser As ADwinHelp.ToolStripEx
    Friend WithEvents ILReiter As System.Windows.Forms.ImageList
    Friend WithEvents PBrowser As System.Windows.Forms.Panel
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBHelpHistory As System.Windows.Forms.ToolStripButton
    Friend WithEvents WBContextMenuStrip As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSLAufruf As System.Windows.Forms.ToolStripLabel

End Class
