Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCAusgaben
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
        Me.Tsp = New System.Windows.Forms.ToolStrip
        Me.TSInfo = New System.Windows.Forms.ToolStripButton
        Me.TSToDo = New System.Windows.Forms.ToolStripButton
        Me.TSFind = New System.Windows.Forms.ToolStripButton
        Me.TSDebug = New System.Windows.Forms.ToolStripButton
        Me.TSTiming = New System.Windows.Forms.ToolStripButton
        Me.TSParameterScan = New System.Windows.Forms.ToolStripButton
        Me.TSDeclarations = New System.Windows.Forms.ToolStripButton
        Me.Declarations = New ADbasic6.UCDeclarationen
        Me.ParameterScan = New ADbasic6.UCParameterScan
        Me.TimingFenster = New ADbasic6.UCTiming
        Me.FindDocumentsOfProject = New ADbasic6.UCFindDocumentsOfProject
        Me.ToDoFenster = New ADbasic6.UCToDo
        Me.OutputFenster = New ADbasic6.UCOutputFenster
        Me.DebugFenster = New ADbasic6.UCDebugFenster
        Me.Tsp.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tsp
        '
        Me.Tsp.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Tsp.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.Tsp.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSInfo, Me.TSToDo, Me.TSFind, Me.TSDebug, Me.TSTiming, Me.TSParameterScan, Me.TSDeclarations})
        Me.Tsp.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.Flow
        Me.Tsp.Location = New System.Drawing.Point(0, 407)
        Me.Tsp.Name = "Tsp"
        Me.Tsp.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.Tsp.Size = New System.Drawing.Size(672, 23)
        Me.Tsp.TabIndex = 2
        Me.Tsp.Text = "ToolStrip1"
        '
        'TSInfo
        '
        Me.TSInfo.Image = Global.My.Resources.Resources.AlignTableCellMiddleLeftJust
        Me.TSInfo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSInfo.Name = "TSInfo"
        Me.TSInfo.Size = New System.Drawing.Size(48, 20)
        Me.TSInfo.Text = "Info"
        Me.TSInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSToDo
        '
        Me.TSToDo.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.TSToDo.Image = Global.My.Resources.Resources.CheckGrammar
        Me.TSToDo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSToDo.Name = "TSToDo"
        Me.TSToDo.Size = New System.Drawing.Size(52, 20)
        Me.TSToDo.Text = "ToDo"
        Me.TSToDo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSFind
        '
        Me.TSFind.Image = Global.My.Resources.Resources.Find
        Me.TSFind.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSFind.Name = "TSFind"
        Me.TSFind.Size = New System.Drawing.Size(87, 20)
        Me.TSFind.Text = "Find results"
        Me.TSFind.Visible = False
        '
        'TSDebug
        '
        Me.TSDebug.Image = Global.My.Resources.Resources.Debug
        Me.TSDebug.ImageTransparentColor = System.Drawing.Color.White
        Me.TSDebug.Name = "TSDebug"
        Me.TSDebug.Size = New System.Drawing.Size(95, 20)
        Me.TSDebug.Text = "Debug Errors"
        Me.TSDebug.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSTiming
        '
        Me.TSTiming.Image = Global.My.Resources.Resources.Expiration1
        Me.TSTiming.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSTiming.Name = "TSTiming"
        Me.TSTiming.Size = New System.Drawing.Size(113, 20)
        Me.TSTiming.Text = "Timing Analyzer"
        Me.TSTiming.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSParameterScan
        '
        Me.TSParameterScan.Image = Global.My.Resources.Resources.search
        Me.TSParameterScan.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSParameterScan.Name = "TSParameterScan"
        Me.TSParameterScan.Size = New System.Drawing.Size(111, 20)
        Me.TSParameterScan.Text = "Global Variables"
        Me.TSParameterScan.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TSDeclarations
        '
        Me.TSDeclarations.Image = Global.My.Resources.Resources.VSProject_schema
        Me.TSDeclarations.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSDeclarations.Name = "TSDeclarations"
        Me.TSDeclarations.Size = New System.Drawing.Size(92, 20)
        Me.TSDeclarations.Text = "Declarations"
        Me.TSDeclarations.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Declarations
        '
        Me.Declarations.Location = New System.Drawing.Point(373, 165)
        Me.Declarations.Name = "Declarations"
        Me.Declarations.Size = New System.Drawing.Size(276, 165)
        Me.Declarations.TabIndex = 9
        '
        'ParameterScan
        '
        Me.ParameterScan.Location = New System.Drawing.Point(321, 33)
        Me.ParameterScan.Name = "ParameterScan"
        Me.ParameterScan.Size = New System.Drawing.Size(740, 255)
        Me.ParameterScan.TabIndex = 8
        '
        'TimingFenster
        '
        Me.TimingFenster.EnableGrid = False
        Me.TimingFenster.Location = New System.Drawing.Point(30, 213)
        Me.TimingFenster.Name = "TimingFenster"
        Me.TimingFenster.Size = New System.Drawing.Size(603, 150)
        Me.TimingFenster.TabIndex = 7
        '
        'FindDocumentsOfProject
        '
        Me.FindDocumentsOfProject.Location = New System.Drawing.Point(64, 284)
        Me.FindDocumentsOfProject.Name = "FindDocumentsOfProject"
        Me.FindDocumentsOfProject.Size = New System.Drawing.Size(458, 79)
        Me.FindDocumentsOfProject.TabIndex = 6
        '
        'ToDoFenster
        '
        Me.ToDoFenster.Location = New System.Drawing.Point(64, 165)
        Me.ToDoFenster.Name = "ToDoFenster"
        Me.ToDoFenster.Size = New System.Drawing.Size(438, 102)
        Me.ToDoFenster.TabIndex = 5
        '
        'OutputFenster
        '
        Me.OutputFenster.Location = New System.Drawing.Point(13, 3)
        Me.OutputFenster.Name = "OutputFenster"
        Me.OutputFenster.Size = New System.Drawing.Size(379, 90)
        Me.OutputFenster.TabIndex = 4
        '
        'DebugFenster
        '
        Me.DebugFenster.EnableListview = False
        Me.DebugFenster.Location = New System.Drawing.Point(64, 99)
        Me.DebugFenster.Name = "DebugFenster"
        Me.DebugFenster.Size = New System.Drawing.Size(379, 60)
        Me.DebugFenster.TabIndex = 3
        '
        'UCAusgaben
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Declarations)
        Me.Controls.Add(Me.ParameterScan)
        Me.Controls.Add(Me.TimingFenster)
        Me.Controls.Add(Me.FindDocumentsOfProject)
        Me.Controls.Add(Me.ToDoFenster)
        Me.Controls.Add(Me.OutputFenster)
        Me.Controls.Add(Me.DebugFenster)
        Me.Controls.Add(Me.Tsp)
        Me.Name = "UCAusgaben"
        Me.Size = New System.Drawing.Size(672, 430)
        Me.Tsp.ResumeLayout(False)
        Me.Tsp.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Tsp As System.Windows.Forms.ToolStrip
    Friend WithEvents TSToDo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSInfo As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSDebug As System.Windows.Forms.ToolStripButton
    Friend WithEvents DebugFenster As ADbasic6.UCDebugFenster
    Friend WithEvents OutputFenster As ADbasic6.UCOutputFenster
    Friend WithEvents ToDoFenster As ADbasic6.UCToDo
    Friend WithEvents TSFind As System.Windows.Forms.ToolStripButton
    Friend WithEvents FindDocumentsOfProject As ADbasic6.UCFindDocumentsOfProject
    Friend WithEvents TimingFenster As ADbasic6.UCTiming
    Friend WithEvents TSTiming As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSParameterScan As System.Windows.Forms.ToolStripButton
    Friend WithEvents ParameterScan As ADbasic6.UCParameterScan
    Friend WithEvents TSDeclarations As System.Windows.Forms.ToolStripButton
    Friend WithEvents Declarations As ADbasic6.UCDeclarationen
End Class
End Namespace
