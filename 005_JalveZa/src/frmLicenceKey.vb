''' <summary>
''' The licence dialog, shown at start (Cancel ends the program) and by Help › Change License….
''' It returns OK at once while a valid licence is held (blnLicenseOK); otherwise it asks for a
''' licence key. No licence scheme ships with this program, so no key is accepted.
''' </summary>
Public Class frmLicenceKey
    Inherits Form

    Friend WithEvents lblText As Label
    Friend WithEvents txtKey As TextBox
    Friend WithEvents btnOK As Button
    Friend WithEvents btnCancel As Button

    Public Sub New()
        lblText = New Label
        txtKey = New TextBox
        btnOK = New Button
        btnCancel = New Button
        Me.SuspendLayout()
        lblText.SetBounds(12, 12, 376, 36)
        lblText.Text = "JalveZa is not licensed on this computer." & vbNewLine & "Please enter your licence key:"
        txtKey.SetBounds(12, 54, 376, 20)
        txtKey.Name = "txtKey"
        btnOK.SetBounds(232, 86, 75, 25)
        btnOK.Text = "OK"
        btnOK.Name = "btnOK"
        btnCancel.SetBounds(313, 86, 75, 25)
        btnCancel.Text = "Cancel"
        btnCancel.Name = "btnCancel"
        btnCancel.DialogResult = DialogResult.Cancel
        Me.Controls.AddRange(New Control() {lblText, txtKey, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        Me.ClientSize = New Size(400, 123)
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = True
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Name = "frmLicenceKey"
        Me.Text = "JalveZa - Licence"
        Me.ResumeLayout(False)
    End Sub

    Private Sub frmLicenceKey_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If blnLicenseOK Then Me.DialogResult = DialogResult.OK
    End Sub

    ''' <summary>No licence scheme ships with this program: no key is valid.</summary>
    Private Function SchluesselGueltig(ByVal strKey As String) As Boolean
        Return False
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If SchluesselGueltig(txtKey.Text.Trim) Then
            blnLicenseOK = True
            Me.DialogResult = DialogResult.OK
        Else
            MsgBox("The licence key is not valid.", MsgBoxStyle.OkOnly Or MsgBoxStyle.Exclamation, "Licence")
            txtKey.SelectAll()
            txtKey.Focus()
        End If
    End Sub

End Class
