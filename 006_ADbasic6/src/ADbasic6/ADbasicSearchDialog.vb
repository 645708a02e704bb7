' Drives a find and replace dialog for SyntaxEdit editors. It turns the checkboxes and radio
' buttons into SearchOptions, calls the editor's Find, FindNext, FindPrevious, ReplaceCurrent,
' ReplaceAll and MarkAll, and moves on to other open editors through the GetNextSyntaxEdit event
' when the current one has no hit. Several fields carry state between calls: mySearch is the
' editor searched now, firstSyntaxEdit is where a cycle over editors began and must stop, and
' saveText with saveOptions decide whether a repeated search continues from the last hit or starts
' fresh. Options and histories live in a Shared SearchSettings, loaded when the dialog is shown
' and written back on close or on a fresh search. The host must hand an editor in through
' NeuesEditFenster before searching, and a close by the user only hides the form so it can be
' shown again.
Imports QWhale
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.Dialogs
Imports QWhale.Editor.TextSource
Imports QWhale.Syntax
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace ADbasic6

Public Class ADbasicSearchDialog
    Inherits Form
    ''' <summary>
    ''' Selects what Find does: Find opens the dialog, the other values search at once, and the
    ''' Selected variants take the search text from the editor's selection or from the text at the
    ''' cursor.
    ''' </summary>
    Public Enum eSearchOption As Integer
        Find
        FindNext
        FindNextSelected
        FindPrevious
        FindPreviousSelected
    End Enum
    ''' <summary>
    ''' Scope passed with GetNextSyntaxEdit; the shown calls only ever send AllOpenFiles.
    ''' </summary>
    Public Enum eSearchTarget As Integer
        AllOpenFiles
        AllProjectFiles
    End Enum

    ''' <summary>
    ''' Start and length of a combo box selection, kept so the regex menu items can insert into the
    ''' remembered range.
    ''' </summary>
    Private Class cSelection
        Public Start As Integer = 0
        Public Laenge As Integer = 0
    End Class

    ''' <summary>
    ''' Raised after a hit, and also each time Replace All switches to another editor, with the
    ''' editor that now holds the search.
    ''' </summary>
    Public Event FoundText(ByVal Sender As Object, ByRef MySyntaxEdit As SyntaxEdit)
    ''' <summary>
    ''' The handler sets NextSyntaxEdit to the editor after ActualSyntaxEdit; leaving it Nothing
    ''' ends a walk over open editors, and handing back the editor where the walk started ends it
    ''' too.
    ''' </summary>
    Public Event GetNextSyntaxEdit(ByVal Sender As Object, ByRef NextSyntaxEdit As SyntaxEdit, ByVal ActualSyntaxEdit As SyntaxEdit, ByVal Target As eSearchTarget, ByVal Rueckwaerts As Boolean)
    ''' <summary>
    ''' Raised instead of a local search when the project scope is selected; only the case,
    ''' whole-word and regex flags are passed.
    ''' </summary>
    Public Event SearchAllDocumentsOfProject(ByVal Sender As Object, ByVal Text As String, ByVal Options As SearchOptions)
    ''' <summary>
    ''' Event Deklarationen zu Methode der Sprungliste
    ''' </summary>
    Public Event Sprungliste_Position_merken(ByVal sender As Object)
    ''' <summary>
    ''' Raised on a hit just before Sprungliste_Position_eintragen, after
    ''' Sprungliste_Position_merken was raised before the search moved the caret.
    ''' </summary>
    Public Event Sprungliste_Gemerkte_Position_eintragen(ByVal sender As Object)
    Public Event Sprungliste_Position_eintragen(ByVal sender As Object)

