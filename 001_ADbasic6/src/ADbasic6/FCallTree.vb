' Displays a profiler call tree. A semicolon-separated profiler file is read into a flat list of
' entries in file order, each with a nesting level, and names and paths are matched against the
' include structures of the given parser. A recursive walk with one shared position cursor
' rebuilds the nesting as a tree view and, while doing so, groups each placed call by name for the
' summary list. A selection in the summary list, the instance list or the tree keeps the other
' views in step. The navigation handlers are detached while each view is updated, so the views do
' not trigger one another. Toolbar toggles filter sections, library calls and system calls and
' rebuild every view.
Option Strict On
Imports System.IO
Imports QWhale.Syntax
Imports QWhale.Syntax.Parsers

Namespace ADbasic6
Public Class FCallTree
    ''' <summary>
    ''' Profiler files are read as ISO-8859-1 text in Laden.
    ''' </summary>
    Private Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("iso8859-1")
    ''' <summary>
    ''' Flat list in file order; Neuer_Knoten relies on this order together with each entry's Level
    ''' to rebuild the nesting.
    ''' </summary>
    Private TreeList As New List(Of cEintrag) 'Liste aller Einträge
    ''' <summary>
    ''' Keyed by entry name, each value a cEintragListe; filled only while the tree is built, so it
    ''' holds just the entries that got a tree node.
    ''' </summary>
    Private Liste As New System.Collections.Hashtable 'Liste der unterschiedlichen Einträge
    Private LV1_Old_Selected As ListViewItem = Nothing 'um Selektion an Image Anzeigen zu übergeben
    Private LV2_Old_Selected As ListViewItem = Nothing
    Private Hauptform As FHauptform = Nothing
    Private Datei As String = ""      'Name der Profiler Datei
    Private Parser As AdwinParser   'Obbjekt mit allen infos Variablen, Funktione, IncludeFiles und Ihre Verbindugen
    ''' <summary>
    ''' Read once when the form is created; decides in Anzeigen whether the system-call toggle is
    ''' offered.
    ''' </summary>
    Private ADwinSuper As Boolean = FProcessOptions.blnADwinSuper 'Enable call to internal Adwin functions

    ''' <summary>
    ''' Looks the lowercased name up in each include structure of the parser in turn and returns the
    ''' parser's spelling of the first entry whose kind matches: library entries match only
    ''' tLibFunction/tLibSub, other entries only tFunction/tSub. When nothing matches, the name
    ''' comes back unchanged and isSystemInclude ends up False.
    ''' </summary>
    Public Function SucheImParser(ByVal Typ As cEintrag.eTyp, ByVal Name As String, ByRef isSystemInclude As Boolean) As String
        Dim Eintrag As ClassStruktur.ClassStrukturEintrag

        For Each Struktur As ClassStruktur In Parser.IncludeStrukturListe
            Dim T As List(Of ClassStruktur.ClassStrukturEintrag) = DirectCast(Struktur.HT(Name.ToLower), List(Of ClassStruktur.ClassStrukturEintrag))
            If T Is Nothing Then
                Continue For
            End If
            ' Set as soon as a structure knows the name at all, even if no entry in it matches the
            ' type; the reset after the loops covers the case where no structure matches.
            isSystemInclude = Struktur.isSystemInclude

            For Each Eintrag In T
                If Eintrag.isLIB Then
                    If Typ = cEintrag.eTyp.tLibFunction And Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function Then
                        Return Eintrag.Name
                    ElseIf Typ = cEintrag.eTyp.tLibSub And Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub Then
                        Return Eintrag.Name
                    End If
                Else
                    If Typ = cEintrag.eTyp.tFunction And Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Function Then
                        Return Eintrag.Name
                    ElseIf Typ = cEintrag.eTyp.tSub And Eintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Sub Then
                        Return Eintrag.Name
                    End If
                End If
            Next
        Next
        isSystemInclude = False
        Return Name
    End Function

    ''' <summary>
    ''' Resolves a relative name against the profiler file's folder, then compares it
    ''' case-insensitively with the full path of each include structure. On a hit the parser's
    ''' spelling of the path is returned, otherwise the input as it was; blank input gives "".
    ''' </summary>
    Public Function SucheDateinameImParser(ByVal Dateiname As String) As String
        Dim D As String
        If Dateiname.Trim = "" Then
            Return ""
        End If
        D = Dateiname
        If Not Path.IsPathRooted(D) Then
            ' Relative names are taken from the folder of the profiler file, so Datei must already
            ' be set, as Anzeigen does before loading.
            D = Path.Combine(Path.GetDirectoryName(Datei), D)
            D = Path.GetFullPath(D)
        End If
        D = D.ToLower
        For Each Eintrag As ClassStruktur In Parser.IncludeStrukturListe
            Dim Pfad As String = Path.Combine(Eintrag.Pfad, Eintrag.Filename)
            If Pfad.ToLower = D Then
                Return Pfad
            End If
        Next
        Return Dateiname
    End Function


    ''' <summary>
    ''' Adds one entry to TreeList after passing its name and both file names through the parser;
    ''' section entries keep the name Laden built for them.
    ''' </summary>
    Public Sub Neuer_Treelisteintrag(ByVal Typ As cEintrag.eTyp, ByVal Name As String, ByVal Zeile As Integer, ByVal Datei As String, ByVal Level As Integer, ByVal Codesize As Integer, ByVal Speichertyp As cEintrag.eSpeichertyp, ByVal Section As String, ByVal Abschnittyp As cEintrag.eAbschnittyp, ByVal Quelldatei As String, ByVal QuellZeilennummer As Integer)
        Dim isSystemInclude As Boolean = False
        If Not Typ = cEintrag.eTyp.tAbschnitt Then Name = SucheImParser(Typ, Name, isSystemInclude)
        Datei = SucheDateinameImParser(Datei)
        Quelldatei = SucheDateinameImParser(Quelldatei)
        If isSystemInclude Then
            Debug.WriteLine("System " & Name)
        End If
        TreeList.Add(New cEintrag(Typ, Name, Zeile, Datei, Level, Codesize, Speichertyp, Section, isSystemInclude, Abschnittyp, Quelldatei, QuellZeilennummer))
    End Sub

    ''' <summary>
    ''' Remembers owner, file and parser, shows the form non-modally with F as owner, then loads and
    ''' displays the file. A missing file only shows an info dialog and leaves the current view as
    ''' it is.
    ''' </summary>
    Public Sub Anzeigen(ByVal F As FHauptform, ByVal Datei As String, ByVal Parser As AdwinParser)
        If IO.File.Exists(Datei) Then
            ' The image list has to be filled before any node is created, because node images
            ' refer to its paired indices.
            Imagelist_erzeugen()
            Me.Datei = Datei
            Hauptform = F
            Me.Parser = Parser
            If Me.Visible = False Then
                Me.Show(F)
            End If
            TSBShowSystemCalls.Visible = ADwinSuper 'Nur ubsichtbar machen. me.visibile will anschalten!
            If Not ADwinSuper Then TSBShowSystemCalls.Checked = False
            Laden(Datei)
        Else
            InfoDialog(eInfo.KeinProfilerFile)
        End If
    End Sub

    ''' <summary>
    ''' Groups entries by name: the first entry with a name creates the group and later ones are
    ''' appended, so one group collects every call of the same routine across the whole tree.
    ''' </summary>
    Public Sub Neuer_Eintrag(ByVal Eintrag As cEintrag)
        Dim EL As cEintragListe = DirectCast(Liste(Eintrag.Name), cEintragListe)
        If EL Is Nothing Then
            EL = New cEintragListe
            Liste.Add(Eintrag.Name, EL)
        End If
        EL.ADD(Eintrag)
    End Sub

    ''' <summary>
    ''' Maps the memory type text of a section line; unknown text falls back to DM_LOCAL.
    ''' </summary>
    Private Function StringNachSpeichertyp(ByVal S As String) As cEintrag.eSpeichertyp
        Select Case S.Trim
            Case "DRAM_EXTERN" : Return cEintrag.eSpeichertyp.DRAM_EXTERN
            Case "DM_LOCAL" : Return cEintrag.eSpeichertyp.DM_LOCAL
            Case "EM_LOCAL" : Return cEintrag.eSpeichertyp.EM_LOCAL
            Case Else
                Return cEintrag.eSpeichertyp.DM_LOCAL
        End Select
    End Function

    Private Sub Laden(ByVal Datei As String)
        TSLPfad.Text = Datei
        TSLDatum.Text = IO.File.GetLastWriteTime(Datei).ToString
        ' Both collections are emptied so a reload does not mix the entries of two files.
        TreeList.Clear()
        Liste.Clear()
        Dim Zeilen() As String = System.IO.File.ReadAllLines(Datei, Encoding)
        Dim Felder() As String
        ' Speichertyp and Section carry over between lines: a section line sets them, and every
        ' following call line is stored with them until the next section line.
        Dim Speichertyp As cEintrag.eSpeichertyp = cEintrag.eSpeichertyp.DM_LOCAL
        Dim Section As String = ""      'Speicher den abschnitt
        Dim QuellDatei As String = "" 'Speichert die quelldateai
        Dim QuellZeilennummer As Integer = -1
        For Each ZeileX As String In Zeilen
            Felder = ZeileX.Trim.Split(";"c)
            ' Lines with fewer than six fields, such as blank lines, are skipped.
            If Felder.GetLength(0) < 6 Then Continue For
            ' Names are lowercased here; SucheImParser may later replace them with the parser's
            ' spelling.
            Felder(2) = Felder(2).ToLower
            Dim Typ As cEintrag.eTyp
            Select Case Felder(1).ToUpper
                Case "MS" : Typ = cEintrag.eTyp.tSub
                Case "MF" : Typ = cEintrag.eTyp.tFunction
                Case "LS" : Typ = cEintrag.eTyp.tLibSub
                Case "LF" : Typ = cEintrag.eTyp.tLibFunction
                ' Section line: field 2 is the section name and field 3 its memory type. The name
                ' is capitalized for display, so "event" with "DM_LOCAL" gives the section entry
                ' "Event:     DM_LOCAL".
                Case "S"
                    Speichertyp = StringNachSpeichertyp(Felder(3))
                    Dim Yp As cEintrag.eAbschnittyp = cEintrag.eAbschnittyp.none
                    Select Case Felder(2).ToUpper
                        Case "LOWINIT" : Yp = cEintrag.eAbschnittyp.Lowinit
                        Case "INIT" : Yp = cEintrag.eAbschnittyp.Init
                        Case "EVENT" : Yp = cEintrag.eAbschnittyp.Event
                        Case "FINISH" : Yp = cEintrag.eAbschnittyp.Finish
                    End Select
                    Section = Felder(2)
                    Section = Section.Substring(0, 1).ToUpper & Section.Substring(1)
                    Neuer_Treelisteintrag(cEintrag.eTyp.tAbschnitt, Section & ":     " & Felder(3), -1, "", 1, -1, Speichertyp, "", Yp, "", -1)
                ' Unknown type codes skip the line.
                Case Else : Continue For
            End Select
            Dim Name As String = Felder(2)
            Dim Zeile As Integer = -1
            Dim Dateiname As String = ""
            ' An empty line field leaves Zeile at -1 and the file name empty; a non-numeric one
            ' makes TryParse set Zeile to 0.
            If Felder(3) <> "" Then
                Integer.TryParse(Felder(3), Zeile)
                Dateiname = Felder(4)
            End If
            Dim Level As Integer
            ' A level that is not an integer drops the whole line.
            If Not Integer.TryParse(Felder(5), Level) Then Continue For
            Dim CodeSize As Integer = -1
            ' Code size stays -1 when the column is missing; a non-numeric value gives 0.
            If Felder.GetLength(0) > 6 Then Integer.TryParse(Felder(6), CodeSize)
            '#### Quelldatei
            If Felder.GetLength(0) >= 9 Then
                Dim i As Integer
                ' Source information needs at least nine fields; a non-numeric source line becomes
                ' -1, not 0.
                If Integer.TryParse(Felder(7), i) Then
                    QuellZeilennummer = i
                Else
                    QuellZeilennummer = -1
                End If
                QuellDatei = Felder(8)
            Else
                QuellDatei = ""
                QuellZeilennummer = -1
            End If
            ' The level is shifted by one so that a call with file level 0 gets Level 1, matching
            ' a top-level section node (tree depth 0, plus 1) in Neuer_Knoten; in the same way a
            ' call with file level 2 hangs under a node at depth 2.
            Neuer_Treelisteintrag(Typ, Name, Zeile, Dateiname, Level + 1, CodeSize, Speichertyp, Section, cEintrag.eAbschnittyp.none, QuellDatei, QuellZeilennummer)
        Next
        ' The views are built only after every line is in TreeList.
        doUpdate()
    End Sub

    ''' <summary>
    ''' Cursor into TreeList shared by every recursion level of Neuer_Knoten; each consumed entry
    ''' advances it, so a returning call leaves it at the first entry it did not take. TreeAnzeigen
    ''' resets it to 0.
    ''' </summary>
    Dim Pos As Integer
    ''' <summary>
    ''' Rebuilds the nesting from the flat list: starting at Pos, it attaches each following entry
    ''' whose Level is one more than Root's tree depth and recurses for its children, stopping at
    ''' the first entry whose Level does not fit. Section entries are checked before the level test
    ''' and are added as top-level nodes of TV at any depth. TreeAnzeigen passes Nothing as Root, so
    ''' that call needs the first entry it reaches to be a section.
    ''' </summary>
    Public Sub Neuer_Knoten(ByVal Root As myTreeNode)
        While Pos < TreeList.Count
            Dim El As cEintrag = TreeList(Pos)
            ' Cleared first so an entry skipped by a filter in this build does not keep the node
            ' of an earlier build.
            El.myNode = Nothing 'Sicherstellen das der verweis gelöscht ist.
            ' A hidden library call is skipped on its own; Pos just moves to the next entry.
            If El.Typ = cEintrag.eTyp.tLibSub Or El.Typ = cEintrag.eTyp.tLibFunction Then
                If Not TSBLibs.Checked Then
                    Pos += 1
                    Continue While
                End If
            End If
            If El.Typ = cEintrag.eTyp.tAbschnitt Then   'Bei Abschnitt keine Neuen Unterknoten. Sonden entweder den gesamten Abschnitt anzeigen oder die Rooot Node löschen.
                Dim isorder As Boolean = False
                Select Case El.Abschnittyp
                    Case cEintrag.eAbschnittyp.Lowinit : isorder = TSBLowInit.Checked
                    Case cEintrag.eAbschnittyp.Init : isorder = TSBInit.Checked
                    Case cEintrag.eAbschnittyp.Event : isorder = TSBEvent.Checked
                    Case cEintrag.eAbschnittyp.Finish : isorder = TSBFinish.Checked
                End Select
                ' The section node is added, filled by recursion and removed again if nothing
                ' ended up under it, so a section whose calls were all filtered out does not show.
                If isorder Then
                    Dim Ab As New myTreeNode(El.Name, El)
                    Pos += 1
                    TV.Nodes.Add(Ab)
                    Neuer_Knoten(Ab)
                    If Ab.Nodes.Count = 0 Then
                        TV.Nodes.Remove(Ab)
                    End If
                Else
                    ' A section that is switched off is skipped with all its calls by moving Pos
                    ' to the next section entry; if there is none, the walk ends here.
                    Dim A As Integer = Pos + 1
                    For x As Integer = A To TreeList.Count - 1 'Nach Nächsten abschnitt suchen.
                        If TreeList(x).Typ = cEintrag.eTyp.tAbschnitt Then
                            Pos = x
                            GoTo mweiter
                        End If
                    Next
                    Exit While
                End If
            ElseIf El.Level = Root.Level + 1 Then
                Pos += 1
                Dim NewNode As myTreeNode = Nothing
                Select Case El.Typ
                    Case cEintrag.eTyp.tSub, cEintrag.eTyp.tFunction, cEintrag.eTyp.tLibSub, cEintrag.eTyp.tLibFunction
                        NewNode = New myTreeNode(El.Name, El)
                End Select
                ' Kept on the entry so list items can find and select their tree node and borrow
                ' its images.
                El.myNode = NewNode
                Root.Nodes.Add(NewNode)
                Neuer_Eintrag(El)
                ' While system calls are hidden, a call from a system include becomes a leaf: its
                ' whole code size counts as its own, and the following entries with a greater
                ' Level (its callees) are skipped up to the first entry at its level or above. If
                ' none follows, Pos jumps to the end.
                If El.isSystemInclude Then 'ADwin CALL.
                    If Not TSBShowSystemCalls.Checked Then
                        NewNode.Eintrag.EigeneCodesize = NewNode.Eintrag.Codesize
                        For x As Integer = Pos To TreeList.Count - 1 'Nur die untereinaendern überpringen
                            If TreeList(x).Level <= El.Level Then
                                Pos = x
                                GoTo mweiter
                            End If
                        Next
                        Pos = TreeList.Count
                        Continue While
                    End If
                End If
                Neuer_Knoten(NewNode)
                ' Own code size of a sub or function is its total minus the totals of its direct
                ' sub and function children; library children are not subtracted. A total of 100
                ' with child subs of 30 and 20 gives 50.
                If El.Typ = cEintrag.eTyp.tSub Or El.Typ = cEintrag.eTyp.tFunction Then
                    'Codesize minus Kindersumme und nach unten geben.
                    Dim Summe As Integer = 0
                    For Each node As myTreeNode In NewNode.Nodes
                        If node.Eintrag.Typ = cEintrag.eTyp.tSub Or node.Eintrag.Typ = cEintrag.eTyp.tFunction Then
                            Summe += node.Eintrag.Codesize
                        End If
                    Next
                    NewNode.Eintrag.EigeneCodesize = NewNode.Eintrag.Codesize - Summe
                End If
                Neuer_Knoten(NewNode)
            Else
                Exit While
            End If
