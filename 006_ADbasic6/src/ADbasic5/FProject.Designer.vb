Namespace ADbasic5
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ADwina.Bas")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Regler.bas")
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Global.inc")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Test", New System.Windows.Forms.TreeNode() {TreeNode5, TreeNode6, TreeNode7})
        Dim ListViewGroup1 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("BAS-Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup2 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("INC-Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup3 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("LIB-Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewGroup4 As System.Windows.Forms.ListViewGroup = New System.Windows.Forms.ListViewGroup("Other Files", System.Windows.Forms.HorizontalAlignment.Left)
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Regler.bas", "c:\ADwin"}, 2)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Messprogramm.inc", "c:\Adwin"}, 2)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Counter.bas", "c:\ADwin"}, 2)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem(New String() {"Fuktionen.lib", "c:\Adwin"}, 2)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FProject))
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.ListView = New System.Windows.Forms.ListView
        Me.CHDatei = New System.Windows.Forms.ColumnHeader
        Me.CHPfad = New System.Windows.Forms.ColumnHeader
        Me.ContextMenuProject = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddOpenFilesToProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveAllFilesOfProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveFromProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.OpenPathInExplorerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddOtherFileToProjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageListProjekt = New System.Windows.Forms.ImageList(Me.components)
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.TSProject = New System.Windows.Forms.ToolStrip
        Me.TSBNewP = New System.Windows.Forms.ToolStripButton
        Me.TSBSaveAll = New System.Windows.Forms.ToolStripButton
        Me.TSBSaveP = New System.Windows.Forms.ToolStripButton
        Me.TSBOpenP = New System.Windows.Forms.ToolStripButton
        Me.TSBPSettings = New System.Windows.Forms.ToolStripButton
        Me.TSS1 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBCompile = New System.Windows.Forms.ToolStripButton
        Me.TSBMake = New System.Windows.Forms.ToolStripButton
        Me.TSBLoad = New System.Windows.Forms.ToolStripButton
        Me.TSS2 = New System.Windows.Forms.ToolStripSeparator
        Me.TSBMakeAll = New System.Windows.Forms.ToolStripButton
        Me.PanMain.SuspendLayout()
        Me.PanClient.SuspendLayout()
        Me.ContextMenuProject.SuspendLayout()
        Me.TSProject.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanMain
        '
        Me.PanMain.Size = New System.Drawing.Size(255, 290)
        '
        'PanClient
        '
        Me.PanClient.Controls.Add(Me.ListView)
        Me.PanClient.Controls.Add(Me.TSProject)
        Me.PanClient.Size = New System.Drawing.Size(255, 265)
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.LineColor = System.Drawing.Color.Empty
        Me.TreeView1.Location = New System.Drawing.Point(0, 25)
        Me.TreeView1.Name = "TreeView1"
        TreeNode5.Name = "Knoten2"
        TreeNode5.Text = "ADwina.Bas"
        TreeNode6.Name = "Knoten3"
        TreeNode6.Text = "Regler.bas"
        TreeNode7.Name = "Knoten4"
        TreeNode7.Text = "Global.inc"
        TreeNode4.Name = "Test"
        TreeNode4.Text = "Test"
        Me.TreeView1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode4})
        Me.TreeView1.Size = New System.Drawing.Size(206, 226)
        Me.TreeView1.TabIndex = 1
        '
        'ListView
        '
        Me.ListView.AllowDrop = True
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.CHDatei, Me.CHPfad})
        Me.ListView.ContextMenuStrip = Me.ContextMenuProject
        Me.ListView.Dock = System.Windows.Forms.DockStyle.Fill
        ListViewGroup1.Header = "BAS-Files"
        ListViewGroup1.Name = "ListViewGroupBAS"
        ListViewGroup2.Header = "INC-Files"
        ListViewGroup2.Name = "ListViewGroupINC"
        ListViewGroup3.Header = "LIB-Files"
        ListViewGroup3.Name = "ListViewGroupLIB"
        ListViewGroup4.Header = "Other Files"
        ListViewGroup4.Name = "ListViewGroupOther"
        Me.ListView.Groups.AddRange(New System.Windows.Forms.ListViewGroup() {ListViewGroup1, ListViewGroup2, ListViewGroup3, ListViewGroup4})
        Me.ListView.HideSelection = False
        Me.ListView.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4})
        Me.ListView.LargeImageList = Me.ImageListProjekt
        Me.ListView.Location = New System.Drawing.Point(0, 25)
        Me.ListView.Name = "ListView"
        Me.ListView.ShowItemToolTips = True
        Me.ListView.Size = New System.Drawing.Size(255, 240)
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
        Me.CHPfad.Width = 100
        '
        'ContextMenuProject
        '
        Me.ContextMenuProject.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddOpenFilesToProjectToolStripMenuItem, Me.ToolStripSeparator1, Me.SaveAllFilesOfProjectToolStripMenuItem, Me.ToolStripSeparator2, Me.OpenToolStripMenuItem, Me.RemoveFromProjectToolStripMenuItem, Me.ToolStripMenuItem1, Me.OpenPathInExplorerToolStripMenuItem, Me.AddOtherFileToProjectToolStripMenuItem})
        Me.ContextMenuProject.Name = "ContextMenuProject"
        Me.ContextMenuProject.Size = New System.Drawing.Size(241, 154)
        '
        'AddOpenFilesToProjectToolStripMenuItem
        '
        Me.AddOpenFilesToProjectToolStripMenuItem.Name = "AddOpenFilesToProjectToolStripMenuItem"
        Me.AddOpenFilesToProjectToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.AddOpenFilesToProjectToolStripMenuItem.Text = "Add Open Files to Project"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(237, 6)
        '
        'SaveAllFilesOfProjectToolStripMenuItem
        '
        Me.SaveAllFilesOfProjectToolStripMenuItem.Name = "SaveAllFilesOfProjectToolStripMenuItem"
        Me.SaveAllFilesOfProjectToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.SaveAllFilesOfProjectToolStripMenuItem.Text = "Save All Files of Project"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(237, 6)
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.OpenToolStripMenuItem.Text = "Open"
        '
        'RemoveFromProjectToolStripMenuItem
        '
        Me.RemoveFromProjectToolStripMenuItem.Name = "RemoveFromProjectToolStripMenuItem"
        Me.RemoveFromProjectToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.RemoveFromProjectToolStripMenuItem.Text = "Remove from Project"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(237, 6)
        '
        'OpenPathInExplorerToolStripMenuItem
        '
        Me.OpenPathInExplorerToolStripMenuItem.Name = "OpenPathInExplorerToolStripMenuItem"
        Me.OpenPathInExplorerToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.OpenPathInExplorerToolStripMenuItem.Text = "Open Path in Windows Explorer"
        '
        'AddOtherFileToProjectToolStripMenuItem
        '
        Me.AddOtherFileToProjectToolStripMenuItem.Name = "AddOtherFileToProjectToolStripMenuItem"
        Me.AddOtherFileToProjectToolStripMenuItem.Size = New System.Drawing.Size(240, 22)
        Me.AddOtherFileToProjectToolStripMenuItem.Text = "Add Other File to Project..."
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
        '
        'TSProject
        '
        Me.TSProject.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TSProject.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSBNewP, Me.TSBSaveAll, Me.TSBSaveP, Me.TSBOpenP, Me.TSBPSettings, Me.TSS1, Me.TSBCompile, Me.TSBMake, Me.TSBLoad, Me.TSS2, Me.TSBMakeAll})
        Me.TSProject.Location = New System.Drawing.Point(0, 0)
        Me.TSProject.Name = "TSProject"
        Me.TSProject.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.TSProject.Size = New System.Drawing.Size(255, 25)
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
        'FProject
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(255, 290)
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
End Class
End Namespace