#Region "Properties"
    ''' <summary>
    ''' Shared by every instance, so options, the bookmark flag and both history lists outlive a
    ''' single dialog object.
    ''' </summary>
    Shared mySearchSettings As SearchSettings = New SearchSettings()
    ''' <summary>
    ''' True until this dialog records a hit in the current editor; together with the editor's own
    ''' FirstSearch it forces a fresh Find instead of FindNext or FindPrevious.
    ''' </summary>
    Private firstSearch As Boolean = True
    Private myIsReplace As Boolean
    ''' <summary>
    ''' Editor searched now; it is Nothing after NeuesEditFenster(Nothing), and then Find and the
    ''' buttons do nothing.
    ''' </summary>
    Private mySearch As SyntaxEdit
    Private findTextAtCursor As Boolean
    Private myOptions As SearchOptions
    Private myClearBookmarks As Boolean
    ''' <summary>
    ''' Editor where a cycle over open editors started; a walk stops when GetNextSyntaxEdit hands it
    ''' back. It starts as a fresh instance that no host editor can be.
    ''' </summary>
    Private firstSyntaxEdit As New SyntaxEdit
    ''' <summary>
    ''' Options and text of the last hit. A later search with the same text and options continues
    ''' with FindNext or FindPrevious, and ShowNotFound uses saveText to choose its message.
    ''' </summary>
    Private saveOptions As SearchOptions
    Private saveText As String = String.Empty

    Private SelFindWhat As cSelection = New cSelection
    Private SelReplaceWith As cSelection = New cSelection

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Strips every ampersand used as a mnemonic marker, so "&amp;Find" becomes "Find"; a doubled
    ''' "&amp;&amp;" is removed entirely, not reduced to one.
    ''' </summary>
    Private Function ExcludeAmpersand(ByVal AText As String) As String
        ExcludeAmpersand = AText
        Dim Pos As Integer = ExcludeAmpersand.IndexOf("&")
        While Pos >= 0
            ExcludeAmpersand = ExcludeAmpersand.Remove(Pos, 1)
            Pos = ExcludeAmpersand.IndexOf("&")
        End While
        Return ExcludeAmpersand
    End Function

    ''' <summary>
    ''' Shows or hides the replace row and shifts the controls below it by the row height plus 4
    ''' pixels. The constructor calls it once with IsReplace False, which moves them up. Later calls
    ''' come only from the IsReplace setter on a real change, so the up and down shifts alternate
    ''' and stay balanced.
    ''' </summary>
    Protected Sub ReplaceChanged()
        Dim deta As Integer = If(IsReplace, (cbReplaceWith.Height + 4), -(cbReplaceWith.Height + 4))
        Text = ExcludeAmpersand(If(IsReplace, StringConsts.DlgReplaceCaption, StringConsts.DlgSearchCaption))
        laReplaceWith.Visible = IsReplace
        cbReplaceWith.Visible = IsReplace
        btReplacePopup.Visible = IsReplace
        btReplaceAll.Visible = IsReplace
        ' In find mode the button carries an arrow because its first click only switches the
        ' dialog to replace mode.
        btReplace.Text = If(IsReplace, "&Replace", "&Replace  »")
        btPopup.Enabled = chbUseRegularExpressions.Checked
        btReplacePopup.Enabled = chbUseRegularExpressions.Checked
        pnlSearch.Top += deta
        btMarkAll.Top += deta
        btClose.Top += deta
        btHelp.Top += deta
        Height += deta
        ' Re-applies the project-scope restrictions, which may force find mode again.
        Dialog_Umbauen()
    End Sub

    ''' <summary>
    ''' Right-to-left for Search Up, case-insensitive unless Match Case, and Multiline when the
    ''' pattern contains the escaped sequence backslash r backslash n after FixCarriageReturn; text
    ''' is ByVal, so the caller's string is left as it was.
    ''' </summary>
    Private Function GetRegexOptions(ByVal text As String) As RegexOptions
        FixCarriageReturn(text)
        Return (If(chbSearchUp.Checked, RegexOptions.RightToLeft, 0) Or If(chbMatchCase.Checked, 0, RegexOptions.IgnoreCase) Or If(text IsNot Nothing And text.IndexOf("\r\n") >= 0, RegexOptions.Multiline, 0))
    End Function

    ''' <summary>
    ''' Counts the backslashes directly before index, and an odd count means the character there is
    ''' escaped. Example: in a\\\n the n at index 4 has three backslashes before it, so the result
    ''' is True; with two backslashes it would be False.
    ''' </summary>
    Private Function IsEscapeChar(ByVal s As String, ByVal index As Integer) As Boolean
        IsEscapeChar = False
        While index > 0
            If s(index - 1) = "\" Then
                IsEscapeChar = Not IsEscapeChar
                index -= 1
            Else : Exit While
            End If
        End While
        Return IsEscapeChar
    End Function

    ''' <summary>
    ''' Walks from the end so removals and insertions never shift characters not yet visited. For
    ''' each escaped ch it removes the backslash and ch and puts replace in their place. Example:
    ''' with ch "n" and replace "\r\n", a\nb becomes a\r\nb. Index 0 is never tested, since nothing
    ''' can precede it.
    ''' </summary>
    Private Sub ReplaceChar(ByRef s As String, ByVal ch As Char, ByVal replace As String)
        Dim i As Integer = (s.Length - 1)
        While i > 0
            If s(i) = ch And IsEscapeChar(s, i) Then
                s = s.Remove(i - 1, 2)
                If replace <> String.Empty Then
                    s = s.Insert(i - 1, replace)
                End If
                ' Together with the step below, moves past the pair just handled so the inserted
                ' text is not scanned again.
                i -= 1
            End If
            i -= 1
        End While
    End Sub

    ' replaces all "\r" and "\n" character sequences with one "\r\n" sequence
    Private Sub FixCarriageReturn(ByRef s As String)
        ReplaceChar(s, "r"c, String.Empty)
        ReplaceChar(s, "n"c, "\r\n")
    End Sub

    ''' <summary>
    ''' Returns Nothing when regular expressions are off or the pattern does not compile; a compile
    ''' error also goes to ErrorHandler.Error. The result is passed next to the options to the
    ''' editor's Find, ReplaceAll and MarkAll.
    ''' </summary>
    Private Function GetExpression() As Regex
        Dim expression As Regex = Nothing
        If chbUseRegularExpressions.Checked Then
            Try
                Dim txt As String = cbFindWhat.Text
                FixCarriageReturn(txt)
                expression = New Regex(txt, GetRegexOptions(cbFindWhat.Text))
            Catch e As Exception
                expression = Nothing
                ErrorHandler.Error(e)
            End Try
        End If
        Return expression
    End Function

    ''' <summary>
    ''' Builds the same Regex as GetExpression only to check that the pattern compiles, so callers
    ''' can skip history and searching on a bad pattern; a plain-text search always counts as valid.
    ''' </summary>
    Private Function IsExpressionValid() As Boolean
        IsExpressionValid = True
        If chbUseRegularExpressions.Checked Then
            Try
                Dim txt As String = cbFindWhat.Text
                FixCarriageReturn(txt)
                Dim expression As New Regex(txt, GetRegexOptions(cbFindWhat.Text))
            Catch e As Exception
                IsExpressionValid = False
                ErrorHandler.Error(e)
            End Try
        End If
        Return IsExpressionValid
    End Function

    ''' <summary>
    ''' Keeps a most-recently-used list: every existing copy of s is removed, then s goes to the
    ''' front, and empty strings are ignored. Example: ["b","a","b"] plus "b" gives ["b","a"].
    ''' </summary>
    Private Sub AddToHistory(ByVal List As System.Collections.IList, ByVal s As String)
        If s <> String.Empty Then
            Dim index As Integer = List.IndexOf(s)
            While index >= 0
                List.RemoveAt(index)
                index = List.IndexOf(s)
            End While
            List.Insert(0, s)
        End If
    End Sub

    ''' <summary>
    ''' Selecting index 0 afterwards shows the entry just moved to the front, so the box text stays
    ''' the same; the replace history changes only in replace mode.
    ''' </summary>
    Private Sub AddToHistory()
        If cbFindWhat.Text <> String.Empty Then
            AddToHistory(cbFindWhat.Items, cbFindWhat.Text)
            cbFindWhat.SelectedIndex = 0
        End If
        If IsReplace And cbReplaceWith.Text <> String.Empty Then
            AddToHistory(cbReplaceWith.Items, cbReplaceWith.Text)
            cbReplaceWith.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Snapshot used by Find to decide whether to continue and by ShowNotFound to pick its message.
    ''' </summary>
    Private Sub TextFound()
        firstSearch = False
        saveOptions = Options
        saveText = cbFindWhat.Text
    End Sub

    Private Sub btPopup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btPopup.Click
        cmFind.Show(DirectCast(sender, Control), New Point(0, 0))
    End Sub

    ''' <summary>
    ''' With the project scope the search goes to the host and the dialog closes; otherwise the
    ''' direction follows Search Up. History is updated only when the pattern is valid.
    ''' </summary>
    Private Sub btFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btFindNext.Click
        If IsExpressionValid() Then
            AddToHistory()
        End If
        If rbSearchProject.Checked Then
            Dim opt As SearchOptions = Options And (SearchOptions.CaseSensitive Or SearchOptions.WholeWords Or SearchOptions.RegularExpression)
            RaiseEvent SearchAllDocumentsOfProject(Me, cbFindWhat.Text, opt)
            Close()
            Return
        End If
        If chbSearchUp.Checked Then
            Find(eSearchOption.FindPrevious)
        Else
            Find(eSearchOption.FindNext)
        End If

        cbFindWhat.Focus()
    End Sub

    ''' <summary>
    ''' Runs after a search attempt. On a hit it moves the dialog off the selection, raises
    ''' FoundText and records the hit. On a miss with the all-open scope it asks the host for the
    ''' next editor. If that editor is neither Nothing nor the one the cycle began in, it switches
    ''' to it and returns True so the caller searches again there. Otherwise it reports not found
    ''' and makes the current editor the new start of the cycle.
    ''' </summary>
    Private Function weiterImNaechstenEdit(ByVal bGefunden As Boolean, Optional ByVal SearchOption As eSearchOption = eSearchOption.Find) As Boolean
        Dim NextSyntaxEdit As SyntaxEdit = Nothing
        weiterImNaechstenEdit = False

        If bGefunden Then
            If Visible Then
                ' The selection is widened by one character width on each side and converted from
                ' the editor's client coordinates to the screen, to compare with the form's screen
                ' Bounds.
                Dim rect As Rectangle = mySearch.Selection.SelectionToScreen()
                rect.Inflate(mySearch.Painter.FontWidth, 0)
                rect.Location = DirectCast(mySearch, Control).PointToScreen(rect.Location)
                EnsureVisible(rect)
            End If
            RaiseEvent FoundText(Me, mySearch)

            TextFound()
        Else
            If (rbSearchAllOpen.Checked) Then
                RaiseEvent GetNextSyntaxEdit(Me, NextSyntaxEdit, mySearch, eSearchTarget.AllOpenFiles, False)
            End If

            If Not NextSyntaxEdit Is Nothing And Not (NextSyntaxEdit Is firstSyntaxEdit) Then
                SyntaxEditWechsel(NextSyntaxEdit)
                weiterImNaechstenEdit = True
            Else
                ShowNotFound()
                firstSyntaxEdit = mySearch
            End If
        End If
        Return weiterImNaechstenEdit
    End Function

    ''' <summary>
    ''' Switching editor resets the continuation state through Init, so the next search there starts
    ''' fresh.
    ''' </summary>
    Private Sub SyntaxEditWechsel(ByVal SE As SyntaxEdit)
        mySearch = SE
        Init()
    End Sub

    ''' <summary>
    ''' Moves the dialog only when it overlaps rect. It goes below rect if it still fits inside the
    ''' working area, else above it with Top clamped at 0, and likewise to the right or left.
    ''' Example: with rect.Bottom 500, Height 300 and a working area 1040 high, 800 &lt; 1040, so
    ''' Top becomes 500.
    ''' </summary>
    Private Sub EnsureVisible(ByVal rect As Rectangle)
        Dim secRect As Rectangle = rect
        secRect.Intersect(Bounds)
        If Not secRect.IsEmpty Then
            If (rect.Bottom + Height) < SystemInformation.WorkingArea.Height Then
                Top = rect.Bottom
            Else
                Top = Math.Max(rect.Top - Height, 0)
            End If
            If (rect.Right + Width) < SystemInformation.WorkingArea.Width Then
                Left = rect.Right
            Else
                Left = Math.Max(rect.Left - Width, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' In find mode the first click only switches to replace mode. Later clicks replace the current
    ''' hit only if the editor has searched before, the find text is unchanged since the last hit
    ''' and NeedReplaceCurrent reports a match; after the replacement they move to the next or
    ''' previous hit. Otherwise a click only finds an occurrence without replacing it.
    ''' </summary>
    Private Sub btReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btReplace.Click
        If Not IsReplace Then
            IsReplace = True
        Else
            If IsExpressionValid() Then
                AddToHistory()
                If Not mySearch Is Nothing Then
                    Dim match As Match = Nothing
                    Dim opt As SearchOptions = Options
                    Dim Found As Boolean
                    'replace current
                    If Not mySearch.FirstSearch And cbFindWhat.Text = saveText And mySearch.NeedReplaceCurrent(match) Then
                        ' If ReplaceCurrent fails, Found stays False and the loop below moves to
                        ' the next editor or reports not found.
                        If mySearch.ReplaceCurrent(cbReplaceWith.Text, opt, match) Then
                            '' neu für die Sprungliste
                            RaiseEvent Sprungliste_Position_merken(Me)
                            If ((Options And SearchOptions.Reverse) <> 0) Then
                                Found = mySearch.FindPrevious()
                            Else
                                Found = mySearch.FindNext()
                            End If
                            If (Found) Then
                                '' neu für die Sprungliste
                                RaiseEvent Sprungliste_Gemerkte_Position_eintragen(Me)
                                '' neu für die Sprungliste
                                RaiseEvent Sprungliste_Position_eintragen(Me)
                            End If
                        End If
                    Else
                        Found = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                    End If
                    ' Repeats the search in each further editor handed over, until a hit or until
                    ' the cycle ends.
                    Do While weiterImNaechstenEdit(Found)
                        Found = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                    Loop
                End If
            End If
        End If
    End Sub


    Private Sub ADbasicSearchDialog_Move(ByVal sender As Object, ByVal e As EventArgs)
        Text = "Move"
    End Sub

    ''' <summary>
    ''' Hides the dialog while it works and first replaces any pending current hit. It then runs
    ''' ReplaceAll in this editor and, with the all-open scope, in each editor from
    ''' GetNextSyntaxEdit. The walk ends when the start editor comes round again, the host returns
    ''' Nothing or ReplaceAll reports stopped. Counts add up: 3 replacements here and 2 in the next
    ''' editor show 5.
    ''' </summary>
    Private Sub btReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btReplaceAll.Click
        Dim NextSyntaxEdit As SyntaxEdit = Nothing
        Dim stopped As Boolean = False
        If IsExpressionValid() Then
            AddToHistory()
            If Not mySearch Is Nothing Then
                Dim match As Match = Nothing
                Dim opt As SearchOptions = Options
                If Not mySearch.FirstSearch And cbFindWhat.Text = saveText And mySearch.NeedReplaceCurrent(match) Then
                    mySearch.ReplaceCurrent(cbReplaceWith.Text, opt, match)
                End If
                Dim replaces As Integer
                Dim overall As Integer = 0
                Visible = False
                If mySearch.ReplaceAll(cbFindWhat.Text, cbReplaceWith.Text, Options, GetExpression, replaces, stopped) Then
                    overall += replaces
                End If

                If (rbSearchAllOpen.Checked) Then
                    firstSyntaxEdit = mySearch
                    While Not (NextSyntaxEdit Is firstSyntaxEdit) And Not stopped
                        RaiseEvent GetNextSyntaxEdit(Me, NextSyntaxEdit, mySearch, eSearchTarget.AllOpenFiles, False)
                        If (NextSyntaxEdit Is Nothing) Then
                            Exit While
                        End If
                        SyntaxEditWechsel(NextSyntaxEdit)
                        RaiseEvent FoundText(Me, mySearch)

                        ' The start editor was handled before the loop, so it is skipped when it
                        ' comes round again.
                        If (NextSyntaxEdit IsNot firstSyntaxEdit) AndAlso (mySearch.ReplaceAll(cbFindWhat.Text, cbReplaceWith.Text, Options, GetExpression, replaces, stopped)) Then
                            overall += replaces
                        End If
                    End While
                End If
                MessageBox.Show(Me, String.Format(StringConsts.OccurencesReplaced, overall), Text)
                Visible = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same walk over open editors as Replace All, but without a stop flag; myClearBookmarks is
    ''' passed to each MarkAll call.
    ''' </summary>
    Private Sub btMarkAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btMarkAll.Click
        Dim NextSyntaxEdit As SyntaxEdit = Nothing
        If IsExpressionValid() Then
            If mySearch IsNot Nothing Then
                mySearch.MarkAll(cbFindWhat.Text, Options, GetExpression, myClearBookmarks)
                If (rbSearchAllOpen.Checked) Then
                    firstSyntaxEdit = mySearch
                    While NextSyntaxEdit IsNot firstSyntaxEdit
                        RaiseEvent GetNextSyntaxEdit(Me, NextSyntaxEdit, mySearch, eSearchTarget.AllOpenFiles, False)
                        If (NextSyntaxEdit Is Nothing) Then
                            Exit While
                        End If
                        SyntaxEditWechsel(NextSyntaxEdit)
                        mySearch.MarkAll(cbFindWhat.Text, Options, GetExpression, myClearBookmarks)
                    End While
                End If
            End If
        End If
    End Sub

    Private Sub chbUseRegularExpressions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles chbUseRegularExpressions.Click
        btPopup.Enabled = chbUseRegularExpressions.Checked
        btReplacePopup.Enabled = chbUseRegularExpressions.Checked
    End Sub

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' When the box still holds saveText, this text was found earlier and the search has gone
    ''' round; otherwise the text was never found.
    ''' </summary>
    Private Sub ShowNotFound()
        If cbFindWhat.Text = saveText Then
            MessageBox.Show(Me, String.Format(StringConsts.SearchReachedStartPos, cbFindWhat.Text), Text)
        Else
            MessageBox.Show(Me, String.Format(StringConsts.StringNotFound, cbFindWhat.Text), Text)
        End If
        cbFindWhat.Focus()
    End Sub
    ''' <summary>
    ''' Preselects the newest history entry when the box opens empty.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        If (cbFindWhat.Text = String.Empty) And (cbFindWhat.Items.Count > 0) Then
            cbFindWhat.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Each menu item's text is trimmed and cut at the first space, and only that first word is
    ''' inserted into the find box.
    ''' </summary>
    Private Sub miBeginWord_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles miZeroOrMore.Click, miTag.Click, miSingleChar.Click, miOr.Click, miOneOrMore.Click, _
    miOneCharNotInSet.Click, miOneCharInSet.Click, miEscape.Click, miEndLine.Click, miLineBreak.Click, miBeginLine.Click
        Dim text As String = DirectCast(sender, MenuItem).Text.Trim()
        Dim position As Integer = text.IndexOf(" "c)
        If position > 0 Then
            text = text.Substring(0, position)
        End If
        ' Replaces the range remembered by saveSelection, which is refreshed only on click and
        ' key-up in the box. That range is clipped to the current text.
        Dim selStart As Integer = Math.Min(SelFindWhat.Start, cbFindWhat.Text.Length)
        ' Example: box text "abc" with a remembered start of 5 and length of 2 gives start 3 and
        ' length 0, so the token is appended.
        Dim selLen As Integer = Math.Min(SelFindWhat.Laenge, cbFindWhat.Text.Length - selStart)
        cbFindWhat.Text = cbFindWhat.Text.Remove(selStart, selLen)
        cbFindWhat.Text = cbFindWhat.Text.Insert(selStart, text)
    End Sub

    ''' <summary>
    ''' Resets the continuation state so the next search is fresh; the Selection Only scope falls
    ''' back to the current document.
    ''' </summary>
    Private Sub Init()
        firstSearch = True
        saveOptions = SearchOptions.None
        saveText = String.Empty
        If rbSelectionOnly.Checked Then rbSearchCurrent.Checked = True
    End Sub
