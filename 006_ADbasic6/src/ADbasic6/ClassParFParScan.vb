' Collects which parameter numbers 1 to 80 and data numbers 1 to 200 are used in scanned source
' files, and on which lines, then shows that usage in an editor parameter grid, a tree view and a
' list view. Parse loads a file into a SyntaxEdit whose lexer is the AdwinParser and passes this
' object to ParseParFPars. Eintragen is the public entry for recording usage, and doEintragen
' groups line numbers into DateiBenutzung records, one per scanned file and referenced file. The
' Parameter and Datas lists are shared by every display method and keep growing across Parse calls
' until Benutzung_Loeschen empties them. Benutzung_Berechnen sorts the line lists, and the list
' view's merging of repeated lines depends on that sort.
Imports QWhale.Editor

Namespace ADbasic6
Public Class ClassParFParScan
    Private Syntaxedit As New SyntaxEdit
    Private Parser As New AdwinParser
    ''' <summary>
    ''' Path recorded as the scan file for every usage found during the current Parse call.
    ''' </summary>
    Private ScanDatei As String
    ''' <summary>
    ''' Project flag copied into each new DateiBenutzung during the current Parse call.
    ''' </summary>
    Private imProjekt As Boolean
    ''' <summary>
    ''' Project state the list view was last filled for. Benutzung_Berechnen redraws the list when
    ''' this differs from the editor file's state.
    ''' </summary>
    Private AktuelleAnzeigeImProjekt As Boolean = True

    ''' <summary>
    ''' Scanned files are read as ISO 8859-1 text.
    ''' </summary>
    Private Encoding As Text.Encoding = Text.Encoding.GetEncoding("iso8859-1")

    ''' <summary>
    ''' Indexed by parameter number 1 to 80. Index 0 is never filled or read.
    ''' </summary>
    Private Parameter(80) As List(Of DateiBenutzung)
    ''' <summary>
    ''' Indexed by data number 1 to 200. doEintragen stores numbers 1001 to 1200 here after
    ''' subtracting 1000.
    ''' </summary>
    Private Datas(200) As List(Of DateiBenutzung)

    Public Sub New()
        ' Lexer and parser reference each other, so ParseParFPars can work on the text loaded into
        ' Syntaxedit.
        Syntaxedit.Lexer = Parser
        Parser.Syntaxedit = Syntaxedit
        ' Creates every list. The loops elsewhere run For Each over these slots and would fail on
        ' an uninitialized one.
        Benutzung_Loeschen()
    End Sub

    Public Sub Parse(ByVal Datei As String, ByVal imProjekt As Boolean, Optional ByVal Originalname As String = "") 'Originalname uebernimmt der Importer wenn ALW gescannt wurden
        If FileExists(Datei) Then
            ' Without an original name, the scan file is reported as the .bas version of the
            ' loaded path. For example, C:\p\a.txt becomes C:\p\a.bas.
            ScanDatei = If(Originalname = "", IO.Path.ChangeExtension(Datei, ".bas"), Originalname)
            Me.imProjekt = imProjekt
            Syntaxedit.LoadFile(Datei, Encoding)
            Parser.ParseParFPars(Me)
            ' The loaded text is dropped once parsing is done. Only the recorded usage is kept.
            Syntaxedit.Lines.Clear()

            ' Only imports pass an original name. In that case, .BAS targets are renamed to an
            ' extensionless scan file.
            If Originalname <> "" Then Dateinamen_Bereinigen()
        End If
    End Sub

    ' ###############################################
    '       Class_Zeilen_Info
    Private Class ZeilenInfo
        ''' <summary>
        ''' For data entries this holds the raw number from 1001 to 1200. Sorting by this column
        ''' therefore puts all data rows after all parameter rows.
        ''' </summary>
        Public ParNr As Integer
        ''' <summary>
        ''' Holds only the file name, without a path, as shown in the list.
        ''' </summary>
        Public ScanDatei As String
        ''' <summary>
        ''' Line number after subtracting the header offset, matching the displayed value.
        ''' </summary>
        Public ZeilenNr As Integer
        Public Kommentar As String
        ''' <summary>
        ''' File that GetFileAndLine hands back for jumping to the line.
        ''' </summary>
        Public JumpDateiMitPfad As String
        Public Sub New(ByVal ParNr As Integer, ByVal ScanDatei As String, ByVal ZeilenNr As Integer, ByVal Kommentar As String, ByVal JumpDateiMitPfad As String)
            Me.ParNr = ParNr
            Me.ScanDatei = ScanDatei
            Me.ZeilenNr = ZeilenNr
            Me.Kommentar = Kommentar
            Me.JumpDateiMitPfad = JumpDateiMitPfad
        End Sub
    End Class
    ' ###############################################
    ' ###############################################
    '       Value Comparer Class
    Public Class ListViewItemComparer
        Implements IComparer
        ''' <summary>
        ''' Column index that selects the primary sort key. Each key falls through to the ones after
        ''' it: parameter, then file, then line, then comment.
        ''' </summary>
        Private col As Integer
        Public Sub New()
            col = 0
        End Sub
        Public Sub New(ByVal column As Integer)
            col = column
        End Sub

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
                ' Case-insensitive because both names are upper-cased before comparing.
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
            Dim Zi1 As ZeilenInfo = DirectCast(DirectCast(x, ListViewItem).Tag, ZeilenInfo)
            Dim Zi2 As ZeilenInfo = DirectCast(DirectCast(y, ListViewItem).Tag, ZeilenInfo)
            ' A column outside 0 to 3 reaches no Return, so the default 0 makes every pair compare
            ' equal.
            Select Case col
                Case 0 'Parameter
                    Return Parameter_Sort(Zi1, Zi2)
                Case 1 'Datei
                    Return Datei_Sort(Zi1, Zi2)
                Case 2 'Zeilennr
                    Return Zeilennr_Sort(Zi1, Zi2)
                Case 3 'Kommentar
                    Return Kommentar_Sort(Zi1, Zi2)
            End Select
        End Function
    End Class
    ' ###############################################
    ' ###############################################
    '      Class_DateiBenutzung
    Private Class DateiBenutzung
        Public Datei As String
        Public Scandatei As String
        ''' <summary>
        ''' Number of header lines in the referenced file. This is subtracted from stored lines
        ''' before display.
        ''' </summary>
        Public Offset As Integer
        ''' <summary>
        ''' Raw line numbers. A line appears once per time it was recorded, so the same line can
        ''' occur several times.
        ''' </summary>
        Public Zeilen As New List(Of Integer)
        Public imProjekt As Boolean
        Public ParNr As Integer

        Public Sub New(ByVal Scandatei As String, ByVal Datei As String, ByVal Zeile As Integer, ByVal imProjekt As Boolean, ByVal ParNr As Integer)
            ' A relative reference is resolved against the scan file's folder. For example,
            ' inc.inc seen in C:\p\a.bas becomes C:\p\inc.inc.
            If Not IO.Path.IsPathRooted(Datei) Then Datei = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(Scandatei), Datei))

            Dim DI As New ClassDateiInfo
            DI.Datei_Laden(Datei, True)
            Offset = DI.AnzahlHeaderZeilen

            ' A ".sav." part is removed from both names, so the backup copy and the real file
            ' count as the same file.
            Me.Datei = Datei.Replace(".sav.", ".")
            Zeilen.Add(Zeile)
            Me.Scandatei = Scandatei.Replace(".sav.", ".")
            Me.imProjekt = imProjekt
            Me.ParNr = ParNr
        End Sub

        Public Sub Dateinamen_bereinigen()
            ' Applies when an import gave an extensionless scan name. Usage that points at a .BAS
            ' file is then attributed to that scan name.
            If IO.Path.GetExtension(Scandatei) = "" AndAlso _
                IO.Path.GetExtension(Datei).ToUpper = ".BAS" Then
                Datei = Scandatei
            End If
        End Sub
    End Class
    ' ###############################################
    '        Class_CODE  | ZUM SORTIEREN 
    ' $$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
    ' ###############################################
    Private Sub Sortieren()
        ' Parameter and data array line lists are both sorted.
        For Par As Integer = 1 To 80
            For Each DB As DateiBenutzung In Parameter(Par)
                ' Puts the lines in ascending order. ParameterDatainfos_eintragen only merges
                ' equal lines that sit next to each other.
                DB.Zeilen.Sort(AddressOf Sorter)
            Next
        Next
        For Par As Integer = 1 To 200
            For Each DB As DateiBenutzung In Datas(Par)
                DB.Zeilen.Sort(AddressOf Sorter)
            Next
        Next
    End Sub
    Private Function Sorter(ByVal X As Object, ByVal Y As Object) As Integer
        Return CType(X, Integer) - CType(Y, Integer)
    End Function
    ' $$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
    '                  | END CODE_Sortieren
    ' ###############################################
    ' ###############################################
    '        Class_CODE  | FParameterbenutzung für EDITOR -> BENUTZUNG 
    ' $$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
    Public Sub Benutzung_Berechnen(ByVal Editorfenster As ADbasic6.FEditorFenster, ByVal FPar As ADbasic6.FPar, ByVal ListeImmerNeuAnzeigen As Boolean, ByVal LV As ListView)
        ' Resets the grid's usage state before the new flags are set.
        FPar.Benutzung_loeschen(False)
        ' With no editor open, the list and the grid are simply emptied and refreshed.
        If Editorfenster Is Nothing Then LV.Items.Clear() : FPar.DgvParameter.Refresh() : Exit Sub
        Dim EditorDatei As String = Editorfenster.DateiInfo.DateiNameMitPfad.ToUpper
        Dim DateiTyp As ClassDateiInfo.eDateityp = Editorfenster.DateiInfo.DateiTyp

        ' A file counts as in the project when the project has an entry for its full path.
        Dim IstImProjekt As Boolean = (FProject.ClassProjektEintrag.Suche_Eintrag(Editorfenster.DateiInfo.DateiNameMitPfad) IsNot Nothing)

        Dim Bnt As FPar.eBenutzungTyp
        ' Only parameters 1 to 80 get grid flags. Data usage is not reflected here.
        If IstImProjekt Then
            For i = 1 To 80 'Suchtype für Editordatei
                Bnt = FPar.eBenutzungTyp.eFarbeEnabled
                For Each DB As DateiBenutzung In Parameter(i)
                    If DB.imProjekt Then
                        ' Each flag is built by OR. For example, parameter 3 used in the editor
                        ' file and in one other project file ends as eFarbeEnabled Or
                        ' eBenutzerEditor Or eBenutzerAndere.
                        Bnt = Bnt Or If(DB.Scandatei.ToUpper = EditorDatei, FPar.eBenutzungTyp.eBenutzerEditor, FPar.eBenutzungTyp.eBenutzerAndere)
                    End If
                Next
                FPar.Par_Benutzung(i) = Bnt
            Next

        Else 'nicht im Projekt
            For i = 1 To 80 'Suchtype für Editordatei
                Bnt = FPar.eBenutzungTyp.eFarbeEnabled
                For Each DB As DateiBenutzung In Parameter(i)
                    ' Outside the project, only use in the editor file itself sets a flag. Other
                    ' files add 0.
                    Bnt = Bnt Or If(DB.Scandatei.ToUpper = EditorDatei, FPar.eBenutzungTyp.eBenutzerEditor, CType(0, FPar.eBenutzungTyp))
                Next
                FPar.Par_Benutzung(i) = Bnt
            Next
        End If
        FPar.DgvParameter.Refresh()

        'nach Zeilennr. sortieren
        Sortieren()

        '---------------------------------------
        If AktuelleAnzeigeImProjekt <> IstImProjekt Or ListeImmerNeuAnzeigen Then
            FHauptform.UcAusgaben.ParameterScan.Anzeigen(Me, IstImProjekt, Editorfenster.DateiInfo.DateiNameMitPfad)
            AktuelleAnzeigeImProjekt = IstImProjekt
        End If
    End Sub
    Private Sub Dateinamen_Bereinigen()
        For Par As Integer = 1 To 80
            For Each DB As DateiBenutzung In Parameter(Par)
                DB.Dateinamen_bereinigen()
            Next
        Next
        For Par As Integer = 1 To 200
            For Each DB As DateiBenutzung In Datas(Par)
                DB.Dateinamen_bereinigen()
            Next
        Next
    End Sub

    ' -------------- Tree View eintragen --------------
    Private Sub Datei_eintragen(ByVal N As TreeNode, ByVal Datei As String)
        Try
            Dim Text As String = IO.Path.GetFileName(Datei)
            ' Skips names that already exist, so each file appears once under a node.
            For Each TN As TreeNode In N.Nodes
                If TN.Text = Text Then Exit Sub
            Next
            N.Nodes.Add(Text)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub Dateien_Eintragen(ByVal SFN As TreeNode, ByVal FN As TreeNode, ByVal DB As DateiBenutzung)
        Datei_eintragen(SFN, DB.Scandatei)
        ' The target file is listed only when it differs from the scanning file, which is the case
        ' for a referenced file.
        If DB.Scandatei.ToUpper <> DB.Datei.ToUpper Then Datei_eintragen(FN, DB.Datei)
    End Sub
    Public Sub Treeview_eintragen(ByVal TV As TreeView, ByVal imProjekt As Boolean)
        Dim _All As TreeNode
        Dim _Par As TreeNode
        Dim _Data As TreeNode
        TV.Nodes.Clear()
        '--------------------ALL das Hauptfenster ------------
        _All = New TreeNode("All")
        ' Tags encode what a node shows: -1 for all, 0 for the parameter root, n for parameter n,
        ' 2000 for the data root and 2000+n for data n.
        _All.Tag = -1
        TV.Nodes.Add(_All)
        '--------------------- PAR Hauptfenster -----------------
        _Par = New TreeNode("Par")
        _Par.Tag = 0
        _All.Nodes.Add(_Par)
        For Par As Integer = 1 To 80 'Sekundäre Parameterfenster
            For Each DB As DateiBenutzung In Parameter(Par)
                ' One usage in the requested project scope is enough to add the node. Exit For
                ' prevents duplicates.
                If DB.imProjekt = imProjekt Then
                    Dim SN As New TreeNode("Par_" & Par.ToString)
                    SN.Tag = Par 'die Parameternummer
                    _Par.Nodes.Add(SN)
                    Exit For
                End If
            Next
        Next
        '--------------------- DATA Hauptfenster -----------------
        _Data = New TreeNode("Data")
        _Data.Tag = 2000
        _All.Nodes.Add(_Data)
        For Par As Integer = 1 To 200 'Sekundäre Parameterfenster
            For Each DB As DateiBenutzung In Datas(Par)
                If DB.imProjekt = imProjekt Then
                    Dim SN As New TreeNode("Data_" & Par.ToString)
                    SN.Tag = Par + 2000 'die Parameternummer
                    _Data.Nodes.Add(SN)
                    Exit For
                End If
            Next
        Next

        TV.SelectedNode = _All
        TV.ExpandAll()
        TV.TopNode = _All
    End Sub
    ' -------------- ENDE Tree View eintragen --------------
    Public Sub Parameterliste_eintragen(ByVal LV As ListView, ByVal imProjekt As Boolean, ByVal Datei As String, ByVal ShowPars As Integer, ByVal ShowFPars As Integer, ByVal ShowDatas As Integer)
        LV.BeginUpdate()
        Try
            LV.Items.Clear()

            '--------------- PARAMETERFENSTER --------------------
            For Par As Integer = 1 To 80 'Sekundäre Parameterfenster
                ' A positive ShowPars limits the list to that one parameter, and 0 shows them all.
                ' ShowDatas works the same way for data numbers.
                If ShowPars > 0 And ShowPars <> Par Then Continue For
                If Parameter(Par).Count <= 0 Then Continue For
                ParameterDatainfos_eintragen("Par_" & Par.ToString, LV, Parameter(Par), imProjekt, Datei)
            Next
            '--------------- DATENFENSTER --------------------
            For Par As Integer = 1 To 200 'Sekundäre Parameterfenster
                If ShowDatas > 0 And ShowDatas <> Par Then Continue For
                If Datas(Par).Count <= 0 Then Continue For
                ParameterDatainfos_eintragen("Data_" & Par.ToString, LV, Datas(Par), imProjekt, Datei)
            Next
        Finally
            ' EndUpdate runs even if filling fails, so the list view does not stay frozen.
            LV.EndUpdate()
        End Try
    End Sub
    Public Sub GetFileAndLine(ByVal LVI As ListViewItem, ByRef Datei As String, ByRef ZeilenNr As Integer)
        Dim Zi As ZeilenInfo = DirectCast(LVI.Tag, ZeilenInfo)
        Datei = Zi.JumpDateiMitPfad
        ' The line returned is the displayed, offset-corrected line, not the raw line.
        ZeilenNr = Zi.ZeilenNr
    End Sub


    Private Sub ParameterDatainfos_eintragen(ByVal Text As String, ByVal LV As ListView, ByVal L As List(Of DateiBenutzung), ByVal imProjekt As Boolean, ByVal EditorDatei As String)
        Dim KommentarText As String
        Dim JumpDatei As String
        For Each DB As DateiBenutzung In L
            If imProjekt = DB.imProjekt Then

                Dim Datei As String = IO.Path.GetFileName(DB.Scandatei)
                Dim X As Integer = 0
                ' Runs of equal line numbers become one row. For example, Zeilen 5,5,5,9 gives a
                ' row for 5 with "used 3 times" and a row for 9.
                While X < DB.Zeilen.Count 'Auflisten der Zeilennummern
                    Dim ZeileNr As Integer = DB.Zeilen(X)
                    Dim Offset As Integer = 1
                    For X2 As Integer = X + 1 To DB.Zeilen.Count - 1
                        If DB.Zeilen(X2) = ZeileNr Then
                            Offset += 1
                        Else
                            Exit For
                        End If
                    Next
                    ' Jumps past the whole run, so the next pass starts at the next distinct line.
                    X = X + Offset
                    Dim ListItem As New ListViewItem(Text)
                    'Parameter - Datei - Zeile - Kommentar
                    '|            |         |        ALW und die Datei in welcher Par benutzt wird | nur bei verschiedenen, sie steht u.U. dann im kommentar
                    ListItem.SubItems.Add(Datei)
                    ListItem.SubItems.Add((ZeileNr - DB.Offset).ToString) '0-Based
                    KommentarText = If(Offset > 1, "used " & Offset.ToString & " times", "")
                    JumpDatei = DB.Scandatei
                    ' Usage in a referenced file is jumped to in that file, and its name is put
                    ' before the comment.
                    If DB.Scandatei.ToUpper <> DB.Datei.ToUpper Then
                        KommentarText = IO.Path.GetFileName(DB.Datei) & "  " & KommentarText
                        JumpDatei = DB.Datei
                    End If
                    ListItem.SubItems.Add(KommentarText)
                    ListItem.Tag = New ZeilenInfo(DB.ParNr, Datei, ZeileNr - DB.Offset, KommentarText, JumpDatei)
                    LV.Items.Add(ListItem)
                End While
            End If
        Next
    End Sub

    Private Sub doEintragen(ByVal Par As Integer, ByVal Datei As String, ByVal Zeile As Integer)
        ' Relative paths are resolved against the current scan file's folder, as in
        ' DateiBenutzung.
        If Not IO.Path.IsPathRooted(Datei) Then Datei = IO.Path.GetFullPath(IO.Path.Combine(IO.Path.GetDirectoryName(ScanDatei), Datei))

        Dim EditorDatei As String = Datei.Replace(".sav.", ".").ToUpper
        Dim ScanD = ScanDatei.Replace(".sav.", ".").ToUpper
        Select Case Par
            Case 1 To 80
                For Each B As DateiBenutzung In Parameter(Par)
                    ' Matching ignores case and ".sav.", so repeated use in the same file pair
                    ' only adds a line to the existing record.
                    If B.Datei.ToUpper = EditorDatei And B.Scandatei.ToUpper = ScanD.ToUpper Then
                        B.Zeilen.Add(Zeile) : Exit Sub
                    End If
                Next
                Parameter(Par).Add(New DateiBenutzung(ScanDatei, Datei, Zeile, imProjekt, Par))
            ' Data numbers arrive offset by 1000. Numbers outside 1 to 80 and 1001 to 1200 are
            ' ignored.
            Case 1001 To 1200
                For Each B As DateiBenutzung In Datas(Par - 1000)
                    If B.Datei.ToUpper = EditorDatei And B.Scandatei.ToUpper = ScanD.ToUpper Then
                        B.Zeilen.Add(Zeile) : Exit Sub
                    End If
                Next
                Datas(Par - 1000).Add(New DateiBenutzung(ScanDatei, Datei, Zeile, imProjekt, Par))
        End Select
    End Sub
    Public Sub Eintragen(ByVal Zeile As Integer, ByVal Datei As String, ByVal Pars As List(Of Integer))
        For Each Par As Integer In Pars
            ' Each number in Pars is recorded at this line. A number listed twice is counted twice
            ' at the same line.
            doEintragen(Par, Datei.ToLower, Zeile)
        Next
    End Sub

    Public Sub Benutzung_Loeschen()
        For Par As Integer = 1 To 80
            ' Reuses lists that already exist, so every slot from 1 upward is empty afterwards,
            ' never Nothing.
            If Parameter(Par) Is Nothing Then Parameter(Par) = New List(Of DateiBenutzung) Else Parameter(Par).Clear()
        Next
        For Par As Integer = 1 To 200
            If Datas(Par) Is Nothing Then Datas(Par) = New List(Of DateiBenutzung) Else Datas(Par).Clear()
        Next
    End Sub
    ' $$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$$
    '                  | END CODE_Benutzungscode
    ' ###############################################
End Class
End Namespace
