Imports System.Globalization

''' <summary>
''' The rules the Build and Debug jobs rest on: reading the compiler's message lines for the error
''' list, compiler switches written in the source's first comment lines, and how the Par/FPar
''' window formats the device's values.
''' </summary>
<Collection("IDE")>
Public Class BuildRulesTests
    Implements IDisposable

    Private ReadOnly B As Bedienung

    Public Sub New(ByVal P As Programmstart)
        B = New Bedienung(P)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

    <Fact>
    Public Sub ErrorLines_GiveKindTextFileAndLine_InEnglishAndGerman()
        Dim Liste As New ADbasic6.ClassInfoZeilen
        Liste.add("Error: No: 4 'If' needs 'Then' line: If a > 1 file: /q/prog.bas line no.: 12", False)
        Liste.add("Warnung: Nr.: 7 Variable unbenutzt Zeile: Dim x Datei: C:\src\teil.inc Zeilennr.: 3", True)
        Liste.add("Fehler: Datei nicht gefunden Datei: C:\src\fehlt.inc", False)
        Liste.add("Compile: /q/prog.bas", False)

        Dim Z As List(Of ADbasic6.ClassInfoZeile) = Liste.Zeilen
        Assert.Equal(ADbasic6.ClassInfoZeile.eZeilenTyp.Fehler, Z(0).ZeilenTyp)
        Assert.Equal("Error: No: 4 'If' needs 'Then'", Z(0).Beschreibung)
        Assert.Equal("prog.bas", Z(0).Dateiname)
        Assert.Equal(12, Z(0).Zeilennummer)
        Assert.Equal(ADbasic6.ClassInfoZeile.eZeilenTyp.Warnung, Z(1).ZeilenTyp)
        Assert.Equal("    Warnung: Nr.: 7 Variable unbenutzt", Z(1).Beschreibung)
        Assert.Equal(3, Z(1).Zeilennummer)
        ' Without line information the row still names the file, with no line.
        Assert.Equal(ADbasic6.ClassInfoZeile.eZeilenTyp.Fehler, Z(2).ZeilenTyp)
        Assert.True(Z(2).Zeilennummer <= 0)
        Assert.Equal(ADbasic6.ClassInfoZeile.eZeilenTyp.Text, Z(3).ZeilenTyp)
        Assert.True(Liste.Fehler_vorhanden())

        ' The error list's own reading of a line (used for include paths).
        Dim Ausgabe As ADbasic6.UCOutputFenster = B.Ausgabe
        Assert.Equal(12, Ausgabe.FehlerzeilenNummer("Error: No: 4 x line: y file: /q/prog.bas line no.: 12"))
        Assert.Equal("./lib/teil.inc", Ausgabe.FehlerzeilenDatei("Error: No: 4 x line: y file: ./lib/teil.inc line no.: 12"))
        Assert.Equal("C:\src\teil.inc", Ausgabe.FehlerzeilenDatei("Warnung: Nr.: 7 x Zeile: y Datei: C:\src\teil.inc Zeilennr.: 3"))
        Assert.Equal(0, Ausgabe.FehlerzeilenNummer("Error: No: 4 x line: y file: /q/prog.bas line no.: 12 (x)"))
        Assert.Equal("", Ausgabe.FehlerzeilenDatei("Compile: /q/prog.bas"))
    End Sub

    <Fact>
    Public Sub SourceCommentSwitches_OverrideTheFileSettings_AndBadEntriesStop()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("Schalter.bas", 1, 1000,
            "'<#T9 Processnumber = 3, Priority = Lo-2, DebugMode = Yes, Eventsource = None>",
            "'<#T11 Processnumber = 7>",
            "'<#T9 Version = 2, Optimize = 2, ExtOutput = No>",
            "Event:", "  Par_1 = 1")
        Dim Compiler As ADbasic6.FCompiler = B.Standardinstanz(Of ADbasic6.FCompiler)("FCompiler")

        Dim T9 As ADbasic6.FCompiler.EditorCompilerOptionen = Compiler.EditorCompilerOptionen_suchen(Fenster, "9")

        Assert.Equal("/PN3 ", T9.Processnumber)
        Assert.Equal("/PL-2 ", T9.Priority)
        Assert.Equal("/D ", T9.DebugMode)
        Assert.Equal("/EN ", T9.EventSource)
        ' An unknown entry ends its line: Version before it is taken, ExtOutput after it is not.
        Assert.Equal("/V2 ", T9.Version)
        Assert.Equal("", T9.ExtOutput)
        ' Lines for another processor are not read.
        Assert.Equal("/PN7 ", Compiler.EditorCompilerOptionen_suchen(Fenster, "11").Processnumber)

        ' Compile passes them on instead of the header's process number and priority.
        B.Booten()
        B.Haupt.BuildAktionen(ADbasic6.FHauptform.eBuildAction.Compile)
        Dim Aufruf As String = CType(Bedienung.Wert(B.Haupt, "TBParameter"), ToolStripItem).Text
        Assert.Contains("/PN3 ", Aufruf)
        Assert.DoesNotContain("/PN1 ", Aufruf)
        Assert.Contains("/PL-2 ", Aufruf)
    End Sub

    <Fact>
    Public Sub FParValues_ShowSevenOrFifteenSignificantDigits()
        Dim Kultur As CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Try
            Dim Daten As New ADbasic6.ClassADwinTimer.ClassADwinDaten
            Dim Zeige = Function(Wert As Double, Lang As Boolean) As String
                            Daten.FParameterDouble(1) = Wert
                            Return If(Lang, Daten.FPar_Darstellung_Double_15Stellen(1), Daten.FPar_Darstellung_Double_7Stellen(1))
                        End Function
            Assert.Equal("123.4000", Zeige(123.4, False))
            Assert.Equal("0.05000000", Zeige(0.05, False))
            Assert.Equal("0.0000000", Zeige(0, False))
            Assert.Equal("1.234568E+007", Zeige(12345678, False))
            Assert.Equal("#INF", Zeige(Double.PositiveInfinity, False))
            Assert.Equal("#NAN", Zeige(Double.NaN, False))
            Assert.Equal("123.400000000000", Zeige(123.4, True))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Kultur
        End Try
    End Sub

End Class
