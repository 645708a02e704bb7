' Collects where numbered Par, FPar and Data variables are used across scanned source files, and
' shows those usages. Parse loads a file into an editor control and hands this instance to the
' parser. Eintragen and doEintragen file each reported line into per-number lists of
' DateiBenutzung records; Benutzung_Loeschen must create those lists first, which the constructor
' does. Benutzung_Berechnen turns the lists into usage flags for the FPar grid, sorts the line
' numbers and redraws the output pane when needed. Treeview_eintragen and Parameterliste_eintragen
' fill a tree of used numbers and a list of usage rows, whose Tag objects GetFileAndLine and
' ListViewItemComparer read back.
Imports System.Collections.Generic
Imports System.Windows.Forms
Imports System.IO
Imports System.Text
Imports System.Windows.Forms.ListViewItem
Imports QWhale.Syntax
Imports QWhale.Common
Imports QWhale.Editor


Namespace ADbasic6
Public Class ClassParFParScan

    ''' <summary>
    ''' The editor and parser are wired to each other in the constructor, and Parse reuses this one
    ''' pair for every file.
    ''' </summary>
    Private Syntaxedit As New SyntaxEdit
    Private Parser As New AdwinParser
    ''' <summary>
    ''' Path under which hits from the current Parse are recorded: the given original name, or the
    ''' loaded file with its extension changed to .bas.
    ''' </summary>
    Private ScanDatei As String
    ''' <summary>
    ''' Project flag of the current Parse, copied into each new DateiBenutzung.
    ''' </summary>
    Private imProjekt As Boolean
    ''' <summary>
    ''' Project status of the last shown list; Benutzung_Berechnen rebuilds the output list only
    ''' when this differs or a rebuild is forced.
    ''' </summary>
    Private AktuelleAnzeigeImProjekt As Boolean = True
    ''' <summary>
    ''' Latin-1 single-byte encoding used to load scanned files.
    ''' </summary>
    Private Encoding As Encoding = Encoding.GetEncoding("iso8859-1")

    ''' <summary>
    ''' Indexed by number 1 to 80 (FParameter likewise, Datas 1 to 200); index 0 stays Nothing and
    ''' is never read. Each list holds one DateiBenutzung per pair of scanned file and containing
    ''' file.
    ''' </summary>
    Private Parameter(80) As List(Of DateiBenutzung)
    Private FParameter(80) As List(Of DateiBenutzung)
    Private Datas(200) As List(Of DateiBenutzung)

    Public Sub New()
        Syntaxedit.Lexer = Parser
        Parser.Syntaxedit = Syntaxedit
        ' Creates the per-number lists; every other method assumes they exist.
        Benutzung_Loeschen()
    End Sub

    Public Sub Parse(ByVal Datei As String, ByVal imProjekt As Boolean, Optional ByVal Originalname As String = "")
        If FileExists(Datei) Then
            ' Hits are recorded under this name rather than the loaded path. For example,
            ' C:\x\a.tmp becomes C:\x\a.bas when no original name is given.
            ScanDatei = If(Originalname = "", IO.Path.ChangeExtension(Datei, ".bas"), Originalname)
            Me.imProjekt = imProjekt
            Syntaxedit.LoadFile(Datei, Encoding)
            Parser.ParseParFPars(Me)
            ' The text is dropped after parsing, so only the recorded usages remain.
            Syntaxedit.Lines.Clear()
            If Originalname <> "" Then Dateinamen_Bereinigen()
        End If
    End Sub

    ''' <summary>
    ''' Orders two line numbers ascending by subtracting them.
    ''' </summary>
    Private Function Sorter(ByVal X As Object, ByVal Y As Object) As Integer
        Return CInt(X) - CInt(Y)
    End Function

    ''' <summary>
    ''' Par, FPar and Data line lists are all sorted here.
    ''' </summary>
    Private Sub Sortieren()
        For t As Integer = 1 To 80
            For Each d As DateiBenutzung In Parameter(t)
                ' Sorting brings repeated line numbers next to each other, which
                ' ParameterDatainfos_eintragen needs to count repeats.
                d.Zeilen.Sort(AddressOf Me.Sorter)
            Next
            For Each f As DateiBenutzung In FParameter(t)
                f.Zeilen.Sort(AddressOf Me.Sorter)
            Next
        Next
        For t As Integer = 1 To 200
            For Each d As DateiBenutzung In Datas(t)
                d.Zeilen.Sort(AddressOf Me.Sorter)
            Next
        Next
    End Sub

    Public Sub Benutzung_Berechnen(ByVal Editorfenster As FEditorFenster, ByVal FPar As FPar, ByVal ListeImmerNeuAnzeigen As Boolean, ByVal LV As ListView)
        FPar.Benutzung_loeschen(False)

        ' With no editor open, the list is emptied and the grid is redrawn without new flags.
        If Editorfenster Is Nothing Then
            LV.Items.Clear()
            FPar.DgvParameter.Refresh()
        Else
            Dim Datei As String = Editorfenster.DateiInfo.DateiNameMitPfad.ToUpper
            ' Project membership decides which of the two flag rules below applies.
            Dim DateiImProjekt As Boolean = FProject.ClassProjektEintrag.Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad) IsNot Nothing

            Dim Benutzung As FPar.eBenutzungTyp
            ' For a project file, only project entries count. A hit scanned from this file adds
            ' eImEditorFarbeEnabled and a hit from another file adds eAndererEditorFarbeEnabled;
            ' Or lets both flags combine on one number.
            If DateiImProjekt Then
                For t As Integer = 1 To 80
                    Benutzung = FPar.eBenutzungTyp.eFarbeEnabled
                    For Each d As DateiBenutzung In Parameter(t)
                        If d.imProjekt Then Benutzung = Benutzung Or If(d.Scandatei.ToUpper = Datei, FPar.eBenutzungTyp.eImEditorFarbeEnabled, FPar.eBenutzungTyp.eAndererEditorFarbeEnabled)
                    Next
                    FPar.Par_Benutzung(t) = Benutzung

                    Benutzung = FPar.eBenutzungTyp.eFarbeEnabled
                    For Each f As DateiBenutzung In FParameter(t)
                        If f.imProjekt Then Benutzung = Benutzung Or If(f.Scandatei.ToUpper = Datei, FPar.eBenutzungTyp.eImEditorFarbeEnabled, FPar.eBenutzungTyp.eAndererEditorFarbeEnabled)
                    Next
                    FPar.FPar_Benutzung(t) = Benutzung

                Next
            Else
                ' For a file outside the project, every entry counts, but only hits scanned from
                ' this same file add a flag; all other hits add 0. Paths are compared in
                ' uppercase.
                For t As Integer = 1 To 80
                    Benutzung = FPar.eBenutzungTyp.eFarbeEnabled
                    For Each d As DateiBenutzung In Parameter(t)
                        Benutzung = Benutzung Or If(d.Scandatei.ToUpper = Datei, FPar.eBenutzungTyp.eImEditorFarbeEnabled, 0)
                    Next
                    FPar.Par_Benutzung(t) = Benutzung

                    Benutzung = FPar.eBenutzungTyp.eFarbeEnabled
                    For Each f As DateiBenutzung In FParameter(t)
                        Benutzung = Benutzung Or If(f.Scandatei.ToUpper = Datei, FPar.eBenutzungTyp.eImEditorFarbeEnabled, 0)
                    Next
                    FPar.FPar_Benutzung(t) = Benutzung
                Next
            End If
            FPar.DgvParameter.Refresh()
            ' Sorting runs before the list may be rebuilt, because row grouping relies on sorted
            ' lines.
            Sortieren()
            ' Or evaluates both sides. The list is rebuilt when membership differs from the last
            ' shown view or when the caller forces it.
            If AktuelleAnzeigeImProjekt <> DateiImProjekt Or ListeImmerNeuAnzeigen Then
                FHauptform.UcAusgaben.ParameterScan.Anzeigen(Me, DateiImProjekt, Editorfenster.DateiInfo.DateiNameMitPfad)
                AktuelleAnzeigeImProjekt = DateiImProjekt
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applied only after a Parse that was given an original name; see
    ''' DateiBenutzung.Dateinamen_bereinigen.
    ''' </summary>
    Private Sub Dateinamen_Bereinigen()
        For t As Integer = 1 To 80
            For Each d As DateiBenutzung In Parameter(t)
                d.Dateinamen_bereinigen()
            Next

            For Each f As DateiBenutzung In FParameter(t)
                f.Dateinamen_bereinigen()
            Next
        Next

        For t As Integer = 1 To 200
            For Each d As DateiBenutzung In Datas(t)
                d.Dateinamen_bereinigen()
            Next
        Next
    End Sub

    ''' <summary>
    ''' Adds the file name, without its path, as a child of N unless a child with that text already
    ''' exists. Any exception is swallowed and the tree is left as it was.
    ''' </summary>
    Private Sub Datei_eintragen(ByVal N As TreeNode, ByVal Datei As String)
        Try
            Dim Name = Path.GetFileName(Datei)

            For Each i As TreeNode In N.Nodes()
                If i.Text = Name Then
                    Exit Sub
                End If
            Next
            N.Nodes.Add(Name)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The scanned file always goes under SFN; the containing file goes under FN only when it
    ''' differs, ignoring case.
    ''' </summary>
    Private Sub Dateien_Eintragen(ByVal SFN As TreeNode, ByVal FN As TreeNode, ByVal DB As DateiBenutzung)
        Datei_eintragen(SFN, DB.Scandatei)

        If DB.Scandatei.ToUpper <> DB.Datei.ToUpper Then
            Datei_eintragen(FN, DB.Datei)
        End If
    End Sub

    ''' <summary>
    ''' Row data kept in each list view item's Tag. ScanDatei holds only a file name, and ZeilenNr
    ''' is the line after subtracting the header offset.
    ''' </summary>
    Private Class ZeilenInfo
        Public ParNr As Integer
        Public ScanDatei As String
        Public ZeilenNr As Integer
        Public Kommentar As String
        Public JumpDateiMitPfad As String

        Public Sub New(ByVal ParNr As Integer, ByVal ScanDatei As String, ByVal ZeilenNr As Integer, ByVal Kommentar As String, ByVal JumpDateiMitPfad As String)
            Me.ParNr = ParNr
            Me.ScanDatei = ScanDatei
            Me.ZeilenNr = ZeilenNr
            Me.Kommentar = Kommentar
            Me.JumpDateiMitPfad = JumpDateiMitPfad
        End Sub
    End Class

    ''' <summary>
    ''' Node Tags encode the selection: -1 for All, 0 for Par, 1000 for FPar and 2000 for Data. Each
    ''' child gets its number plus the group base, so FPar_7 gets 1007.
    ''' </summary>
    Public Sub Treeview_eintragen(ByVal TV As TreeView, ByVal imProjekt As Boolean)
        TV.Nodes.Clear()
        Dim AllNode As TreeNode = New TreeNode("All")
        AllNode.Tag = -1
        TV.Nodes.Add(AllNode)

        Dim ParNode As TreeNode = New TreeNode("Par")
        ParNode.Tag = 0
        AllNode.Nodes.Add(ParNode)
        For t As Integer = 1 To 80
            For Each d As DateiBenutzung In Parameter(t)
                ' A number gets exactly one node if at least one entry matches the project flag;
                ' Exit For prevents duplicates.
                If d.imProjekt = imProjekt Then
                    Dim N As TreeNode = New TreeNode("Par_" & t.ToString)
                    N.Tag = t
                    ParNode.Nodes.Add(N)
                    Exit For
                End If
            Next
        Next

        Dim FParNode As TreeNode = New TreeNode("FPar")
        FParNode.Tag = 1000
        AllNode.Nodes.Add(FParNode)
        For t As Integer = 1 To 80
            For Each d As DateiBenutzung In FParameter(t)
                If d.imProjekt = imProjekt Then
                    Dim N As TreeNode = New TreeNode("FPar_" & t.ToString)
                    N.Tag = t + 1000
                    FParNode.Nodes.Add(N)
                    Exit For
                End If
            Next
        Next

        Dim DataNode As TreeNode = New TreeNode("Data")
        DataNode.Tag = 2000
        AllNode.Nodes.Add(DataNode)
        For t As Integer = 1 To 200
            For Each d As DateiBenutzung In Datas(t)
                If d.imProjekt = imProjekt Then
                    Dim N As TreeNode = New TreeNode("Data_" & t.ToString)
                    N.Tag = t + 2000
                    DataNode.Nodes.Add(N)
                    Exit For
                End If
            Next
        Next

        TV.SelectedNode = AllNode
        TV.ExpandAll()
        TV.TopNode = AllNode
    End Sub

    ''' <summary>
    ''' A Show value of 0 or less shows every number in its group, while a positive value shows only
    ''' that number. For example, ShowFPars = 5 lists only FPar_5.
    ''' </summary>
    Public Sub Parameterliste_eintragen(ByVal LV As ListView, ByVal imProjekt As Boolean, ByVal Datei As String, ByVal ShowPars As Integer, ByVal ShowFPars As Integer, ByVal ShowDatas As Integer)
        ' BeginUpdate suspends redraw, and the Finally block makes sure EndUpdate runs even if
        ' filling throws.
        LV.BeginUpdate()
        Try
            LV.Items.Clear()
            For t As Integer = 1 To 80
                If (ShowPars <= 0) Or (ShowPars = t) Then
                    If Parameter(t).Count > 0 Then
                        ParameterDatainfos_eintragen("Par_" & t.ToString, LV, Parameter(t), imProjekt, Datei)
                    End If
                End If
            Next

            For t As Integer = 1 To 80
                If (ShowFPars <= 0) Or (ShowFPars = t) Then
                    If FParameter(t).Count > 0 Then
                        ParameterDatainfos_eintragen("FPar_" & t.ToString, LV, FParameter(t), imProjekt, Datei)
                    End If
                End If
            Next

            For t As Integer = 1 To 200
                If (ShowDatas <= 0) Or (ShowDatas = t) Then
                    If Datas(t).Count > 0 Then
                        ParameterDatainfos_eintragen("Data_" & t.ToString, LV, Datas(t), imProjekt, Datei)
                    End If
                End If
            Next
        Finally
            LV.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Reads back the ZeilenInfo in the item's Tag. Datei is the containing file, which can differ
    ''' from the scanned one, and ZeilenNr is the offset-adjusted line.
    ''' </summary>
    Public Sub GetFileAndLine(ByVal LVI As ListViewItem, ByRef Datei As String, ByRef ZeilenNr As Integer)
        Dim Zi As ZeilenInfo = LVI.Tag
        Datei = Zi.JumpDateiMitPfad
        ZeilenNr = Zi.ZeilenNr
    End Sub

    ''' <summary>
    ''' Adds one row per distinct line of each entry, but only for entries whose project flag
    ''' matches imProjekt.
    ''' </summary>
    Private Sub ParameterDatainfos_eintragen(ByVal Text As String, ByVal LV As ListView, ByVal L As List(Of DateiBenutzung), ByVal imProjekt As Boolean, ByVal EditorDatei As String)
        For Each i As DateiBenutzung In L
            Dim Kommentar As String
            Dim Datei As String

            If imProjekt = i.imProjekt Then
                Dim fn As String = Path.GetFileName(i.Scandatei)
                Dim t As Integer = 0

                While t < i.Zeilen.Count
                    Dim Zeile = i.Zeilen(t)
                    Dim Count As Integer = 1
                    For t2 As Integer = t + 1 To i.Zeilen.Count - 1
                        If i.Zeilen(t2) = Zeile Then
                            Count += 1
                        Else
                            Exit For
                        End If
                    Next
                    ' Skips the whole run, so each line appears only once.
                    t += Count
                    Dim LV1 As ListViewItem = New ListViewItem(Text)
                    LV1.SubItems.Add(fn)
                    LV1.SubItems.Add((Zeile - i.Offset).ToString)
                    Kommentar = If(Count > 1, "used " & Count.ToString & " times", "")
                    Datei = i.Scandatei

                    ' When the hit lies in a file other than the scanned one, that file's name
                    ' prefixes the comment and becomes the jump target.
                    If i.Scandatei.ToUpper <> i.Datei.ToUpper Then
                        Kommentar = Path.GetFileName(i.Datei) & "  " & Kommentar
                        Datei = i.Datei
                    End If

                    LV1.SubItems.Add(Kommentar)
                    LV1.Tag = New ZeilenInfo(i.ParNr, fn, Zeile - i.Offset, Kommentar, Datei)
                    LV.Items.Add(LV1)
                End While
            End If
        Next
    End Sub

#Region " Dateiinhalte laden "
    ''' <summary>
    ''' One usage record: a scanned file, the file that actually contains the lines, and every raw
    ''' line number found there, repeats included.
    ''' </summary>
    Private Class DateiBenutzung
        Public Datei As String
        Public Scandatei As String
        Public Offset As Integer
        Public Zeilen As List(Of Integer)
        Public imProjekt As Boolean
        Public ParNr As Integer

        Public Sub New(ByVal Scandatei As String, ByVal Datei As String, ByVal Zeile As Integer, ByVal imProjekt As Boolean, ByVal ParNr As Integer)
            Zeilen = New List(Of Integer)
            ' Relative paths are resolved against the scanned file's folder.
            If Not System.IO.Path.IsPathRooted(Datei) Then
                Datei = IO.Path.GetFullPath(IO.Path.Combine(Path.GetDirectoryName(Scandatei), Datei))
            End If
            Dim DI As ClassDateiInfo = New ClassDateiInfo
            DI.Datei_Laden(Datei, True)
            ' Offset is the header line count that ClassDateiInfo reports for the containing file.
            Me.Offset = DI.AnzahlHeaderZeilen
            ' Removing .sav. makes a saved copy compare equal to its source; for example,
            ' a.sav.bas becomes a.bas.
            Me.Datei = Datei.Replace(".sav.", ".")
            Zeilen.Add(Zeile)
            Me.Scandatei = Scandatei.Replace(".sav.", ".")
            Me.imProjekt = imProjekt
            Me.ParNr = ParNr
        End Sub

        ''' <summary>
        ''' When the scanned name has no extension and the containing file is a .bas, the scanned
        ''' name replaces the containing file. Both then compare equal, and no separate containing
        ''' file is shown.
        ''' </summary>
        Public Sub Dateinamen_bereinigen()
            If IO.Path.GetExtension(Scandatei) = "" Then
                If IO.Path.GetExtension(Datei).ToUpper = ".BAS" Then
                    Datei = Scandatei
                End If
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Par encodes group and number: 1-80 is Par, 101-180 is FPar (Par-100) and 1001-1200 is Data
    ''' (Par-1000); other values are ignored. Par is stored unchanged as ParNr, so sorting by ParNr
    ''' puts Pars before FPars before Datas.
    ''' </summary>
    Private Sub doEintragen(ByVal Par As Integer, ByVal Datei As String, ByVal Zeile As Integer)
        If Not IO.Path.IsPathRooted(Datei) Then
            Datei = IO.Path.GetFullPath(IO.Path.Combine(Path.GetDirectoryName(ScanDatei), Datei))
        End If
        Dim pEditorDatei As String = Datei.Replace(".sav.", ".").ToUpper
        Dim pScanDatei As String = ScanDatei.Replace(".sav.", ".").ToUpper

        Select Case Par
            Case 1 To 80
                For Each i As DateiBenutzung In Parameter(Par)
                    ' An entry with the same containing and scanned file, compared in uppercase
                    ' after removing .sav., just gains the line. Otherwise a new entry is created.
                    If i.Datei.ToUpper = pEditorDatei And i.Scandatei.ToUpper = pScanDatei.ToUpper Then
                        i.Zeilen.Add(Zeile)
                        Exit Sub
                    End If
                Next
                Parameter(Par).Add(New DateiBenutzung(ScanDatei, Datei, Zeile, imProjekt, Par))

            Case 101 To 180
                For Each i As DateiBenutzung In FParameter(Par - 100)
                    If i.Datei.ToUpper = pEditorDatei And i.Scandatei.ToUpper = pScanDatei.ToUpper Then
                        i.Zeilen.Add(Zeile)
                        Exit Sub
                    End If
                Next
                FParameter(Par - 100).Add(New DateiBenutzung(ScanDatei, Datei, Zeile, imProjekt, Par))

            Case 1001 To 1200
                For Each i As DateiBenutzung In Datas(Par - 1000)
                    If i.Datei.ToUpper = pEditorDatei And i.Scandatei.ToUpper = pScanDatei.ToUpper Then
                        i.Zeilen.Add(Zeile)
                        Exit Sub
                    End If
                Next
                Datas(Par - 1000).Add(New DateiBenutzung(ScanDatei, Datei, Zeile, imProjekt, Par))
        End Select
    End Sub

    ''' <summary>
    ''' Files each reported number for one line. The path is lowercased first, but all matching uses
    ''' uppercase, so case never matters.
    ''' </summary>
    Public Sub Eintragen(ByVal Zeile As Integer, ByVal Datei As String, ByVal Pars As List(Of Integer))
        For Each Par As Integer In Pars
            doEintragen(Par, Datei.ToLower, Zeile)
        Next
    End Sub

    ''' <summary>
    ''' Creates the lists on the first call and clears them on later calls, so no slot from 1 upward
    ''' is ever Nothing.
    ''' </summary>
    Public Sub Benutzung_Loeschen()
        For t As Integer = 1 To 80
            If Parameter(t) Is Nothing Then
                Parameter(t) = New List(Of DateiBenutzung)
            Else
                Parameter(t).Clear()
            End If
            If FParameter(t) Is Nothing Then
                FParameter(t) = New List(Of DateiBenutzung)
            Else
                FParameter(t).Clear()
            End If
        Next
        For t As Integer = 1 To 200
            If Datas(t) Is Nothing Then
                Datas(t) = New List(Of DateiBenutzung)
            Else
                Datas(t).Clear()
            End If
        Next
    End Sub
#End Region

#Region " ListviewItem Sort "
    ''' <summary>
    ''' Orders list view rows by their ZeilenInfo Tag, so every item must carry one.
    ''' </summary>
    Public Class ListViewItemComparer
        Implements IComparer
        Private col As Integer

        Public Sub New()
            Me.col = 0
        End Sub

        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

        ''' <summary>
        ''' Column 0 sorts by number code, then file, line and comment. For example, Par_3 (3) comes
        ''' before FPar_1 (101).
        ''' </summary>
        Private Function Parameter_Sort(ByVal Zi1 As ZeilenInfo, ByVal Zi2 As ZeilenInfo) As Integer
            If Zi1.ParNr = Zi2.ParNr Then
                Return Datei_Sort(Zi1, Zi2)
            Else
                Return Zi1.ParNr - Zi2.ParNr
            End If
        End Function

        Private Function Datei_Sort(ByVal Zi1 As ZeilenInfo, ByVal Zi2 As ZeilenInfo) As Integer
            If Zi1.ScanDatei.ToUpper = Zi2.ScanDatei.ToUpper Then
                Return Zeilennr_Sort(Zi1, Zi2)
            Else
                ' Different files are ordered by their uppercase names.
                Return String.Compare(Zi1.ScanDatei.ToUpper, Zi2.ScanDatei.ToUpper)
            End If
        End Function

        Private Function Zeilennr_Sort(ByVal Zi1 As ZeilenInfo, ByVal Zi2 As ZeilenInfo) As Integer
            If Zi1.ZeilenNr = Zi2.ZeilenNr Then
                Return Kommentar_Sort(Zi1, Zi2)
            Else
                Return Zi1.ZeilenNr - Zi2.ZeilenNr
            End If
        End Function

        Private Function Kommentar_Sort(ByVal Zi1 As ZeilenInfo, ByVal Zi2 As ZeilenInfo) As Integer
            Return String.Compare(Zi1.Kommentar.ToUpper, Zi2.Kommentar.ToUpper)
        End Function

        Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
            Dim Zi1 As ZeilenInfo = CType(CType(x, ListViewItem).Tag, ZeilenInfo)
            Dim Zi2 As ZeilenInfo = CType(CType(y, ListViewItem).Tag, ZeilenInfo)

            ' Each column starts the chain at its own key and falls back to the later keys; an
            ' unknown column treats all items as equal.
            Select Case col
                Case 0
                    Return Parameter_Sort(Zi1, Zi2)
                Case 1
                    Return Datei_Sort(Zi1, Zi2)
                Case 2
                    Return Zeilennr_Sort(Zi1, Zi2)
                Case 3
                    Return Kommentar_Sort(Zi1, Zi2)
            End Select
            Return 0
        End Function
    End Class
#End Region

End Class
End Namespace
