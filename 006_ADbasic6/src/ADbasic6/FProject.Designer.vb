Namespace ADbasic6

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FProject
    Inherits FrmMuster

    'Form overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ADwina.Bas")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Regler.bas")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Global.inc")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Test", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3})
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("BAS-Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("LIB-Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("INC-Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup4 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Other Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup5 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("MathWorks Simulink", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Regler.bas", "c:\ADwin"}, 2)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Messprogramm.inc", "c:\Adwin"}, 2)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Counter.bas", "c:\ADwin"}, 2)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Fuktionen.lib", "c:\Adwin"}, 2)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FProject))
        Me.TreeView1 = New System.Windows.Forms.TreeView()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.CHDatei = New System.Windows.Forms.ColumnHeader()
        Me.CHPfad = New System.Windows.Forms.ColumnHeader()
        Me.CHTyp = New System.Windows.Forms.ColumnHeader()
        Me.ContextMenuProject = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddOpenFilesToProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveAllFilesOfProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RemoveFromProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OpenPathInExplorerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AddOtherFileToProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMADsim1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMADsim2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CMADsim3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageListProjekt = New System.Windows.Forms.ImageList(Me.components)
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.TSProject = New System.Windows.Forms.ToolStrip()
        Me.TSBNewP = New System.Windows.Forms.ToolStripButton()
        Me.TSBSaveAll = New System.Windows.Forms.ToolStripButton()
        Me.TSBSaveP = New System.Windows.Forms.ToolStripButton()
        Me.TSBOpenP = New System.Windows.Forms.ToolStripButton()
        Me.TSBPSettings = New System.Windows.Forms.ToolStripButton()
        Me.TSS1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBCompile = New System.Windows.Forms.ToolStripButton()
        Me.TSBMake = New System.Windows.Forms.ToolStripButton()
        Me.TSBLoad = New System.Windows.Forms.ToolStripButton()
        Me.TSS2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSBMakeAll = New System.Windows.Forms.ToolStripButton()
        Me.TSBProgrammBootloader = New System.Windows.Forms.ToolStripButton()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TSADsim = New System.Windows.Forms.ToolStrip()
        Me.TSBADsim1 = New System.Windows.Forms.ToolStripButton()
        Me.TSBADsim2 = New System.Windows.Forms.ToolStripButton()
        Me.TSBADsim3 = New System.Windows.Forms.ToolStripButton()
        Me.CMADsimTrenner = New System.Windows.Forms.ToolStripSeparator()
        Me.PanMain.SuspendLayout()
        Me.PanClient.SuspendLayout()
        Me.ContextMenuProject.SuspendLayout()
        Me.TSProject.SuspendLayout()
        Me.TSADsim.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanMain
        '
        Me.PanMain.Size = New System.Drawing.Size(319, 388)
        '
        'PanClient
        '
        Me.PanClient.Controls.Add(Me.ListView)
        Me.PanClient.Controls.Add(Me.TSADsim)
        Me.PanClient.Controls.Add(Me.TSProject)
        Me.PanClient.Size = New System.Drawing.Size(319, 363)
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.LineColor = System.Drawing.Color.Empty
        Me.TreeView1.Location = New System.Drawing.Point(0, 25)
        Me.TreeView1.Name = "TreeView1"
        TreeNode1.Name = "Knoten2"
        TreeNode1.Text = "ADwina.Bas"
        TreeNode2.Name = "Knoten3"
        TreeNode2.Text = "Regler.bas"
        TreeNode3.Name = "Knoten4"
        TreeNode3.Text = "Global.inc"
        TreeNode4.Name = "Test"
        TreeNode4.Text = "Test"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4})
        Me.TreeView1.Size = New System.Drawing.Size(206, 226)
        Me.TreeView1.TabIndex = 1
        '
        'ListView
        '
        Me.ListView.AllowDrop = True
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHDatei, Me.CHPfad, Me.CHTyp})
        Me.ListView.ContextMenuStrip = Me.ContextMenuProject
        Me.ListView.Dock = System.Windows.Forms.DockStyle.Fill
        ListViewGroup1.Header = "BAS-Files"
        ListViewGroup1.Name = "ListViewGroupBAS"
        ListViewGroup2.Header = "LIB-Files"
        ListViewGroup2.Name = "ListViewGroupLIB"
        ListViewGroup3.Header = "INC-Files"
        ListViewGroup3.Name = "ListViewGroupINC"
        ListViewGroup4.Header = "Other Files"
        ListViewGroup4.Name = "ListViewGroupOther"
        ListViewGroup5.Header = "MathWorks Simulink"
        ListViewGroup5.Name = "ListViewGroupSimulink"
        Me.ListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2, ListViewGroup3, ListViewGroup4, ListViewGroup5})
        Me.ListView.HideSelection = False
        Me.ListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.ListView.LargeImageList = Me.ImageListProjekt
        Me.ListView.Location = New System.Drawing.Point(0, 25)
        Me.ListView.Name = "ListView"
        Me.ListView.OwnerDraw = True
        Me.ListView.ShowItemToolTips = True
        Me.ListView.Size = New System.Drawing.Size(319, 338)
        Me.ListView.SmallImageList = Me.ImageListProjekt
        Me.ListView.TabIndex = 0
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'CHDatei
        '
        Me.CHDatei.Text = "Filename"
        Me.CHDatei.Width = 130
        '
        'CHPfad
        '
        Me.CHPfad.Text = "Directory"
        Me.CHPfad.Width = 86
        '
        'CHTyp
        '
        Me.CHTyp.Text = "Info"
        '
        'ContextMenuProject
        '
        Me.ContextMenuProject.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddOpenFilesToProjectToolStripMenuItem, Me.ToolStripSeparator1, Me.SaveAllFilesOfProjectToolStripMenuItem, Me.ToolStripSeparator2, Me.OpenToolStripMenuItem, Me.RemoveFromProjectToolStripMenuItem, Me.ToolStripMenuItem1, Me.OpenPathInExplorerToolStripMenuItem, Me.AddOtherFileToProjectToolStripMenuItem, Me.CMADsimTrenner, Me.CMADsim1, Me.CMADsim2, Me.CMADsim3})
        Me.ContextMenuProject.Name = "ContextMenuProject"
        Me.ContextMenuProject.Size = New System.Drawing.Size(242, 226)
        '
        'AddOpenFilesToProjectToolStripMenuItem
        '
        Me.AddOpenFilesToProjectToolStripMenuItem.Name = "AddOpenFilesToProjectToolStripMenuItem"
        Me.AddOpenFilesToProjectToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddOpenFilesToProjectToolStripMenuItem.Text = "Add Open Files to Project"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(238, 6)
        '
        'SaveAllFilesOfProjectToolStripMenuItem
        '
        Me.SaveAllFilesOfProjectToolStripMenuItem.Name = "SaveAllFilesOfProjectToolStripMenuItem"
        Me.SaveAllFilesOfProjectToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.SaveAllFilesOfProjectToolStripMenuItem.Text = "Save All Files of Project"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(238, 6)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'RemoveFromProjectToolStripMenuItem
        '
        Me.RemoveFromProjectToolStripMenuItem.Name = "RemoveFromProjectToolStripMenuItem"
        Me.RemoveFromProjectToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.RemoveFromProjectToolStripMenuItem.Text = "Remove from Project"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(238, 6)
        '
        'OpenPathInExplorerToolStripMenuItem
        '
        Me.OpenPathInExplorerToolStripMenuItem.Name = "OpenPathInExplorerToolStripMenuItem"
        Me.OpenPathInExplorerToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.OpenPathInExplorerToolStripMenuItem.Text = "Open Path in Windows Explorer"
        '
        'AddOtherFileToProjectToolStripMenuItem
        '
        Me.AddOtherFileToProjectToolStripMenuItem.Name = "AddOtherFileToProjectToolStripMenuItem"
        Me.AddOtherFileToProjectToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddOtherFileToProjectToolStripMenuItem.Text = "Add Other File to Project..."
        '
        'CMADsim1
        '
        Me.CMADsim1.Name = "CMADsim1"
        Me.CMADsim1.Size = New System.Drawing.Size(241, 22)
        Me.CMADsim1.Text = "ADsim1"
        '
        'CMADsim2
        '
        Me.CMADsim2.Name = "CMADsim2"
        Me.CMADsim2.Size = New System.Drawing.Size(241, 22)
        Me.CMADsim2.Text = "ADsim2"
        '
        'CMADsim3
        '
        Me.CMADsim3.Name = "CMADsim3"
        Me.CMADsim3.Size = New System.Drawing.Size(241, 22)
        Me.CMADsim3.Text = "ADsim3"
        '
        'ImageListProjekt
        '
        Me.ImageListProjekt.ImageStream = CType(resources.GetObject("ImageListProjekt.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListProjekt.TransparentColor = System.Drawing.Color.Teal
        Me.ImageListProjekt.Images.SetKeyName(0, "DokumentADBasic.bmp")
        Me.ImageListProjekt.Images.SetKeyName(1, "DokumentInclude.bmp")
        Me.ImageListProjekt.Images.SetKeyName(2, "Dokument.bmp")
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
        '
        'TSProject
        '
        Me.TSProject.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TSProject.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBNewP, Me.TSBSaveAll, Me.TSBSaveP, Me.TSBOpenP, Me.TSBPSettings, Me.TSS1, Me.TSBCompile, Me.TSBMake, Me.TSBLoad, Me.TSS2, Me.TSBMakeAll, Me.TSBProgrammBootloader})
        Me.TSProject.Location = New System.Drawing.Point(0, 0)
        Me.TSProject.Name = "TSProject"
        Me.TSProject.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSProject.Size = New System.Drawing.Size(319, 25)
        Me.TSProject.TabIndex = 1
        Me.TSProject.Text = "ToolStrip1"
        '
        'TSBNewP
        '
        Me.TSBNewP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBNewP.Image = CType(resources.GetObject("TSBNewP.Image"), System.Drawing.Image)
        Me.TSBNewP.ImageTransparentColor = System.Drawing.Color.Black
        Me.TSBNewP.Name = "TSBNewP"
        Me.TSBNewP.Size = New System.Drawing.Size(23, 22)
        Me.TSBNewP.Text = "ToolStripButton1"
        '
        'TSBSaveAll
        '
        Me.TSBSaveAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBSaveAll.Image = CType(resources.GetObject("TSBSaveAll.Image"), System.Drawing.Image)
        Me.TSBSaveAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBSaveAll.Name = "TSBSaveAll"
        Me.TSBSaveAll.Size = New System.Drawing.Size(23, 22)
        Me.TSBSaveAll.Text = "ToolStripButton2"
        '
        'TSBSaveP
        '
        Me.TSBSaveP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBSaveP.Image = CType(resources.GetObject("TSBSaveP.Image"), System.Drawing.Image)
        Me.TSBSaveP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBSaveP.Name = "TSBSaveP"
        Me.TSBSaveP.Size = New System.Drawing.Size(23, 22)
        Me.TSBSaveP.Text = "ToolStripButton3"
        '
        'TSBOpenP
        '
        Me.TSBOpenP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBOpenP.Image = CType(resources.GetObject("TSBOpenP.Image"), System.Drawing.Image)
        Me.TSBOpenP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBOpenP.Name = "TSBOpenP"
        Me.TSBOpenP.Size = New System.Drawing.Size(23, 22)
        Me.TSBOpenP.Text = "ToolStripButton4"
        '
        'TSBPSettings
        '
        Me.TSBPSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBPSettings.Image = CType(resources.GetObject("TSBPSettings.Image"), System.Drawing.Image)
        Me.TSBPSettings.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBPSettings.Name = "TSBPSettings"
        Me.TSBPSettings.Size = New System.Drawing.Size(23, 22)
        Me.TSBPSettings.Text = "ToolStripButton5"
        '
        'TSS1
        '
        Me.TSS1.Name = "TSS1"
        Me.TSS1.Size = New System.Drawing.Size(6, 25)
        '
        'TSBCompile
        '
        Me.TSBCompile.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBCompile.Image = CType(resources.GetObject("TSBCompile.Image"), System.Drawing.Image)
        Me.TSBCompile.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBCompile.Name = "TSBCompile"
        Me.TSBCompile.Size = New System.Drawing.Size(23, 22)
        Me.TSBCompile.Text = "ToolStripButton7"
        '
        'TSBMake
        '
        Me.TSBMake.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMake.Image = CType(resources.GetObject("TSBMake.Image"), System.Drawing.Image)
        Me.TSBMake.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMake.Name = "TSBMake"
        Me.TSBMake.Size = New System.Drawing.Size(23, 22)
        Me.TSBMake.Text = "ToolStripButton8"
        '
        'TSBLoad
        '
        Me.TSBLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBLoad.Image = CType(resources.GetObject("TSBLoad.Image"), System.Drawing.Image)
        Me.TSBLoad.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBLoad.Name = "TSBLoad"
        Me.TSBLoad.Size = New System.Drawing.Size(23, 22)
        Me.TSBLoad.Text = "ToolStripButton9"
        '
        'TSS2
        '
        Me.TSS2.Name = "TSS2"
        Me.TSS2.Size = New System.Drawing.Size(6, 25)
        '
        'TSBMakeAll
        '
        Me.TSBMakeAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBMakeAll.Image = CType(resources.GetObject("TSBMakeAll.Image"), System.Drawing.Image)
        Me.TSBMakeAll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBMakeAll.Name = "TSBMakeAll"
        Me.TSBMakeAll.Size = New System.Drawing.Size(23, 22)
        Me.TSBMakeAll.Text = "ToolStripButton6"
        '
        'TSBProgrammBootloader
        '
        Me.TSBProgrammBootloader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBProgrammBootloader.Image = CType(resources.GetObject("TSBProgrammBootloader.Image"), System.Drawing.Image)
        Me.TSBProgrammBootloader.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBProgrammBootloader.Name = "TSBProgrammBootloader"
        Me.TSBProgrammBootloader.Size = New System.Drawing.Size(23, 22)
        Me.TSBProgrammBootloader.Text = "ToolStripButton6"
        '
        'TSADsim
        '
        Me.TSADsim.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TSADsim.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBADsim1, Me.TSBADsim2, Me.TSBADsim3})
        Me.TSADsim.Location = New System.Drawing.Point(0, 25)
        Me.TSADsim.Name = "TSADsim"
        Me.TSADsim.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSADsim.Size = New System.Drawing.Size(319, 25)
        Me.TSADsim.TabIndex = 2
        Me.TSADsim.Text = "ToolStrip1"
        Me.TSADsim.Visible = False
        '
        'TSBADsim1
        '
        Me.TSBADsim1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBADsim1.Image = CType(resources.GetObject("TSBADsim1.Image"), System.Drawing.Image)
        Me.TSBADsim1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBADsim1.Name = "TSBADsim1"
        Me.TSBADsim1.Size = New System.Drawing.Size(23, 22)
        Me.TSBADsim1.Text = "TSBADsim1"
        '
        'TSBADsim2
        '
        Me.TSBADsim2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBADsim2.Image = CType(resources.GetObject("TSBADsim2.Image"), System.Drawing.Image)
        Me.TSBADsim2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBADsim2.Name = "TSBADsim2"
        Me.TSBADsim2.Size = New System.Drawing.Size(23, 22)
        Me.TSBADsim2.Text = "TSBADsim2"
        '
        'TSBADsim3
        '
        Me.TSBADsim3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSBADsim3.Image = CType(resources.GetObject("TSBADsim3.Image"), System.Drawing.Image)
        Me.TSBADsim3.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSBADsim3.Name = "TSBADsim3"
        Me.TSBADsim3.Size = New System.Drawing.Size(23, 22)
        Me.TSBADsim3.Text = "TSBADsim3"
        '
        'CMADsimTrenner
        '
        Me.CMADsimTrenner.Name = "CMADsimTrenner"
        Me.CMADsimTrenner.Size = New System.Drawing.Size(238, 6)
        '
        'FProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(319, 388)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FProject"
        Me.Text = "Project"
        Me.Controls.SetChildIndex(Me.PanMain, 0)
        Me.PanMain.ResumeLayout(False)
        Me.PanMain.PerformLayout()
        Me.PanClient.ResumeLayout(False)
        Me.PanClient.PerformLayout()
        Me.ContextMenuProject.ResumeLayout(False)
        Me.TSProject.ResumeLayout(False)
        Me.TSProject.PerformLayout()
        Me.TSADsim.ResumeLayout(False)
        Me.TSADsim.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents CHDatei As System.Windows.Forms.ColumnHeader
    Friend WithEvents CHPfad As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListProjekt As System.Windows.Forms.ImageList
    Friend WithEvents AddOpenFilesToProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveAllFilesOfProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveFromProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ContextMenuProject As System.Windows.Forms.ContextMenuStrip
    Protected WithEvents ListView As System.Windows.Forms.ListView
    Friend WithEvents IL As System.Windows.Forms.ImageList
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents OpenPathInExplorerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddOtherFileToProjectToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSProject As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBNewP As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBSaveAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBSaveP As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBOpenP As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBPSettings As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBMakeAll As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSS1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBCompile As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBMake As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBLoad As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSS2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSBProgrammBootloader As System.Windows.Forms.ToolStripButton
    Friend WithEvents CHTyp As System.Windows.Forms.ColumnHeader
    Friend WithEvents CMADsim1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents TSADsim As System.Windows.Forms.ToolStrip
    Friend WithEvents TSBADsim1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBADsim2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSBADsim3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents CMADsim2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMADsim3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMADsimTrenner As System.Windows.Forms.ToolStripSeparator
End Class
End Namespace
