' Runs a modeless find-and-replace form over QWhale SyntaxEdit editors, turning its check boxes
' into SearchOptions and, when regular expressions are on, the search box into a Regex before
' calling the editor's Find, FindNext, FindPrevious, ReplaceCurrent, ReplaceAll and MarkAll. The
' host hands it the active editor through NeuesEditFenster and answers GetNextSyntaxEdit when a
' search should move on to the next open editor; firstSyntaxEdit marks where that round began so
' the walk stops after one pass. saveText, saveOptions and firstSearch remember the last
' successful search, so a repeated request continues with FindNext or replaces the current match
' instead of starting over. Options, bookmark flag and both histories live in a Shared
' SearchSettings; Execute loads them while the form is hidden, and FormClosing writes them back
' and hides the form instead of closing it. Sprungliste events are raised around searches so the
' host can record positions.
Imports System.Text.RegularExpressions
Imports QWhale.Common
Imports QWhale.Editor
Imports QWhale.Editor.TextSource
Imports QWhale.Editor.Dialogs
Namespace ADbasic6
Public Class ADbasicSearchDialog

#Region "Events"
    ''' <summary>
    ''' Holds a combo box's selection start and length, captured on click and key-up, so the regex
    ''' helper menus can later overwrite exactly that range.
    ''' </summary>
    Private Class cSelection
        Public Start As Int32 = 0
        Public Laenge As Int32 = 0
    End Class
    ''' <summary>
    ''' SelFindWhat follows the search box and SelReplaceWith the replace box; both start at 0 and
    ''' 0, so before any click a menu token is inserted at the start of the text.
    ''' </summary>
    Dim SelFindWhat As New cSelection
    Dim SelReplaceWith As New cSelection

    ''' <summary>
    ''' Passed to the host with GetNextSyntaxEdit; every call in this class passes AllOpenFiles,
    ''' with Rueckwaerts False.
    ''' </summary>
    Enum eSearchTarget
        AllOpenFiles
        AllProjectFiles
    End Enum
    ''' <summary>
    ''' True until a search in the current editor has found something; Init sets it back, and while
    ''' it is True the next Find runs a fresh search instead of FindNext or FindPrevious.
    ''' </summary>
    Private firstSearch As Boolean = True
    Private myIsReplace As Boolean
    ''' <summary>
    ''' The editor every search acts on; SyntaxEditWechsel replaces it when a search moves to
    ''' another open editor, and NeuesEditFenster sets it to Nothing when the host has no editor.
    ''' </summary>
    Private mySearch As SyntaxEdit

    ''' <summary>
    ''' Raised with the editor holding a match, and during Replace All with each editor switched to,
    ''' so the host learns which editor is being searched.
    ''' </summary>
    Public Event FoundText(ByVal Sender As Object, ByRef MySyntaxEdit As SyntaxEdit)
    ''' <summary>
    ''' The host sets NextSyntaxEdit by reference to the editor that follows ActualSyntaxEdit;
    ''' leaving it Nothing ends the walk over open editors.
    ''' </summary>
    Public Event GetNextSyntaxEdit( _
        ByVal Sender As Object, _
        ByRef NextSyntaxEdit As SyntaxEdit, _
        ByVal ActualSyntaxEdit As SyntaxEdit, _
        ByVal Target As eSearchTarget, _
        ByVal Rueckwaerts As Boolean)

    ''' <summary>
    ''' Raised instead of a local search when project scope is chosen; the dialog closes right after
    ''' raising it.
    ''' </summary>
    Public Event SearchAllDocumentsOfProject(ByVal Sender As Object, ByVal Text As String, ByVal Options As SearchOptions)
    ''' <summary>
    ''' Position_merken is raised before a search; after a successful match
    ''' Gemerkte_Position_eintragen and then Position_eintragen follow, in that order.
    ''' </summary>
    Public Event Sprungliste_Position_merken(ByVal sender As Object)
    Public Event Sprungliste_Gemerkte_Position_eintragen(ByVal sender As Object)
    Public Event Sprungliste_Position_eintragen(ByVal sender As Object)

#End Region

#Region "SearchSettings"
    ''' <summary>
    ''' Shared by every instance of the dialog, so options, the bookmark flag and both histories
    ''' survive between openings; Execute copies them into the form, and Find and FormClosing copy
    ''' them back.
    ''' </summary>
    Private Shared mySearchSettings As New SearchSettings

    ''' <summary>
    ''' Start of the current round over open editors: the walks in weiterImNaechstenEdit, Replace
    ''' All and Mark All end when the host hands this editor back. The initial New instance is never
    ''' passed to the host, so it matches no real editor until it is assigned.
    ''' </summary>
    Private firstSyntaxEdit As New SyntaxEdit
    'allowed a quick search in all text windows in one direction
    ' if the search term is found one time the search is incorrect
    ' when the search is executed again, after editing the document

    Public Enum eSearchOption
        ''' <summary>
        ''' Find only shows the dialog; the other values search at once, and the Selected variants
        ''' take the editor's selection or the word at the cursor as the search text.
        ''' </summary>
        Find = 0
        FindNext = 1
        FindNextSelected = 2
        FindPrevious = 3
        FindPreviousSelected = 4
    End Enum

#End Region


