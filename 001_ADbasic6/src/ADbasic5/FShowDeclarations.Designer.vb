Namespace ADbasic5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FShowDeclarations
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FShowDeclarations))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.TC = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.CBShowGroups = New System.Windows.Forms.CheckBox()
        Me.BUpdate = New System.Windows.Forms.Button()
        Me.TC.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageList
        '
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList.Images.SetKeyName(0, "VSObject_Field.bmp")
        Me.ImageList.Images.SetKeyName(1, "VSObject_Method.bmp")
        Me.ImageList.Images.SetKeyName(2, "VSObject_Macro.bmp")
        Me.ImageList.Images.SetKeyName(3, "Document.bmp")
        Me.ImageList.Images.SetKeyName(4, "Control_ImageList.bmp")
        '
        'TC
        '
        Me.TC.Controls.Add(Me.TabPage1)
        Me.TC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TC.ImageList = Me.ImageList
        Me.TC.Location = New System.Drawing.Point(0, 0)
        Me.TC.Multiline = True
        Me.TC.Name = "TC"
        Me.TC.SelectedIndex = 0
        Me.TC.Size = New System.Drawing.Size(478, 444)
        Me.TC.TabIndex = 1
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(470, 417)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CBShowGroups)
        Me.Panel1.Controls.Add(Me.BUpdate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 444)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(478, 39)
        Me.Panel1.TabIndex = 2
        '
        'CBShowGroups
        '
        Me.CBShowGroups.AutoSize = True
        Me.CBShowGroups.Checked = True
        Me.CBShowGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CBShowGroups.Location = New System.Drawing.Point(145, 13)
        Me.CBShowGroups.Name = "CBShowGroups"
        Me.CBShowGroups.Size = New System.Drawing.Size(90, 17)
        Me.CBShowGroups.TabIndex = 1
        Me.CBShowGroups.Text = "Show Groups"
        Me.CBShowGroups.UseVisualStyleBackColor = True
        '
        'BUpdate
        '
        Me.BUpdate.Location = New System.Drawing.Point(12, 9)
        Me.BUpdate.Name = "BUpdate"
        Me.BUpdate.Size = New System.Drawing.Size(75, 23)
        Me.BUpdate.TabIndex = 0
        Me.BUpdate.Text = "Update"
        Me.BUpdate.UseVisualStyleBackColor = True
        '
        'FShowDeclarations
        '
        Me.ClientSize = New System.Drawing.Size(478, 483)
        Me.Controls.Add(Me.TC)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "FShowDeclarations"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Declarations"
        Me.TC.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Friend WithEvents TC As System.Windows.Forms.TabControl
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents BUpdate As System.Windows.Forms.Button
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents CBShowGroups As System.Windows.Forms.CheckBox
End Class
End Namespace
