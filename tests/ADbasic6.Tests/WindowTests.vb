Imports System.Drawing
Imports System.IO
Imports System.Reflection

''' <summary>
''' The Window jobs on the main form as FHauptform joins them: cascade, tile, the switcher of
''' Ctrl+Tab, close all; and the layout of the docked tool windows (ClassUcDockManager): restore
''' the default layout, and the layout kept over a restart in the registry.
''' </summary>
<Collection("IDE")>
Public Class WindowTests
    Implements IDisposable

    Private Const Alle As BindingFlags = BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly Programm As Programmstart
    Private ReadOnly Haupt As ADbasic6.FHauptform

    Public Sub New(ByVal Programm As Programmstart)
        Me.Programm = Programm
        Haupt = Programm.Haupt
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ProjectTests.Editor_lassen(Haupt)
    End Sub

    Private Function Sichtbare() As ADbasic6.FEditorFenster()
        Return Haupt.MdiChildren.OfType(Of ADbasic6.FEditorFenster).Where(Function(f) f.Visible AndAlso Not f.IsDisposed).ToArray()
    End Function

    <Fact>
    Public Sub Ueberlappend_Nebeneinander_Wechseln_AlleSchliessen()
        Dim O As String = ProjectTests.Ordner()
        Dim FDatei As ADbasic6.FDatei = ProjectTests.Standardinstanz(Of ADbasic6.FDatei)("FDatei")
        Dim Fenster As New List(Of ADbasic6.FEditorFenster)
        For Each Name As String In {"a.bas", "b.bas", "c.bas"}
            ProjectTests.Quelle(Path.Combine(O, Name), 1)
            FDatei.Datei_Typabhaengig_Oeffnen(Path.Combine(O, Name))
            Application.DoEvents()
            Fenster.Add(ProjectTests.Fenster(Haupt, Path.Combine(O, Name)))
        Next
        Programm.Boxen.Clear()

        Haupt.WindowAktionen(ADbasic6.FHauptform.eWindowAction.Cascade)
        Application.DoEvents()
        Assert.Equal(3, Fenster.Select(Function(f) f.Location).Distinct().Count())
        Assert.True(Fenster(1).Left > Fenster(0).Left AndAlso Fenster(1).Top > Fenster(0).Top)

        Haupt.WindowAktionen(ADbasic6.FHauptform.eWindowAction.TileVertical)
        Application.DoEvents()
        Assert.Single(Fenster.Select(Function(f) f.Top).Distinct())
        Assert.Equal(3, Fenster.Select(Function(f) f.Left).Distinct().Count())

        Haupt.WindowAktionen(ADbasic6.FHauptform.eWindowAction.TileHorizontal)
        Application.DoEvents()
        Assert.Single(Fenster.Select(Function(f) f.Left).Distinct())
        Assert.Equal(3, Fenster.Select(Function(f) f.Top).Distinct().Count())

        ' Ctrl+Tab: the switcher lists the windows last used first and, let go, brings up the one
        ' used before the current one.
        Fenster(0).Activate() : Application.DoEvents()
        Fenster(2).Activate() : Application.DoEvents()
        Dim Taste As Object() = {New Message(), Keys.Control Or Keys.Tab}
        Assert.True(CBool(GetType(ADbasic6.FHauptform).GetMethod("ProcessCmdKey", Alle).Invoke(Haupt, Taste)))
        Application.DoEvents()
        Assert.Same(Fenster(0), Haupt.ActiveMdiChild)
        Assert.StartsWith("Active files", Assert.Single(Programm.Boxen))
        Programm.Boxen.Clear()

        ' Close All closes every window (a modified one of another test would ask and stay).
        Haupt.WindowAktionen(ADbasic6.FHauptform.eWindowAction.CloseAll)
        Application.DoEvents()
        Assert.All(Sichtbare(), Sub(f) Assert.True(f.DateiInfo.Geaendert))
        Assert.All(Fenster, Sub(f) Assert.True(f.IsDisposed))
    End Sub

    <Fact>
    Public Sub Standardlayout_UndGespeichertesLayout()
        Dim Dock As ADbasic6.ClassUcDockManager = ProjectTests.Feld(Of ADbasic6.ClassUcDockManager)(Haupt, "classUcDockManager")
        Dim FPar As ADbasic6.FrmMuster = ProjectTests.Standardinstanz(Of ADbasic6.FrmMuster)("FPar")
        Dim FProject As ADbasic6.FrmMuster = ProjectTests.Standardinstanz(Of ADbasic6.FrmMuster)("FProject")
        Dim Oben As Func(Of ADbasic6.FrmMuster, Boolean) = Function(f) Not ProjectTests.Feld(Of ToolStripMenuItem)(f, "TsmiEindockenOben").Enabled
        Dim Standard As ToolStripMenuItem = ProjectTests.Feld(Of ToolStripMenuItem)(Haupt, "RestoreDefaultLayoutToolStripMenuItem")
        Try
            ' The parameter window docked above from its own menu, the standard toolbar hidden.
            ProjectTests.Feld(Of ToolStripMenuItem)(FPar, "TsmiEindockenOben").PerformClick()
            ProjectTests.Feld(Of ToolStripMenuItem)(Haupt, "MenuItemStandardToolbar").PerformClick()
            Assert.True(Oben(FPar))
            Assert.False(ProjectTests.Feld(Of Control)(Haupt, "ToolStripStandard").Visible)

            ' Kept in the registry and read back at the next start.
            Dock.SaveLayoutToRegistry()
            Standard.PerformClick()
            Assert.False(Oben(FPar))
            Assert.True(Oben(FProject))
            Assert.True(ProjectTests.Feld(Of Control)(Haupt, "ToolStripStandard").Visible)
            Assert.True(Dock.LoadLayoutFromRegistry())
            Assert.True(Oben(FPar))
            Assert.False(ProjectTests.Feld(Of ToolStripMenuItem)(Haupt, "MenuItemStandardToolbar").Checked)
        Finally
            Standard.PerformClick()
            Dock.SaveLayoutToRegistry()
        End Try
        Assert.False(Oben(FPar))
        Assert.True(ProjectTests.Feld(Of ToolStripMenuItem)(Haupt, "MenuItemStandardToolbar").Checked)
    End Sub
End Class
