' A user control that searches every document in the project list for a text, literally or as a
' regular expression, and lists each matching line with its 1-based line number, file name and
' text. Documents already open are searched in their editor; others are loaded into a temporary
' editor window that is destroyed after the search. Double-click, Enter or the previous/next
' buttons open the hit's file and move to its line, between the VorEinemSprung and NachEinemSprung
' events. The externally assigned button TSB shows the hit count.
Option Strict On

Imports QWhale.Editor, QWhale.Common
Imports System.Text.RegularExpressions

Imports System.ComponentModel, System.Windows.Forms

Namespace ADbasic6

Public Class UCFindDocumentsOfProject
    Inherits UserControl
    Public Event VorEinemSprung(ByVal sender As Object)
    Public Event NachEinemSprung(ByVal sender As Object)
    ''' <summary>
    ''' Assigned from outside the control; Update_TSB does nothing while it is Nothing.
    ''' </summary>
    Public TSB As ToolStripButton = Nothing
    ''' <summary>
    ''' Makes TSB visible and shows the current hit count, e.g. three list entries give "Find (3)"
    ''' and an empty list gives "Find".
    ''' </summary>
    Private Sub Update_TSB()
        If TSB Is Nothing Then Exit Sub
        TSB.Visible = True
        Dim Count As Integer = Me.LV.Items.Count
        If Count = 0 Then
            TSB.Text = "Find"
        Else
            TSB.Text = "Find (" & Count.ToString & ")"
        End If
    End Sub

    Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' The list is empty at this point, so the previous and next buttons start disabled.
        Me.ToolStrip_einstellen()
    End Sub

    Public Sub SearchAllDocumentsOfProject(ByVal Sender As Object, ByVal Text As String, ByVal Options As QWhale.Editor.TextSource.SearchOptions)
        FindInProjectFiles(Text, Options)
    End Sub

    Private Sub Liste_Loeschen()
        Me.LV.Items.Clear()
        ToolStrip_einstellen()
        Update_TSB()
    End Sub

    Private Sub ToolStrip_einstellen()
        Me.TSBPrevious.Enabled = LV.Items.Count > 0
        Me.TSBNext.Enabled = LV.Items.Count > 0
    End Sub

    ''' <summary>
    ''' Item text is the line number, which JumpToFound parses back, and Tag holds the full path it
    ''' uses to open the file.
    ''' </summary>
    Private Sub Eintragen(ByVal Nr As Integer, ByVal DateiInfo As ClassDateiInfo, ByVal Zeile As String)
        Dim LVI As New ListViewItem(Nr.ToString)
        LVI.Tag = DateiInfo.DateiNameMitPfad()
        LVI.SubItems.Add(DateiInfo.Dateiname)
        LVI.SubItems.Add(Zeile)
        Me.LV.Items.Add(LVI)

    End Sub

    ''' <summary>
    ''' Lines are numbered from 1, and a line with several matches is listed once. The result is
    ''' False only when the pattern cannot be compiled.
    ''' </summary>
    Private Function Suche_Mit_Regex(ByVal Text As String, ByVal F As FEditorFenster, ByVal Options As TextSource.SearchOptions) As Boolean
        Dim MatchCase As Boolean = (Options And TextSource.SearchOptions.MatchCase) > 0
        Dim MatchWholeWordOnly As Boolean = (Options And TextSource.SearchOptions.MatchWholeWorld) > 0

        ' Whole-word matching wraps the whole pattern, alternatives included, in \b. An invalid
        ' pattern is reported below and returns False, which cancels the search for all remaining
        ' files.
        Dim Pattern As String = If(MatchWholeWordOnly, "\b(?:" & Text & ")\b", Text)
        Dim Regx As Regex
        Try
            Regx = New Regex(Pattern, If(MatchCase, RegexOptions.None, RegexOptions.IgnoreCase))
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Return False
        End Try
        Dim i = 1
        For Each Zeile As String In F.SyntaxEdit.Strings
            If Regx.IsMatch(Zeile) Then
                Eintragen(i, F.DateiInfo, Zeile)
            End If
            i += 1
        Next
        Return True
    End Function

    ''' <summary>
    ''' Always returns True. An empty search text lists nothing for the file.
    ''' </summary>
    Private Function Suche(ByVal Text As String, ByVal F As FEditorFenster, ByVal Options As TextSource.SearchOptions) As Boolean
        If Text = "" Then Return True
        Dim MatchCase As Boolean = (Options And TextSource.SearchOptions.MatchCase) > 0
        Dim MatchWholeWordOnly As Boolean = (Options And TextSource.SearchOptions.MatchWholeWorld) > 0

        Dim i As Integer = 1
        Dim P As Integer
        Dim Laenge As Integer = Text.Length

        For Each Zeile As String In F.SyntaxEdit.Strings
            P = If(MatchCase, Zeile.IndexOf(Text), Zeile.IndexOf(Text, StringComparison.CurrentCultureIgnoreCase))
            Dim found As Boolean = False
            ' Whole-word mode treats letters, digits and underscores as word characters.
            If MatchWholeWordOnly Then
                While P >= 0
                    ' Padding with a space on each side keeps both lookups in range: padded index
                    ' P is the character before the hit and P + Laenge + 1 the one after it. For
                    ' "ab x" and "x", P = 3 reads ' ' and index 5 reads ' ', so the line is a hit.
                    Dim zlen As String = " " + Zeile + " "

                    Dim z = zlen(P)
                    Dim n = zlen(P + Laenge + 1)
                    If Char.IsLetter(z) OrElse Char.IsLetter(n) OrElse Char.IsDigit(z) OrElse Char.IsDigit(n) _
                        OrElse z = "_" OrElse n = "_" Then
                        ' A hit inside a word is skipped together with the letters and underscores
                        ' after it before searching again. For "xx x" and "x", P moves from 0 to
                        ' 2, the next IndexOf finds 3, and that hit counts.
                        P += Text.Length
                        If P = Zeile.Length Then Exit While
                        While Char.IsLetter(Zeile(P)) Or Zeile(P) = "_"
                            P += 1
                            If P = Zeile.Length Then Exit While
                        End While
                        If P = Zeile.Length Then Exit While
                        P = If(MatchCase, Zeile.IndexOf(Text, P), Zeile.IndexOf(Text, P, StringComparison.CurrentCultureIgnoreCase))
                    Else
                        found = True
                        Exit While
                    End If
                End While
            Else
                found = P >= 0
            End If

            If found Then
                Eintragen(i, F.DateiInfo, Zeile)
            End If
            i += 1
        Next

        Return True
    End Function

    Private Sub FindInProjectFiles(ByVal Text As String, ByVal Options As TextSource.SearchOptions)

        Try
            ' EndUpdate in the Finally block resumes drawing of the list even when the search ends
            ' early.
            Me.LV.BeginUpdate()

            Liste_Loeschen()
            TSB.PerformClick()
            If FProject.ClassProjektEintrag.ProjektEintraege.Count = 0 Then
                InfoDialog(eInfo.Keine_Dokumente_im_Projekt)
                Exit Sub
            End If


            For Each PI As FProject.ClassProjektEintrag In FProject.ClassProjektEintrag.ProjektEintraege
                Dim neu_geladen As Boolean = False
                Dim PfadDatei As String = IO.Path.Combine(PI.Pfad, PI.Dateiname)
                Dim F As FEditorFenster = Nothing
                ' An open editor is searched as it is; otherwise a missing file is skipped and the
                ' rest go into a hidden editor window that is released after its search.
                If Not FHauptform.IstDieDateiBereitsOffen(PfadDatei, F) Then
                    If Not FileExists(PfadDatei) Then Continue For
                    F = New FEditorFenster(False)
                    F.Datei_Laden(PfadDatei, False, True)
                    neu_geladen = True
                End If
                If (Options And TextSource.SearchOptions.RegularExpression) > 0 Then
                    ' A bad pattern ends the whole search; hits already listed remain and the
                    ' temporary window is still released.
                    If Not Suche_Mit_Regex(Text, F, Options) Then
                        If neu_geladen Then
                            F.Filewatcher_Zerstoeren()
                            F.Dispose()
                        End If
                        Exit Sub
                    End If
                Else
                    If Not Suche(Text, F, Options) Then
                        Exit Sub
                    End If
                End If
                ' Refreshing after each file lets the count grow while the search runs.
                Update_TSB()
                If neu_geladen Then
                    F.Filewatcher_Zerstoeren()
                    F.Dispose()
                End If
            Next

            ToolStrip_einstellen()
        Finally
            Me.LV.EndUpdate()
        End Try
    End Sub

    Private Sub ToolStripButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButton1.Click
        TSB.Visible = False

    End Sub

    ''' <summary>
    ''' Uses the first selected item and stops if its text is not a number. If the file is neither
    ''' open and visible nor on disk, VorEinemSprung has fired but NachEinemSprung does not.
    ''' </summary>
    Private Sub JumpToFound()
        If LV.SelectedItems.Count > 0 Then
            Dim LVI As ListViewItem = LV.SelectedItems(0)
            Dim Nr As Integer
            If Integer.TryParse(LVI.Text, Nr) = False Then Exit Sub
            Dim Filepath As String = CStr(LVI.Tag)

            RaiseEvent VorEinemSprung(Me)

            Dim E As FEditorFenster = Nothing
            If Not FHauptform.IstDieDateiBereitsOffenUndSIchtbar(Filepath, E) Then
                If FileExists(Filepath) Then
                    E = FHauptform.neues_Editorfenster(Filepath, True, False)
                Else
                    Exit Sub
                End If
            End If


            LV.EnsureVisible(LVI.Index)
            E.Activate()

            E.SyntaxEdit.MoveToLine(Nr - 1)
            E.SyntaxEdit.Focus()

            RaiseEvent NachEinemSprung(Me)

        End If

    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        JumpToFound()
    End Sub

    Private Sub TSBPrevious_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBPrevious.Click
        Dim i As Integer = -1
        If LV.SelectedItems.Count > 0 Then
            ' At the first item the index becomes -1, the selection stays, and the jump goes to
            ' that same item again.
            i = LV.SelectedItems(0).Index - 1
        ElseIf LV.Items.Count > 0 Then
            i = 0
        End If
        If i >= 0 Then LV.Items(i).Selected = True
        JumpToFound()
    End Sub

    Private Sub TSBNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBNext.Click


        Dim i As Integer = -1
        If LV.SelectedItems.Count > 0 Then
            i = LV.SelectedItems(0).Index + 1
            ' At the last item nothing new is selected, so the jump repeats on the last hit.
            If i = LV.Items.Count Then
                i = -1
            End If
        ElseIf LV.Items.Count > 0 Then
            i = 0
        End If
        If i >= 0 Then LV.Items(i).Selected = True
        JumpToFound()
    End Sub

    Private Sub LV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LV.KeyUp

        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Return Then
            JumpToFound()
        End If
    End Sub

    Private Sub UCFindDocumentsOfProject_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(IPC_ADbasic.ClassIPCADBasic.eHilfebefehl.FindResults)
    End Sub

    Private Sub TSBCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSBCopyToClipboard.Click


        Dim CT As String = ""
        For Each LVI As ListViewItem In LV.Items
            ' Each entry becomes one line with three tab-separated columns (number, file name,
            ' line text) ending in CR LF. An empty list copies nothing.
            CT &= String.Format("{0}{3}{1}{3}{2}{4}", LVI.SubItems(0).Text, LVI.SubItems(1).Text, LVI.SubItems(2).Text, vbTab, vbCrLf)
        Next
        If CT <> "" Then Clipboard.SetText(CT)
    End Sub
End Class
End Namespace
