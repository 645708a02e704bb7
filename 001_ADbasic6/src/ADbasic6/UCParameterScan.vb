' A user control that shows the results of a parameter scan: a tree view of groups, and a list
' view with the entries of the selected group. Anzeigen stores the scan object, the project flag
' and the file, then has the scan object fill the tree. These three fields must be set before a
' node is selected, because selecting a node calls back into the stored scan object to fill the
' list. Double-clicking an entry raises JumpToLine. The two toolbar buttons only raise events, so
' the host does the scanning.
Namespace ADbasic6
Public Class UCParameterScan
    Private cPar As ClassParFParScan
    Private imProjekt As Boolean = False
    Private Datei As String = ""
    Private SortCol As Integer = 0

    Public Event JumpToLine(ByVal Datei As String, ByVal ZeilenNr As Integer)
    Public Event eventScanADwinGlobals()
    Public Event eventUnscanADwinGlobals()

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' The button clicks below are wired by position, so these two adds must stay first and in
        ' this order.
        ToolStrip1.Items.Add(Iml.Images(0))
        ToolStrip1.Items.Add(Iml.Images(1))

        AddHandler ToolStrip1.Items(0).Click, AddressOf tsbSearch_Click
        AddHandler ToolStrip1.Items(1).Click, AddressOf tsbUnsearch_Click

        ToolStrip1.Items(0).ToolTipText = "Scan Global Variables" & ControlChars.Cr & "Ctrl+R"
        ToolStrip1.Items(1).ToolTipText = "Clear Scan"

        Call ListViewSpalten_an_DPI_anpassen(Me.LVDetails)
    End Sub

    Public Sub Loeschen()
        LVDetails.Items.Clear()
    End Sub

    Public Sub Anzeigen(ByVal Par As ClassParFParScan, ByVal imProjekt As Boolean, ByVal Datei As String)

        Me.cPar = Par
        Me.Datei = Datei
        Me.imProjekt = imProjekt

        Par.Treeview_eintragen(Me.TV, imProjekt)

    End Sub

    Private Sub LVDetails_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LVDetails.ColumnClick
        ' The column is kept so that TV_AfterSelect can sort the list by it again after each
        ' refill.
        SortCol = e.Column

        LVDetails.ListViewItemSorter = New ClassParFParScan.ListViewItemComparer(SortCol)
    End Sub

    Private Sub LVDetails_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LVDetails.DoubleClick
        Dim Datei As String
        Dim ZeilenNr As Integer

        If LVDetails.SelectedItems.Count > 0 Then
            Datei = ""
            ' Only the first selected entry is used; the scan object works out its file and line.
            cPar.GetFileAndLine(LVDetails.SelectedItems.Item(0), Datei, ZeilenNr)

            RaiseEvent JumpToLine(Datei, ZeilenNr)
        End If


    End Sub

    Private Sub UCParameterScan_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131287)
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Dim läuft As Integer

        If Me.TV.SelectedNode Is Nothing Then Exit Sub

        ' The tag encodes the list filter: 1005 becomes (1000, 5, 1000), and 2003 becomes (1000,
        ' 1000, 3). A tag outside these cases leaves the list unchanged.
        läuft = CInt(Me.TV.SelectedNode.Tag)

        ' The sorter is removed while the list refills, so that items are not sorted one at a time
        ' as they are added.
        Me.LVDetails.ListViewItemSorter = Nothing

        Select Case läuft
            Case -1
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, -1, -1, -1)

            Case 0
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, -1, 1000, 1000)

            Case 1 To 80
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, läuft, 1000, 1000)

            Case 1000
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, 1000, -1, 1000)

            Case 1001 To 1080
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, 1000, läuft - 1000, 1000)

            Case 2000
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, 1000, 1000, -1)

            Case 2001 To 2200
                cPar.Parameterliste_eintragen(Me.LVDetails, imProjekt, Datei, 1000, 1000, läuft - 2000)

        End Select

        Me.LVDetails.ListViewItemSorter = New ClassParFParScan.ListViewItemComparer(SortCol)
    End Sub

    Private Sub tsbSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent eventScanADwinGlobals()
    End Sub
    Private Sub tsbUnsearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent eventUnscanADwinGlobals()
    End Sub
End Class
End Namespace
