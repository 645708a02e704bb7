' Builds a browser of the declarations found by the parser of the active editor window. Each
' include structure gets a tab whose ListView the structure fills itself, and a final "All" tab
' merges clones of every item with an extra file column. doUpdate tears everything down with
' Loeschen and rebuilds it through TreeFuellen, which relies on NeuesListView adding each tab and
' its list at the same index in TC.TabPages and ListViews. Column clicks re-sort through
' ListViewItemComparer, and dragging an item passes its name cell's Tag to drag and drop.
Namespace ADbasic5
Public Class FShowDeclarations
    ''' <summary>
    ''' Compares two ListViewItems by one column: column 0 by icon, column 3 as integers, all others
    ''' as strings.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer
        Private col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub
        ''' <summary>
        ''' Both texts are read before any branch, so the column index must exist in both items. For
        ''' the line column, "9" against "12" gives -3, so 9 sorts first where a string comparison
        ''' would put "12" first.
        ''' </summary>
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            If x Is Nothing Or y Is Nothing Then
                Return 0
            End If

            Dim tempx As String
            Dim tempy As String
            Dim i1 As Int32
            Dim i2 As Int32
            Dim iDivRes As Integer

            'Get the displayed value for the column key.
            tempx = CType(x, ListViewItem).SubItems(col).Text
            tempy = CType(y, ListViewItem).SubItems(col).Text

            'die Sortierung für Icons
            If col = 0 Then
                ' Sorts by image index, highest first: x with 2 and y with 5 gives 3, so y comes
                ' first.
                Return CType(y, ListViewItem).ImageIndex - CType(x, ListViewItem).ImageIndex
            End If

            If col = 3 Then 'Zeilennummer
                ' An empty line number, or text that does not parse as Int32, counts as equal
                ' instead of stopping the sort.
                If tempx = "" Or tempy = "" Then Return 0
                Try
                    i1 = Int32.Parse(tempx)
                    i2 = Int32.Parse(tempy)
                    iDivRes = i1 - i2
                Catch
                    iDivRes = 0
                End Try
                Return iDivRes
            End If

            Return String.Compare(tempx, tempy)
        End Function
    End Class

    ''' <summary>
    ''' The tab goes into TC and the list into ListViews in the same call, which keeps their indices
    ''' aligned. Dateispalte adds a fifth "File" column, used only by the "All" list.
    ''' </summary>
    Public Function NeuesListView(ByVal Name As String, Optional ByVal imageNr As Integer = 3, Optional ByVal Dateispalte As Boolean = False) As ListView
        'Neues TabPage erstellen
        Dim TP As New TabPage(Name)
        TC.TabPages.Add(TP)
        TP.ImageIndex = imageNr

        'Neues ListView erstellen
        Dim LV As New ListView
        LV.MultiSelect = False
        'Mit dem Draggen anfangen.
        AddHandler LV.ItemDrag, AddressOf LV_ItemDrag

        'ListView konfigurieren
        LV.Parent = TP
        LV.Dock = DockStyle.Fill
        LV.View = View.Details
        LV.SmallImageList = ImageList
        LV.Columns.Add("Type", 30, HorizontalAlignment.Left)
        LV.Columns.Add("Name", 150, HorizontalAlignment.Left)
        LV.Columns.Add("Declaration", 200, HorizontalAlignment.Left)
        LV.Columns.Add("Line", 50, HorizontalAlignment.Right)
        If Dateispalte Then LV.Columns.Add("File", 100, HorizontalAlignment.Left)

        ListViews.Add(LV)
        LV.Sorting = SortOrder.None

        Groups_eintragen(LV, False)

        'Sortierbarmachen.
        AddHandler LV.ColumnClick, AddressOf ColumnClick
        LV.FullRowSelect = True

        Return LV
    End Function

    Dim ListViews As New List(Of ListView)
    ''' <summary>
    ''' Always clears the groups; only when NurLoeschen is False and the checkbox is checked are the
    ''' six groups re-added and every item reassigned. Each item's Tag must be an integer 0 to 5 in
    ''' the order added here, e.g. Tag 2 puts the item into "Dim".
    ''' </summary>
    Private Sub Groups_eintragen(ByVal LV As ListView, ByVal NurLoeschen As Boolean)
        LV.Groups.Clear()
        If NurLoeschen Then Exit Sub
        If Not CBShowGroups.Checked Then Exit Sub

        LV.Groups.Add(New ListViewGroup("Function"))
        LV.Groups.Add(New ListViewGroup("Sub"))
        LV.Groups.Add(New ListViewGroup("Dim"))
        LV.Groups.Add(New ListViewGroup("Define"))
        LV.Groups.Add(New ListViewGroup("LIB Function"))
        LV.Groups.Add(New ListViewGroup("LIB Sub"))
        For Each LVI As ListViewItem In LV.Items
            LVI.Group = LV.Groups(CType(LVI.Tag, Integer))
        Next
    End Sub

    Sub SpaltenAusrichten(ByVal LV As ListView)
        For Each Spa As ColumnHeader In LV.Columns
            'zuerst mal die Größe der Spalten an den Header anpassen
            Spa.AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            Dim BreiteHeader As Integer
            ' Keeps the larger of the two widths, e.g. header 60 and content 40 gives 60, so
            ' neither the header nor the longest entry is cut off.
            BreiteHeader = Spa.Width 'Breite merken

            'Und nun an den Inhalt:
            Spa.AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)

            'Und entweder die Breite des Header oder die des Inhalts nehmen:
            Spa.Width = Math.Max(Spa.Width, BreiteHeader)
        Next
    End Sub

    Public Sub TreeFuellen(ByVal Parser As AlreVia.AdwinParser)
        'Includedateien und so werden in ListViews abgelegt.
        For Each Struktur As AlreVia.ClassStruktur In Parser.IncludeStrukturListe
            Dim LV As ListView
            Dim Docname As String
            Docname = IO.Path.GetFileName(Struktur.Filename)
            If Docname = "" Then Docname = "System"
            LV = NeuesListView(Docname)
            'Und nun noch alles schön in das Listview. 
            Struktur.InListViewEintragen(LV, FProcessOptions.blnADwinSuper)

            SpaltenAusrichten(LV)
            Sortieren(LV, 1)
        Next


        'Und jetzt ein globales
        Dim TI As Integer
        Dim LVall As ListView = NeuesListView("All", 4, True)
        ' The "All" list is the last entry. With three include lists, ListViews holds four and TI
        ' runs from 0 to 2. TC.TabPages(TI) belongs to ListViews(TI), so its text becomes the file
        ' column.
        For TI = 0 To ListViews.Count - 2  'Das letzte nicht nehmen, da das ja wieder das All Dings ist.
            For Each LVI As ListViewItem In ListViews(TI).Items
                'Jedes Item wird geklont und um die Dateispalte ergänzt.
                Dim LVZ As ListViewItem = CType(LVI.Clone, ListViewItem)
                LVZ.SubItems.Add(TC.TabPages(TI).Text)
                LVall.Items.Add(LVZ)
            Next
        Next

        'Das All noch sortieren
        SpaltenAusrichten(LVall)
        Sortieren(LVall, 1)
    End Sub

 
    ''' <summary>
    ''' Disposes every list and tab page and empties both collections, leaving TC and ListViews in
    ''' step again.
    ''' </summary>
    Private Sub Loeschen()
        For Each LV As ListView In ListViews
            LV.Clear()
            LV.Dispose()
            LV = Nothing
        Next
        ListViews.Clear()
        For i As Integer = TC.TabPages.Count - 1 To 0 Step -1
            TC.TabPages(i).Dispose()
        Next
        TC.TabPages.Clear()
    End Sub

    Private Sub doUpdate()
        ' The tab control stays hidden while it is rebuilt; Finally shows it again even if filling
        ' throws.
        TC.Visible = False
        Try
            Dim TabText As String = ""
            ' The selected tab's text is remembered so a tab with the same name can be reselected
            ' after the rebuild.
            If Not IsNothing(TC.SelectedTab) Then TabText = TC.SelectedTab.Text
            Loeschen()
            If FHauptform.ActiveMdiChild IsNot Nothing Then
                Dim F As FEditorFenster = CType(FHauptform.ActiveMdiChild, FEditorFenster)
                TreeFuellen(F.Parser)
                Text = "Declarations - [" & F.DateiInfo.Dateiname & "]"
            End If
            For Each Seite As TabPage In TC.TabPages
                If Seite.Text = TabText Then
                    TC.SelectedTab = Seite
                    Exit For
                End If
            Next
        Finally
            TC.Visible = True
        End Try
    End Sub

    Private Sub BUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BUpdate.Click
        doUpdate()
    End Sub

    Private Sub FShowDeclarations_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Loeschen()
        ' A close by the user only hides the form, so Anzeigen can show it again; the lists are
        ' disposed either way.
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        Hide()
    End Sub

    Public Sub Anzeigen()
        If WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
        Owner = FHauptform
        Show()
        doUpdate()
    End Sub

    ''' <summary>
    ''' Assigning ListViewItemSorter sorts the list at once. For a column above 0, the groups are
    ''' removed before the sort and re-added after it; for column 0, they are rebuilt first.
    ''' </summary>
    Private Sub Sortieren(ByVal LV As ListView, ByVal Col As Integer)
        Groups_eintragen(LV, Col > 0)
        LV.ListViewItemSorter = New ListViewItemComparer(Col)
        If Col > 0 Then Groups_eintragen(LV, False)
    End Sub

    Private Sub ColumnClick(ByVal o As Object, _
         ByVal e As ColumnClickEventArgs)
        Sortieren(CType(o, ListView), e.Column)
    End Sub

    Private Sub CBShowGroups_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBShowGroups.CheckedChanged
        For Each LV As ListView In ListViews
            Groups_eintragen(LV, False)
        Next
    End Sub

    Private Sub FShowDeclarations_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        'Gruppieren gibts nur in der Version ab XP
        CBShowGroups.Visible = Environment.OSVersion.Version >= New Version(5, 1)
    End Sub

    Private Sub FShowDeclarations_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131220)
    End Sub


    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.Icon = ProgrammIcon
    End Sub

    Private Sub LV_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        Try
            Dim Lv As ListView = CType(sender, ListView)
            If Lv.SelectedItems.Count = 0 Then Exit Sub
            Dim LVI As ListViewItem = Lv.SelectedItems(0)
            If LVI.SubItems.Count = 0 Then Exit Sub
            ' The drag data is the Tag of the name cell, converted to a string. The drag only
            ' starts while an editor window is active, and any exception ends it silently.
            Dim StartIndex As String = CStr(LVI.SubItems(1).Tag)

            If FHauptform.ActiveMdiChild Is Nothing Then Exit Sub
            Dim fenster As FEditorFenster = CType(FHauptform.ActiveMdiChild, FEditorFenster)
            Lv.DoDragDrop(StartIndex, DragDropEffects.Move)
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
