' Builds a warning naming the licenses flagged in startUpMessage, shows it modally, and lets the
' user turn the startup message off.
Namespace ADbasic6
Public Class fLicenseWarning
    Public Sub Anzeigen(ByVal startUpMessage As Integer)
        Dim TextToShow As String = ""
        Dim Elemente As New List(Of String)
        ' Bit 1 adds ADbasic and bit 2 adds ADwinC; for example, 3 gives "ADbasic/ADwinC", and 0
        ' leaves the name empty.
        If (startUpMessage And 1) > 0 Then
            Elemente.Add("ADbasic")
        End If
        If (startUpMessage And 2) > 0 Then
            Elemente.Add("ADwinC")
        End If
        For Each Eintrag As String In Elemente
            Dim i As Integer = Elemente.IndexOf(Eintrag)
            If Elemente.IndexOf(Eintrag) = 0 Then
                TextToShow = Eintrag
            Else
                TextToShow = TextToShow & "/" & Eintrag
            End If
        Next
        Label1.Text = "An existing " & TextToShow & " license has been deactivated with a new license!" & Environment.NewLine & "Please contact Northwind Instruments Ltd." & Environment.NewLine & "support@instruments.example"
        ' ShowDialog blocks until the form closes, so TopMost and Focus only run afterwards.
        Me.ShowDialog()
        Me.TopMost = True
        Me.Focus()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If rbNotShow.Checked Then
            ' Clears the message flags and persists the zero value through the registry save.
            StartUpMessages = 0    'zeigt es nicht mehr an
            Save_Registry_StartupMessages()    'Registry Db
        End If
        Me.Close()
    End Sub
End Class
End Namespace
