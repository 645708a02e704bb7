' Options dialog that keeps editor, print, directory, language, syntax-colour and tool settings in
' the registry under RegPfad. The constructor fills every control from the registry. OK checks the
' tab size, writes every section back and then copies mex files that match the detected release.
' Cancel, or any close without OK, reloads the saved state so unsaved edits vanish. Syntax colours
' are edited on the dialog's own AdwinParser and shown in a read-only preview;
' setzeEditoreinstellungen copies those styles and the other control values into each editor.
Imports System.IO
Imports System.Text.RegularExpressions
Imports QWhale.Common

Namespace ADbasic6
Public Class FSettings
    Inherits FMuster
    Public Event UpdateEditor()
    ''' <summary>
    ''' No control on this form edits these two fields: they are loaded from the registry and
    ''' written back unchanged on OK.
    ''' </summary>
    Public CreateBAKFiles As Boolean = True
    Public BoldFontForOnlineValues As Boolean = True
    ''' <summary>
    ''' Read from the registry value ShowRTFExport, but SaveGeneralToRegistry never writes it back.
    ''' </summary>
    Public ShowRTFExportMenu As Boolean = False

    ''' <summary>
    ''' Base key of every section; the Load/Save pairs append subkeys such as \Settings\General,
    ''' \Directory or \Option.
    ''' </summary>
    Private Const RegPfad As String = "Software\GaltaTor GmbH\ADwin"

#Region "Allgemeine Variablen und Einstellungen"
    ''' <summary>
    ''' Reads the checkbox directly, so callers see unsaved edits until Cancel or a close reloads
    ''' the registry state.
    ''' </summary>
    ReadOnly Property AutoIndent() As Boolean
        Get
            Return CBAutoindent.Checked
        End Get
    End Property

    Private Sub Setze_Knoten(ByVal Knoten As String, ByVal P As Panel)
        ' Find with True also searches child nodes, matching on the node's Name. Exactly one match
        ' is required; with none or several, an error box appears and the node keeps no panel, so
        ' selecting that node hides every panel.
        Dim FTN() As TreeNode = TV.Nodes.Find(Knoten, True)
        If FTN.GetLength(0) = 1 Then
            FTN(0).Tag = P
        Else
            MessageBox.Show("Treenode >" & Knoten & " nicht gefunden !", "Fehler", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Private Sub Init_Panels()
        ' KEditor and KEditorAllgemein share PEditorAllgemein, so one panel hangs on two nodes;
        ' Panels_Abschalten compares by reference for that reason.
        Setze_Knoten("KEditor", PEditorAllgemein)
        Setze_Knoten("KEditorAllgemein", PEditorAllgemein)
        Setze_Knoten("KEditorSyntax", PEditorSyntax)
        Setze_Knoten("KEditorPrint", PEditorPrint)
        Setze_Knoten("KVerzeichnisse", PVerzeichnisse)
        Setze_Knoten("KSprache", PSprache)
        Setze_Knoten("KADTools", PADtools)
        Setze_Knoten("KGeneral", PGeneral)

        TV.ExpandAll()
    End Sub
    ''' <summary>
    ''' Recursively hides every panel tagged on a node except P. The reference check keeps the panel
    ''' just shown visible even when a second node carries the same panel. With P Nothing, all
    ''' panels are hidden, and children are visited in every case.
    ''' </summary>
    Private Sub Panels_Abschalten(ByVal TNs As TreeNodeCollection, _
                                  ByVal P As Panel)
        For Each TN As TreeNode In TNs
            If TN.Tag IsNot Nothing Then
                Dim LP As Panel = TN.Tag
                If P IsNot Nothing Then
                    If P Is LP Then GoTo down
                End If
                LP.Visible = False
            End If
