<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class formProgressBar
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang der Basisklasse, um Komponenten zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Sie kann mit dem Windows Form-Designer modifiziert werden.  Verwenden Sie nicht den Code-Editor zur Bearbeitung.
    Friend WithEvents PgbCreation As System.Windows.Forms.ProgressBar
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.PgbCreation = New System.Windows.Forms.ProgressBar
        Me.SuspendLayout()
        '
        'PgbCreation
        '
        Me.PgbCreation.Location = New System.Drawing.Point(3, 12)
        Me.PgbCreation.Name = "PgbCreation"
        Me.PgbCreation.Size = New System.Drawing.Size(288, 23)
        Me.PgbCreation.TabIndex = 0
        '
        'formProgressBar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(298, 65)
        Me.ControlBox = False
        Me.Controls.Add(Me.PgbCreation)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "formProgressBar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Progress of creation"
        Me.ResumeLayout(False)

    End Sub

End Class
