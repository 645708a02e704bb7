Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FProcess
    Inherits ADbasic6.FrmMuster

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FProcess))
        Me.UcProcess1 = New ADbasic6.UCProcess()
        Me.UcProcess2 = New ADbasic6.UCProcess()
        Me.UcProcess3 = New ADbasic6.UCProcess()
        Me.UcProcess4 = New ADbasic6.UCProcess()
        Me.UcProcess5 = New ADbasic6.UCProcess()
        Me.UcProcess6 = New ADbasic6.UCProcess()
        Me.UcProcess7 = New ADbasic6.UCProcess()
        Me.UcProcess8 = New ADbasic6.UCProcess()
        Me.UcProcess9 = New ADbasic6.UCProcess()
        Me.UcProcess10 = New ADbasic6.UCProcess()
        Me.LImReset = New System.Windows.Forms.Label()
        Me.PanMain.SuspendLayout()
        Me.PanClient.SuspendLayout()
        Me.SuspendLayout()
        '
        'PanMain
        '
        Me.PanMain.Size = New System.Drawing.Size(657, 383)
        Me.PanMain.Tag = ""
        '
        'PanClient
        '
        Me.PanClient.AutoScroll = True
        Me.PanClient.Controls.Add(Me.LImReset)
        Me.PanClient.Controls.Add(Me.UcProcess10)
        Me.PanClient.Controls.Add(Me.UcProcess9)
        Me.PanClient.Controls.Add(Me.UcProcess8)
        Me.PanClient.Controls.Add(Me.UcProcess7)
        Me.PanClient.Controls.Add(Me.UcProcess6)
        Me.PanClient.Controls.Add(Me.UcProcess5)
        Me.PanClient.Controls.Add(Me.UcProcess4)
        Me.PanClient.Controls.Add(Me.UcProcess3)
        Me.PanClient.Controls.Add(Me.UcProcess2)
        Me.PanClient.Controls.Add(Me.UcProcess1)
        Me.PanClient.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.PanClient.Size = New System.Drawing.Size(657, 358)
        '
        'UcProcess1
        '
        Me.UcProcess1.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess1.Enabled = False
        Me.UcProcess1.Location = New System.Drawing.Point(0, 2)
        Me.UcProcess1.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess1.Name = "UcProcess1"
        Me.UcProcess1.ProzessNr = 1
        Me.UcProcess1.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess1.TabIndex = 0
        '
        'UcProcess2
        '
        Me.UcProcess2.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess2.Enabled = False
        Me.UcProcess2.Location = New System.Drawing.Point(0, 27)
        Me.UcProcess2.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess2.Name = "UcProcess2"
        Me.UcProcess2.ProzessNr = 2
        Me.UcProcess2.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess2.TabIndex = 1
        '
        'UcProcess3
        '
        Me.UcProcess3.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess3.Enabled = False
        Me.UcProcess3.Location = New System.Drawing.Point(0, 52)
        Me.UcProcess3.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess3.Name = "UcProcess3"
        Me.UcProcess3.ProzessNr = 3
        Me.UcProcess3.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess3.TabIndex = 2
        '
        'UcProcess4
        '
        Me.UcProcess4.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess4.Enabled = False
        Me.UcProcess4.Location = New System.Drawing.Point(0, 77)
        Me.UcProcess4.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess4.Name = "UcProcess4"
        Me.UcProcess4.ProzessNr = 4
        Me.UcProcess4.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess4.TabIndex = 3
        '
        'UcProcess5
        '
        Me.UcProcess5.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess5.Enabled = False
        Me.UcProcess5.Location = New System.Drawing.Point(0, 102)
        Me.UcProcess5.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess5.Name = "UcProcess5"
        Me.UcProcess5.ProzessNr = 5
        Me.UcProcess5.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess5.TabIndex = 4
        '
        'UcProcess6
        '
        Me.UcProcess6.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess6.Enabled = False
        Me.UcProcess6.Location = New System.Drawing.Point(0, 127)
        Me.UcProcess6.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess6.Name = "UcProcess6"
        Me.UcProcess6.ProzessNr = 6
        Me.UcProcess6.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess6.TabIndex = 5
        '
        'UcProcess7
        '
        Me.UcProcess7.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess7.Enabled = False
        Me.UcProcess7.Location = New System.Drawing.Point(0, 152)
        Me.UcProcess7.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess7.Name = "UcProcess7"
        Me.UcProcess7.ProzessNr = 7
        Me.UcProcess7.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess7.TabIndex = 6
        '
        'UcProcess8
        '
        Me.UcProcess8.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess8.Enabled = False
        Me.UcProcess8.Location = New System.Drawing.Point(0, 177)
        Me.UcProcess8.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess8.Name = "UcProcess8"
        Me.UcProcess8.ProzessNr = 8
        Me.UcProcess8.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess8.TabIndex = 7
        '
        'UcProcess9
        '
        Me.UcProcess9.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess9.Enabled = False
        Me.UcProcess9.Location = New System.Drawing.Point(0, 202)
        Me.UcProcess9.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess9.Name = "UcProcess9"
        Me.UcProcess9.ProzessNr = 9
        Me.UcProcess9.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess9.TabIndex = 8
        '
        'UcProcess10
        '
        Me.UcProcess10.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess10.Enabled = False
        Me.UcProcess10.Location = New System.Drawing.Point(0, 227)
        Me.UcProcess10.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess10.Name = "UcProcess10"
        Me.UcProcess10.ProzessNr = 10
        Me.UcProcess10.Size = New System.Drawing.Size(657, 25)
        Me.UcProcess10.TabIndex = 9
        '
        'LImReset
        '
        Me.LImReset.Dock = System.Windows.Forms.DockStyle.Top
        Me.LImReset.ForeColor = System.Drawing.Color.Red
        Me.LImReset.Location = New System.Drawing.Point(0, 252)
        Me.LImReset.Name = "LImReset"
        Me.LImReset.Size = New System.Drawing.Size(657, 51)
        Me.LImReset.TabIndex = 10
        Me.LImReset.Text = "TiCo processor is stopped."
        Me.LImReset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LImReset.Visible = False
        '
        'FProcess
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.ClientSize = New System.Drawing.Size(657, 383)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FProcess"
        Me.Text = "Processes"
        Me.PanMain.ResumeLayout(False)
        Me.PanMain.PerformLayout()
        Me.PanClient.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents UcProcess1 As UCProcess
    Friend WithEvents UcProcess10 As UCProcess
    Friend WithEvents UcProcess9 As UCProcess
    Friend WithEvents UcProcess8 As UCProcess
    Friend WithEvents UcProcess7 As UCProcess
    Friend WithEvents UcProcess6 As UCProcess
    Friend WithEvents UcProcess5 As UCProcess
    Friend WithEvents UcProcess4 As UCProcess
    Friend WithEvents UcProcess3 As UCProcess
    Friend WithEvents UcProcess2 As UCProcess
    Friend WithEvents LImReset As System.Windows.Forms.Label

End Class
End Namespace
