Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FProcess
    Inherits FrmMuster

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
        Me.UcProcess1 = New UCProcess()
        Me.UcProcess2 = New UCProcess()
        Me.UcProcess3 = New UCProcess()
        Me.UcProcess4 = New UCProcess()
        Me.UcProcess5 = New UCProcess()
        Me.UcProcess6 = New UCProcess()
        Me.UcProcess7 = New UCProcess()
        Me.UcProcess8 = New UCProcess()
        Me.UcProcess9 = New UCProcess()
        Me.UcProcess10 = New UCProcess()
        Me.LImReset = New System.Windows.Forms.Label()
        Me.UcProcess11 = New UCProcess()
        Me.UcProcess12 = New UCProcess()
        Me.UcProcess13 = New UCProcess()
        Me.UcProcess14 = New UCProcess()
        Me.UcProcess15 = New UCProcess()
        Me.Panel_Split = New System.Windows.Forms.Panel()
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
        Me.PanClient.Controls.Add(Me.UcProcess15)
        Me.PanClient.Controls.Add(Me.UcProcess14)
        Me.PanClient.Controls.Add(Me.UcProcess13)
        Me.PanClient.Controls.Add(Me.UcProcess12)
        Me.PanClient.Controls.Add(Me.UcProcess11)
        Me.PanClient.Controls.Add(Me.Panel_Split)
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
        Me.UcProcess1.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess2.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess3.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess4.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess5.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess6.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess7.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess8.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess9.Size = New System.Drawing.Size(640, 25)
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
        Me.UcProcess10.Size = New System.Drawing.Size(640, 25)
        Me.UcProcess10.TabIndex = 9
        '
        'LImReset
        '
        Me.LImReset.Dock = System.Windows.Forms.DockStyle.Top
        Me.LImReset.ForeColor = System.Drawing.Color.Red
        Me.LImReset.Location = New System.Drawing.Point(0, 387)
        Me.LImReset.Name = "LImReset"
        Me.LImReset.Size = New System.Drawing.Size(640, 51)
        Me.LImReset.TabIndex = 10
        Me.LImReset.Text = "TiCo processor is stopped."
        Me.LImReset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LImReset.Visible = False
        '
        'UcProcess11
        '
        Me.UcProcess11.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess11.Enabled = False
        Me.UcProcess11.Location = New System.Drawing.Point(0, 262)
        Me.UcProcess11.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess11.Name = "UcProcess11"
        Me.UcProcess11.ProzessNr = 11
        Me.UcProcess11.Size = New System.Drawing.Size(640, 25)
        Me.UcProcess11.TabIndex = 15
        Me.UcProcess11.Visible = False
        '
        'UcProcess12
        '
        Me.UcProcess12.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess12.Enabled = False
        Me.UcProcess12.Location = New System.Drawing.Point(0, 287)
        Me.UcProcess12.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess12.Name = "UcProcess12"
        Me.UcProcess12.ProzessNr = 12
        Me.UcProcess12.Size = New System.Drawing.Size(640, 25)
        Me.UcProcess12.TabIndex = 14
        Me.UcProcess12.Visible = False
        '
        'UcProcess13
        '
        Me.UcProcess13.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess13.Enabled = False
        Me.UcProcess13.Location = New System.Drawing.Point(0, 312)
        Me.UcProcess13.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess13.Name = "UcProcess13"
        Me.UcProcess13.ProzessNr = 13
        Me.UcProcess13.Size = New System.Drawing.Size(640, 25)
        Me.UcProcess13.TabIndex = 13
        Me.UcProcess13.Visible = False
        '
        'UcProcess14
        '
        Me.UcProcess14.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess14.Enabled = False
        Me.UcProcess14.Location = New System.Drawing.Point(0, 337)
        Me.UcProcess14.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess14.Name = "UcProcess14"
        Me.UcProcess14.ProzessNr = 14
        Me.UcProcess14.Size = New System.Drawing.Size(640, 25)
        Me.UcProcess14.TabIndex = 12
        Me.UcProcess14.Visible = False
        '
        'UcProcess15
        '
        Me.UcProcess15.Dock = System.Windows.Forms.DockStyle.Top
        Me.UcProcess15.Enabled = False
        Me.UcProcess15.Location = New System.Drawing.Point(0, 362)
        Me.UcProcess15.Margin = New System.Windows.Forms.Padding(0)
        Me.UcProcess15.Name = "UcProcess15"
        Me.UcProcess15.ProzessNr = 15
        Me.UcProcess15.Size = New System.Drawing.Size(640, 25)
        Me.UcProcess15.TabIndex = 11
        Me.UcProcess15.Visible = False
        '
        'Panel_Split
        '
        Me.Panel_Split.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Split.Location = New System.Drawing.Point(0, 252)
        Me.Panel_Split.Name = "Panel_Split"
        Me.Panel_Split.Size = New System.Drawing.Size(640, 10)
        Me.Panel_Split.TabIndex = 16
        Me.Panel_Split.Visible = False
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
    Friend WithEvents UcProcess1 As ADbasic6.UCProcess
    Friend WithEvents UcProcess10 As ADbasic6.UCProcess
    Friend WithEvents UcProcess9 As ADbasic6.UCProcess
    Friend WithEvents UcProcess8 As ADbasic6.UCProcess
    Friend WithEvents UcProcess7 As ADbasic6.UCProcess
    Friend WithEvents UcProcess6 As ADbasic6.UCProcess
    Friend WithEvents UcProcess5 As ADbasic6.UCProcess
    Friend WithEvents UcProcess4 As ADbasic6.UCProcess
    Friend WithEvents UcProcess3 As ADbasic6.UCProcess
    Friend WithEvents UcProcess2 As ADbasic6.UCProcess
    Friend WithEvents LImReset As System.Windows.Forms.Label
    Friend WithEvents UcProcess15 As ADbasic6.UCProcess
    Friend WithEvents UcProcess14 As ADbasic6.UCProcess
    Friend WithEvents UcProcess13 As ADbasic6.UCProcess
    Friend WithEvents UcProcess12 As ADbasic6.UCProcess
    Friend WithEvents UcProcess11 As ADbasic6.UCProcess
    Friend WithEvents Panel_Split As System.Windows.Forms.Panel
End Class
End Namespace