' Target of the jumps above: Pos has already been moved, so the loop just goes on from there.
mweiter:
        End While
    End Sub

    ''' <summary>
    ''' Clears TV and rebuilds it from position 0 inside BeginUpdate/EndUpdate, so the control
    ''' repaints once.
    ''' </summary>
    Public Sub TreeAnzeigen()
        TV.BeginUpdate()
        TV.Nodes.Clear()
        Pos = 0
        Neuer_Knoten(Nothing)
        TV.EndUpdate()
    End Sub

    'Hast Gleiche namen zusammenfasst
    Public Sub Liste_Fuellen()
        ' One row per name group with the columns count, total size, own size, own size per call
        ' and source file.
        LV1.BeginUpdate()
        LV1.Items.Clear()
        For Each K As DictionaryEntry In Liste
            Dim EL As cEintragListe = DirectCast(K.Value, cEintragListe)
            ' When libraries are hidden their groups are left out, judged by the group's first
            ' entry.
            If (EL.Eintraege(0).Typ = cEintrag.eTyp.tLibSub Or EL.Eintraege(0).Typ = cEintrag.eTyp.tLibFunction) And Not TSBLibs.Checked Then  'Libcode nicht anzeigen
                Continue For
            End If
            Dim Item As New ListViewItem(EL.Eintraege(0).Name) 'Eigenschaften des 1. Eintrages übernehmen
            ' Sums are recomputed here because the groups are rebuilt on every update.
            EL.Berechne_Summen()
            Item.SubItems.Add(EL.Anzahl.ToString)
            Item.SubItems.Add(EL.Summe.ToString)
            Item.SubItems.Add(EL.ESumme.ToString)
            If EL.Eintraege(0).Typ = cEintrag.eTyp.tFunction Or EL.Eintraege(0).Typ = cEintrag.eTyp.tSub Then
                ' Average own size per call, rounded for display: own size 160 over 3 calls shows
                ' "53". Each group holds at least one entry, so Anzahl is never 0 here.
                Item.SubItems.Add(CDbl(EL.ESumme / EL.Anzahl).ToString("0"))
            Else
                ' Library groups show their own size again in this column, since ESumme holds a
                ' single size for them.
                Item.SubItems.Add(EL.ESumme.ToString)
            End If
            Item.SubItems.Add(EL.Eintraege(0).Quelldateiname)
            ' The row uses the normal image of the first entry's tree node; myNode is set for
            ' every grouped entry because grouping happens right after its node is made.
            Item.ImageIndex = EL.Eintraege(0).myNode.ImageIndex
            ' Tag carries the group so the selection handlers can reach its entries.
            Item.Tag = K.Value
            LV1.Items.Add(Item)
        Next
        LV1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Full rebuild of all views. The navigation handlers are detached so clearing and refilling
    ''' the controls does not start the cross-selection logic, and are reattached at the end. Liste
    ''' must be emptied before TreeAnzeigen, which regroups every entry it places; otherwise each
    ''' update would add the same entries again.
    ''' </summary>
    Private Sub doUpdate()
        Verbindungen(False)
        Liste.Clear()
        TV.Nodes.Clear()
        LV1.Items.Clear()
        LV2.Items.Clear()
        ' The remembered items belong to the cleared lists, so the image handlers must not touch
        ' them any more.
        LV1_Old_Selected = Nothing
        LV2_Old_Selected = Nothing
        TreeAnzeigen()
        Liste_Fuellen()
        SLAnzahl.Text = "count: " & TV.GetNodeCount(True)
        Verbindungen(True)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    End Sub

    Private Sub LV1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV1.ColumnClick
        ' Sorts ascending by the clicked column; LV1Sorter decides whether it compares as text or
        ' number.
        Me.LV1.ListViewItemSorter = New LV1Sorter(e.Column)
        LV1.Sort()
    End Sub

    ''' <summary>
    ''' Lists every instance of the single group selected in LV1 and selects the first one. With
    ''' zero or several rows selected, LV2 keeps its items.
    ''' </summary>
    Public Sub LV2_Fuellen()
        LV2.BeginUpdate()
        If LV1.SelectedItems.Count = 1 Then
            Dim El As cEintragListe = DirectCast(LV1.SelectedItems(0).Tag, cEintragListe)
            LV2.Items.Clear()
            For Each Eintrag As cEintrag In El.Eintraege
                Dim Item As New ListViewItem(Eintrag.Name)
                Item.SubItems.Add(Eintrag.DateiName)
                ' The line number is shown only when the entry has a file to go with it.
                Item.SubItems.Add(If(Eintrag.Datei <> "", Eintrag.Zeile.ToString, ""))
                Item.SubItems.Add(Eintrag.Codesize.ToString)
                Item.SubItems.Add(Eintrag.EigeneCodesize.ToString)
                Item.SubItems.Add(Eintrag.Section)
                Item.Tag = Eintrag
                Item.ImageIndex = Eintrag.myNode.ImageIndex
                LV2.Items.Add(Item)
            Next
            ' This raises LV2's SelectedIndexChanged; the image handler declared with Handles
            ' always runs, the navigation handler only while attached.
            If LV2.Items.Count > 0 Then LV2.Items(0).Selected = True
        End If
        LV2.EndUpdate()

    End Sub


    ''' <summary>
    ''' Attaches or detaches the three navigation handlers together. The image handlers declared
    ''' with Handles are not affected and keep running.
    ''' </summary>
    Public Sub Verbindungen(ByVal Verbinden As Boolean)
        If Verbinden Then
            AddHandler LV1.SelectedIndexChanged, AddressOf LV1_SelectedIndexChanged
            AddHandler LV2.SelectedIndexChanged, AddressOf LV2_SelectedIndexChanged
            AddHandler TV.AfterSelect, AddressOf TV_AfterSelect
        Else
            RemoveHandler LV1.SelectedIndexChanged, AddressOf LV1_SelectedIndexChanged
            RemoveHandler LV2.SelectedIndexChanged, AddressOf LV2_SelectedIndexChanged
            RemoveHandler TV.AfterSelect, AddressOf TV_AfterSelect
        End If
    End Sub

    ''' <summary>
    ''' Selecting a group fills LV2 and moves the tree to the selected instance. The handlers are
    ''' detached meanwhile so the resulting selection changes do not feed back, and Finally
    ''' reattaches them even after an exception.
    ''' </summary>
    Private Sub LV1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Verbindungen(False)
        Try
            LV2_Fuellen()
            TV_Knoten_Auswaehlen()
        Finally
            Verbindungen(True)
        End Try
    End Sub

    ''' <summary>
    ''' A tree selection is mirrored into LV1, LV2 and the path view TV2 under the same detach and
    ''' reattach guard.
    ''' </summary>
    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Verbindungen(False)
        Try
            LV1_Knoten_auswaehlen()
            LV2_Knoten_auswaehlen()
            TV2_Fuellen()
        Finally
            Verbindungen(True)
        End Try
    End Sub

    Private Sub LV2_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Verbindungen(False)
        Try
            TV_Knoten_Auswaehlen()
        Finally
            Verbindungen(True)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the tree to the node of the first selected LV2 instance, optionally after collapsing
    ''' everything, scrolls it to the top and refreshes the path view. Setting SelectedNode raises
    ''' AfterSelect, which is why callers detach the handlers first.
    ''' </summary>
    Public Sub TV_Knoten_Auswaehlen()
        If LV2.SelectedItems.Count > 0 Then
            TV.BeginUpdate()
            If TSBAutoCollapse.Checked Then 'AutoCollapse
                TV.CollapseAll()
            End If
            Dim EigeneCodesize As cEintrag = DirectCast(LV2.SelectedItems(0).Tag, cEintrag)
            TV.SelectedNode = EigeneCodesize.myNode
            TV.TopNode = TV.SelectedNode
            TV.EndUpdate()
            TV2_Fuellen()
        End If
    End Sub

    ''' <summary>
    ''' Finds the LV1 row whose text equals the selected node's text (the group name), selects it,
    ''' refills LV2 and selects the instance that owns that exact node. Only the first matching row
    ''' is used.
    ''' </summary>
    Public Sub LV1_Knoten_auswaehlen()  'Zeigt in Liste 2 die selektierte Eigenschaften
        If TV.SelectedNode Is Nothing Then
            Exit Sub
        End If
        For Each LVI As ListViewItem In LV1.Items
            If LVI.Text = TV.SelectedNode.Text Then
                LVI.Selected = True
                LV1.TopItem = LVI
                LV2_Fuellen()
                For Each LVI2 As ListViewItem In LV2.Items
                    Dim Eigenecodesize As cEintrag = DirectCast(LVI2.Tag, cEintrag)
                    If Eigenecodesize.myNode Is TV.SelectedNode Then
                        LVI2.Selected = True
                        LV2.TopItem = LVI2
                    End If
                Next
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Selects the LV2 item whose entry owns the selected tree node, compared by reference, so
    ''' separate calls of the same routine are told apart.
    ''' </summary>
    Public Sub LV2_Knoten_auswaehlen()  'Zeigt in Liste 2 die selektierte Eigenschaften
        If TV.SelectedNode Is Nothing Then
            Exit Sub
        End If
        For Each LVI2 As ListViewItem In LV2.Items
            Dim Eigenecodesize As cEintrag = DirectCast(LVI2.Tag, cEintrag)
            If Eigenecodesize.myNode Is TV.SelectedNode Then
                LVI2.Selected = True
                LV2.TopItem = LVI2
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shows the path from the top of the tree to the selected node as one chain: it copies the
    ''' selected node, wraps it in a copy of each ancestor up to the root and expands the result.
    ''' The selected node keeps its highlighted image; the ancestors get their normal one.
    ''' </summary>
    Public Sub TV2_Fuellen()
        Dim KN1, KN2 As TreeNode
        If TV.SelectedNode IsNot Nothing Then
            TV2.BeginUpdate()
            TV2.Nodes.Clear()
            KN1 = TV.SelectedNode
            KN2 = New TreeNode(KN1.Text) With {.ImageIndex = KN1.SelectedImageIndex, .SelectedImageIndex = KN1.SelectedImageIndex}
            KN1 = KN1.Parent
            While KN1 IsNot Nothing
                Dim N As New TreeNode(KN1.Text) With {.ImageIndex = KN1.ImageIndex, .SelectedImageIndex = KN1.ImageIndex}
                N.Nodes.Add(KN2)
                KN2 = N
                KN1 = KN1.Parent
            End While
            TV2.Nodes.Add(KN2)
            TV2.ExpandAll()
            TV2.EndUpdate()
        End If
    End Sub


    ''' <summary>
    ''' Keeps the highlighted image only on the selected LV1 row: the previous row gets its node's
    ''' normal image back and the new one gets the node's highlighted image. It is declared with
    ''' Handles, so it runs even while the navigation handlers are detached.
    ''' </summary>
    Private Sub LV1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV1.SelectedIndexChanged     'Soll Das image ändern
        If LV1_Old_Selected IsNot Nothing Then
            Dim El As cEintragListe = DirectCast(LV1_Old_Selected.Tag, cEintragListe)
            'Marken von welcher die markierung entfehrnt wird!
            LV1_Old_Selected.ImageIndex = El.Eintraege(0).myNode.ImageIndex
        End If

        If LV1.SelectedItems.Count > 0 Then
            Dim El As cEintragListe = DirectCast(LV1.SelectedItems(0).Tag, cEintragListe)
            LV1.SelectedItems(0).ImageIndex = El.Eintraege(0).myNode.SelectedImageIndex
            LV1_Old_Selected = LV1.SelectedItems(0)
        Else
            LV1_Old_Selected = Nothing
        End If
    End Sub
    ''' <summary>
    ''' The same image swap for LV2, using the node of each instance.
    ''' </summary>
    Private Sub LV2_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV2.SelectedIndexChanged     'Soll Das image ändern
        If LV2_Old_Selected IsNot Nothing Then 'Marken von welcher die markierung entfehrnt wird!
            Dim Eigenecodesize As cEintrag = DirectCast(LV2_Old_Selected.Tag, cEintrag)
            LV2_Old_Selected.ImageIndex = Eigenecodesize.myNode.ImageIndex
        End If

        If LV2.SelectedItems.Count > 0 Then
            Dim Eigenecodesize As cEintrag = DirectCast(LV2.SelectedItems(0).Tag, cEintrag)
            LV2.SelectedItems(0).ImageIndex = Eigenecodesize.myNode.SelectedImageIndex
            LV2_Old_Selected = LV2.SelectedItems(0)
        Else
            LV2_Old_Selected = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens the instance's file at its line in the main form; relative paths are resolved against
    ''' the profiler file's folder. Entries without a file do nothing.
    ''' </summary>
    Private Sub LV2_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV2.DoubleClick
        If LV2.SelectedItems.Count > 0 Then
            Dim Eigenecodesize As cEintrag = DirectCast(LV2.SelectedItems(0).Tag, cEintrag)
            Dim D As String = Eigenecodesize.Datei.Trim
            If D <> "" Then
                If Not Path.IsPathRooted(D) Then
                    D = Path.Combine(Path.GetDirectoryName(Datei), D)
                    D = Path.GetFullPath(D)
                End If
                Hauptform.JumpToLine(D, Eigenecodesize.Zeile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing by the user only hides the form, so its data and toggles survive and Anzeigen can
    ''' show it again; it really closes only when its owner closes.
    ''' </summary>
    Private Sub FCallTree_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> Windows.Forms.CloseReason.FormOwnerClosing Then
            e.Cancel = True
            Me.Hide()
        End If

    End Sub

    Private Sub TSBCollapse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCollapse.Click
        TV.CollapseAll()
    End Sub

    Private Sub TSBExpand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBExpand.Click
        TV.BeginUpdate()
        TV.ExpandAll()
        TV.EndUpdate()
    End Sub
    ''' <summary>
    ''' Builds IL from the icons in IL2 as pairs: index 2i is icon i drawn 2 pixels in on a 20x16
    ''' canvas, and index 2i+1 is the same icon on the highlight colour. myTreeNode relies on this
    ''' by using even indices for normal images and the next odd index for the selected image.
    ''' </summary>
    Private Sub Imagelist_erzeugen()
        Dim Brush As New SolidBrush(SystemColors.Highlight)
        Dim W As Integer = 20
        Dim H As Integer = 16
        IL.ImageSize = New Size(W, H)
        IL.Images.Clear()
        For i As Integer = 0 To IL2.Images.Count - 1
            Dim B As New Bitmap(W, H)
            Dim G As Graphics = Graphics.FromImage(B)
            IL2.Draw(G, 2, 0, i)
            G.Dispose()
            IL.Images.Add(B)
            B = New Bitmap(W, H)
            G = Graphics.FromImage(B)
            G.FillRectangle(Brush, 0, 0, W, H)
            IL2.Draw(G, 2, 0, i)
            G.Dispose()
            IL.Images.Add(B)
        Next
        Brush.Dispose()
    End Sub

    ''' <summary>
    ''' Clicking any of these toggles enables the update button.
    ''' </summary>
    Private Sub TSBLowInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBLibs.Click, TSBLowInit.Click, TSBInit.Click, TSBEvent.Click, TSBFinish.Click
        'Update Enablen
        TSBUpdate.Enabled = True
    End Sub


    ''' <summary>
    ''' Manual rebuild; the button stays disabled until another toggle is clicked.
    ''' </summary>
    Private Sub TSBUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBUpdate.Click
        doUpdate()
        TSBUpdate.Enabled = False
    End Sub

    ''' <summary>
    ''' Any change of a filter toggle rebuilds every view, since the tree and the groups depend on
    ''' all of them.
    ''' </summary>
    Private Sub TSBLowInit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBLowInit.CheckedChanged, TSBInit.CheckedChanged, TSBEvent.CheckedChanged, TSBFinish.CheckedChanged, TSBShowSystemCalls.CheckedChanged, TSBLibs.CheckedChanged
        doUpdate()
    End Sub

    ''' <summary>
    ''' Group of all entries with one name; Berechne_Summen computes its totals on demand.
    ''' </summary>
    Public Class cEintragListe    'Eine Gruppe von cEinträgen
        Public Summe As Integer = 0
        Public Anzahl As Integer = 0
        Public Eintraege As New List(Of cEintrag) 'Liste aller Einträge
        Public ESumme As Integer = 0
        ''' <summary>
        ''' Subs and functions add up over all calls, so three calls of size 40 give Summe 120.
        ''' Library entries overwrite Summe and ESumme with the current entry's size instead, so a
        ''' library routine called three times with size 40 counts 40. Anzahl counts every entry
        ''' either way.
        ''' </summary>
        Public Sub Berechne_Summen()
            Summe = 0
            Anzahl = 0
            ESumme = 0
            For Each Eintrag As cEintrag In Eintraege
                If Eintrag.Typ = cEintrag.eTyp.tLibSub Or Eintrag.Typ = cEintrag.eTyp.tLibFunction Then
                    Summe = Eintrag.Codesize
                    ESumme = Summe
                Else
                    Summe += Eintrag.Codesize
                    ESumme += Eintrag.EigeneCodesize
                End If
                Anzahl += 1
            Next
        End Sub
        Public Sub ADD(ByVal Eintrag As cEintrag)
            Eintraege.Add(Eintrag)
        End Sub
    End Class


    ''' <summary>
    ''' One profiler line, either a section or a call, with its position, level, sizes and the tree
    ''' node built for it.
    ''' </summary>
    Public Class cEintrag
        Public Enum eAbschnittyp
            Lowinit
            Init
            [Event]
            Finish
            none
        End Enum
        Public Enum eTyp
            tSub
            tFunction
            tLibSub
            tLibFunction
            tAbschnitt
        End Enum
        Public Enum eSpeichertyp
            DRAM_EXTERN = 0
            DM_LOCAL = 1
            EM_LOCAL = 2
        End Enum
        Public Typ As eTyp = cEintrag.eTyp.tSub
        Public Abschnittyp As eAbschnittyp = eAbschnittyp.none
        Public Name As String = ""
        Public Zeile As Integer = -1
        Public Datei As String = ""
        Public Level As Integer = -1
        Public Codesize As Integer = 0           'Gesamte Codesize inclusive aller Ünterfunktionen
        ''' <summary>
        ''' Set in Neuer_Knoten for subs, functions and collapsed system calls; stays 0 for other
        ''' entries.
        ''' </summary>
        Public EigeneCodesize As Integer = 0     'Eigene code size ohne unetrracufnetionen. für funktionen immer 0
        Public SpeicherTyp As eSpeichertyp
        ''' <summary>
        ''' Set on each tree build; Nothing for an entry that was not placed in the current tree.
        ''' </summary>
        Public myNode As myTreeNode
        Public Section As String = ""
        Public isSystemInclude As Boolean 'Annzeigen ob dieser Call in einer System call file stehtd
        Public Quelldatei As String = ""
        Public QuellZeilennummer As Integer = -1
        Public Quelldateiname As String = ""
        Public DateiName As String = ""
        ''' <summary>
        ''' File names are trimmed, and the bare names are derived only when a path is given, so
        ''' DateiName and Quelldateiname stay "" otherwise.
        ''' </summary>
        Public Sub New(ByVal Typ As eTyp, ByVal Name As String, ByVal Zeile As Integer, ByVal Datei As String, ByVal Level As Integer, ByVal Codesize As Integer, ByVal Speichertyp As eSpeichertyp, ByVal Section As String, ByVal isSystemInclude As Boolean, ByVal Abschnittyp As eAbschnittyp, ByVal Quelldatei As String, ByVal QuellZeilennummer As Integer)
            Me.Typ = Typ
            Me.Name = Name
            Me.Zeile = Zeile
            Me.Datei = Datei.Trim
            If Me.Datei <> "" Then
                DateiName = IO.Path.GetFileName(Me.Datei)
            End If
            Me.Level = Level
            Me.Codesize = Codesize
            Me.SpeicherTyp = Speichertyp
            Me.Abschnittyp = Abschnittyp
            Me.Section = Section
            Me.isSystemInclude = isSystemInclude
            Me.Quelldatei = Quelldatei.Trim
            If Me.Quelldatei <> "" Then Quelldateiname = IO.Path.GetFileName(Me.Quelldatei)
            Me.QuellZeilennummer = QuellZeilennummer
        End Sub
    End Class
    ''' <summary>
    ''' Tree node that carries its entry and picks its image pair from the entry's kind.
    ''' </summary>
    Public Class myTreeNode
        Inherits TreeNode
        Public Eintrag As cEintrag
        Public Sub New(ByVal Text As String, ByVal Eintrag As cEintrag)
            Me.Text = Text
            Select Case Eintrag.Typ
                Case cEintrag.eTyp.tAbschnitt
                    Select Case Eintrag.Abschnittyp
                        Case cEintrag.eAbschnittyp.Lowinit : Me.ImageIndex = 0
                        Case cEintrag.eAbschnittyp.Init : Me.ImageIndex = 2
                        Case cEintrag.eAbschnittyp.Event : Me.ImageIndex = 4
                        Case cEintrag.eAbschnittyp.Finish : Me.ImageIndex = 6
                    End Select
                Case cEintrag.eTyp.tSub : Me.ImageIndex = 8
                Case cEintrag.eTyp.tFunction : Me.ImageIndex = 10
                Case cEintrag.eTyp.tLibSub : Me.ImageIndex = 12
                Case cEintrag.eTyp.tLibFunction : Me.ImageIndex = 14
            End Select
            ' The selected image is the highlighted twin at the next index, matching the pairs
            ' built by Imagelist_erzeugen.
            Me.SelectedImageIndex = Me.ImageIndex + 1
            Me.Eintrag = Eintrag
        End Sub

    End Class
    ''' <summary>
    ''' Compares LV1 rows by one column: columns 0 and 5 (name and source file) as text, all others
    ''' as integers. Text that does not parse counts as 0.
    ''' </summary>
    Public Class LV1Sorter
        Implements System.Collections.IComparer
        Private col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            Me.col = column
        End Sub
        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim s1 As String = (DirectCast(x, ListViewItem)).SubItems(col).Text
            Dim s2 As String = (DirectCast(y, ListViewItem)).SubItems(col).Text
            Dim i1 As Integer = 0
            Dim i2 As Integer = 0
            If col = 0 Or col = 5 Then
                Return String.Compare(s1, s2)
            Else
                Integer.TryParse(s1, i1)
                Integer.TryParse(s2, i2)

                If i1 > i2 Then
                    Return 1
                ElseIf i1 < i2 Then
                    Return -1
                Else
                    Return 0
                End If
            End If
        End Function
    End Class

    Private Sub FCallTree_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131230)
    End Sub


    ''' <summary>
    ''' Column widths of both lists are adjusted to the screen DPI once the designer controls exist.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ListViewSpalten_an_DPI_anpassen(LV1)
        ListViewSpalten_an_DPI_anpassen(LV2)
    End Sub

End Class
End Namespace
