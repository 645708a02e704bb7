' Runs a settings dialog for the source editor: it loads its controls from registry keys, lets the
' user edit them, and writes them back. A tree on the left picks which option panel is laid over
' the tab area. The constructor loads every group from the registry. OK saves every group and
' rescans the include directory, while Cancel, or closing any way other than OK, reloads the
' stored values and so drops the edits. Other code reads the live control values through public
' members, such as setzeEditoreinstellungen, getTiCoIncludes, ADTools_einstellen and
' DigitsFParDouble. The form's own Parser holds the colour scheme that is edited here and copied
' into editors.
#Region " Importe "

Imports System.Windows.Forms
Imports System.IO
Imports System.Drawing
Imports ADbasic6
Imports QWhale.Syntax
Imports QWhale.Editor
Imports QWhale.Syntax.Lexer
Imports QWhale.Syntax.Nodes


#End Region

Namespace ADbasic6
Public Class FSettings

#Region " Fields "

    Event UpdateEditor()

    ''' <summary>
    ''' These three public flags have no control in this file; they are kept only through the
    ''' General registry key, with True, True and False before any load.
    ''' </summary>
    Public CreateBAKFiles As Boolean = True
    Public BoldFontForOnlineValues As Boolean = True
    Public ShowRTFExportMenu As Boolean = False

    ''' <summary>
    ''' This is the form's own parser. Its style scheme is what the syntax page edits and previews,
    ''' what SaveSyntaxToRegistry persists, and what setzeEditoreinstellungen copies into each
    ''' editor's parser.
    ''' </summary>
    Private Parser As New AdwinParser

    ''' <summary>
    ''' Caches file names only, without paths, from the include directory; it is refilled by
    ''' Scan_TiCoIncludeFiles.
    ''' </summary>
    Private TiCoIncludes As New List(Of String)

    Private Const RegPfad As String = "Software\GaltaTor GmbH\ADwin\TiCo"

    '----------------------------------------------------------------------------------------------------

#End Region

#Region " TiCoBasic Includes "

    Private Sub Scan_TiCoIncludeFiles()
        ' The list is cleared before the try, so a missing or unreadable directory leaves it empty
        ' instead of keeping stale names.
        TiCoIncludes.Clear()
        Try
            For Each S As String In IO.Directory.GetFiles(UCdirINC.Directory)
                ' The extension is compared upper-cased, so "a.inc" and "A.INC" both match, while
                ' "a.inc.bak" does not.
                If IO.Path.GetExtension(S).ToUpper = ".INC" Then
                    TiCoIncludes.Add(IO.Path.GetFileName(S))
                End If
            Next S
        Catch ex As Exception
        End Try
    End Sub

    Public Sub getTiCoIncludes(ByVal Struktur As ClassStruktur)
        ' Hands each cached name to the structure in directory order. Nothing is added until a
        ' scan has run, which LoadRegistrySettings does from the constructor.
        For Each S As String In TiCoIncludes
            Struktur.Include_eintragen(S)
        Next S
    End Sub

    '----------------------------------------------------------------------------------------------------

#End Region

#Region " Baumansicht "

    Public ReadOnly Property AutoIndent() As Boolean
        Get
            ' Reads the checkbox live, so it reflects unsaved edits while the dialog is open;
            ' Cancel reloads the stored value.
            Return CBAutoindent.Checked
        End Get
    End Property

    Private Sub Setze_Knoten(ByVal Knoten As String, ByVal P As Panel)
        ' Searches the whole tree by node key. It needs exactly one match, so zero matches and
        ' duplicate keys both give the error box and leave no panel attached.
        Dim Liste() As TreeNode = Me.TV.Nodes.Find(Knoten, True)
        If Liste.GetLength(0) = 1 Then
            Liste(0).Tag = P
        Else
            MessageBox.Show("Treenode >" & Knoten & " nicht gefunden !", "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub Init_Panels()
        ' KEditor and KEditorAllgemein share one panel, so selecting the parent node shows the
        ' same page as its first child.
        Setze_Knoten("KEditor", PEditorAllgemein)
        Setze_Knoten("KEditorAllgemein", PEditorAllgemein)
        Setze_Knoten("KEditorSyntax", PEditorSyntax)
        Setze_Knoten("KEditorPrint", PEditorPrint)
        Setze_Knoten("KVerzeichnisse", PVerzeichnisse)
        Setze_Knoten("KSprache", PSprache)
        Setze_Knoten("KADTools", PADtools)

        ' The KGeneral node is removed after the panels are bound, and the checkbox is hidden, so
        ' neither is offered to the user.
        Me.TV.Nodes.RemoveByKey("KGeneral")
        CBHashIfGraying.Visible = False

        TV.ExpandAll()
    End Sub

    ''' <summary>
    ''' Walks the tree recursively and hides the panel of every tagged node except P. When P is
    ''' Nothing, every panel is hidden.
    ''' </summary>
    Private Sub Panels_Abschalten(ByVal TNs As TreeNodeCollection, ByVal P As Panel)
        For Each TN As Windows.Forms.TreeNode In TNs
            If TN.Tag IsNot Nothing Then
                Dim LP As Panel = CType(TN.Tag, Panel)
                If (P IsNot Nothing) AndAlso (P Is LP) Then
                Else
                    LP.Visible = False
                End If
            End If
            ' Recursion is needed because panels hang on child nodes such as KEditorSyntax under
            ' KEditor.
            If TN.Nodes.Count > 0 Then Panels_Abschalten(TN.Nodes, P)
        Next
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Dim TP As Panel = Nothing
        If e.Node.Tag IsNot Nothing Then
            TP = CType(e.Node.Tag, Panel)
            ' Undocking first lets the explicit size and location take effect. The panel is laid
            ' exactly over TabControl inside the same parent, so each page occupies the tab area.
            TP.Dock = DockStyle.None
            TP.Size = TabControl.Size
            TP.Location = TabControl.Location
            TP.Parent = TabControl.Parent
            TP.Visible = True
        End If
        ' This runs after the new panel is shown; since that panel is excluded, it stays visible
        ' while all others are hidden. A node without a panel leaves all panels hidden.
        Panels_Abschalten(TV.Nodes, TP)
    End Sub

    Private Sub FOptionen_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Panels are bound to nodes before the syntax tree is set up. Values are already loaded at
        ' this point, because the constructor has run.
        Init_Panels()

        Init_Syntax()
    End Sub

#End Region

#Region " Settings laden / speichern "

    Private Sub LoadRegistrySettings()
        Me.LoadGeneralFromRegistry()
        Me.LoadDirectoryFromRegistry()
        Me.LoadSyntaxFromRegistry()
        Me.LoadPrintFromRegistry()
        Me.LoadLanguageFromRegistry()
        Me.LoadADtoolsFromRegistry()
        ' This must come after LoadDirectoryFromRegistry, because the scan reads
        ' UCdirINC.Directory, which that call has just set.
        Scan_TiCoIncludeFiles()
    End Sub

    Private Sub SaveRegistrySettings()
        Me.SaveGeneralToRegistry()
        Me.SaveDirectoryToRegistry()
        Me.SaveSyntaxToRegistry()
        Me.SavePrintToRegistry()
        Me.SaveLanguageToRegistry()
        Me.SaveADtoolsToRegistry()
    End Sub

    ''' <summary>
    ''' BOK has DialogResult OK, so the form closes after this handler, unless the tab size is no
    ''' whole number: then nothing is saved and the dialog stays open. The rescan picks up a
    ''' changed include directory.
    ''' </summary>
    Private Sub BOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BOK.Click
        Dim Tabweite As Integer
        If Not Integer.TryParse(cobTabSize.Text, Tabweite) Then Fehlermeldung(eFehlermeldung.Integer_eingeben) : Me.DialogResult = DialogResult.None : Exit Sub
        Me.SaveRegistrySettings()
        Scan_TiCoIncludeFiles()
    End Sub

    Private Sub BAbbruch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BAbbruch.Click
        ' Reloading restores every control and the edited colour scheme from the registry, which
        ' discards the unsaved edits.
        Me.LoadRegistrySettings()
    End Sub

    ''' <summary>
    ''' Closed by its close box the dialog drops its edits as Cancel does, so a tab size that is no
    ''' number does not reach the editors opened later.
    ''' </summary>
    Private Sub FSettings_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.DialogResult <> DialogResult.OK Then Me.LoadRegistrySettings()
    End Sub

