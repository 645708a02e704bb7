' Asks the user how to resolve a conflict when a file was changed on disk by another application:
' keep this session's version, reload from disk, or cancel. Anzeigen shows the dialog modally and
' returns the value that the button handlers stored in ret.
Option Explicit On
Option Strict On

Namespace ADbasic6
Public Class FDateiGeaendertDialog
    Public Enum eReturnwert
        Speichern
        Laden
        Abbrechen
    End Enum

    Private ret As eReturnwert

    Public Sub New()
        InitializeComponent()  'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        Me.Icon = ProgrammIcon
    End Sub

    Public Function Anzeigen(ByVal Datei As String) As eReturnwert
        Me.LText.Text = Datei & vbCr & vbCr & _
                        "The file on the disk was modified by another " & _
                        "application." & vbCr & "" & _
                        vbCr & _
                        "Do you want to save the file version of this " & _
                        "ADbasic session anyway?" & vbCr & _
                        "Else, you can load the file from disk. All " & _
                        "changes of this ADbasic session will be lost."
        Me.Text = Programmname
        ' Defaults to cancel, so closing the dialog without a button returns Abbrechen.
        ret = eReturnwert.Abbrechen
        ActiveControl = BSpeichern
        ' ShowDialog blocks until the dialog closes, so ret holds the final choice when it is
        ' returned.
        ShowDialog()
        Return ret
    End Function

    Private Sub BSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BSpeichern.Click
        ret = eReturnwert.Speichern
    End Sub

    Private Sub BLaden_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLaden.Click
        ret = eReturnwert.Laden
    End Sub

    Private Sub BAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAbbruch.Click
        ret = eReturnwert.Abbrechen
    End Sub
End Class
End Namespace
