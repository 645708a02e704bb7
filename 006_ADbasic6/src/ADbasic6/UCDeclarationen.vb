' Builds a tabbed declarations browser for the active editor window, with one ListView per parsed
' include file and a final "All" tab. Rebuilds clear every tab, then refill them from the parser's
' structure lists. Each tab is kept in the same order as the ListViews list, which the "All" merge
' relies on. Clicking a column sorts with the nested comparer, and the optional groups are rebuilt
' around each sort. A double-click raises JumpToLine with a file and line number, and a drag
' starts a drag-and-drop carrying a file string.
Option Explicit On
Option Strict On


Imports QWhaleEditor
Imports ADbasic6.ModulExtensions


Namespace ADbasic6
Public Class UCDeclarationen

    ''' <summary>
    ''' Parallel to TC.TabPages: entry i is the list view docked on tab i, because NeuesListView
    ''' adds one tab and one list view together and Loeschen clears both.
    ''' </summary>
    Private ListViews As New List(Of ListView)
    Public Event JumpToLine(ByVal Datei As String, ByVal ZeilenNr As Integer)

    ''' <summary>
    ''' Creates a tab holding a details-view list with five columns, or six when Dateispalte is set,
    ''' registers it in ListViews and returns it for the caller to fill.
    ''' </summary>
    Public Function NeuesListView(ByVal Name As String, Optional ByVal imageNr As Integer = 3, Optional ByVal Dateispalte As Boolean = False) As ListView
        Dim TN As New TabPage(Name)
        TC.TabPages.Add(TN)
        TN.ImageIndex = imageNr

        Dim LV As New ListView
        LV.MultiSelect = False
        AddHandler LV.ItemDrag, AddressOf LV_ItemDrag
        AddHandler LV.DoubleClick, AddressOf LV_DoubleClick

        LV.Parent = TN
        LV.Dock = DockStyle.Fill
        LV.View = View.Details
        LV.SmallImageList = Me.ImageList

        LV.Columns.Add("Type", 30, HorizontalAlignment.Left)
        LV.Columns.Add("Name", 150, HorizontalAlignment.Left)
        LV.Columns.Add("Declaration", 200, HorizontalAlignment.Left)
        LV.Columns.Add("Line No.", 65, HorizontalAlignment.Right)
        LV.Columns.Add("Description", 200, HorizontalAlignment.Left)
        If Dateispalte Then
            LV.Columns.Add("File", 100, HorizontalAlignment.Left)
            ' The File column is shown before Description, although its data is the sixth subitem.
            LV.Columns(5).DisplayIndex = 4 ' anstelle des letzten Kommentars
        End If

        ListViewSpalten_an_DPI_anpassen(LV)

        ListViews.Add(LV)
        ' Built-in sorting stays off; ordering comes only from the ListViewItemSorter set in
        ' Sortieren.
        LV.Sorting = SortOrder.None
        Groups_eintragen(LV, False)

        AddHandler LV.ColumnClick, AddressOf ColumnClick
        LV.FullRowSelect = True

        Return LV
    End Function
    ''' <summary>
    ''' Always clears the groups first, so repeated calls never duplicate them. Each item's Tag must
    ''' convert to an index from 0 to 6 in the group order below.
    ''' </summary>
    Private Sub Groups_eintragen(ByVal LV As ListView, ByVal NurLoeschen As Boolean)
        LV.Groups.Clear()
        If Not NurLoeschen AndAlso TSShowGroups.Checked Then
            LV.Groups.Add(New ListViewGroup("Function"))
            LV.Groups.Add(New ListViewGroup("Sub"))
            LV.Groups.Add(New ListViewGroup("Dim"))
            LV.Groups.Add(New ListViewGroup("Define"))
            LV.Groups.Add(New ListViewGroup("LIB Function"))
            LV.Groups.Add(New ListViewGroup("LIB Sub"))
            LV.Groups.Add(New ListViewGroup("Label"))
            For Each LI As ListViewItem In LV.Items
                LI.Group = LV.Groups(CInt(LI.Tag))
            Next
        End If
    End Sub
    ''' <summary>
    ''' A right-aligned column gets at least 60 pixels, and any other column at least its header
    ''' width; then the content width is used if larger. For example, a header needing 80 pixels
    ''' over content needing 50 gives 80.
    ''' </summary>
    Public Sub SpaltenAusrichten(ByVal LV As ListView)
        For Each CH As ColumnHeader In LV.Columns
            Dim ColWidth As Integer
            If CH.TextAlign = HorizontalAlignment.Right Then
                ColWidth = 60
            Else
                CH.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
                ColWidth = CH.Width
            End If
            CH.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
            CH.Width = Math.Max(CH.Width, ColWidth)
        Next
    End Sub
    ''' <summary>
    ''' Tab names come from the file name: an empty name becomes "System", and names starting with
    ''' "#" are skipped before any tab is made, so tabs and ListViews stay aligned.
    ''' </summary>
    Public Sub TreeFuellen(ByVal Parser As AdwinParser)
        For Each ListStruk As ClassStruktur In Parser.IncludeStrukturListe

            Dim Dateiname As String = IO.Path.GetFileName(ListStruk.Filename)
            If Dateiname = "" Then Dateiname = "System"
            If Dateiname.StartsWith("#") Then Continue For ' Symbol ist keine Datei!
            Dim neueListView = NeuesListView(Dateiname)
            ListStruk.InListViewEintragen(neueListView, FProcessOptions.blnADwinSuper)
            SpaltenAusrichten(neueListView)
            Sortieren(neueListView, 1)
        Next

        Dim LVall As ListView = NeuesListView("All", 4, True)

        ' Stops at Count - 2 because the "All" list is the last entry. Index i also selects tab i,
        ' whose text becomes the File subitem.
        For i = 0 To ListViews.Count - 2
            For Each LI As ListViewItem In ListViews.Item(i).Items
                Dim newLI As ListViewItem = DirectCast(LI.Clone, ListViewItem)
                newLI.SubItems.Add(TC.TabPages.Item(i).Text)
                LVall.Items.Add(newLI)
            Next
        Next
        SpaltenAusrichten(LVall)
        Sortieren(LVall, 1)
    End Sub

    Private Sub Loeschen()
        For Each LV As ListView In ListViews
            LV.Clear()
            LV.Dispose()
        Next

        ListViews.Clear()
        ' Tab pages are disposed from the end so that removals do not shift the indices still to
        ' be visited.
        For i As Integer = TC.TabPages.Count - 1 To 0 Step -1
            TC.TabPages(i).Dispose()
        Next
        TC.TabPages.Clear()
    End Sub

    Private Sub doUpdate()
        ' The tab control is hidden during the rebuild; Finally shows it again even if filling
        ' throws.
        TC.Visible = False
        Try
            Dim aktuelleTabPage As String = ""
            If TC.SelectedTab IsNot Nothing Then aktuelleTabPage = TC.SelectedTab.Text

            Loeschen()

            ' With no active MDI child, the tabs stay empty after Loeschen.
            If (FHauptform.ActiveMdiChild Is Nothing) = False Then
                Dim TT As FEditorFenster = FHauptform.ActiveMdiEditorFenster
                TreeFuellen(TT.Parser)
                Me.Text = "Declarations - [" & TT.DateiInfo.Dateiname & "]"
            End If

            ' die vorher gewählte tabpage wieder anwählen
            For Each tp As TabPage In TC.TabPages
                If tp.Text = aktuelleTabPage Then
                    TC.SelectedTab = tp
                    Exit For
                End If
            Next
        Finally
            TC.Visible = True
        End Try
    End Sub

    Private Sub BUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        doUpdate()
    End Sub

    ''' <summary>
    ''' For column 0, groups are built before sorting and left as they are. For any other column,
    ''' groups are cleared, the sorter is set (which sorts the items), and then the groups are
    ''' rebuilt.
    ''' </summary>
    Private Sub Sortieren(ByVal LV As ListView, ByVal Col As Integer)
        Groups_eintragen(LV, Col > 0) ' bei sortierung nach Type die Groups löschen (es gibt keine NAme für die vorhandene Groups! sonst hat man mehrere gelichnamige)
        LV.ListViewItemSorter = New ListViewItemComparer(Col)
        If Col > 0 Then Groups_eintragen(LV, False) ' nach sortierung wieder die gruppen anzeigen
    End Sub
    Private Sub ColumnClick(ByVal o As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        Sortieren(DirectCast(o, ListView), e.Column)
    End Sub


    Private Sub CBShowGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        For Each LV As ListView In ListViews
            Me.Groups_eintragen(LV, False)
        Next
    End Sub

    Private Sub FShowDeclarations_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131220)
    End Sub

    Private Sub LV_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        Try
            Dim LV As ListView = DirectCast(sender, ListView)
            If LV.SelectedItems.Count = 0 Then Exit Sub

            Dim LI As ListViewItem = LV.SelectedItems.Item(0)
            If LI.SubItems.Count = 0 Then Exit Sub

            ' The drag data is the Tag of subitem 1, while a double-click uses the Tag of subitem
            ' 0.
            Dim Datei = CStr(LI.SubItems.Item(1).Tag)
            If (FHauptform.ActiveMdiChild Is Nothing) Then Exit Sub

            Dim ED As FEditorFenster = FHauptform.ActiveMdiEditorFenster()

            LV.DoDragDrop(Datei, DragDropEffects.Move)
        Catch ex As Exception
        End Try
    End Sub

    Public Sub New()
        InitializeComponent()
        ' The groups button is shown only when the OS version is at least 5.1.
        TSShowGroups.Visible = Environment.OSVersion.Version >= New Version(5, 1)
        ' Removes designer tab pages, so tab indices start aligned with the empty ListViews list.
        TC.TabPages.Clear()
    End Sub

