Imports System.Windows.Forms

Namespace ADbasic6
''' <summary>
''' TreeView that turns on the native double-buffer extended style each time its window handle is
''' created.
''' </summary>
Public Class BuffertTreeView
    Inherits TreeView

    ''' <summary>
    ''' Tree-view messages start at 0x1100, so these are that base plus 44 (set) and plus 45 (get
    ''' the extended style).
    ''' </summary>
    Private Const TVM_SETEXTENDEDSTYLE As Integer = &H1100 + 44
    Private Const TVM_GETEXTENDEDSTYLE As Integer = &H1100 + 45
    Private Const TVS_EX_DOUBLEBUFFER As Integer = &H4

    Private Declare Function SendMessage Lib "user32.dll" _
      (ByVal hWnd As IntPtr, ByVal msg As Integer, _
      ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr

    Protected Overrides Sub OnHandleCreated(ByVal e As System.EventArgs)
        ' wParam is the mask and lParam the value, so passing the flag in both turns on only that
        ' bit and leaves other extended styles as they are. This runs on every handle creation
        ' because a recreated handle loses the style.
        ' user32.dll exists on Windows only.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then
            SendMessage(Me.Handle, TVM_SETEXTENDEDSTYLE, _
              CType(TVS_EX_DOUBLEBUFFER, IntPtr), _
              CType(TVS_EX_DOUBLEBUFFER, IntPtr))
        End If

        MyBase.OnHandleCreated(e)
    End Sub
End Class

''' <summary>
''' Control für Inhaltsanzeige der Hilfe
''' </summary>
''' <remarks>Control um als Inhaltsangabe verwendet zu werden.
''' Laden und Füllen des Treeview
'''                         
''' Funktionen für Synchronisieren mit dem Webbrowser
''' Wenn Seite im Webbrowser geöffnet wird kann im Inhalt der aktuelle Eintrag ausgewählt(selektiert und markiert) werden.
''' 
''' Events für Knoten anwählen -> Seite öffnen im Webbrowser
'''         </remarks>
Public Class ucInhalt

    ''' <summary>
    ''' Enthält Informationen von der Hilfedatei
    ''' </summary>
    ''' <remarks></remarks>
    Dim Info As classHilfeInfo.cInfos
    ''' <summary>
    ''' Initialisieren Steuerring und Treeview füllen
    ''' </summary>
    ''' <param name="Info">Informationen für Treeviewfüllung</param>
    ''' <remarks></remarks>
    Sub Init(ByVal Info As classHilfeInfo.cInfos)
        Me.Info = Info
        TreeView_Fuellen()
    End Sub

    ''' <summary>
    ''' Depth-first search with an exact match on Datei; the first match wins. Every node's Tag must
    ''' hold a cInhaltInfo, which Tree_eintragen ensures.
    ''' </summary>
    Function Waehle_Node(ByVal HTMLDatei As String, ByVal Nodes As TreeNodeCollection) As Boolean
        For Each Tn As TreeNode In Nodes
            Dim Inhaltinfo As classHilfeInfo.cInfos.cInhaltInfo = Tn.Tag
            'Wenn URL übereinstimmt: aktuelle Seite
            If Inhaltinfo.Datei = HTMLDatei Then
                'Im Inhaltbaum die aktive Seite aktivieren
                TV.CollapseAll()
                ' Setting SelectedNode raises AfterSelect, so synchronising also raises doNavigate
                ' for the matched page.
                TV.SelectedNode = Tn
                Return True
            End If
            If Tn.Nodes.Count > 0 Then
                If Waehle_Node(HTMLDatei, Tn.Nodes) Then
                    Return True 'Aufsteigenden Trigger auslösen
                End If
            End If
        Next
        Return False 'Nichts gefunden                          
    End Function

    ''' <summary>
    ''' The URL must be in the same form as Datei, because the comparison is exact and not against
    ''' the built web address.
    ''' </summary>
    Function Synchgronisieren(ByVal URL As String) As Boolean
        Return Waehle_Node(URL, TV.Nodes)
    End Function


    ''' <summary>
    ''' Reads Info.Inhaltinfos in order from i and builds the subtree under RootNode. i is ByRef so
    ''' the caller continues after the consumed entries. Entries must start at level 0, and each may
    ''' be at most one level deeper than the one before. Example: levels 0,1,1,0 give a top node
    ''' with two children, then a second top node.
    ''' </summary>
    Sub Tree_eintragen(ByVal RootNode As TreeNode, ByRef i As Int32)
        Dim lastTreeEbene As Int32
        lastTreeEbene = If(RootNode Is Nothing, -1, RootNode.Level)
        Dim Tn As TreeNode = Nothing 'Akteller Knoten, wird erstellt
        Do
            ' The end of the list ends every recursion level.
            If i = Info.Inhaltinfos.Count Then Exit Sub 'Information ende erreicht
            Dim InhaltInfo As classHilfeInfo.cInfos.cInhaltInfo = Info.Inhaltinfos(i)
            If InhaltInfo.Ebene = 0 And lastTreeEbene = -1 Then
                'Knoten der obersten Ebene 
                Tn = New TreeNode(InhaltInfo.Titel, 0, 0)
                Tn.Tag = InhaltInfo
                TV.Nodes.Add(Tn)
                i += 1
            ElseIf InhaltInfo.Ebene = lastTreeEbene + 1 Then
                'Knoten einer Ebene unter der letzten 
                Tn = New TreeNode(InhaltInfo.Titel, 0, 0)
                Tn.Tag = InhaltInfo
                RootNode.Nodes.Add(Tn)
                i += 1
            ElseIf InhaltInfo.Ebene <= lastTreeEbene Then
                'letzte Ebene noch oberer eintrag rekursion verlassen
                Exit Sub
            Else
                'Neue Ebene in der Rekursion dazugeben
                Tn.ImageIndex = 1
                Tn.SelectedImageIndex = 1
                Tree_eintragen(Tn, i)
            End If
        Loop
    End Sub

    Sub TreeView_Fuellen()
        Dim i As Integer = 0
        ' Cleared first so a repeated Init does not add the entries twice.
        TV.Nodes.Clear()
        Tree_eintragen(Nothing, i)
    End Sub

    Private Sub TV_BeforeCollapse(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        'Icon zu geklappten Block
        e.Node.ImageIndex = 1
        e.Node.SelectedImageIndex = 1
    End Sub

    Private Sub TV_BeforeExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeExpand
        'Icon zu aufgeklappten Block
        e.Node.ImageIndex = 2
        e.Node.SelectedImageIndex = 2
    End Sub

    ''' <summary>
    ''' Event: Undo=Möglicher Doppelaufruf bedenken
    ''' </summary>
    ''' <remarks>Tag von Knoten für Weiterverarbeitung auslesen. 
    ''' Tag enthält die Url von der aufgerufen werden soll
    ''' Verweiß aufrufen mit eigenen Event </remarks>
    Event doNavigate(ByVal UrlString As String)
    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        If e.Node Is Nothing Then Exit Sub
        Dim Info As classHilfeInfo.cInfos.cInhaltInfo = e.Node.Tag
        ' Entries with an empty Datei act only as chapter headings and do not navigate.
        If Not Info Is Nothing And Info.Datei <> "" Then
            RaiseEvent doNavigate(Webaufruf_zusammenbauen(Info.Datei))
        End If
    End Sub

    ''' <summary>
    ''' Recusiv alle Nodes ausgehend von Root Duchstöbern um die entsprechende Datei zu finden vergleich von URL
    ''' </summary>
    ''' <param name="Nodes">Nodes werden durchgegangen</param>
    ''' <param name="Seite">Seite nach der gesucht wird</param>
    ''' <returns>Boolean (gefunden)</returns>
    ''' <remarks></remarks>
    Function Node_Suchen(ByVal Nodes As System.Windows.Forms.TreeNodeCollection, ByVal Seite As String) As Boolean
        For Each RNode As TreeNode In Nodes
            Dim Info As classHilfeInfo.cInfos.cInhaltInfo = RNode.Tag
            ' Unlike Waehle_Node this is a prefix match, so an empty Seite matches the first node.
            If Info.Datei.StartsWith(Seite) Then
                'Aktiven node setzen
                TV.SelectedNode = RNode
                RNode.Expand()
                Return True
            End If
            If Not RNode.Nodes Is Nothing Then
                If Node_Suchen(RNode.Nodes, Seite) Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Eintrag im Inahltsbaum der Seite entspricht anwählen/markieren
    ''' Treeview von uncInhlat durchgehen und kollabierte wählen.
    ''' </summary>
    ''' <param name="Seite">Seitenname (Vergleich)</param>
    ''' <returns>Boolean (Eintrag gefunden)</returns>
    ''' <remarks></remarks>
    Function Eintrag_anwaehlen(ByVal Seite As String) As Boolean
        Return Node_Suchen(TV.Nodes, Seite)
    End Function

    Private Sub ToolStripButton2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton2.Click
        TV.CollapseAll()
    End Sub

    Private Sub ToolStripButton3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton3.Click
        TV.ExpandAll()
    End Sub
End Class
End Namespace
