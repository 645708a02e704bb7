Namespace ADbasic6
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fMdiSwitcher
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
        Me.ListBox_LastActivatedMdis = New System.Windows.Forms.ListBox
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label_Footer = New System.Windows.Forms.Label
        Me.Label_Header = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListBox_LastActivatedMdis
        '
        Me.ListBox_LastActivatedMdis.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ListBox_LastActivatedMdis.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListBox_LastActivatedMdis.FormattingEnabled = True
        Me.ListBox_LastActivatedMdis.Location = New System.Drawing.Point(1, 29)
        Me.ListBox_LastActivatedMdis.Name = "ListBox_LastActivatedMdis"
        Me.ListBox_LastActivatedMdis.Size = New System.Drawing.Size(296, 93)
        Me.ListBox_LastActivatedMdis.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Label_Footer)
        Me.Panel1.Controls.Add(Me.ListBox_LastActivatedMdis)
        Me.Panel1.Controls.Add(Me.Label_Header)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(1)
        Me.Panel1.Size = New System.Drawing.Size(300, 125)
        Me.Panel1.TabIndex = 1
        '
        'Label_Footer
        '
        Me.Label_Footer.AutoEllipsis = True
        Me.Label_Footer.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Footer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Label_Footer.Location = New System.Drawing.Point(1, 98)
        Me.Label_Footer.Name = "Label_Footer"
        Me.Label_Footer.Size = New System.Drawing.Size(296, 24)
        Me.Label_Footer.TabIndex = 2
        Me.Label_Footer.Text = "Path"
        Me.Label_Footer.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label_Header
        '
        Me.Label_Header.BackColor = System.Drawing.SystemColors.Control
        Me.Label_Header.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label_Header.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label_Header.Location = New System.Drawing.Point(1, 1)
        Me.Label_Header.Name = "Label_Header"
        Me.Label_Header.Size = New System.Drawing.Size(296, 28)
        Me.Label_Header.TabIndex = 1
        Me.Label_Header.Text = "File"
        Me.Label_Header.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fMdiSwitcher
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(300, 125)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "fMdiSwitcher"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Active files"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ListBox_LastActivatedMdis As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label_Header As System.Windows.Forms.Label
    Friend WithEvents Label_Footer As System.Windows.Forms.Label
End Class
End Namespace
