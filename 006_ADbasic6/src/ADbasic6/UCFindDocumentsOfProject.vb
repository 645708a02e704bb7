' Searches every document listed in the project for a text or a regular expression and lists each
' matching line in the ListView as line number, file name and line text. FindInProjectFiles drives
' the search: it clears the list, walks the project entries, uses an already open editor window or
' loads the file into a temporary one, and picks the regex or plain search from the option bits;
' both searches add rows through Eintragen. The host hands in a toolbar button through TSB, which
' shows the hit count and must be set before a search. Double-click, Enter and the previous/next
' buttons lead to JumpToFound, which opens or activates the file at the listed line and raises
' events before and after the jump.
#Region "Imports"
Imports System.Windows.Forms
Imports System.Text.RegularExpressions
Imports QWhale.Editor
#End Region

Namespace ADbasic6
Public Class UCFindDocumentsOfProject

#Region "Schnittstelle"
    ''' <summary>
    ''' Host-owned toolbar button; Update_TSB makes it visible and writes the row count into its
    ''' text, e.g. "Find (3)" for three hits, or just "Find" when the list is empty.
    ''' </summary>
    Public TSB As ToolStripButton = Nothing

    ''' <summary>
    ''' Sender is ignored; text and options are passed unchanged to FindInProjectFiles.
    ''' </summary>
    Public Sub SearchAllDocumentsOfProject(ByVal Sender As System.Object, ByVal Text As System.String, ByVal Options As TextSource.SearchOptions)
        Call FindInProjectFiles(Text, Options)
    End Sub

#End Region

#Region "Events"
    ''' <summary>
    ''' Raised by JumpToFound before it opens or activates a window; NachEinemSprung follows on
    ''' every path that raised this one.
    ''' </summary>
    Public Event VorEinemSprung(ByVal sender As Object)
    Public Event NachEinemSprung(ByVal sender As Object)
#End Region

#Region "private Sub's und Functions"
    Private Sub Update_TSB()

        If (Not TSB Is Nothing) Then
            TSB.Visible = True

            Dim Anzahl As Integer = LV.Items.Count
            If Anzahl = 0 Then
                TSB.Text = "Find"
            Else
                TSB.Text = "Find ("
                TSB.Text &= Anzahl.ToString
                TSB.Text &= ")"
            End If
        End If


    End Sub
#End Region

#Region "New UCFindDokumentsOfProject"
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ToolStrip_einstellen()
    End Sub
#End Region

#Region "Liste loeschen"
    Private Sub Liste_Loeschen()
        LV.Items.Clear()
        ToolStrip_einstellen()
        Update_TSB()
    End Sub
#End Region

#Region "Toolstrip einstellen"
    Private Sub ToolStrip_einstellen()
        ' Navigation is only possible while there are rows to step through.
        TSBPrevious.Enabled = LV.Items.Count > 0
        TSBNext.Enabled = LV.Items.Count > 0
    End Sub
#End Region

#Region "Eintragen"
    Private Sub Eintragen(ByVal Nr As Integer, ByVal DateiInfo As ClassDateiInfo, ByVal Zeile As String)
        ' Create one item with the file name and the line text as subitems.
        Dim lvi As New ListViewItem(Nr.ToString)
        ' The first column holds the 1-based line number that JumpToFound parses back, and the tag
        ' holds the full path it opens.
        lvi.Tag = DateiInfo.DateiNameMitPfad

        lvi.SubItems.Add(DateiInfo.Dateiname)
        lvi.SubItems.Add(Zeile)
        ' Add the item to the ListView.
        Call LV.Items.Add(lvi)
    End Sub
#End Region

#Region "Suche mit Regex"
    Private Function Suche_Mit_Regex(ByVal Text As String, ByVal F As FEditorFenster, ByVal Options As TextSource.SearchOptions) As Boolean
        ' Options are read as raw bits: 1 is case-sensitive, 2 is whole word, and 4 (tested in
        ' FindInProjectFiles) selects regex search.
        Dim CaseSensitive As Boolean = (Options And 1) > 0

        Dim WordOnly As Boolean = (Options And 2) > 0

        Dim Pattern As String
        If WordOnly Then
            ' The non-capturing group makes both word boundaries apply to the whole pattern, so
            ' "a|b" becomes "\b(?:a|b)\b" instead of binding \b to only the first and last
            ' alternative.
            Pattern = "\b(?:" & Text & ")\b"
        Else
            Pattern = Text
        End If
        Dim Hinneg As Regex
        Try
            Hinneg = New Regex(Pattern, If(CaseSensitive, RegexOptions.None, RegexOptions.IgnoreCase))
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try


        ' Line numbers are 1-based; JumpToFound subtracts one before MoveToLine.
        Dim zeile As Integer = 1
        For Each item As String In F.SyntaxEdit.Strings
            ' A line is listed once no matter how many matches it holds.
            If Hinneg.IsMatch(item) Then
                Eintragen(zeile, F.DateiInfo, item)
            End If
            zeile += 1
        Next
        Return True
    End Function
#End Region

#Region "Suche"
    ''' <summary>
    ''' Returns True whatever it finds; hits are reported only through Eintragen.
    ''' </summary>
    Private Function Suche(ByVal Text As String, ByVal F As FEditorFenster, ByVal Options As TextSource.SearchOptions) As Boolean

        Dim CaseSensitive As Boolean = (Options And 1) > 0
        Dim WordOnly As Boolean = (Options And 2) > 0

        Dim zeile As Integer = 1
        Dim index As Integer

        Dim Founded As Boolean
        Dim length As Integer = Text.Length
        For Each item As String In F.SyntaxEdit.Strings
            index = If(CaseSensitive, item.IndexOf(Text), item.IndexOf(Text, StringComparison.CurrentCultureIgnoreCase))
            Founded = False
            If WordOnly Then
                While index >= 0
                    ' Get the characters just before and after the
                    ' found word. Make sure we don't try to get
                    ' characters past the end of the string.
                    Dim sameuchbefore As String = (" " & item & " ")
                    Dim chBefore As Char = sameuchbefore(index)
                    Dim chAfter As Char = sameuchbefore(index + length + 1)

                    ' See if the characters on either side make
                    ' this a whole-word match.
                    If Not Char.IsLetter(chBefore) _
                        AndAlso Not Char.IsLetter(chAfter) _
                        AndAlso Not Char.IsDigit(chBefore) _
                        AndAlso Not Char.IsDigit(chAfter) _
                        AndAlso chBefore <> "_" _
                        AndAlso chAfter <> "_" _
                    Then
                        ' This is a whole-word match.
                        Founded = True
                        Exit While
                    End If

                    ' Start looking again after this word.
                    index += Text.Length
                    ' The match ended exactly at the line end, so no further occurrence is
                    ' possible on this line.
                    If index = item.Length Then Exit While

                    ' Skip the rest of the current word.
                    Do While Char.IsLetter(item(index)) Or item(index) = "_"
                        index += 1
                        If index = item.Length Then Exit Do
                    Loop

                    ' Skipping letters and underscores moves the next IndexOf past the rest of the
                    ' current word; reaching the end while skipping ends the search on this line.
                    If index = item.Length Then Exit While

                    ' Find the next occurrence.
                    index = If(CaseSensitive, item.IndexOf(Text, index), item.IndexOf(Text, index, StringComparison.CurrentCultureIgnoreCase))
                End While
            Else
                ' Without the whole-word option any occurrence counts.
                Founded = index >= 0
            End If
            If Founded Then
                Eintragen(zeile, F.DateiInfo, item)
            End If
            zeile += 1
        Next
        Return True
    End Function
