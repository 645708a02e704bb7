Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FADwinBootloader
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FADwinBootloader))
        Me.DGProgramm = New System.Windows.Forms.DataGridView()
        Me.cName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cFilename = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cPath = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cDatum = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cButtonFile = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TSPB = New System.Windows.Forms.ToolStripProgressBar()
        Me.TSLProz = New System.Windows.Forms.ToolStripStatusLabel()
        Me.BAbbruch = New System.Windows.Forms.Button()
        Me.BStart = New System.Windows.Forms.Button()
        Me.BClose = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.IL = New System.Windows.Forms.ImageList(Me.components)
        Me.BSProgramm = New System.Windows.Forms.BindingSource(Me.components)
        Me.BAddFile = New System.Windows.Forms.Button()
        Me.OFD = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CBReadbackVerboten = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.BSave = New System.Windows.Forms.Button()
        Me.BRead = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DGRead = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewButtonColumn1 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.LInfo = New System.Windows.Forms.Label()
        Me.BReadStatus = New System.Windows.Forms.Button()
        Me.BEnable = New System.Windows.Forms.Button()
        Me.BDisable = New System.Windows.Forms.Button()
        Me.BSRead = New System.Windows.Forms.BindingSource(Me.components)
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        CType(Me.DGProgramm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.BSProgramm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.DGRead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.BSRead, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.SuspendLayout()
        '
        'DGProgramm
        '
        Me.DGProgramm.AllowUserToAddRows = False
        Me.DGProgramm.AllowUserToDeleteRows = False
        Me.DGProgramm.AllowUserToResizeRows = False
        Me.DGProgramm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGProgramm.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.cName, Me.cFilename, Me.cPath, Me.cDatum, Me.cButtonFile})
        Me.DGProgramm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGProgramm.Location = New System.Drawing.Point(5, 5)
        Me.DGProgramm.Name = "DGProgramm"
        Me.DGProgramm.RowHeadersVisible = False
        Me.DGProgramm.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGProgramm.Size = New System.Drawing.Size(649, 319)
        Me.DGProgramm.TabIndex = 0
        '
        'cName
        '
        Me.cName.DataPropertyName = "Name"
        Me.cName.Frozen = True
        Me.cName.HeaderText = "Type"
        Me.cName.Name = "cName"
        Me.cName.ReadOnly = True
        Me.cName.Width = 70
        '
        'cFilename
        '
        Me.cFilename.DataPropertyName = "Filename"
        Me.cFilename.HeaderText = "File name"
        Me.cFilename.Name = "cFilename"
        Me.cFilename.ReadOnly = True
        Me.cFilename.Width = 150
        '
        'cPath
        '
        Me.cPath.DataPropertyName = "Path"
        Me.cPath.HeaderText = "Path"
        Me.cPath.Name = "cPath"
        Me.cPath.ReadOnly = True
        Me.cPath.Width = 250
        '
        'cDatum
        '
        Me.cDatum.DataPropertyName = "Datum"
        Me.cDatum.HeaderText = "Create date"
        Me.cDatum.Name = "cDatum"
        Me.cDatum.ReadOnly = True
        Me.cDatum.Width = 120
        '
        'cButtonFile
        '
        Me.cButtonFile.HeaderText = ""
        Me.cButtonFile.Name = "cButtonFile"
        Me.cButtonFile.Width = 30
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.TSPB, Me.TSLProz})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 423)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(673, 22)
        Me.StatusStrip1.SizingGrip = False
        Me.StatusStrip1.TabIndex = 3
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(55, 17)
        Me.ToolStripStatusLabel1.Text = "Progress:"
        '
        'TSPB
        '
        Me.TSPB.AutoSize = False
        Me.TSPB.Name = "TSPB"
        Me.TSPB.Size = New System.Drawing.Size(300, 16)
        Me.TSPB.Step = 1
        Me.TSPB.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        '
        'TSLProz
        '
        Me.TSLProz.AutoSize = False
        Me.TSLProz.Name = "TSLProz"
        Me.TSLProz.Size = New System.Drawing.Size(150, 17)
        Me.TSLProz.Text = "-"
        '
        'BAbbruch
        '
        Me.BAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BAbbruch.Enabled = False
        Me.BAbbruch.Location = New System.Drawing.Point(8, 3)
        Me.BAbbruch.Name = "BAbbruch"
        Me.BAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.BAbbruch.TabIndex = 1
        Me.BAbbruch.Text = "C&ancel"
        Me.BAbbruch.UseVisualStyleBackColor = True
        '
        'BStart
        '
        Me.BStart.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BStart.Location = New System.Drawing.Point(5, 21)
        Me.BStart.Name = "BStart"
        Me.BStart.Size = New System.Drawing.Size(75, 23)
        Me.BStart.TabIndex = 1
        Me.BStart.Text = "&Program"
        Me.BStart.UseVisualStyleBackColor = True
        '
        'BClose
        '
        Me.BClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BClose.Location = New System.Drawing.Point(590, 3)
        Me.BClose.Name = "BClose"
        Me.BClose.Size = New System.Drawing.Size(75, 23)
        Me.BClose.TabIndex = 2
        Me.BClose.Text = "&Close"
        Me.BClose.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.DGProgramm)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(3, 3)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel1.Size = New System.Drawing.Size(659, 329)
        Me.Panel1.TabIndex = 0
        '
        'IL
        '
        Me.IL.ImageStream = CType(resources.GetObject("IL.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IL.TransparentColor = System.Drawing.Color.Fuchsia
        Me.IL.Images.SetKeyName(0, "delete.bmp")
        Me.IL.Images.SetKeyName(1, "Delete.bmp")
        Me.IL.Images.SetKeyName(2, "OpenFolder.bmp")
        '
        'BAddFile
        '
        Me.BAddFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BAddFile.Location = New System.Drawing.Point(86, 21)
        Me.BAddFile.Name = "BAddFile"
        Me.BAddFile.Size = New System.Drawing.Size(75, 23)
        Me.BAddFile.TabIndex = 2
        Me.BAddFile.Text = "&Add File ..."
        Me.BAddFile.UseVisualStyleBackColor = True
        '
        'OFD
        '
        Me.OFD.Multiselect = True
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(673, 389)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Panel1)
        Me.TabPage1.Controls.Add(Me.Panel4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(665, 382)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Program"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'CBReadbackVerboten
        '
        Me.CBReadbackVerboten.AutoSize = True
        Me.CBReadbackVerboten.Location = New System.Drawing.Point(177, 25)
        Me.CBReadbackVerboten.Name = "CBReadbackVerboten"
        Me.CBReadbackVerboten.Size = New System.Drawing.Size(127, 17)
        Me.CBReadbackVerboten.TabIndex = 3
        Me.CBReadbackVerboten.Text = "Disable ""Read back"""
        Me.CBReadbackVerboten.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(363, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(278, 26)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "On power-up, the bootloader loads all processes in order, " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "bu" & _
            "t it will only start process 10."
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Panel2)
        Me.TabPage2.Controls.Add(Me.Panel5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(665, 363)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Read back"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'BSave
        '
        Me.BSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BSave.Enabled = False
        Me.BSave.Location = New System.Drawing.Point(114, 4)
        Me.BSave.Name = "BSave"
        Me.BSave.Size = New System.Drawing.Size(103, 23)
        Me.BSave.TabIndex = 2
        Me.BSave.Text = "&Save files..."
        Me.BSave.UseVisualStyleBackColor = True
        '
        'BRead
        '
        Me.BRead.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BRead.Location = New System.Drawing.Point(5, 4)
        Me.BRead.Name = "BRead"
        Me.BRead.Size = New System.Drawing.Size(103, 23)
        Me.BRead.TabIndex = 1
        Me.BRead.Text = "&Read back"
        Me.BRead.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.DGRead)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Padding = New System.Windows.Forms.Padding(5)
        Me.Panel2.Size = New System.Drawing.Size(659, 327)
        Me.Panel2.TabIndex = 0
        '
        'DGRead
        '
        Me.DGRead.AllowUserToAddRows = False
        Me.DGRead.AllowUserToDeleteRows = False
        Me.DGRead.AllowUserToResizeRows = False
        Me.DGRead.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGRead.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewButtonColumn1})
        Me.DGRead.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGRead.Location = New System.Drawing.Point(5, 5)
        Me.DGRead.Name = "DGRead"
        Me.DGRead.RowHeadersVisible = False
        Me.DGRead.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGRead.Size = New System.Drawing.Size(649, 317)
        Me.DGRead.TabIndex = 0
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Name"
        Me.DataGridViewTextBoxColumn1.Frozen = True
        Me.DataGridViewTextBoxColumn1.HeaderText = "Type"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 70
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "Filename"
        Me.DataGridViewTextBoxColumn2.HeaderText = "File name"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 150
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "Path"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Original path"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Width = 250
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "Datum"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Create date"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 120
        '
        'DataGridViewButtonColumn1
        '
        Me.DataGridViewButtonColumn1.HeaderText = ""
        Me.DataGridViewButtonColumn1.Name = "DataGridViewButtonColumn1"
        Me.DataGridViewButtonColumn1.Width = 30
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.LInfo)
        Me.TabPage3.Controls.Add(Me.BReadStatus)
        Me.TabPage3.Controls.Add(Me.BEnable)
        Me.TabPage3.Controls.Add(Me.BDisable)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(665, 363)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Enable / Disable"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'LInfo
        '
        Me.LInfo.AutoSize = True
        Me.LInfo.Location = New System.Drawing.Point(133, 31)
        Me.LInfo.Name = "LInfo"
        Me.LInfo.Size = New System.Drawing.Size(37, 13)
        Me.LInfo.TabIndex = 1
        Me.LInfo.Text = "Status"
        '
        'BReadStatus
        '
        Me.BReadStatus.Location = New System.Drawing.Point(8, 26)
        Me.BReadStatus.Name = "BReadStatus"
        Me.BReadStatus.Size = New System.Drawing.Size(119, 23)
        Me.BReadStatus.TabIndex = 0
        Me.BReadStatus.Text = "Read s&tatus"
        Me.BReadStatus.UseVisualStyleBackColor = True
        '
        'BEnable
        '
        Me.BEnable.Location = New System.Drawing.Point(8, 81)
        Me.BEnable.Name = "BEnable"
        Me.BEnable.Size = New System.Drawing.Size(119, 23)
        Me.BEnable.TabIndex = 2
        Me.BEnable.Text = "&Enable bootloader"
        Me.BEnable.UseVisualStyleBackColor = True
        '
        'BDisable
        '
        Me.BDisable.Location = New System.Drawing.Point(8, 110)
        Me.BDisable.Name = "BDisable"
        Me.BDisable.Size = New System.Drawing.Size(119, 23)
        Me.BDisable.TabIndex = 3
        Me.BDisable.Text = "&Disable bootloader"
        Me.BDisable.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.BClose)
        Me.Panel3.Controls.Add(Me.BAbbruch)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 389)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(673, 34)
        Me.Panel3.TabIndex = 4
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.BAddFile)
        Me.Panel4.Controls.Add(Me.Label1)
        Me.Panel4.Controls.Add(Me.CBReadbackVerboten)
        Me.Panel4.Controls.Add(Me.BStart)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel4.Location = New System.Drawing.Point(3, 332)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(659, 47)
        Me.Panel4.TabIndex = 5
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.BSave)
        Me.Panel5.Controls.Add(Me.BRead)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel5.Location = New System.Drawing.Point(3, 330)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(659, 30)
        Me.Panel5.TabIndex = 3
        '
        'FADwinBootloader
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BClose
        Me.ClientSize = New System.Drawing.Size(673, 445)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.StatusStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "FADwinBootloader"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bootloader"
        CType(Me.DGProgramm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        CType(Me.BSProgramm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.DGRead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.BSRead, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DGProgramm As System.Windows.Forms.DataGridView
    Friend WithEvents StatusStrip1 As System.Windows.Forms.StatusStrip
    Friend WithEvents TSLProz As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents TSPB As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents BAbbruch As System.Windows.Forms.Button
    Friend WithEvents BStart As System.Windows.Forms.Button
    Friend WithEvents BClose As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents IL As System.Windows.Forms.ImageList
    Friend WithEvents BSProgramm As System.Windows.Forms.BindingSource
    Friend WithEvents BAddFile As System.Windows.Forms.Button
    Friend WithEvents OFD As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DGRead As System.Windows.Forms.DataGridView
    Friend WithEvents BRead As System.Windows.Forms.Button
    Friend WithEvents BSRead As System.Windows.Forms.BindingSource
    Friend WithEvents BSave As System.Windows.Forms.Button
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LInfo As System.Windows.Forms.Label
    Friend WithEvents BDisable As System.Windows.Forms.Button
    Friend WithEvents BEnable As System.Windows.Forms.Button
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents BReadStatus As System.Windows.Forms.Button
    Friend WithEvents CBReadbackVerboten As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cFilename As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cPath As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cDatum As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cButtonFile As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewButtonColumn1 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
End Class
End Namespace