#Region "Others"
    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSUpdate.Click
        doUpdate()
    End Sub

    Private Sub ToolStripButton2_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSShowGroups.CheckedChanged
        ' Rebuilds or clears the groups on every list; with the button unchecked, Groups_eintragen
        ' only clears them.
        For Each LV As ListView In ListViews
            Me.Groups_eintragen(LV, False)
        Next
    End Sub
#End Region

    Private Sub LV_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim LV As ListView = DirectCast(sender, ListView)
        If LV.SelectedItems.Count > 0 Then
            Dim LI As ListViewItem = LV.SelectedItems.Item(0)
            Dim Datei As String = CStr(LI.SubItems.Item(0).Tag)

            Dim Zeilen As Integer
            ' Items whose Line No. text is not an integer raise no event.
            If Integer.TryParse(LI.SubItems(3).Text, Zeilen) Then
                ' A library path is redirected to its source file, for example "Util.LIB" becomes
                ' "Util.Bas".
                If IO.Path.GetExtension(Datei).ToUpper = ".LIB" Then
                    Datei = IO.Path.ChangeExtension(Datei, ".Bas")
                End If
                RaiseEvent JumpToLine(Datei, Zeilen)
            End If
        End If
    End Sub

#Region "  ItemComparer"
    Public Class ListViewItemComparer
        Implements IComparer
        ''' <summary>
        ''' The subitem index to compare by; the parameterless constructor uses 0.
        ''' </summary>
        Private col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            If x Is Nothing Or y Is Nothing Then Return 0
            Dim x1 As String = DirectCast(x, ListViewItem).SubItems(col).Text
            Dim y1 As String = DirectCast(y, ListViewItem).SubItems(col).Text

            Dim Ergebnis As Integer
            Select Case col
                Case 0
                    ' Column 0 compares by image index and puts higher indices first.
                    Ergebnis = DirectCast(y, ListViewItem).ImageIndex - DirectCast(x, ListViewItem).ImageIndex
                Case 3 ' Line
                    Try
                        Dim i3 As Integer
                        ' A line number that is not an integer counts as Integer.MaxValue, so such
                        ' rows sort after numbered ones; for example "12" against "" gives 12 -
                        ' MaxValue, which is negative.
                        If Integer.TryParse(x1, i3) = False Then
                            i3 = Integer.MaxValue
                        End If
                        Dim i4 As Integer
                        If Integer.TryParse(y1, i4) = False Then
                            i4 = Integer.MaxValue
                        End If
                        Ergebnis = i3 - i4
                    Catch ex As Exception
                        Ergebnis = 0
                    End Try
                Case Else
                    ' All other columns use culture-sensitive string comparison of the subitem
                    ' text.
                    Ergebnis = String.Compare(x1, y1)
            End Select
            Return Ergebnis
        End Function
    End Class
#End Region

End Class
End Namespace
