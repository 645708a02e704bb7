' Asks for a process number between 1 and 15 in a modal dialog and hands it back to the caller.
' Validating the text box stores the parsed number in No or blocks leaving the field. The OK
' button asks for confirmation before the dialog closes.
Imports System.ComponentModel

Namespace ADbasic6
Public Class FClearProcess

    Dim No As Short 'Wert auf dem Formular
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

    End Sub
    ''' <summary>
    ''' Returns the number from the last successful validation on OK, otherwise -1.
    ''' </summary>
    Public Function DoClearProcess() As Short
        If Me.ShowDialog(FHauptform.oberstes_Fenster) = Windows.Forms.DialogResult.OK Then
            Return No
        Else
            Return -1
        End If
    End Function

    Private Sub TBProcessNo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TBProcessNo.Validating
        Try
            ' Text that is not a number, or that overflows Int16, throws and becomes 0, which the
            ' range check then rejects.
            No = Convert.ToInt16(TBProcessNo.Text)
        Catch ex As Exception
            No = 0
        End Try
        If No <= 0 Or No > 15 Then
            Fehlermeldung(eFehlermeldung.Zahl_zwischen_1_und_15_eingeben, "")
            e.Cancel = True
        End If
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonOK.Click
        ' Answering No sets the result to Cancel, so DoClearProcess returns -1.
        If FrageDialog(eFrage.Prozess_Loeschen, No.ToString) = Windows.Forms.DialogResult.No Then
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
        End If
    End Sub

    Private Sub FClearProcess_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        TBProcessNo.Focus()
    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(eHilfeDokument.Clear_Process)
    End Sub

End Class
End Namespace