#End Region

#Region "Load From Resource"
    ''' <summary>
    ''' Captions come from StringConsts. The tagged-expression items read "$n caption n", for
    ''' example "$3 ... 3", and miFindWhatText_Click keeps only the first word, the .NET regex
    ''' substitution for group n.
    ''' </summary>
    Private Sub LoadFromResource()
        laFindWhat.Text = StringConsts.FindWhatCaption
        laReplaceWith.Text = StringConsts.ReplaceWithCaption
        chbMatchCase.Text = StringConsts.MatchCaseCaption
        chbMatchWholeWord.Text = StringConsts.MatchWholeWordCaption
        chbSearchHiddenText.Text = StringConsts.SearchHiddenTextCaption
        chbSearchUp.Text = StringConsts.SearchUpCaption
        chbUseRegularExpressions.Text = StringConsts.UseRegularExpressionsCaption
        chbPromptOnReplace.Text = StringConsts.PromptOnReplaceCaption
        gbSearch.Text = StringConsts.SearchCaption
        rbFromCursor.Text = StringConsts.FromCursorCaption
        rbEntireScope.Text = StringConsts.EntireScopeCaption
        rbSelectionOnly.Text = StringConsts.SelectionOnlyCaption
        btFindNext.Text = StringConsts.FindNextCaption
        btReplaceAll.Text = StringConsts.ReplaceAllCaption
        btMarkAll.Text = StringConsts.MarkAllCaption
        btClose.Text = StringConsts.CloseCaption
        btHelp.Text = StringConsts.HelpCaption
        miSingleChar.Text = StringConsts.SingleCharCaption
        miZeroOrMore.Text = StringConsts.ZeroOrMoreCaption
        miOneOrMore.Text = StringConsts.OneOrMoreCaption
        miBeginLine.Text = StringConsts.BeginLineCaption
        miEndLine.Text = StringConsts.EndLineCaption
        miLineBreak.Text = StringConsts.LineBreakCaption
        miOneCharInSet.Text = StringConsts.OneCharInSetCaption
        miOneCharNotInSet.Text = StringConsts.OneCharNotInSetCaption
        miOr.Text = StringConsts.OrCaption
        miEscape.Text = StringConsts.EscapeCaption
        miTag.Text = StringConsts.TagCaption
        miFindWhatText.Text = StringConsts.FindWhatTextCaption
        miTaggedExpression1.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 1)
        miTaggedExpression2.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 2)
        miTaggedExpression3.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 3)
        miTaggedExpression4.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 4)
        miTaggedExpression5.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 5)
        miTaggedExpression6.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 6)
        miTaggedExpression7.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 7)
        miTaggedExpression8.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 8)
        miTaggedExpression9.Text = String.Format("${1} {0} {1}", StringConsts.TagExpressionCaption, 9)
    End Sub
#End Region


    Private Sub btReplacePopup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btReplacePopup.Click
        cmReplace.Show(DirectCast(sender, Control), New Point(0, 0))
    End Sub

    ''' <summary>
    ''' Same insertion as miBeginWord_Click, but into the replace box at the range remembered for
    ''' it.
    ''' </summary>
    Private Sub miFindWhatText_Click(ByVal sender As Object, ByVal e As EventArgs) _
    Handles miFindWhatText.Click, miTaggedExpression1.Click, miTaggedExpression2.Click, miTaggedExpression3.Click, _
    miTaggedExpression4.Click, miTaggedExpression5.Click, miTaggedExpression6.Click, _
    miTaggedExpression7.Click, miTaggedExpression8.Click, miTaggedExpression9.Click
        Dim text As String = DirectCast(sender, MenuItem).Text.Trim()
        Dim position As Integer = text.IndexOf(" "c)
        If position > 0 Then
            text = text.Substring(0, position)
        End If
        Dim selStart As Integer = Math.Min(SelReplaceWith.Start, cbReplaceWith.Text.Length)
        Dim selLen As Integer = Math.Min(SelReplaceWith.Laenge, cbReplaceWith.Text.Length - selStart)
        cbReplaceWith.Text = cbReplaceWith.Text.Remove(selStart, selLen)
        cbReplaceWith.Text = cbReplaceWith.Text.Insert(selStart, text)
    End Sub

    ''' <summary>
    ''' Forward and WholeScope have no control here; they are carried over from the last value
    ''' assigned, and so is EntireScope unless From Cursor is selected.
    ''' </summary>
    Public Property Options() As SearchOptions
        Get
            ' The current-document, all-open and project scope radios are not encoded. Example for
            ' the last term: myOptions holding EntireScope, with From Cursor checked and Entire
            ' Scope unchecked, yields no EntireScope.
            Return CType( _
                IIf(chbMatchCase.Checked, SearchOptions.CaseSensitive, 0) Or _
                IIf(chbMatchWholeWord.Checked, SearchOptions.WholeWords, 0) Or _
                IIf(chbSearchHiddenText.Checked, SearchOptions.HiddenText, 0) Or _
                IIf(chbSearchUp.Checked, SearchOptions.Reverse, 0) Or _
                IIf(chbUseRegularExpressions.Checked, SearchOptions.RegularExpression, 0) Or _
                IIf(rbEntireScope.Checked, SearchOptions.EntireScope, 0) Or _
                IIf(rbSelectionOnly.Checked, SearchOptions.SelectedOnly, 0) Or _
                IIf(findTextAtCursor, SearchOptions.TextAtCursor, 0) Or _
                IIf(chbPromptOnReplace.Checked, SearchOptions.PromptOnReplace, 0) Or _
                IIf((myOptions And SearchOptions.Forward) <> 0, SearchOptions.Forward, 0) Or _
                IIf((myOptions And SearchOptions.WholeScope) <> 0, SearchOptions.WholeScope, 0) Or _
                IIf((myOptions And SearchOptions.EntireScope) <> 0 And Not rbFromCursor.Checked, SearchOptions.EntireScope, 0), SearchOptions)
        End Get
        Set(ByVal value As SearchOptions)
            ' The raw value is kept for the flags that have no control.
            myOptions = value
            chbMatchCase.Checked = ((value And SearchOptions.CaseSensitive) <> 0)
            chbMatchWholeWord.Checked = ((value And SearchOptions.WholeWords) <> 0)
            chbSearchHiddenText.Checked = ((value And SearchOptions.HiddenText) <> 0)
            chbSearchUp.Checked = ((value And SearchOptions.Reverse) <> 0)
            chbUseRegularExpressions.Checked = ((value And SearchOptions.RegularExpression) <> 0)
            rbEntireScope.Checked = ((value And SearchOptions.EntireScope) <> 0)
            rbSelectionOnly.Checked = ((value And SearchOptions.SelectedOnly) <> 0)
            btPopup.Enabled = chbUseRegularExpressions.Checked
            findTextAtCursor = ((value And SearchOptions.TextAtCursor) <> 0)
            chbPromptOnReplace.Checked = ((value And SearchOptions.PromptOnReplace) <> 0)
            ' Falls back to the current-document scope when no other scope radio is checked after
            ' the flags are applied.
            rbSearchCurrent.Checked = Not (rbSearchAllOpen.Checked Or rbSearchProject.Checked Or rbSelectionOnly.Checked)
        End Set
    End Property

    ''' <summary>
    ''' Only a real change reaches ReplaceChanged; assigning the current value does nothing.
    ''' </summary>
    Public Property IsReplace() As Boolean
        Get
            Return myIsReplace
        End Get
        Set(ByVal value As Boolean)
            If myIsReplace <> value Then
                myIsReplace = value
                ReplaceChanged()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Copies between the settings' generic string lists and a combo box's item list and replaces
    ''' the target's contents; the other overload casts each item to String.
    ''' </summary>
    Private Sub CopyList(ByVal FromList As IList(Of String), ByVal ToList As System.Collections.IList)
        ToList.Clear()
        For Each s As Object In FromList
            ToList.Add(s)
        Next
    End Sub

    Private Sub CopyList(ByVal FromList As System.Collections.IList, ByVal ToList As IList(Of String))
        ToList.Clear()
        For Each s As Object In FromList
            ToList.Add(CType(s, String))
        Next
    End Sub

    ''' <summary>
    ''' Toggles value in the shared options: it is set if none of its bits are set, otherwise all
    ''' its bits are cleared.
    ''' </summary>
    Private Sub CheckOption(ByVal value As SearchOptions)
        If (mySearchSettings.SearchOptions And value) = 0 Then
            mySearchSettings.SearchOptions = mySearchSettings.SearchOptions Or value
        Else
            mySearchSettings.SearchOptions = mySearchSettings.SearchOptions And Not value
        End If
    End Sub

    ''' <summary>
    ''' Prepares and shows the dialog and expects mySearch to be set. A non-blank editor selection
    ''' that StringItem.Split turns into one piece, or two with the second empty, prefills the find
    ''' box. A longer selection turns on Selected Only instead, but only while the dialog is hidden;
    ''' a hidden dialog also reloads the bookmark flag and the histories from the shared settings.
    ''' With no usable selection and TextAtCursor set in the settings, the text at the cursor is
    ''' used. A modal show returns ShowDialog's result; a modeless one returns None and stays on top
    ''' when there is no owner.
    ''' </summary>
    Private Function Execute( _
        ByVal isModal As Boolean, ByVal replaceMode As Boolean) As DialogResult
        Dim text As String = String.Empty
        Dim selectionOnly As Boolean = mySearch.CanSearchSelection(text) And (text.Trim <> String.Empty)
        Dim textsplit() As String = StringItem.Split(text)
        Dim canSearchSingleLine As Boolean = selectionOnly And (textsplit.Length <= 1)
        If (textsplit.Length = 2 AndAlso textsplit(1) = "") Then
            canSearchSingleLine = True
        End If
        If Not Visible Then
            myClearBookmarks = mySearchSettings.ClearBookmarks
            If selectionOnly And Not canSearchSingleLine Then
                Options = (Options Or SearchOptions.SelectedOnly)
            Else
                Options = (Options And Not SearchOptions.SelectedOnly)
            End If
            CopyList(mySearchSettings.SearchList, cbFindWhat.Items)
            CopyList(mySearchSettings.ReplaceList, cbReplaceWith.Items)
        End If
        If selectionOnly Then
            text = text.Trim()
            If canSearchSingleLine Then
                If text <> String.Empty Then
                    cbFindWhat.Text = text
                End If
            Else
                text = String.Empty
            End If
        ElseIf (mySearchSettings.SearchOptions And SearchOptions.TextAtCursor) <> 0 And text = String.Empty Then
            text = mySearch.GetTextToSearchAtCursor().Trim()
            If text <> String.Empty Then
                cbFindWhat.Text = text
            End If
        End If
        Me.IsReplace = replaceMode
        If isModal Then
            Return MyBase.ShowDialog()
        End If
        If Owner Is Nothing Then
            TopMost = True
        Else
            TopMost = False
        End If
        MyBase.Show()
        cbFindWhat.Focus()
        Return DialogResult.None
    End Function

    ''' <summary>
    ''' Tells the dialog which editor is active. A new editor resets the continuation state, drops
    ''' Selected Only from the shared options, pushes those options to the editor and becomes the
    ''' start of the cycle; Nothing hides the dialog and detaches it.
    ''' </summary>
    Public Sub NeuesEditFenster(ByVal search As SyntaxEdit)
        If search IsNot Nothing Then
            If (mySearch IsNot search) Then
                SyntaxEditWechsel(search)
                mySearchSettings.SearchOptions = (mySearchSettings.SearchOptions And Not SearchOptions.SelectedOnly)
                mySearch.SearchOptions = mySearchSettings.SearchOptions
                firstSyntaxEdit = search
            End If
        Else
            If Visible Then
                Hide()
            End If
            mySearch = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Find opens the modeless dialog in find mode, and the other values search at once. The
    ''' Selected variants first put the selection, or the text at the cursor, into the box and drop
    ''' Selected Only. A search continues with FindNext or FindPrevious only when this dialog and
    ''' the editor have both searched before and the text and options match the last hit. Otherwise
    ''' it records history, saves both lists to the shared settings and runs a fresh Find. Only
    ''' FindPreviousSelected adds Reverse to a fresh search, while the other values take it from
    ''' Search Up.
    ''' </summary>
    Public Sub Find(ByVal SearchOption As eSearchOption)
        Dim Found As Boolean
        Dim opt As SearchOptions = Options
        Dim text As String = String.Empty
        Dim replaceMode As Boolean = False

        '' neu für die Sprungliste
        RaiseEvent Sprungliste_Position_merken(Me)

        If mySearch Is Nothing Then Exit Sub
        If SearchOption = ADbasicSearchDialog.eSearchOption.Find Then
            Execute(False, replaceMode)
        Else
            If IsExpressionValid() Then
                text = mySearch.GetTextToSearchAtCursor().Trim()
                If SearchOption = ADbasicSearchDialog.eSearchOption.FindNextSelected Or SearchOption = ADbasicSearchDialog.eSearchOption.FindPreviousSelected Then
                    If mySearch.Selection.SelectedText <> "" Then text = mySearch.Selection.SelectedText
                    cbFindWhat.Text = text
                    opt = opt And Not SearchOptions.SelectedOnly
                End If
                If SelectionOnlyValid(opt) Then
                    If Not (mySearch.FirstSearch Or firstSearch) And cbFindWhat.Text = saveText And opt = saveOptions Then
                        Select Case SearchOption
                            Case eSearchOption.FindNext, eSearchOption.FindNextSelected
                                Found = mySearch.FindNext()
                            Case eSearchOption.FindPrevious, eSearchOption.FindPreviousSelected
                                Found = mySearch.FindPrevious()
                        End Select
                    Else
                        AddToHistory()
                        CopyList(cbFindWhat.Items, mySearchSettings.SearchList)
                        CopyList(cbReplaceWith.Items, mySearchSettings.ReplaceList)
                        opt = If(SearchOption = eSearchOption.FindPreviousSelected, opt Or SearchOptions.Reverse, opt)
                        Found = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                    End If
                    If (Found) Then
                        '' neu für die Sprungliste
                        RaiseEvent Sprungliste_Gemerkte_Position_eintragen(Me)
                        '' neu für die Sprungliste
                        RaiseEvent Sprungliste_Position_eintragen(Me)
                    End If
                    ' Walks on to further open editors as in btReplace_Click and raises the jump
                    ' list events for each hit there.
                    Do While weiterImNaechstenEdit(Found, SearchOption)
                        Found = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                        If (Found) Then
                            '' neu für die Sprungliste
                            RaiseEvent Sprungliste_Gemerkte_Position_eintragen(Me)
                            '' neu für die Sprungliste
                            RaiseEvent Sprungliste_Position_eintragen(Me)
                        End If
                    Loop
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the owner first, so Execute's TopMost choice and the focus return in FormClosing use
    ''' it.
    ''' </summary>
    Public Sub Find(ByVal Owner As Form, ByVal SearchOption As eSearchOption)
        Me.Owner = Owner
        Find(SearchOption)
    End Sub

    Public Sub Replace()
        Dim replaceMode As Boolean = True

        Execute(False, replaceMode)
    End Sub

    ''' <summary>
    ''' Project scope would force find mode through Dialog_Umbauen, so it is switched to the
    ''' current-document scope before the dialog opens in replace mode.
    ''' </summary>
    Public Sub Replace(ByVal owner As Form)
        Me.Owner = owner
        If rbSearchProject.Checked Then
            rbSearchCurrent.Checked = True
        End If
        Replace()
    End Sub

    ''' <summary>
    ''' Returns False and tells the user when Selected Only is requested but the editor has no
    ''' non-blank selection; otherwise returns True.
    ''' </summary>
    Public Function SelectionOnlyValid(ByVal opt As SearchOptions) As Boolean
        SelectionOnlyValid = True
        If (opt And SearchOptions.SelectedOnly) <> 0 Then
            Dim text As String = String.Empty
            If Not (mySearch.CanSearchSelection(text) And (text.Trim() <> String.Empty)) Then
                SelectionOnlyValid = False
                MessageBox.Show(Me, "Please select some text before using the 'Selection Only' search option", Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If
    End Function

#Region " Windows Form Designer bezogener Code "

    ''' <summary>
    ''' ReplaceChanged runs once to collapse the replace row and set the caption, and then the
    ''' defaults are applied without PromptOnReplace.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer notwendig.
        InitializeComponent()

        ReplaceChanged()
        Options = (SearchOptions.Default And Not SearchOptions.PromptOnReplace)

    End Sub