#Region "Location"
    ''' <summary>
    ''' Removes every '&amp;' so mnemonic markers do not appear in the window title: "&amp;Replace"
    ''' becomes "Replace", and "a&amp;&amp;b" becomes "ab", because each pass deletes the first
    ''' '&amp;' still left.
    ''' </summary>
    Private Function ExcludeAmpersand(ByVal AText As String) As String
        Dim amp As Int32
        ExcludeAmpersand = AText
        amp = ExcludeAmpersand.IndexOf("&")
        While amp >= 0
            ExcludeAmpersand = ExcludeAmpersand.Remove(amp, 1)
            amp = ExcludeAmpersand.IndexOf("&")
        End While
    End Function
#End Region
#Region "Location"
    ''' <summary>
    ''' Shows or hides the replace row and moves everything below it by the row height plus 4
    ''' pixels, down when entering replace mode and up when leaving it. The shift is relative, so it
    ''' must run once for each real change of IsReplace; the constructor's call, made while
    ''' IsReplace is still False, collapses the replace row as it was laid out in the designer.
    ''' </summary>
    Protected Sub ReplaceChanged()
        Dim X As Integer = If(IsReplace, cbReplaceWith.Height + 4, -cbReplaceWith.Height - 4)
        Text = ExcludeAmpersand(If(IsReplace, StringConsts.DlgReplaceCaption, StringConsts.DlgSearchCaption))
        laReplaceWith.Visible = IsReplace
        cbReplaceWith.Visible = IsReplace
        btReplacePopup.Visible = IsReplace
        btReplaceAll.Visible = IsReplace
        ' In search mode this button switches the dialog into replace mode (see btReplace_Click),
        ' hence the arrow in its caption.
        btReplace.Text = If(IsReplace, "&Replace", "&Replace  »")

        btPopup.Enabled = chbUseRegularExpressions.Checked
        btReplacePopup.Enabled = chbUseRegularExpressions.Checked

        pnlSearch.Top += X
        btMarkAll.Top += X
        btClose.Top += X
        btHelp.Top += X

        Height += X
        ' If project scope is checked, Dialog_Umbauen sets IsReplace back to False, which runs
        ' this method again and undoes the expansion.
        Dialog_Umbauen()
    End Sub

    ''' <summary>
    ''' Maps the check boxes onto Regex flags: RightToLeft when searching up, IgnoreCase unless
    ''' Match Case is ticked, and Multiline when the pattern, after FixCarriageReturn, contains the
    ''' escape \r\n; "a\nb" therefore turns on Multiline. text is passed by value, so the fixing
    ''' only changes this local copy.
    ''' </summary>
    Private Function GetRegexOptions(ByVal text As String) As RegexOptions
        FixCarriageReturn(text)
        Return CType( _
            (If(chbSearchUp.Checked, RegexOptions.RightToLeft, RegexOptions.None) Or _
             If(chbMatchCase.Checked, RegexOptions.None, RegexOptions.IgnoreCase) Or _
             If(text IsNot Nothing And text.IndexOf("\r\n") >= 0, RegexOptions.Multiline, RegexOptions.None)), RegexOptions)
    End Function

    ''' <summary>
    ''' Counts the backslashes directly before index and returns True for an odd count, meaning the
    ''' character at index is escaped: in "x\n" the n has one backslash before it and is escaped, in
    ''' "\\n" it has two and is not.
    ''' </summary>
    Private Function IsEscapeChar(ByVal s As String, ByVal index As Int32) As Boolean
        IsEscapeChar = False
        While index > 0
            If s.Chars(index - 1) = "\" Then
                IsEscapeChar = Not IsEscapeChar
            Else
                Exit Function
            End If
            index -= 1
        End While
    End Function


    ''' <summary>
    ''' Scans from the end and replaces each escaped ch, together with its backslash, by replace, or
    ''' simply drops both when replace is empty; scanning backwards keeps the indexes still to visit
    ''' valid while the string changes length. The extra decrement after a hit steps over the
    ''' consumed backslash. Example: "a\nb" with 'n' and "\r\n" gives "a\r\nb". Index 0 is not
    ''' visited, since no backslash can precede it.
    ''' </summary>
    Private Sub ReplaceChar(ByRef s As String, ByVal ch As Char, ByVal replace As String)
        Dim index As Int32 = s.Length - 1
        Do While index > 0
            If s.Chars(index) = ch And IsEscapeChar(s, index) Then
                s = s.Remove(index - 1, 2)
                If replace <> String.Empty Then
                    s = s.Insert(index - 1, replace)
                End If
                index -= 1
            End If
            index -= 1
        Loop
    End Sub

    ''' <summary>
    ''' Normalises line-break escapes in a pattern: \r is removed first, then each \n becomes \r\n,
    ''' so both "\n" and "\r\n" end up as "\r\n" and a lone "\r" disappears. In the reverse order
    ''' the \r inserted for each \n would be stripped again.
    ''' </summary>
    Private Sub FixCarriageReturn(ByRef s As String)
        ReplaceChar(s, "r"c, String.Empty)
        ReplaceChar(s, "n"c, "\r\n")
    End Sub

    ''' <summary>
    ''' Returns Nothing when regular expressions are off; otherwise compiles the fixed pattern with
    ''' the options from GetRegexOptions. A pattern that fails to compile is reported through
    ''' ErrorHandler and also yields Nothing.
    ''' </summary>
    Private Function GetExpression() As Regex
        GetExpression = Nothing
        If chbUseRegularExpressions.Checked Then
            Try
                Dim s As String = cbFindWhat.Text
                FixCarriageReturn(s)
                GetExpression = New Regex(s, GetRegexOptions(cbFindWhat.Text))
            Catch e As Exception
                GetExpression = Nothing
                QWhale.Common.ErrorHandler.Error(e)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Compiles the same Regex as GetExpression only to test it, and is always True with regular
    ''' expressions off; callers check it before saving history or searching, and each failed check
    ''' reports the error again.
    ''' </summary>
    Private Function IsExpressionValid() As Boolean
        IsExpressionValid = True
        If chbUseRegularExpressions.Checked Then
            Try
                Dim s As String = cbFindWhat.Text
                FixCarriageReturn(s)
                Dim r As New Regex(s, GetRegexOptions(cbFindWhat.Text))
            Catch e As Exception
                IsExpressionValid = False
                QWhale.Common.ErrorHandler.Error(e)
            End Try
        End If
    End Function

    ''' <summary>
    ''' Moves s to the top of the list after removing every earlier copy, so each entry appears
    ''' once; empty strings are ignored. Example: ["b","a","b"] with "b" becomes ["b","a"].
    ''' </summary>
    Private Sub AddToHistory(ByVal List As IList, ByVal s As String)
        Dim i As Int32
        If s <> String.Empty Then
            i = List.IndexOf(s)
            While i >= 0
                List.RemoveAt(i)
                i = List.IndexOf(s)
            End While
            List.Insert(0, s)
        End If
    End Sub

    ''' <summary>
    ''' Selecting index 0 shows the entry just moved to the top; the replace box enters its history
    ''' only in replace mode.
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

    'Search in progress
    Private saveOptions As SearchOptions
    Private saveText As String = String.Empty
    ''' <summary>
    ''' Records that the current editor has a match, and with which text and options; Find and the
    ''' replace buttons compare against these to continue from that match, and ShowNotFound uses
    ''' saveText to choose its message.
    ''' </summary>
    Private Sub TextFound()
        firstSearch = False
        saveOptions = Options
        saveText = cbFindWhat.Text
    End Sub

