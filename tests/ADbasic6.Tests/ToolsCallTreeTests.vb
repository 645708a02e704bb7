''' <summary>
''' Debug › Create Call tree Info File as FHauptform joins it: the compiler stand-in writes the call
''' tree file beside the source and FCallTree shows it.
''' </summary>
<Collection("IDE")>
Public Class ToolsCallTreeTests
    Implements IDisposable

    Private ReadOnly B As Bedienung

    Public Sub New(ByVal P As Programmstart)
        B = New Bedienung(P)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        B.Dispose()
    End Sub

    <Fact>
    Public Sub Aufrufbaum_Erstellen_ZeigtSectionsUndAufrufe()
        B.Oeffnen("Baum.bas", 1, 1000,
            "Function Doppelt(x) As Long", "  Doppelt = x * 2", "EndFunction",
            "Sub Zuruecksetzen()", "  Par_2 = Doppelt(0)", "EndSub",
            "Init:", "  Par_1 = 0",
            "Event:", "  Zuruecksetzen()", "  Par_1 = Doppelt(Par_1) ' Zuruecksetzen")

        B.Haupt.DebugAktionen(ADbasic6.FHauptform.eDebugAction.CreateCallTreeInfoFile)

        Assert.True(IO.File.Exists(IO.Path.Combine(B.Ordner, "Baum.T9T.CallTree")), String.Join(" | ", B.Ausgabezeilen()))
        Dim Baum As ADbasic6.FCallTree = CType(Bedienung.Wert(B.Haupt, "FormCallTree"), ADbasic6.FCallTree)
        Try
            Assert.True(Baum.Visible)
            ' Init calls nothing and is left out; Event holds the Sub (with the Function it calls)
            ' and the Function, each at the line of its call.
            Dim Sections As TreeNodeCollection = CType(Bedienung.Wert(Baum, "TV"), TreeView).Nodes
            Dim Ereignis As TreeNode = Assert.Single(Sections.Cast(Of TreeNode))
            Assert.StartsWith("Event:", Ereignis.Text)
            Dim Aufrufe As ADbasic6.FCallTree.myTreeNode() = Ereignis.Nodes.Cast(Of ADbasic6.FCallTree.myTreeNode).ToArray()
            Assert.Equal({"zuruecksetzen", "doppelt"}, Aufrufe.Select(Function(k) k.Text.ToLower()))
            Assert.Equal(ADbasic6.FCallTree.cEintrag.eTyp.tSub, Aufrufe(0).Eintrag.Typ)
            Assert.Equal({10, 11}, Aufrufe.Select(Function(k) k.Eintrag.Zeile))
            Dim Innen As ADbasic6.FCallTree.myTreeNode = Assert.Single(Aufrufe(0).Nodes.Cast(Of ADbasic6.FCallTree.myTreeNode))
            Assert.Equal(ADbasic6.FCallTree.cEintrag.eTyp.tFunction, Innen.Eintrag.Typ)
            Assert.Equal(5, Innen.Eintrag.Zeile)
        Finally
            Baum.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Aufrufbaum_ZeileOhneCodegroesse_WirdGeladen()
        Dim Fenster As ADbasic6.FEditorFenster = B.Oeffnen("Kurz.bas", 1, 1000, "Event:", "  Par_1 = 0")
        ' A routine row with six fields: no code size and no source fields.
        Dim Datei As String = IO.Path.Combine(B.Ordner, "Kurz.T9T.CallTree")
        IO.File.WriteAllLines(Datei, {"0;S;EVENT;DM_LOCAL;;x", "1;MS;zuruecksetzen;10;" & Fenster.DateiInfo.DateiNameMitPfad() & ";0"})
        Dim Baum As ADbasic6.FCallTree = CType(Bedienung.Wert(B.Haupt, "FormCallTree"), ADbasic6.FCallTree)
        Try
            Baum.Anzeigen(B.Haupt, Datei, Fenster.Parser)
            Dim Ereignis As TreeNode = Assert.Single(CType(Bedienung.Wert(Baum, "TV"), TreeView).Nodes.Cast(Of TreeNode))
            Dim Aufruf As ADbasic6.FCallTree.myTreeNode = Assert.Single(Ereignis.Nodes.Cast(Of ADbasic6.FCallTree.myTreeNode))
            Assert.Equal(10, Aufruf.Eintrag.Zeile)
        Finally
            Baum.Close()
        End Try
    End Sub

End Class
