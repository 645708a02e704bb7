''' <summary>
''' The IDE's start: the main form, made as My.MyApplication makes it and shown, has its menus and
''' toolbars built and an empty editor window open, with no error box on the way.
''' </summary>
<Collection("IDE")>
Public Class StartTests

    Private ReadOnly Programm As Programmstart

    Public Sub New(ByVal Programm As Programmstart)
        Me.Programm = Programm
    End Sub

    <Fact>
    Public Sub MainForm_ShowsMenusAndToolbars()
        Dim Haupt As ADbasic6.FHauptform = Programm.Haupt

        Assert.Empty(Programm.StartBoxen)
        Assert.True(Haupt.IsMdiContainer)
        Dim Menue As MenuStrip = Haupt.MainMenuStrip
        Assert.NotNull(Menue)
        Dim Titel As List(Of String) = Menue.Items.Cast(Of ToolStripItem).Select(Function(m) If(m.Text, "").Replace("&", "")).ToList()
        Assert.Contains("File", Titel)
        Assert.Contains("Help", Titel)
        Dim Datei As ToolStripMenuItem = Menue.Items.OfType(Of ToolStripMenuItem).First(Function(m) If(m.Text, "").Replace("&", "") = "File")
        Assert.True(Datei.DropDownItems.Count > 5)

        Dim Leisten As List(Of ToolStrip) = Alle(Of ToolStrip)(Haupt).Where(Function(t) Not TypeOf t Is MenuStrip AndAlso Not TypeOf t Is StatusStrip).ToList()
        Assert.Contains(Leisten, Function(t) t.Name = "ToolStripStandard" AndAlso t.Visible AndAlso t.Items.Count > 3)
        Assert.Contains(Leisten, Function(t) t.Name = "ToolStripEditor" AndAlso t.Visible AndAlso t.Items.Count > 3)
        Assert.NotEmpty(Alle(Of StatusStrip)(Haupt))
        ' The start with no file opens an empty editor window.
        Assert.Contains(Haupt.MdiChildren, Function(f) TypeOf f Is ADbasic6.FEditorFenster)
    End Sub

    Private Shared Function Alle(Of T As Control)(ByVal C As Control) As List(Of T)
        Dim Liste As New List(Of T)
        For Each K As Control In C.Controls
            If TypeOf K Is T Then Liste.Add(CType(K, T))
            Liste.AddRange(Alle(Of T)(K))
        Next
        Return Liste
    End Function
End Class
