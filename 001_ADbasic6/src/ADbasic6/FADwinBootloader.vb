' Manages the eleven bootloader slots of the device: one boot file and ten compiled process files.
' It can write them into the bootloader, read back what is stored, save the stored files, and
' switch the bootloader on or off. Anzeigen is the entry point. It stores the device timer,
' rebuilds both slot lists and attaches the handlers in Init, checks for a bootloader, prefills
' slots and shows the form modally. Finish detaches the handlers and reboots the system when
' amEndeBooten is set. The Abbruch flag is shared by the buttons, the callbacks and the status
' texts. A slot index always equals a process number, and slot 0 holds the boot file.
Imports AlreVia.Driver

Namespace ADbasic6
Public Class FADwinBootloader

    ''' <summary>
    ''' One grid row: a named slot plus the file assigned to it. Every entry of a list shares that
    ''' list's binding source, so any change can refresh the grid.
    ''' </summary>
    Public Class cInfo
        ''' <summary>
        ''' Keeps the full path as a public field; the properties below hold only the parts that are
        ''' displayed.
        ''' </summary>
        Public DateiName As String = ""
        Public Property Name As String = ""
        Public Property Filename As String = ""
        Public Property Path As String = ""
        Public Property Datum As String = ""
        Private BS As BindingSource
        Public Sub New(ByVal Name As String, ByVal BS As BindingSource)
            Me.Name = Name
            Me.BS = BS
        End Sub
        ''' <summary>
        ''' Splits the path into name, folder and local write time. It then resets the bindings
        ''' because a List(Of T) raises no change notifications, and the grid would otherwise show
        ''' stale values.
        ''' </summary>
        Public Sub Datei(ByVal Datei As String)
            DateiName = Datei
            Filename = IO.Path.GetFileName(Datei)
            Path = IO.Path.GetDirectoryName(Datei)
            Datum = System.IO.File.GetLastWriteTime(Datei).ToString
            BS.ResetBindings(False)
        End Sub
        ''' <summary>
        ''' An empty Filename is what BStart_Click, BSave_Click and ReadInfoListe_Setzen treat as
        ''' "no file".
        ''' </summary>
        Public Sub Delete()
            DateiName = ""
            Filename = ""
            Path = ""
            Datum = ""
            BS.ResetBindings(False)
        End Sub
    End Class
    ''' <summary>
    ''' After Init both lists hold 11 entries: index 0 is the boot file and 1 to 10 are processes.
    ''' </summary>
    Private InfoListeProgramm As New List(Of cInfo)
    Private InfoListeRead As New List(Of cInfo)
    Private ADwin As ClassADwinTimer
    Private Abbruch As Boolean = False
    ''' <summary>
    ''' When True, Finish reboots the system; inBearbeitungSetzen(True) sets it, so any device
    ''' operation ends with a reboot.
    ''' </summary>
    Public Property amEndeBooten As Boolean = False

    ''' <summary>
    ''' Runs on every Anzeigen, so it clears and refills the lists. The handlers it attaches are
    ''' removed again in Finish, which keeps them from piling up over repeated calls.
    ''' </summary>
    Public Sub Init()
        Progressbar(0, "")
        InfoListeProgramm.Clear()
        InfoListeRead.Clear()
        InfoListeProgramm.Add(New cInfo("Btl", BSProgramm))
        InfoListeRead.Add(New cInfo("Btl", BSRead))
        For i = 1 To 10
            InfoListeProgramm.Add(New cInfo("Process " & i.ToString, BSProgramm))
            InfoListeRead.Add(New cInfo("Process " & i.ToString, BSRead))
        Next
        DGProgramm.AutoGenerateColumns = False
        BSProgramm.DataSource = InfoListeProgramm
        DGProgramm.DataSource = BSProgramm

        DGRead.AutoGenerateColumns = False
        BSRead.DataSource = InfoListeRead
        DGRead.DataSource = BSRead
        EnableDisable_Info_Loeschen()

        ' Needs ADwin already set, which is why Anzeigen assigns it before calling Init.
        AddHandler ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).BootloaderFeedback, AddressOf Boodloader_Feedback
        AddHandler ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).BootloaderProgress, AddressOf Boodloader_Progress
    End Sub

    ''' <summary>
    ''' For each selected project entry, finds the compiled process file next to the source and puts
    ''' it into the slot of its process number. Library and include files are skipped. Sources not
    ''' open in an editor are loaded into a temporary editor only to read the process number and
    ''' path, then closed.
    ''' </summary>
    Public Sub SelectedProjectFiles_eintragen()
        Dim EF As FEditorFenster
        ' Indexed by process number: 1 to 9 give "1" to "9", and 10 gives "0". BAddFile_Click maps
        ' "0" back to 10.
        Const ProcSymbole As String = " 1234567890ABCDE"
        For Each EI In FProject.ClassProjektEintrag.ProjektEintraege
            If Not EI.LVI.Selected Then Continue For
            Dim EFneu As Boolean = False
            If EI.EditorFenster IsNot Nothing Then
                'projekt schon geladen
                If EI.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then Continue For
                If EI.EditorFenster.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.INC Then Continue For
                EF = EI.EditorFenster
            Else
                'not loaded
                Dim Datei As String = IO.Path.Combine(EI.Pfad, EI.Dateiname)
                If IO.Path.GetExtension(Datei).ToUpper <> ".BAS" Then Continue For
                If FileExists(Datei) = False Then Continue For
                EF = New FEditorFenster(False)
                EFneu = True
                EF.Datei_Laden(Datei, True, True)
                'falls eine Datei vom Typ Lib dabei ist
                If EF.DateiInfo.DateiTyp = ClassDateiInfo.eDateityp.LIB Then
                    EF.Close()
                    Continue For
                End If
            End If
            Dim PN As Integer = EF.DateiInfo.Processnumber
            Dim Basis As String = EF.DateiInfo.DateiNameMitPfad()
            If EFneu Then
                EF.Close()
                EF.Dispose()
            End If
            If PN > 10 Then Continue For
            ' Example: intProcessor 12 gives Hex "C", so process 3 yields ".TC3". The value 121 is
            ' spelled "C1" instead, giving ".TC13" for process 3.
            Dim Zusatz As String = ".T" & If(FCompilerOptions.intProcessor = 121, "C1", Hex(FCompilerOptions.intProcessor)) & ProcSymbole(PN)
            ' ChangeExtension replaces the source extension, e.g. "Test.bas" becomes "Test.TC3".
            Dim ProcessDatei = IO.Path.ChangeExtension(Basis, Zusatz)
            If FileExists(ProcessDatei) = False Then
                ' A missing file ends the whole loop, so selected entries after it are not
                ' entered.
                Fehlermeldung(eFehlermeldung.Datei_nicht_gefunden, ProcessDatei)
                Exit Sub
            End If
            InfoListeProgramm(PN).Datei(ProcessDatei)
        Next
    End Sub

    ''' <summary>
    ''' The caller gets control back only after the modal dialog closes and Finish has run.
    ''' </summary>
    Public Sub Anzeigen(ByVal ADwin As ClassADwinTimer, ByVal SelectedProjectFiles As Boolean)
        Me.ADwin = ADwin
        Try
            Init()
            ' The handlers are already attached, so a cancel raised through them during the
            ' availability check lands in this flag.
            Abbruch = False
            Console.WriteLine(Now.ToString & " GetBootloaderAvailable")
            If ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).GetBootloaderAvailable = False Then
                If Not Abbruch Then
                    Fehlermeldung(eFehlermeldung.Kein_Bootloader, "")
                End If
                ' Without a bootloader the system is still rebooted in Finish, unless the user
                ' canceled.
                amEndeBooten = Not Abbruch
                Exit Sub
            End If
            ' Set before the dialog is shown, so closing it reboots even if no button was used.
            amEndeBooten = True

            Progressbar(0, "")
            If SelectedProjectFiles Then
                SelectedProjectFiles_eintragen()
            End If
            ' The boot file is named after the processor number, e.g. intProcessor 12 gives
            ' "ADwin12.btl". It only fills slot 0 if the file exists.
            Dim fi = IO.Path.Combine(FSettings.UCdirBTL.Directory, "ADwin" & FCompilerOptions.intProcessor.ToString & ".btl")
            If FileExists(fi) Then
                InfoListeProgramm(0).Datei(fi)
            End If
            ' Blocks until the form closes. FormClosing already runs Finish, so the Finally's
            ' second call only detaches handlers again, because amEndeBooten was cleared.
            Me.ShowDialog()
        Catch ex As ADwinSystemException
            ADwinFehlermeldung(ex, "init Bootloader", Me)
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        Finally
            Finish()
        End Try
    End Sub

    ''' <summary>
    ''' Raised during the blocking device calls; the value is clamped to 100 before conversion.
    ''' </summary>
    Public Sub Boodloader_Progress(ByVal progress As Single, ByVal e As System.ComponentModel.CancelEventArgs)
        If progress > 100 Then progress = 100
        Progressbar(CInt(progress))

        ' Pumps messages so a click on BAbbruch can run while the call still blocks. The resulting
        ' Abbruch is handed back as a cancel request.
        Application.DoEvents()
        If Abbruch Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Only confirmBTL is answered, by asking the user; any other feedback value cancels. Every
    ''' cancel also sets Abbruch, so the caller reports "canceled".
    ''' </summary>
    Public Sub Boodloader_Feedback(ByVal feedback As BootloaderInterface.FeedBackEnum, ByVal e As System.ComponentModel.CancelEventArgs)
        Select Case feedback
            Case BootloaderInterface.FeedBackEnum.confirmBTL
                e.Cancel = (FrageDialog(eFrage.BootLoaderBooten, "") <> Windows.Forms.DialogResult.Yes)
            Case Else
                e.Cancel = True
        End Select
        If e.Cancel Then
            Abbruch = True
        End If
    End Sub

    ''' <summary>
    ''' "***" means "keep the current label text", so a call with only a percentage leaves the
    ''' message unchanged, while "" clears it.
    ''' </summary>
    Public Sub Progressbar(ByVal Proz As Integer, Optional ByVal Meldung As String = "***")
        If Meldung <> "***" Then TSLProz.Text = Meldung
        TSPB.Value = Proz
        ' Forces a repaint because the UI thread is busy in a device call when this runs.
        TSPB.ProgressBar.Update()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' While aktiv, every listed button except abort is locked. BSave is enabled only when
    ''' SaveEnabled is True, which BRead_Click passes after a readback that allows it.
    ''' </summary>
    Public Sub inBearbeitungSetzen(ByVal aktiv As Boolean, Optional ByVal SaveEnabled As Boolean = False)
        BStart.Enabled = Not aktiv
        BAbbruch.Enabled = aktiv
        BClose.Enabled = Not aktiv
        BAddFile.Enabled = Not aktiv
        BRead.Enabled = Not aktiv
        BSave.Enabled = SaveEnabled
        BEnable.Enabled = Not aktiv
        BDisable.Enabled = Not aktiv
        BReadStatus.Enabled = Not aktiv
        ' Marks the system for a reboot in Finish and clears the status text until it is read
        ' again.
        If aktiv Then
            amEndeBooten = True
            EnableDisable_Info_Loeschen()
        End If
    End Sub

    Private Sub BStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BStart.Click
        Try
            ' Only slot 10 is asked about; other empty slots are passed on as empty names without
            ' a question.
            If InfoListeProgramm(10).Filename = "" Then
                If FrageDialog(eFrage.BootloaderOhneP10, "") <> Windows.Forms.DialogResult.Yes Then Exit Sub
            End If
            Dim BTL As New BootloaderInterface.BootloaderContent
            For i = 0 To 10
                BTL.BootloaderItems(i).Filename = InfoListeProgramm(i).DateiName
            Next
            ' The bootloader is flagged enabled only when a boot file sits in slot 0.
            BTL.Enabled = BTL.BootloaderItems(0).Filename <> ""
            BTL.ReadBackAllowed = Not CBReadbackVerboten.Checked

            inBearbeitungSetzen(True)
            Abbruch = False
            Progressbar(0, "programming...")
            Me.Refresh()

            Try
                ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).Program(BTL)
                ' On success, the enabled state is read back from the device to update the label.
                If Abbruch = False Then EnableDisable_Info(Read_Enabled)
            Catch ex As ADwinSystemException
                Dim Meldung As String = ex.Message & vbCrLf & "in function >" & ex.TargetSite.Name & "<."
                Fehlermeldung(eFehlermeldung.P1_text, Meldung)
                Abbruch = True
            Catch ex As Exception
                Fehlermeldung(ex, Me)
                Abbruch = True
            End Try
        Finally
            ' Also runs after the early Exit Sub above, restoring the buttons even when nothing
            ' was sent.
            Progressbar(0, If(Abbruch, "canceled", "done"))
            inBearbeitungSetzen(False)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing amEndeBooten before booting makes a second call, from Anzeigen's Finally, only
    ''' detach the handlers.
    ''' </summary>
    Public Sub Finish()
        RemoveHandler ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).BootloaderFeedback, AddressOf Boodloader_Feedback
        RemoveHandler ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).BootloaderProgress, AddressOf Boodloader_Progress

        Try
            If amEndeBooten Then
                amEndeBooten = False
                ' The boot happens only when process 14 reports a nonzero status.
                If ADwin.ADwinDevice.Processes(14).Info.Status <> 0 Then
                    Dim BootKommando As String = ""
                    Try
                        Progressbar(60, "booting ADwin system...")
                        Me.Refresh()
                        Me.Enabled = False
                        ' If this call throws, BootKommando stays "", so the error text then reads
                        ' just "Boot ".
                        BootKommando = FHauptform.Boot_ADwinSystem
                    Catch ex As ADwinSystemException
                        ADwinFehlermeldung(ex, "Boot " & BootKommando, Me)
                        Progressbar(100, "done")
                    Catch ex As Exception
                        Fehlermeldung(ex, Me)
                    End Try
                End If
            End If
        Catch ex As Exception
            Fehlermeldung(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' BClose is disabled while an operation runs, so the window cannot close mid-operation;
    ''' otherwise Finish runs here before the dialog returns.
    ''' </summary>
    Private Sub FADwinBootloader_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = (BClose.Enabled = False)
        If e.Cancel = False Then Finish()
    End Sub


    Private Sub BAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAbbruch.Click
        Abbruch = True
    End Sub

    ''' <summary>
    ''' Shared by both grids. Column 4 gets default painting plus the first image of IL centered on
    ''' top; the header row (index -1) is left alone.
    ''' </summary>
    Private Sub DGV_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DGProgramm.CellPainting, DGRead.CellPainting
        If e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex = 4 Then
            e.Paint(e.CellBounds, DataGridViewPaintParts.All) ' do default painting
            Dim Tmp As Image = IL.Images(0) ' the image you want to draw
            Dim W As Integer = Tmp.Width, H As Integer = Tmp.Height ' dimensions
            Dim X As Integer ' center image within
            ' Example: a cell 100 wide at Left 20 with a 16-wide image gives 20 + (100 - 16) / 2 =
            ' 62.
            X = e.CellBounds.Left + (e.CellBounds.Width - W) / 2
            Dim Y As Integer ' cell vertically
            Y = e.CellBounds.Top + (e.CellBounds.Height - H) / 2
            e.Graphics.DrawImage(Tmp, New Rectangle(X, Y, W, H))
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Clicking column 4 clears that slot; the header row is ignored.
    ''' </summary>
    Private Sub DGV_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGProgramm.CellClick
        If e.ColumnIndex = 4 Then
            If e.RowIndex > -1 Then
                InfoListeProgramm(e.RowIndex).Delete()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The filter matches the compiled extension plus one character, e.g. intProcessor 12 gives
    ''' "*.TC?". Each chosen file is sorted into a slot: a .btl file goes to slot 0, and for other
    ''' files the text after ".TC" is parsed as the process number.
    ''' </summary>
    Private Sub BAddFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAddFile.Click
        Dim st As String = "*.T" & If(FCompilerOptions.intProcessor = 121, "C1", Hex(FCompilerOptions.intProcessor)) & "?"
        OFD.Filter = [String].Format("ADwin-Process ({0})|{0}", st) & "|ADwin Btl (*.btl)|*.btl"
        If OFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            st = ".T" & If(FCompilerOptions.intProcessor = 121, "C1", Hex(FCompilerOptions.intProcessor))
            For Each f In OFD.FileNames
                If f.ToUpper.EndsWith(".BTL") Then InfoListeProgramm(0).Datei(f)
                ' Example: "TEST.TC7" leaves "7", which goes to slot 7, while "0" maps to slot 10.
                ' "TEST.TC7.BAK" leaves "7.BAK", which fails to parse and is skipped.
                Dim pos As Integer = f.ToUpper.IndexOf(st)
                If pos > 0 Then
                    Dim Zahl As String = f.Substring(pos + st.Length)
                    Dim i As Integer
                    If Integer.TryParse(Zahl, i) Then
                        If i = 0 Then
                            i = 10
                        End If
                        InfoListeProgramm(i).Datei(f)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Same clearing for the read-back grid; BSave_Click leaves a cleared row out.
    ''' </summary>
    Private Sub DGRead_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGRead.CellClick
        If e.ColumnIndex = 4 Then
            If e.RowIndex >= 0 Then
                InfoListeRead(e.RowIndex).Delete()
            End If
        End If
    End Sub

    Private pread As BootloaderInterface.BootloaderContent
    ''' <summary>
    ''' Copies the 11 readback items into the read grid, one per slot.
    ''' </summary>
    Public Sub ReadInfoListe_Setzen()
        For i = 0 To 10
            With pread.BootloaderItems(i)
                If .Filename <> "" Then
                    InfoListeRead(i).Datei(.Filename)
                    ' Replaces the local time set by Datei with the item's LastWriteTime from the
                    ' readback.
                    InfoListeRead(i).Datum = .LastWriteTime.ToString
                Else
                    InfoListeRead(i).Delete()
                End If
            End With
        Next
        ' Needed because the Datum values above were set after Datei's own refresh.
        BSRead.ResetBindings(False)
    End Sub

    Public Sub EnableDisable_Info(ByVal enabled As Boolean)
        LInfo.Text = "The bootloader is: " & If(enabled, "enabled", "disabled")
    End Sub

    Public Sub EnableDisable_Info_Loeschen()
        LInfo.Text = "The bootloader is: -"
    End Sub

    ''' <summary>
    ''' Passes False and only shows the infos; BSave_Click passes True and then writes each item's
    ''' Binfile.
    ''' </summary>
    Private Sub BRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BRead.Click
        Abbruch = False

        ' Starts False, so a readback that throws leaves BSave disabled.
        Dim pread_ReadBackAllowed As Boolean = False
        Try
            inBearbeitungSetzen(True)
            Progressbar(0, "reading file infos...")
            pread = ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).Readback(False)
            pread_ReadBackAllowed = pread.ReadBackAllowed
            ' The infos are still shown when readback is disallowed; only saving stays off.
            If pread.ReadBackAllowed = False Then
                Fehlermeldung(eFehlermeldung.Bootloader_ist_Lesegeschuetzt, "")
            End If
            If Abbruch = False Then
                ReadInfoListe_Setzen()
            End If
        Finally
            Progressbar(0, If(Abbruch, "canceled", "done"))
            inBearbeitungSetzen(False, pread_ReadBackAllowed)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored files again and writes each one to the chosen folder, asking before
    ''' overwriting.
    ''' </summary>
    Private Sub BSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BSave.Click
        If FBD.ShowDialog() <> Windows.Forms.DialogResult.OK Then Exit Sub
        Try
            Abbruch = False
            inBearbeitungSetzen(True)
            Progressbar(0, "reading files...")
            pread = ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).Readback(True)
            If pread.ReadBackAllowed = False Then
                Fehlermeldung(eFehlermeldung.Bootloader_ist_Lesegeschuetzt, "")
                ' This Exit Sub still runs the Finally, which restores the buttons.
                Exit Sub
            End If
            If Abbruch Then Exit Sub

            Progressbar(0, "write files...")
            Dim cSaved As Integer = 0
            For i = 0 To 10
                Try
                    ' Needs both a file on the device and a row not cleared in DGRead.
                    If pread.BootloaderItems(i).Filename <> "" And InfoListeRead(i).Filename <> "" Then
                        Dim fn As String = IO.Path.Combine(FBD.SelectedPath, IO.Path.GetFileName(pread.BootloaderItems(i).Filename))
                        Try
                            If IO.File.Exists(fn) = True Then
                                ' Declining skips this file; the Finally below still advances the
                                ' bar.
                                If FrageDialog(eFrage.Existierende_Datei_Ueberschreiben, fn) <> Windows.Forms.DialogResult.Yes Then Continue For
                            End If
                            System.IO.File.WriteAllBytes(fn, pread.BootloaderItems(i).Binfile)
                            cSaved += 1
                        Catch ex As Exception
                            Fehlermeldung(ex, Me)
                        End Try
                    End If
                Finally
                    ' Example: after slot 10, 100 / 11 * 10 ≈ 90.9 rounds to 91.
                    Progressbar(CInt(100 / 11 * i), "write files...")
                End Try
            Next
            If cSaved > 0 Then
                ' Opens the folder only when at least one file was written.
                System.Diagnostics.Process.Start("Explorer.Exe", FBD.SelectedPath)
            End If
        Finally
            Progressbar(0, If(Abbruch, "canceled", "done"))
            inBearbeitungSetzen(False)
        End Try
    End Sub

    ''' <summary>
    ''' Performs a full readback just for the Enabled flag; used after programming, after enabling
    ''' and by the status button.
    ''' </summary>
    Public Function Read_Enabled() As Boolean
        Abbruch = False
        Progressbar(0, "read status")
        Dim Erg As Boolean = ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).Readback(False).Enabled
        Progressbar(0, If(Abbruch, "canceled", "done"))
        Return Erg
    End Function

    ''' <summary>
    ''' Reads the state back unless canceled; the buttons are restored even if the call throws.
    ''' </summary>
    Public Sub EnableDisable_Bootloader(ByVal doEnable As Boolean)
        Abbruch = False
        inBearbeitungSetzen(True)
        Try
            ADwin.ADwinDevice.Bootloader(ProcessorType.ADwinGoldII).Enable(doEnable)
            If Abbruch = False Then
                EnableDisable_Info(Read_Enabled)
            End If
        Finally
            inBearbeitungSetzen(False)
        End Try
    End Sub

    Private Sub BEnable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BEnable.Click
        Progressbar(0, "enable bootloader...")
        EnableDisable_Bootloader(True)
        Progressbar(0, If(Abbruch, "canceled", "done"))
    End Sub

    Private Sub BDisable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BDisable.Click
        Progressbar(0, "disable bootloader...")
        EnableDisable_Bootloader(False)
        Progressbar(0, If(Abbruch, "canceled", "done"))
    End Sub

    Private Sub BReadStatus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BReadStatus.Click
        Abbruch = False
        inBearbeitungSetzen(True)
        Try
            EnableDisable_Info(Read_Enabled)
        Finally
            inBearbeitungSetzen(False)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the help topic for the active tab; other tab indices open nothing.
    ''' </summary>
    Private Sub Form_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Select Case TabControl1.SelectedIndex
            Case 0
                FHauptform.FensterHilfe_Aufrufen(&H20064)
            Case 1
                FHauptform.FensterHilfe_Aufrufen(&H20065)
            Case 2
                FHauptform.FensterHilfe_Aufrufen(&H20066)
        End Select
    End Sub

End Class
End Namespace