#End Region

#Region "FindInProjectFiles"
    Private Sub FindInProjectFiles(ByVal Text As String, ByVal Options As TextSource.SearchOptions)
        Dim UseRegex As Boolean = (Options And 4) > 0
        ' BeginUpdate suspends repainting while rows are added; the Finally block calls EndUpdate
        ' even after an early Exit Sub or an exception.
        Try
            LV.BeginUpdate()
            Liste_Loeschen()
            ' Clicks the host button before searching, so TSB must not be Nothing here.
            TSB.PerformClick()
            ' With an empty project the info dialog is shown and the list stays cleared.
            If FProject.ClassProjektEintrag.ProjektEintraege.Count = 0 Then
                ModulGlobal.InfoDialog(eInfo.Keine_Dokumente_im_Projekt)
                Exit Sub
            End If
            For Each PE As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                Dim geoeffnet As Boolean = False
                Dim memorized As String = System.IO.Path.Combine(PE.Pfad, PE.Dateiname)
                Dim F As FEditorFenster = Nothing
                ' For a file already open, the current contents of that window are searched rather
                ' than the file on disk.
                If Not FHauptform.IstDieDateiBereitsOffen(memorized, F) Then
                    ' Project entries whose file no longer exists are skipped without a message.
                    If Not ModulGlobal.FileExists(memorized) Then
                        Continue For
                    End If
                    F = New FEditorFenster(False)
                    F.Datei_Laden(memorized, False, True)
                    ' Marks a window created just for this search; only such windows are torn
                    ' down, never ones the user had open.
                    geoeffnet = True
                End If
                If UseRegex Then
                    If Not Suche_Mit_Regex(Text, F, Options) Then
                        ' The temporary window is released before the regex error ends the search.
                        If geoeffnet Then
                            F.Filewatcher_Zerstoeren()
                            F.Dispose()
                        End If
                        Exit Sub
                    End If
                ElseIf Not Suche(Text, F, Options) Then
                    Exit Sub
                End If

                ' The hit counter is refreshed after each file, so it grows while the search runs.
                Update_TSB()
                If geoeffnet Then
                    F.Filewatcher_Zerstoeren()
                    F.Dispose()
                End If
            Next
            ToolStrip_einstellen()
        Finally
            LV.EndUpdate()
        End Try
    End Sub