down:
            If TN.Nodes.Count > 0 Then Panels_Abschalten(TN.Nodes, P)
        Next
    End Sub
    ''' <summary>
    ''' The chosen panel is undocked, given the TabControl's size and position, and moved to the
    ''' TabControl's parent so that it lies over the TabControl. Only then are all other panels
    ''' hidden; a node without a tag hides them all.
    ''' </summary>
    Private Sub TV_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Dim P As Panel = Nothing
        If e.Node.Tag IsNot Nothing Then
            P = e.Node.Tag
            P.Dock = DockStyle.None
            P.Size = TabControl.Size
            P.Location = TabControl.Location
            P.Parent = TabControl.Parent
            P.Visible = True
        End If
        Panels_Abschalten(TV.Nodes, P)
    End Sub
    ''' <summary>
    ''' Runs after the constructor's registry load. Panels are attached to nodes first; then the
    ''' preview is bound to Parser, whose styles LoadSyntaxFromRegistry has already set.
    ''' </summary>
    Private Sub FOptionen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Init_Panels()
        Init_Syntax()
    End Sub
#End Region


    ''' <summary>
    ''' Each section opens ModulGlobal.Reg, reads, and closes it before the next section starts;
    ''' SaveRegistrySettings mirrors this list section for section.
    ''' </summary>
    Private Sub LoadRegistrySettings()
        LoadGeneralFromRegistry()
        LoadDirectoryFromRegistry()
        LoadSyntaxFromRegistry()
        LoadPrintFromRegistry()
        LoadLanguageFromRegistry()
        LoadADtoolsFromRegistry()
    End Sub

    Private Sub SaveRegistrySettings()
        SaveGeneralToRegistry()
        SaveDirectoryToRegistry()
        SaveSyntaxToRegistry()
        SavePrintToRegistry()
        SaveLanguageToRegistry()
        SaveADtoolsToRegistry()
    End Sub
 
    Private Sub BOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BOK.Click
        ' A tab size that is no whole number is refused before anything is saved, and the
        ' dialog stays open.
        Dim Tabweite As Integer
        If Not Integer.TryParse(cobTabSize.Text, Tabweite) Then Fehlermeldung(eFehlermeldung.Integer_eingeben) : Me.DialogResult = DialogResult.None : Exit Sub
        ' Saving comes before the mex copy, and the copy reads its two directories from the
        ' controls, not from the registry.
        SaveRegistrySettings()
        Copy_ADsim_Mex_Files()
    End Sub

    ''' <summary>
    ''' Picks one mex folder from the release number in UCDirMatlab.Directory and copies its files
    ''' into each device folder below UCdirBTL.Directory\ADsim\Lib. When the path holds no release
    ''' segment, nothing is copied.
    ''' </summary>
    Private Sub Copy_ADsim_Mex_Files()
        Try
            'kopiert die mex-Dateien in den ADsim_Lib-Ordner, bevor Simulation gestartet wird
            Dim Devices() As String = {"Pro2_T12", "X_T121", "Gold3_T12"}
            Dim subpath As String = Path.Combine(UCdirBTL.Directory, "ADsim\Lib")
            ' Matches a backslash, an R, four digits and an a or b; only the first match counts.
            ' For example, D:\Tools\R2024a\bin gives \R2024a.
            Dim r As Match = Regex.Match(UCDirMatlab.Directory, "\\R\d{4}[ab]")
            If r.Success Then
                Dim v As String = r.Value
                ' Characters 2 to 5 hold the year, so \R2021b gives 2021.
                Dim vNr As Integer = Integer.Parse(v.Substring(2, 4))
                Dim ver As String = "R2013b_to_R2022b"
                ' Years up to 2022 take R2013b_to_R2022b and 2023 or later take R2020a_to_newer:
                ' 2021 gives the first, 2024 the second.
                If vNr >= 2023 Then ver = "R2020a_to_newer"
                ver = Path.Combine("Mex_Versions", ver)
                For Each Dev As String In Devices
                    Dim pf As String = Path.Combine(subpath, Dev)
                    Dim gf As String = Path.Combine(pf, ver)
                    ' A device without its own folder, or without the chosen version folder, is
                    ' skipped while the other devices still get their files.
                    If Not Directory.Exists(pf) Then
                    Else
                        If Not Directory.Exists(gf) Then Continue For
                        ' Only files lying directly in the version folder are copied, flat into
                        ' the device folder, overwriting files of the same name. Any exception
                        ' ends the copying at that point.
                        For Each F As String In My.Computer.FileSystem.GetFiles(gf)
                            Dim fileName As String = Path.GetFileName(F)
                            My.Computer.FileSystem.CopyFile(F, Path.Combine(pf, fileName), True)
                        Next
                    End If
                Next
            End If
        Catch ex As Exception
            'macht app nicht abstürzen
        End Try
    End Sub

    Private Sub BAbbruch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BAbbruch.Click
        'letzten Stand aus Registry laden
        LoadRegistrySettings()
    End Sub

    ' Closed by its close box the dialog drops its edits as Cancel does, so a tab size that is no
    ' number does not reach the editors opened later.
    Private Sub FSettings_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' With OK the saved values stay. Any other result reloads every control, the parser styles
        ' and the two public fields from the registry.
        If DialogResult <> DialogResult.OK Then LoadRegistrySettings()
    End Sub

    Sub New()
        InitializeComponent()
        ' Field initialisers, Parser among them, have run and InitializeComponent has built the
        ' controls, so the load can fill both before the form is shown.
        LoadRegistrySettings()
    End Sub

