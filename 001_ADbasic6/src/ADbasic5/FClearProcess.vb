' Modal dialog that asks for a process number from 1 to 15, checks it when the text box loses
' focus, asks the user to confirm the deletion, and hands the number back to the caller.
Namespace ADbasic5
Partial Public Class FClearProcess
    Inherits ADbasic5.FMuster
    Private No As Short

    Public Function DoClearProcess() As Short
        ' Valid process numbers start at 1, so -1 tells the caller that the dialog ended without
        ' OK.
        If MyBase.ShowDialog(FHauptform.oberstes_Fenster) = DialogResult.OK Then Return No
        Return -1
    End Function

    Private Sub TBProcessNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBProcessNo.Validating
        Try
            ' Text that is not a number, or does not fit in a Short, throws here and becomes 0, so
            ' it fails the range check below.
            No = Convert.ToInt16(TBProcessNo.Text)
        Catch ex As Exception
            No = 0
        End Try
        If No <= 0 Or No > 15 Then
            Fehlermeldung(eFehlermeldung.Zahl_zwischen_1_und_15_eingeben, "")
            ' Cancelling the validation keeps focus in the text box until a number from 1 to 15 is
            ' entered.
            e.Cancel = True
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Answering No sets the result to Cancel, so DoClearProcess returns -1; any other answer
        ' leaves the result unchanged.
        If FrageDialog(eFrage.Prozess_Loeschen, No.ToString()) = System.Windows.Forms.DialogResult.No Then Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub FClearProcess_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.TBProcessNo.Focus()
    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(eHcF.Prozess_loeschen)
    End Sub
End Class
End Namespace
