Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FProjectSettings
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
        Me.BAbbruch = New System.Windows.Forms.Button
        Me.BOK = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.LText2 = New System.Windows.Forms.Label
        Me.LText1 = New System.Windows.Forms.Label
        Me.CBDeviceNo = New System.Windows.Forms.CheckBox
        Me.CBModulAdress = New System.Windows.Forms.CheckBox
        Me.CBTimingAnalyzer = New System.Windows.Forms.CheckBox
        Me.CBADwinSystem = New System.Windows.Forms.CheckBox
        Me.CBTiCoProcessor = New System.Windows.Forms.CheckBox
        Me.CBDebugMode = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TBDescription = New System.Windows.Forms.TextBox
        Me.Panel1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'BAbbruch
        '
        Me.BAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BAbbruch.CausesValidation = False
        Me.BAbbruch.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BAbbruch.Location = New System.Drawing.Point(368, 11)
        Me.BAbbruch.Name = "BAbbruch"
        Me.BAbbruch.Size = New System.Drawing.Size(75, 23)
        Me.BAbbruch.TabIndex = 11
        Me.BAbbruch.Text = "&Cancel"
        Me.BAbbruch.UseVisualStyleBackColor = True
        '
        'BOK
        '
        Me.BOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.BOK.Location = New System.Drawing.Point(287, 11)
        Me.BOK.Name = "BOK"
        Me.BOK.Size = New System.Drawing.Size(75, 23)
        Me.BOK.TabIndex = 10
        Me.BOK.Text = "&OK"
        Me.BOK.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BAbbruch)
        Me.Panel1.Controls.Add(Me.BOK)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 220)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(455, 46)
        Me.Panel1.TabIndex = 12
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(455, 220)
        Me.TabControl1.TabIndex = 13
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(447, 194)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "General"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LText2)
        Me.GroupBox1.Controls.Add(Me.LText1)
        Me.GroupBox1.Controls.Add(Me.CBDeviceNo)
        Me.GroupBox1.Controls.Add(Me.CBModulAdress)
        Me.GroupBox1.Controls.Add(Me.CBTimingAnalyzer)
        Me.GroupBox1.Controls.Add(Me.CBADwinSystem)
        Me.GroupBox1.Controls.Add(Me.CBTiCoProcessor)
        Me.GroupBox1.Controls.Add(Me.CBDebugMode)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(441, 159)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Settings are stored in the Project File"
        '
        'LText2
        '
        Me.LText2.AutoSize = True
        Me.LText2.Location = New System.Drawing.Point(11, 86)
        Me.LText2.Name = "LText2"
        Me.LText2.Size = New System.Drawing.Size(69, 13)
        Me.LText2.TabIndex = 1
        Me.LText2.Text = "Menu Debug"
        '
        'LText1
        '
        Me.LText1.AutoSize = True
        Me.LText1.Location = New System.Drawing.Point(11, 22)
        Me.LText1.Name = "LText1"
        Me.LText1.Size = New System.Drawing.Size(86, 13)
        Me.LText1.TabIndex = 1
        Me.LText1.Text = "Compiler Options"
        '
        'CBDeviceNo
        '
        Me.CBDeviceNo.AutoSize = True
        Me.CBDeviceNo.Location = New System.Drawing.Point(26, 64)
        Me.CBDeviceNo.Name = "CBDeviceNo"
        Me.CBDeviceNo.Size = New System.Drawing.Size(80, 17)
        Me.CBDeviceNo.TabIndex = 0
        Me.CBDeviceNo.Text = "Device No."
        Me.CBDeviceNo.UseVisualStyleBackColor = True
        '
        'CBModulAdress
        '
        Me.CBModulAdress.AutoSize = True
        Me.CBModulAdress.Location = New System.Drawing.Point(145, 110)
        Me.CBModulAdress.Name = "CBModulAdress"
        Me.CBModulAdress.Size = New System.Drawing.Size(102, 17)
        Me.CBModulAdress.TabIndex = 0
        Me.CBModulAdress.Text = "Module Address"
        Me.CBModulAdress.UseVisualStyleBackColor = True
        '
        'CBTimingAnalyzer
        '
        Me.CBTimingAnalyzer.AutoSize = True
        Me.CBTimingAnalyzer.Location = New System.Drawing.Point(26, 128)
        Me.CBTimingAnalyzer.Name = "CBTimingAnalyzer"
        Me.CBTimingAnalyzer.Size = New System.Drawing.Size(100, 17)
        Me.CBTimingAnalyzer.TabIndex = 0
        Me.CBTimingAnalyzer.Text = "Timing Analyzer"
        Me.CBTimingAnalyzer.UseVisualStyleBackColor = True
        '
        'CBADwinSystem
        '
        Me.CBADwinSystem.AutoSize = True
        Me.CBADwinSystem.Location = New System.Drawing.Point(26, 41)
        Me.CBADwinSystem.Name = "CBADwinSystem"
        Me.CBADwinSystem.Size = New System.Drawing.Size(165, 17)
        Me.CBADwinSystem.TabIndex = 0
        Me.CBADwinSystem.Text = "ADwin System and Processor"
        Me.CBADwinSystem.UseVisualStyleBackColor = True
        '
        'CBTiCoProcessor
        '
        Me.CBTiCoProcessor.AutoSize = True
        Me.CBTiCoProcessor.Location = New System.Drawing.Point(145, 87)
        Me.CBTiCoProcessor.Name = "CBTiCoProcessor"
        Me.CBTiCoProcessor.Size = New System.Drawing.Size(73, 17)
        Me.CBTiCoProcessor.TabIndex = 0
        Me.CBTiCoProcessor.Text = "Processor"
        Me.CBTiCoProcessor.UseVisualStyleBackColor = True
        '
        'CBDebugMode
        '
        Me.CBDebugMode.AutoSize = True
        Me.CBDebugMode.Location = New System.Drawing.Point(26, 105)
        Me.CBDebugMode.Name = "CBDebugMode"
        Me.CBDebugMode.Size = New System.Drawing.Size(88, 17)
        Me.CBDebugMode.TabIndex = 0
        Me.CBDebugMode.Text = "Debug Mode"
        Me.CBDebugMode.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.TBDescription)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(447, 194)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Description"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TBDescription
        '
        Me.TBDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TBDescription.Location = New System.Drawing.Point(3, 3)
        Me.TBDescription.Multiline = True
        Me.TBDescription.Name = "TBDescription"
        Me.TBDescription.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TBDescription.Size = New System.Drawing.Size(441, 188)
        Me.TBDescription.TabIndex = 0
        '
        'FProjectSettings
        '
        Me.ClientSize = New System.Drawing.Size(455, 266)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FProjectSettings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Project Settings"
        Me.Panel1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BAbbruch As System.Windows.Forms.Button
    Friend WithEvents BOK As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents CBTimingAnalyzer As System.Windows.Forms.CheckBox
    Friend WithEvents CBDebugMode As System.Windows.Forms.CheckBox
    Friend WithEvents CBADwinSystem As System.Windows.Forms.CheckBox
    Friend WithEvents CBDeviceNo As System.Windows.Forms.CheckBox
    Friend WithEvents TBDescription As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CBModulAdress As System.Windows.Forms.CheckBox
    Friend WithEvents CBTiCoProcessor As System.Windows.Forms.CheckBox
    Friend WithEvents LText2 As System.Windows.Forms.Label
    Friend WithEvents LText1 As System.Windows.Forms.Label
End Class
End Namespace
