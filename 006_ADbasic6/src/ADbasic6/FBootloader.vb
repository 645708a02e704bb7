' Shows and changes the bootloader state of a TiCo module and loads files into it through
' ClassTiCo. Each action builds a new ClassTiCo for the main form's ADwin device and sets its
' ModulNr from the compiler options before any call. A return value of 0 counts as success. After
' each enable, disable or flash, Status_Anzeigen queries the state again and sets the label and
' buttons to match.
Namespace ADbasic6
Public Class FBootloader
    Inherits FMuster

    ''' <summary>
    ''' On a successful query only the button for the opposite state is active, e.g. an enabled
    ''' bootloader leaves BDisable active and BEnable off; any nonzero result shows "error" and
    ''' disables all three buttons.
    ''' </summary>
    Private Sub Status_Anzeigen()
        Dim Tico As New ClassTiCo(FHauptform.clADwinTimer.ADwinDevice, Me)
        Dim bootEnabled As Boolean


        ' wenn Fehler
        Tico.ModulNr = FCompilerOptions.intModulAddress

        If Tico.Get_Enable_Bootloader_TiCo(bootEnabled) = 0 Then
            If bootEnabled Then
                LEnabled.Text = "enabled"
            Else
                LEnabled.Text = "disabled"
            End If
            BLoad.Enabled = True
            BEnable.Enabled = Not bootEnabled
            BDisable.Enabled = bootEnabled
            LFile.Text = "File: " & Tico.GetFileNameAndDate

        Else
            LEnabled.Text = "error"
            BLoad.Enabled = False
            BEnable.Enabled = False
            BDisable.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' The current state is filled in before the modal dialog opens.
    ''' </summary>
    Public Sub Execute()
        Status_Anzeigen()
        ShowDialog(FHauptform.oberstes_Fenster)
    End Sub

    Private Sub BDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDisable.Click
        Dim Tico As New ClassTiCo(FHauptform.clADwinTimer.ADwinDevice, Me)
        ' wenn Fehler
        Tico.ModulNr = FCompilerOptions.intModulAddress
        ' The label and buttons afterwards reflect the fresh query in Status_Anzeigen, not this
        ' call's return value.
        Tico.Enable_Bootloader_TiCo(False)
        Status_Anzeigen()

    End Sub

    Private Sub BEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BEnable.Click
        Dim Tico As New ClassTiCo(FHauptform.clADwinTimer.ADwinDevice, Me)
        ' wenn Fehler
        Tico.ModulNr = FCompilerOptions.intModulAddress
        Tico.Enable_Bootloader_TiCo(True)
        Status_Anzeigen()
    End Sub

    Private Sub BLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLoad.Click
        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = FHauptform.LetzterPfad
        dlg.Filter = "TiCo-File (*.TI1;*.TI2)|*.TI1;*.TI2"

        If dlg.ShowDialog(FHauptform.oberstes_Fenster) = DialogResult.OK Then
            PB.Value = 0
            PB.Visible = True
            Try
                ' The form stays disabled while flashing; the Finally block hides the progress bar
                ' and re-enables the form even if flashing throws.
                Enabled = False
                FHauptform.LetzterPfad = IO.Path.GetDirectoryName(dlg.FileName)
                Dim Tico As New ClassTiCo(FHauptform.clADwinTimer.ADwinDevice, Me)
                ' wenn Fehler
                Tico.ModulNr = FCompilerOptions.intModulAddress
                ' Progress reports raised during FlashProcess_TiCo go to FlashFortschritt.
                AddHandler Tico.Flash_fortschritt, AddressOf FlashFortschritt
                If Tico.FlashProcess_TiCo(dlg.FileName) = 0 Then
                    InfoDialog(eInfo.Bootloader_Erfolgreich_geladen)
                Else
                    Fehlermeldung(eFehlermeldung.Bootloader_NICHT_Erfolgreich_geladen, "")
                End If
                Status_Anzeigen()
            Finally
                PB.Visible = False
                Enabled = True
            End Try
        End If
    End Sub

    Private Sub FBootloader_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131221)
    End Sub

    ''' <summary>
    ''' Uses the same file choice and module setup as BLoad_Click, but calls LoadProcess_TiCo with
    ''' no progress bar and no status refresh.
    ''' </summary>
    Public Sub LoadBinFile()
        Dim dlg As New OpenFileDialog
        dlg.InitialDirectory = FHauptform.LetzterPfad
        dlg.Filter = "TiCo-File (*.TI1;*.TI2)|*.TI1;*.TI2"
        If dlg.ShowDialog(FHauptform.oberstes_Fenster) = DialogResult.OK Then
            FHauptform.LetzterPfad = IO.Path.GetDirectoryName(dlg.FileName)
            Dim Tico As New ClassTiCo(FHauptform.clADwinTimer.ADwinDevice, Me)
            ' wenn Fehler
            Tico.ModulNr = FCompilerOptions.intModulAddress
            If Tico.LoadProcess_TiCo(dlg.FileName) = 0 Then
                InfoDialog(eInfo.Bin_File_Erfolgreich_geladen)
            Else
                Fehlermeldung(eFehlermeldung.BinFile_NICHT_Erfolgreich_geladen, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each report goes straight into PB.Value, so it must lie within the bar's range. DoEvents
    ''' lets the bar repaint while the flashing call still runs on the UI thread.
    ''' </summary>
    Public Sub FlashFortschritt(ByVal sender As Object, ByVal Proz As Integer)
        PB.Value = Proz
        Application.DoEvents()
    End Sub
End Class
End Namespace