#End Region

    Private Sub cbFindWhat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cbFindWhat.Click
        saveSelection(sender, SelFindWhat)
    End Sub
    Private Sub cbFindWhat_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cbFindWhat.KeyUp
        saveSelection(sender, SelFindWhat)
    End Sub

    ''' <summary>
    ''' Copies the combo box's current selection into sel; cSelection is a class, so the field
    ''' passed in is updated in place.
    ''' </summary>
    Private Sub saveSelection(ByVal sender As Object, ByRef sel As cSelection)
        sel.Start = CType(sender, ComboBox).SelectionStart
        sel.Laenge = CType(sender, ComboBox).SelectionLength
    End Sub
    Private Sub cbReplaceWith_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cbReplaceWith.Click
        saveSelection(sender, SelReplaceWith)
    End Sub
    Private Sub cbReplaceWith_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cbReplaceWith.KeyUp
        saveSelection(sender, SelReplaceWith)
    End Sub

    ''' <summary>
    ''' Writes the options, the bookmark flag and the histories back to the shared settings, returns
    ''' focus to the owner and hides the form. A close by the user is cancelled, so this instance
    ''' stays alive and can be shown again.
    ''' </summary>
    Private Sub ADbasicSearchDialog_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        mySearchSettings.SearchOptions = Options
        mySearchSettings.ClearBookmarks = myClearBookmarks
        CopyList(cbFindWhat.Items, mySearchSettings.SearchList)
        CopyList(cbReplaceWith.Items, mySearchSettings.ReplaceList)
        If Not Owner Is Nothing Then
            Owner.Focus()
        End If
        Hide()
        If (e.CloseReason = CloseReason.UserClosing) Then e.Cancel = True
    End Sub

    Private Sub ADbasicSearchDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        LoadFromResource()
    End Sub

    ''' <summary>
    ''' With the project scope visible and checked, the options and buttons that do not apply are
    ''' disabled and the find button reads Find. Checking the project scope also forces find mode,
    ''' even when it is hidden.
    ''' </summary>
    Private Sub Dialog_Umbauen()
        Dim sPFind As Boolean = rbSearchProject.Visible And rbSearchProject.Checked
        chbSearchHiddenText.Enabled = Not sPFind
        chbSearchUp.Enabled = Not sPFind
        chbPromptOnReplace.Enabled = Not sPFind
        btReplace.Enabled = Not sPFind
        btReplaceAll.Enabled = Not sPFind
        btMarkAll.Enabled = Not sPFind
        If rbSearchProject.Checked Then IsReplace = False
        btFindNext.Text = If(sPFind, "&Find", "&Find Next")
    End Sub

    ''' <summary>
    ''' Handles every scope radio, so the restrictions follow any change of scope.
    ''' </summary>
    Private Sub rbSearchProject_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbSearchCurrent.CheckedChanged, rbSearchProject.CheckedChanged, rbSearchAllOpen.CheckedChanged, rbSelectionOnly.CheckedChanged
        Dialog_Umbauen()
    End Sub

    ''' <summary>
    ''' Chooses the help context from the current find or replace mode.
    ''' </summary>
    Private Sub ADbasicSearchDialog_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        If IsReplace Then
            FHauptform.FensterHilfe_Aufrufen(HilfeKontext.Ersetzendialog)  'IDH_Dlg_Search_Ersetzen
        Else
            FHauptform.FensterHilfe_Aufrufen(HilfeKontext.Suchendialog)  'IDH_Dlg_Search_Suchen
        End If

    End Sub
End Class

End Namespace
