' Dialog for editing the optimization level of a LIB file's info object. Anzeigen takes the info
' from an editor window, fills the level list, and loads the stored level into the controls. It
' then shows the dialog modally and writes the choice back only on OK.
Namespace ADbasic6
Public Class FLibOptions
    Inherits FMuster

    Private DateiInfo As ClassDateiInfo

    Public blnADwinSuper As Boolean = False

    Public Sub DateiInfo_Nach_Form()
        With DateiInfo
            Select Case .Opt_Level
                ' Level 0 means optimization is off; the combo still shows "1" so switching to Yes
                ' starts from a valid level.
                Case 0
                    RBOptimizeNo.Checked = True
                    CBOptimizeLevel.Text = "1"
                Case Else
                    CBOptimizeLevel.Text = .Opt_LevelToString(False)
                    RBOptimizeYes.Checked = True
            End Select
        End With
    End Sub

    Public Function Form_Nach_DateiInfo() As Boolean
        Try
            With DateiInfo
                If (RBOptimizeYes.Checked) Then
                    .Opt_Level = .StringToOpt_Level(CBOptimizeLevel.Text)
                Else
                    .Opt_Level = 0
                End If
            End With
            Return True
        Catch ex As Exception
            ' If converting the combo text throws, Opt_Level keeps its old value; Anzeigen ignores
            ' this result.
            Return False
        End Try
    End Function

    Public Shadows Sub Anzeigen(ByVal F As FEditorFenster)
        If F Is Nothing Then Exit Sub
        With F
            DateiInfo = .DateiInfo
        End With
        ' For other file types the dialog is not shown, although the DateiInfo field has already
        ' been replaced.
        If (DateiInfo.DateiTyp <> ClassDateiInfo.eDateityp.LIB) Then Exit Sub

        ' Rebuilt on every call, so the choices match istT12 before DateiInfo_Nach_Form sets the
        ' text.
        CBOptimizeLevel.Items.Clear()
        If ModulGlobal.istT12 Then
            Me.CBOptimizeLevel.Items.AddRange(New String() {"1", "2", "3", "fast", "size"})
        Else
            Me.CBOptimizeLevel.Items.AddRange(New String() {"1", "2"})
        End If

        DateiInfo_Nach_Form()
        If (Me.ShowDialog(FHauptform.oberstes_Fenster) = DialogResult.OK) Then
            Form_Nach_DateiInfo()
        End If
        ' Runs whether the dialog was confirmed or cancelled.
        DateiInfo.StatusBar_Aktualisieren()

    End Sub
    Private Sub FLibOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131218)
    End Sub
End Class
End Namespace