#End Region

#Region " General "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Registry values can only be put into controls after InitializeComponent has created
        ' them, so the load follows it.
        LoadRegistrySettings()
    End Sub

    Private Sub Parser_Einstellen()
        ' These are shared parser settings set through the type, so they affect every parser, not
        ' just this form's Parser.
        AdwinParser.SmartFormatSourceCode = CBSmartFormat.Checked
        ' Comment alignment applies only when the box is both enabled and checked; otherwise -1 is
        ' passed. For example, enabled, checked and a column of 60 give 60, while unchecked gives
        ' -1.
        AdwinParser.AlignCommentPosition = If(cbAlignComments.Enabled = True And cbAlignComments.Checked = True, Convert.ToInt32(UDCommentColumn.Value), -1)
    End Sub

    Private Sub SaveGeneralToRegistry()
        ' Each Save/Load method opens one key on the shared Reg helper and closes it at the end,
        ' so the calls must not interleave.
        Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Settings\General")

        ' The indent setting is stored as the text "auto" or "no" rather than as a Boolean.
        If CBAutoindent.Checked Then Reg.SetValue("Indent", "auto") Else Reg.SetValue("Indent", "no")
        ' cobTabSize accepts free text; BOK_Click lets only a whole number get here.
        Reg.SetValue("Tabsize", Integer.Parse(cobTabSize.Text))
        Reg.SetValue("ShowLineNumbers", cbShowLineNo.Checked)
        Reg.SetValue("IndentEvent", CBIndentSections.Checked)
        Reg.SetValue("ColumnmarkVisible", cbColumnMarkVisible.Checked)
        Reg.SetValue("ColumnmarkPosition", Convert.ToInt32(udColumnMarkPos.Value))
        Reg.SetValue("EnableParsingDeclarations", CBEnableParsingDeclarations.Checked)
        Reg.SetValue("CreateBAKFiles", CreateBAKFiles)
        Reg.SetValue("BoldFontForOnlineValues", BoldFontForOnlineValues)
        Reg.SetValue("SmartFormatSourceCode", CBSmartFormat.Checked)
        Reg.SetValue("AlignComment", cbAlignComments.Checked)
        Reg.SetValue("AlignCommentPosition", Convert.ToInt32(UDCommentColumn.Value))
        Reg.SetValue("AutomaticQuickInfoTips", CBAutomaticQuickInfoTips.Checked)
        Reg.SetValue("FontSizeEditor", Integer.Parse(Me.cobFontSizeEditor.Text))
        ' Only two precisions exist: 7 when that radio button is checked, and 15 otherwise.
        Dim T12FParDigits As Integer = If(Me.RBT12FPardigits7.Checked, 7, 15)
        Reg.SetValue("DigitsFParDouble", T12FParDigits)
        ' After saving, the shared parser flags are re-applied so they match what was just stored.
        Parser_Einstellen()

        Reg.close()
    End Sub

    Public ReadOnly Property DigitsFParDouble() As Integer
        Get
            ' Reads the radio button live, just as the saved value is chosen, so callers see
            ' unsaved edits while the dialog is open.
            Return If(Me.RBT12FPardigits7.Checked, 7, 15)
        End Get
    End Property

    Private Sub LoadGeneralFromRegistry()

        Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Settings\General")

        Dim Indent As String = Reg.getValue("Indent", "auto")
        ' Any stored value other than "no", including a missing one, turns auto-indent on.
        If Indent = "no" Then
            CBAutoindent.Checked = False
        Else
            CBAutoindent.Checked = True
        End If
        Me.cobTabSize.Text = Reg.getValue("Tabsize", 2).ToString()
        cbShowLineNo.Checked = Reg.getValue("ShowLineNumbers", True)
        CBIndentSections.Checked = Reg.getValue("IndentEvent", True)
        cbColumnMarkVisible.Checked = Reg.getValue("ColumnmarkVisible", False)
        CBEnableParsingDeclarations.Checked = Reg.getValue("EnableParsingDeclarations", True)
        Try
            ' NumericUpDown throws when the value lies outside its Minimum..Maximum, so an
            ' out-of-range stored value falls back to 80.
            udColumnMarkPos.Value = Reg.getValue("ColumnmarkPosition", 80)
        Catch ex As Exception
            udColumnMarkPos.Value = 80
        End Try
        CreateBAKFiles = Reg.getValue("CreateBAKFiles", True)
        BoldFontForOnlineValues = Reg.getValue("BoldFontForOnlineValues", True)
        ' This flag and ShowRTFExport are read here but are not written back by
        ' SaveGeneralToRegistry.
        AdwinParser.disableIfProcessorBlockhighlighting = Reg.getValue("disableIfProcessorBlockhighlighting", False)

        ShowRTFExportMenu = Reg.getValue("ShowRTFExport", False)

        Me.CBSmartFormat.Checked = Reg.getValue("SmartFormatSourceCode", False)
        cbAlignComments.Checked = Reg.getValue("AlignComment", False)
        Me.cobTabSize.Text = Reg.getValue("Tabsize", 2).ToString()
        Me.cobFontSizeEditor.Text = Reg.getValue("FontSizeEditor", 10).ToString()
        Try
            ' The same range guard as the column mark applies, with 60 as the fallback column.
            UDCommentColumn.Value = Reg.getValue("AlignCommentPosition", 60)
        Catch ex As Exception
            UDCommentColumn.Value = 60
        End Try
        CBAutomaticQuickInfoTips.Checked = Reg.getValue("AutomaticQuickInfoTips", True)
        Dim DP As Integer = Reg.getValue("DigitsFParDouble", 7)
        ' The font family is not shown in any control here; setzeEditoreinstellungen uses it when
        ' it builds the editor font.
        EditorFontFamilyName = Reg.getValue("EditorFontFamilyName", "Courier New")
        ' Any stored precision other than 7 or 15 is treated as 7; for example, 10 selects the
        ' 7-digit radio button.
        If DP <> 7 And DP <> 15 Then DP = 7
        If DP = 7 Then Me.RBT12FPardigits7.Checked = True Else Me.RBT12FPardigits15.Checked = True

        Parser_Einstellen()

        Reg.close()
    End Sub