#Region "Editor"
    Private Sub Parser_Einstellen()
        AdwinParser.SmartFormatSourceCode = CBSmartFormat.Checked
        ' Alignment counts only when cbAlignComments is both enabled and checked; otherwise the
        ' column becomes -1. For example, turning parsing off disables the box, which gives -1
        ' even though it stays checked.
        AdwinParser.AlignCommentPosition = If(cbAlignComments.Enabled And cbAlignComments.Checked, CInt(UDCommentColumn.Value), -1)
        AdwinParser.HashIfGraying = CBHashIfGraying.Checked
    End Sub
    ''' <summary>
    ''' Runs only after BOK_Click has confirmed the tab size parses, so Integer.Parse on cobTabSize
    ''' cannot fail here.
    ''' </summary>
    Private Sub SaveGeneralToRegistry()
        ModulGlobal.Reg.OpenForWrite(RegPfad & "\Settings\General")
        If CBAutoindent.Checked Then
            ModulGlobal.Reg.SetValue("Indent", "auto")
        Else
            ModulGlobal.Reg.SetValue("Indent", "no")
        End If
        ModulGlobal.Reg.SetValue("Tabsize", Integer.Parse(cobTabSize.Text))
        ModulGlobal.Reg.SetValue("ShowLineNumbers", cbShowLineNo.Checked)


        ModulGlobal.Reg.SetValue("IndentEvent", CBIndentSections.Checked)
        ModulGlobal.Reg.SetValue("ColumnmarkVisible", cbColumnMarkVisible.Checked)
        ModulGlobal.Reg.SetValue("ColumnmarkPosition", CInt(udColumnMarkPos.Value))
        ModulGlobal.Reg.SetValue("EnableParsingDeclarations", CBEnableParsingDeclarations.Checked)
        ModulGlobal.Reg.SetValue("CreateBAKFiles", CreateBAKFiles)
        ModulGlobal.Reg.SetValue("BoldFontForOnlineValues", BoldFontForOnlineValues)
        ModulGlobal.Reg.SetValue("SmartFormatSourceCode", CBSmartFormat.Checked)
        ModulGlobal.Reg.SetValue("AlignComment", cbAlignComments.Checked)
        ModulGlobal.Reg.SetValue("AlignCommentPosition", CInt(UDCommentColumn.Value))
        ModulGlobal.Reg.SetValue("AutomaticQuickInfoTips", CBAutomaticQuickInfoTips.Checked)
        ModulGlobal.Reg.SetValue("FontSizeEditor", Integer.Parse(cobFontSizeEditor.Text))
        ' The radio pair is stored as 7 or 15; only RBT12FPardigits7 is read, so 15 means that
        ' button is unchecked.
        Dim i As Integer = If(RBT12FPardigits7.Checked, 7, 15)
        ModulGlobal.Reg.SetValue("DigitsFParDouble", i)
        ModulGlobal.Reg.SetValue("HashIfGraying", CBHashIfGraying.Checked)
        ' Pushes the just-saved formatting options into AdwinParser's shared settings.
        Parser_Einstellen()
        ModulGlobal.Reg.close()
    End Sub
    Public ReadOnly Property DigitsFParDouble As Integer
        Get
            Return If(RBT12FPardigits7.Checked, 7, 15)
        End Get
    End Property

    Private Sub LoadGeneralFromRegistry()
        ModulGlobal.Reg.OpenForRead(RegPfad & "\Settings\General")
        ' Any stored value other than "no", and a missing value, turns auto-indent on.
        Dim S As String = ModulGlobal.Reg.getValue("Indent", "auto")
        If S = "no" Then
            CBAutoindent.Checked = False
        Else
            CBAutoindent.Checked = True
        End If
        cobTabSize.Text = ModulGlobal.Reg.getValue("Tabsize", 2).ToString
        cbShowLineNo.Checked = ModulGlobal.Reg.getValue("ShowLineNumbers", True)
        CBIndentSections.Checked = ModulGlobal.Reg.getValue("IndentEvent", True)
        cbColumnMarkVisible.Checked = ModulGlobal.Reg.getValue("ColumnmarkVisible", False)
        ' Setting these boxes fires Parse_and_Format_CheckedChanged, which can clear dependent
        ' boxes. A stored EnableParsingDeclarations of False unchecks CBAutoindent and
        ' CBIndentSections even when their own stored values are True.
        CBEnableParsingDeclarations.Checked = ModulGlobal.Reg.getValue("EnableParsingDeclarations", True)
        Try
            ' NumericUpDown.Value throws when the stored number lies outside the control's Minimum
            ' and Maximum; the default 80 is used then, and likewise 60 below.
            udColumnMarkPos.Value = ModulGlobal.Reg.getValue("ColumnmarkPosition", 80)
        Catch ex As Exception
            udColumnMarkPos.Value = 80
        End Try
        CreateBAKFiles = ModulGlobal.Reg.getValue("CreateBAKFiles", True)
        BoldFontForOnlineValues = ModulGlobal.Reg.getValue("BoldFontForOnlineValues", True)
        ' Goes straight into AdwinParser with no control on this form.
        AdwinParser.disableIfProcessorBlockhighlighting = ModulGlobal.Reg.getValue("disableIfProcessorBlockhighlighting", False)
        ShowRTFExportMenu = ModulGlobal.Reg.getValue("ShowRTFExport", False)

        CBSmartFormat.Checked = ModulGlobal.Reg.getValue("SmartFormatSourceCode", False)
        cbAlignComments.Checked = ModulGlobal.Reg.getValue("AlignComment", False)
        cobTabSize.Text = ModulGlobal.Reg.getValue("Tabsize", 2).ToString
        cobFontSizeEditor.Text = ModulGlobal.Reg.getValue("FontSizeEditor", 10).ToString

        Try
            UDCommentColumn.Value = ModulGlobal.Reg.getValue("AlignCommentPosition", 60)
        Catch ex As Exception
            UDCommentColumn.Value = 60
        End Try
        CBAutomaticQuickInfoTips.Checked = ModulGlobal.Reg.getValue("AutomaticQuickInfoTips", True)
        Dim i1 As Integer = ModulGlobal.Reg.getValue("DigitsFParDouble", 7)
        ModulGlobal.EditorFontFamilyName = ModulGlobal.Reg.getValue("EditorFontFamilyName", "Courier New")
        CBHashIfGraying.Checked = ModulGlobal.Reg.getValue("HashIfGraying", True)

        '================================T12=============================
        If i1 <> 7 And i1 <> 15 Then i1 = 7
        If i1 = 7 Then RBT12FPardigits7.Checked = True Else RBT12FPardigits15.Checked = True
        '=================================================================
        Parser_Einstellen()

        ModulGlobal.Reg.close()
    End Sub
