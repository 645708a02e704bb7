' Runs the main form's online bus monitor and several menu actions on the CANdb → Unit → Message →
' Signal row tree in myDataSet. Starting the monitor writes an include file and runs an external
' compiler to build a process binary. It can then boot the device, checks the connection and free
' memory, loads and starts the process, locks the other menus and enables tmrOnline. Each timer
' tick reads two arrays of ID/value pairs from the device into the Wert column of tSelection. The
' other handlers set flags at the navigated level (CANdbId, UnitId, MessageId with intUnitreihe,
' intMessagereihe, intSignalreihe), switch message IDs between hex and decimal, relink or clear
' the CANdb, and mostly end with UpdateSelection or AnsichtRekonstruieren.
Imports System.IO

Partial Public Class J_frmMain
    Inherits JKomponente.J_Form


    ''' <summary>
    ''' One handler both starts and stops the monitor. Starting compiles a binary, connects, then
    ''' loads and runs it; each failed step shows a message and exits before the menus change.
    ''' </summary>
    Private Sub mnuOnline_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOnline.Click
        Dim msg As String
        msg = ""

        ' Both preconditions are checked before any file is touched or any warning is shown.
        If tSelection.Rows.Count <= 0 Then
            MsgBox("No signal is selected to show in online mode." & vbNewLine & vbNewLine & _
                "The function will be stopped.", _
                MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If
        If frmOnlineModus.J_ChbOnlineZulassen.Checked = False Then
            MsgBox("The Onlinemode is not activated." & vbNewLine & vbNewLine & _
                "The function will be stopped.", _
                MsgBoxStyle.OkOnly, "Error")
            Exit Sub
        End If

        If frmOnlineModus.J_ChbAutoBoot.Checked = True Then
            msg = "Starting the busmonitor will load an additional process on the ADwin system. This may violate your existing application." & vbNewLine & _
            "Start the bus monitor anyway?"
        Else
            msg = "Starting the busmonitor will delete all process on the ADwin system." & vbNewLine & _
            "Start the bus monitor anyway?"
        End If

        ' The menu caption decides between start and stop, not the title text, which loses the
        ' online text while the device does not answer.
        If Me.mnuOnline.Text = "Start bus monitor" Then
            ' Only a Yes answer continues; No leaves the form, the files and the device unchanged.
            If MsgBox(msg, MsgBoxStyle.YesNo, "Warning") = MsgBoxResult.Yes Then
                Dim p As String 'Prozessor
                Dim drsADBasicC As String 'Pfad des Compilers
                Dim drsADBasicB As String 'Pfad des Basicexplorers
                Dim drsBTL0 As String 'Pfad des Betriebssystemes
                Dim drsExplorer As FileInfo
                Dim drsCompiler As FileInfo
                Dim drsERR As FileInfo 'Pfad der Fehlerdatei vom Basiccompiler
                Dim drsBin As FileInfo
                Dim drs As String
                Dim drs2 As String
                Dim prcCompiler As System.Diagnostics.Process 'gestarteter Compiler
                Dim blnBeendet As Boolean 'Compiler beendet

                ' The processor code is rebuilt from the combo text without its first character. A
                ' text whose tail is "10" gives "P10", which then picks the boot file name, the
                ' binary extension and the compiler switch.
                p = "P" & Mid(frmOnlineModus.J_CmbProzessor.Text, 2)
                drsADBasicB = frmOnlineModus.J_drsADBasicDirectory.pathname & "\ADbasic.exe"
                drsADBasicC = frmOnlineModus.J_drsADBasicDirectory.pathname & "\ADbasicCompiler.exe"

                'Pfad des Betriebssystemes festlegen
                If p = "P9" Then
                    ' For P9 only, the boot file name gets an extra "S", so a tail of "9" gives
                    ' "adwinS9.btl" instead of "adwin9.btl".
                    drsBTL0 = frmOnlineModus.J_drsBtlDirectory.pathname & "\adwinS" & Mid(frmOnlineModus.J_CmbProzessor.Text, 2) & ".btl"
                Else
                    drsBTL0 = frmOnlineModus.J_drsBtlDirectory.pathname & "\adwin" & Mid(frmOnlineModus.J_CmbProzessor.Text, 2) & ".btl"
                End If

                'Pfad der Binärdatei festlegen
                ' The last character of the extension is the process number; process 10 gives "0".
                drs = ""
                ' Only P9, P10 and P11 set a binary name. With P11 and process number 3 the file
                ' is "Intern_msgadmin.TB3".
                If p = "P9" Then
                    drs = Application.StartupPath & "\Intern_msgadmin.T9" & (frmOnlineModus.J_nmbProzessnummer.IntegerWert Mod 10).ToString
                End If
                If p = "P10" Then
                    drs = Application.StartupPath & "\Intern_msgadmin.TA" & (frmOnlineModus.J_nmbProzessnummer.IntegerWert Mod 10).ToString
                End If
                If p = "P11" Then
                    drs = Application.StartupPath & "\Intern_msgadmin.TB" & (frmOnlineModus.J_nmbProzessnummer.IntegerWert Mod 10).ToString
                End If

                'Pfad der Fehlerdatei festlegen
                drs2 = Application.StartupPath & "\Intern.ERR"

                ' Any binary and error file from an earlier run are removed first. A stale file
                ' would otherwise end the wait loop at once and be taken as this run's result.
                drsBin = New FileInfo(drs)
                If drsBin.Exists Then
                    drsBin.Delete()
                End If
                drsERR = New FileInfo(drs2)
                If drsERR.Exists Then
                    drsERR.Delete()
                End If
                ' Intern.INC is written before the compiler starts, because the compiler is run on
                ' the source in the startup directory.
                Call frmMain.Quellcode_erstellen(Application.StartupPath & "\Intern.INC", True, False)

                drsExplorer = New FileInfo(drsADBasicB)
                drsCompiler = New FileInfo(drsADBasicC)
                ' The command-line compiler is used when it exists, and the explorer executable is
                ' the fallback. If neither exists, the handler stops before anything is sent to
                ' the device.
                If drsCompiler.Exists Then
                    prcCompiler = System.Diagnostics.Process.Start(drsADBasicC, "/M /LG /" & p & " /SP """ & Application.StartupPath & "\Intern_msgadmin.bas"" /ET /O1 /PN" & frmOnlineModus.J_nmbProzessnummer.IntegerWert.ToString & " /PH /PD3000 /V1")
                Else
                    If drsExplorer.Exists Then
                        prcCompiler = System.Diagnostics.Process.Start(drsADBasicB, "/M """ & Application.StartupPath & "\Intern.BAS"" /SP /" & p & "/ """ & drs & """")
                    Else
                        MsgBox("The file ADbasic.exe could not be found in the ADBasic directory. The Online mode will not be activated.", MsgBoxStyle.OkOnly, "Error")
                        Exit Sub
                    End If
                End If

                drsBin.Refresh()
                drsERR.Refresh()

                ' Process.Start returns without waiting for the compiler. This loop polls until
                ' either the binary or the error file appears or the compiler has exited. The exit
                ' is read before the files, so a file written just before it is still seen.
                Do While drsBin.Exists = False And drsERR.Exists = False And blnBeendet = False
                    blnBeendet = prcCompiler.HasExited
                    drsBin.Refresh()
                    drsERR.Refresh()
                Loop

                ' Success needs the binary to exist and no error file. A compiler that exits
                ' without writing either file also ends here.
                If drsERR.Exists Or drsBin.Exists = False Then
                    MsgBox("The compilation of a binary file was not possible. The Online mode will not be activated.", MsgBoxStyle.OkOnly, "Error")
                    Exit Sub
                End If

                ' The device number is read as hex from the combo text: "150" becomes &H150 = 336.
                AlreVia.DeviceNo = CShort("&H" & frmOnlineModus.J_CmbDevice.Text)

                ' The boot file is only needed when auto boot is checked; a missing file stops the
                ' start before any device call.
                If frmOnlineModus.J_ChbAutoBoot.Checked = True Then
                    Dim drs0 As New FileInfo(drsBTL0)
                    If drs0.Exists Then
                        Call AlreVia.Boot(drsBTL0, 0)
                    Else
                        MsgBox("The Btl file could not be found in the Btl directory. The Online mode will not be activated.", MsgBoxStyle.OkOnly, "Error")
                        Exit Sub
                    End If
                End If

                ' Reading parameter 1 serves as the connection test. Any error hides the Wert
                ' column and leaves the menus unchanged.
                Call AlreVia.Get_Par(1)
                If AlreVia.Get_Last_Error() <> 0 Then
                    MsgBox("The connection to the ADwin system could not be established. The Online mode will not be activated.", MsgBoxStyle.OkOnly, "Error")
                    Me.ts5.GridColumnStyles.Item("Wert").Width = 0
                    Exit Sub
                End If

                ' The device's free memory is compared directly with the binary's file length
                ' before anything is loaded.
                If AlreVia.Free_Mem(1) < drsBin.Length Then
                    MsgBox("There are to many signals for the memory of the ADwin system. The Online mode will not be activated.", MsgBoxStyle.OkOnly, "Error")
                    Me.ts5.GridColumnStyles.Item("Wert").Width = 0
                    Exit Sub
                End If

                ' The same process number is used in the compiler's /PN switch, in the file
                ' extension and here, so the started process is the one just loaded.
                Call AlreVia.Load_Process(drs)
                Call AlreVia.Start_Process(CShort(frmOnlineModus.J_nmbProzessnummer.IntegerWert))

                ' Only when load and start raise no error does the form switch to online state. It
                ' turns on the selection view, adds strOnline to the title, disables the other
                ' menus, flips the caption and starts the timer.
                If AlreVia.Get_Last_Error() = 0 Then
                    If mnuAuswahl.Checked = False Then mnuAuswahl_Click(sender, e)
                    Me.Text = Me.Text & strOnline
                    mnuDatei.Enabled = False
                    mnuAnsicht.Enabled = False
                    mnuErstellen.Enabled = False
                    mnuEinstellungen.Enabled = False
                    mnuGruppe.Enabled = False
                    Me.mnuOnline.Text = "Stop bus monitor"
                    Me.tmrOnline.Enabled = True
                    Me.ts5.GridColumnStyles.Item("Wert").Width = 50
                Else
                    MsgBox("The connection to the ADwin system could not be established.", MsgBoxStyle.OkOnly, "Error")
                    Me.ts5.GridColumnStyles.Item("Wert").Width = 0
                End If
            End If
        Else
            ' The stop branch undoes the start branch's form changes: it restores the title and
            ' menus, sets the caption back, stops the timer and hides the Wert column.
            If InStr(Me.Text, strOnline) <> 0 Then Me.Text = Mid(Me.Text, 1, InStr(Me.Text, strOnline))
            mnuDatei.Enabled = True
            mnuAnsicht.Enabled = True
            mnuErstellen.Enabled = True
            mnuEinstellungen.Enabled = True
            mnuGruppe.Enabled = True
            Me.mnuOnline.Text = "Start bus monitor"
            Me.tmrOnline.Enabled = False
            Me.ts5.GridColumnStyles.Item("Wert").Width = 0
        End If

    End Sub

    ''' <summary>
    ''' Polls the device each tick. The title's online marker and the timer interval show whether
    ''' the last read succeeded.
    ''' </summary>
    Private Sub tmrOnline_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrOnline.Tick
        Dim LongDaten() As Integer 'Speicherarray für Longdaten
        Dim Floatdaten() As Single 'Speicherarray für Floatdaten
        Dim halb As Integer 'Variable für Prüfung des Wertes i (modulorechnung)
        Dim maxLong As Short 'Anzahl der zu übertragenden Longdaten
        Dim maxFloat As Short 'Anzahl der zu übertragenden Floatdaten
        Dim row As DataRow 'Zeige von dataset "X" in tabelle "X"
        ' The length of the long data array is read first, and its error code decides the whole
        ' tick.
        maxLong = AlreVia.Data_Length(CShort(frmOnlineModus.J_nmbLongData.IntegerWert))

        ' While the device does not answer, polling slows to 30 seconds and the online text is cut
        ' from the title, which is why mnuOnline_Click goes by its caption.
        If AlreVia.Get_Last_Error() <> 0 Then
            Me.tmrOnline.Interval = 30000
            If InStr(Me.Text, strOnline) <> 0 Then
                Me.Text = Mid(Me.Text, 1, InStr(Me.Text, strOnline)) & strSetupDatei
            End If
            Exit Sub
        End If


        ' After a successful read the marker is added again if a failed tick removed it, and the
        ' interval goes back to one second.
        If InStr(Me.Text, strOnline) = 0 Then
            Me.Text = Me.Text & strOnline & strSetupDatei
        End If


        Me.tmrOnline.Interval = 1000
        'Longdaten einlesen
        ReDim LongDaten(maxLong)
        ' Both arrays are sized to length + 1 so that the 1-based indexes 1..max used by GetData
        ' are valid; index 0 stays unused.
        maxFloat = AlreVia.Data_Length(CShort(frmOnlineModus.J_nmbFloatData.IntegerWert))
        ReDim Floatdaten(maxFloat)

        If maxLong > 0 Then Call AlreVia.GetData_Integer(CShort(frmOnlineModus.J_nmbLongData.IntegerWert), 1, maxLong, LongDaten, 1)
        If maxFloat > 0 Then Call AlreVia.GetData_Float(CShort(frmOnlineModus.J_nmbFloatData.IntegerWert), 1, maxFloat, Floatdaten, 1)

        'Daten den Signalen zuordnen
        For Each row In tSelection.Rows
            ' The long array holds pairs: an odd index is a signal ID and the next index its
            ' value. With maxLong = 4 and data 17, 250, 23, -5, signal 23 matches at halb = 3 and
            ' gets -5.
            For halb = 1 To maxLong Step 2
                If LongDaten(halb) = CInt(row.Item("SignalID")) Then
                    'Signal im Array gefunden
                    If LongDaten(halb + 1) <> Integer.MinValue Then
                        row.Item("Wert") = LongDaten(halb + 1)
                    Else
                        row.Item("Wert") = Nothing
                    End If
                    Exit For
                End If
            Next halb

            ' The float pairs are searched after the long pairs, so a signal ID found in both
            ' arrays ends with the float value.
            For halb = 1 To maxFloat Step 2
                If Floatdaten(halb) = CInt(row.Item("SignalID")) Then
                    'Signal im Array gefunden
                    If Floatdaten(halb + 1) > Integer.MinValue Then
                        row.Item("Wert") = Floatdaten(halb + 1)
                    Else
                        row.Item("Wert") = Nothing
                    End If
                    Exit For
                End If
            Next halb
        Next row
    End Sub

    ''' <summary>
    ''' One handler serves four menu items and tells them apart by caption. SignalAktiv or Float is
    ''' set to True or False, and any other caption leaves FieldName empty.
    ''' </summary>
    Public Sub mnuAlleAktivieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAlleAktivieren.Click, mnuAlleDeaktivieren.Click, munAlleFloat.Click, munAlleInteger.Click
        Dim setTo As Boolean 'Wert, mit welchem die Signale aktivert wreden sollen (True oder False)
        Dim FieldName As String = "" 'Wert, der durch die For-each-Next-Abfrage gleichgesetzt wird


        'Set all Signals
        If CType(sender, Windows.Forms.MenuItem).Text = "Select all Signals" Then
            setTo = True
            FieldName = "SignalAktiv"
        End If
        'Deselect all Signals
        If CType(sender, Windows.Forms.MenuItem).Text = "Deselect all Signals" Then
            setTo = False
            FieldName = "SignalAktiv"
        End If
        'Set all data types Float
        If CType(sender, Windows.Forms.MenuItem).Text = "Set all data types Float" Then
            setTo = True
            FieldName = "Float"
        End If
        'Set all data types Long
        If CType(sender, Windows.Forms.MenuItem).Text = "Set all data types Long" Then
            setTo = False
            FieldName = "Float"
        End If


        ' The scope follows the navigation level. With CANdbId = -1 the grid shows the top level
        ' and every CANdb is changed. For SignalAktiv the CANdb, unit and message Aktiv flags are
        ' set along with the signals; for Float only the signals change.
        If CANdbId = -1 Then
            Dim row0, row1, row2, row3 As DataRow '1= Zeile in dataset "x" innerhalb der Prozedur; 2= Zeile in für toplevekevel
            For Each row0 In myDataSet.Tables("CANdb").Rows
                If FieldName = "SignalAktiv" Then row0.Item("CANdbAktiv") = setTo
                For Each row1 In row0.GetChildRows("CANdbToUnit")
                    If FieldName = "SignalAktiv" Then row1.Item("UnitAktiv") = setTo
                    For Each row2 In row1.GetChildRows("UnitToMessage")
                        If FieldName = "SignalAktiv" Then row2.Item("MessageAktiv") = setTo
                        For Each row3 In row2.GetChildRows("MessageToSignal")
                            row3.Item(FieldName) = setTo
                        Next row3
                    Next row2
                Next row1
            Next row0

        ElseIf UnitId = -1 Then
            '############################Abfrage für CANdb######################################
            Dim row1, row2, row3 As DataRow '1= Zeile in dataset "x" innerhalb der Prozedur; 2= Zeile in für toplevekevel
            ' At the unit level only the CANdb at intUnitreihe and its whole subtree are changed.
            If FieldName = "SignalAktiv" Then myDataSet.Tables("CANdb").Rows.Item(intUnitreihe).Item("CandbAktiv") = setTo
            For Each row1 In myDataSet.Tables("CANdb").Rows.Item(intUnitreihe).GetChildRows("CANdbToUnit")
                If FieldName = "SignalAktiv" Then row1.Item("UnitAktiv") = setTo
                For Each row2 In row1.GetChildRows("UnitToMessage")
                    If FieldName = "SignalAktiv" Then row2.Item("MessageAktiv") = setTo
                    For Each row3 In row2.GetChildRows("MessageToSignal")
                        row3.Item(FieldName) = setTo
                    Next row3
                Next row2
            Next row1
        ElseIf MessageId = -1 Then
            '############################Abfrage für UintID######################################
            Dim row1(), row2, row3 As DataRow '1= Zeile in dataset "x" innerhalb der Prozedur; 2= Zeile in für toplevekevel
            ' At the message level only one unit (child intMessagereihe of CANdb intUnitreihe) is
            ' changed. The CANdb and unit flags are only switched on here, never off.
            If setTo = True And FieldName = "SignalAktiv" Then myDataSet.Tables("CANdb").Rows.Item(intUnitreihe).Item("CandbAktiv") = setTo

            row1 = myDataSet.Tables("CANdb").Rows.Item(intUnitreihe).GetChildRows("CANdbToUnit")

            If setTo = True And FieldName = "SignalAktiv" Then
                row1(intMessagereihe).Item("UnitAktiv") = setTo
            End If
            For Each row2 In row1(intMessagereihe).GetChildRows("UnitToMessage")
                If FieldName = "SignalAktiv" Then row2.Item("MessageAktiv") = setTo
                For Each row3 In row2.GetChildRows("MessageToSignal")
                    row3.Item(FieldName) = setTo
                Next row3
            Next row2
        Else
            '####################################################################
            'Abfrage für anderen Wsignals
            Dim row1(), row2(), row3 As DataRow

            ' At the signal level only one message is changed. Its parent CANdb, unit and message
            ' flags are set only when activating.
            row1 = myDataSet.Tables("CANdb").Rows.Item(intUnitreihe).GetChildRows("CANdbToUnit")
            row2 = row1(intMessagereihe).GetChildRows("UnitToMessage")

            If setTo = True And FieldName = "SignalAktiv" Then
                myDataSet.Tables("CANdb").Rows.Item(intUnitreihe).Item("CandbAktiv") = setTo
                row1(intMessagereihe).Item("UnitAktiv") = setTo
                row2(intSignalreihe).Item("MessageAktiv") = setTo
            End If
            For Each row3 In row2(intSignalreihe).GetChildRows("MessageToSignal")
                row3.Item(FieldName) = setTo
            Next row3

        End If

        ' The selection table is rebuilt from the new flags before the view is rebuilt.
        Call UpdateSelection()

        Call AnsichtRekonstruieren()
    End Sub

    ''' <summary>
    ''' When a selection update is pending, the grid navigates back and then forward to the same
    ''' level (signal, message or unit) to refresh the shown child rows. blnHandNavigation is True
    ''' only during this step.
    ''' </summary>
    Private Sub dgCANdb_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgCANdb.MouseLeave
        If myHitTest Is Nothing = True Then Exit Sub
        If blnUpdateSelectionmerker = False Then
        Else
            Me.blnUpdateSelectionmerker = False

            blnHandNavigation = True
            dgCANdb.NavigateBack()
            If MessageId <> -1 Then
                dgCANdb.NavigateTo(intSignalreihe, "MessageToSignal")
            ElseIf UnitId <> -1 Then
                dgCANdb.NavigateTo(intMessagereihe, "UnitToMessage")
            ElseIf CANdbId <> -1 Then
                dgCANdb.NavigateTo(intUnitreihe, "CANdbToUnit")
            End If

            Call UpdateSelection()
            blnHandNavigation = False


        End If



        ' If the current cell is empty or cannot be read as text, an Up key press moves the grid
        ' to the row above.
        Try
            If CType(dgCANdb.Item(dgCANdb.CurrentCell.RowNumber, dgCANdb.CurrentCell.ColumnNumber), String) = "" Then
                System.Windows.Forms.SendKeys.Send("{UP}")
            End If
        Catch
            System.Windows.Forms.SendKeys.Send("{UP}")
        End Try
    End Sub

    ''' <summary>
    ''' Cancels loading of either path label whenever it already holds text, so only an empty label
    ''' is loaded.
    ''' </summary>
    Private Sub J_lblSetupPfadMerker_VorLadeKomponente(ByVal sender As Object, ByVal Verwaltung As JKomponente.J_Verwaltung, ByVal e As System.ComponentModel.CancelEventArgs) Handles J_lblSetupPfadMerker.VorLadeKomponente, J_lblCANdbPfadMerker.VorLadeKomponente
        If CType(sender, JKomponente.J_Label).Text = "" Then
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        J_InfoBox.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Returns at once when hex is already active; converting a second time would reread the hex
    ''' IDs as decimal.
    ''' </summary>
    Private Sub mnuHEX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHEX.Click
        If mnuHEX.Checked = True Then Exit Sub
        mnuHEX.Checked = True
        mnuDEC.Checked = False

        ' The label keeps the chosen menu item's ToString text, so the chosen format can be kept.
        J_lblFormatmerker.Text = mnuHEX.ToString
        Call HEX_DEC_Update()
    End Sub

    Private Sub mnuDEC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDEC.Click
        ' Returns at once when decimal is already active, for the same reason as in mnuHEX_Click.
        If mnuDEC.Checked = True Then Exit Sub
        mnuHEX.Checked = False
        mnuDEC.Checked = True

        J_lblFormatmerker.Text = mnuDEC.ToString
        Call HEX_DEC_Update()

    End Sub

    ''' <summary>
    ''' Rewrites every ID in tMessage in place. Hex mode turns decimal text "291" into "123", and
    ''' decimal mode parses "123" with an &amp;H prefix back to 291.
    ''' </summary>
    Private Sub HEX_DEC_Update()
        Dim row As DataRow

        If mnuHEX.Checked = True Then

            For Each row In tMessage.Rows
                row("ID") = Hex(CInt(CStr(row("ID"))))
            Next row
        Else
            For Each row In tMessage.Rows
                row("ID") = CInt("&H" & CStr(row("ID")))
            Next row
        End If

        Call AnsichtRekonstruieren()
    End Sub

    Private Sub mnuOnlinemodus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOnlinemodus.Click
        frmOnlineModus.ShowDialog()
    End Sub

    Private Sub mnuSetupSpeichern_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSetupSpeichern.Click

        Call Setup.SpeichereEinstellungen(J_lblSetupPfadMerker.Text, False)

    End Sub

    Private Sub dgSelection_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim str As String
        Try
            If Me.myHitTest Is Nothing = True Then
            Else
                str = CType(CType(sender, JKomponente.datagrid_custom).Item(myHitTest.Row, 0), String)
            End If
        Catch
            System.Windows.Forms.SendKeys.Send("{UP}")
        End Try

    End Sub

    Private Sub dgSelection_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim str As String
        Try
            str = CType(CType(sender, JKomponente.datagrid_custom).Item(myHitTest.Row, 0), String)
        Catch
            System.Windows.Forms.SendKeys.Send("{UP}")
        End Try

    End Sub

    ''' <summary>
    ''' Relinking works on exactly one CANdb: every existing row is first marked not present, a
    ''' CANdb is loaded, and rows still marked not present are deleted.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        If myDataSet.Tables("CANdb").Rows.Count <> 1 Then
            MsgBox("It is not possiple to link a CANdb when more than one CANdb in included.")
            Exit Sub
        End If

        Dim rowCANdb, rowUnit, rowMessage, rowSignal As DataRow

        For Each rowCANdb In myDataSet.Tables("CANdb").Rows
            rowCANdb("CANdbVorhanden") = False
            For Each rowUnit In rowCANdb.GetChildRows("CANdbToUnit")
                rowUnit("UnitVorhanden") = False
                For Each rowMessage In rowUnit.GetChildRows("UnitToMessage")
                    rowMessage("MessageVorhanden") = False
                    For Each rowSignal In rowMessage.GetChildRows("MessageToSignal")
                        rowSignal("SignalVorhanden") = False
                    Next
                Next
            Next
        Next

        Call AnsichtRekonstruieren()

        Dim rowCANdbUrsprungszeile As DataRow
        ' The original CANdb row is kept before loading, so that pruning walks only the tree that
        ' existed before ladeCANdb ran.
        rowCANdbUrsprungszeile = myDataSet.Tables("CANdb").Rows.Item(0)


        ' If loading fails, the cleared Vorhanden flags stay as they are and nothing is deleted.
        If ladeCANdb(True, "", True) = False Then
            Exit Sub
        End If


        ' Pruning goes top-down: a deleted CANdb, unit or message is not descended into, and only
        ' rows below a parent that is still present are checked one by one.
        If CBool(rowCANdbUrsprungszeile("CANdbVorhanden")) = False Then
            rowCANdbUrsprungszeile.Delete()
        Else
            For Each rowUnit In rowCANdbUrsprungszeile.GetChildRows("CANdbToUnit")
                If CBool(rowUnit("UnitVorhanden")) = False Then
                    rowUnit.Delete()
                Else
                    For Each rowMessage In rowUnit.GetChildRows("UnitToMessage")
                        If CBool(rowMessage("MessageVorhanden")) = False Then
                            rowMessage.Delete()
                        Else
                            For Each rowSignal In rowMessage.GetChildRows("MessageToSignal")
                                If CBool(rowSignal("SignalVorhanden")) = False Then rowSignal.Delete()
                            Next
                        End If
                    Next
                End If
            Next
        End If
        Call UpdateSelection()
        ' After relinking, the menus show decimal again; the IDs themselves are not converted
        ' here.
        mnuHEX.Checked = False
        mnuDEC.Checked = True


    End Sub

    Private Sub MenuItem6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem6.Click
        ' Row 0 is deleted once for each row counted before the loop. The navigation IDs then go
        ' back to -1, so the other handlers treat the view as the top level.
        If MsgBox("Do you want to delete all settings?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            Dim i As Long
            For i = 1 To myDataSet.Tables("CANdb").Rows.Count
                myDataSet.Tables("CANdb").Rows.Item(0).Delete()
            Next

            Me.CANdbId = -1
            Me.UnitId = -1
            Me.MessageId = -1

            Call UpdateSelection()
        End If
    End Sub

End Class
