<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FHilfe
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
           Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FHilfe))
           Me.IL = New System.Windows.Forms.ImageList(Me.components)
           Me.Panel1 = New System.Windows.Forms.Panel
           Me.Panel2 = New System.Windows.Forms.Panel
           Me.UcBrowser1 = New ucBrowser
           Me.Splitter1 = New System.Windows.Forms.Splitter
           Me.TC = New TabControlEx
           Me.TPInhalt = New System.Windows.Forms.TabPage
           Me.UcInhalt1 = New ucInhalt
           Me.TreeView1 = New System.Windows.Forms.TreeView
           Me.TPIndex = New System.Windows.Forms.TabPage
           Me.UcIndex1 = New ucIndex
           Me.TPSuche = New System.Windows.Forms.TabPage
           Me.UcSuche1 = New ucSuche
           Me.TPBefehle = New System.Windows.Forms.TabPage
           Me.UcBefehle1 = New ucBefehle
           Me.ILReiter = New System.Windows.Forms.ImageList(Me.components)
           Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
           Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.CloseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.TabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.AddNewTabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.CloseCurrentTabToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
           Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator
           Me.NavigateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.BackToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.ForwardToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
           Me.TimerWatchdog = New System.Windows.Forms.Timer(Me.components)
           Me.Panel1.SuspendLayout()
           Me.Panel2.SuspendLayout()
           Me.TC.SuspendLayout()
           Me.TPInhalt.SuspendLayout()
           Me.TPIndex.SuspendLayout()
           Me.TPSuche.SuspendLayout()
           Me.TPBefehle.SuspendLayout()
           Me.MenuStrip1.SuspendLayout()
           Me.SuspendLayout()
           '
           'IL
           '
           Me.IL.ImageStream = CType(resources.GetObject("IL.ImageStream"), System.Windows.Forms.ImageListStreamer)
           Me.IL.TransparentColor = System.Drawing.Color.Fuchsia
           Me.IL.Images.SetKeyName(0, "Control_TreeView.bmp")
           Me.IL.Images.SetKeyName(1, "List_Bullets.bmp")
           Me.IL.Images.SetKeyName(2, "Find.bmp")
           Me.IL.Images.SetKeyName(3, "search.bmp")
           Me.IL.Images.SetKeyName(4, "SortAscending_24.bmp")
           Me.IL.Images.SetKeyName(5, "VSObject_Type.bmp")
           '
           'Panel1
           '
           Me.Panel1.Controls.Add(Me.Panel2)
           Me.Panel1.Controls.Add(Me.Splitter1)
           Me.Panel1.Controls.Add(Me.TC)
           Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.Panel1.Location = New System.Drawing.Point(0, 0)
           Me.Panel1.Name = "Panel1"
           Me.Panel1.Size = New System.Drawing.Size(911, 588)
           Me.Panel1.TabIndex = 4
           '
           'Panel2
           '
           Me.Panel2.Controls.Add(Me.UcBrowser1)
           Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
           Me.Panel2.Location = New System.Drawing.Point(318, 0)
           Me.Panel2.Name = "Panel2"
           Me.Panel2.Size = New System.Drawing.Size(593, 588)
           Me.Panel2.TabIndex = 4
           '
           'UcBrowser1
           '
           Me.UcBrowser1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.UcBrowser1.Location = New System.Drawing.Point(0, 0)
           Me.UcBrowser1.Name = "UcBrowser1"
           Me.UcBrowser1.Size = New System.Drawing.Size(593, 588)
           Me.UcBrowser1.TabIndex = 4
           '
           'Splitter1
           '
           Me.Splitter1.Location = New System.Drawing.Point(315, 0)
           Me.Splitter1.Name = "Splitter1"
           Me.Splitter1.Size = New System.Drawing.Size(3, 588)
           Me.Splitter1.TabIndex = 2
           Me.Splitter1.TabStop = False
           '
           'TC
           '
           Me.TC.Controls.Add(Me.TPInhalt)
           Me.TC.Controls.Add(Me.TPIndex)
           Me.TC.Controls.Add(Me.TPSuche)
           Me.TC.Controls.Add(Me.TPBefehle)
           Me.TC.Dock = System.Windows.Forms.DockStyle.Left
           Me.TC.ImageList = Me.IL
           Me.TC.Location = New System.Drawing.Point(0, 0)
           Me.TC.Name = "TC"
           Me.TC.SelectedIndex = 0
           Me.TC.Size = New System.Drawing.Size(315, 588)
           Me.TC.TabIndex = 1
           '
           'TPInhalt
           '
           Me.TPInhalt.Controls.Add(Me.UcInhalt1)
           Me.TPInhalt.Controls.Add(Me.TreeView1)
           Me.TPInhalt.ImageIndex = 0
           Me.TPInhalt.Location = New System.Drawing.Point(4, 23)
           Me.TPInhalt.Name = "TPInhalt"
           Me.TPInhalt.Padding = New System.Windows.Forms.Padding(3)
           Me.TPInhalt.Size = New System.Drawing.Size(307, 561)
           Me.TPInhalt.TabIndex = 0
           Me.TPInhalt.Text = "Content"
           Me.TPInhalt.UseVisualStyleBackColor = True
           '
           'UcInhalt1
           '
           Me.UcInhalt1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.UcInhalt1.Location = New System.Drawing.Point(3, 3)
           Me.UcInhalt1.Name = "UcInhalt1"
           Me.UcInhalt1.Size = New System.Drawing.Size(301, 555)
           Me.UcInhalt1.TabIndex = 1
           '
           'TreeView1
           '
           Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.TreeView1.Location = New System.Drawing.Point(3, 3)
           Me.TreeView1.Name = "TreeView1"
           Me.TreeView1.Size = New System.Drawing.Size(301, 555)
           Me.TreeView1.TabIndex = 0
           '
           'TPIndex
           '
           Me.TPIndex.Controls.Add(Me.UcIndex1)
           Me.TPIndex.ImageKey = "SortAscending_24.bmp"
           Me.TPIndex.Location = New System.Drawing.Point(4, 23)
           Me.TPIndex.Name = "TPIndex"
           Me.TPIndex.Padding = New System.Windows.Forms.Padding(3)
           Me.TPIndex.Size = New System.Drawing.Size(307, 561)
           Me.TPIndex.TabIndex = 2
           Me.TPIndex.Text = "Index"
           Me.TPIndex.UseVisualStyleBackColor = True
           '
           'UcIndex1
           '
           Me.UcIndex1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.UcIndex1.Location = New System.Drawing.Point(3, 3)
           Me.UcIndex1.Name = "UcIndex1"
           Me.UcIndex1.Size = New System.Drawing.Size(301, 555)
           Me.UcIndex1.TabIndex = 0
           '
           'TPSuche
           '
           Me.TPSuche.Controls.Add(Me.UcSuche1)
           Me.TPSuche.ImageKey = "search.bmp"
           Me.TPSuche.Location = New System.Drawing.Point(4, 23)
           Me.TPSuche.Name = "TPSuche"
           Me.TPSuche.Padding = New System.Windows.Forms.Padding(3)
           Me.TPSuche.Size = New System.Drawing.Size(307, 561)
           Me.TPSuche.TabIndex = 1
           Me.TPSuche.Text = "Search"
           Me.TPSuche.UseVisualStyleBackColor = True
           '
           'UcSuche1
           '
           Me.UcSuche1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.UcSuche1.Location = New System.Drawing.Point(3, 3)
           Me.UcSuche1.Name = "UcSuche1"
           Me.UcSuche1.Size = New System.Drawing.Size(301, 555)
           Me.UcSuche1.TabIndex = 0
           '
           'TPBefehle
           '
           Me.TPBefehle.Controls.Add(Me.UcBefehle1)
           Me.TPBefehle.ImageKey = "VSObject_Type.bmp"
           Me.TPBefehle.Location = New System.Drawing.Point(4, 23)
           Me.TPBefehle.Name = "TPBefehle"
           Me.TPBefehle.Padding = New System.Windows.Forms.Padding(3)
           Me.TPBefehle.Size = New System.Drawing.Size(307, 561)
           Me.TPBefehle.TabIndex = 3
           Me.TPBefehle.Text = "Commands"
           Me.TPBefehle.UseVisualStyleBackColor = True
           '
           'UcBefehle1
           '
           Me.UcBefehle1.Dock = System.Windows.Forms.DockStyle.Fill
           Me.UcBefehle1.Location = New System.Drawing.Point(3, 3)
           Me.UcBefehle1.Name = "UcBefehle1"
           Me.UcBefehle1.Size = New System.Drawing.Size(301, 555)
           Me.UcBefehle1.TabIndex = 0
           '
           'ILReiter
           '
           Me.ILReiter.ImageStream = CType(resources.GetObject("ILReiter.ImageStream"), System.Windows.Forms.ImageListStreamer)
           Me.ILReiter.TransparentColor = System.Drawing.Color.White
           Me.ILReiter.Images.SetKeyName(0, "CloseEnabled.bmp")
           '
           'MenuStrip1
           '
           Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.TabToolStripMenuItem, Me.NavigateToolStripMenuItem})
           Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
           Me.MenuStrip1.Name = "MenuStrip1"
           Me.MenuStrip1.Size = New System.Drawing.Size(911, 24)
           Me.MenuStrip1.TabIndex = 5
           Me.MenuStrip1.Text = "MenuStrip1"
           Me.MenuStrip1.Visible = False
           '
           'FileToolStripMenuItem
           '
           Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CloseToolStripMenuItem})
           Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
           Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
           Me.FileToolStripMenuItem.Text = "File"
           '
           'CloseToolStripMenuItem
           '
           Me.CloseToolStripMenuItem.Name = "CloseToolStripMenuItem"
           Me.CloseToolStripMenuItem.Size = New System.Drawing.Size(101, 22)
           Me.CloseToolStripMenuItem.Text = "close"
           '
           'TabToolStripMenuItem
           '
           Me.TabToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddNewTabToolStripMenuItem, Me.CloseCurrentTabToolStripMenuItem, Me.ToolStripMenuItem1, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.ToolStripMenuItem2})
           Me.TabToolStripMenuItem.Name = "TabToolStripMenuItem"
           Me.TabToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
           Me.TabToolStripMenuItem.Text = "Tab"
           '
           'AddNewTabToolStripMenuItem
           '
           Me.AddNewTabToolStripMenuItem.Name = "AddNewTabToolStripMenuItem"
           Me.AddNewTabToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.T), System.Windows.Forms.Keys)
           Me.AddNewTabToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
           Me.AddNewTabToolStripMenuItem.Text = "add new"
           '
           'CloseCurrentTabToolStripMenuItem
           '
           Me.CloseCurrentTabToolStripMenuItem.Name = "CloseCurrentTabToolStripMenuItem"
           Me.CloseCurrentTabToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
           Me.CloseCurrentTabToolStripMenuItem.Text = "close"
           '
           'ToolStripMenuItem1
           '
           Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
           Me.ToolStripMenuItem1.Size = New System.Drawing.Size(159, 6)
           '
           'PrintToolStripMenuItem
           '
           Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
           Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
           Me.PrintToolStripMenuItem.Text = "print"
           '
           'PrintPreviewToolStripMenuItem
           '
           Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
           Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
           Me.PrintPreviewToolStripMenuItem.Text = "print preview"
           '
           'ToolStripMenuItem2
           '
           Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
           Me.ToolStripMenuItem2.Size = New System.Drawing.Size(159, 6)
           '
           'NavigateToolStripMenuItem
           '
           Me.NavigateToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BackToolStripMenuItem, Me.ForwardToolStripMenuItem})
           Me.NavigateToolStripMenuItem.Name = "NavigateToolStripMenuItem"
           Me.NavigateToolStripMenuItem.Size = New System.Drawing.Size(66, 20)
           Me.NavigateToolStripMenuItem.Text = "Navigate"
           '
           'BackToolStripMenuItem
           '
           Me.BackToolStripMenuItem.Name = "BackToolStripMenuItem"
           Me.BackToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
           Me.BackToolStripMenuItem.Text = "back"
           '
           'ForwardToolStripMenuItem
           '
           Me.ForwardToolStripMenuItem.Name = "ForwardToolStripMenuItem"
           Me.ForwardToolStripMenuItem.Size = New System.Drawing.Size(115, 22)
           Me.ForwardToolStripMenuItem.Text = "forward"
           '
           'TimerWatchdog
           '
           Me.TimerWatchdog.Interval = 10000
           '
           'FHilfe
           '
           Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
           Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
           Me.ClientSize = New System.Drawing.Size(911, 588)
           Me.Controls.Add(Me.Panel1)
           Me.Controls.Add(Me.MenuStrip1)
           Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
           Me.KeyPreview = True
           Me.MainMenuStrip = Me.MenuStrip1
           Me.Name = "FHilfe"
           Me.Text = "ADwin-Help"
           Me.Panel1.ResumeLayout(False)
           Me.Panel2.ResumeLayout(False)
           Me.TC.ResumeLayout(False)
           Me.TPInhalt.ResumeLayout(False)
           Me.TPIndex.ResumeLayout(False)
           Me.TPSuche.ResumeLayout(False)
           Me.TPBefehle.ResumeLayout(False)
           Me.MenuStrip1.ResumeLayout(False)
           Me.MenuStrip1.PerformLayout()
           Me.ResumeLayout(False)
           Me.PerformLayout()

       End Sub
       Friend WithEvents TC As TabControlEx
	Friend WithEvents TPInhalt As System.Windows.Forms.TabPage
	Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
	Friend WithEvents TPSuche As System.Windows.Forms.TabPage
       Friend WithEvents UcSuche1 As ADbasic6.ucSuche
       Friend WithEvents UcInhalt1 As ADbasic6.ucInhalt
	Friend WithEvents TPIndex As System.Windows.Forms.TabPage
       Friend WithEvents UcIndex1 As ADbasic6.ucIndex
	Friend WithEvents TPBefehle As System.Windows.Forms.TabPage
       Friend WithEvents UcBefehle1 As ADbasic6.ucBefehle
	Friend WithEvents Panel1 As System.Windows.Forms.Panel
	Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
	Friend WithEvents IL As System.Windows.Forms.ImageList
	Friend WithEvents Panel2 As System.Windows.Forms.Panel
       Friend WithEvents ILReiter As System.Windows.Forms.ImageList
       Friend WithEvents UcBrowser1 As ADwinHelp.ucBrowser
       Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
       Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents CloseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents TabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents AddNewTabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents CloseCurrentTabToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
       Friend WithEvents PrintToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents PrintPreviewToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents NavigateToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents BackToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents ForwardToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
       Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
       Friend WithEvents TimerWatchdog As System.Windows.Forms.Timer
   End Class