#End Region

#Region " Verzeichnisse "

    Private Sub SaveDirectoryToRegistry()
        Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Directory")

        Reg.SetValue("BTL", UCdirBTL.Directory)
        Reg.SetValue("INCLUDE", UCdirINC.Directory)
        Reg.SetValue("LIB", UCdirLIB.Directory)
        Reg.SetValue("Working", UCdirWorking.Directory)
        Reg.SetValue("Mathlab", UCDirMatlab.Directory)

        Reg.close()
    End Sub

    Private Sub LoadDirectoryFromRegistry()
        Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Directory")

        ' If the current user has no Directory key, it is read from the machine-wide hive instead.
        If Reg.Key Is Nothing Then Reg.OpenForRead_LOCAL_MACHINE("Software\GaltaTor GmbH\ADwin\TiCo\Directory")

        ' Each default is the control's current value, so a missing entry keeps what the designer
        ' or the previous load set.
        UCdirBTL.Directory = Reg.getValue("BTL", UCdirBTL.Directory)
        UCdirINC.Directory = Reg.getValue("INCLUDE", UCdirINC.Directory)
        UCdirLIB.Directory = Reg.getValue("LIB", UCdirLIB.Directory)
        UCdirWorking.Directory = Reg.getValue("Working", UCdirWorking.Directory)
        UCDirMatlab.Directory = Reg.getValue("Mathlab", UCDirMatlab.Directory)

        Reg.close()
    End Sub