#End Region


#Region "Verzeichnisse"
    Private Sub SaveDirectoryToRegistry()
        ModulGlobal.Reg.OpenForWrite(RegPfad & "\Directory")
        ModulGlobal.Reg.SetValue("BTL", UCdirBTL.Directory)
        ModulGlobal.Reg.SetValue("INCLUDE", UCdirINC.Directory)
        ModulGlobal.Reg.SetValue("LIB", UCdirLIB.Directory)
        ModulGlobal.Reg.SetValue("Working", UCdirWorking.Directory)
        ModulGlobal.Reg.SetValue("Mathlab", UCDirMatlab.Directory)
        ModulGlobal.Reg.close()
    End Sub

    Private Sub LoadDirectoryFromRegistry()
        ' When the user's key cannot be opened (Key is Nothing), the local-machine key is read
        ' instead. Each default is the control's current directory, so a missing value leaves that
        ' directory unchanged.
        ModulGlobal.Reg.OpenForRead(RegPfad & "\Directory")
        If ModulGlobal.Reg.Key Is Nothing Then
            ModulGlobal.Reg.OpenForRead_LOCAL_MACHINE(RegPfad & "\Directory")
        End If
        UCdirBTL.Directory = ModulGlobal.Reg.getValue("BTL", UCdirBTL.Directory)
        UCdirINC.Directory = ModulGlobal.Reg.getValue("INCLUDE", UCdirINC.Directory)
        UCdirLIB.Directory = ModulGlobal.Reg.getValue("LIB", UCdirLIB.Directory)
        UCdirWorking.Directory = ModulGlobal.Reg.getValue("Working", UCdirWorking.Directory)
        UCDirMatlab.Directory = ModulGlobal.Reg.getValue("Mathlab", UCDirMatlab.Directory)
        ModulGlobal.Reg.close()
    End Sub

#End Region

#Region "Syntaxeinstellungen"

    Private Sub SaveSyntaxToRegistry()
        ModulGlobal.Reg.OpenForWrite(RegPfad & "\Settings\Syntax")
        ' Styles whose names start with @ are skipped. Every other style yields two values: the
        ' colour's Name, which is a known name such as DarkRed or an ARGB hex string, and the
        ' FontStyle text such as "Bold, Italic".
        For Each Style As QWhale.Syntax.Lexer.ILexStyle In Parser.Scheme.Styles
            If Style.Name(0) = "@"c Then
                GoTo DWN
            End If
            ModulGlobal.Reg.SetValue(Style.Name, Style.ForeColor.Name)
            ModulGlobal.Reg.SetValue(Style.Name & " FontStyle", Style.FontStyle.ToString)
DWN:
        Next
        ModulGlobal.Reg.close()
    End Sub

    Private Sub LoadSyntaxFromRegistry()
        ' Defaults from a fresh AdwinParser are applied first. A style missing from the registry,
        ' or a reload after Cancel, therefore drops edits instead of keeping them; without the
        ' key, the defaults stay.
        Parser.LoadStylesFrom(New AdwinParser)
        ModulGlobal.Reg.OpenForRead(RegPfad & "\Settings\Syntax")
        If ModulGlobal.Reg.Key IsNot Nothing Then
            For Each Style As QWhale.Syntax.Lexer.ILexStyle In Parser.Scheme.Styles
                If Style.Name(0) = "@"c Then GoTo DWN
                ' A colour without a name (Standard Text, see AdwinParser.LoadStylesFrom) was
                ' stored by Color.Name as its ARGB value in hex, e.g. "ff000000".
                Dim Farbname As String = ModulGlobal.Reg.getValue(Style.Name, Style.ForeColor.Name)
                Dim Farbe As Color = Color.FromName(Farbname)
                Dim Argb As Integer
                If Not Farbe.IsKnownColor AndAlso Integer.TryParse(Farbname, Globalization.NumberStyles.HexNumber, Nothing, Argb) Then Farbe = Color.FromArgb(Argb)
                Style.ForeColor = Farbe
                ' Enum.Parse turns the comma-separated text written by ToString back into combined
                ' flags.
                Style.FontStyle = [Enum].Parse(GetType(FontStyle), ModulGlobal.Reg.getValue(Style.Name & " FontStyle", "Regular"))
DWN:
            Next
        End If
        ModulGlobal.Reg.close()
    End Sub
