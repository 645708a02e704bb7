Imports JalveZa

''' <summary>One test a job, through J_frmMain's own methods and menus, behind the licence check.</summary>
Public Class JobTests

    <Fact>
    Public Sub Lizenz_NimmtKeinenSchluesselAn()
        Dim ergebnis As DialogResult
        Dim meldungen As List(Of String) = Nothing
        Dim offen As Boolean
        ' The licence flag is shared by all tests; the Finally block sets it back to True whatever
        ' fails.
        Run(Sub() Variablen.blnLicenseOK = False)
        Try
            meldungen = MitAntwort(Sub()
                                       Dim frm As New frmLicenceKey
                                       ' ShowDialog blocks this thread, so a WinForms timer on the
                                       ' same thread drives the dialog. Tick 1 enters a key and
                                       ' presses OK, tick 2 only waits, and tick 3 records whether
                                       ' the dialog is still open and cancels. The 400 ms interval
                                       ' gives the rejection message time to be answered.
                                       Dim t As New Windows.Forms.Timer With {.Interval = 400}
                                       Dim schritt As Integer = 0
                                       AddHandler t.Tick, Sub()
                                                              schritt += 1
                                                              If schritt = 1 Then
                                                                  frm.txtKey.Text = "JALVEZA-1234-5678-9ABC"
                                                                  frm.btnOK.PerformClick()
                                                              ElseIf schritt = 3 Then
                                                                  ' Still visible here means OK with a rejected key
                                                                  ' did not close the dialog; Cancel is what ends it.
                                                                  offen = frm.Visible
                                                                  frm.btnCancel.PerformClick()
                                                                  t.Stop()
                                                              End If
                                                          End Sub
                                       t.Start()
                                       ergebnis = frm.ShowDialog()
                                       ' Disposed only after ShowDialog has returned, when the
                                       ' timer has already stopped itself.
                                       t.Dispose()
                                   End Sub)
            Assert.True(offen)
            Assert.Equal(DialogResult.Cancel, ergebnis)
            Assert.Contains(meldungen, Function(m) m.Contains("not valid"))
            Run(Sub() Assert.False(Variablen.blnLicenseOK))
        Finally
            Run(Sub() Variablen.blnLicenseOK = True)
        End Try
    End Sub

    <Fact>
    Public Sub Kommandozeile_GB_StehtHinterDerLizenz()
        ' Started as a process the command-line mode stops at the licence dialog and writes nothing.
        Dim d As String = Ordner()
        File.Copy(Path.Combine(Testordner, "Fahrzeug.dbc"), Path.Combine(d, "Fahrzeug.dbc"))
        ' Runs the built program under mono in a copy folder, so the relative names Fahrzeug.dbc
        ' and out.inc resolve there.
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Testordner, "JalveZa.exe") & """ GB Fahrzeug.dbc out.inc")
        psi.WorkingDirectory = d
        psi.UseShellExecute = False
        Using p As Process = Process.Start(psi)
            ' Not exiting within 8 seconds is the expected result: the process waits at the
            ' licence dialog. It is killed so it does not linger, and it must have written neither
            ' Error.txt nor out.inc.
            Dim beendet As Boolean = p.WaitForExit(8000)
            If Not beendet Then p.Kill()
            Assert.False(beendet)
        End Using
        Assert.False(File.Exists(Path.Combine(d, "Error.txt")))
        Assert.False(File.Exists(Path.Combine(d, "out.inc")))
    End Sub

    <Fact>
    Public Sub Kommandozeile_GB_Schritte_SchreibenIncludeUndDef()
        ' The steps main.Main runs for "GB file.dbc out.inc".
        Dim frm As J_frmMain = Haupt()
        Dim dbc As String = Kopie("Fahrzeug.dbc")
        Dim inc As String = Path.Combine(Path.GetDirectoryName(dbc), "out.inc")
        Run(Sub()
                ' Loads the CANdb, then calls the same handler twice, first with the activate-all
                ' item and then with the all-float item as sender. The generated Read functions
                ' therefore return FLOAT, and the DEF file gets tab-separated #Define lines.
                frm.ladeCANdb(False, dbc, False)
                frm.mnuAlleAktivieren_Click(frm.mnuAlleAktivieren, Nothing)
                frm.mnuAlleAktivieren_Click(frm.munAlleFloat, Nothing)
                frm.Quellcode_erstellen(inc, False, False)
            End Sub)
        Dim text As String = File.ReadAllText(inc)
        Assert.Contains("Function Read_Motor_MotorStatus_Drehzahl() AS FLOAT", text)
        Assert.Contains("SUB Write_Anzeige_Anzeige_Licht_Helligkeit(value)", text)
        Assert.Contains("#Define" & vbTab & "Anzeige_Anzeige_Licht_Helligkeit" & vbTab, File.ReadAllText(Path.ChangeExtension(inc, "DEF")))
    End Sub

    <Fact>
    Public Sub CANdbOeffnen_FuelltDenBaum()
        Dim frm As J_frmMain = Haupt()
        Dim dbc As String = Kopie("Fahrzeug.dbc")
        Lade(frm, dbc)
        ' Loading fills the tables. tCANdb holds the path, and tUnit holds the units in file
        ' order. tMessage holds the ID as decimal text with its length ("29 bit"), linked to its
        ' unit by UnitToMessage. Signal rows carry the format name, type name, offset, mode and
        ' mode dependence. Nothing is selected yet.
        Assert.Equal(dbc, CStr(frm.tCANdb.Rows(0)("CANdbName")))
        Assert.Equal({"Motor", "Getriebe", "Anzeige"}, frm.tUnit.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Unitname"))).ToArray())
        Dim m As DataRow = Message(frm, "GetriebeInfo")
        Assert.Equal("419361278", CStr(m("ID")))
        Assert.Equal("29 bit", CStr(m("ID_Length")))
        Assert.Equal("Getriebe", CStr(m.GetParentRow("UnitToMessage")("Unitname")))
        Assert.Equal("Motorola", CStr(Signal(frm, "Last")("Format")))
        Assert.Equal("Intel", CStr(Signal(frm, "Drehzahl")("Format")))
        Assert.Equal("DST_Signed", CStr(Signal(frm, "Temperatur")("Typ")))
        Assert.Equal(-40.0F, CSng(Signal(frm, "Temperatur")("Offset")))
        Assert.Equal("DST_Float", CStr(Signal(frm, "Faktor")("Typ")))
        Assert.Equal(1, CInt(Signal(frm, "Moment")("Mode")))
        Assert.True(CBool(Signal(frm, "Moment")("ModeAnhaengig")))
        Assert.Empty(Ausgewaehlt(frm))
    End Sub

    <Fact>
    Public Sub CANdbAktualisieren_UebernimmtAenderungenUndBehaeltDieAuswahl()
        Dim frm As J_frmMain = Haupt()
        Dim dbc As String = Kopie("Fahrzeug.dbc")
        Lade(frm, dbc)
        Run(Sub() frm.mnuAlleAktivieren.PerformClick())
        ' The database changes: signal Last goes, message Neu comes.
        Dim text As String = File.ReadAllText(dbc)
        ' The pattern ends in CRLF, matching the line endings of the Fahrzeug.dbc copy, so that
        ' whole line is removed. Message Neu (ID 768) with signal Zaehler is appended.
        text = text.Replace(" SG_ Last : 31|12@0+ (0.1,0) [0|409.5] ""%"" Getriebe" & vbCrLf, "")
        text &= vbCrLf & "BO_ 768 Neu: 1 Motor" & vbCrLf & " SG_ Zaehler : 0|8@1+ (1,0) [0|255] """" Anzeige" & vbCrLf
        File.WriteAllText(dbc, text)
        Run(Sub() frm.mnuCANdbUpdaten.PerformClick())
        Assert.Empty(frm.tSignal.Select("SignalName = 'Last'"))
        ' After the update, Last is gone and the new Zaehler starts inactive. Drehzahl keeps its
        ' active state, and the selection follows the changed tree.
        Assert.False(CBool(Signal(frm, "Zaehler")("SignalAktiv")))
        Assert.True(CBool(Signal(frm, "Drehzahl")("SignalAktiv")))
        Assert.Contains("Drehzahl", Ausgewaehlt(frm))
        Assert.DoesNotContain("Last", Ausgewaehlt(frm))
    End Sub

    <Fact>
    Public Sub CANdbAktualisieren_FehlendeOderUnlesbareDatei_WirdGemeldetUndBehaeltDieAuswahl()
        Dim frm As J_frmMain = Haupt()
        Dim dbc As String = Kopie("Fahrzeug.dbc")
        Lade(frm, dbc)
        Run(Sub() frm.mnuAlleAktivieren.PerformClick())
        File.Delete(dbc)
        ' Updating from a deleted file reports "does not exist", and all 7 selected signals stay
        ' selected.
        Assert.Contains(MitAntwort(Sub() frm.mnuCANdbUpdaten.PerformClick()), Function(t) t.Contains("does not exist"))
        Assert.Equal(7, Ausgewaehlt(frm).Count)
        ' The file is there again, but another program holds it open for itself.
        Using sperre As New FileStream(dbc, FileMode.CreateNew, FileAccess.ReadWrite, FileShare.None)
            ' CreateNew with FileShare.None recreates the file and locks it. The update then
            ' reports "could not be read" and leaves the selection alone.
            Assert.Contains(MitAntwort(Sub() frm.mnuCANdbUpdaten.PerformClick()), Function(t) t.Contains("could not be read"))
        End Using
        Assert.Equal(7, Ausgewaehlt(frm).Count)
    End Sub

    <Fact>
    Public Sub CANdbVerknuepfen_ErsetztDieDateiUndBehaeltGleicheNamen()
        Dim frm As J_frmMain = Haupt()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        Run(Sub() frm.mnuAlleAktivieren.PerformClick())
        Dim neu As String = Kopie("Fahrzeug.dbc", "Fahrzeug2.dbc")
        ' Renames signal Gang to Fahrstufe in the second copy before linking to it.
        File.WriteAllText(neu, File.ReadAllText(neu).Replace("SG_ Gang M", "SG_ Fahrstufe M"))
        MitAntwort(Sub() frm.MenuItem5.PerformClick(), neu)
        ' Linking replaces the single CANdb row. Drehzahl keeps its active state, Gang disappears,
        ' and the renamed Fahrstufe counts as new and starts inactive.
        Assert.Equal(neu, CStr(frm.tCANdb.Rows.Cast(Of DataRow).Single()("CANdbName")))
        Assert.True(CBool(Signal(frm, "Drehzahl")("SignalAktiv")))
        Assert.Empty(frm.tSignal.Select("SignalName = 'Gang'"))
        Assert.False(CBool(Signal(frm, "Fahrstufe")("SignalAktiv")))
    End Sub

    <Fact>
    Public Sub Gruppenbefehle_WaehlenAusUndSetzenFloatUndLong()
        Dim frm As J_frmMain = Haupt()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        ' The grid holds the check box of its current cell in an edit. Moving from (0,0) to (0,2)
        ' after the menu command commits that edit, so a stale value would undo the command. The
        ' DoEvents calls let the grid handle focus and cell changes in between.
        Run(Sub()
                ' The grid edits the check box of the current cell; the command must not be undone
                ' when the cell is left.
                frm.dgCANdb.Focus()
                frm.dgCANdb.CurrentCell = New DataGridCell(0, 0)
                Application.DoEvents()
                frm.mnuAlleAktivieren.PerformClick()
                Application.DoEvents()
                frm.dgCANdb.CurrentCell = New DataGridCell(0, 2)
                Application.DoEvents()
            End Sub)
        Assert.True(CBool(frm.tCANdb.Rows(0)("CANdbAktiv")))
        Assert.Equal(7, Ausgewaehlt(frm).Count)
        ' Create is enabled while signals are selected and disabled again once none are.
        Assert.True(frm.mnuErstellen.Enabled)
        Run(Sub() frm.munAlleFloat.PerformClick())
        ' All-float and all-integer set the Float column on every signal row.
        Assert.All(frm.tSignal.Rows.Cast(Of DataRow), Sub(r) Assert.True(CBool(r("Float"))))
        Run(Sub() frm.munAlleInteger.PerformClick())
        Assert.All(frm.tSignal.Rows.Cast(Of DataRow), Sub(r) Assert.False(CBool(r("Float"))))
        Run(Sub() frm.mnuAlleDeaktivieren.PerformClick())
        Assert.Empty(Ausgewaehlt(frm))
        Assert.False(frm.mnuErstellen.Enabled)
    End Sub

    <Fact>
    Public Sub Nachrichtenkennung_DezimalUndHex()
        Dim frm As J_frmMain = Haupt()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        ' HEX shows IDs in hex without a prefix: 256 becomes "100" and 419361278 becomes
        ' "18FEF1FE". The format label keeps the chosen menu's text.
        Run(Sub() frm.mnuHEX.PerformClick())
        Assert.Equal("100", CStr(Message(frm, "MotorStatus")("ID")))
        Assert.Equal("18FEF1FE", CStr(Message(frm, "GetriebeInfo")("ID")))
        Assert.Equal(frm.mnuHEX.ToString, frm.J_lblFormatmerker.Text)
        Run(Sub() frm.mnuDEC.PerformClick())
        Assert.Equal("256", CStr(Message(frm, "MotorStatus")("ID")))
        Assert.Equal("419361278", CStr(Message(frm, "GetriebeInfo")("ID")))
    End Sub

    <Fact>
    Public Sub Nachrichtenkennung_Hex_NachAbbruchUndZweiterCANdbEinmalGewandelt()
        Dim frm As J_frmMain = Haupt()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        Run(Sub() frm.mnuHEX.PerformClick())
        ' Open CANdb and Create Include cancelled in their dialogs, then a second CANdb opened.
        MitAntwort(Sub() frm.mnuCANdbLaden.PerformClick(), "")
        MitAntwort(Sub() frm.mnuErstellen.PerformClick(), "")
        MitAntwort(Sub() frm.mnuCANdbLaden.PerformClick(), Kopie("Fahrzeug.dbc", "Zweite.dbc"))
        ' The second CANdb's rows arrive in hex too, and the first three are converted only once.
        Assert.Equal({"100", "18FEF1FE", "200", "100", "18FEF1FE", "200"}, frm.tMessage.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ID"))).ToArray())
    End Sub

    <Fact>
    Public Sub Nachrichtenkennung_Hex_NachAktualisierenMitFehlenderDateiEinmalGewandelt()
        Dim frm As J_frmMain = Haupt()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        Dim zweite As String = Kopie("Fahrzeug.dbc", "Zweite.dbc")
        Lade(frm, zweite)
        Run(Sub() frm.mnuHEX.PerformClick())
        File.Delete(zweite)
        ' Updating with a missing second file keeps HEX checked and leaves every ID converted
        ' exactly once.
        Assert.Contains(MitAntwort(Sub() frm.mnuCANdbUpdaten.PerformClick()), Function(t) t.Contains("does not exist"))
        Assert.True(frm.mnuHEX.Checked)
        Assert.Equal({"100", "18FEF1FE", "200", "100", "18FEF1FE", "200"}, frm.tMessage.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ID"))).ToArray())
    End Sub

    <Fact>
    Public Sub Setup_SpeichernUndOeffnen_StelltBaumAuswahlUndOptionenWiederHer()
        Dim frm As J_frmMain = Haupt()
        Dim dbc As String = Kopie("Fahrzeug.dbc")
        Lade(frm, dbc)
        Dim datei As String = Path.Combine(Path.GetDirectoryName(dbc), "mein.set")
        Run(Sub()
                frm.mnuAlleAktivieren.PerformClick()
                frm.munAlleFloat.PerformClick()
                main.frmADwin.J_CmbADwinSystem.SelectedItem = "ADwinGold II"
                main.frmADwin.J_nmbSpeicherData.IntegerWert = 7
                ' Saves the tree, selection, float flags and form options to mein.set.
                frm.Setup.SpeichereEinstellungen(datei, False)
            End Sub)
        ' Haupt() empties the tree, as the next assert shows, and the data number is put back to
        ' 1. Everything checked after loading must therefore come from the file.
        Haupt()
        Run(Sub() main.frmADwin.J_nmbSpeicherData.IntegerWert = 1)
        Assert.Empty(frm.tSignal.Rows)
        ' Loading returns True and restores the CANdb path, the 7 selected signals, Last's float
        ' flag and its 0.1 multiplier (its factor in the database), the system and data number 7.
        Run(Sub() Assert.True(frm.Setup.LadeEinstellungen(datei, False)))
        Assert.Equal(dbc, CStr(frm.tCANdb.Rows(0)("CANdbName")))
        Assert.Equal(7, frm.tSignal.Rows.Count)
        Assert.Equal(7, Ausgewaehlt(frm).Count)
        Assert.True(CBool(Signal(frm, "Last")("Float")))
        Assert.Equal(0.1F, CSng(Signal(frm, "Last")("Multiplier")))
        Assert.Equal("ADwinGold II", main.frmADwin.J_CmbADwinSystem.Text)
        Assert.Equal(7, main.frmADwin.J_nmbSpeicherData.IntegerWert)
    End Sub

    <Fact>
    Public Sub IncludeErstellen_SchreibtIncDefUndSet()
        Dim frm As J_frmMain = Haupt()
        Dim dbc As String = Kopie("Fahrzeug.dbc")
        Lade(frm, dbc)
        Dim inc As String = Path.Combine(Path.GetDirectoryName(dbc), "Fahrzeug.inc")
        Run(Sub()
                frm.mnuAlleAktivieren.PerformClick()
                ' Writes the include and, beside it, the DEF file and a .set file of the same base
                ' name. The include's header names that .set file. Without the float command, Read
                ' functions return LONG.
                frm.Quellcode_erstellen(inc, False, False)
            End Sub)
        Dim text As String = File.ReadAllText(inc)
        Assert.Contains("'Setup file         : " & Path.ChangeExtension(inc, "set"), text)
        Assert.Contains("SUB Init_all(module,can_no)", text)
        Assert.Contains("Function Read_Motor_MotorStatus_Drehzahl() AS LONG", text)
        Assert.True(File.Exists(Path.ChangeExtension(inc, "DEF")))
        Assert.Contains("CANdb_CANdbName0=" & dbc, File.ReadAllText(Path.ChangeExtension(inc, "set")))
    End Sub

    <Theory>
    <InlineData(2, "Intern_msgadmin.TB2")>
    <InlineData(10, "Intern_msgadmin.TB0")>
    Public Sub Busmonitor_StartetDenProzessUndZeigtDieWerte(ByVal intProzess As Integer, ByVal strBinaer As String)
        Dim frm As J_frmMain = Haupt()
        Lade(frm, Kopie("Fahrzeug.dbc"))
        Dim meldungen As List(Of String) = Nothing
        Run(Sub()
                frm.mnuAlleAktivieren.PerformClick()
                ' Allows online mode with auto-boot, processor T11 and device 150, and points both
                ' directories at the test folder.
                With main.frmOnlineModus
                    .J_ChbOnlineZulassen.Checked = True
                    .J_ChbAutoBoot.Checked = True
                    .J_CmbProzessor.SelectedItem = "T11"
                    .J_CmbDevice.Text = "150"
                    .J_drsADBasicDirectory.pathname = Testordner
                    .J_drsBtlDirectory.pathname = Testordner
                    .J_nmbProzessnummer.IntegerWert = intProzess
                End With
            End Sub)
        Try
            ' Starting reports exactly one message and turns the menu into the stop command.
            meldungen = MitAntwort(Sub() frm.mnuOnline.PerformClick())
            Assert.Single(meldungen)
            Assert.Equal("Stop bus monitor", frm.mnuOnline.Text)
            Assert.True(File.Exists(Path.Combine(Application.StartupPath, strBinaer)))
            ' The monitor process would fill the Long array DATA_2 with (signal id, value) pairs; the
            ' device stand-in runs no process code, so the test declares and fills it (4 elements).
            Dim drehzahl As Integer = CInt(Signal(frm, "Drehzahl")("SignalId"))
            ' tmrOnline_Tick is not public, so it is fetched by reflection.
            Dim tick As Reflection.MethodInfo = GetType(J_frmMain).GetMethod("tmrOnline_Tick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            Run(Sub()
                    ' DATA_2 gets 5 elements. Elements 1 to 4 are written from source index 1,
                    ' giving the pairs (999, 5) and (Drehzahl id, 1234); the 0 at index 0 is
                    ' skipped. The timer is stopped so only this manual tick runs.
                    Variablen.AlreVia.Create_IntDataExtern(2, 5)
                    Variablen.AlreVia.SetData_Integer(2, 1, 4, {0, 999, 5, drehzahl, 1234}, 1)
                    frm.tmrOnline.Enabled = False
                    tick.Invoke(frm, {frm.tmrOnline, EventArgs.Empty})
                End Sub)
            Dim zeile As DataRow = frm.tSelection.Select("SignalId = " & drehzahl).Single()
            ' The row for Drehzahl's id shows the value 1234 from its pair.
            Assert.Equal("1234", CStr(zeile("Wert")))
            ' The device stops answering (a device number the stand-in does not know); the stop
            ' menu still stops the monitor.
            Run(Sub()
                    Variablen.AlreVia.DeviceNo = &H151
                    tick.Invoke(frm, {frm.tmrOnline, EventArgs.Empty})
                End Sub)
            ' Stopping still works after that failure. The prompts are answered "No" and then
            ' "OK", no messages remain, and the file menu is enabled again.
            Assert.Empty(MitAntwort(Sub() frm.mnuOnline.PerformClick(), Nothing, {"No", "OK"}))
            Assert.Equal("Start bus monitor", frm.mnuOnline.Text)
            Assert.True(frm.mnuDatei.Enabled)
        Finally
            ' Clean-up for any outcome: the monitor is stopped if still running, online mode is
            ' disabled, device &H150 is restored, and the Intern* files beside the program are
            ' deleted.
            If frm.mnuOnline.Text = "Stop bus monitor" Then MitAntwort(Sub() frm.mnuOnline.PerformClick(), Nothing, {"No", "OK"})
            Run(Sub()
                    main.frmOnlineModus.J_ChbOnlineZulassen.Checked = False
                    Variablen.AlreVia.DeviceNo = &H150
                End Sub)
            ' The monitor's files are written beside the program (here: the test runner).
            For Each f As String In Directory.GetFiles(Application.StartupPath, "Intern*")
                File.Delete(f)
            Next
        End Try
    End Sub

    <Fact>
    Public Sub AlreVia_LiestGepackteDatenInsFeld()
        ' The device object reads a Data array into the caller's array from the given index on.
        Dim werte(4) As Integer
        ' Boots, gives DATA_3 5 elements and writes 11 to 44 into elements 1 to 4. The packed read
        ' then copies elements 1 to 4 into werte from index 1, so werte(0) keeps its 0.
        Run(Sub()
                With Variablen.AlreVia
                    .Boot(Path.Combine(Testordner, "adwin11.btl"), 0)
                    .Create_IntDataExtern(3, 5)
                    .SetData_Integer(3, 1, 4, {0, 11, 22, 33, 44}, 1)
                    .GetData_Packed_Integer(3, 1, 4, werte, 1)
                End With
            End Sub)
        Assert.Equal({0, 11, 22, 33, 44}, werte)
    End Sub

End Class
