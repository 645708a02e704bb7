Imports System.IO
Imports System.Reflection

''' <summary>
''' The File jobs through the main form as FHauptform joins them (open as the Open dialog hands on,
''' save, close asking to save a modified file; the RTF export is in CommandLineTests), and the
''' rules they rest on: the recent-files list and the file types.
''' </summary>
<Collection("IDE")>
Public Class FileTests
    Implements IDisposable

    Private Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    ''' <summary>
    ''' Kept for Boxen, which collects the texts of message boxes the program shows.
    ''' </summary>
    Private ReadOnly Programm As Programmstart
    Private ReadOnly Haupt As ADbasic6.FHauptform

    Public Sub New(ByVal Programm As Programmstart)
        Me.Programm = Programm
        Haupt = Programm.Haupt
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs after each test and hands the main form to ProjectTests.Editor_lassen.
        ProjectTests.Editor_lassen(Haupt)
    End Sub

    Private Function Fenster(ByVal Datei As String) As ADbasic6.FEditorFenster
        ' The test treats Nothing as "no window open for this path", as the Assert.Null after the
        ' last Close shows.
        Return ProjectTests.Fenster(Haupt, Datei)
    End Function

    Friend Shared Function Editor(ByVal F As ADbasic6.FEditorFenster) As Object
        ' Shared and Friend so other test classes can reach the Friend SyntaxEdit too; the object
        ' is used late-bound.
        Return GetType(ADbasic6.FEditorFenster).GetProperty("SyntaxEdit", Alle).GetValue(F, Nothing)
    End Function

    <Fact>
    Public Sub Oeffnen_Aendern_Speichern_Schliessen_MitRueckfrage()
        Dim Datei As String = Path.Combine(ProjectTests.Ordner(), "datei.bas")
        ProjectTests.Quelle(Datei, 2)
        ' Cleared first so the later assertion sees only the message boxes of this test.
        Programm.Boxen.Clear()

        ' The file is opened through FDatei's default instance, on the same path the Open dialog
        ' takes.
        ProjectTests.Standardinstanz(Of ADbasic6.FDatei)("FDatei").Datei_Typabhaengig_Oeffnen(Datei)
        Application.DoEvents()
        Dim F As ADbasic6.FEditorFenster = Fenster(Datei)
        Assert.NotNull(F)
        Assert.Same(F, Haupt.ActiveMdiChild)
        Dim Zuletzt As ToolStripMenuItem = ProjectTests.Feld(Of ToolStripMenuItem)(Haupt, "RecentFilesToolStripMenuItem")
        ' The opened file becomes the first recent-files entry, and its Tag holds the full path.
        Assert.Equal(Datei, CStr(Zuletzt.DropDownItems(0).Tag))

        ' Edited and saved with File > Save: the text reaches the file and the window is unchanged.
        Editor(F).Strings.Add("Par_2 = 7")
        ' Adding a line marks the file as modified; File > Save must clear the flag and write the
        ' text.
        Assert.True(F.DateiInfo.Geaendert)
        Haupt.FileAktionen(ADbasic6.FHauptform.eFileAction.Save)
        Assert.False(F.DateiInfo.Geaendert)
        Assert.Contains("Par_2 = 7", File.ReadAllText(Datei))

        ' Edited again and closed: the question to save comes up; Cancel keeps the window open.
        Editor(F).Strings.Add("Par_3 = 8")
        Haupt.FileAktionen(ADbasic6.FHauptform.eFileAction.Close)
        Application.DoEvents()
        ' Exactly one prompt is expected; the window still existing afterwards shows the close was
        ' cancelled.
        Assert.Equal({"ADbasic: Save changes to datei.bas ?"}, Programm.Boxen.ToArray())
        Assert.Same(F, Fenster(Datei))
        Assert.DoesNotContain("Par_3", File.ReadAllText(Datei))

        ' With the flag cleared, Close asks nothing and the window goes away.
        F.DateiInfo.Geaendert = False
        Haupt.FileAktionen(ADbasic6.FHauptform.eFileAction.Close)
        Application.DoEvents()
        Assert.Null(Fenster(Datei))
        Programm.Boxen.Clear()
    End Sub

    <Fact>
    Public Sub ZuletztGeoeffnet_NeuesteZuerst_OhneDoppelte_HoechstensZehn()
        ' A unique list name gives this test its own registry key, which the Finally deletes.
        Dim Liste As String = "Test " & Guid.NewGuid().ToString("N")
        Dim Eintrag As New ToolStripMenuItem()
        Dim Zuletzt As New ADbasic6.ClassRecentFiles(Eintrag, Liste)
        Try
            ' Twelve writes into a list of ten push out p1 and p2; rewriting p5 in upper case
            ' replaces p5 and moves it to the front with the new spelling. That gives P5, p12 down
            ' to p6, then p4 and p3.
            For i As Integer = 1 To 12
                Zuletzt.WriteValues("/daten/p" & i & ".bas")
            Next
            Zuletzt.WriteValues("/DATEN/P5.BAS")
            Dim Pfade As String() = Eintrag.DropDownItems.Cast(Of ToolStripItem).Select(Function(m) CStr(m.Tag)).ToArray()
            Assert.Equal({"/DATEN/P5.BAS", "/daten/p12.bas", "/daten/p11.bas", "/daten/p10.bas", "/daten/p9.bas", "/daten/p8.bas", "/daten/p7.bas", "/daten/p6.bas", "/daten/p4.bas", "/daten/p3.bas"}, Pfade)
            ' Entries carry the mnemonics &1 through &9 and then &0 for the tenth.
            Assert.Equal("&1 /DATEN/P5.BAS", Eintrag.DropDownItems(0).Text)
            Assert.Equal("&0 /daten/p3.bas", Eintrag.DropDownItems(9).Text)

            ' Read again by a new list (the next start), in the same order; "&" doubled in the text.
            Zuletzt.WriteValues("/daten/a&b.bas")
            Dim Wieder As New ToolStripMenuItem()
            ' A new list on the same key reads the stored order back; the Tag keeps the single
            ' "&", while the Text doubles it so it is not taken as a mnemonic.
            Call New ADbasic6.ClassRecentFiles(Wieder, Liste).ReadValues()
            Assert.Equal("&1 /daten/a&&b.bas", Wieder.DropDownItems(0).Text)
            Assert.Equal("/daten/a&b.bas", CStr(Wieder.DropDownItems(0).Tag))
            Assert.Equal("/DATEN/P5.BAS", CStr(Wieder.DropDownItems(1).Tag))
        Finally
            ' The key is deleted with throwOnMissing False, so cleanup does not fail when nothing
            ' was written.
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Recent " & Liste & " List", False)
        End Try
    End Sub

    <Fact>
    Public Sub ZuletztGeoeffnet_VerdoppeltJedesUndZeichen()
        Dim Liste As String = "Test " & Guid.NewGuid().ToString("N")
        Dim Eintrag As New ToolStripMenuItem()
        Try
            Call New ADbasic6.ClassRecentFiles(Eintrag, Liste).WriteValues("/daten/a&b/c&")
            ' Every "&" is doubled, including a trailing one.
            Assert.Equal("&1 /daten/a&&b/c&&", Eintrag.DropDownItems(0).Text)
        Finally
            Microsoft.Win32.Registry.CurrentUser.DeleteSubKey("Software\Pelrolin Meßtechnik GmbH\ADwin\Recent " & Liste & " List", False)
        End Try
    End Sub

    <Fact>
    Public Sub Dateitypen_NachEndungUndKopf()
        Dim O As String = ProjectTests.Ordner()
        ' Bestimme_Dateityp is called by reflection on a Shared member, hence the Nothing target;
        ' its result is compared through ToString.
        Dim Bestimme As MethodInfo = GetType(ADbasic6.FHauptform).Assembly.GetType("ADbasic6.ModulGlobal").GetMethod("Bestimme_Dateityp", Alle)
        Dim Typ = Function(Name As String, Inhalt As String) As String
                      Dim D As String = Path.Combine(O, Name)
                      ' Files are written in ISO-8859-1 so the "ß" of the old-format line is
                      ' stored as one byte; when Inhalt is Nothing no file is written, which
                      ' yields NichtVorhanden.
                      If Inhalt IsNot Nothing Then File.WriteAllText(D, Inhalt, Text.Encoding.GetEncoding("iso8859-1"))
                      Return Bestimme.Invoke(Nothing, New Object() {D}).ToString()
                  End Function
        Assert.Equal("NichtVorhanden", Typ("fehlt.bas", Nothing))
        ' Project files are recognised by extension alone, even when empty, and the extension's
        ' case does not matter.
        Assert.Equal("TiCoBasicProjekt", Typ("p.TBP", ""))
        Assert.Equal("ADbasicProjekt", Typ("p.abp", ""))
        ' A valid header does not help a file whose extension is wrong.
        Assert.Equal("FalscheExtension", Typ("t.txt", "'<ADbasic Header"))
        Assert.Equal("Unbekannt", Typ("leer.bas", ""))
        Assert.Equal("ADbasic", Typ("a.BAS", "'<ADbasic Header, Headerversion 001.001>" & vbCrLf))
        Assert.Equal("TiCoBasic", Typ("t.inc", "'<TiCoBasic Header, Headerversion 001.001>" & vbCrLf))
        ' Files of the old format name the process number in their second line.
        Assert.Equal("TiCoBasic", Typ("alt1.bas", "'" & vbCrLf & "' Prozeßnummer: 1 TiCo" & vbCrLf))
        Assert.Equal("ADbasic", Typ("alt2.bas", "'" & vbCrLf & "' Prozeßnummer: 1" & vbCrLf))
        ' Plain code with no header and no old-format line stays Unbekannt.
        Assert.Equal("Unbekannt", Typ("text.bas", "Dim i As Long" & vbCrLf & "Event:" & vbCrLf))
    End Sub

    <Fact>
    Public Sub Dateitypen_BleibenBeimSpeichernUndLaden()
        Dim O As String = ProjectTests.Ordner()
        Dim Datei As String = Path.Combine(O, "typ.bas")
        ' The source is expected to read back as four lines with process number 7, as the
        ' assertions below check.
        ProjectTests.Quelle(Datei, 7)
        ProjectTests.Standardinstanz(Of ADbasic6.FDatei)("FDatei").Datei_Typabhaengig_Oeffnen(Datei)
        Application.DoEvents()
        Dim F As ADbasic6.FEditorFenster = Fenster(Datei)
        Try
            ' Save As with the type chosen in the dialog; a new window reads the file back.
            For Each Paar As Object() In {New Object() {"lib.bas", ADbasic6.ClassDateiInfo.eDateityp.LIB},
                                          New Object() {"alt.bas", ADbasic6.ClassDateiInfo.eDateityp.ADbasic4},
                                          New Object() {"teil.inc", ADbasic6.ClassDateiInfo.eDateityp.INC}}
                Dim Ziel As String = Path.Combine(O, CStr(Paar(0)))
                Dim Typ As ADbasic6.ClassDateiInfo.eDateityp = CType(Paar(1), ADbasic6.ClassDateiInfo.eDateityp)
                ' The old format has its own save method; the other types go through
                ' Datei_SpeichernAls, which must return True.
                If Typ = ADbasic6.ClassDateiInfo.eDateityp.ADbasic4 Then F.Datei_SpeichernAlsADbasic4(Ziel) Else Assert.True(F.Datei_SpeichernAls(Ziel, Typ))
                ' A fresh window reads the type from the file rather than carrying it over from F.
                Dim G As New ADbasic6.FEditorFenster(False)
                Try
                    G.Datei_Laden(Ziel, False, True)
                    Assert.Equal(Typ, G.DateiInfo.DateiTyp)
                    Assert.Equal(4, CInt(Editor(G).Lines.Count))
                    Assert.Equal("  Par_1 = i", CStr(Editor(G).Lines(3)))
                    ' Only a process file keeps the process settings (a library and an include have none).
                    If Typ = ADbasic6.ClassDateiInfo.eDateityp.ADbasic4 Then Assert.Equal(7, G.DateiInfo.Processnumber)
                Finally
                    ' The window's file watcher is torn down before the window is disposed.
                    G.Filewatcher_Zerstoeren()
                    G.Dispose()
                End Try
            Next
        Finally
            ' The modified flag is cleared so that Close does not prompt.
            F.DateiInfo.Geaendert = False
            F.Close()
            Application.DoEvents()
        End Try
    End Sub

    <Fact>
    Public Sub AltesFormat_BehaeltAusgeschalteteOptimierung()
        Dim O As String = ProjectTests.Ordner()
        Dim Datei As String = Path.Combine(O, "opt.bas")
        Dim Ziel As String = Path.Combine(O, "opt_alt.bas")
        ProjectTests.Quelle(Datei, 3)
        Dim F As New ADbasic6.FEditorFenster(False)
        Dim G As New ADbasic6.FEditorFenster(False)
        Try
            ' Optimization switched off while the level stays 1, saved in the old format and read back.
            F.Datei_Laden(Datei, False, True)
            ' Only Optimize is switched off, and the old format must keep that on the way back in.
            F.DateiInfo.Optimize = False
            F.Datei_SpeichernAlsADbasic4(Ziel)
            G.Datei_Laden(Ziel, False, True)
            Assert.Equal(ADbasic6.ClassDateiInfo.eDateityp.ADbasic4, G.DateiInfo.DateiTyp)
            Assert.False(G.DateiInfo.Optimize)
        Finally
            F.Filewatcher_Zerstoeren()
            F.Dispose()
            G.Filewatcher_Zerstoeren()
            G.Dispose()
        End Try
    End Sub
End Class
