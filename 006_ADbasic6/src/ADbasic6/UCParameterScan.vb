' A user control that shows parameter scan results as a category tree beside a detail list, both
' filled from a ClassParFParScan object. Anzeigen must run before any tree selection or
' double-click, because those handlers use the stored cPar, Datei and imProjekt. Selecting a tree
' node refills the list through filters derived from the node's Tag. Double-clicking a row raises
' JumpToLine with its file and line. The two toolbar buttons only raise events for the host to
' handle.
Namespace ADbasic6
Public Class UCParameterScan
    Inherits System.Windows.Forms.UserControl
    Dim cPar As ClassParFParScan
    Dim imProjekt As Boolean = False
    Dim Datei As String = ""
    ''' <summary>
    ''' Kept across list reloads so TV_AfterSelect can restore the last chosen sort column after
    ''' refilling.
    ''' </summary>
    Dim SortCol As Integer = 0
    Public Event JumpToLine(ByVal Datei As String, ByVal ZeilenNr As Integer)
    Public Event eventScanADwinGlobals()
    Public Event eventUnscanADwinGlobals()
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' The handlers below refer to these buttons by index 0 and 1, so the order of these two
        ' adds decides which button scans and which clears.
        ToolStrip1.Items.Add(Iml.Images(0))
        ToolStrip1.Items.Add(Iml.Images(1))
        AddHandler ToolStrip1.Items(0).Click, AddressOf Me.tsbSearch_Click
        AddHandler ToolStrip1.Items(1).Click, AddressOf Me.tsbUnsearch_Click
        ToolStrip1.Items(0).ToolTipText = "Scan Global Variables" + vbCr + "Ctrl+R"
        ToolStrip1.Items(1).ToolTipText = "Clear Scan"
        ListViewSpalten_an_DPI_anpassen(Me.LVDetails)

        ' Fügen Sie die Initialisierung nach dem InitializeComponent()-Aufruf hinzu.
    End Sub
    Public Sub Loeschen()
        LVDetails.Items.Clear()
    End Sub

    Public Sub Anzeigen(ByVal Par As ClassParFParScan, ByVal imProjekt As Boolean, ByVal Datei As String)
        cPar = Par
        Me.Datei = Datei
        Me.imProjekt = imProjekt
        Par.Treeview_eintragen(TV, imProjekt)
    End Sub
    Private Sub LVDetails_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LVDetails.ColumnClick
        SortCol = e.Column
        ' Setting a new comparer makes the ListView sort at once by the clicked column. Clicking
        ' the same column again sorts the same way, since no direction is toggled here.
        LVDetails.ListViewItemSorter = New ClassParFParScan.ListViewItemComparer(SortCol)
    End Sub

    Private Sub LVDetails_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVDetails.DoubleClick
        Dim ProcDatei As String
        Dim ZeilenNr As Integer
        ' Only the first selected row is used, even when several are selected.
        If LVDetails.SelectedItems.Count > 0 Then
            ProcDatei = ""
            cPar.GetFileAndLine(LVDetails.SelectedItems(0), ProcDatei, ZeilenNr)
            RaiseEvent JumpToLine(ProcDatei, ZeilenNr)
        End If
    End Sub

    Private Sub UCParameterScan_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131287)
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        '-1 = alle
        '0 = ADbasic
        '1000 = Prozessdatei
        '2000 = globale Variabeln
        If TV.SelectedNode Is Nothing Then Exit Sub
        Dim ZeilenNr As Integer = CInt(TV.SelectedNode.Tag)
        ' Removing the sorter keeps the list from re-sorting while it is refilled. The last line
        ' of this method restores it with SortCol.
        LVDetails.ListViewItemSorter = Nothing 'Sortierung ausschalten
        ' Each case passes three values, one per group. The selected group gets -1 or its offset
        ' number, and the other groups get 1000. For example, Tag 1005 passes 1000, 5, 1000, and
        ' Tag 2003 passes 1000, 1000, 3. A Tag outside every case leaves the list unchanged.
        Select Case ZeilenNr
            Case -1
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, -1, -1, -1) 'ALLE
            Case 0
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, -1, 1000, 1000) 'ADbasic
            Case 1 To 80
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, ZeilenNr, 1000, 1000)
            Case 1000
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, 1000, -1, 1000)
            Case 1001 To 1000 + 80
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, 1000, ZeilenNr - 1000, 1000)
            Case 2000
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, 1000, 1000, -1)
            Case 2001 To 2200
                cPar.Parameterliste_eintragen(LVDetails, imProjekt, Datei, 1000, 1000, ZeilenNr - 2000)
        End Select
        LVDetails.ListViewItemSorter = New ClassParFParScan.ListViewItemComparer(SortCol)
    End Sub

    Private Sub tsbSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent eventScanADwinGlobals()
    End Sub

    Private Sub tsbUnsearch_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        RaiseEvent eventUnscanADwinGlobals()
    End Sub
End Class
End Namespace