#End Region

#Region "Eventhandler"
    Private Sub ToolStripButton1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripButton1.Click
        ' Hides the host toolbar button.
        TSB.Visible = False
    End Sub


    Private Sub JumpToFound()
        If LV.SelectedItems.Count > 0 Then
            Dim Lvw As ListViewItem = LV.SelectedItems(0)
            Dim ZNr As Integer
            ' A row whose first column is not a number is ignored, and no events are raised for
            ' it.
            If Not Integer.TryParse(Lvw.Text, ZNr) Then
                Exit Sub
            End If
            Dim memorized As String = CType(Lvw.Tag, String)
            RaiseEvent VorEinemSprung(Me)

            Dim F As FEditorFenster = Nothing
            ' A file not open and visible is opened in a new editor window; if it has vanished,
            ' the jump is abandoned but NachEinemSprung still pairs the earlier VorEinemSprung.
            If Not FHauptform.IstDieDateiBereitsOffenUndSIchtbar(memorized, F) Then
                If Not ModulGlobal.FileExists(memorized) Then
                    RaiseEvent NachEinemSprung(Me)
                    Exit Sub
                End If
                F = FHauptform.neues_Editorfenster(memorized, True, False)
            End If
            LV.EnsureVisible(Lvw.Index)
            F.Activate()
            ' Converts the stored 1-based line number to the zero-based line MoveToLine expects.
            F.SyntaxEdit.MoveToLine(ZNr - 1)
            F.SyntaxEdit.Focus()
            RaiseEvent NachEinemSprung(Me)
        End If
    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles LV.DoubleClick
        Call JumpToFound()
    End Sub

    Private Sub TSBPrevious_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSBPrevious.Click
        Dim index As Integer = -1
        If LV.SelectedItems.Count > 0 Then
            ' On the first row this gives -1, the selection is unchanged and JumpToFound jumps to
            ' the current row again; with nothing selected the first row is used.
            index = LV.SelectedItems(0).Index - 1
        ElseIf LV.Items.Count > 0 Then
            index = 0
        End If
        If index >= 0 Then
            LV.Items(index).Selected = True
        End If
        Call JumpToFound()
    End Sub

    Private Sub TSBNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSBNext.Click
        Dim index As Integer = -1
        If LV.SelectedItems.Count > 0 Then
            index = LV.SelectedItems(0).Index + 1
            ' Past the last row the index becomes -1, so there is no wrap-around; the current row
            ' is jumped to again.
            If index = LV.Items.Count Then index = -1
        ElseIf LV.Items.Count > 0 Then
            index = 0
        End If
        If index >= 0 Then
            LV.Items(index).Selected = True
        End If
        Call JumpToFound()

    End Sub

    Private Sub LV_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles LV.KeyUp
        ' Enter on the list jumps to the selected hit, like a double-click.
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Enter Then
            Call JumpToFound()
        End If
    End Sub

    Private Sub UCFindDocumentsOfProject_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(eHilfeForm.FensterSuchen)
    End Sub

    Private Sub TSBCopyToClipboard_Click(ByVal sender As Object, ByVal e As EventArgs) Handles TSBCopyToClipboard.Click
        Dim Lvw As ListViewItem
        Dim s As String = ""
        For Each Lvw In LV.Items
            ' Each row becomes number, file name and line text separated by tabs, one row per
            ' line, in the column order Eintragen writes.
            s &= String.Format("{0}{3}{1}{3}{2}{4}", Lvw.SubItems(0).Text, Lvw.SubItems(1).Text, Lvw.SubItems(2).Text, ControlChars.Tab, ControlChars.NewLine)

        Next
        ' The clipboard is only set when the list has at least one row.
        If s <> "" Then
            Clipboard.SetText(s)
        End If
    End Sub


#End Region

End Class
End Namespace