#End Region

#Region " QWhaleEditor / Syntax "

    Private Sub SaveSyntaxToRegistry()
        Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Settings\Syntax")

        For Each LS As ILexStyle In Parser.Scheme.Styles
            ' Styles whose name begins with '@' are neither saved nor loaded.
            If LS.Name(0) <> "@"c Then
                Reg.SetValue(LS.Name, LS.ForeColor.Name)
                ' The font style is stored as the enum's text, for example "Bold, Italic", which
                ' Enum.Parse can read back.
                Reg.SetValue(LS.Name & " FontStyle", LS.FontStyle.ToString)
            End If
        Next LS

        Reg.close()
    End Sub

    Private Sub LoadSyntaxFromRegistry()
        ' Styles are reset from a fresh parser first, so any style without a stored value, or an
        ' absent key, ends up at its built-in default and not at an earlier edit.
        Parser.LoadStylesFrom(New AdwinParser)
        Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Settings\Syntax")

        If Reg.Key IsNot Nothing Then
            For Each LS As ILexStyle In Parser.Scheme.Styles
                If LS.Name(0) <> "@"c Then
                    LS.ForeColor = Color.FromName(Reg.getValue(LS.Name, LS.ForeColor.Name))
                    ' Enum.Parse accepts the comma-separated form, so "Bold, Italic" gives the
                    ' combined flags.
                    LS.FontStyle = CType([Enum].Parse(GetType(FontStyle), Reg.getValue(LS.Name & " FontStyle", "Regular")), FontStyle)
                End If
            Next LS
        End If

        Reg.close()
    End Sub

    Private Sub Init_Syntax()
        ' The preview editor uses spaces with a tab width of 2 and is read-only; it only shows the
        ' effect of style edits.
        SyntaxEdit.Lines.UseSpaces = True
        SyntaxEdit.Lines.TabStops = {2}

        SyntaxEdit.Lexer = Parser
        Parser.Syntaxedit = SyntaxEdit
        Parser.Options = CType(6, QWhale.Syntax.SyntaxOptions)
        SyntaxEdit.Selection.SmartFormatDocument()
        SyntaxEdit.ReadOnly = True

        For Each TN As TreeNode In TVSyntax.Nodes
            ' Every node first gets an empty tag, so nodes without a matching style show the "no
            ' selection" label in TVSyntax_AfterSelect.
            TN.Tag = ""
        Next TN
        For Each LS As ILexStyle In Parser.Scheme.Styles
            Select Case LS.Name
                ' Each style name is bound to a fixed node key. Find(...)(0) requires that node to
                ' exist in the designer tree.
                Case "ADbasic Sections" : TVSyntax.Nodes.Find("K11", True)(0).Tag = LS.Name
                Case "Compiler Directives" : TVSyntax.Nodes.Find("K12", True)(0).Tag = LS.Name
                Case "Reserved Keywords" : TVSyntax.Nodes.Find("K13", True)(0).Tag = LS.Name
                Case "Global Variables" : TVSyntax.Nodes.Find("K14", True)(0).Tag = LS.Name
                Case "External Keywords" : TVSyntax.Nodes.Find("K15", True)(0).Tag = LS.Name
                Case "Symbols" : TVSyntax.Nodes.Find("K16", True)(0).Tag = LS.Name

                Case "Defined Names" : TVSyntax.Nodes.Find("K21", True)(0).Tag = LS.Name
                Case "Local Variables" : TVSyntax.Nodes.Find("K22", True)(0).Tag = LS.Name
                Case "Sub Names" : TVSyntax.Nodes.Find("K23", True)(0).Tag = LS.Name
                Case "Function Names" : TVSyntax.Nodes.Find("K24", True)(0).Tag = LS.Name

                Case "Numbers" : TVSyntax.Nodes.Find("K31", True)(0).Tag = LS.Name
                Case "Strings" : TVSyntax.Nodes.Find("K32", True)(0).Tag = LS.Name

                Case "Standard Text" : TVSyntax.Nodes.Find("K5", True)(0).Tag = LS.Name

                Case "Comments" : TVSyntax.Nodes.Find("K4", True)(0).Tag = LS.Name
            End Select
        Next LS
        ' Selecting a node fires TVSyntax_AfterSelect, which fills the colour and font controls
        ' for the first style.
        TVSyntax.SelectedNode = TVSyntax.Nodes.Find("K11", True)(0)
        TVSyntax.ExpandAll()
    End Sub

    Private Sub CBParserStyleColor_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBParserStyleColor.SelectedIndexChanged
        Dim LSName As String = CType(TVSyntax.SelectedNode.Tag, String)
        ' The change goes straight into the form's Parser scheme and shows in the preview. It is
        ' persisted only on OK and is undone by a reload.
        Parser.Scheme.Styles.FindLexStyle(LSName).ForeColor = Color.FromName(CBParserStyleColor.Text)
        SyntaxEdit.Refresh()
    End Sub

    Private Sub CBParserStyleBoldItalic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBParserStyleBold.CheckedChanged, CBParserStyleItalic.CheckedChanged
        Dim LSName As String = CType(TVSyntax.SelectedNode.Tag, String)
        With Parser.Scheme.Styles.FindLexStyle(LSName)
            ' Each flag is set or cleared on its own. For example, Regular (0) with Bold checked
            ' becomes Bold (1), and also checking Italic gives 3. When AfterSelect sets Bold,
            ' Italic still holds the previous node's state until it too is set, which corrects the
            ' style.
            .FontStyle = If(CBParserStyleBold.Checked, .FontStyle Or FontStyle.Bold, .FontStyle And Not FontStyle.Bold)
            .FontStyle = If(CBParserStyleItalic.Checked, .FontStyle Or FontStyle.Italic, .FontStyle And Not FontStyle.Italic)
        End With
        SyntaxEdit.Refresh()
    End Sub

    Private Sub BParserStyleDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BParserStyleDefault.Click
        Dim TheParser As New AdwinParser
        ' The styles are copied from a fresh parser, and the selection handler is then re-run by
        ' hand so the controls show the restored values.
        Parser.LoadStylesFrom(TheParser)
        TVSyntax_AfterSelect(TVSyntax, New TreeViewEventArgs(TVSyntax.SelectedNode))
        SyntaxEdit.Refresh()
    End Sub

    Private Sub TVSyntax_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVSyntax.AfterSelect
        Dim LSName As String = CType(TVSyntax.SelectedNode.Tag, String)
        ' Nodes with an empty tag hide the style panel and show the hint label instead.
        PSyntaxStyle.Visible = (LSName <> "")
        LNoSyntaxSelect.Visible = (LSName = "")
        If LSName <> "" Then
            Dim LS As ILexStyle = Parser.Scheme.Styles.FindLexStyle(LSName)
            Dim LSF As FontStyle = LS.FontStyle
            ' A flag counts as set when its bit is non-zero in the combined FontStyle.
            CBParserStyleBold.Checked = (LSF And FontStyle.Bold) > 0
            CBParserStyleItalic.Checked = (LSF And FontStyle.Italic) > 0
            CBParserStyleColor.Text = LS.ForeColor.Name
        End If
    End Sub

    ''' <summary>
    ''' Applies the dialog's current control values to one editor. When Showwindow is False, the
    ''' editor gets only the parsing flag, with auto-indent, the gutter and column marks switched
    ''' off.
    ''' </summary>
    Public Sub setzeEditoreinstellungen(ByVal SyntaxEdit As MySyntaxEdit, ByVal Showwindow As Boolean)
        Dim P As AdwinParser = SyntaxEdit.ADwinParser
        ' The parsing switch is applied in both branches; the rest depends on Showwindow.
        P.DisableParsing = Not CBEnableParsingDeclarations.Checked
        If Showwindow Then
            P.QuickInfoTips = CBAutomaticQuickInfoTips.Checked
            P.AutoIndent = CBAutoindent.Checked

            ' The existing font style is kept; only the family and the size come from the
            ' settings.
            SyntaxEdit.Font = New System.Drawing.Font(EditorFontFamilyName, Integer.Parse(cobFontSizeEditor.Text), SyntaxEdit.Font.Style)

            SyntaxEdit.Lines.TabStops = {Integer.Parse(cobTabSize.Text)}
            SyntaxEdit.Gutter.Options = If(cbShowLineNo.Checked, SyntaxEdit.Gutter.Options Or GutterOptions.PaintLineNumbers, SyntaxEdit.Gutter.Options And Not GutterOptions.PaintLineNumbers)
            ' The gutter is 45 wide with line numbers and 20 without.
            SyntaxEdit.Gutter.Width = If(cbShowLineNo.Checked, 45, 20)

            SyntaxEdit.EditMargin.ColumnsVisible = cbColumnMarkVisible.Checked
            SyntaxEdit.EditMargin.ColumnPositions(0) = Convert.ToInt32(udColumnMarkPos.Value)
            ' The editor's parser takes a copy of the form's edited scheme, including edits not
            ' yet saved with OK.
            P.LoadStylesFrom(Parser)
            P.IndentInitEventFinish = CBIndentSections.Checked
            SyntaxEdit.Refresh()
            ' Re-formatting after the refresh applies the new tab stops and indent options to the
            ' document text.
            SyntaxEdit.Selection.SmartFormatDocument()

        Else

            P.AutoIndent = False
            SyntaxEdit.Gutter.Options = 0
            SyntaxEdit.EditMargin.ColumnsVisible = False

        End If
        ' Runs in both branches, so the display is refreshed after either set of changes.
        SyntaxEdit.ADwinParser.Anzeige_Aktualisieren()
    End Sub

#End Region

#Region " Print Settings "

    Private Sub SavePrintToRegistry()
        Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Settings\Print")

        Reg.SetValue("HeaderText", tbHeaderText.Text)
        Reg.SetValue("PrintHeaderText", cbPrintHeader.Checked)
        Reg.SetValue("PrintColor", cbPrintColor.Checked)
        Reg.SetValue("PrintSyntax", cbPrintSyntax.Checked)
        Reg.SetValue("PrintLineNumbers", cbPrintLinenumbers.Checked)
        ' The print font size is stored as a whole number and defaults to 8 on load.
        Reg.SetValue("FontSize", Integer.Parse(CobFontsize.Text))

        Reg.close()
    End Sub

    Private Sub LoadPrintFromRegistry()
        Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Settings\Print")

        tbHeaderText.Text = Reg.getValue("HeaderText", "")
        cbPrintHeader.Checked = Reg.getValue("PrintHeaderText", False)
        cbPrintColor.Checked = Reg.getValue("PrintColor", True)
        cbPrintSyntax.Checked = Reg.getValue("PrintSyntax", True)
        cbPrintLinenumbers.Checked = Reg.getValue("PrintLineNumbers", True)
        CobFontsize.Text = Reg.getValue("FontSize", 8).ToString()

        Reg.close()
    End Sub

#End Region

#Region " Sprache "

    Private Sub SaveLanguageToRegistry()
        Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Option")

        ' Language is stored as 0 for the Deutsch button and as 1 for anything else.
        If rbDeutsch.Checked Then
            Reg.SetValue("Language", 0)
        Else
            Reg.SetValue("Language", 1)
        End If

        Reg.close()
    End Sub

    Private Sub LoadLanguageFromRegistry()
        Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Option")

        ' Only the value 1, which is also the default when nothing is stored, selects English; for
        ' example, 0 or 2 selects Deutsch.
        If Reg.getValue("Language", 1) = 1 Then
            rbEnglisch.Checked = True
        Else
            rbDeutsch.Checked = True
        End If

        Reg.close()
    End Sub

#End Region

#Region " ADtools "

    Private Sub SaveADtoolsToRegistry()
        Reg.OpenForWrite("Software\GaltaTor GmbH\ADwin\TiCo\Settings\ADtools")

        Reg.SetValue("ADTools", CBADtools.Checked)
        Reg.SetValue("TGraph", CBTGraph.Checked)
        Reg.SetValue("TProcess", CBTProcess.Checked)
        Reg.SetValue("TPar_FPar", CBTPar_FPar.Checked)
        Reg.SetValue("TButton", CBTButton.Checked)
        Reg.SetValue("TFifo", CBTFiFo.Checked)
        Reg.SetValue("TString", CBTString.Checked)
        Reg.SetValue("TBin", CBTBin.Checked)
        Reg.SetValue("TLed", CBTLed.Checked)
        Reg.SetValue("TPoti", CBTPoti.Checked)
        Reg.SetValue("TMeter", CBTMeter.Checked)
        Reg.SetValue("TDigit", CBTDigit.Checked)
        Reg.SetValue("TGraphTiCo", CBTGraphTico.Checked)

        Reg.close()
    End Sub

    Private Sub LoadADtoolsFromRegistry()
        ' Every tool defaults to off, except TGraphTiCo, which uses Not Standard and so defaults
        ' to on.
        Dim Standard As Boolean = False

        Reg.OpenForRead("Software\GaltaTor GmbH\ADwin\TiCo\Settings\ADtools")

        CBADtools.Checked = Reg.getValue("ADTools", Standard)
        CBTGraph.Checked = Reg.getValue("TGraph", Standard)
        CBTProcess.Checked = Reg.getValue("TProcess", Standard)
        CBTPar_FPar.Checked = Reg.getValue("TPar_FPar", Standard)
        CBTButton.Checked = Reg.getValue("TButton", Standard)
        CBTFiFo.Checked = Reg.getValue("TFifo", Standard)
        CBTString.Checked = Reg.getValue("TString", Standard)
        CBTBin.Checked = Reg.getValue("TBin", Standard)
        CBTLed.Checked = Reg.getValue("TLed", Standard)
        CBTPoti.Checked = Reg.getValue("TPoti", Standard)
        CBTMeter.Checked = Reg.getValue("TMeter", Standard)
        CBTDigit.Checked = Reg.getValue("TDigit", Standard)
        CBTGraphTico.Checked = Reg.getValue("TGraphTiCo", Not Standard)

        Reg.close()
    End Sub

    Private Function ADTool_visible(ByVal CB As CheckBox) As Integer
        ' The main form switches the tool matching the checkbox caption. The function then returns
        ' 1 or 0 so the caller can count the visible tools.
        FHauptform.cADtools.AnAusSchalten(CB.Text, CB.Checked)
        Return CInt(IIf(CB.Checked, 1, 0))
    End Function

    Public Sub ADTools_einstellen(ByVal ToolBar As System.Windows.Forms.ToolStrip, _
        ByVal Menu As System.Windows.Forms.ToolStripMenuItem, _
        ByVal TSS As System.Windows.Forms.ToolStripSeparator)
        Dim Anzahl As Integer = 0

        ' Every call runs unconditionally, so each tool is switched on or off. For example, three
        ' checked boxes give Anzahl = 3, which shows the separator.
        Anzahl += ADTool_visible(CBADtools)
        Anzahl += ADTool_visible(CBTGraph)
        Anzahl += ADTool_visible(CBTProcess)
        Anzahl += ADTool_visible(CBTPar_FPar)
        Anzahl += ADTool_visible(CBTButton)
        Anzahl += ADTool_visible(CBTFiFo)
        Anzahl += ADTool_visible(CBTString)
        Anzahl += ADTool_visible(CBTBin)
        Anzahl += ADTool_visible(CBTLed)
        Anzahl += ADTool_visible(CBTPoti)
        Anzahl += ADTool_visible(CBTMeter)
        Anzahl += ADTool_visible(CBTDigit)
        Anzahl += ADTool_visible(CBTGraphTico)

        ' The separator is shown only when at least one tool is visible.
        TSS.Visible = Anzahl > 0
    End Sub

#End Region

    Private Sub Style_Setzen(ByVal Stylename As String, ByVal Farbe As String, ByVal Bold As Boolean, ByVal Italic As Boolean)
        Dim LS As ILexStyle = Parser.Scheme.Styles.FindLexStyle(Stylename)
        LS.ForeColor = Color.FromName(Farbe)
        ' The style is reset to Regular before the flags are OR-ed in, so bits left from an
        ' earlier style are cleared.
        LS.FontStyle = System.Drawing.FontStyle.Regular
        If Bold Then LS.FontStyle = LS.FontStyle Or FontStyle.Bold
        If Italic Then LS.FontStyle = LS.FontStyle Or FontStyle.Italic
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BParserStyleADbasic4.Click
        ' Applies a fixed colour set to the named styles in the form's Parser; like other edits,
        ' it is kept only on OK.
        Style_Setzen("Standard Text", "ControlText", False, False)
        Style_Setzen("Numbers", "ControlText", False, False)
        Style_Setzen("Reserved Keywords", "DarkRed", True, False)
        Style_Setzen("Comments", "ForestGreen", False, False)
        Style_Setzen("Symbols", "ControlText", False, False)
        Style_Setzen("Strings", "ControlText", False, False)
        Style_Setzen("Compiler Directives", "DarkRed", True, False)
        Style_Setzen("ADbasic Sections", "DarkRed", True, False)
        Style_Setzen("Global Variables", "DarkBlue", False, False)
        Style_Setzen("Local Variables", "DarkBlue", False, False)
        Style_Setzen("Sub Names", "DarkBlue", False, False)
        Style_Setzen("Function Names", "DarkBlue", False, False)
        Style_Setzen("Defined Names", "DarkBlue", False, False)
        Style_Setzen("External Keywords", "DarkBlue", True, False)
        SyntaxEdit.Refresh()
    End Sub

    Private Sub Parse_and_Format_CheckedChanged(ByVal sender As System.Object, _
                            ByVal e As System.EventArgs) _
                            Handles CBAutoindent.CheckedChanged, _
                                    CBEnableParsingDeclarations.CheckedChanged, _
                                    CBIndentSections.CheckedChanged, _
                                    CBSmartFormat.CheckedChanged, _
                                    cbAlignComments.CheckedChanged
        Parse_and_Format_Einstellen()
    End Sub

    Private Sub Parse_and_Format_Einstellen()
        ' The options form a chain: parsing enables auto-indent, which enables section indent and
        ' smart format, which together enable comment alignment. Setting Checked here fires this
        ' same handler again, which stops once the values no longer change. For example,
        ' unchecking parsing also unchecks auto-indent and then section indent.
        If CBEnableParsingDeclarations.Checked = False Then CBAutoindent.Checked = False
        If CBAutoindent.Checked = False Then CBIndentSections.Checked = False
        CBAutoindent.Enabled = CBEnableParsingDeclarations.Checked
        CBIndentSections.Enabled = CBEnableParsingDeclarations.Checked And CBAutoindent.Checked
        CBSmartFormat.Enabled = CBEnableParsingDeclarations.Checked And CBAutoindent.Checked
        ' Smart format and comment alignment are only disabled here, not unchecked, so their saved
        ' Checked state is kept.
        cbAlignComments.Enabled = CBEnableParsingDeclarations.Checked And CBAutoindent.Checked And CBSmartFormat.Checked
    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        ' This is the index used when no node is selected or the node's name is not listed.
        Dim HelpIndex As Integer = 131252
        If TV.SelectedNode IsNot Nothing Then
            ' Names are compared upper-cased, so case differences in node keys do not matter.
            Select Case TV.SelectedNode.Name.ToUpper
                Case "KEditor".ToUpper, "KEditorAllgemein".ToUpper : HelpIndex = 131252
                Case "KEditorSyntax".ToUpper : HelpIndex = 131251
                Case "KEditorPrint".ToUpper : HelpIndex = 131253
                Case "KVerzeichnisse".ToUpper : HelpIndex = 131250
                Case "KSprache".ToUpper : HelpIndex = 131249
                Case "KADTools".ToUpper : HelpIndex = 131255
                Case "KGeneral".ToUpper : HelpIndex = 131256
                Case "KHelp".ToUpper : HelpIndex = 131257
            End Select
        End If
        FHauptform.FensterHilfe_Aufrufen(HelpIndex)
    End Sub

    Private Sub FSettings_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' The captions are replaced after the form is shown, overriding the designer's texts for
        ' this caption and node.
        CBIndentSections.Text = "Indent TiCoBasic Sections"
        TVSyntax.Nodes.Find("K11", True)(0).Text = "TiCoBasic Sections"
    End Sub

    Private Sub ADToolsCheckboxen_einstellen(ByVal Checked As Boolean)
        ' This only changes the checkboxes. The tools themselves change when ADTools_einstellen is
        ' called, and the choice is stored only on OK.
        CBADtools.Checked = Checked
        CBTGraph.Checked = Checked
        CBTProcess.Checked = Checked
        CBTPar_FPar.Checked = Checked
        CBTButton.Checked = Checked
        CBTFiFo.Checked = Checked
        CBTString.Checked = Checked
        CBTBin.Checked = Checked
        CBTLed.Checked = Checked
        CBTPoti.Checked = Checked
        CBTMeter.Checked = Checked
        CBTDigit.Checked = Checked
        CBTGraphTico.Checked = Checked
    End Sub

    Private Sub BADToolsCheckAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles BADToolsCheckAll.Click
        ADToolsCheckboxen_einstellen(True)
    End Sub

    Private Sub BADToolsCheckNone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles BADToolsCheckNone.Click
        ADToolsCheckboxen_einstellen(False)
    End Sub

    Private Sub UCDirMatlab_Pfad_Geaendert(ByVal sender As System.Windows.Forms.Control, ByVal Pfad As String) _
        Handles UCDirMatlab.Pfad_Geaendert

    End Sub

End Class
End Namespace
