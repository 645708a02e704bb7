' A modal dialog edits the optimization level stored in a library file's info object. Anzeigen
' takes that object from the editor window, fills the level choices, copies the stored level into
' the radio buttons and combo box, and after OK writes the chosen level back before refreshing the
' status bar.
Namespace ADbasic6
Public Class FLibOptions

    Private DateiInfo As ClassDateiInfo
    Public blnADwinSuper As Boolean = False

    Public Sub DateiInfo_Nach_Form()
        With DateiInfo
            Select Case .Opt_Level
                ' Level 0 means optimization off; the combo box is still set to "1".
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
                If RBOptimizeYes.Checked Then
                    .Opt_Level = .StringToOpt_Level(CBOptimizeLevel.Text)
                Else
                    .Opt_Level = 0
                End If
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function


    Public Sub Anzeigen(ByVal F As FEditorFenster)
        If F Is Nothing Then Exit Sub
        With F
            DateiInfo = .DateiInfo
            ' Files of any other type get no dialog and no status bar refresh.
            If DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                CBOptimizeLevel.Items.Clear()
                If istT12() Then
                    CBOptimizeLevel.Items.AddRange(New String() {"1", "2", "3", "fast", "size"})
                Else
                    CBOptimizeLevel.Items.AddRange(New String() {"1", "2"})
                End If
                DateiInfo_Nach_Form()
                ' Cancel leaves DateiInfo untouched, but the status bar is refreshed either way.
                If Me.ShowDialog(FHauptform.oberstes_Fenster()) = Windows.Forms.DialogResult.OK Then Form_Nach_DateiInfo()
                DateiInfo.StatusBar_Aktualisieren()
            End If
        End With
    End Sub

    Private Sub FLibOptions_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131218)
    End Sub
End Class
End Namespace