#End Region

    ''' <summary>
    ''' Holds the styles being edited. The preview uses it as its lexer, and
    ''' setzeEditoreinstellungen copies its styles into each shown editor.
    ''' </summary>
    Dim Parser As New AdwinParser

    ''' <summary>
    ''' Binds the preview to Parser and tags the style tree: top-level nodes get an empty tag, then
    ''' each known style name goes onto its node. Every key from K11 to K5 used below must exist,
    ''' because Find(...)(0) is indexed unchecked. A node left untagged counts as no style, since VB
    ''' string comparison treats Nothing like an empty string.
    ''' </summary>
    Private Sub Init_Syntax()
        SyntaxEdit.Lines.UseSpaces = True
        ' The preview keeps a fixed tab width of 2 regardless of cobTabSize.
        SyntaxEdit.Lines.TabStops = {2}
        SyntaxEdit.Lexer = Parser
        Parser.Syntaxedit = SyntaxEdit
        Parser.Options = QWhale.Syntax.SyntaxOptions.SmartIndent _
            Or QWhale.Syntax.SyntaxOptions.CodeCompletion
        SyntaxEdit.Selection.SmartFormatDocument()
        SyntaxEdit.ReadOnly = True

        For Each TN As TreeNode In TVSyntax.Nodes
            TN.Tag = ""
        Next

        For Each Style As QWhale.Syntax.Lexer.ILexStyle In Parser.Scheme.Styles
            Select Case Style.Name
                Case "ADbasic Sections" : TVSyntax.Nodes.Find("K11", True)(0).Tag = Style.Name
                Case "Compiler Directives" : TVSyntax.Nodes.Find("K12", True)(0).Tag = Style.Name
                Case "Reserved Keywords" : TVSyntax.Nodes.Find("K13", True)(0).Tag = Style.Name
                Case "Global Variables" : TVSyntax.Nodes.Find("K14", True)(0).Tag = Style.Name
                Case "External Keywords" : TVSyntax.Nodes.Find("K15", True)(0).Tag = Style.Name
                Case "Symbols" : TVSyntax.Nodes.Find("K16", True)(0).Tag = Style.Name
                Case "Defined Names" : TVSyntax.Nodes.Find("K21", True)(0).Tag = Style.Name
                Case "Local Variables" : TVSyntax.Nodes.Find("K22", True)(0).Tag = Style.Name
                Case "Sub Names" : TVSyntax.Nodes.Find("K23", True)(0).Tag = Style.Name
                Case "Function Names" : TVSyntax.Nodes.Find("K24", True)(0).Tag = Style.Name
                Case "Numbers" : TVSyntax.Nodes.Find("K31", True)(0).Tag = Style.Name
                Case "Strings" : TVSyntax.Nodes.Find("K32", True)(0).Tag = Style.Name
                Case "Standard Text" : TVSyntax.Nodes.Find("K5", True)(0).Tag = Style.Name
                Case "Comments" : TVSyntax.Nodes.Find("K4", True)(0).Tag = Style.Name
            End Select
        Next
        ' Selecting the first node raises TVSyntax_AfterSelect, which fills the style controls.
        TVSyntax.SelectedNode = (TVSyntax.Nodes.Find("K11", True))(0)
        TVSyntax.ExpandAll()
    End Sub

    Private Sub CBParserStyleColor_SelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles CBParserStyleColor.SelectedIndexChanged
        ' The tag holds the style name set in Init_Syntax. The colour is looked up by name from
        ' the combo text, then the preview is redrawn.
        Dim StyleName As String = TVSyntax.SelectedNode.Tag
        Dim St As QWhale.Syntax.Lexer.ILexStyle = Parser.Scheme.Styles.FindLexStyle(StyleName)
        St.ForeColor = Color.FromName(CBParserStyleColor.Text)
        SyntaxEdit.Refresh()
    End Sub

    Private Sub CBParserStyleBoldItalic_CheckedChanged(sender As Object, e As EventArgs) _
            Handles CBParserStyleBold.CheckedChanged, CBParserStyleItalic.CheckedChanged
        Dim StyleName As String = TVSyntax.SelectedNode.Tag
        Dim St As QWhale.Syntax.Lexer.ILexStyle = Parser.Scheme.Styles.FindLexStyle(StyleName)

        ' Each flag is set or cleared on its own and any other flags are kept: Regular with Bold
        ' checked becomes Bold, and then checking Italic gives Bold, Italic.
        St.FontStyle = If(CBParserStyleBold.Checked, St.FontStyle Or FontStyle.Bold, _
                          St.FontStyle And Not FontStyle.Bold)
        St.FontStyle = If(CBParserStyleItalic.Checked, St.FontStyle Or FontStyle.Italic, _
                          St.FontStyle And Not FontStyle.Italic)
        SyntaxEdit.Refresh()
    End Sub

    Private Sub BParserStyleDefault_Click(sender As Object, e As EventArgs) Handles BParserStyleDefault.Click
        ' This local shadows the field; Me.Parser is the dialog's parser, and it receives the
        ' fresh defaults.
        Dim Parser As New AdwinParser
        Me.Parser.LoadStylesFrom(Parser)
        ' Calling the AfterSelect handler directly reloads the bold, italic and colour controls
        ' from the reset style.
        TVSyntax_AfterSelect(TVSyntax, New TreeViewEventArgs(TVSyntax.SelectedNode))
        SyntaxEdit.Refresh()
    End Sub

    Private Sub TVSyntax_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TVSyntax.AfterSelect
        Dim StyleName As String = TVSyntax.SelectedNode.Tag
        ' A node without a style shows the label in place of the style panel.
        PSyntaxStyle.Visible = StyleName <> ""
        LNoSyntaxSelect.Visible = StyleName = ""
        If StyleName <> "" Then
            Dim St As QWhale.Syntax.Lexer.ILexStyle = Parser.Scheme.Styles.FindLexStyle(StyleName)
            Dim FSt As FontStyle = St.FontStyle
            ' A flag counts as set when its bit survives the And: Bold, Italic And Bold gives
            ' Bold, which is above 0.
            CBParserStyleBold.Checked = (FSt And FontStyle.Bold) > 0
            CBParserStyleItalic.Checked = (FSt And FontStyle.Italic) > 0
            CBParserStyleColor.Text = St.ForeColor.Name
        End If
    End Sub

    ''' <summary>
    ''' Pushes the current control values into one editor and its parser. With Showwindow true, it
    ''' sets quick info, indent, font, tab width, line numbers and column mark, and copies the
    ''' dialog's styles. With false, it turns off auto-indent, gutter options and column marks and
    ''' leaves the styles alone; the parsing switch and the final display update apply either way.
    ''' </summary>
    Public Sub setzeEditoreinstellungen(ByVal SyntaxEdit As MySyntaxEdit, ByVal Showwindow As Boolean)
        Dim EdParser As AdwinParser = SyntaxEdit.ADwinParser
        EdParser.DisableParsing = Not CBEnableParsingDeclarations.Checked
        If Showwindow Then
            EdParser.QuickInfoTips = CBAutomaticQuickInfoTips.Checked
            EdParser.AutoIndent = CBAutoindent.Checked
            SyntaxEdit.Font = New Font(ModulGlobal.EditorFontFamilyName, CInt(cobFontSizeEditor.Text), SyntaxEdit.Font.Style)
            SyntaxEdit.Lines.TabStops = {Integer.Parse(cobTabSize.Text)}
            ' Sets or clears only the PaintLineNumbers flag and keeps the gutter's other options.
            SyntaxEdit.Gutter.Options = CType(If(cbShowLineNo.Checked, _
                SyntaxEdit.Gutter.Options Or QWhale.Editor.GutterOptions.PaintLineNumbers, _
                SyntaxEdit.Gutter.Options And Not QWhale.Editor.GutterOptions.PaintLineNumbers), QWhale.Editor.GutterOptions)
            ' The gutter is 45 wide with line numbers and 20 without.
            SyntaxEdit.Gutter.Width = If(cbShowLineNo.Checked, 45, 20)
            SyntaxEdit.EditMargin.ColumnsVisible = cbColumnMarkVisible.Checked
            ' Only the first column mark is placed.
            SyntaxEdit.EditMargin.ColumnPositions(0) = CInt(udColumnMarkPos.Value)
            EdParser.LoadStylesFrom(Parser)
            EdParser.IndentInitEventFinish = CBIndentSections.Checked
            SyntaxEdit.Refresh()
            SyntaxEdit.Selection.SmartFormatDocument()
        Else
            EdParser.AutoIndent = False
            SyntaxEdit.Gutter.Options = QWhale.Editor.GutterOptions.None
            SyntaxEdit.EditMargin.ColumnsVisible = False
        End If
        SyntaxEdit.ADwinParser.Anzeige_Aktualisieren()
    End Sub


    Private Sub SavePrintToRegistry()
        ModulGlobal.Reg.OpenForWrite(RegPfad & "\Settings\Print")
        ModulGlobal.Reg.SetValue("HeaderText", tbHeaderText.Text)
        ModulGlobal.Reg.SetValue("PrintHeaderText", cbPrintHeader.Checked)
        ModulGlobal.Reg.SetValue("PrintColor", cbPrintColor.Checked)
        ModulGlobal.Reg.SetValue("PrintSyntax", cbPrintSyntax.Checked)
        ModulGlobal.Reg.SetValue("PrintLineNumbers", cbPrintLinenumbers.Checked)
        ModulGlobal.Reg.SetValue("FontSize", Integer.Parse(CobFontsize.Text))
        ModulGlobal.Reg.close()
    End Sub
    Private Sub LoadPrintFromRegistry()
        ModulGlobal.Reg.OpenForRead(RegPfad & "\Settings\Print")
        tbHeaderText.Text = ModulGlobal.Reg.getValue("HeaderText", "")
        cbPrintHeader.Checked = ModulGlobal.Reg.getValue("PrintHeaderText", False)
        cbPrintColor.Checked = ModulGlobal.Reg.getValue("PrintColor", True)
        cbPrintSyntax.Checked = ModulGlobal.Reg.getValue("PrintSyntax", True)
        cbPrintLinenumbers.Checked = ModulGlobal.Reg.getValue("PrintLineNumbers", True)
        CobFontsize.Text = ModulGlobal.Reg.getValue("FontSize", 8).ToString
        ModulGlobal.Reg.close()
    End Sub

    ''' <summary>
    ''' German is stored as 0 and every other choice as 1.
    ''' </summary>
    Private Sub SaveLanguageToRegistry()
        ModulGlobal.Reg.OpenForWrite(RegPfad & "\Option")
        If rbDeutsch.Checked Then
            ModulGlobal.Reg.SetValue("Language", 0)
        Else
            ModulGlobal.Reg.SetValue("Language", 1)
        End If
        ModulGlobal.Reg.close()

    End Sub

    Private Sub LoadLanguageFromRegistry()
        ModulGlobal.Reg.OpenForRead(RegPfad & "\Option")
        ' A stored 1, or a missing value, selects English; any other value, such as 0 or 5,
        ' selects German.
        If ModulGlobal.Reg.getValue("Language", 1) = 1 Then
            rbEnglisch.Checked = True
        Else
            rbDeutsch.Checked = True
        End If
        ModulGlobal.Reg.close()
    End Sub


    Private Sub SaveADtoolsToRegistry()
        ModulGlobal.Reg.OpenForWrite(RegPfad & "\Settings\ADtools")
        ModulGlobal.Reg.SetValue("ADTools", CBADtools.Checked)
        ModulGlobal.Reg.SetValue("TGraph", CBTGraph.Checked)
        ModulGlobal.Reg.SetValue("TProcess", CBTProcess.Checked)
        ModulGlobal.Reg.SetValue("TPar_FPar", CBTPar_FPar.Checked)
        ModulGlobal.Reg.SetValue("TButton", CBTButton.Checked)
        ModulGlobal.Reg.SetValue("TFifo", CBTFiFo.Checked)
        ModulGlobal.Reg.SetValue("TString", CBTString.Checked)
        ModulGlobal.Reg.SetValue("TBin", CBTBin.Checked)
        ModulGlobal.Reg.SetValue("TLed", CBTLed.Checked)
        ModulGlobal.Reg.SetValue("TPoti", CBTPoti.Checked)
        ModulGlobal.Reg.SetValue("TMeter", CBTMeter.Checked)
        ModulGlobal.Reg.SetValue("TDigit", CBTDigit.Checked)
        ModulGlobal.Reg.SetValue("TGraphTiCo", CBTGraphTico.Checked)
        ModulGlobal.Reg.close()
    End Sub
    ''' <summary>
    ''' Every tool defaults to checked except TGraphTiCo, whose default Not a is False.
    ''' </summary>
    Private Sub LoadADtoolsFromRegistry()
        Dim a As Boolean = True
        ModulGlobal.Reg.OpenForRead(RegPfad & "\Settings\ADtools")
        CBADtools.Checked = ModulGlobal.Reg.getValue("ADTools", a)
        CBTGraph.Checked = ModulGlobal.Reg.getValue("TGraph", a)
        CBTProcess.Checked = ModulGlobal.Reg.getValue("TProcess", a)
        CBTPar_FPar.Checked = ModulGlobal.Reg.getValue("TPar_FPar", a)
        CBTButton.Checked = ModulGlobal.Reg.getValue("TButton", a)
        CBTFiFo.Checked = ModulGlobal.Reg.getValue("TFifo", a)
        CBTString.Checked = ModulGlobal.Reg.getValue("TString", a)
        CBTBin.Checked = ModulGlobal.Reg.getValue("TBin", a)
        CBTLed.Checked = ModulGlobal.Reg.getValue("TLed", a)
        CBTPoti.Checked = ModulGlobal.Reg.getValue("TPoti", a)
        CBTMeter.Checked = ModulGlobal.Reg.getValue("TMeter", a)
        CBTDigit.Checked = ModulGlobal.Reg.getValue("TDigit", a)
        CBTGraphTico.Checked = ModulGlobal.Reg.getValue("TGraphTiCo", Not a)
        ModulGlobal.Reg.close()
    End Sub
    ''' <summary>
    ''' Switches one tool, using the checkbox caption to name it. Returns 1 when the box is checked
    ''' and 0 otherwise, for the count in ADTools_einstellen.
    ''' </summary>
    Private Function ADTool_visible(ByVal CB As CheckBox) As Integer
        FHauptform.cADtools.AnAusSchalten(CB.Text, CB.Checked)
        Return CInt(IIf(CB.Checked, 1, 0))
    End Function

    ''' <summary>
    ''' Applies the 13 tool checkboxes in turn. The separator shows only when at least one is
    ''' checked: with only TLed checked, C is 1 and the separator shows; with none checked, C is 0
    ''' and it hides.
    ''' </summary>
    Public Sub ADTools_einstellen(ByVal ToolBar As ToolStrip, ByVal Menu As ToolStripMenuItem, ByVal TSS As ToolStripSeparator)
        Dim C As Integer = 0
        C += ADTool_visible(CBADtools)
        C += ADTool_visible(CBTGraph)
        C += ADTool_visible(CBTProcess)
        C += ADTool_visible(CBTPar_FPar)
        C += ADTool_visible(CBTButton)
        C += ADTool_visible(CBTFiFo)
        C += ADTool_visible(CBTString)
        C += ADTool_visible(CBTBin)
        C += ADTool_visible(CBTLed)
        C += ADTool_visible(CBTPoti)
        C += ADTool_visible(CBTMeter)
        C += ADTool_visible(CBTDigit)
        C += ADTool_visible(CBTGraphTico)
        TSS.Visible = C > 0
    End Sub



    ''' <summary>
    ''' Resets the style to Regular before adding Bold or Italic, so flags such as Underline are
    ''' dropped; the colour is looked up by its known name.
    ''' </summary>
    Private Sub Style_Setzen(ByVal Stylename As String, _
                             ByVal Farbe As String, _
                             ByVal Bold As Boolean, _
                             ByVal Italic As Boolean)
        Dim St As QWhale.Syntax.Lexer.ILexStyle = Parser.Scheme.Styles.FindLexStyle(Stylename)
        St.ForeColor = Color.FromName(Farbe)
        St.FontStyle = FontStyle.Regular
        If Bold Then
            St.FontStyle = St.FontStyle Or FontStyle.Bold
        End If
        If Italic Then
            St.FontStyle = St.FontStyle Or FontStyle.Italic
        End If
    End Sub

    ''' <summary>
    ''' Applies a fixed scheme to the dialog's Parser only; SaveSyntaxToRegistry stores it when OK
    ''' is pressed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BParserStyleADbasic4.Click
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