#End Region
#Region "SearchButtons"
    Private Sub btPopup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btPopup.Click
        cmFind.Show(DirectCast(sender, Control), New Point(0, 0))
    End Sub

    Private Sub btFindNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btFindNext.Click

        If IsExpressionValid Then AddToHistory()
        If rbSearchProject.Checked Then
            ' Only the lowest three bits of the options go with the project-wide search.
            Dim search As SearchOptions = Options And &H7
            RaiseEvent SearchAllDocumentsOfProject(Me, cbFindWhat.Text, search)
            Close()
        Else
            If chbSearchUp.Checked Then
                Find(eSearchOption.FindPrevious)
            Else
                Find(eSearchOption.FindNext)
            End If
            cbFindWhat.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Handles the outcome of one search and returns True only when it has switched to another open
    ''' editor, so callers loop: search, call this, search again in the new editor. A hit moves the
    ''' dialog off the match, raises FoundText and records the state. A miss asks the host for the
    ''' next editor when All Open is chosen; when the host returns Nothing or the editor the round
    ''' began in, the not-found message is shown and the current editor becomes the next starting
    ''' point.
    ''' </summary>
    Private Function weiterImNaechstenEdit(ByVal bGefunden As Boolean, Optional ByVal SearchOption As eSearchOption = eSearchOption.Find) As Boolean
        Dim nextSyntaxEdit As SyntaxEdit = Nothing

        weiterImNaechstenEdit = False

        If bGefunden Then
            Dim r As Rectangle
            If Me.Visible Then
                r = mySearch.Selection.SelectionToScreen
                ' The selection rectangle is widened by one character width on each side before it
                ' is converted to screen coordinates, so the dialog also stays clear of the text
                ' just around the match.
                r.Inflate(mySearch.Painter.FontWidth, 0)
                r.Location = mySearch.PointToScreen(r.Location)
                EnsureVisible(r)
            End If
            RaiseEvent FoundText(Me, mySearch)
            TextFound()
        Else
            'nur einmal auf die anderen Edits vorspulen
            If rbSearchAllOpen.Checked Then
                RaiseEvent GetNextSyntaxEdit(Me, nextSyntaxEdit, mySearch, eSearchTarget.AllOpenFiles, False)
            End If

            If nextSyntaxEdit IsNot Nothing And nextSyntaxEdit IsNot firstSyntaxEdit Then
                SyntaxEditWechsel(nextSyntaxEdit)
                Return True
            Else
                ShowNotFound()
                firstSyntaxEdit = mySearch
            End If
        End If
    End Function

    ''' <summary>
    ''' Switching editors always resets the continuation state through Init, so the first search in
    ''' the new editor is a fresh Find.
    ''' </summary>
    Private Sub SyntaxEditWechsel(ByVal SE As SyntaxEdit)
        mySearch = SE
        Init()
    End Sub

    ''' <summary>
    ''' Moves the dialog only when the rectangle overlaps it: below the match if it still fits above
    ''' the bottom of the working area, otherwise above it, and to the right if it fits, otherwise
    ''' to the left, never past 0. Example: match from 880 to 900, dialog 200 high, working area
    ''' 1040 high: 1100 does not fit, so Top becomes 680.
    ''' </summary>
    Private Sub EnsureVisible(ByVal rect As Rectangle)
        'adjust the position if the rectangle isn't visible on the screen
        Dim r As Rectangle = rect
        r.Intersect(Bounds)
        If Not r.IsEmpty Then
            If rect.Bottom + Height < SystemInformation.WorkingArea.Height Then
                Top = rect.Bottom
            Else
                Top = Math.Max(rect.Top - Height, 0)
            End If
            If rect.Right + Width < SystemInformation.WorkingArea.Width Then
                Left = rect.Right
            Else
                Left = Math.Max(rect.Left - Width, 0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The first click only switches into replace mode. After that, if the editor's last search was
    ''' for the same text and the selection is still a match (NeedReplaceCurrent), that match is
    ''' replaced and the next one in the search direction is selected; otherwise the click only
    ''' finds a match without replacing anything. The loop at the end carries the search into other
    ''' open editors.
    ''' </summary>
    Private Sub btReplace_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btReplace.Click
        If Not IsReplace Then
            IsReplace = True
        Else
            If Not IsExpressionValid Then Exit Sub
            AddToHistory()
            If mySearch IsNot Nothing Then
                Dim RegMatch As Match = Nothing
                Dim opt As SearchOptions = Options
                Dim gefunden As Boolean


                If Not mySearch.FirstSearch And _
                  cbFindWhat.Text = saveText And _
                  mySearch.NeedReplaceCurrent(RegMatch) Then

                    If mySearch.ReplaceCurrent(cbReplaceWith.Text, opt, RegMatch) Then
                        RaiseEvent Sprungliste_Position_merken(Me)
                        If (Options And SearchOptions.SearchUp) Then
                            gefunden = mySearch.FindPrevious
                        Else
                            gefunden = mySearch.FindNext
                        End If
                        If gefunden Then
                            RaiseEvent Sprungliste_Gemerkte_Position_eintragen(Me)
                            RaiseEvent Sprungliste_Position_eintragen(Me)
                        End If
                    End If
                Else
                    gefunden = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                End If
                While weiterImNaechstenEdit(gefunden)
                    gefunden = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                End While
            End If
        End If
    End Sub
#End Region

    Private Sub ADbasicSearchDialog_Move(ByVal sender As Object, ByVal e As EventArgs)
        Text = "Move"
    End Sub

    ''' <summary>
    ''' Replaces a pending current match first, then runs ReplaceAll on the current editor and, with
    ''' All Open chosen, on each editor the host hands over, until it returns Nothing or the first
    ''' editor again, or ReplaceAll sets fertig. Each call's count is added only when that call
    ''' reports a find. The dialog stays hidden during the run and reappears after the total is
    ''' shown.
    ''' </summary>
    Private Sub btReplaceAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btReplaceAll.Click
        Dim nextSyntaxEdit As SyntaxEdit = Nothing
        Dim fertig As Boolean = False

        If Not IsExpressionValid Then Exit Sub
        AddToHistory()
        If mySearch IsNot Nothing Then
            Dim gefunden As Boolean
            Dim RegMatch As Match = Nothing
            Dim opt As SearchOptions = Me.Options

            If Not mySearch.FirstSearch And cbFindWhat.Text = saveText And mySearch.NeedReplaceCurrent(RegMatch) Then
                mySearch.ReplaceCurrent(cbReplaceWith.Text, opt, RegMatch)
            End If

            Dim count As Int32
            Dim totalcount As Int32 = 0

            Me.Visible = False
            gefunden = mySearch.ReplaceAll(cbFindWhat.Text, cbReplaceWith.Text, Options, GetExpression, count, fertig)
            If gefunden Then totalcount += count

            If rbSearchAllOpen.Checked Then
                'erste Textdatei merken, wird in SyntaxEditWechsel() überschrieben
                firstSyntaxEdit = mySearch
                While Not nextSyntaxEdit Is firstSyntaxEdit And Not fertig
                    RaiseEvent GetNextSyntaxEdit(Me, nextSyntaxEdit, mySearch, eSearchTarget.AllOpenFiles, False)
                    If nextSyntaxEdit IsNot Nothing And nextSyntaxEdit IsNot firstSyntaxEdit Then
                        SyntaxEditWechsel(nextSyntaxEdit)
                        RaiseEvent FoundText(Me, mySearch)
                        gefunden = mySearch.ReplaceAll(cbFindWhat.Text, cbReplaceWith.Text, Options, GetExpression, count, fertig)
                        If gefunden Then totalcount += count
                    Else
                        Exit While
                    End If
                End While
            End If

            MessageBox.Show( _
                Me, _
                String.Format(StringConsts.OccurencesReplaced, totalcount), _
                Text)
            Me.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Marks every match in the current editor, passing the bookmark-clearing flag from the
    ''' settings; with All Open chosen it repeats this in each editor the host returns, and the loop
    ''' ends once the host returns Nothing or has handed back the editor the round began in.
    ''' </summary>
    Private Sub btMarkAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btMarkAll.Click
        If Not IsExpressionValid() Then Exit Sub
        Dim nextSyntaxEdit As SyntaxEdit = Nothing
        If mySearch IsNot Nothing Then
            mySearch.MarkAll(cbFindWhat.Text, Options, GetExpression, myClearBookmarks)
            If rbSearchAllOpen.Checked Then
                'erste Textdatei merken, wird in SyntaxEditWechsel() überschrieben
                firstSyntaxEdit = mySearch

                While nextSyntaxEdit IsNot firstSyntaxEdit
                    RaiseEvent GetNextSyntaxEdit(Me, nextSyntaxEdit, mySearch, eSearchTarget.AllOpenFiles, False)
                    If nextSyntaxEdit IsNot Nothing Then
                        SyntaxEditWechsel(nextSyntaxEdit)
                        mySearch.MarkAll(cbFindWhat.Text, Options, GetExpression, myClearBookmarks)
                    Else
                        Exit While
                    End If
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Keeps the two regex helper menus usable only while regular expressions are on.
    ''' </summary>
    Private Sub chbUseRegularExpressions_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        chbUseRegularExpressions.Click
        btPopup.Enabled = chbUseRegularExpressions.Checked
        btReplacePopup.Enabled = chbUseRegularExpressions.Checked
    End Sub

    Private Sub btClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' A term equal to saveText has matched in the current editor since the last Init, so a miss
    ''' means the search has come back round; any other term was not found at all.
    ''' </summary>
    Private Sub ShowNotFound()
        If cbFindWhat.Text = saveText Then
            MessageBox.Show( _
                Me, _
                String.Format(StringConsts.SearchReachedStartPos, cbFindWhat.Text), _
                Text)
        Else
            MessageBox.Show( _
                Me, _
                String.Format(StringConsts.StringNotFound, cbFindWhat.Text), _
                Text)
        End If
        cbFindWhat.Focus()
    End Sub

#Region "Location"
    ''' <summary>
    ''' Fills an empty search box with the most recent history entry.
    ''' </summary>
    Protected Overrides Sub OnLoad(ByVal e As System.EventArgs)
        MyBase.OnLoad(e)
        If cbFindWhat.Text = String.Empty And cbFindWhat.Items.Count > 0 Then
            cbFindWhat.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Inserts the regex token named by the clicked menu item into the search box. The token is the
    ''' caption up to its first space, so a caption "x y" inserts "x", and a caption without a space
    ''' is used whole. It replaces the range saved in SelFindWhat, clipped to the current text: for
    ''' "abc" with a saved start of 5 and length of 2, start becomes 3 and length 0, so the token is
    ''' appended.
    ''' </summary>
    Private Sub miBeginWord_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        miBeginLine.Click, _
        miEndLine.Click, _
        miOneOrMore.Click, _
        miZeroOrMore.Click, _
        miSingleChar.Click, _
        miOneCharInSet.Click, _
        miOneCharNotInSet.Click, _
        miOr.Click, _
        miEscape.Click, _
        miTag.Click, _
        miLineBreak.Click
        Dim s As String = CType(sender, MenuItem).Text.Trim
        Dim index As Int32 = s.IndexOf(" "c)
        If index > 0 Then
            s = s.Substring(0, index)
        End If
        ' Overwrites the selection remembered from the last click or key-up in the combo, clipped to
        ' the current text.
        Dim selStart As Integer = Math.Min(SelFindWhat.Start, cbFindWhat.Text.Length)
        Dim selLen As Integer = Math.Min(SelFindWhat.Laenge, cbFindWhat.Text.Length - selStart)
        cbFindWhat.Text = cbFindWhat.Text.Remove(selStart, selLen)
        cbFindWhat.Text = cbFindWhat.Text.Insert(selStart, s)
    End Sub

    ''' <summary>
    ''' Clears the continuation state so the next search starts fresh; a Selection Only choice falls
    ''' back to the current document.
    ''' </summary>
    Private Sub Init()
        firstSearch = True
        saveOptions = 0
        saveText = String.Empty
        If rbSelectionOnly.Checked Then
            rbSearchCurrent.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Sets captions from StringConsts when the form loads. The tagged-expression items read "$n
    ''' caption n", for example "$1 ... 1", so miFindWhatText_Click inserts "$1".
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

    Private Sub btReplacePopup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
        btReplacePopup.Click
        cmReplace.Show(DirectCast(sender, Control), New Point(0, 0))
    End Sub

    ''' <summary>
    ''' Works like miBeginWord_Click, but inserts into the replace box at the range saved in
    ''' SelReplaceWith; the tagged items insert a group reference such as "$3".
    ''' </summary>
    Private Sub miFindWhatText_Click(ByVal sender As Object, ByVal e As EventArgs) Handles _
     miFindWhatText.Click, _
        miTaggedExpression1.Click, _
        miTaggedExpression2.Click, _
        miTaggedExpression3.Click, _
        miTaggedExpression4.Click, _
        miTaggedExpression5.Click, _
        miTaggedExpression6.Click, _
        miTaggedExpression7.Click, _
        miTaggedExpression8.Click, _
            miTaggedExpression9.Click
        Dim s As String = CType(sender, MenuItem).Text.Trim
        Dim index As Int32 = s.IndexOf(" "c)
        If index > 0 Then
            s = s.Substring(0, index)
        End If
        Dim selStart As Integer = Math.Min(SelReplaceWith.Start, cbReplaceWith.Text.Length)
        Dim selLen As Integer = Math.Min(SelReplaceWith.Laenge, cbReplaceWith.Text.Length - selStart)
        cbReplaceWith.Text = cbReplaceWith.Text.Remove(selStart, selLen)
        cbReplaceWith.Text = cbReplaceWith.Text.Insert(selStart, s)
    End Sub

    ''' <summary>
    ''' Copied from the shared settings in Execute, passed to every MarkAll and written back on
    ''' close; nothing else in this class assigns it.
    ''' </summary>
    Private myClearBookmarks As Boolean

    ''' <summary>
    ''' Get combines the check boxes and scope buttons into SearchOptions and carries
    ''' BackwardsSearch, XMLCommentIncluded and LoopAll over from the last value set, since no
    ''' control here shows them. Set stores the raw value in myOptions and ticks the controls to
    ''' match; rbSearchCurrent is checked only when no other scope button is.
    ''' </summary>
    Public Property Options() As SearchOptions
        Get
            Return CType( _
              (If(chbMatchCase.Checked, SearchOptions.MatchCase, SearchOptions.None) Or _
               If(chbMatchWholeWord.Checked, SearchOptions.MatchWholeWord, SearchOptions.None) Or _
               If(chbSearchHiddenText.Checked, SearchOptions.SearchHiddenText, SearchOptions.None) Or _
               If(chbSearchUp.Checked, SearchOptions.SearchUp, SearchOptions.None) Or _
               If(chbUseRegularExpressions.Checked, SearchOptions.UseRegularExpressions, SearchOptions.None) Or _
               If(rbEntireScope.Checked, SearchOptions.EntireScope, SearchOptions.None) Or _
               If(rbSelectionOnly.Checked, SearchOptions.SelectionOnly, SearchOptions.None) Or _
               If(findTextAtCursor, SearchOptions.FindTextAtCursor, 0) Or _
               If(chbPromptOnReplace.Checked, SearchOptions.PromptOnReplace, SearchOptions.None) Or _
               If((myOptions And SearchOptions.BackwardsSearch) <> 0, SearchOptions.BackwardsSearch, 0) Or _
               If((myOptions And SearchOptions.XMLCommentIncluded) <> 0, SearchOptions.XMLCommentIncluded, 0) Or _
               If((myOptions And SearchOptions.LoopAll) <> 0, SearchOptions.LoopAll, 0)), SearchOptions)
        End Get
        Set(ByVal value As SearchOptions)
            myOptions = value
            chbMatchCase.Checked = (CInt(value) And CType(SearchOptions.MatchCase, Integer)) <> 0
            chbMatchWholeWord.Checked = (CInt(value) And CType(SearchOptions.MatchWholeWord, Integer)) <> 0
            chbSearchHiddenText.Checked = (CInt(value) And CType(SearchOptions.SearchHiddenText, Integer)) <> 0
            chbSearchUp.Checked = (CInt(value) And CType(SearchOptions.SearchUp, Integer)) <> 0
            chbUseRegularExpressions.Checked = (CInt(value) And CType(SearchOptions.UseRegularExpressions, Integer)) <> 0
            rbEntireScope.Checked = (CInt(value) And CType(SearchOptions.EntireScope, Integer)) <> 0
            rbSelectionOnly.Checked = (CInt(value) And CType(SearchOptions.SelectionOnly, Integer)) <> 0
            btPopup.Enabled = chbUseRegularExpressions.Checked
            findTextAtCursor = (CInt(value) And CType(SearchOptions.FindTextAtCursor, Integer)) <> 0
            chbPromptOnReplace.Checked = (CInt(value) And CType(SearchOptions.PromptOnReplace, Integer)) <> 0
            rbSearchCurrent.Checked = Not (rbSearchAllOpen.Checked Or rbSearchProject.Checked Or rbSelectionOnly.Checked) ' key modifies all options
        End Set
    End Property

    Private findTextAtCursor As Boolean
    Private myOptions As SearchOptions
    ''' <summary>
    ''' The setter calls ReplaceChanged only on a real change, because that method shifts the layout
    ''' by a relative amount and would otherwise move it twice.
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

#Region "MySearchSettings"
    ''' <summary>
    ''' Copies the typed settings list into combo box items after clearing them; the overload below
    ''' goes the other way, converting each item with CStr.
    ''' </summary>
    Private Sub CopyList( _
      ByVal FromList As IList(Of String), _
      ByVal ToList As IList)

        ToList.Clear()
        For Each s As Object In FromList
            ToList.Add(s)
        Next
    End Sub

    Private Sub CopyList( _
      ByVal FromList As IList, _
      ByVal ToList As IList(Of String))

        ToList.Clear()
        For Each s As Object In FromList
            ToList.Add(CStr(s))
        Next
    End Sub

    ''' <summary>
    ''' Toggles value in the shared settings: sets it when none of its bits are on, otherwise clears
    ''' all of them.
    ''' </summary>
    Private Sub CheckOption(ByVal value As SearchOptions)
        If (mySearchSettings.SearchOptions And value) = CType(0, SearchOptions) Then
            mySearchSettings.SearchOptions = mySearchSettings.SearchOptions Or value
        Else
            mySearchSettings.SearchOptions = mySearchSettings.SearchOptions And (Not value)
        End If
    End Sub

    ''' <summary>
    ''' Prepares and shows the dialog. A non-blank selection counts as the search term when
    ''' StringItem.Split returns at most one part, or two with the second empty; a larger selection
    ''' turns on Selection Only instead. The bookmark flag, Selection Only and both histories are
    ''' loaded only while the form is hidden, so calling this on a visible dialog keeps its state.
    ''' Without a selection the word at the cursor is used when FindTextAtCursor is set in the
    ''' shared settings. Modeless use returns DialogResult.None and is topmost only when there is no
    ''' owner.
    ''' </summary>
    Private Function Execute(ByVal isModal As Boolean, ByVal asReplace As Boolean) As DialogResult
        Dim s As String = String.Empty
        Dim EditableText As Boolean = mySearch.CanSearchSelection(s) And s.Trim <> String.Empty
        Dim arr() As String = StringItem.Split(s)
        Dim globally As Boolean = EditableText And arr.Length <= 1
        If arr.Length = 2 AndAlso arr(1) = "" Then
            globally = True
        End If
        If Not Visible Then
            myClearBookmarks = mySearchSettings.ClearBookmarks
            If EditableText And Not globally Then
                Options = Options Or SearchOptions.SelectionOnly
            Else
                Options = Options And Not SearchOptions.SelectionOnly
            End If
            CopyList(mySearchSettings.SearchList, cbFindWhat.Items)
            CopyList(mySearchSettings.ReplaceList, cbReplaceWith.Items)
        End If
        If EditableText Then
            s = s.Trim
            If globally Then
                If s <> String.Empty Then
                    cbFindWhat.Text = s
                End If
            Else
                s = String.Empty
            End If
        Else
            If (mySearchSettings.SearchOptions And SearchOptions.FindTextAtCursor) <> 0 And s = String.Empty Then
                s = mySearch.GetTextToSearchAtCursor.Trim
                If s <> String.Empty Then
                    cbFindWhat.Text = s
                End If
            End If
        End If

        IsReplace = asReplace  'vor Focus, damit sie den Text zugewiesen bekommt
        If isModal Then
            Return ShowDialog()
        Else
            If Owner Is Nothing Then
                TopMost = True
            Else
                TopMost = False
            End If

            MyBase.Show()
            cbFindWhat.Focus()
            Return DialogResult.None
        End If
    End Function
#End Region

#Region "Location"
    ''' <summary>
    ''' Called with the editor that becomes active. A different editor resets the search state,
    ''' clears Selection Only in the shared settings, pushes those options into the editor and
    ''' becomes the start of the next round over open editors; Nothing hides the dialog and drops
    ''' the editor.
    ''' </summary>
    Public Sub NeuesEditFenster(ByVal search As SyntaxEdit)
        If search IsNot Nothing Then
            If mySearch IsNot search Then
                SyntaxEditWechsel(search)
                mySearchSettings.SearchOptions = mySearchSettings.SearchOptions And (Not SearchOptions.SelectionOnly)
                mySearch.SearchOptions = mySearchSettings.SearchOptions
                firstSyntaxEdit = search
            End If
        Else
            If Visible Then Hide()
            mySearch = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Find only opens the dialog. The other values validate the pattern, fill the search box for
    ''' the Selected variants from the selection or the word at the cursor (dropping Selection
    ''' Only), and check that Selection Only has a selection. When neither the editor nor the dialog
    ''' is on a first search and text and options equal the saved ones, the editor's FindNext or
    ''' FindPrevious continues; otherwise history is saved to the shared settings and a fresh Find
    ''' runs. Misses carry over to other open editors through the loop.
    ''' </summary>
    Public Sub Find(ByVal SearchOption As eSearchOption)
        Dim gefunden As Boolean
        Dim opt As SearchOptions = Options
        Dim findText As String = String.Empty
        Dim asReplace As Boolean = False
        ' Raised before the check for an editor, so the host records the position even when no
        ' search follows.
        RaiseEvent Sprungliste_Position_merken(Me)
        If mySearch Is Nothing Then Exit Sub
        If SearchOption = eSearchOption.Find Then
            Execute(False, asReplace)
        Else
            If Not IsExpressionValid Then Exit Sub
            findText = mySearch.GetTextToSearchAtCursor.Trim

            If SearchOption = eSearchOption.FindNextSelected Or SearchOption = eSearchOption.FindPreviousSelected Then
                If mySearch.Selection.SelectedText <> "" Then
                    findText = mySearch.Selection.SelectedText
                End If

                cbFindWhat.Text = findText
                opt = opt And Not SearchOptions.SelectionOnly
            End If

            If Not SelectionOnlyValid(opt) Then Exit Sub
            If Not (mySearch.FirstSearch Or firstSearch) And _
               cbFindWhat.Text = saveText And _
               opt = saveOptions Then

                Select Case SearchOption
                    Case eSearchOption.FindNext, eSearchOption.FindNextSelected
                        gefunden = mySearch.FindNext
                    Case eSearchOption.FindPrevious, eSearchOption.FindPreviousSelected
                        gefunden = mySearch.FindPrevious
                End Select
            Else
                AddToHistory()
                CopyList(cbFindWhat.Items, mySearchSettings.SearchList)
                CopyList(cbReplaceWith.Items, mySearchSettings.ReplaceList)
                ' SearchUp is added only for FindPreviousSelected; a fresh search for the other
                ' values uses the direction box as it is.
                opt = If(SearchOption = eSearchOption.FindPreviousSelected, opt Or SearchOptions.SearchUp, opt)
                gefunden = mySearch.Find(cbFindWhat.Text, opt, GetExpression)

            End If

            If gefunden Then
                RaiseEvent Sprungliste_Gemerkte_Position_eintragen(Me)
                RaiseEvent Sprungliste_Position_eintragen(Me)
            End If
            While weiterImNaechstenEdit(gefunden, SearchOption)
                gefunden = mySearch.Find(cbFindWhat.Text, opt, GetExpression)
                If gefunden Then
                    RaiseEvent Sprungliste_Gemerkte_Position_eintragen(Me)
                    RaiseEvent Sprungliste_Position_eintragen(Me)
                End If
            End While


        End If
    End Sub
#End Region

    ''' <summary>
    ''' Setting the owner first means Execute shows a modeless dialog that is not topmost.
    ''' </summary>
    Public Sub Find(ByVal Owner As Form, ByVal SearchOption As eSearchOption)
        Me.Owner = Owner
        Find(SearchOption)
    End Sub

    Public Sub Replace()
        Dim asReplace As Boolean = True
        Execute(False, asReplace)
    End Sub

#Region "Location"
    ''' <summary>
    ''' Project scope is switched back to the current document because Dialog_Umbauen turns replace
    ''' mode off while project scope is checked.
    ''' </summary>
    Public Sub Replace(ByVal owner As Form)
        Me.Owner = owner
        If rbSearchProject.Checked Then
            rbSearchCurrent.Checked = True
        End If
        Replace()
    End Sub
#End Region

    ''' <summary>
    ''' True whenever Selection Only is absent from opt; otherwise the editor must hold a selection
    ''' that is not blank, or a message is shown and False tells the caller to stop.
    ''' </summary>
    Public Function SelectionOnlyValid(ByVal opt As SearchOptions) As Boolean
        SelectionOnlyValid = True
        If ((opt) And SearchOptions.SelectionOnly) = 0 Then Exit Function
        Dim EditableText As Boolean
        Dim s As String = String.Empty
        'suche nach selection nur möglich, wenn etwas markiert ist
        EditableText = mySearch.CanSearchSelection(s) And s.Trim <> String.Empty
        If Not EditableText Then
            SelectionOnlyValid = False
            MessageBox.Show(Me, "Please select some text before using the 'Selection Only' search option", Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Function

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ReplaceChanged()
        ' Default options: search hidden text, take the word at the cursor, and keep
        ' XMLCommentIncluded, which Options carries only through myOptions.
        Options = SearchOptions.SearchHiddenText Or SearchOptions.FindTextAtCursor Or SearchOptions.XMLCommentIncluded
    End Sub

    Private Sub cbFindWhat_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cbFindWhat.Click
        saveSelection(sender, SelFindWhat)
    End Sub

    Private Sub cbFindWhat_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles cbFindWhat.KeyUp
        saveSelection(sender, SelFindWhat)
    End Sub

    ''' <summary>
    ''' Called on click and key-up, so the saved range follows the caret while the user edits; the
    ''' menu handlers later overwrite exactly this range.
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
    ''' Writes options, bookmark flag and both histories back to the shared settings, returns focus
    ''' to the owner and hides the form. A close by the user is cancelled so the same instance stays
    ''' alive with its editor and state; other close reasons let it close.
    ''' </summary>
    Private Sub ADbasicSearchDialog_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        mySearchSettings.SearchOptions = CType(Options, SearchOptions)
        mySearchSettings.ClearBookmarks = myClearBookmarks
        CopyList(cbFindWhat.Items, mySearchSettings.SearchList)
        CopyList(cbReplaceWith.Items, mySearchSettings.ReplaceList)
        If Owner IsNot Nothing Then
            Owner.Focus()
        End If
        Hide()
        If e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
        End If
    End Sub

    Private Sub ADbasicSearchDialog_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        LoadFromResource()
    End Sub

    ''' <summary>
    ''' Project scope, when its button is shown and checked, is handed to the host by
    ''' btFindNext_Click, so the options and buttons that act on an open editor are disabled and
    ''' Find Next becomes Find. Checking project scope leaves replace mode even while its button is
    ''' hidden.
    ''' </summary>
    Private Sub Dialog_Umbauen()
        Dim b As Boolean = rbSearchProject.Visible And rbSearchProject.Checked

        chbSearchHiddenText.Enabled = Not b
        chbSearchUp.Enabled = Not b
        chbPromptOnReplace.Enabled = Not b
        btReplace.Enabled = Not b
        btReplaceAll.Enabled = Not b
        btMarkAll.Enabled = Not b
        If rbSearchProject.Checked Then
            IsReplace = False
        End If
        btFindNext.Text = If(b, "&Find", "&Find Next")
    End Sub

    Private Sub rbSearchProject_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles _
        rbSearchProject.CheckedChanged, _
        rbSearchAllOpen.CheckedChanged, _
        rbSelectionOnly.CheckedChanged, _
        rbSearchCurrent.CheckedChanged
        Dialog_Umbauen()
    End Sub

    ''' <summary>
    ''' Opens a separate help topic through the main form for replace mode and for search mode.
    ''' </summary>
    Private Sub ADbasicSearchDialog_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        If IsReplace Then
            FHauptform.FensterHilfe_Aufrufen(131213)
        Else
            FHauptform.FensterHilfe_Aufrufen(131212)
        End If
    End Sub


End Class
End Namespace
