Namespace ADbasic5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FCallTree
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FCallTree))
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.TV = New System.Windows.Forms.TreeView
        Me.LV1 = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.LV2 = New System.Windows.Forms.ListView
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.File = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip
        Me.TSLPfad = New System.Windows.Forms.ToolStripStatusLabel
        Me.TSLDatum = New System.Windows.Forms.ToolStripStatusLabel
        Me.SLAnzahl = New System.Windows.Forms.ToolStripStatusLabel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.Splitter1 = New System.Windows.Forms.Splitter
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TSBCollapse = New System.Windows.Forms.ToolStripButton
        Me.TSBExpand = New System.Windows.Forms.ToolStripButton
        Me.TSBAutoCollapse = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBLibs = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBLowInit = New System.Windows.Forms.ToolStripButton
        Me.TSBInit = New System.Windows.Forms.ToolStripButton
        Me.TSBEvent = New System.Windows.Forms.ToolStripButton
        Me.TSBFinish = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBUpdate = New System.Windows.Forms.ToolStripButton
        Me.TSBShowSystemCalls = New System.Windows.Forms.ToolStripButton
        Me.TV2 = New System.Windows.Forms.TreeView
        Me.Splitter2 = New System.Windows.Forms.Splitter
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.Splitter3 = New System.Windows.Forms.Splitter
        Me.ILMenu = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.IL2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.Panel1.SuspendLayout()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 485)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(992, 57)
        Me.Panel1.TabIndex = 0
        Me.Panel1.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(16, 18)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'IL
        '
        Me.IL.ImageStream = CType(resources.GetObject("IL.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL.TransparentColor = System.Drawing.Color.White
        Me.IL.Images.SetKeyName(0, "brick (2).png")
        '
        'TV
        '
        Me.TV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TV.HideSelection = False
        Me.TV.ImageIndex = 0
        Me.TV.ImageList = Me.IL
        Me.TV.Location = New System.Drawing.Point(0, 25)
        Me.TV.Name = "TV"
        Me.TV.SelectedImageIndex = 0
        Me.TV.Size = New System.Drawing.Size(291, 340)
        Me.TV.TabIndex = 0
        '
        'LV1
        '
        Me.LV1.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader5, Me.ColumnHeader12, Me.ColumnHeader3, Me.ColumnHeader9})
        Me.LV1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LV1.FullRowSelect = True
        Me.LV1.HideSelection = False
        Me.LV1.LargeImageList = Me.IL
        Me.LV1.Location = New System.Drawing.Point(0, 0)
        Me.LV1.MultiSelect = False
        Me.LV1.Name = "LV1"
        Me.LV1.Size = New System.Drawing.Size(698, 345)
        Me.LV1.SmallImageList = Me.IL
        Me.LV1.TabIndex = 0
        Me.LV1.UseCompatibleStateImageBehavior = False
        Me.LV1.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 300
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Count"
        Me.ColumnHeader2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "amount Codesize"
        Me.ColumnHeader5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader5.Width = 100
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "amount Codesize (self)"
        Me.ColumnHeader12.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader12.Width = 120
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "avg Codesize (self)"
        Me.ColumnHeader3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader3.Width = 110
        '
        'LV2
        '
        Me.LV2.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader6, Me.File, Me.ColumnHeader7, Me.ColumnHeader8, Me.ColumnHeader10, Me.ColumnHeader4})
        Me.LV2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LV2.FullRowSelect = True
        Me.LV2.HideSelection = False
        Me.LV2.LargeImageList = Me.IL
        Me.LV2.Location = New System.Drawing.Point(0, 345)
        Me.LV2.MultiSelect = False
        Me.LV2.Name = "LV2"
        Me.LV2.Size = New System.Drawing.Size(698, 140)
        Me.LV2.SmallImageList = Me.IL
        Me.LV2.TabIndex = 1
        Me.LV2.UseCompatibleStateImageBehavior = False
        Me.LV2.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Name"
        Me.ColumnHeader6.Width = 250
        '
        'File
        '
        Me.File.Text = "File"
        Me.File.Width = 200
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "Line No."
        Me.ColumnHeader7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Codesize"
        Me.ColumnHeader8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader8.Width = 100
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Codesize (self)"
        Me.ColumnHeader10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ColumnHeader10.Width = 100
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Section"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSLPfad, Me.TSLDatum, Me.SLAnzahl})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 542)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(992, 22)
        Me.StatusStrip1.TabIndex = 2
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'TSLPfad
        '
        Me.TSLPfad.Name = "TSLPfad"
        Me.TSLPfad.Size = New System.Drawing.Size(16, 17)
        Me.TSLPfad.Text = "..."
        Me.TSLPfad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TSLDatum
        '
        Me.TSLDatum.AutoSize = False
        Me.TSLDatum.Name = "TSLDatum"
        Me.TSLDatum.Size = New System.Drawing.Size(200, 17)
        '
        'SLAnzahl
        '
        Me.SLAnzahl.AutoSize = False
        Me.SLAnzahl.Name = "SLAnzahl"
        Me.SLAnzahl.Size = New System.Drawing.Size(121, 17)
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Splitter1)
        Me.Panel2.Controls.Add(Me.TV)
        Me.Panel2.Controls.Add(Me.ToolStrip1)
        Me.Panel2.Controls.Add(Me.TV2)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(291, 485)
        Me.Panel2.TabIndex = 3
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter1.Location = New System.Drawing.Point(0, 362)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(291, 3)
        Me.Splitter1.TabIndex = 3
        Me.Splitter1.TabStop = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBCollapse, Me.TSBExpand, Me.TSBAutoCollapse, Me.ToolStripSeparator1, Me.TSBLibs, Me.ToolStripSeparator2, Me.TSBLowInit, Me.TSBInit, Me.TSBEvent, Me.TSBFinish, Me.ToolStripSeparator3, Me.TSBUpdate, Me.TSBShowSystemCalls})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ToolStrip1.Size = New System.Drawing.Size(291, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'TSBCollapse
        '
        Me.TSBCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCollapse.Image = CType(resources.GetObject("TSBCollapse.Image"), System.Drawing.Image)
        Me.TSBCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCollapse.Name = "TSBCollapse"
        Me.TSBCollapse.Size = New System.Drawing.Size(23, 22)
        Me.TSBCollapse.Text = "Collapse all"
        '
        'TSBExpand
        '
        Me.TSBExpand.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBExpand.Image = CType(resources.GetObject("TSBExpand.Image"), System.Drawing.Image)
        Me.TSBExpand.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBExpand.Name = "TSBExpand"
        Me.TSBExpand.Size = New System.Drawing.Size(23, 22)
        Me.TSBExpand.Text = "Expand all"
        '
        'TSBAutoCollapse
        '
        Me.TSBAutoCollapse.CheckOnClick = True
        Me.TSBAutoCollapse.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBAutoCollapse.Image = CType(resources.GetObject("TSBAutoCollapse.Image"), System.Drawing.Image)
        Me.TSBAutoCollapse.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBAutoCollapse.Name = "TSBAutoCollapse"
        Me.TSBAutoCollapse.Size = New System.Drawing.Size(23, 22)
        Me.TSBAutoCollapse.Text = "auto Collapse"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TSBLibs
        '
        Me.TSBLibs.CheckOnClick = True
        Me.TSBLibs.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBLibs.Image = CType(resources.GetObject("TSBLibs.Image"), System.Drawing.Image)
        Me.TSBLibs.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBLibs.Name = "TSBLibs"
        Me.TSBLibs.Size = New System.Drawing.Size(23, 22)
        Me.TSBLibs.Text = "ToolStripButton1"
        Me.TSBLibs.ToolTipText = "Show Libs"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'TSBLowInit
        '
        Me.TSBLowInit.Checked = True
        Me.TSBLowInit.CheckOnClick = True
        Me.TSBLowInit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSBLowInit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBLowInit.Image = CType(resources.GetObject("TSBLowInit.Image"), System.Drawing.Image)
        Me.TSBLowInit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBLowInit.Name = "TSBLowInit"
        Me.TSBLowInit.Size = New System.Drawing.Size(23, 22)
        Me.TSBLowInit.Text = "ToolStripButton2"
        Me.TSBLowInit.ToolTipText = "Show LowInit Section"
        '
        'TSBInit
        '
        Me.TSBInit.Checked = True
        Me.TSBInit.CheckOnClick = True
        Me.TSBInit.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSBInit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBInit.Image = CType(resources.GetObject("TSBInit.Image"), System.Drawing.Image)
        Me.TSBInit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBInit.Name = "TSBInit"
        Me.TSBInit.Size = New System.Drawing.Size(23, 22)
        Me.TSBInit.Text = "ToolStripButton3"
        Me.TSBInit.ToolTipText = "Show Init Section"
        '
        'TSBEvent
        '
        Me.TSBEvent.Checked = True
        Me.TSBEvent.CheckOnClick = True
        Me.TSBEvent.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSBEvent.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBEvent.Image = CType(resources.GetObject("TSBEvent.Image"), System.Drawing.Image)
        Me.TSBEvent.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBEvent.Name = "TSBEvent"
        Me.TSBEvent.Size = New System.Drawing.Size(23, 22)
        Me.TSBEvent.Text = "ToolStripButton4"
        Me.TSBEvent.ToolTipText = "Show Event Section"
        '
        'TSBFinish
        '
        Me.TSBFinish.Checked = True
        Me.TSBFinish.CheckOnClick = True
        Me.TSBFinish.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSBFinish.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBFinish.Image = CType(resources.GetObject("TSBFinish.Image"), System.Drawing.Image)
        Me.TSBFinish.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBFinish.Name = "TSBFinish"
        Me.TSBFinish.Size = New System.Drawing.Size(23, 22)
        Me.TSBFinish.Text = "ToolStripButton5"
        Me.TSBFinish.ToolTipText = "Show Finish Section"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        Me.ToolStripSeparator3.Visible = False
        '
        'TSBUpdate
        '
        Me.TSBUpdate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBUpdate.Enabled = False
        Me.TSBUpdate.Image = CType(resources.GetObject("TSBUpdate.Image"), System.Drawing.Image)
        Me.TSBUpdate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBUpdate.Name = "TSBUpdate"
        Me.TSBUpdate.Size = New System.Drawing.Size(23, 22)
        Me.TSBUpdate.Text = "Update"
        Me.TSBUpdate.Visible = False
        '
        'TSBShowSystemCalls
        '
        Me.TSBShowSystemCalls.CheckOnClick = True
        Me.TSBShowSystemCalls.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBShowSystemCalls.Image = CType(resources.GetObject("TSBShowSystemCalls.Image"), System.Drawing.Image)
        Me.TSBShowSystemCalls.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBShowSystemCalls.Name = "TSBShowSystemCalls"
        Me.TSBShowSystemCalls.Size = New System.Drawing.Size(23, 22)
        Me.TSBShowSystemCalls.Text = "ToolStripButton1"
        Me.TSBShowSystemCalls.ToolTipText = "Show internal System Calls"
        '
        'TV2
        '
        Me.TV2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TV2.HideSelection = False
        Me.TV2.ImageIndex = 0
        Me.TV2.ImageList = Me.IL
        Me.TV2.Location = New System.Drawing.Point(0, 365)
        Me.TV2.Name = "TV2"
        Me.TV2.SelectedImageIndex = 0
        Me.TV2.Size = New System.Drawing.Size(291, 120)
        Me.TV2.StateImageList = Me.IL
        Me.TV2.TabIndex = 2
        '
        'Splitter2
        '
        Me.Splitter2.Location = New System.Drawing.Point(291, 0)
        Me.Splitter2.Name = "Splitter2"
        Me.Splitter2.Size = New System.Drawing.Size(3, 485)
        Me.Splitter2.TabIndex = 4
        Me.Splitter2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Splitter3)
        Me.Panel3.Controls.Add(Me.LV1)
        Me.Panel3.Controls.Add(Me.LV2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(294, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(698, 485)
        Me.Panel3.TabIndex = 5
        '
        'Splitter3
        '
        Me.Splitter3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Splitter3.Location = New System.Drawing.Point(0, 342)
        Me.Splitter3.Name = "Splitter3"
        Me.Splitter3.Size = New System.Drawing.Size(698, 3)
        Me.Splitter3.TabIndex = 2
        Me.Splitter3.TabStop = False
        '
        'ILMenu
        '
        Me.ILMenu.ImageStream = CType(resources.GetObject("ILMenu.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ILMenu.TransparentColor = System.Drawing.Color.Transparent
        Me.ILMenu.Images.SetKeyName(0, "Expanded.bmp")
        Me.ILMenu.Images.SetKeyName(1, "Collapsed.bmp")
        Me.ILMenu.Images.SetKeyName(2, "share - 16x16.bmp")
        Me.ILMenu.Images.SetKeyName(3, "VSObject_Event.bmp")
        Me.ILMenu.Images.SetKeyName(4, "package.png")
        Me.ILMenu.Images.SetKeyName(5, "Init.png")
        Me.ILMenu.Images.SetKeyName(6, "LoInit.png")
        Me.ILMenu.Images.SetKeyName(7, "lightning (2).png")
        Me.ILMenu.Images.SetKeyName(8, "lightning_delete.png")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList1.Images.SetKeyName(0, "VSObject_Event20x16.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Control_ViewCode20x16.bmp")
        Me.ImageList1.Images.SetKeyName(2, "share16x1620x16.bmp")
        Me.ImageList1.Images.SetKeyName(3, "VSObject_Event20x16Selected.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Control_ViewCode20x16Selected.bmp")
        Me.ImageList1.Images.SetKeyName(5, "share20x16Selected.bmp")
        '
        'IL2
        '
        Me.IL2.ImageStream = CType(resources.GetObject("IL2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL2.TransparentColor = System.Drawing.Color.Fuchsia
        Me.IL2.Images.SetKeyName(0, "Init.png")
        Me.IL2.Images.SetKeyName(1, "LoInit.png")
        Me.IL2.Images.SetKeyName(2, "lightning (2).png")
        Me.IL2.Images.SetKeyName(3, "lightning_delete.png")
        Me.IL2.Images.SetKeyName(4, "brick (2).png")
        Me.IL2.Images.SetKeyName(5, "brick_go (2).png")
        Me.IL2.Images.SetKeyName(6, "package.png")
        Me.IL2.Images.SetKeyName(7, "package_go.png")
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Source file"
        Me.ColumnHeader9.Width = 150
        '
        'FCallTree
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(992, 564)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Splitter2)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Name = "FCallTree"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Call tree"
        Me.Panel1.ResumeLayout(False)
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents IL As System.Windows.Forms.ImageList
    Friend WithEvents LV2 As System.Windows.Forms.ListView
    Friend WithEvents LV1 As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents File As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader10 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader12 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TSLPfad As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents Splitter2 As System.Windows.Forms.Splitter
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Splitter3 As System.Windows.Forms.Splitter
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents TV2 As System.Windows.Forms.TreeView
    Friend WithEvents ILMenu As System.Windows.Forms.ImageList
    Friend WithEvents TSBCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBExpand As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBAutoCollapse As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSLDatum As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents IL2 As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBLibs As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBLowInit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBInit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBEvent As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBFinish As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBUpdate As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBShowSystemCalls As System.Windows.Forms.ToolStripButton
    Friend WithEvents SLAnzahl As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ColumnHeader9 As System.Windows.Forms.ColumnHeader
End Class
End Namespace
