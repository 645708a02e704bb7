' Reads a semicolon-separated call-tree file and shows it three ways: as a call tree, as a table
' of call targets with summed code sizes, and as a list of each target's individual calls. Each
' line of the file is either a section marker or one call of a sub, function, library sub or
' library function. Laden parses the file into the flat TreeList in file order, resolving names
' and paths against the parser passed to Anzeigen. doUpdate then rebuilds the tree through the
' recursive Neuer_Knoten, which also groups the shown entries by name into the Hashtable Liste
' that Liste_Fuellen turns into rows. Anzeigen must set Datei and Parser before Laden runs,
' because each entry's lookup uses both; selecting in either list or the tree drives the others,
' with Verbindungen detaching the selection handlers meanwhile so they do not trigger each other.
Imports System.Text
Imports System.IO

Namespace ADbasic5
Public Class FCallTree

    ''' <summary>
    ''' Groups every displayed call with the same name; its totals are only valid after
    ''' Berechne_Summen has run.
    ''' </summary>
    Public Class cEintragListe
        Public Summe As Integer = 0
        Public Anzahl As Integer = 0
        Public Eintraege As New List(Of cEintrag)
        Public ESumme As Integer = 0 ' Eigene Summer

        ''' <summary>
        ''' Recomputes all three totals from zero on each call, so it can be repeated. For subs and
        ''' functions the sizes accumulate: three calls with Codesize 40 and EigeneCodesize 25 give
        ''' Anzahl 3, Summe 120, ESumme 75. For library subs and functions Summe is overwritten
        ''' rather than added, so both totals end as the last entry's Codesize, while Anzahl still
        ''' counts every call.
        ''' </summary>
        Public Sub Berechne_Summen()
            Summe = 0
            Anzahl = 0
            ESumme = 0
            For Each E As cEintrag In Eintraege
                If E.Typ = cEintrag.eTyp.tLibSub Or E.Typ = cEintrag.eTyp.tLibFunction Then
                    Summe = E.Codesize
                    ESumme = Summe
                Else
                    Summe += E.Codesize
                    ESumme += E.EigeneCodesize
                End If
                Anzahl += 1
            Next
        End Sub

        Public Sub ADD(ByVal Eintrag As cEintrag)
            Eintraege.Add(Eintrag)
        End Sub
    End Class

    ''' <summary>
    ''' One line of the call-tree file, either a section marker or one call, with its location,
    ''' nesting depth and code size. myNode links it to the tree node built for it and is Nothing
    ''' while the entry is not shown.
    ''' </summary>
    Public Class cEintrag

        Public Enum eAbschnittyp
            Lowinit
            Init
            [Event]
            Finish
            none
        End Enum

        Public Enum eSpeichertyp
            DRAM_EXTERN
            DM_LOCAL
            EM_LOCAL
        End Enum

        Public Enum eTyp
            tSub
            tFunction
            tLibSub
            tLibFunction
            tAbschnitt
        End Enum

        Public Typ As eTyp = eTyp.tSub
        Public Abschnittyp As eAbschnittyp = eAbschnittyp.none ' Abschnitt (LOWINIT, INIT, EVENT, FINISH)
        Public Name As String = ""
        ''' <summary>
        ''' -1 means no line is known.
        ''' </summary>
        Public Zeile As Integer = -1
        Public Datei As String = ""
        ''' <summary>
        ''' The file's level plus one, so it equals the depth of the tree node the entry becomes,
        ''' with section nodes at depth 0.
        ''' </summary>
        Public Level As Integer = -1
        ''' <summary>
        ''' -1 for section entries and for calls whose line gives no size.
        ''' </summary>
        Public Codesize As Integer = 0
        ''' <summary>
        ''' Set by Neuer_Knoten: Codesize minus the sizes of directly called subs and functions, or
        ''' the whole Codesize when the subtree is hidden.
        ''' </summary>
        Public EigeneCodesize As Integer = 0 ' Sub ohne unter-sub
        Public SpeicherTyp As eSpeichertyp
        Public myNode As myTreeNode
        Public Section As String = "" ' Zu welchem Programmteil gehört das.
        Public isSystemInclude As Boolean
        Public Quelldatei As String = ""
        Public QuellZeilennummer As Integer = -1
        Public Quelldateiname As String = ""
        Public DateiName As String = ""
        ''' <summary>
        ''' Both paths are trimmed, and the bare file names shown in the lists are derived only when
        ''' a path is not empty; otherwise they stay "".
        ''' </summary>
        Public Sub New(ByVal Typ As eTyp, ByVal Name As String, ByVal Zeile As Integer, ByVal Datei As String, ByVal Level As Integer, ByVal Codesize As Integer, ByVal Speichertyp As eSpeichertyp, ByVal Section As String, ByVal isSystemInclude As Boolean, ByVal Abschnittyp As eAbschnittyp, ByVal Quelldatei As String, ByVal QuellZeilennummer As Integer)
            Me.Typ = Typ
            Me.Name = Name
            Me.Zeile = Zeile
            Me.Datei = Datei.Trim
            If Me.Datei <> "" Then
                DateiName = System.IO.Path.GetFileName(Me.Datei)
            End If
            Me.Level = Level
            Me.Codesize = Codesize
            Me.SpeicherTyp = Speichertyp
            Me.Abschnittyp = Abschnittyp
            Me.Section = Section
            Me.isSystemInclude = isSystemInclude
            Me.Quelldatei = Quelldatei.Trim
            If Me.Quelldatei <> "" Then
                Me.Quelldateiname = System.IO.Path.GetFileName(Me.Quelldatei)
            End If
            Me.QuellZeilennummer = QuellZeilennummer
        End Sub
    End Class

    ''' <summary>
    ''' Encoding used to read the call-tree file.
    ''' </summary>
    Private Encoding As System.Text.Encoding = System.Text.Encoding.GetEncoding("iso8859-1")
    Private TreeList As New List(Of cEintrag) ' Hier bleiben die Einträge so wie bei der Erzeugung
    ''' <summary>
    ''' Keyed by entry name (case-sensitive), one cEintragListe per name. It holds only entries that
    ''' Neuer_Knoten actually put into the tree, so filtered calls are not counted.
    ''' </summary>
    Private Liste As New Hashtable  ' Hier gibt es Zusammenfassungen
    ''' <summary>
    ''' Rows whose icons were switched to the highlighted variant; they are switched back when the
    ''' selection moves.
    ''' </summary>
    Dim LV1_Old_Selected As ListViewItem = Nothing
    Dim LV2_Old_Selected As ListViewItem = Nothing

    Private Hauptform As FHauptform = Nothing
    Private Datei As String = ""
    Private Parser As AlreVia.AdwinParser
    ''' <summary>
    ''' Read once when the form is created; decides whether the system-call toggle is offered.
    ''' </summary>
    Dim ADwinSuper As Boolean = FProcessOptions.blnADwinSuper

    ''' <summary>
    ''' Sorts LV1 by the clicked column. The name and source-file columns (0 and 5) compare as text,
    ''' the others as integers, with a cell that does not parse counting as 0.
    ''' </summary>
    Public Class LV1Sorter
        Implements IComparer
        Private col As Integer

        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
            Dim S1 As String = CType(x, ListViewItem).SubItems(col).Text
            Dim S2 As String = CType(y, ListViewItem).SubItems(col).Text
            If col = 0 Or col = 5 Then
                Return String.Compare(S1, S2)
            Else
                Dim V1 As Integer = 0, V2 As Integer = 0
                Integer.TryParse(S1, V1)
                Integer.TryParse(S2, V2)
                If V1 > V2 Then Return 1
                If V1 < V2 Then Return -1
                Return 0
            End If
        End Function
    End Class

    ''' <summary>
    ''' Tree node that carries its entry and picks its icon from the entry type. Icons sit at even
    ''' indices with the highlighted variant at the next odd index, matching the pairs built by
    ''' Imagelist_erzeugen: index 8 for a sub is source image 4, and 9 is its highlighted copy.
    ''' </summary>
    Public Class myTreeNode
        Inherits TreeNode
        Public Eintrag As cEintrag
        Public Sub New(ByVal Text As String, ByVal Eintrag As cEintrag)
            Me.Text = Text
            Select Case Eintrag.Typ
                Case cEintrag.eTyp.tAbschnitt ' 20080225
                    Select Case Eintrag.Abschnittyp
                        Case cEintrag.eAbschnittyp.Lowinit
                            Me.ImageIndex = 0
                        Case cEintrag.eAbschnittyp.Init
                            Me.ImageIndex = 2
                        Case cEintrag.eAbschnittyp.Event
                            Me.ImageIndex = 4
                        Case cEintrag.eAbschnittyp.Finish
                            Me.ImageIndex = 6
                    End Select
                Case cEintrag.eTyp.tSub
                    Me.ImageIndex = 8
                Case cEintrag.eTyp.tFunction
                    Me.ImageIndex = 10
                Case cEintrag.eTyp.tLibSub
                    Me.ImageIndex = 12
                Case cEintrag.eTyp.tLibFunction
                    Me.ImageIndex = 14
            End Select
            Me.SelectedImageIndex = Me.ImageIndex + 1
            Me.Eintrag = Eintrag
        End Sub
    End Class


    ''' <summary>
    ''' Sucht nach dem Eintrag mit allen Namen im ADwin Parser
    ''' </summary>
    ''' <param name="Name">Name</param>
    ''' <returns>Name des Eintrags im Parser</returns>
    Public Function SucheImParser(ByVal Typ As cEintrag.eTyp, ByVal Name As String, ByRef isSystemInclude As Boolean) As String
        ' Looks the lower-cased name up in each include structure in parser order. It returns the
        ' first entry whose library flag and sub/function kind match Typ, which yields the name in
        ' the parser's own spelling, and isSystemInclude then carries the flag of the structure
        ' where it was found. If nothing matches, isSystemInclude is reset to False and the name
        ' comes back unchanged.
        Dim dateiname As String = ""
        For Each DEV As AlreVia.ClassStruktur In Parser.IncludeStrukturListe
            Dim ENTRYS As List(Of AlreVia.ClassStruktur.ClassStrukturEintrag) = DEV.HT(Name.ToLower)
            If Not ENTRYS Is Nothing Then
                isSystemInclude = DEV.isSystemInclude
                For Each ENTRY As AlreVia.ClassStruktur.ClassStrukturEintrag In ENTRYS
                    If ENTRY.isLIB Then ' Lib Funktion oder sub
                        If Typ = cEintrag.eTyp.tLibFunction And ENTRY.EintragTyp = AlreVia.ClassStruktur.eStrukturEintragTyp.Function Then
                            Return ENTRY.Name
                        ElseIf Typ = cEintrag.eTyp.tLibSub And ENTRY.EintragTyp = AlreVia.ClassStruktur.eStrukturEintragTyp.Sub Then
                            Return ENTRY.Name
                        End If
                    Else ' kein Lib
                        If Typ = cEintrag.eTyp.tFunction And ENTRY.EintragTyp = AlreVia.ClassStruktur.eStrukturEintragTyp.Function Then
                            Return ENTRY.Name
                        ElseIf Typ = cEintrag.eTyp.tSub And ENTRY.EintragTyp = AlreVia.ClassStruktur.eStrukturEintragTyp.Sub Then
                            Return ENTRY.Name
                        End If
                    End If
                Next
            End If
        Next
        isSystemInclude = False
        Return Name
    End Function

    Public Function SucheDateinameImParser(ByVal Dateiname As String) As String
        ' Blank names give "". A relative name is resolved against the folder of the call-tree
        ' file and compared case-insensitively with each include's full path. On a hit the
        ' include's own spelling is returned; otherwise the argument comes back as passed, not the
        ' resolved path. For example, "lib\a.inc" next to "C:\p\x.txt" is compared as
        ' "c:\p\lib\a.inc".
        If Dateiname.Trim = "" Then Return ""
        Dim Voll As String = Dateiname
        If Not System.IO.Path.IsPathRooted(Voll) Then
            Voll = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(Datei), Voll)
            Voll = System.IO.Path.GetFullPath(Voll)
        End If
        Voll = Voll.ToLower
        For Each Fil As AlreVia.ClassStruktur In Parser.IncludeStrukturListe
            Dim F As String = System.IO.Path.Combine(Fil.Pfad, Fil.Filename)
            If F.ToLower = Voll Then
                Return F ' Gleich gefunden
            End If
        Next
        Return Dateiname ' Nicht gefunden
    End Function

    ''' <summary>
    ''' Normalises one parsed line and appends it to TreeList. Section entries keep their display
    ''' name, other names are replaced by the parser's spelling, and both paths by the matching
    ''' include path.
    ''' </summary>
    Public Sub Neuer_Treelisteintrag(ByVal Typ As cEintrag.eTyp, ByVal Name As String, ByVal Zeile As Integer, ByVal Datei As String, ByVal Level As Integer, ByVal Codesize As Integer, ByVal Speichertyp As cEintrag.eSpeichertyp, _
                                     ByVal Section As String, ByVal Abschnittyp As cEintrag.eAbschnittyp, ByVal Quelldatei As String, ByVal QuellZeilennummer As Integer)
        ' Stays False for sections, so a section never hides its subtree.
        Dim isSystemInclude As Boolean = False
        If Typ <> cEintrag.eTyp.tAbschnitt Then
            Name = SucheImParser(Typ, Name, isSystemInclude)
        End If
        Datei = SucheDateinameImParser(Datei)
        Quelldatei = SucheDateinameImParser(Quelldatei)
#If DEBUG Then
        If isSystemInclude Then
            Debug.WriteLine("System " & Name)
        End If
#End If
        TreeList.Add(New cEintrag(Typ, Name, Zeile, Datei, Level, Codesize, Speichertyp, Section, isSystemInclude, Abschnittyp, Quelldatei, QuellZeilennummer))
    End Sub

    ''' <summary>
    ''' Only an existing file is loaded; otherwise an info dialog is shown and nothing changes. The
    ''' image list is rebuilt on each call, and the form, which is hidden rather than closed, is
    ''' shown only when it is not already visible.
    ''' </summary>
    Public Sub Anzeigen(ByVal F As FHauptform, ByVal Datei As String, ByVal Parser As AlreVia.AdwinParser)
        If System.IO.File.Exists(Datei) Then
            Imagelist_erzeugen()
            Me.Datei = Datei
            Hauptform = F
            Me.Parser = Parser
            If Not Me.Visible Then
                MyBase.Show(F)
            End If
            ' Without ADwinSuper the system-call button is hidden and unchecked, so calls into
            ' system includes are always shown collapsed to their own node.
            TSBShowSystemCalls.Visible = ADwinSuper
            If Not ADwinSuper Then
                TSBShowSystemCalls.Checked = False
            End If
            Laden(Datei)
        Else
            InfoDialog(eInfo.KeinProfilerFile)
        End If
    End Sub


    ''' <summary>
    ''' Adds an entry to the group for its name, creating the group on the first occurrence.
    ''' Hashtable.Item gives Nothing for a missing key, so the lookup does not throw.
    ''' </summary>
    Public Sub Neuer_Eintrag(ByVal Eintrag As cEintrag)
        Dim Liste As cEintragListe = Me.Liste.Item(Eintrag.Name)
        If Liste Is Nothing Then
            Liste = New cEintragListe()
            Me.Liste.Add(Eintrag.Name, Liste)
        End If
        Liste.ADD(Eintrag)
    End Sub

    ''' <summary>
    ''' Maps the memory-type text of a section line; any unknown text falls back to DM_LOCAL.
    ''' </summary>
    Private Function StringNachSpeichertyp(ByVal S As String) As cEintrag.eSpeichertyp
        Dim S1 As String = S.Trim
        If S1 = "DRAM_EXTERN" Then Return cEintrag.eSpeichertyp.DRAM_EXTERN
        If S1 = "DM_LOCAL" Then Return cEintrag.eSpeichertyp.DM_LOCAL
        If S1 = "EM_LOCAL" Then Return cEintrag.eSpeichertyp.EM_LOCAL
        Return cEintrag.eSpeichertyp.DM_LOCAL
    End Function

    ''' <summary>
    ''' Parses the whole file into TreeList, then rebuilds all views through doUpdate. Each line is
    ''' split at ';'; lines with fewer than six fields, or with an unknown type code in field 1, are
    ''' ignored.
    ''' </summary>
    Private Sub Laden(ByVal Datei As String)
        TSLPfad.Text = Datei
        TSLDatum.Text = System.IO.File.GetCreationTime(Datei).ToString

        ' Listen löschen
        TreeList.Clear()
        Liste.Clear()
        Dim Zeile() As String

        Dim Name As String
        Dim Pfad As String
        Dim ZNummer As Integer
        Dim Codesize As Integer
        Dim Level As Integer

        Dim Zeilen As String() = System.IO.File.ReadAllLines(Datei, Encoding) ' 20080225

        ' Var zum leisentransport der Globalen section info
        Dim S_SpeicherTyp As cEintrag.eSpeichertyp = cEintrag.eSpeichertyp.DM_LOCAL
        Dim S_Section As String = ""
        Dim S_Abschnittyp As cEintrag.eAbschnittyp

        ' Source 20080225
        Dim SDatei As String = ""
        Dim SZeilennummer As Integer = -1

        Dim Zeilentyp As cEintrag.eTyp

        ' 20080225 Sonst Dateien ohne source info können es nutzen.
        For Each Line As String In Zeilen
            'A sMod Name Datei Zeile Codesize [Speichertyp Section] 
            Zeile = Line.Trim.Split(";"c)
            If Zeile.GetLength(0) >= 6 Then
                ' Kleinschrieben wegen vergleich im parser
                Zeile(2) = Zeile(2).ToLower
                Select Case Zeile(1).ToUpper
                    Case "MS" ' MS ; name ; dateiname ; linie ; level ; csize [CS_CS_CS ; SECTION]
                        Zeilentyp = cEintrag.eTyp.tSub
                    Case "MF" ' MF ; name ; dateiname ; linie ; level ; csize [CS_CS_CS ; SECTION]
                        Zeilentyp = cEintrag.eTyp.tFunction
                    Case "LS" ' LS ; name ; dateiname ; linie ; level ; csize [CS_CS_CS ; SECTION]
                        Zeilentyp = cEintrag.eTyp.tLibSub
                    Case "LF" ' LF ; name ; dateiname ; linie ; level ; csize [CS_CS_CS ; SECTION]
                        Zeilentyp = cEintrag.eTyp.tLibFunction
                    Case "S" ' Section section type 'S ; INIT ; DM_LOC'
                        ' On an S line, field 2 is the section name and field 3 its memory type.
                        S_SpeicherTyp = StringNachSpeichertyp(Zeile(3))
                        S_Abschnittyp = cEintrag.eAbschnittyp.none
                        ' Abschnitt section
                        S_Section = Zeile(2)
                        Select Case S_Section.ToUpper
                            Case "LOWINIT"
                                S_Abschnittyp = cEintrag.eAbschnittyp.Lowinit
                            Case "INIT"
                                S_Abschnittyp = cEintrag.eAbschnittyp.Init
                            Case "EVENT"
                                S_Abschnittyp = cEintrag.eAbschnittyp.Event
                            Case "FINISH"
                                S_Abschnittyp = cEintrag.eAbschnittyp.Finish
                        End Select
                        ' Capitalises the first letter of the lower-cased section name, so "event"
                        ' becomes "Event". The section entry is then shown as that name, a colon,
                        ' five spaces and the memory type.
                        S_Section = S_Section.Substring(0, 1).ToUpper & S_Section.Substring(1)
                        Neuer_Treelisteintrag(cEintrag.eTyp.tAbschnitt, S_Section & ":     " & Zeile(3), -1, "", 1, -1, S_SpeicherTyp, "", S_Abschnittyp, "", -1)
                    Case Else
                        Continue For
                End Select
                'A sMod Name Datei Zeile Codesize [Speichertyp Section] Quelldatei Quellzeilennummer
                Name = Zeile(2)
                ZNummer = -1
                Pfad = ""
                ' Require no section allowed
                If Zeile(3) <> "" Then
                    Integer.TryParse(Zeile(3), ZNummer)
                    Pfad = Zeile(4)
                End If
                ' A line whose level in field 5 does not parse is dropped. Optional field 6 is the
                ' code size (-1 if absent, 0 if not numeric), and fields 7 and 8 hold the source
                ' line and source file, used only when at least nine fields exist.
                If Integer.TryParse(Zeile(5), Level) Then
                    Codesize = -1
                    If Zeile.GetLength(0) > 6 Then Integer.TryParse(Zeile(6), Codesize)
                    ' Quellzeilennummer und Quelldatei mit gespeichert
                    If Zeile.GetLength(0) >= 9 Then
                        Dim i As Integer
                        If Integer.TryParse(Zeile(7), i) Then
                            SZeilennummer = i
                        Else
                            SZeilennummer = -1
                        End If
                        SDatei = Zeile(8)
                    Else
                        SDatei = ""
                        SZeilennummer = -1
                    End If
                    ' Level + 1: a call at file level 0 gets level 1, one more than the depth 0 of
                    ' the section node it is attached under.
                    Neuer_Treelisteintrag(Zeilentyp, Name, ZNummer, Pfad, Level + 1, Codesize, S_SpeicherTyp, S_Section, cEintrag.eAbschnittyp.none, SDatei, SZeilennummer)
                End If
            End If
            ' Sonst nix machen.
        Next

        doUpdate()

    End Sub

    ''' <summary>
    ''' Read cursor into TreeList shared by all recursion levels of Neuer_Knoten. Each call consumes
    ''' entries and leaves it on the first entry it could not place, which the calling level then
    ''' examines; TreeAnzeigen resets it to 0.
    ''' </summary>
    Private Pos As Integer

    ''' <summary>
    ''' Builds nodes under Root from TreeList, starting at Pos. A call entry is attached only when
    ''' its Level is Root's depth plus one; any other level ends this call and leaves the entry to
    ''' an outer one. Section entries are added at the top of TV, and the first call passes Nothing
    ''' as Root, so the list is expected to begin with a section entry.
    ''' </summary>
    Public Sub Neuer_Knoten(ByVal Root As myTreeNode)

        ' Den Knoten als layer 1 anlegen.
        ' in den baum einfügen.
        While Pos < TreeList.Count
            Dim Eintrag As cEintrag = TreeList(Pos)
            ' Cleared first so that an entry filtered out in this build keeps no node from an
            ' earlier one.
            Eintrag.myNode = Nothing

            ' Hidden library calls are skipped one entry at a time.
            If (Eintrag.Typ = cEintrag.eTyp.tLibSub Or Eintrag.Typ = cEintrag.eTyp.tLibFunction) AndAlso Not TSBLibs.Checked Then
                ' Lib Funktion nicht anzeigen
                Pos += 1
                Continue While

            Else
                If Eintrag.Typ = cEintrag.eTyp.tAbschnitt Then ' 20080225 
                    ' Abschnitt
                    Dim Anzeigen As Boolean = False
                    Select Case Eintrag.Abschnittyp
                        Case cEintrag.eAbschnittyp.Lowinit
                            Anzeigen = TSBLowInit.Checked
                        Case cEintrag.eAbschnittyp.Init ' 20080225
                            Anzeigen = TSBInit.Checked
                        Case cEintrag.eAbschnittyp.Event
                            Anzeigen = TSBEvent.Checked
                        Case cEintrag.eAbschnittyp.Finish
                            Anzeigen = TSBFinish.Checked
                    End Select
                    If Anzeigen Then
                        Dim Knoten As New myTreeNode(Eintrag.Name, Eintrag)
                        Pos += 1
                        TV.Nodes.Add(Knoten)
                        ' The section's calls are built by recursion; a section that ends up with
                        ' no children is removed again.
                        Neuer_Knoten(Knoten)
                        If Knoten.Nodes.Count = 0 Then
                            TV.Nodes.Remove(Knoten)
                        End If
                    Else
                        ' Zum nächsten Abschnitt springen
                        For I As Integer = Pos + 1 To TreeList.Count - 1
                            If TreeList(I).Typ = cEintrag.eTyp.tAbschnitt Then
                                Pos = I
                                GoTo Gefunden
                            End If
                        Next
                        ' Am Ende der Liste.
                        Exit While
                    End If

                Else
                    ' Root.Level is the TreeNode depth; for example, a section node has depth 0,
                    ' so its direct calls need Level 1.
                    If Eintrag.Level = Root.Level + 1 Then

                        Pos += 1

                        ' Normaler Eintrag
                        Dim Knoten As myTreeNode = Nothing
                        Dim s As String = Eintrag.Name

                        Select Case Eintrag.Typ
                            Case cEintrag.eTyp.tSub
                                Knoten = New myTreeNode(s, Eintrag)
                            Case cEintrag.eTyp.tFunction
                                Knoten = New myTreeNode(s, Eintrag)
                            Case cEintrag.eTyp.tLibSub
                                Knoten = New myTreeNode(s, Eintrag)
                            Case cEintrag.eTyp.tLibFunction
                                Knoten = New myTreeNode(s, Eintrag)
                        End Select

                        ' Stored so that list rows can find and select this node and reuse its
                        ' icon.
                        Eintrag.myNode = Knoten

                        Root.Nodes.Add(Knoten)
                        ' Only placed entries join the Liste groups, and only after myNode is set,
                        ' which Liste_Fuellen and LV2_Fuellen rely on.
                        Neuer_Eintrag(Eintrag) ' Neuer eintrag in der Liste
                        ' Eig knoten aufnehmen
                        ' 20080225
                        If Eintrag.isSystemInclude AndAlso Not TSBShowSystemCalls.Checked Then
                            ' Überspringen
                            ' Eigene größe setzen
                            Knoten.Eintrag.EigeneCodesize = Knoten.Eintrag.Codesize
                            ' Alles überspringen
                            For I As Integer = Pos To TreeList.Count - 1
                                ' When system calls are hidden, the callee's subtree is skipped by
                                ' moving Pos to the next entry at the same or a lower level, or to
                                ' the end of the list.
                                If TreeList(I).Level <= Eintrag.Level Then
                                    Pos = I
                                    GoTo Gefunden
                                End If
                            Next
                            Pos = TreeList.Count
                        Else
                            ' Children are built first so that their sizes are known below.
                            Neuer_Knoten(Knoten)
                            If Eintrag.Typ = cEintrag.eTyp.tSub Or Eintrag.Typ = cEintrag.eTyp.tFunction Then
                                ' Own size is Codesize minus the Codesize of direct sub and
                                ' function children, while library children stay in the own size.
                                ' For example, Codesize 100 with a called sub of 30, a function of
                                ' 20 and a library sub of 10 gives 50.
                                Dim SummeSub As Integer = 0
                                For Each Kind As myTreeNode In Knoten.Nodes
                                    If (Kind.Eintrag.Typ = cEintrag.eTyp.tSub Or Kind.Eintrag.Typ = cEintrag.eTyp.tFunction) Then
                                        SummeSub += Kind.Eintrag.Codesize
                                    End If
                                Next
                                Knoten.Eintrag.EigeneCodesize = Knoten.Eintrag.Codesize - SummeSub
                            End If
                            Neuer_Knoten(Knoten)
                        End If
                    Else
                        ' An entry at another level belongs to an outer caller; Pos stays on it
                        ' for that caller's loop.
                        Exit While
                    End If

                End If
' Jumps land here to continue the loop with Pos already moved.
Gefunden:

            End If
        End While
    End Sub

    ''' <summary>
    ''' Clears the tree and rebuilds it from the start of TreeList, with repainting suspended during
    ''' the build.
    ''' </summary>
    Public Sub TreeAnzeigen()

        TV.BeginUpdate()
        TV.Nodes.Clear()
        Pos = 0
        Neuer_Knoten(Nothing)
        TV.EndUpdate()
    End Sub

    ''' <summary>
    ''' Fills LV1 with one row per name group: calls, total size, total own size, average own size
    ''' and source file. Library groups are left out while libraries are hidden, and the name, icon
    ''' and source file come from the group's first entry.
    ''' </summary>
    Public Sub Liste_Fuellen()
        LV1.BeginUpdate()
        LV1.Items.Clear()
        Dim Eintrag As cEintragListe
        For Each D As DictionaryEntry In Liste
            Eintrag = D.Value
            If (Eintrag.Eintraege(0).Typ = cEintrag.eTyp.tLibSub Or Eintrag.Eintraege(0).Typ = cEintrag.eTyp.tLibFunction) And Not TSBLibs.Checked Then
            Else
                Dim it As New ListViewItem(Eintrag.Eintraege(0).Name)
                Eintrag.Berechne_Summen()
                it.SubItems.Add(Eintrag.Anzahl.ToString)
                it.SubItems.Add(Eintrag.Summe.ToString)
                it.SubItems.Add(Eintrag.ESumme.ToString)
                If Eintrag.Eintraege(0).Typ = cEintrag.eTyp.tFunction Or Eintrag.Eintraege(0).Typ = cEintrag.eTyp.tSub Then
                    ' Average own size per call, rounded by the "0" format: ESumme 75 over 3 calls
                    ' shows 25. Library groups repeat ESumme here, since it already is the size of
                    ' a single entry.
                    it.SubItems.Add((Eintrag.ESumme / Eintrag.Anzahl).ToString("0"))
                Else
                    it.SubItems.Add(Eintrag.ESumme.ToString)
                End If
                it.SubItems.Add(Eintrag.Eintraege(0).Quelldateiname)

                it.ImageIndex = Eintrag.Eintraege(0).myNode.ImageIndex
                ' The group is kept in Tag so the selection handlers can reach its calls.
                it.Tag = D.Value
                LV1.Items.Add(it)
            End If
        Next
        LV1.EndUpdate()
    End Sub

    ''' <summary>
    ''' Full rebuild. Handlers are detached so clearing and refilling fires none of the
    ''' cross-selection logic, and the tree is built before the list because building it fills Liste
    ''' and sets myNode. Saved selections are dropped because their rows are gone; RemoveHandler of
    ''' a handler not yet attached does nothing on the first call.
    ''' </summary>
    Private Sub doUpdate()
        Verbindungen(False)
        Liste.Clear()
        TV.Nodes.Clear()
        LV1.Items.Clear()
        LV2.Items.Clear()
        Me.LV1_Old_Selected = Nothing
        Me.LV2_Old_Selected = Nothing


        TreeAnzeigen()
        Liste_Fuellen()
        ' Counts all tree nodes, sections included.
        SLAnzahl.Text = "count: " & TV.GetNodeCount(True)
        Verbindungen(True)
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

    End Sub

    ''' <summary>
    ''' Each click installs a new sorter for the clicked column.
    ''' </summary>
    Private Sub LV1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles LV1.ColumnClick
        LV1.ListViewItemSorter = New LV1Sorter(e.Column)
        LV1.Sort()
    End Sub

    ''' <summary>
    ''' Shows the individual calls of the LV1 row when exactly one row is selected; otherwise LV2
    ''' keeps its rows. The line column stays empty for calls without a file, and the first row is
    ''' selected, so choosing a name in LV1 leads to its first call in the tree.
    ''' </summary>
    Public Sub LV2_Fuellen()
        LV2.BeginUpdate()
        If LV1.SelectedItems.Count = 1 Then
            Dim Eintrag As cEintragListe = LV1.SelectedItems(0).Tag
            LV2.Items.Clear()
            For Each E As cEintrag In Eintrag.Eintraege
                Dim it As New ListViewItem(E.Name)
                it.SubItems.Add(E.DateiName)
                it.SubItems.Add(If(E.Datei <> "", E.Zeile.ToString, ""))
                it.SubItems.Add(E.Codesize.ToString)
                it.SubItems.Add(E.EigeneCodesize.ToString)
                it.SubItems.Add(E.Section)

                it.Tag = E
                it.ImageIndex = E.myNode.ImageIndex
                LV2.Items.Add(it)
            Next
            If LV2.Items.Count > 0 Then
                LV2.Items(0).Selected = True
            End If
        End If
        LV2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Attaches or detaches the three cross-selection handlers together; callers keep the calls
    ''' paired, because attaching twice would run a handler twice per event.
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
    ''' LV2_Fuellen selects the first call, then TV_Knoten_Auswaehlen selects that call's node.
    ''' Handlers stay detached meanwhile and are reattached in Finally, even on error.
    ''' </summary>
    Private Sub LV1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Verbindungen(False)
        Try
            ' Liste 2 füllen
            'Knoten auswählen
            LV2_Fuellen()
            TV_Knoten_Auswaehlen()
        Finally
            Verbindungen(True)
        End Try
    End Sub

    ' Knoten wurde gewählt
    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        ' From the tree to the lists: select the matching name and call rows, then redraw the path
        ' in TV2.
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
        ' Selecting a call selects its node in the tree.
        Verbindungen(False)
        Try
            TV_Knoten_Auswaehlen()
        Finally
            Verbindungen(True)
        End Try
    End Sub

    ''' <summary>
    ''' Fällt den Tree zusammen, und füllt den Anderen mit passenden Eintrag.
    ''' </summary>
    Public Sub TV_Knoten_Auswaehlen()
        ' Optionally collapses the tree first so only the path to the chosen call is open; putting
        ' the node at the top keeps it in view.
        If LV2.SelectedItems.Count > 0 Then
            TV.BeginUpdate()
            If TSBAutoCollapse.Checked Then TV.CollapseAll()
            Dim Eintrag As cEintrag = LV2.SelectedItems(0).Tag
            TV.SelectedNode = Eintrag.myNode
            TV.TopNode = TV.SelectedNode
            TV.EndUpdate()
            TV2_Fuellen()

        End If
    End Sub

    Public Sub LV1_Knoten_auswaehlen()
        ' Finds the LV1 row by the node's text, which equals the entry name for calls; section
        ' nodes carry "name: memory type" text and match no row. It then refills LV2 for that row
        ' and selects the call whose node is the selected one.
        If Not TV.SelectedNode Is Nothing Then
            For Each LVI As ListViewItem In LV1.Items
                If LVI.Text = TV.SelectedNode.Text Then
                    ' Gefunden

                    LVI.Selected = True
                    LV1.TopItem = LVI

                    LV2_Fuellen()
                    For Each CI As ListViewItem In LV2.Items
                        Dim E As cEintrag = CI.Tag
                        If E.myNode Is TV.SelectedNode Then
                            CI.Selected = True
                            LV2.TopItem = CI
                        End If
                    Next
                    Exit For
                End If
            Next
        End If
    End Sub

    Public Sub LV2_Knoten_auswaehlen()
        ' Selects the LV2 row whose entry belongs to the selected node; no row matches when LV2
        ' shows a different name group.
        If Not TV.SelectedNode Is Nothing Then
            For Each CI As ListViewItem In LV2.Items
                Dim E As cEintrag = CI.Tag
                If E.myNode Is TV.SelectedNode Then
                    CI.Selected = True
                    LV2.TopItem = CI
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Draws the path from the top to the selected node as a chain of new nodes in TV2, for example
    ''' Event, main and foo nested inside each other. The selected node shows its highlighted icon
    ''' and its ancestors their normal ones.
    ''' </summary>
    Public Sub TV2_Fuellen()
        If TV.SelectedNode Is Nothing Then Exit Sub
        TV2.BeginUpdate()
        TV2.Nodes.Clear()
        Dim TN2 As TreeNode = TV.SelectedNode
        Dim Node As New TreeNode(TN2.Text)

        Node.ImageIndex = TN2.SelectedImageIndex
        Node.SelectedImageIndex = TN2.SelectedImageIndex

        TN2 = TN2.Parent
        While Not TN2 Is Nothing
            Dim Node2 As New TreeNode(TN2.Text)
            Node2.ImageIndex = TN2.ImageIndex
            Node2.SelectedImageIndex = TN2.ImageIndex
            Node2.Nodes.Add(Node)
            Node = Node2
            TN2 = TN2.Parent
        End While
        TV2.Nodes.Add(Node)
        TV2.ExpandAll()
        TV2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Wired with Handles, so it runs even while Verbindungen has detached the other handlers. It
    ''' switches the selected row to the highlighted icon of its pair and restores the previous
    ''' row's normal icon.
    ''' </summary>
    Private Sub LV1_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV1.SelectedIndexChanged
        If Not LV1_Old_Selected Is Nothing Then
            Dim S As cEintragListe = LV1_Old_Selected.Tag
            LV1_Old_Selected.ImageIndex = S.Eintraege(0).myNode.ImageIndex
        End If
        If LV1.SelectedItems.Count > 0 Then
            Dim S As cEintragListe = LV1.SelectedItems(0).Tag
            LV1.SelectedItems(0).ImageIndex = S.Eintraege(0).myNode.SelectedImageIndex
            Me.LV1_Old_Selected = LV1.SelectedItems(0)
        Else
            Me.LV1_Old_Selected = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Same icon swap for LV2, using the row's own entry.
    ''' </summary>
    Private Sub LV2_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LV2.SelectedIndexChanged
        If Not LV2_Old_Selected Is Nothing Then
            Dim S As cEintrag = LV2_Old_Selected.Tag
            LV2_Old_Selected.ImageIndex = S.myNode.ImageIndex
        End If
        If LV2.SelectedItems.Count > 0 Then
            Dim S As cEintrag = LV2.SelectedItems(0).Tag
            LV2.SelectedItems(0).ImageIndex = S.myNode.SelectedImageIndex
            Me.LV2_Old_Selected = LV2.SelectedItems(0)
        Else
            Me.LV2_Old_Selected = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Opens the call's file at its line in the main form, resolving a relative path against the
    ''' folder of the call-tree file; calls without a file do nothing.
    ''' </summary>
    Private Sub LV2_DoubleClick(ByVal sender As System.Object, ByVal ev As System.EventArgs) Handles LV2.DoubleClick
        If LV2.SelectedItems.Count > 0 Then
            Dim E As cEintrag = LV2.SelectedItems(0).Tag
            Dim dateiname As String = E.Datei.Trim
            If dateiname <> "" Then
                If Not System.IO.Path.IsPathRooted(dateiname) Then
                    dateiname = Path.Combine(System.IO.Path.GetDirectoryName(Datei), dateiname)
                    dateiname = System.IO.Path.GetFullPath(dateiname)
                End If
                Hauptform.JumpToLine(dateiname, E.Zeile)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing by the user only hides the form, so Anzeigen can show the same instance again; it
    ''' really closes only when its owner closes.
    ''' </summary>
    Private Sub FCallTree_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason <> CloseReason.FormOwnerClosing Then
            e.Cancel = True
            MyBase.Hide()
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


    Private Sub Imagelist_erzeugen()
        Dim BG As Brush = New SolidBrush(System.Drawing.SystemColors.Highlight)
        Dim width As Integer = 20
        Dim height As Integer = 16
        IL.ImageSize = New System.Drawing.Size(width, height)
        IL.Images.Clear()
        Dim bmp As Bitmap
        Dim g As Graphics
        For I As Integer = 0 To IL2.Images.Count - 1 Step 1
            bmp = New Bitmap(width, height)
            g = Graphics.FromImage(bmp)
            IL2.Draw(g, 2, 0, I)
            g.Dispose()
            IL.Images.Add(bmp)

            ' Selected bmp
            bmp = New Bitmap(width, height)
            g = Graphics.FromImage(bmp)
            g.FillRectangle(BG, 0, 0, width, height)
            IL2.Draw(g, 2, 0, I)
            g.Dispose()
            IL.Images.Add(bmp)
        Next
        BG.Dispose()
    End Sub

    ''' <summary>
    ''' Clicking a filter button only enables Update; TSBUpdate_Click rebuilds and disables it
    ''' again.
    ''' </summary>
    Private Sub TSBLowInit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBLibs.Click, TSBEvent.Click, TSBFinish.Click, TSBInit.Click, TSBLowInit.Click
        TSBUpdate.Enabled = True
    End Sub

    Private Sub TSBUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBUpdate.Click
        doUpdate()
        TSBUpdate.Enabled = False
    End Sub

    ''' <summary>
    ''' Changing any filter, or the system-call button, rebuilds all views immediately.
    ''' </summary>
    Private Sub TSBLowInit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSBLibs.CheckedChanged, TSBShowSystemCalls.CheckedChanged, TSBEvent.CheckedChanged, TSBFinish.CheckedChanged, TSBInit.CheckedChanged, TSBLowInit.CheckedChanged
        doUpdate()
    End Sub

    Private Sub FCallTree_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131230)
    End Sub
End Class
End Namespace