#Region "Parse und Format"

    Private Sub Parse_and_Format_CheckedChanged(sender As Object, e As EventArgs) _
        Handles CBEnableParsingDeclarations.CheckedChanged, CBAutoindent.CheckedChanged,
                CBIndentSections.CheckedChanged, CBSmartFormat.CheckedChanged, cbAlignComments.CheckedChanged
        Parse_and_Format_Einstellen()
    End Sub

    ''' <summary>
    ''' Keeps two dependency chains: parsing → auto-indent → indent sections, and smart format →
    ''' comment alignment. Clearing a box here raises this handler again, which settles once the
    ''' chain is consistent. Smart format and alignment are only disabled, never unchecked, so their
    ''' Checked state survives; Parser_Einstellen reads cbAlignComments.Enabled to ignore alignment
    ''' then.
    ''' </summary>
    Private Sub Parse_and_Format_Einstellen()

        If Not CBEnableParsingDeclarations.Checked Then
            CBAutoindent.Checked = False
        End If
        If Not CBAutoindent.Checked Then
            CBIndentSections.Checked = False
        End If

        CBAutoindent.Enabled = CBEnableParsingDeclarations.Checked
        CBIndentSections.Enabled = CBEnableParsingDeclarations.Checked And CBAutoindent.Checked

        CBSmartFormat.Enabled = CBEnableParsingDeclarations.Checked And CBAutoindent.Checked
        cbAlignComments.Enabled = _
            CBEnableParsingDeclarations.Checked And CBAutoindent.Checked And _
            CBSmartFormat.Checked
    End Sub
#End Region

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ' Default help ID, used when no node is selected or the node name is not listed; names are
        ' compared upper-cased, so case does not matter.
        Dim hilfe As Integer = 131252

        If TV.SelectedNode IsNot Nothing Then
            Select Case TV.SelectedNode.Name.ToUpper
                Case "KEditor".ToUpper, "KEditorAllgemein".ToUpper : hilfe = 131252
                Case "KEditorSyntax".ToUpper : hilfe = 131251
                Case "KEditorPrint".ToUpper : hilfe = 131253
                Case "KVerzeichnisse".ToUpper : hilfe = 131250
                Case "KSprache".ToUpper : hilfe = 131249
                Case "KADTools".ToUpper : hilfe = 131255
                Case "KGeneral".ToUpper : hilfe = 131256
                Case "KHelp".ToUpper : hilfe = 131257
            End Select
        End If
        FHauptform.FensterHilfe_Aufrufen(hilfe)
    End Sub

    Private Sub FSettings_Shown(sender As Object, e As EventArgs) Handles Me.Shown

    End Sub

    ''' <summary>
    ''' Only the checkboxes change here; the registry receives them when OK is pressed.
    ''' </summary>
    Private Sub ADToolsCheckboxen_einstellen(ByVal Checked As Boolean)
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

    Private Sub BADToolsCheckAll_Click(sender As Object, e As EventArgs) Handles BADToolsCheckAll.Click
        ADToolsCheckboxen_einstellen(True)
    End Sub

    Private Sub BADToolsCheckNone_Click(sender As Object, e As EventArgs) Handles BADToolsCheckNone.Click
        ADToolsCheckboxen_einstellen(False)
    End Sub


    Private Sub UCDirMatlab_Pfad_Geaendert(sender As Control, Pfad As String) Handles UCDirMatlab.Pfad_Geaendert
        ' Runs at each change of the directory, before OK. It hands the new path and the BTL
        ' directory currently shown to cCompileSimulink.
        Dim cpr As New cCompileSimulink(FHauptform.UcAusgaben.OutputFenster)
        cpr.SetADsimPathInMatlab(Pfad, UCdirBTL.Directory)
    End Sub

End Class
End Namespace
