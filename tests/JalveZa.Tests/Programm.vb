Imports JalveZa

''' <summary>
''' The program as it runs: main's forms (frmMain, frmADwin, frmOnlineModus), the main form shown
''' behind the licence check. The licence state is set here, from the tests' own call, the way a
''' valid licence would set it.
''' </summary>
Friend Module Programm

    Public ReadOnly Testordner As String = Path.GetDirectoryName(GetType(Programm).Assembly.Location)

    ''' <summary>The shown main form, emptied (File › New) and with the default options.</summary>
    Public Function Haupt() As J_frmMain
        Dim frm As J_frmMain = Nothing
        Run(Sub()
                If Not main.frmMain.Visible Then
                    ' A first start: no init.set beside the program (here: the test runner).
                    File.Delete(Path.Combine(Application.StartupPath, "init.set"))
                    Variablen.blnLicenseOK = True
                    main.frmMain.Show()
                    Application.DoEvents()
                End If
                frm = main.frmMain
            End Sub)
        MitAntwort(Sub() frm.MenuItem6.PerformClick())
        Run(Sub()
                With main.frmADwin
                    .J_CmbADwinSystem.SelectedItem = "ADwinPro II"
                    .J_rdbcan_noFlexible.Checked = True
                    .J_rtbMessageboxUebergeben.Checked = True
                    .J_ChbDatenglobal.Checked = False
                    .J_chbOhneUnit.Checked = False
                    .J_chbMitKanalunterscheidung.Checked = False
                    .J_nmbModuladresse.IntegerWert = 1
                    .J_nmbKanalnummer.IntegerWert = 1
                    .J_nmbSpeicherData.IntegerWert = 1
                End With
                If frm.mnuHEX.Checked Then frm.mnuDEC.PerformClick()
            End Sub)
        Return frm
    End Function

    ''' <summary>A new empty folder for one test.</summary>
    Public Function Ordner() As String
        Dim d As String = Path.Combine(Path.GetTempPath(), "JalveZa.Tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(d)
        Return d
    End Function

    ''' <summary>Copies a test .dbc into a new folder (under another name if given).</summary>
    Public Function Kopie(ByVal strDbc As String, Optional ByVal strName As String = Nothing) As String
        Dim ziel As String = Path.Combine(Ordner(), If(strName, strDbc))
        File.Copy(Path.Combine(Testordner, strDbc), ziel)
        Return ziel
    End Function

    ''' <summary>Opens a CANdb the way File › Open CANdb does after its dialog.</summary>
    Public Sub Lade(ByVal frm As J_frmMain, ByVal strDbc As String)
        Run(Sub() Assert.True(frm.ladeCANdb(False, strDbc, False)))
    End Sub

    Public Function Signal(ByVal frm As J_frmMain, ByVal strName As String) As DataRow
        Return frm.tSignal.Select("SignalName = '" & strName & "'").Single()
    End Function

    Public Function Message(ByVal frm As J_frmMain, ByVal strName As String) As DataRow
        Return frm.tMessage.Select("MessageName = '" & strName & "'").Single()
    End Function

    ''' <summary>Opens strText as a CANdb, selects all signals and creates out.inc with the options
    ''' set by optionen; returns the include's path and the message boxes shown.</summary>
    Public Function Erstelle(ByVal strText As String, ByVal optionen As Action, ByRef meldungen As List(Of String), Optional ByVal blnSimulink As Boolean = False) As String
        Dim frm As J_frmMain = Haupt()
        Dim d As String = Ordner()
        Dim dbc As String = Path.Combine(d, "Fahrzeug.dbc")
        File.WriteAllText(dbc, strText)
        Lade(frm, dbc)
        Dim ziel As String = If(blnSimulink, d, Path.Combine(d, "out.inc"))
        meldungen = MitAntwort(Sub()
                                   frm.mnuAlleAktivieren.PerformClick()
                                   optionen()
                                   frm.Quellcode_erstellen(ziel, False, False)
                               End Sub)
        Return ziel
    End Function

    Public ReadOnly Property Fahrzeug() As String
        Get
            Return File.ReadAllText(Path.Combine(Testordner, "Fahrzeug.dbc"))
        End Get
    End Property

    Public Function Ausgewaehlt(ByVal frm As J_frmMain) As List(Of String)
        Return frm.tSelection.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("SignalName"))).ToList()
    End Function

End Module
