' Extends the base SyntaxParser to lex, colour, indent, outline and complete a BASIC-like language
' with Sub/Function blocks, labelled sections and #Define/#If directives. Lexer procedures are
' chosen by a token's first character and return ADLexerToken numbers, which Stylestable maps onto
' the style order of InitStyles. Once an editor is assigned through Syntaxedit, ReparseText runs
' ParseUnit. ParseUnit fills the per-row Indents table, outlines, dividers and line styles, while
' the Parse…Declaration methods record declarations in Struktur. Struktur, the shared system
' structures and the include structures form IncludeStrukturListe. Colouring, navigation, quick
' info and completion search it in that order and pass the cursor row only to the first entry.
Imports QWhale.Syntax
Imports QWhale.Syntax.Lexer
Imports QWhale.Editor
Imports QWhale.Common

Namespace ADbasic6
''' <summary>
''' One instance serves one SyntaxEdit and keeps per-document parse state (Indents, Outlines,
''' Struktur). The formatting switches, Systemliste and Stylestable are Shared, so a change to them
''' affects every parser instance at once.
''' </summary>
<System.ComponentModel.ToolboxItem(True), System.Drawing.ToolboxBitmapAttribute(GetType(ADbasic6.AdwinParser), "Symbol.bmp")> _
Public Class AdwinParser
    Inherits QWhale.Syntax.SyntaxParser

#Region "Lexer"
#Region "Variablen"
    ''' <summary>
    ''' Token numbers returned by the lexer procedures. The code treats the numbers handed back by
    ''' the SyntaxTabellen lookups as members of this enum. Each member's ordinal is also its slot
    ''' in Stylestable, so inserting or reordering members means updating initLexer_To_Styles_Table
    ''' to match.
    ''' </summary>
    Public Enum ADLexerToken
        [Sub]
        Endsub
        [Function]
        Endfunction
        [Dim]
        [as]
        ReserviertesWort
        [Rem]
        define
        RundeKlammer_Auf
        RundeKlammer_Zu
        EckigeKlammer_Auf
        EckigeKlammer_Zu
        Symbol
        Leerzeichen
        [String]
        CompilerDirektive
        ADbasicAbschnitt
        GlobaleVariable
        Variable
        NormalerText
        Zahl
        DeklarationSub
        DeklarationFunction
        DeklarationExternalKeyword
        DeklarationDefines
        include
        Lib_Sub
        Lib_Endsub
        Lib_Function
        Lib_Endfunction
        [If]
        [Else]
        [Endif]
        Selectcase
        [Case]
        CCase
        CaseElse
        Endselect
        [For]
        [Next]
        [Do]
        [Until]
        import
        TraceSymbol
        inline
        inline_end
        alteReserviertesWort
        [then]
        Label
        Processor
        EndeMarke
    End Enum
    ''' <summary>
    ''' Style indexes in exactly the order InitStyles registers them. GetLexerStyle returns these
    ''' values as scheme indexes, and CodeCompletion casts editor lex styles back to this enum, so
    ''' the enum and the AddStyle calls must stay in step.
    ''' </summary>
    Public Enum AdwinStyles
        Leerzeichen
        Symbole
        Zahlen
        Kommentare
        Strings
        NormalerText
        ADbasicAbschnitte
        CompilerDirektive
        ReservierteWorte
        ExternalKeywords
        Defines
        Variablen
        GlobaleVariablen
        Subs
        Functions
        TraceSymbol
        alteReservisrteWorte
        ParameterinfoFett
    End Enum

    ''' <summary>
    ''' Hook called at the start of most lexer procedures. It points to doLexIncludeLeer normally,
    ''' and to doLexInclude only for the first token after an include keyword.
    ''' </summary>
    Private Delegate Function DelegateLexInclude() As Boolean

    ''' <summary>
    ''' Shared token-to-style map, indexed by ADLexerToken ordinal and filled once. Slots that are
    ''' never assigned keep the default value 0.
    ''' </summary>
    Private Shared Stylestable As AdwinStyles()

#End Region
#Region "Zusatz"
    ''' <summary>
    ''' Hardware families accepted by ADwinSystem. Every family except TiCo adds one family-specific
    ''' structure to Systemliste.
    ''' </summary>
    Public Enum eAdwinSystem
        L16
        Gold
        GoldII
        Karte
        Pro
        TiCo
        X
        GoldIII
    End Enum

    Private prevPosition As Point
    ''' <summary>
    ''' Processor name handed to include handlers. OpenIncludes stores a different value here when
    ''' one is passed in.
    ''' </summary>
    Private _Prozessor As String = "TiCo"
    ''' <summary>
    ''' Extension prefix, compared in upper case. Matching includes are queued by doLexInclude as
    ''' name &amp; "Info" instead of the plain name.
    ''' </summary>
    Private LibExtension As String = ".TL"
    ''' <summary>
    ''' Backing field of DisableParsing. When set, the lexer stops looking up declarations and
    ''' ReparseText skips ParseUnit.
    ''' </summary>
    Private _DeklarationenNichtScannen As Boolean = False
    ''' <summary>
    ''' Backs BenutzeCustomDraw. While it is true, the lexer leaves declared names as NormalerText
    ''' and syntaxEdit_CustomDraw colours them during painting instead.
    ''' </summary>
    Public _BenutzeCustomDraw As Boolean = False

    ''' <summary>
    ''' Column, row and line text of the currently open '&lt;Region&gt; comment. Row -1 means no
    ''' region is open; ParseUnit resets it at the start of each pass.
    ''' </summary>
    Private REGION_Outline_von_X As Integer
    Private REGION_Outline_von_Y As Integer = -1
    Private REGION_Outline_Text As String
    Private istLibINFO As Boolean = False

    Public ToDoListe As New List(Of ClassToDo)

    Public Event NeueToDoListe(ByVal ToDoListe As List(Of ClassToDo))
    ''' <summary>
    ''' Raised by Projekt_Includes_eintragen after the shared project structure has been cleared, so
    ''' the handler can fill it again.
    ''' </summary>
    Public Event getProjektIncludes(ByVal Struktur As ClassStruktur)

    ''' <summary>
    ''' Collects ''' comment text from the lexer. A declaration parsed on the next row takes it
    ''' over, after which the parser installs a new or cloned collector.
    ''' </summary>
    Private InfoTexte As New ClassInfoTexte
    ''' <summary>
    ''' Set when a comment holds &lt;SMARTFORMAT OFF during ParseUnit, and cleared at the start of
    ''' the next ParseUnit. While it is set, SmartFormatLine skips the extra formatter.
    ''' </summary>
    Public SmartFormatOFF As Boolean = False
    ''' <summary>
    ''' True while printing a selection. ReparseText does nothing in that state, so the shifted
    ''' outline ranges survive.
    ''' </summary>
    Private _imDrucken As Boolean = False
    ''' <summary>
    ''' One entry per open #If, holding the space-separated processor codes it selects. ReparseText
    ''' seeds the stack with the entry for all codes.
    ''' </summary>
    Private DefineProzessorStack As New Stack(Of String)

    ''' <summary>
    ''' Declarations of this document. After every reparse it is the first element of
    ''' IncludeStrukturListe.
    ''' </summary>
    Public Struktur As New ClassStruktur
    ''' <summary>
    ''' Sub or function currently open during parsing, Nothing outside one. Dims and labels declared
    ''' while it is set are queued as locals.
    ''' </summary>
    Private ClStrukturEintrag As ClassStruktur.ClassStrukturEintrag
    ''' <summary>
    ''' Locals and parameters of the open routine. ParseEndSubFunctionDeclaration narrows their
    ''' scope to the routine's rows and then empties the list.
    ''' </summary>
    Private LokaleDimDefineListe As New List(Of ClassStruktur.ClassStrukturEintrag)

    ''' <summary>
    ''' Include names found while lexing (#include and import rows, and &lt;#INCLUDE&gt; comments).
    ''' OpenIncludes raises eventOpenInclude for each of them.
    ''' </summary>
    Public ArrayListIncludes As New List(Of String)
    ''' <summary>
    ''' Gate for doLexInclude. Include names are queued only while it is true, which ReparseText
    ''' arranges around ParseUnit.
    ''' </summary>
    Private AddIncludes As Boolean = False

    ''' <summary>
    ''' Icons for completion lists. It is created in InitializeComponent, which InitLexer calls;
    ''' entry 11 marks the number-conversion entries.
    ''' </summary>
    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Editor served by this parser. Most members dereference it without checking, so it must be
    ''' assigned before they run.
    ''' </summary>
    Private pSyntaxedit As QWhale.Editor.SyntaxEdit = Nothing

    ''' <summary>
    ''' doLexInclude acts only while the lexer is still on this row.
    ''' </summary>
    Private isIncludeZeile As Integer = -1 'Zeile, in der ein include steht

    ''' <summary>
    ''' Merged into Options by Options_Setzen whenever either property changes.
    ''' </summary>
    Private _QuickInfoTips As Boolean = True
    Private _AutoIndent As Boolean = True

    ''' <summary>
    ''' Raised once per queued include by OpenIncludes. ReparseText passes its own
    ''' IncludeStrukturListe here, so structures added by handlers become part of every later
    ''' lookup.
    ''' </summary>
    Public Event eventOpenInclude(ByVal Datei As String, ByVal Includeliste As System.Collections.Generic.List(Of String), ByVal IncludeStrukturListe As System.Collections.Generic.List(Of ClassStruktur), ByVal Prozessor As String)

    ''' <summary>
    ''' Global switch for SmartFormatLine; when it is false, only the base formatting runs.
    ''' </summary>
    Public Shared SmartFormatSourceCode As Boolean = False
    ''' <summary>
    ''' Comment column passed on to ClassSmartFormat.
    ''' </summary>
    Public Shared AlignCommentPosition As Integer = -1
    ''' <summary>
    ''' When false, rows in blocks not meant for this processor are no longer greyed.
    ''' </summary>
    Public Shared HashIfGraying As Boolean = True
    ''' <summary>
    ''' Lets Info_Suchen_und_eintragen still show hidden system entries after its warning, instead
    ''' of skipping them.
    ''' </summary>
    Public Shared BinAdwinSuper As Boolean = False
    ''' <summary>
    ''' Switches off greying in ParseUnit and makes Zeile_ist_Inaktiv report no row as inactive.
    ''' </summary>
    Public Shared disableIfProcessorBlockhighlighting As Boolean = False
    ''' <summary>
    ''' Structures of the selected system, built by ADwinSystem. ReparseText appends them to
    ''' IncludeStrukturListe after Struktur.
    ''' </summary>
    Private Shared Systemliste As New List(Of ClassStruktur)

    Public Property BenutzeCustomDraw() As Boolean
        Get
            Return _BenutzeCustomDraw
        End Get
        Set(ByVal value As Boolean)
            _BenutzeCustomDraw = value
            ' Attaching the paint handler moves identifier colouring from the lexer to painting.
            ' The document is then reformatted and Notify called, so the display follows the new
            ' mode. pSyntaxedit must already be set.
            If _BenutzeCustomDraw Then
                AddHandler pSyntaxedit.CustomDraw, AddressOf syntaxEdit_CustomDraw
            Else
                RemoveHandler pSyntaxedit.CustomDraw, AddressOf syntaxEdit_CustomDraw
            End If
            pSyntaxedit.Selection.SmartFormatDocument()
            Notify()
        End Set
    End Property

    Public Property DisableParsing() As Boolean
        Get
            Return _DeklarationenNichtScannen
        End Get
        Set(ByVal value As Boolean)
            _DeklarationenNichtScannen = value
            ' Stored declarations, outlines and dividers would be stale once scanning stops, so
            ' all three are cleared before the display is refreshed.
            ResetSrukturInfo()
            Outlines.Clear()
            ContentDivider.Clear()
            If pSyntaxedit IsNot Nothing Then
                pSyntaxedit.Selection.SmartFormatDocument()
                Anzeige_Aktualisieren()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Prepares printing of a selection. Each outline range moves up by the selection's top row so
    ''' it lines up with the printed excerpt, and _imDrucken stops ReparseText from rebuilding the
    ''' ranges. Example: with a selection starting at row 40, an outline spanning rows 42–50 becomes
    ''' 2–10. With Markierung False nothing changes.
    ''' </summary>
    Public Sub Drucken_einschalten(ByVal Markierung As Boolean)
        Dim Offset As Integer
        Dim Rect As Rectangle
        If Markierung Then
            _imDrucken = True
            Rect = Syntaxedit.Selection.SelectionRect
            Offset = Rect.Y
            For Each OL As QWhale.Syntax.OutlineRange In Outlines
                OL.StartPoint = New Point(OL.StartPoint.X, OL.StartPoint.Y - Offset)
                OL.EndPoint = New Point(OL.EndPoint.X, OL.EndPoint.Y - Offset)
            Next
            Anzeige_Aktualisieren()
        End If
    End Sub

    ''' <summary>
    ''' Only clears the flag. The outlines stay shifted until the next ReparseText rebuilds them.
    ''' </summary>
    Public Sub Drucken_ausschalten()
        _imDrucken = False
    End Sub

    Public Property Prozessor() As String
        Get
            Return _Prozessor
        End Get
        Set(ByVal value As String)
            If _Prozessor <> value Then
                _Prozessor = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pfad and Filename write straight into Struktur. Suche_Declaration combines them into a file
    ''' path, and OpenIncludes compares Filename to skip the document itself.
    ''' </summary>
    Public WriteOnly Property Pfad() As String
        Set(ByVal value As String)
            Struktur.Pfad = value
        End Set
    End Property

    Public WriteOnly Property Filename() As String
        Set(ByVal value As String)
            Struktur.Filename = value
        End Set
    End Property

    ''' <summary>
    ''' Refreshes the display after parse state has changed; requires an assigned editor.
    ''' </summary>
    Public Sub Anzeige_Aktualisieren()
        Notify()
        pSyntaxedit.Source.FormatText()
    End Sub

    ''' <summary>
    ''' Builds the shared structure list in a fixed order: the general system entries (after the
    ''' processor is set), one hardware-family structure, then the project structure. It then
    ''' rebuilds the shared keyword tables for the processor family. Example: Pro with Pro_T12 gives
    ''' [system, Pro, project] and the T12 tables. TiCo adds no family structure, and a processor
    ''' not listed leaves the tables unchanged. The change affects every parser instance.
    ''' </summary>
    Public Shared Sub ADwinSystem(ByVal System As eAdwinSystem, ByVal Processor As classSystemStruktur.eSystem)
        Systemliste.Clear()
        classSystemStruktur.System = Processor
        Systemliste.Add(classSystemStruktur.Struktur)
        ' The family structure goes between the system and project entries. Lookups walk the list
        ' in this order, so earlier structures answer first.
        Select Case System
            Case eAdwinSystem.Gold
                Systemliste.Add(classGoldStruktur.Struktur)
            Case eAdwinSystem.L16
                Systemliste.Add(classL16Struktur.Struktur)
            Case eAdwinSystem.Karte
                Systemliste.Add(classKartenStruktur.Struktur)
            Case eAdwinSystem.GoldII
                Systemliste.Add(classGoldIIStruktur.Struktur)
            Case eAdwinSystem.GoldIII
                Systemliste.Add(classGoldIIIStruktur.Struktur)
            Case eAdwinSystem.Pro
                Systemliste.Add(classProStruktur.Struktur)
            Case eAdwinSystem.X
                Systemliste.Add(classXStruktur.Struktur)
        End Select
        Systemliste.Add(classProjectStruktur.Struktur)

        ' Several processor values share one table set: T2 with T4, T5 with T8, all T11 variants,
        ' and T121 together with every T12 variant.
        Select Case Processor
            Case classSystemStruktur.eSystem.T2, classSystemStruktur.eSystem.T4
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.Transputer_ohne_Float)

            Case classSystemStruktur.eSystem.T5, classSystemStruktur.eSystem.T8
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.Transputer_mit_Float)

            Case classSystemStruktur.eSystem.T9
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.T9)

            Case classSystemStruktur.eSystem.T10
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.T10)

            Case classSystemStruktur.eSystem.T11, classSystemStruktur.eSystem.Gold_T11, classSystemStruktur.eSystem.Pro_T11
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.T11)

            Case classSystemStruktur.eSystem.Pro_T12
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.T12)

            Case classSystemStruktur.eSystem.TiCo
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.TiCo)

            Case classSystemStruktur.eSystem.T121
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.T12)

            Case classSystemStruktur.eSystem.Gold_T12
                SyntaxTabellen.Neu_Anlegen(classHT.eProzessorTyp.T12)

        End Select
    End Sub

    ''' <summary>
    ''' Called before each member list so the project's entries are current. The shared structure is
    ''' emptied first so the host refills it rather than appending to it.
    ''' </summary>
    Private Sub Projekt_Includes_eintragen()
        classProjectStruktur.Struktur.Clear()
        RaiseEvent getProjektIncludes(classProjectStruktur.Struktur)
    End Sub

    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public Property Syntaxedit() As QWhale.Editor.SyntaxEdit
        Get
            Return pSyntaxedit
        End Get
        Set(ByVal value As QWhale.Editor.SyntaxEdit)
            pSyntaxedit = value
            ' Registers the four line styles whose ids the greying, block and error marking use,
            ' then enables custom draw and hooks Enter handling.
            If value IsNot Nothing Then
                IDBlock = pSyntaxedit.LineStyles.AddLineStyle("Block", Color.Empty, Color.LightGray, Color.Empty, -1, QWhale.Editor.LineStyleOptions.BeyondEol)
                IDInaktiv = pSyntaxedit.LineStyles.AddLineStyle("Inaktiv", Color.DimGray, Color.Empty, Color.Empty, -1, QWhale.Editor.LineStyleOptions.BeyondEol)
                IDFehler = pSyntaxedit.LineStyles.AddLineStyle("Fehler", Color.Empty, Color.LightPink, Color.Empty, -1, QWhale.Editor.LineStyleOptions.None)
                IDInline = pSyntaxedit.LineStyles.AddLineStyle("Inline", Color.DarkBlue, Color.Empty, Color.Empty, -1, QWhale.Editor.LineStyleOptions.BeyondEol)
                BenutzeCustomDraw = True
                AddHandler pSyntaxedit.KeyDown, AddressOf SyntaxEdit_KeyDown
            End If
        End Set
    End Property

    ''' <summary>
    ''' Linear scan over all line styles of the document. A row counts as inactive when it carries
    ''' the greyed or the inline style. Callers skip extra formatting, indentation, completion and
    ''' paint-time colouring on such rows.
    ''' </summary>
    Private Function Zeile_ist_Inaktiv(ByVal Index As Integer) As Boolean
        If disableIfProcessorBlockhighlighting Then Return False
        For Each LS As QWhale.Editor.TextSource.LineStyle In Syntaxedit.Source.LineStyles
            If (LS.Line = Index) And ((LS.Index = IDInaktiv) Or (LS.Index = IDInline)) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Enter reformats the whole document, not just the new row.
    ''' </summary>
    Private Sub SyntaxEdit_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If e.KeyCode = Keys.Return Then
            Syntaxedit.Selection.SmartFormatDocument()
        End If
    End Sub

    ''' <summary>
    ''' Outline, completion and syntax-error support are always on; auto indent and quick info
    ''' follow their properties.
    ''' </summary>
    Private Sub Options_Setzen()
        Options = QWhale.Syntax.SyntaxOptions.Outline Or QWhale.Syntax.SyntaxOptions.CodeCompletion Or QWhale.Syntax.SyntaxOptions.SyntaxErrors _
            Or If(_AutoIndent, QWhale.Syntax.SyntaxOptions.AutoIndent, QWhale.Syntax.SyntaxOptions.None) _
            Or If(_QuickInfoTips, QWhale.Syntax.SyntaxOptions.QuickInfoTips, QWhale.Syntax.SyntaxOptions.None)
    End Sub

    <System.ComponentModel.DefaultValue(True)> _
    Public Property QuickInfoTips() As Boolean
        Get
            Return _QuickInfoTips
        End Get
        Set(ByVal value As Boolean)
            _QuickInfoTips = value
            Options_Setzen()
        End Set
    End Property

    <System.ComponentModel.DefaultValue(True)> _
    Public Property AutoIndent() As Boolean
        Get
            Return _AutoIndent
        End Get
        Set(ByVal value As Boolean)
            _AutoIndent = value
            Options_Setzen()
        End Set
    End Property
#End Region

#Region "Lexer-Prozeduren"
    ''' <summary>
    ''' Registers styles in the order AdwinStyles lists them. The position of each AddStyle call is
    ''' the index GetLexerStyle returns, so a new style must be added at the end of both lists. The
    ''' library's built-in strings are localized to German first.
    ''' </summary>
    Protected Overrides Sub InitStyles()
        QWhale.Common.StringConsts.Localize(New System.Globalization.CultureInfo("de"))
        MyBase.AddStyle("@Spaces", Color.Empty)
        MyBase.AddStyle("Symbols", Color.Gray)
        MyBase.AddStyle("Numbers", Color.SeaGreen, System.Drawing.FontStyle.Bold, False)
        MyBase.AddStyle("Comments", Color.DimGray, System.Drawing.FontStyle.Italic, True)
        MyBase.AddStyle("Strings", Color.IndianRed, System.Drawing.FontStyle.Regular, True)
        MyBase.AddStyle("Standard Text", Color.Black)
        MyBase.AddStyle("ADbasic Sections", Color.DarkBlue, System.Drawing.FontStyle.Bold, False)
        MyBase.AddStyle("Compiler Directives", Color.DarkMagenta, System.Drawing.FontStyle.Bold, False)
        MyBase.AddStyle("Reserved Keywords", Color.Blue)
        MyBase.AddStyle("External Keywords", Color.DarkRed, System.Drawing.FontStyle.Bold, False)
        MyBase.AddStyle("Defined Names", Color.DarkOliveGreen)
        MyBase.AddStyle("Local Variables", Color.DarkRed)
        MyBase.AddStyle("Global Variables", Color.Black, System.Drawing.FontStyle.Bold, False)
        MyBase.AddStyle("Sub Names", Color.DarkRed)
        MyBase.AddStyle("Function Names", Color.DarkRed)
        MyBase.AddStyle("Tracesymbol", Color.BlueViolet, System.Drawing.FontStyle.Bold, False)
        MyBase.AddStyle("@oldReserved Keywords", Color.BlueViolet)
        MyBase.AddStyle("@ParameterinfoFett", Color.Black, System.Drawing.FontStyle.Bold, False)
        initLexer_To_Styles_Table()
    End Sub

    ''' <summary>
    ''' Copies another parser's styles index by index, so both schemes must hold the same styles in
    ''' the same order.
    ''' </summary>
    Public Sub LoadStylesFrom(ByVal Parser As AdwinParser)
        For i As Integer = 0 To Me.Scheme.Styles.Count - 1
            Me.Scheme.Styles(i).Assign(Parser.Scheme.Styles(i))
        Next
        ' Rebuilding the Standard Text colour from its ARGB value gives an equal colour without a
        ' known-colour name.
        Me.Scheme.Styles(5).ForeColor = Color.FromArgb(Me.Scheme.Styles(5).ForeColor.ToArgb)
        ' By the order in InitStyles, index 16 (old reserved words) takes the colour of index 8
        ' (reserved words).
        Me.Scheme.Styles(16).ForeColor = Color.FromArgb(Me.Scheme.Styles(8).ForeColor.ToArgb)
        ' Editor line styles follow the scheme colours: inline rows use the Standard Text colour
        ' and greyed rows the Comments colour. Each step is skipped while its id is still -1, that
        ' is, before an editor was assigned.
        For Each Style As QWhale.Syntax.Lexer.ILexStyle In Parser.Scheme.Styles
            Select Case Style.Name
                Case "Standard Text"
                    If IDInline > -1 Then
                        pSyntaxedit.LineStyles(IDInline).ForeColor = Style.ForeColor
                    End If
                Case "Comments"
                    If IDInaktiv > -1 Then
                        pSyntaxedit.LineStyles(IDInaktiv).ForeColor = Style.ForeColor
                    End If
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Maps character classes to lexer procedures. Letters, umlauts and '_' start identifiers,
    ''' digits start numbers, '#' starts directives, '"' starts strings, and the apostrophe, 'r' and
    ''' 'R' go to comments. LexKommentare hands any word other than REM back to LexReservierteWorte,
    ''' so identifiers beginning with r lex the same either way. InitializeComponent runs here to
    ''' create the image list.
    ''' </summary>
    Protected Overrides Sub InitLexer()
        MyBase.InitLexer()
        MyBase.RegisterLexerProc(stateNormal, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexSonderzeichen))
        MyBase.RegisterLexerProc(stateNormal, New Char() {" "c, ControlChars.Tab}, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexLeerzeichen))
        MyBase.RegisterLexerProc(stateNormal, "^()[].,:+-=*/<>{}".ToCharArray, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexSymbole))
        MyBase.RegisterLexerProc(stateNormal, "a"c, "z"c, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexReservierteWorte))
        MyBase.RegisterLexerProc(stateNormal, "äÄüÜöÖ".ToCharArray, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexReservierteWorte))
        MyBase.RegisterLexerProc(stateNormal, "A"c, "Z"c, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexReservierteWorte))
        MyBase.RegisterLexerProc(stateNormal, "_"c, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexReservierteWorte))
        MyBase.RegisterLexerProc(stateNormal, "#"c, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexDirektiven))
        MyBase.RegisterLexerProc(stateNormal, "0"c, "9"c, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexZahlen))
        MyBase.RegisterLexerProc(stateNormal, """"c, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexStrings))
        MyBase.RegisterLexerProc(stateNormal, New Char() {"'"c, "r"c, "R"c}, New QWhale.Syntax.Lexer.LexerProc(AddressOf LexKommentare))
        InitializeComponent()
    End Sub

    Protected Overrides Sub InitLanguage()
        Me.Scheme.FileType = "vb"
    End Sub

    Public Function LexSonderzeichen() As Integer
        currentPos += 1
        Return ADLexerToken.TraceSymbol
    End Function

    Public Function LexLeerzeichen() As Integer
        LexSpace()
        Return ADLexerToken.Leerzeichen
    End Function

    ''' <summary>
    ''' Scans from the opening quote to the next quote on the same row; both quotes belong to the
    ''' token. A string that is never closed runs to the end of the row and is reported as
    ''' NormalerText rather than String. A quote inside a string cannot be escaped.
    ''' </summary>
    Public Function LexStrings() As Integer
        Dim Zeichen As Char = source(currentPos)
        currentPos += 1
        Dim Laenge As Integer = source.Length
        While currentPos < Laenge
            If source(currentPos) = """"c Then
                currentPos += 1
                Return ADLexerToken.String
            End If
            currentPos += 1
        End While
        Return ADLexerToken.NormalerText
    End Function

    Public Sub SucheToDo(ByVal Text As String)
        Text = Text.Trim
        If Text <> "" AndAlso Text.ToUpper.IndexOf("TODO:") = 0 Then
            ToDoListe.Add(New ClassToDo(lineIndex + 1, Text))
        End If
    End Sub

    ''' <summary>
    ''' Recognises a comment body of the form &lt;#INCLUDE name&gt; (keyword in any case) and queues
    ''' name for OpenIncludes. Substring(10, Length - 11) skips the 9-character keyword, one
    ''' separator and the closing '&gt;'. Example: "&lt;#INCLUDE abc.inc&gt;" has 18 characters, and
    ''' Substring(10, 7) gives "abc.inc". A name already queued is not added twice.
    ''' </summary>
    Public Sub SucheParserIncludes(ByVal Text As String)
        Text = Text.Trim
        If Text.ToUpper.StartsWith("<#INCLUDE") AndAlso Text.EndsWith(">") Then
            ' The name is skipped when the editor sits in an FEditorFenster that is not visible.
            ' With no editor, or a different parent, the name is always taken.
            If (pSyntaxedit Is Nothing) OrElse (Not TypeOf pSyntaxedit.Parent Is FEditorFenster) OrElse DirectCast(pSyntaxedit.Parent, FEditorFenster).Visible Then
                Dim Datei As String = Text.Substring(10, Text.Length - 11)
                For Each Include As String In ArrayListIncludes
                    If Include = Datei Then Return
                Next
                ArrayListIncludes.Add(Datei)
            End If
        End If
    End Sub

    ''' <summary>
    ''' A row whose trimmed text begins with ''' adds the text after the three quotes, with its
    ''' 0-based row, to InfoTexte. A declaration on the following row then picks it up.
    ''' </summary>
    Public Sub Suche_Beschreibung(ByVal Text As String, ByVal Zeile As Integer)
        Text = Text.Trim
        If Text.IndexOf("'''") = 0 Then
            InfoTexte.ADD(If(Text.Length > 3, Text.Substring(3), ""), Zeile)
        End If
    End Sub

    Public Function LexKommentare() As Integer
        Dim Zeichen As Char = source(currentPos)
        Dim Laenge As Integer = source.Length
        If Zeichen = "'"c Then
            If Laenge > currentPos Then
                Dim Kommentar As String = source.Substring(currentPos + 1)
                SucheToDo(Kommentar)
                SucheParserIncludes(Kommentar)
            End If
            ' The description check gets the whole row, so only rows that begin with ''' count as
            ' descriptions.
            Suche_Beschreibung(source, lineIndex)
            currentPos = Laenge + 1
            Return ADLexerToken.[Rem]
        Else
            ' REM as the first word of a row comments out the rest of it, unless a ':' follows REM
            ' directly. REM later in a row ends at the next ':', so statements after it still lex.
            ' Example: in a = 1 : rem note : b = 2 the comment covers "rem note " and b = 2 is
            ' lexed normally.
            Dim Start As Integer = currentPos
            LexIdent()
            If Me.TokenString.ToLower = "rem" Then
                If source.ToLower.Trim.IndexOf("rem") = 0 Then
                    If source.IndexOf(":"c, Start + 3) <> currentPos Then
                        SucheToDo(source.Substring(currentPos))
                        currentPos = Laenge + 1
                    End If
                Else
                    Dim Pos As Integer = source.IndexOf(":"c, Start + 3)
                    If Pos > Start Then
                        currentPos = Pos
                    Else
                        currentPos = Laenge + 1
                    End If
                End If
                Return ADLexerToken.[Rem]
            Else
                ' Not REM: rewind so the whole word takes the normal identifier path.
                currentPos = Start
                Return LexReservierteWorte()
            End If
        End If
    End Function

    ''' <summary>
    ''' Identifier path. A pending include first swallows the rest of the row. Otherwise the word is
    ''' looked up in the keyword table, and only non-keywords are matched against declarations
    ''' through SucheIdentifier. That lookup is skipped when scanning is disabled or when custom
    ''' draw colours names at paint time.
    ''' </summary>
    Public Function LexReservierteWorte() As Integer
        Dim Nr As Integer
        If LexInclude.Invoke() Then Return ADLexerToken.String
        LexIdent()
        If SyntaxTabellen.ReservierteWorte.inTable(Me.TokenString, Nr) Then
            Select Case Nr
                ' import arms the include hook just like #include, so the rest of its row becomes
                ' a single String token.
                Case ADLexerToken.import
                    isIncludeZeile = Me.CurrentPosition.Y
                    LexInclude = New DelegateLexInclude(AddressOf doLexInclude)
                    Return ADLexerToken.ReserviertesWort
                ' A section keyword counts only with a ':' directly after it, and that ':' becomes
                ' part of the token. Without it the word continues down the ordinary identifier
                ' path below.
                Case ADLexerToken.ADbasicAbschnitt
                    If currentPos < source.Length AndAlso source(currentPos) = ":"c Then
                        currentPos += 1
                        Return ADLexerToken.ADbasicAbschnitt
                    End If
                ' Then and Processor change role on rows starting with '#', so they take the
                ' directive colour there.
                Case ADLexerToken.then
                    Return If(source.Trim.StartsWith("#"), ADLexerToken.CompilerDirektive, Nr)
                Case ADLexerToken.Processor
                    Return If(source.Trim.StartsWith("#"), ADLexerToken.CompilerDirektive, ADLexerToken.NormalerText)
                Case Else
                    Return Nr
            End Select
        End If
        If _DeklarationenNichtScannen Then Return ADLexerToken.NormalerText
        ' With custom draw on, declared names stay NormalerText here and are coloured later by
        ' syntaxEdit_CustomDraw.
        If Not _BenutzeCustomDraw Then
            Dim Stil As Integer = SucheIdentifier(Me.TokenString, lineIndex)
            If Stil > -1 Then Return Stil
        End If
        Return ADLexerToken.NormalerText
    End Function

    ''' <summary>
    ''' Default hook target: no include is pending.
    ''' </summary>
    Public Function doLexIncludeLeer() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Runs once, for the first token after an include keyword, and first restores the empty hook.
    ''' If the lexer is still on the keyword's row, it swallows the rest of the row up to a trailing
    ''' ' comment, stopping one position before the quote. It then returns True, so the caller
    ''' reports a String token. With AddIncludes set, the trimmed TokenString is queued; a name
    ''' whose extension starts with .TL in any case is queued with "Info" appended, e.g. lib.tl
    ''' becomes lib.tlInfo. Any exception means no include is reported.
    ''' </summary>
    Public Function doLexInclude() As Boolean
        LexInclude = New DelegateLexInclude(AddressOf doLexIncludeLeer)
        Try
            ' Whitespace after the keyword goes to LexLeerzeichen, which does not call the hook,
            ' so the first non-space token is the one that triggers it.
            If isIncludeZeile = Me.CurrentPosition.Y Then
                Dim Pos As Integer = source.IndexOf("'"c)
                If Pos > currentPos Then
                    currentPos = Pos - 1
                Else
                    currentPos = source.Length
                End If
                If AddIncludes Then
                    Dim Datei As String = Me.TokenString.Trim
                    If System.IO.Path.GetExtension(Datei).ToUpper.StartsWith(LibExtension) Then
                        ArrayListIncludes.Add(Datei & "Info")
                    Else
                        ArrayListIncludes.Add(Datei)
                    End If
                End If
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Words starting with '#' are looked up in the directive table; #include arms the include hook
    ''' for the rest of its row. Unknown directives are plain text.
    ''' </summary>
    Public Function LexDirektiven() As Integer
        Dim Nr As Integer
        If LexInclude.Invoke() Then Return ADLexerToken.String
        LexIdent()
        If SyntaxTabellen.CompilerDirektiven.inTable(Me.TokenString, Nr) Then
            If Nr = ADLexerToken.include Then
                isIncludeZeile = Me.CurrentPosition.Y
                LexInclude = New DelegateLexInclude(AddressOf doLexInclude)
            End If
            Return Nr
        Else
            Return ADLexerToken.NormalerText
        End If
    End Function

    ''' <summary>
    ''' Reads the whole word first so suffix forms are checked as a unit. A word ending in h must
    ''' have only hex digits before the h (0FFh is Zahl, 0FGh is NormalerText). A word ending in b
    ''' must have only 0 and 1 before it (1010b is Zahl, 12b is NormalerText). Other words are
    ''' re-read with the base number lexer.
    ''' </summary>
    Public Function LexZahlen() As Integer
        If LexInclude.Invoke() Then Return ADLexerToken.String
        Dim Start As Integer = currentPos
        LexIdent()
        Dim Wort As String = Me.TokenString.ToLower
        Dim Zeichen As Char
        Dim Laenge As Integer
        If Wort(Wort.Length - 1) = "h" Then
            For i As Integer = 0 To Wort.Length - 2
                Zeichen = Wort(i)
                If Not ((Zeichen >= "0" And Zeichen <= "9") Or (Zeichen >= "a" And Zeichen <= "f")) Then
                    Return ADLexerToken.NormalerText
                End If
            Next
            Return ADLexerToken.Zahl
        ElseIf Wort(Wort.Length - 1) = "b" Then
            For i As Integer = 0 To Wort.Length - 2
                Zeichen = Wort(i)
                If (Zeichen <> "0") And (Zeichen <> "1") Then
                    Return ADLexerToken.NormalerText
                End If
            Next
            Return ADLexerToken.Zahl
        Else
            ' Decimal path: a ',' inside the number makes it plain text. An E or e, an optional
            ' sign and a digit extend the token over the exponent, so 1.5e-3 is one Zahl. In 2ex
            ' there is no digit after e, so the lexer stops before the e and ex starts a new
            ' token.
            currentPos = Start
            MyBase.LexNum()
            Wort = Me.TokenString
            If Wort.IndexOf(",") >= 0 Then Return ADLexerToken.NormalerText
            Laenge = source.Length
            If currentPos < Laenge Then
                Zeichen = source(currentPos)
                If (Zeichen = "E"c) Or (Zeichen = "e"c) Then
                    Start = currentPos + 1
                    Wort &= Zeichen
                    If Start < Laenge Then
                        Zeichen = source(Start)
                        If (Zeichen = "+"c) Or (Zeichen = "-"c) Then
                            Start += 1
                        End If
                    End If
                    If Start < Laenge Then
                        Zeichen = source(Start)
                        If (Zeichen >= "0"c) And (Zeichen <= "9"c) Then
                            currentPos = Start
                            LexNum()
                            Wort = Me.TokenString
                        End If
                    End If
                End If
            End If
            Return ADLexerToken.Zahl
        End If
    End Function

    ''' <summary>
    ''' One character per token. Brackets get their own tokens because the declaration parsers track
    ''' parameter lists and array sizes by them. Two-character operators such as &lt;&gt; come out
    ''' as two Symbol tokens.
    ''' </summary>
    Public Function LexSymbole() As Integer
        If LexInclude.Invoke() Then Return ADLexerToken.String
        If currentPos >= source.Length Then Return ADLexerToken.NormalerText
        Dim Zeichen As Char = source(currentPos)
        currentPos += 1
        Select Case Zeichen
            Case "("c
                Return ADLexerToken.RundeKlammer_Auf
            Case ")"c
                Return ADLexerToken.RundeKlammer_Zu
            Case "["c
                Return ADLexerToken.EckigeKlammer_Auf
            Case "]"c
                Return ADLexerToken.EckigeKlammer_Zu
        End Select
        Return ADLexerToken.Symbol
    End Function

    ''' <summary>
    ''' Built once per process; each slot index is an ADLexerToken ordinal. For example, slots 16
    ''' (CompilerDirektive) and 26 (include) colour as directives, 22 and 23 as sub and function
    ''' names, and 44 as TraceSymbol. Slot 43 (import) and slot 50 (Processor) get no entry of their
    ''' own, because their lexer paths return other token numbers.
    ''' </summary>
    Private Sub initLexer_To_Styles_Table()
        If Stylestable Is Nothing Then
            Stylestable = New AdwinStyles(50) {}
            Stylestable(0) = AdwinStyles.ReservierteWorte
            Stylestable(1) = AdwinStyles.ReservierteWorte
            Stylestable(2) = AdwinStyles.ReservierteWorte
            Stylestable(3) = AdwinStyles.ReservierteWorte
            Stylestable(4) = AdwinStyles.ReservierteWorte
            Stylestable(5) = AdwinStyles.ReservierteWorte
            Stylestable(6) = AdwinStyles.ReservierteWorte
            Stylestable(7) = AdwinStyles.Kommentare
            Stylestable(8) = AdwinStyles.CompilerDirektive
            Stylestable(9) = AdwinStyles.Symbole
            Stylestable(10) = AdwinStyles.Symbole
            Stylestable(11) = AdwinStyles.Symbole
            Stylestable(12) = AdwinStyles.Symbole
            Stylestable(13) = AdwinStyles.Symbole
            Stylestable(14) = AdwinStyles.Leerzeichen
            Stylestable(15) = AdwinStyles.Strings
            Stylestable(16) = AdwinStyles.CompilerDirektive
            Stylestable(17) = AdwinStyles.ADbasicAbschnitte
            Stylestable(18) = AdwinStyles.GlobaleVariablen
            Stylestable(19) = AdwinStyles.Variablen
            Stylestable(20) = AdwinStyles.NormalerText
            Stylestable(21) = AdwinStyles.Zahlen
            Stylestable(22) = AdwinStyles.Subs
            Stylestable(23) = AdwinStyles.Functions
            Stylestable(24) = AdwinStyles.ExternalKeywords
            Stylestable(25) = AdwinStyles.Defines
            Stylestable(26) = AdwinStyles.CompilerDirektive
            Stylestable(27) = AdwinStyles.ReservierteWorte
            Stylestable(28) = AdwinStyles.ReservierteWorte
            Stylestable(29) = AdwinStyles.ReservierteWorte
            Stylestable(30) = AdwinStyles.ReservierteWorte
            Stylestable(31) = AdwinStyles.ReservierteWorte
            Stylestable(32) = AdwinStyles.ReservierteWorte
            Stylestable(33) = AdwinStyles.ReservierteWorte
            Stylestable(34) = AdwinStyles.ReservierteWorte
            Stylestable(35) = AdwinStyles.ReservierteWorte
            Stylestable(36) = AdwinStyles.ReservierteWorte
            Stylestable(37) = AdwinStyles.ReservierteWorte
            Stylestable(38) = AdwinStyles.ReservierteWorte
            Stylestable(39) = AdwinStyles.ReservierteWorte
            Stylestable(40) = AdwinStyles.ReservierteWorte
            Stylestable(41) = AdwinStyles.ReservierteWorte
            Stylestable(42) = AdwinStyles.ReservierteWorte
            Stylestable(44) = AdwinStyles.TraceSymbol
            Stylestable(45) = AdwinStyles.ReservierteWorte
            Stylestable(46) = AdwinStyles.ReservierteWorte
            Stylestable(47) = AdwinStyles.alteReservisrteWorte
            Stylestable(48) = AdwinStyles.ReservierteWorte
            Stylestable(49) = AdwinStyles.ReservierteWorte
        End If
    End Sub

    ''' <summary>
    ''' Maps a token to its style through Stylestable. While a QuickInfo tip is visible, lexing
    ''' plain text closes it, so typing an ordinary word dismisses the tip. Any failure, such as an
    ''' index outside the table or no editor, yields the reserved-word style.
    ''' </summary>
    Protected Overrides Function GetLexerStyle(ByVal token As Integer) As Integer
        Try
            If token = ADLexerToken.NormalerText AndAlso Syntaxedit.CodeCompletionHint.Visible AndAlso Syntaxedit.CodeCompletionHint.Provider IsNot Nothing AndAlso TypeOf Syntaxedit.CodeCompletionHint.Provider Is QWhale.Syntax.CodeCompletion.QuickInfo Then
                pSyntaxedit.CodeCompletionHint.Close(False)
            End If
            Return Stylestable(token)
        Catch ex As Exception
            Return AdwinStyles.ReservierteWorte
        End Try
    End Function

    ''' <summary>
    ''' '(' and ',' open parameter info, and ')' (set below) closes it.
    ''' </summary>
    Public Overrides Sub ResetCodeCompletionChars()
        CodeCompletionChars = "(,".ToCharArray
    End Sub

    Public Overrides Sub ResetCodeCompletionStopChars()
        CodeCompletionStopChars = ")".ToCharArray
    End Sub

    ''' <summary>
    ''' Default options; Options_Setzen replaces them whenever QuickInfoTips or AutoIndent is set.
    ''' </summary>
    Public Overrides Sub ResetOptions()
        Options = QWhale.Syntax.SyntaxOptions.Outline Or QWhale.Syntax.SyntaxOptions.AutoIndent Or QWhale.Syntax.SyntaxOptions.CodeCompletion Or QWhale.Syntax.SyntaxOptions.SyntaxErrors
    End Sub

    ''' <summary>
    ''' Auto indent is triggered by line-break characters.
    ''' </summary>
    Public Overrides Sub ResetAutoIndentChars()
        AutoIndentChars = vbCrLf.ToCharArray
    End Sub
#End Region
#End Region

#Region "Indent und Outline"
    ''' <summary>
    ''' ReparseText rebuilds the list in this order, and include handlers append to the same
    ''' instance.
    ''' </summary>
    Public IncludeStrukturListe As New System.Collections.Generic.List(Of ClassStruktur) 'Struktur, Includes, Systemstrukturen
    ''' <summary>
    ''' All four ids stay -1 until Syntaxedit is assigned.
    ''' </summary>
    Private IDBlock As Integer = -1 'Block-Marker
    Private IDFehler As Integer = -1    'Fehler-Marker
    Private IDInaktiv As Integer = -1   'Inaktiv-Marker
    Private IDInline As Integer = -1    'Inline-Marker
    ''' <summary>
    ''' When true, a section header indents the rows after it by one level; when false they stay at
    ''' 0.
    ''' </summary>
    Public IndentInitEventFinish As Boolean = True

    ''' <summary>
    ''' The only lexer state this parser registers procedures for.
    ''' </summary>
    Private Const stateNormal As Integer = 0

    ''' <summary>
    ''' Starts with the empty hook; doLexInclude describes how it is armed and reset.
    ''' </summary>
    Private LexInclude As New DelegateLexInclude(AddressOf doLexIncludeLeer)

    ''' <summary>
    ''' Per-row indent record. Level is the indent of the row itself, NextLevel the indent later
    ''' rows inherit, and Typ the construct opened or closed there. An opener and its closer are
    ''' stored at the same Level, which is how SucheTyp pairs them. #If, #Else and #Endif rows store
    ''' the directive nesting depth instead.
    ''' </summary>
    Public Class cIndentpunkte
        Public Level As Integer
        Public NextLevel As Integer
        Public Typ As eTyp

        Public Sub New(ByVal Level As Integer, ByVal NextLevel As Integer, ByVal Typ As eTyp)
            Me.Level = Level
            Me.Typ = Typ
            Me.NextLevel = NextLevel
        End Sub
        Public Enum eTyp
            Text
            [If]
            [endif]
            [else]
            selectcase
            [case]
            endselect
            [for]
            [next]
            [do]
            [until]
            [sub]
            endsub
            [function]
            endfunction
            HashIf
            HashElse
            HashEndif
            asm
            endasm
            Abschnitte
        End Enum

    End Class
    ''' <summary>
    ''' One slot per source row, reallocated by every ParseUnit. Slots for rows the parser never
    ''' reached stay Nothing.
    ''' </summary>
    Private Indents As cIndentpunkte() = Nothing

    ''' <summary>
    ''' Outline ranges gathered during ParseUnit; OutlinesAdd keeps at most one range per start row.
    ''' </summary>
    Public Outlines As New System.Collections.Generic.List(Of QWhale.Syntax.OutlineRange)
    Public SyntaxErrors As New System.Collections.Generic.List(Of QWhale.Syntax.SyntaxError)

    ''' <summary>
    ''' Re-entrancy guard for ReparseText.
    ''' </summary>
    Private rec As Boolean = False

    ''' <summary>
    ''' Rows that carry a content divider. The key is the row number and the value the eParseIndent
    ''' that caused it.
    ''' </summary>
    Private ContentDivider As New System.Collections.Hashtable
    Private LastYPos As Integer = -1
    Private isModified As Boolean = False
    Private DOSourceStateChangedIstAktiv As Boolean = False
    ''' <summary>
    ''' Smallest leading-whitespace count seen by GetcommentIndent.
    ''' </summary>
    Private Commentindent As Integer
    Private IDNr As Integer = -1

    ''' <summary>
    ''' Keeps the first value for a row. The Hashtable indexer returns Nothing for a missing key, so
    ''' a second call for the same row is ignored instead of making Add throw on a duplicate key.
    ''' </summary>
    Public Sub ContentDivider_eintragen(ByVal Index As Integer, ByVal Value As Object)
        If ContentDivider(Index) Is Nothing Then
            ContentDivider.Add(Index, Value)
        End If
    End Sub
    Public Overloads Overrides Function IsContentDivider(ByVal index As Integer) As Boolean
        Return (ContentDivider(index) IsNot Nothing)
    End Function

    ''' <summary>
    ''' Undo and Redo act on the editor's text source.
    ''' </summary>
    Public Sub Undo()
        pSyntaxedit.Source.Undo()
    End Sub
    Public Sub Redo()
        pSyntaxedit.Source.Redo()
    End Sub

    ''' <summary>
    ''' Produces colour data for the text of a collapsed outline tip. Custom draw is switched off
    ''' during the call so the lexer itself returns declaration styles, and ReparseText refreshes
    ''' those declarations first. The text is split at CR and each piece is lexed separately from
    ''' the current State. Offset advances by the piece length plus one for the CR, so positions
    ''' match S: in "ab" CR LF "cde" the pieces "ab" and LF+"cde" start at 0 and 3.
    ''' </summary>
    Public Sub FormatOutlineHint(ByVal S As String, ByRef ColorData() As Short)
        Dim Lines() As String = S.Split(New Char() {ChrW(13)})

        Dim BenutzeCustomDraw As Boolean = _BenutzeCustomDraw
        _BenutzeCustomDraw = False
        Me.ReparseText()

        ' One colour slot per character of S, CR separators included.
        ReDim ColorData(S.Length - 1)
        Dim Offset As Integer = 0
        For Each Zeile As String In Lines
            Dim Len As Integer = Zeile.Length
            Dim ColorDa(Len - 1) As Short
            Me.ParseText(State, 0, Zeile, ColorDa)
            ' BlockCopy counts bytes, hence the factor 2 for Short elements.
            System.Buffer.BlockCopy(ColorDa, 0, ColorData, Offset * 2, Len * 2)
            Offset += Len + 1
        Next
        _BenutzeCustomDraw = BenutzeCustomDraw
    End Sub

    ''' <summary>
    ''' Steps through Indents from the row after (or before) Start in direction Richtung and returns
    ''' the first row with the given type at the target level, or -1. The target level is Start's
    ''' own Level plus LevelOffset, unless AbschnittLevel (0 or more) fixes it. Empty slots are
    ''' skipped. Because openers and closers share a level, nested pairs are passed over: an If at
    ''' level 1 finds its EndIf at level 1 beyond an inner pair at level 2.
    ''' </summary>
    Public Function SucheTyp(ByVal Typ As cIndentpunkte.eTyp, ByVal Start As Integer, ByVal Richtung As Integer, Optional ByVal AbschnittLevel As Integer = -1, Optional ByVal LevelOffset As Integer = 0) As Integer
        If Start = -1 Then Return -1
        Dim Level As Integer = (If(AbschnittLevel > -1, AbschnittLevel, Indents(Start).Level)) + LevelOffset
        Dim i As Integer = Start

        i += Richtung
        Do While (i >= 0 And i < Indents.Length)
            If Indents(i) IsNot Nothing Then
                If (Indents(i).Typ = Typ) And (Indents(i).Level = Level) Then
                    Return i
                End If
            End If
            i += Richtung
        Loop
        Return -1

    End Function

    ''' <summary>
    ''' Finds the block around row Zeile from its Indents record. Openers search forward for their
    ''' closer, and closers or middle parts search backward for their opener, so
    ''' ersteZeile..letzteZeile spans the construct. Returns True only for a block of at least two
    ''' rows. CaseSuchen forces the Case branch, which End Select uses for the last arm.
    ''' </summary>
    Public Function CodeBlock(ByVal Zeile As Integer, ByRef ersteZeile As Integer, ByRef letzteZeile As Integer, Optional ByVal Error_setzen As Boolean = False, Optional ByRef SyntaxError As QWhale.Syntax.SyntaxError = Nothing, Optional ByVal CaseSuchen As Boolean = False) As Boolean

        If Indents Is Nothing Then Return False
        ersteZeile = Zeile
        letzteZeile = Zeile
        If (Zeile >= 0 And Zeile < Indents.Length) Then
            If Indents(Zeile) Is Nothing Then Return False
            Select Case If(CaseSuchen, cIndentpunkte.eTyp.case, Indents(Zeile).Typ)
                Case cIndentpunkte.eTyp.Text
                    Return False
                Case cIndentpunkte.eTyp.HashIf
                    ' A #If without a #Else gives -1 - 1 = -2 here, so no block is reported; the
                    ' #Endif row covers that case.
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.HashElse, Zeile, 1, , 0) - 1
                Case cIndentpunkte.eTyp.HashElse
                    letzteZeile = Zeile - 1
                    Dim fertig As Boolean = False
                    ' The search is repeated above a #If whose row already begins an outline,
                    ' because OutlinesAdd keeps only the first range per start row.
                    Do
                        ersteZeile = SucheTyp(cIndentpunkte.eTyp.HashIf, Zeile, -1, , 0)
                        fertig = True
                        If ersteZeile > -1 AndAlso Outline_benutzt(ersteZeile) Then
                            Zeile = ersteZeile - 1
                            fertig = False
                        End If
                    Loop Until fertig

                Case cIndentpunkte.eTyp.HashEndif
                    Dim fertig As Boolean = False
                    letzteZeile = Zeile
                    Do
                        ' The last branch opens at the closer of the two, the preceding #If or the
                        ' preceding #Else, hence the Max.
                        Dim z1 As Integer = SucheTyp(cIndentpunkte.eTyp.HashIf, Zeile, -1, , 0)
                        Dim z2 As Integer = SucheTyp(cIndentpunkte.eTyp.HashElse, Zeile, -1, , 0)
                        ersteZeile = Math.Max(z1, z2)
                        fertig = True
                        If ersteZeile > -1 AndAlso Outline_benutzt(ersteZeile) Then
                            Zeile = ersteZeile - 1
                            fertig = False
                        End If
                    Loop Until fertig

                Case cIndentpunkte.eTyp.asm
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.endasm, Zeile, 1, , 0)
                Case cIndentpunkte.eTyp.endasm
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.asm, Zeile, -1, , 0)

                Case cIndentpunkte.eTyp.If
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.[endif], Zeile, 1, , 0)
                ' Else searches both ways, so its block spans the whole If ... EndIf.
                Case cIndentpunkte.eTyp.else
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.If, Zeile, -1, , 0)
                    If ersteZeile < 0 Then Return False
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.[endif], Zeile, 1, , 0)
                Case cIndentpunkte.eTyp.[endif]
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.If, Zeile, -1, , 0)

                Case cIndentpunkte.eTyp.selectcase
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.endselect, Zeile, 1, , 0)
                ' Example: Select at level 0 on row 5, Case rows 6 and 8 at level 1, bodies on
                ' rows 7 and 9 at level 2, End Select on row 10. The Case on row 8 gives 6..7, the
                ' arm it ends. With CaseSuchen, starting from row 9, the search level is 2 - 1 = 1
                ' and the result is 8..9.
                Case cIndentpunkte.eTyp.case
                    If CaseSuchen Then
                        ersteZeile = SucheTyp(cIndentpunkte.eTyp.case, Zeile, -1, , -1)
                    Else
                        ersteZeile = SucheTyp(cIndentpunkte.eTyp.case, Zeile, -1, , 0)
                        letzteZeile -= 1
                    End If
                Case cIndentpunkte.eTyp.endselect
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.selectcase, Zeile, -1, , 0)

                Case cIndentpunkte.eTyp.for
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.next, Zeile, 1, , 0)
                Case cIndentpunkte.eTyp.next
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.for, Zeile, -1, , 0)

                Case cIndentpunkte.eTyp.do
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.until, Zeile, 1, , 0)
                Case cIndentpunkte.eTyp.until
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.do, Zeile, -1, , 0)

                Case cIndentpunkte.eTyp.sub
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.endsub, Zeile, 1, , 0)
                Case cIndentpunkte.eTyp.endsub
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.sub, Zeile, -1, , 0)

                Case cIndentpunkte.eTyp.function
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.endfunction, Zeile, 1, , 0)
                Case cIndentpunkte.eTyp.endfunction
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.function, Zeile, -1, , 0)

                ' A section runs to the row before the next section header. The last section gets
                ' -2 here and takes its outline from Abschnit_outline instead.
                Case cIndentpunkte.eTyp.Abschnitte
                    letzteZeile = SucheTyp(cIndentpunkte.eTyp.Abschnitte, Zeile, 1, , 0) - 1
                Case Else
                    Return False
            End Select
            Return (ersteZeile > -1) And (letzteZeile > -1) And (ersteZeile < letzteZeile)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' The indent of a row comes from the last parse. Greyed and inline rows return -1 instead of
    ''' an indent. A row beyond the table, or without a record, takes the NextLevel of the nearest
    ''' earlier record; e.g. row 120 in a 100-row table looks from row 99 downward.
    ''' </summary>
    Public Overloads Overrides Function GetSmartIndent(ByVal index As Integer, ByVal autoIndent As Boolean) As Integer

        Try
            If Zeile_ist_Inaktiv(index) Then
                Return -1
            End If
            If Indents Is Nothing Then Return 0
            Dim length As Integer = Indents.GetLength(0)
            If (index >= length OrElse Indents(index) Is Nothing) Then
                For i As Integer = Math.Min(index, length) - 1 To 0 Step -1
                    If Indents(i) IsNot Nothing Then
                        Return Indents(i).NextLevel
                    End If
                Next
                Return 0
            End If
            ' When the row count no longer matches the parsed table because the text was edited
            ' since, an empty row takes the previous row's NextLevel. A new line right after an
            ' opener is therefore indented one level deeper.
            If (Strings.Count <> Indents.GetLength(0)) AndAlso
            ((Strings(index) = "") And
            (index > 0)) Then
                Return Indents(index - 1).NextLevel
            End If
            With Indents(index)
                Dim l As Integer = .Level
                Select Case .Typ
                    ' Directive rows always go to column 0.
                    Case cIndentpunkte.eTyp.HashElse, cIndentpunkte.eTyp.HashIf, cIndentpunkte.eTyp.HashEndif
                        l = 0
                End Select
                Return l
            End With
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Updates a row's record in place or creates it. A write outside the table is swallowed by the
    ''' Catch, so such a row simply gets no record.
    ''' </summary>
    Public Sub Indent_Eintragen(ByVal Nr As Integer, ByVal Level As Integer, ByVal Nextlevel As Integer, ByVal Typ As cIndentpunkte.eTyp)
        Try
            If Indents(Nr) IsNot Nothing Then
                Indents(Nr).Level = Level
                Indents(Nr).Typ = Typ
                Indents(Nr).NextLevel = Nextlevel
            Else
                Indents(Nr) = New cIndentpunkte(Level, Nextlevel, Typ)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Function Outline_benutzt(ByVal Y As Integer) As Boolean
        For Each OLR As QWhale.Syntax.OutlineRange In Outlines
            If OLR.StartPoint.Y = Y Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The first range per start row wins, and later ranges starting on the same row are dropped.
    ''' CodeBlock's #Else/#Endif search checks this through Outline_benutzt.
    ''' </summary>
    Private Sub OutlinesAdd(ByVal OLR As QWhale.Syntax.OutlineRange)
        For Each vorhanden As QWhale.Syntax.OutlineRange In Outlines
            If vorhanden.StartPoint.Y = OLR.StartPoint.Y Then Return
        Next
        Outlines.Add(OLR)
    End Sub

    ''' <summary>
    ''' Hands the ranges gathered by ParseUnit to the editor; nothing is recomputed here.
    ''' </summary>
    Public Overrides Function Outline(ByVal ranges As IList(Of QWhale.Common.IRange)) As Integer
        ranges.Clear()
        For Each OLR As QWhale.Syntax.OutlineRange In Outlines
            ranges.Add(OLR)
        Next
        Return ranges.Count
    End Function

    Private Function IsComment(ByVal tok As Integer) As Boolean
        Return tok = 201
    End Function

    Private Function ParseComment() As Boolean
        While IsComment(Me.Token)
            Me.NextToken()
        End While
        Return True
    End Function

    ''' <summary>
    ''' Thin wrapper over NextToken used by all the parsing loops.
    ''' </summary>
    Private Function MoveNext() As Integer
        Return Me.NextToken()
    End Function

    ''' <summary>
    ''' Besides the base tokenizer reset, it forgets queued includes and stored declarations, so
    ''' ReparseText starts from an empty structure.
    ''' </summary>
    Public Overrides Sub Reset()
        MyBase.Reset()
        ArrayListIncludes.Clear()
        ResetSrukturInfo()
    End Sub

    ''' <summary>
    ''' Records the indent entry for one control keyword on row Y and updates the running Indent.
    ''' The Finally block always skips the rest of row Y, so ParseUnit resumes on the next row. Move
    ''' advances past the keyword first. Callers pass False when the keyword is still the current
    ''' token, or when a declaration parser has already moved past the row.
    ''' </summary>
    Private Sub ParseIndent(ByVal Typ As eParseIndent, ByRef Indent As Integer, ByVal Y As Integer, Optional ByVal Move As Boolean = True)
        Try
            If Move Then MoveNext()
            Select Case Typ
                ' Only a block If indents: after Then, nothing but spaces or a comment may follow
                ' on the row. "If a > 1 Then b = 2" records nothing, while "If a > 1 Then ' note"
                ' indents the rows that follow. A row without Then records nothing either.
                Case eParseIndent.If
                    Do Until Eof
                        If Me.CurrentPosition.Y <> Y Then Return
                        Select Case Me.Token
                            Case ADLexerToken.then
                                Do Until Eof
                                    MoveNext()
                                    If Eof OrElse (Me.CurrentPosition.Y <> Y) Then Exit Do
                                    If (Me.Token <> ADLexerToken.Leerzeichen) AndAlso (Me.Token <> ADLexerToken.[Rem]) Then Return
                                Loop
                                Indent_Eintragen(Y, Indent, Indent + 1, cIndentpunkte.eTyp.If)
                                Indent += 1
                                Return
                        End Select
                        MoveNext()
                    Loop

                Case eParseIndent.inline
                    Indent_Eintragen(Y, Indent, Indent + 1, cIndentpunkte.eTyp.asm)
                    Indent += 1

                Case eParseIndent.inline_end
                    Indent -= 1
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.endasm)

                ' Else sits one level out, at its If's level, while the rows after it keep the
                ' inner level.
                Case eParseIndent.Else
                    Indent_Eintragen(Y, Indent - 1, Indent, cIndentpunkte.eTyp.else)

                Case eParseIndent.[Endif]
                    Indent -= 1
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.[endif])

                ' Select indents by two, so Case rows sit one level in and their bodies two levels
                ' in; End Select removes both levels.
                Case eParseIndent.Select
                    Indent_Eintragen(Y, Indent, Indent + 2, cIndentpunkte.eTyp.selectcase)
                    Indent += 2
                Case eParseIndent.Case
                    Indent_Eintragen(Y, Indent - 1, Indent, cIndentpunkte.eTyp.case)
                Case eParseIndent.Endselect
                    Indent -= 2
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.endselect)

                Case eParseIndent.For
                    Indent_Eintragen(Y, Indent, Indent + 1, cIndentpunkte.eTyp.for)
                    Indent += 1
                Case eParseIndent.Next
                    Indent -= 1
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.next)

                Case eParseIndent.Do
                    Indent_Eintragen(Y, Indent, Indent + 1, cIndentpunkte.eTyp.do)
                    Indent += 1
                Case eParseIndent.Until
                    Indent -= 1
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.until)

                ' A section header resets the indentation to absolute values instead of counting
                ' from the current one, and marks a divider on the row above it.
                Case eParseIndent.Abschnitte
                    If IndentInitEventFinish Then
                        Indent = 1
                        Indent_Eintragen(Y, 0, Indent, cIndentpunkte.eTyp.Abschnitte)
                    Else
                        Indent_Eintragen(Y, 0, 0, cIndentpunkte.eTyp.Abschnitte)
                    End If
                    ContentDivider_eintragen(Y - 1, Typ)

                ' Sub and Function also set absolute levels (1, and 0 at the end), so an
                ' unbalanced block inside one routine does not shift the next routine. The divider
                ' goes on the End row.
                Case eParseIndent.Sub
                    Indent_Eintragen(Y, 0, 1, cIndentpunkte.eTyp.sub)
                    Indent = 1
                Case eParseIndent.Endsub
                    Indent = 0
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.endsub)
                    ContentDivider_eintragen(Y, Typ)
                Case eParseIndent.Function
                    Indent_Eintragen(Y, 0, 1, cIndentpunkte.eTyp.function)
                    Indent = 1
                Case eParseIndent.Endfunction
                    Indent = 0
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.endfunction)
                    ContentDivider_eintragen(Y, Typ)
            End Select
        Finally
            Do Until Eof
                If CurrentPosition.Y <> Y Then Exit Do
                MoveNext()
            Loop
        End Try
    End Sub

    ''' <summary>
    ''' Turns the block CodeBlock finds at Line into an outline range from the end of its first row
    ''' to the end of its last, so the header text stays visible when the range is collapsed.
    ''' </summary>
    Private Sub Setze_Controlstruktur_outline(ByVal Line As Integer, Optional ByVal CaseSuchen As Boolean = False)
        Dim U As Integer, o As Integer
        Dim S As QWhale.Syntax.SyntaxError = Nothing
        If (CodeBlock(Line, U, o, True, S, CaseSuchen)) Then
            ' The outline takes the opener's Level as its level.
            If (Indents(U) IsNot Nothing) Then
                OutlinesAdd(New QWhale.Syntax.OutlineRange(New Point(Strings(U).Length, U), New Point(Strings(o).Length, o), Indents(U).Level, "..."))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Outlines each stretch between section headers. The first range runs from row 0 to the row
    ''' before the first header after row 0, each later range to the row before the next header, and
    ''' the last to the final row. Example: headers on rows 3, 20 and 50 in 80 rows give 0–2, 3–19,
    ''' 20–49 and 50–79. With no header after row 0, no range is made.
    ''' </summary>
    Private Sub Abschnit_outline()
        Dim ende As Integer = 0
        Dim i As Integer = 0
        Dim Max As Integer = Strings.Count - 1
        While (i <> -1) And (ende <> Max)
            ende = SucheTyp(cIndentpunkte.eTyp.Abschnitte, i, 1, 0, 0) - 1
            If ende < 0 Then
                If i = 0 Then Exit While
                ende = Max
            End If
            OutlinesAdd(New QWhale.Syntax.OutlineRange(New Point(Strings(i).Length, i), New Point(Strings(ende).Length, ende), 0, "..."))
            i = ende + 1
        End While

    End Sub

    ''' <summary>
    ''' Single pass over all tokens; the tokenizer must already stand on the first token, which
    ''' ReparseText arranges through Reset and MoveNext. Every branch consumes at least one token
    ''' and most consume the rest of the row, so the loop moves forward row by row. The pass clears
    ''' outlines, errors and dividers, reallocates Indents, and returns True in every case.
    ''' </summary>
    Private Function ParseUnit() As Boolean
        REGION_Outline_von_Y = -1
        Outlines.Clear()
        SyntaxErrors.Clear()
        Me.ContentDivider.Clear()

        Dim ZeilenAnzahl As Integer = Strings.Count
        Dim Indent As Integer = 0
        Dim inlineBereich As Boolean = False
        Dim oldPosY As Integer = -1

        ' ReDim without Preserve drops the previous table, so records from the last pass cannot
        ' leak into this one.
        ReDim Indents(ZeilenAnzahl - 1)

        ' Shared flag. Rows reached while it is false are greyed, and this pass sets it back to
        ' True here and after each directive row.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        AddIncludes = True ' wird benötigt, um festzustellen, welcher Prozessor benutzt werden soll

        'smartformat Flag wieder abschalten.
        SmartFormatOFF = False

        Dim InLine As Boolean = False
        Dim UnterDruckung As Boolean = False
        Dim inline_end_gefunden As Boolean = False

        Dim ifDefs As New Stack(Of String)
        Dim IfZ As Integer = 0
        Dim F As Boolean = True

        ' A document whose first token is a comment beginning 'ADBASIC-SYSTEM-FILE marks itself as
        ' a system include. Lookups then treat its entries like system declarations.
        If Me.Token = ADLexerToken.[Rem] Then
            If Me.TokenString.IndexOf("'ADBASIC-SYSTEM-FILE") = 0 Then
                Struktur.isSystemInclude = True
                Struktur.SystemIncludeText = Me.TokenString
            End If
        End If

        Do While (Not Eof)
            ' On reaching a new row, every row stepped over, blank rows included, gets a Text
            ' record at the current indent; a keyword on that row overwrites it later. The row
            ' just finished gets its line style from the flags set while it was parsed, hence
            ' oldPosY - 1.
            If (oldPosY <> Me.CurrentPosition.Y) Then
                Do While (oldPosY <> Me.CurrentPosition.Y)
                    oldPosY += 1
                    Indent_Eintragen(oldPosY, Indent, Indent, cIndentpunkte.eTyp.Text)
                    ' Greying rules, in order: a row not meant for this processor is greyed,
                    ' except when greying is disabled, on an active #If row (InLine), or when
                    ' HashIfGraying is off.
                    If Not ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor Then UnterDruckung = True

                    If disableIfProcessorBlockhighlighting Then UnterDruckung = False

                    If InLine Then UnterDruckung = False

                    If Not HashIfGraying Then UnterDruckung = False

                    If UnterDruckung Then
                        Me.Syntaxedit.Source.LineStyles.SetLineStyle(oldPosY - 1, IDInaktiv)
                    Else
                        Me.Syntaxedit.Source.LineStyles.RemoveLineStyle(oldPosY - 1)
                    End If
                    ' Rows inside an inline block take the inline style instead.
                    If inline_end_gefunden Then
                        Me.Syntaxedit.Source.LineStyles.SetLineStyle(oldPosY - 1, IDInline)
                    ElseIf Not UnterDruckung Then
                        Me.Syntaxedit.Source.LineStyles.RemoveLineStyle(oldPosY - 1)
                    End If

                Loop
            End If

            ' Between inline and inline_end every token is skipped one by one; those rows are only
            ' styled.
            If inlineBereich Then ' bis inline_end überspringen
                inline_end_gefunden = True
                If Token <> ADLexerToken.inline_end Then
                    MoveNext()
                    Continue Do
                End If

            End If
            ' Both flags are reset before each token is handled. A directive row sets InLine and
            ' its handler consumes the row, so the value is still set when the row change styles
            ' that row.
            InLine = False
            UnterDruckung = False

            Select Case Me.Token
                Case ADLexerToken.inline
                    ' inline and inline_end are still the current tokens, hence Move = False.
                    ParseIndent(eParseIndent.inline, Indent, oldPosY, False)
                    inlineBereich = True

                Case ADLexerToken.inline_end
                    ParseIndent(eParseIndent.inline_end, Indent, oldPosY, False)
                    inline_end_gefunden = False
                    inlineBereich = False
                    ' The inline block gets an outline from its asm record to the endasm row.
                    Setze_Controlstruktur_outline(oldPosY)

                ' Dim rows are consumed up to the row end. Label stops after the name, and this
                ' loop handles whatever tokens remain on the row.
                Case ADLexerToken.Dim : ParseDimDeclaration()
                Case ADLexerToken.Label : ParseLabelDeclaration()
                ' Declaration keywords count only at the start of the row; anywhere else the token
                ' is skipped. The same rule applies to the End and Function cases below.
                Case ADLexerToken.Lib_Sub
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseLibSubDeclaration()
                        ParseIndent(eParseIndent.Sub, Indent, oldPosY, False)
                    Else
                        MoveNext()
                    End If
                Case ADLexerToken.Sub
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseSubDeclaration()
                        ParseIndent(eParseIndent.Sub, Indent, oldPosY, False)
                    Else
                        MoveNext()
                    End If
                Case ADLexerToken.Lib_Endsub, ADLexerToken.Endsub
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseEndSubFunctionDeclaration()
                        ParseIndent(eParseIndent.Endsub, Indent, oldPosY, False)
                    Else : MoveNext()
                    End If
                Case ADLexerToken.Lib_Endfunction, ADLexerToken.Endfunction
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseEndSubFunctionDeclaration()
                        ParseIndent(eParseIndent.Endfunction, Indent, oldPosY, False)
                    Else : MoveNext()
                    End If
                Case ADLexerToken.Function
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseFunctionDeclaration()
                        ParseIndent(eParseIndent.Function, Indent, oldPosY, False)
                    Else : MoveNext()
                    End If
                Case ADLexerToken.Lib_Function
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseLibFunctionDeclaration()
                        ParseIndent(eParseIndent.Function, Indent, oldPosY, False)
                    Else : MoveNext()
                    End If
                ' #Define/#Const and #include rows are consumed by their parsers.
                Case ADLexerToken.define : ParseDefineDeclaration()
                Case ADLexerToken.include : ParseIncludeDeclaration()
                Case ADLexerToken.CompilerDirektive
                    Select Case TokenString.ToUpper
                        ' IfZ is the Level stored for #If, #Else and #Endif rows, so CodeBlock
                        ' pairs them by nesting depth. A processor condition pushes "P" onto
                        ' ifDefs so the matching #Else and #Endif update DefineProzessorStack; any
                        ' other condition pushes an empty marker.
                        Case "#IF"

                            If ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor Then
                                IfZ += 1
                                Indent_Eintragen(oldPosY, IfZ, 0, cIndentpunkte.eTyp.HashIf)
                                If ParseCompilerDirectiveIf() Then
                                    ifDefs.Push("P")
                                    ' ParseCompilerDirectiveIf has already moved to the next row,
                                    ' so Y - 1 is the #If row, which stays ungreyed.
                                    Me.Syntaxedit.Source.LineStyles.RemoveLineStyle(Me.CurrentPosition.Y - 1)
                                    InLine = True
                                Else
                                    ifDefs.Push("")
                                End If
                                Setze_Controlstruktur_outline(oldPosY)
                            Else
                                ifDefs.Push("")
                                ' While the shared flag is false, the #If is not counted in IfZ
                                ' and gets no record.
                                ParseBisNaechsteZeile()
                            End If
                        ' The #Else of a processor #If replaces the stack top with the other
                        ' processors; any other #Else only skips its row.
                        Case "#ELSE"
                            If (ifDefs.Count > 0) AndAlso (ifDefs.Peek = "P") Then
                                If ParseCompilerDirectiveElse() Then
                                    InLine = True
                                End If
                                Indent_Eintragen(oldPosY, IfZ, 0, cIndentpunkte.eTyp.HashElse)
                                Setze_Controlstruktur_outline(oldPosY)

                            Else
                                ParseBisNaechsteZeile()
                                If ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor Then
                                    Indent_Eintragen(oldPosY, IfZ, 0, cIndentpunkte.eTyp.HashElse)
                                    Setze_Controlstruktur_outline(oldPosY)
                                End If
                            End If
                        ' #Endif pops ifDefs, and for a processor #If also DefineProzessorStack.
                        ' IfZ drops by one while the shared flag is set.
                        Case "#ENDIF"
                            If (ifDefs.Count > 0) AndAlso (ifDefs.Peek = "P") Then
                                Indent_Eintragen(oldPosY, IfZ, 0, cIndentpunkte.eTyp.HashEndif)
                                ParseCompilerDirectiveEndif()
                                Setze_Controlstruktur_outline(oldPosY)
                            Else
                                ParseBisNaechsteZeile()
                            End If
                            If (ifDefs.Count > 0) Then ifDefs.Pop()
                            If ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor Then
                                Indent_Eintragen(oldPosY, IfZ, 0, cIndentpunkte.eTyp.HashEndif)
                                Setze_Controlstruktur_outline(oldPosY)
                                IfZ -= 1
                            End If
                        Case Else
                            MoveNext()
                    End Select
                    ' After any directive row the shared flag is reset and AddIncludes follows it,
                    ' so include recording is on again.
                    ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
                    AddIncludes = ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor

                Case ADLexerToken.If : ParseIndent(eParseIndent.If, Indent, oldPosY)
                Case ADLexerToken.Else : ParseIndent(eParseIndent.Else, Indent, oldPosY)
                Case ADLexerToken.[Endif] : ParseIndent(eParseIndent.[Endif], Indent, oldPosY) : Setze_Controlstruktur_outline(oldPosY)

                Case ADLexerToken.Selectcase : ParseIndent(eParseIndent.Select, Indent, oldPosY)
                ' A Case row closes the outline of the previous arm. End Select first outlines the
                ' last arm, starting from the row before it, then the whole Select.
                Case ADLexerToken.Case, ADLexerToken.CCase, ADLexerToken.CaseElse : ParseIndent(eParseIndent.Case, Indent, oldPosY) : Setze_Controlstruktur_outline(oldPosY)
                Case ADLexerToken.Endselect : ParseIndent(eParseIndent.Endselect, Indent, oldPosY) : Setze_Controlstruktur_outline(oldPosY - 1, True) : Setze_Controlstruktur_outline(oldPosY)

                Case ADLexerToken.For : ParseIndent(eParseIndent.For, Indent, oldPosY)
                Case ADLexerToken.Next : ParseIndent(eParseIndent.Next, Indent, oldPosY) : Setze_Controlstruktur_outline(oldPosY)

                Case ADLexerToken.Do : ParseIndent(eParseIndent.Do, Indent, oldPosY)
                Case ADLexerToken.Until : ParseIndent(eParseIndent.Until, Indent, oldPosY) : Setze_Controlstruktur_outline(oldPosY)

                Case ADLexerToken.ReserviertesWort : MoveNext()
                Case ADLexerToken.ADbasicAbschnitt
                    ' Section headers, like declarations, count only at the start of the row.
                    If Me.source.Trim.StartsWith(Me.TokenString) Then
                        ParseIndent(eParseIndent.Abschnitte, Indent, oldPosY)
                    Else : MoveNext()
                    End If
                ' Comment tokens also carry editor options: region markers, ''' description rows
                ' and the smart-format switch.
                Case ADLexerToken.[Rem]
                    REGION_Outline_DESCRIPTION_Suchen()
                    SmartFormatOption_suchen()
                    MoveNext()
                Case ADLexerToken.TraceSymbol : MoveNext()
                Case Else : MoveNext()
            End Select

        Loop
        ' Section outlines are added last, so a range that already starts on the same row (for
        ' example a Sub on row 0) takes precedence over the section range.
        Abschnit_outline()

        Return F
    End Function

    ''' <summary>
    ''' Highlights the block around a row with the block style, after clearing any earlier
    ''' highlight.
    ''' </summary>
    Public Sub Mark_Controlblock(ByVal ZeilenNr As Integer)
        Unmark_ControlBlock()
        Dim AbschnittIndent As Boolean = False
        Dim ersteZeile As Integer, letzteZeile As Integer
        Dim S As QWhale.Syntax.SyntaxError = Nothing

        ' CaseSuchen is False, so a Case row highlights the arm that ends just above it.
        If CodeBlock(ZeilenNr, ersteZeile, letzteZeile, AbschnittIndent, S, False) Then
            For Z As Integer = ersteZeile To letzteZeile

                Me.Syntaxedit.Source.LineStyles.SetLineStyle(Z, IDBlock)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Turns the block style off on every row that carries it. ToggleLineStyle is safe to use
    ''' because only rows already carrying the style reach it.
    ''' </summary>
    Public Sub Unmark_ControlBlock()
        For I As Integer = 0 To Syntaxedit.Lines.Count - 1
            Dim A As New List(Of QWhale.Editor.TextSource.ILineStyle)
            Syntaxedit.Source.LineStyles.GetLineStyles(I, A)
            If A.Count > 0 Then
                For Each B As QWhale.Editor.TextSource.ILineStyle In A
                    If B.Index = IDBlock Then
                        Syntaxedit.Source.LineStyles.ToggleLineStyle(I, IDBlock)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the text unchanged and lowers Commentindent to its leading-whitespace count, e.g. "
    ''' x" gives 3. Empty strings are ignored.
    ''' </summary>
    Private Function GetcommentIndent(ByVal s As String) As String
        If s.Length = 0 Then Return s
        Dim i As Integer = s.Length - s.TrimStart().Length
        Commentindent = Math.Min(Commentindent, i)
        Return s
    End Function

    ''' <summary>
    ''' Single-line comment prefix reported to the editor.
    ''' </summary>
    Public Overloads Overrides Function GetSingleLineComment() As String
        Return "'"
    End Function
    ''' <summary>
    ''' Comments out the selection through the editor, then reformats the document.
    ''' </summary>
    Public Sub Comment_Block(ByVal TS As QWhale.Editor.TextSource.TextSource)

        Me.Syntaxedit.Selection.CommentSelection()
        Me.Syntaxedit.Selection.SmartFormatDocument()
    End Sub

    ''' <summary>
    ''' Wraps the selected rows in '&lt;Region&gt; "description" and '&lt;Endregion&gt; comment
    ''' lines, which ParseUnit turns into a collapsible range. The selection is first widened to
    ''' column 0 of its top row while keeping its right edge. Bookmarks inside the selection are set
    ''' again one row lower, because one line is inserted above them. An empty description or Cancel
    ''' leaves the text unchanged, but the selection stays widened.
    ''' </summary>
    Public Sub Region_Block(ByVal TS As QWhale.Editor.TextSource.ITextSource)

        If Syntaxedit.Selection.SelectedText <> "" Then
            Dim lbookmarks As New List(Of Integer)

            Dim TOP As Integer = Syntaxedit.Selection.SelectionRect.Top
            Dim bottom As Integer = Syntaxedit.Selection.SelectionRect.Bottom
            For Each bm As QWhale.Editor.TextSource.BookMark In TS.BookMarks
                If bm.Position.Y >= TOP And bm.Position.Y <= bottom Then
                    lbookmarks.Add(bm.Line)
                End If

            Next

            Dim Auswahl As Rectangle = Syntaxedit.Selection.SelectionRect
            Syntaxedit.Selection.SelectionRect = New Rectangle(0, Auswahl.Top, Auswahl.Right, Auswahl.Height)
            Dim region As New System.Text.StringBuilder
            Dim Text As String = InputBox("Region description:")
            If Text <> "" Then
                region.Append("'<Region> """)
                region.Append(Text)
                region.Append("""")
                region.Append(Syntaxedit.Source.LineTerminator)
                ' A selection of whole lines ends with the line break before the next line; the end
                ' line then goes before that line instead of into it.
                Dim Block As String = Syntaxedit.Selection.SelectedText
                Dim GanzeZeilen As Boolean = Block.EndsWith(Syntaxedit.Source.LineTerminator)
                If GanzeZeilen Then Block = Block.Substring(0, Block.Length - Syntaxedit.Source.LineTerminator.Length)
                region.Append(Block)
                region.Append(Syntaxedit.Source.LineTerminator)
                region.Append("'<Endregion>")
                If GanzeZeilen Then region.Append(Syntaxedit.Source.LineTerminator)

                Syntaxedit.Selection.SelectedText = region.ToString
                For Each l As Integer In lbookmarks
                    TS.BookMarks.SetBookMark(New QWhale.Editor.TextSource.BookMark(l + 1, 0, Integer.MaxValue))

                Next

                Syntaxedit.Selection.SmartFormatDocument()
            End If
        End If

    End Sub
    Public Sub UnComment_Block(ByVal TS As QWhale.Editor.TextSource.ITextSource)

        Me.Syntaxedit.Selection.UncommentSelection()
        Me.Syntaxedit.Selection.SmartFormatDocument()
    End Sub

    ''' <summary>
    ''' Line is 1-based, so the error style goes on row Line - 1.
    ''' </summary>
    Public Sub Mark_Error(ByVal Line As Integer)
        Me.Syntaxedit.Source.LineStyles.SetLineStyle(Line - 1, IDFehler)
    End Sub

    ''' <summary>
    ''' Removes the error style from every row that carries it.
    ''' </summary>
    Public Sub Unmark_Errors()
        For I As Integer = 0 To Syntaxedit.Lines.Count - 1
            Dim A As New List(Of QWhale.Editor.TextSource.ILineStyle)
            Syntaxedit.Source.LineStyles.GetLineStyles(I, A)
            If A.Count > 0 Then
                For Each B As QWhale.Editor.TextSource.LineStyle In A
                    If B.Index = IDFehler Then
                        Syntaxedit.Source.LineStyles.ToggleLineStyle(I, IDFehler)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Clears every line style, greyed and inline rows included; those come back at the next parse.
    ''' </summary>
    Public Sub Unmark_All()
        Me.Syntaxedit.Source.BeginUpdate()
        Me.Syntaxedit.Source.LineStyles.Clear()
        Me.Syntaxedit.Source.EndUpdate()
        Me.Syntaxedit.Refresh()
    End Sub
#End Region

    ''' <summary>
    ''' Tells whether a name resolves to a system declaration. The first structure that knows the
    ''' name decides. Hidden entries are skipped, a Sub or Function answers at once, and a Define,
    ''' Dim or Const answers only if it is global (VonZeile -1). If that structure has only local or
    ''' hidden matches, the result is False and later structures are not tried. Only the document
    ''' gets the cursor row.
    ''' </summary>
    Public Function Suche_System_Declaration(ByVal Text As String, ByVal CursorZeile As Integer) As Boolean
        Dim Liste As List(Of ClassStruktur.ClassStrukturEintrag)

        Dim iCursorZeile As Integer = CursorZeile
        For Each cs As ClassStruktur In IncludeStrukturListe
            Liste = cs.sucheEintraege(Text, iCursorZeile)
            If Liste IsNot Nothing Then
                For Each cse As ClassStruktur.ClassStrukturEintrag In Liste
                    If Not cse.Hide Then
                        If (cse.EintragTyp = ClassStruktur.eStrukturEintragTyp.Define) _
                        Or (cse.EintragTyp = ClassStruktur.eStrukturEintragTyp.Dim) _
                        Or (cse.EintragTyp = ClassStruktur.eStrukturEintragTyp.Const) Then
                            If cse.VonZeile = -1 Then Return cs.isSystemInclude
                        Else
                            Return cs.isSystemInclude
                        End If
                    End If

                Next
                Return False
            End If
            iCursorZeile = -1
        Next
        Return False
    End Function
    ''' <summary>
    ''' Go-to-declaration. The first structure with a match supplies the file, built from its Pfad
    ''' and Filename; system includes are searched only when AuchSystemIncludes is set. Zeilennummer
    ''' starts as the first match with a positive line number. A later match whose
    ''' VonZeile..BisZeile scope contains CursorZeile then replaces it, so a declaration local to
    ''' the current routine beats a global one. Returns True even when no line number was found
    ''' (Zeilennummer 0).
    ''' </summary>
    Public Function Suche_Declaration(ByVal Text As String, ByVal CursorZeile As Integer, ByRef Zeilennummer As Integer, ByRef Datei As String, ByVal AuchSystemIncludes As Boolean) As Boolean
        Zeilennummer = 0
        Datei = ""

        Dim Liste As List(Of ClassStruktur.ClassStrukturEintrag)
        Dim Extension As String

        Dim iCursorZeile As Integer = CursorZeile
        For Each cs As ClassStruktur In IncludeStrukturListe
            Extension = System.IO.Path.GetExtension(cs.Filename).ToUpper
            If (Not cs.isSystemInclude) Or AuchSystemIncludes Then
                Liste = cs.sucheEintraege(Text, iCursorZeile)
                If Liste IsNot Nothing Then
                    For Each cse As ClassStruktur.ClassStrukturEintrag In Liste
                        If Zeilennummer = 0 Then
                            If cse.ZeilenNr > 0 Then Zeilennummer = cse.ZeilenNr
                        ElseIf (cse.VonZeile <> -1) AndAlso ((CursorZeile >= cse.VonZeile) And (CursorZeile <= cse.BisZeile)) Then
                            If cse.ZeilenNr <= 0 Then Exit For
                            Zeilennummer = cse.ZeilenNr
                            Exit For
                        End If
                    Next
                    Datei = IO.Path.Combine(cs.Pfad, cs.Filename)
                    Return True
                End If
            End If
            iCursorZeile = -1
        Next
        Return False
    End Function
    ''' <summary>
    ''' Returns the declared name for Text. A match with a line number whose scope contains the
    ''' cursor row wins at once. Otherwise a name is returned only if exactly one structure produced
    ''' exactly one match; the same name in this file and in an include gives "".
    ''' </summary>
    Public Function Suche_Declaration(ByVal Text As String, ByVal CursorZeile As Integer, ByVal AuchSystemIncludes As Boolean) As String
        Dim Liste As List(Of ClassStruktur.ClassStrukturEintrag)
        Dim Extension As String
        Dim iCursorZeile As Integer = CursorZeile
        Dim _Name As String = ""
        Dim Treffer As Integer = 0
        For Each cs As ClassStruktur In IncludeStrukturListe
            Extension = System.IO.Path.GetExtension(cs.Filename).ToUpper
            If (Not cs.isSystemInclude) Or AuchSystemIncludes Then
                Liste = cs.sucheEintraege(Text, iCursorZeile)
                If Liste IsNot Nothing Then
                    If Liste.Count = 1 Then
                        _Name = Liste(0).Name
                        Treffer += 1
                    End If

                    For Each cse As ClassStruktur.ClassStrukturEintrag In Liste
                        If cse.VonZeile <> -1 Then
                            If (CursorZeile >= cse.VonZeile) And (CursorZeile <= cse.BisZeile) Then
                                If cse.ZeilenNr > 0 Then Return cse.Name
                            End If
                        End If
                    Next
                End If
            End If
            iCursorZeile = -1
        Next
        If Treffer = 1 Then Return _Name
        Return ""
    End Function

    ''' <summary>
    ''' Maps a word to the lexer token for its declaration kind, searching structures in order.
    ''' Variables become GlobaleVariable in system includes and Variable elsewhere. Subs and
    ''' functions become DeklarationExternalKeyword in system includes. Defines, labels and
    ''' constants become DeklarationDefines. Returns -1 when nothing matches. Only the document gets
    ''' the row; every later structure is searched with -1.
    ''' </summary>
    Private Function SucheIdentifier(ByVal Text As String, ByVal ZeilenNr As Integer) As Integer

        Dim Eintragstyp As ClassStruktur.eStrukturEintragTyp
        For Each cs As ClassStruktur In IncludeStrukturListe
            If cs.inListe(Text, Eintragstyp, ZeilenNr, (cs Is Struktur)) Then
                Select Case Eintragstyp
                    Case ClassStruktur.eStrukturEintragTyp.Dim
                        If cs.isSystemInclude Then
                            Return ADLexerToken.GlobaleVariable
                        Else
                            Return ADLexerToken.Variable
                        End If

                    Case ClassStruktur.eStrukturEintragTyp.Sub
                        If cs.isSystemInclude Then
                            Return ADLexerToken.DeklarationExternalKeyword
                        Else
                            Return ADLexerToken.DeklarationSub
                        End If

                    Case ClassStruktur.eStrukturEintragTyp.Function
                        If cs.isSystemInclude Then
                            Return ADLexerToken.DeklarationExternalKeyword
                        Else
                            Return ADLexerToken.DeklarationFunction
                        End If

                    Case ClassStruktur.eStrukturEintragTyp.Define, _
                    ClassStruktur.eStrukturEintragTyp.Label, _
                    ClassStruktur.eStrukturEintragTyp.Const
                        Return ADLexerToken.DeklarationDefines

                End Select
            End If
            ZeilenNr = -1
        Next
        Return -1
    End Function

    ''' <summary>
    ''' The extra formatter runs only when the global switch is on, the row is not greyed, and no
    ''' &lt;SMARTFORMAT OFF comment was found; the base formatting runs in every case. The first tab
    ''' stop is passed so ClassSmartFormat can align with it.
    ''' </summary>
    Public Overloads Overrides Function SmartFormatLine(ByVal index As Integer, ByVal text As String, ByVal textData() As Short, ByVal operations As QWhale.Syntax.ITextUndoList) As Integer

        If Not SmartFormatSourceCode Then Return MyBase.SmartFormatLine(index, text, textData, operations)

        If Zeile_ist_Inaktiv(index) Then Return MyBase.SmartFormatLine(index, text, textData, operations)

        If Not SmartFormatOFF Then
            Dim SS As New ClassSmartFormat()
            SS.SmartFormatLine(index, text, textData, operations, AlignCommentPosition, Me.pSyntaxedit.Lines.TabStops(0))
        End If
        Return MyBase.SmartFormatLine(index, text, textData, operations)

    End Function
    ''' <summary>
    ''' Paint-time colouring of declared names while BenutzeCustomDraw is on. It finds the word
    ''' under the drawn position, looks it up for the source row, and sets the painter's colour and
    ''' font from the matching style; greyed rows are left alone. If the word ends exactly at the
    ''' caret in a focused editor, quick info is shown, so the tip appears right after a known name
    ''' is typed.
    ''' </summary>
    Private Sub syntaxEdit_CustomDraw(ByVal sender As Object, ByVal e As QWhale.Editor.CustomDrawEventArgs)

        Dim SytaxLine As Integer
        Dim newPoint As Point
        ' Only the start stage of unselected background painting is handled, so selected text
        ' keeps the selection colours.
        If ((e.DrawStage = QWhale.Editor.DrawStage.Start) _
        AndAlso (((e.DrawState And QWhale.Editor.DrawState.Background) <> 0) _
        AndAlso ((e.DrawState And QWhale.Editor.DrawState.Selected) = 0)) _
        AndAlso (e.DrawInfo.Style = 6)) Then  'lexer und Style nicht gegeneinander verschieben!

            ' Converts the display row to a source row for the inactive check.
            SytaxLine = Me.pSyntaxedit.DisplayLines.DisplayPointToPoint(1, e.DrawInfo.Line).Y
            If Zeile_ist_Inaktiv(SytaxLine) OrElse pSyntaxedit Is Nothing Then Return
            Dim Text As String = Me.pSyntaxedit.DisplayLines.Item(e.DrawInfo.Line).ToLower
            Dim i0 As Integer, i1 As Integer
            Try
                ' GetWord returns the whole word around the drawn character, because a draw call
                ' may cover only part of it; if it fails, the drawn text itself is used.
                If (Me.Syntaxedit.Lines.GetWord(Text, (e.DrawInfo.Char), i0, i1)) Then
                    Text = Text.Substring(i0, (i1 - i0) + 1)
                Else
                    Text = e.DrawInfo.Text
                End If
            Catch ex As Exception
                Text = e.DrawInfo.Text
            End Try

            newPoint = Me.pSyntaxedit.DisplayLines.DisplayPointToPoint(e.DrawInfo.Char, e.DrawInfo.Line)
            Dim Identifier_Stiel As Integer = SucheIdentifier(Text, newPoint.Y)
            Try
                If Identifier_Stiel > -1 Then
                    ' SucheIdentifier yields a token, and GetLexerStyle turns it into the scheme
                    ' index whose colour and font are applied.
                    Identifier_Stiel = Me.GetLexerStyle(Identifier_Stiel)
                    e.Painter.TextColor = Me.Scheme.Styles.Item(Identifier_Stiel).ForeColor
                    e.Painter.FontStyle = Me.Scheme.Styles.Item(Identifier_Stiel).FontStyle
                    If newPoint.Y = Syntaxedit.Position.Y Then
                        If (newPoint.X + Text.Length) = Syntaxedit.Position.X AndAlso Me.Syntaxedit.Focused Then
                            Syntaxedit.QuickInfo()
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

#Region "Codecompletion"
    ''' <summary>
    ''' Reads the integer literal just before the caret, for the number tips. A word next to a '.'
    ''' or inside an e- exponent is rejected. Binary: up to 32 digits before the b, shifted in one
    ''' bit at a time, so 101b goes 1, 2, 5. Hex: the h is removed and the rest parsed, so 1Fh gives
    ''' 31. Exponent forms go through Decimal: 2e3 gives 2000. Bits are shifted onto the value
    ''' passed in, so callers start with Zahl = 0.
    ''' </summary>
    Public Function ermittle_Ganzzahl(ByVal Text As String, ByVal position As Point, ByRef Zahl As Integer) As Boolean
        Dim Anfang As Integer, Ende As Integer
        Syntaxedit.Lines.GetWord(Text, If(position.X > 0, position.X - 1, position.X), Anfang, Ende)
        Dim Wort As String = Text.Substring(Anfang, Ende - Anfang + 1)
        If Anfang > 0 AndAlso Text.Substring(Anfang - 1, 1) = "." Then Return False
        If Ende < Text.Length - 1 AndAlso Text.Substring(Ende + 1, 1) = "." Then Return False
        If Ende + 1 < Text.Length - 1 AndAlso Text.Substring(Ende, 2) = "e-" Then Return False
        If Anfang - 1 > 0 AndAlso Text.Substring(Anfang - 2, 2) = "e-" Then Return False
        Wort = Wort.ToLower
        If Wort.EndsWith("b") Then
            If Wort.Length > 33 Then Return False
            For Each Zeichen As Char In Wort
                Select Case Zeichen
                    Case "b"c
                        Exit For
                    Case "1"c
                        Zahl = Zahl << 1
                        Zahl += 1
                    Case "0"c
                        Zahl = Zahl << 1
                    Case Else
                        Return False
                End Select
            Next
        ElseIf Wort.EndsWith("h") Then
            If Not Integer.TryParse(Wort.Replace("h", ""), System.Globalization.NumberStyles.HexNumber, Nothing, Zahl) Then Return False
        ElseIf Wort.EndsWith("e") Then
            Return False
        Else
            If Wort.Contains("e") Then
                Dim Wert As Decimal
                Decimal.TryParse(Wort, System.Globalization.NumberStyles.AllowExponent, System.Globalization.CultureInfo.InvariantCulture, Wert)
                Wort = Wert.ToString
            End If
            If Not Integer.TryParse(Wort, Zahl) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Writes the three literal forms shown in tips and lists. A hex form that would start with a
    ''' letter gets a leading 0 so it lexes as a number: 255 gives "255", "0FFh" and "11111111b".
    ''' Negative values come out in two's complement, e.g. -1 gives "0FFFFFFFFh".
    ''' </summary>
    Public Sub Erzeuge_dec_hex_bin(ByVal Zahl As Integer, ByRef dec As String, ByRef hex As String, ByRef bin As String)
        dec = Zahl.ToString
        hex = Convert.ToString(Zahl, 16).ToUpper & "h"
        If Not Char.IsDigit(hex(0)) Then hex = "0" & hex
        bin = Convert.ToString(Zahl, 2) & "b"
    End Sub

    ''' <summary>
    ''' Central completion handler. A '(' or ',' that the base class leaves unclassified starts
    ''' parameter info. Greyed rows get nothing, and except for snippets nothing is offered inside
    ''' comments or strings. AdwinListMember.Parser is set first because list members build their
    ''' tips through it.
    ''' </summary>
    Public Overrides Sub CodeCompletion(ByVal text As String, ByVal textData() As Short, ByVal position As Point, ByVal e As QWhale.Syntax.CodeCompletionArgs)
        If (Options And QWhale.Syntax.SyntaxOptions.CodeCompletion) = QWhale.Syntax.SyntaxOptions.CodeCompletion Then
            Dim Typ As QWhale.Syntax.CodeCompletionType = GetCompletionType(e)
            If (Typ = QWhale.Syntax.CodeCompletionType.None) And (e.KeyChar = "("c) Then Typ = QWhale.Syntax.CodeCompletionType.ParameterInfo
            If (Typ = QWhale.Syntax.CodeCompletionType.None) And (e.KeyChar = ","c) Then Typ = QWhale.Syntax.CodeCompletionType.ParameterInfo
            If Typ <> QWhale.Syntax.CodeCompletionType.None Then
                If Zeile_ist_Inaktiv(position.Y) Then Return
                AdwinListMember.Parser = Me
                If Typ <> QWhale.Syntax.CodeCompletionType.CodeSnippets Then
                    Try
                        ' An error from the style lookup is ignored and completion goes on.
                        Dim Stil As AdwinStyles = CType(Syntaxedit.Lines.GetLexStyle(position), AdwinStyles)
                        If (Stil = AdwinStyles.Kommentare) Or (Stil = AdwinStyles.Strings) Then Return
                    Catch ex As Exception
                    End Try
                End If
                Select Case Typ
                    Case QWhale.Syntax.CodeCompletionType.ListMembers
                        pSyntaxedit.CodeCompletionBox.Close(False)
                        Syntaxedit.CodeCompletionHint.Close(True)
                        Dim Liste As ADwinListMembers = Nothing
                        Dim X As Integer = If(position.X > 0, position.X - 1, position.X)
                        Dim Anfang As Integer, Ende As Integer
                        Dim SelIndex As Integer, Zeile As Integer
                        ' With the caret right after a number, the list offers its decimal, hex
                        ' and binary forms, replacing the word from its first character.
                        If Syntaxedit.Lines.GetLexStyle(New Point(X, position.Y)) = AdwinStyles.Zahlen Then
                            Dim Zahl As Integer = 0
                            If Not ermittle_Ganzzahl(text, position, Zahl) Then Exit Select
                            Dim WortAnfang As Integer = 0
                            Dim WortEnde As Integer = 0
                            Syntaxedit.Lines.GetWord(text, If(position.X > 0, position.X - 1, position.X), WortAnfang, WortEnde)
                            e.StartPosition.X = WortAnfang
                            Dim Dec As String = ""
                            Dim HexText As String = ""
                            Dim Bin As String = ""
                            Erzeuge_dec_hex_bin(Zahl, Dec, HexText, Bin)
                            Liste = New ADwinListMembers(Syntaxedit)
                            Liste.ShowDescriptions = True
                            Liste.ShowResults = False
                            Liste.ShowQualifiers = False
                            Liste.Images = ImageList
                            Dim Member As AdwinListMember = CType(Liste.AddListMember(), AdwinListMember)
                            Member.Name = Dec
                            Member.ImageIndex = 11
                            Member.Description = ""
                            Member.DisplayText = "dec: " & Member.Name
                            Member = CType(Liste.AddListMember(), AdwinListMember)
                            Member.Name = HexText
                            Member.ImageIndex = 11
                            Member.Description = ""
                            Member.DisplayText = "hex: " & Member.Name
                            Member = CType(Liste.AddListMember(), AdwinListMember)
                            Member.Name = Bin
                            Member.ImageIndex = 11
                            Member.Description = ""
                            Member.DisplayText = "bin: " & Member.Name
                            e.ToolTip = False
                            e.NeedShow = True
                            e.Provider = Liste
                            Exit Select
                        End If
                        ' Otherwise, the replaced text starts after the last character that cannot
                        ' belong to a name; letters, digits, '_' and '#' can. The prefix is then
                        ' cut to the part before the caret, and a '#' directly in front of the
                        ' word is put back, so directives complete with their '#'.
                        e.StartPosition.X = 0
                        For Pos As Integer = position.X - 1 To 0 Step -1
                            Dim Zeichen As Char = Char.ToUpper(text(Pos))
                            If (Zeichen < "0"c OrElse Zeichen > "9"c) AndAlso (Zeichen < "A"c OrElse Zeichen > "Z"c) AndAlso Zeichen <> "_"c AndAlso Zeichen <> "#"c Then
                                e.StartPosition.X = Pos + 1
                                Exit For
                            End If
                        Next
                        If Syntaxedit.Lines.GetWord(text, If(position.X > 0, position.X - 1, position.X), Anfang, Ende) Then
                            Dim Wort As String = text.Substring(Anfang, Ende - Anfang + 1)
                            Wort = Wort.Substring(0, position.X - Anfang)
                            If Anfang > 0 AndAlso text(Anfang - 1) = "#" Then
                                Wort = "#" & Wort
                            End If
                            text = Wort
                        End If
                        If text <> "" Then
                            Dim Erstes As Char = Char.ToUpper(text(0))
                            If (Erstes < "0"c OrElse Erstes > "9"c) AndAlso (Erstes < "A"c OrElse Erstes > "Z"c) AndAlso Erstes <> "_"c AndAlso Erstes <> "#"c Then
                                text = ""
                            End If
                        End If
                        Liste = New ADwinListMembers(Syntaxedit)
                        Liste.ShowDescriptions = True
                        Liste.ShowResults = False
                        Liste.ShowQualifiers = False
                        Liste.Images = ImageList
                        SelIndex = -1
                        Zeile = position.Y
                        ' The project structure is refreshed first; then each structure adds its
                        ' matches for the prefix, with only the document getting the cursor row.
                        ' Snippets and reserved words follow, and a single match is preselected.
                        Projekt_Includes_eintragen()
                        For Each cs As ClassStruktur In IncludeStrukturListe
                            cs.erzeugeListe(Liste, Trim(text), Zeile, Me, cs Is Struktur)
                            Zeile = -1
                        Next
                        ClassStruktur.erzeugeCodeSnippets(Me, Liste, Trim(text))
                        ClassStruktur.erzeugeReservierte_worte(Liste, Trim(text))
                        SelIndex = If(Liste.Count = 1, 0, -1)
                        Liste.SelIndex = SelIndex
                        e.ToolTip = False
                        e.NeedShow = True
                        e.Provider = Liste
                        ' With a '#' prefix the end position covers the typed text, so the '#' is
                        ' replaced as well.
                        If text.StartsWith("#") Then
                            e.EndPosition.X = e.StartPosition.X + text.Length
                            e.EndPosition.Y = e.StartPosition.Y
                        End If
                        If Liste.SelIndex >= 0 Then
                            e.SelIndex = Liste.SelIndex
                        End If
                        Syntaxedit.CodeCompletionBox.DropDownCount = 20

                    ' Walking left from the caret, commas at depth 0 count arguments and the first
                    ' unmatched '(' marks the call. Example: for "Foo(a, Bar(b, c), " the comma
                    ' inside Bar(...) is skipped and ParamIndex ends at 2. The scan stops at index
                    ' 1, so a '(' in column 0 is not found and the method returns.
                    Case QWhale.Syntax.CodeCompletionType.ParameterInfo
                        pSyntaxedit.CodeCompletionBox.Close(False)
                        Dim ParamIndex As Integer = 0
                        e.StartPosition.X = -1
                        Dim Klammern As Integer = 0
                        For Pos As Integer = Math.Min(position.X - 1, text.Length - 1) To 1 Step -1
                            If text(Pos) = "," Then
                                If Klammern = 0 Then ParamIndex += 1
                            ElseIf text(Pos) = "(" Then
                                Klammern += 1
                                If Klammern = 1 Then
                                    e.StartPosition.X = Pos
                                    Exit For
                                End If
                            ElseIf text(Pos) = ")" Then
                                Klammern -= 1
                            End If
                        Next
                        If Klammern <> 1 Then Return
                        If e.StartPosition.X <= 0 Then Exit Select
                        Dim WortPos As Integer
                        Dim Anfang As Integer, Ende As Integer
                        ' Skips spaces between the name and '(', so "Foo (" works too.
                        For Pos As Integer = e.StartPosition.X - 1 To 0 Step -1
                            WortPos = Pos
                            If text(Pos) <> " " Then Exit For
                        Next
                        Syntaxedit.Lines.GetWord(text, WortPos, Anfang, Ende)
                        text = text.Substring(Anfang, Ende - Anfang + 1)
                        Dim Info As New ADwinParameterInfo
                        Info.ShowDescriptions = True
                        Info.ShowResults = False
                        Info.ShowQualifiers = False
                        Info.ShowParams = True
                        Dim Zeile As Integer = position.Y
                        ' Each structure adds the signatures it knows for the name; only the
                        ' document gets the cursor row.
                        For Each cs As ClassStruktur In IncludeStrukturListe
                            cs.FillParameterInfo(Info, text, ParamIndex, Zeile, Me)
                            Zeile = -1
                        Next
                        e.ToolTip = True
                        e.NeedShow = e.StartPosition.X >= 0
                        If Info Is Nothing Then e.NeedShow = False
                        If e.NeedShow Then e.Provider = Info
                        e.EndPosition = New Point(20, -1)

                    Case QWhale.Syntax.CodeCompletionType.CodeSnippets
                        e.Provider = CodeSnippets
                        e.Lexer = Nothing

                    ' Quick info. Numbers get a dec/hex/bin tip. For names, all declarations are
                    ' gathered; then, for each identifier that starts a declared value (collected
                    ' in Unterliste), its own declarations follow in an indented "info about"
                    ' section. The shared indent prefix is changed around that nested lookup and
                    ' cleared afterwards.
                    Case QWhale.Syntax.CodeCompletionType.QuickInfo
                        If Not pSyntaxedit.Focused Then Return
                        pSyntaxedit.CodeCompletionBox.Close(False)
                        If text = "" Then Return
                        Dim Anfang As Integer, Ende As Integer
                        Dim Info As New QWhale.Syntax.CodeCompletion.QuickInfo
                        Dim X As Integer = If(position.X > 0, position.X - 1, position.X)
                        If Syntaxedit.Lines.GetLexStyle(New Point(X, position.Y)) = AdwinStyles.Zahlen Then
                            Dim Zahl As Integer = 0
                            If Not ermittle_Ganzzahl(text, position, Zahl) Then Exit Select
                            Dim ZahlInfo As New ADwinToolTipInfo("", ADwinToolTipInfo.eTyp.Leer, Me)
                            Dim Dec As String = ""
                            Dim HexText As String = ""
                            Dim Bin As String = ""
                            Erzeuge_dec_hex_bin(Zahl, Dec, HexText, Bin)
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo("<b>dec: </b>", ADwinToolTipInfo.eTyp.HTML, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo(Dec, ADwinToolTipInfo.eTyp.Parser, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo("<br>", ADwinToolTipInfo.eTyp.HTML, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo("<b>hex: </b>", ADwinToolTipInfo.eTyp.HTML, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo(HexText, ADwinToolTipInfo.eTyp.Parser, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo("<br>", ADwinToolTipInfo.eTyp.HTML, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo("<b>bin: </b>", ADwinToolTipInfo.eTyp.HTML, Me))
                            ZahlInfo.Anhaengen(New ADwinToolTipInfo(Bin, ADwinToolTipInfo.eTyp.Parser, Me))
                            Info.Text = ZahlInfo.AsToolTipString
                            e.NeedShow = True
                            e.Provider = Info
                            e.ToolTip = True
                            Exit Select
                        End If
                        Syntaxedit.Lines.GetWord(text, If(position.X > 0, position.X - 1, position.X), Anfang, Ende)
                        text = text.Substring(Anfang, Ende - Anfang + 1)
                        Dim Zeile As Integer = position.Y
                        Info.Text = ""
                        Dim ToolTipInfo As New ADwinToolTipInfo("", ADwinToolTipInfo.eTyp.Leer, Me)
                        Dim Unterliste As New List(Of String)
                        Info_Suchen_und_eintragen(ToolTipInfo, text, Zeile, Unterliste)
                        If Unterliste.Count > 0 Then
                            For Each UnterName As String In Unterliste
                                Dim UnterInfo As New ADwinToolTipInfo("", ADwinToolTipInfo.eTyp.Leer, Me)
                                ADwinToolTipInfo.Einrueckung = "    "
                                Info_Suchen_und_eintragen(UnterInfo, UnterName, -1, Nothing)
                                ADwinToolTipInfo.Einrueckung = "  "
                                If UnterInfo.Text <> "" Then
                                    ToolTipInfo.NeueZeile()
                                    ToolTipInfo.NeueZeile()
                                    ToolTipInfo.Anhaengen(New ADwinToolTipInfo("info about ""<b>" & UnterName & "</b>""", ADwinToolTipInfo.eTyp.HTML, Nothing))
                                    ToolTipInfo.NeueZeile()
                                    ToolTipInfo.Anhaengen(UnterInfo)
                                End If
                                ADwinToolTipInfo.Einrueckung = ""
                            Next
                        End If
                        Info.Text = ToolTipInfo.AsToolTipString
                        ' Nothing is known about the name, so no tip is shown.
                        If Info.Text = "" Then Exit Select
                        e.NeedShow = True
                        e.Provider = Info
                        e.ToolTip = True

                    Case Else
                        e.ToolTip = False
                End Select
            End If
            e.CompletionType = Typ
            e.Interval = QWhale.Syntax.SyntaxConsts.DefaultCompletionDelay
            ' This overrides every NeedShow set above: a tip or list appears only if a provider
            ' exists and has entries.
            e.NeedShow = If(e.Provider IsNot Nothing, e.Provider.Count > 0, False)
        End If
    End Sub

    ''' <summary>
    ''' Repository for library-side completion, using CaseSensitive and the syntax tree.
    ''' </summary>
    Public Overrides Function CreateRepository() As QWhale.Syntax.CodeCompletion.ICodeCompletionRepository
        Return New QWhale.Syntax.CodeCompletion.ReflectionRepository(CaseSensitive, SyntaxTree)
    End Function

    ''' <summary>
    ''' Builds the tip for a name from every structure that declares it. Entries from the document
    ''' and from includes are appended in structure order, each followed by its file; the document
    ''' is marked "(this file)", and info files lose their last four characters, the added "Info".
    ''' Hidden system names add one warning and are skipped unless BinAdwinSuper is set. System
    ''' matches come last, as the text from the first matching system structure plus a list of
    ''' system files. Y reaches only the first structure.
    ''' </summary>
    Private Sub Info_Suchen_und_eintragen(ByVal ADTT As ADwinToolTipInfo, ByVal Text As String, ByVal Y As Integer, ByVal Unterliste As List(Of String))
        Dim SystemDateien As String = ""
        Dim SystemInfo As ADwinToolTipInfo = Nothing
        Dim Liste As List(Of ClassStruktur.ClassStrukturEintrag)
        Dim Warnung As Boolean = False
        Dim istInfo As Boolean
        Dim Anzahl As Integer
        For Each cs As ClassStruktur In IncludeStrukturListe
            ' Info structures are recognised by INFO in their file extension, e.g. .TLINFO.
            istInfo = System.IO.Path.GetExtension(cs.Filename).ToUpper.IndexOf("INFO") > 0
            Liste = cs.sucheEintraege(Text, Y)
            If Liste IsNot Nothing Then
                Anzahl = 0
                For Each cse As ClassStruktur.ClassStrukturEintrag In Liste
                    If cs.isSystemInclude And cse.Hide Then
                        If Not Warnung Then
                            Warnung = True
                            If ADTT.Text <> "" Then ADTT.NeueZeile()
                            ADTT.Anhaengen(New ADwinToolTipInfo("<b>WARNING: This name is used by the system!</b>", ADwinToolTipInfo.eTyp.HTML, Me))
                        End If
                        If Not BinAdwinSuper Then Continue For
                    End If
                    Dim Zeilentext As String = ""
                    ' Line numbers are shown only for entries of structures that are neither
                    ' system nor info files.
                    If (Not istInfo) And (Not cs.isSystemInclude) And (cse.ZeilenNr > 0) Then
                        Zeilentext = "    in line " & cse.ZeilenNr.ToString
                    End If
                    If cs.isSystemInclude Then
                        If SystemDateien = "" Then
                            SystemInfo = cse.AsTooltipString(Me, cs, Zeilentext)
                        End If
                    Else
                        If ADTT.Text <> "" Then ADTT.NeueZeile()
                        ADTT.Anhaengen(cse.AsTooltipString(Me, cs, Zeilentext))
                        ' For Unterliste, the leading identifier of the entry's value is taken: a
                        ' Wert of "MAX_A + 1" yields MAX_A, so QuickInfo can describe it too.
                        If (Unterliste IsNot Nothing) And (cse.Wert IsNot Nothing) Then
                            Dim Wort As String = ""
                            For Each Zeichen As Char In cse.Wert
                                If Not (Char.IsLetterOrDigit(Zeichen) Or (Zeichen = "_")) Then Exit For
                                Wort &= Zeichen
                            Next
                            If Wort <> "" Then Unterliste.Add(Wort)
                        End If
                    End If
                    Anzahl += 1
                Next
                If Anzahl > 0 Then
                    Dim Datei As String = ""
                    If istInfo Then
                        Datei = "<b>File: </b>" & cs.Filename.Substring(0, cs.Filename.Length - 4)
                    Else
                        Datei = "<b>File: </b>" & cs.Filename
                        If cs Is Struktur Then Datei &= "  (this file)"
                    End If
                    If cs.isSystemInclude Then
                        If SystemDateien = "" Then
                            SystemDateien = Datei
                        Else
                            SystemDateien = SystemDateien & ", " & cs.Filename
                        End If
                    Else
                        ADTT.NeueZeile()
                        ADTT.Anhaengen(New ADwinToolTipInfo(Datei, ADwinToolTipInfo.eTyp.HTML, Me))
                    End If
                End If
            End If
            Y = -1
        Next
        If SystemDateien <> "" Then
            If ADTT.Text <> "" Then ADTT.NeueZeile()
            ADTT.Anhaengen(SystemInfo)
            ADTT.NeueZeile()
            ADTT.Anhaengen(New ADwinToolTipInfo(SystemDateien, ADwinToolTipInfo.eTyp.HTML, Me))
        End If
    End Sub

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdwinParser))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList.ImageStream = CType(resources.GetObject("ImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList.TransparentColor = System.Drawing.Color.Fuchsia
        Me.ImageList.Images.SetKeyName(0, "VSObject_Field.bmp")
        Me.ImageList.Images.SetKeyName(1, "VSObject_Method.bmp")
        Me.ImageList.Images.SetKeyName(2, "VSObject_Macro.bmp")
        Me.ImageList.Images.SetKeyName(3, "questionBubble.bmp")
        Me.ImageList.Images.SetKeyName(4, "Document.bmp")
        Me.ImageList.Images.SetKeyName(5, "Webcontrol_Advancededitorpart.bmp")
        Me.ImageList.Images.SetKeyName(6, "VSObject_Object.bmp")
        Me.ImageList.Images.SetKeyName(7, "EditTable.bmp")
        Me.ImageList.Images.SetKeyName(8, "VSObject_Macro.bmp")
        Me.ImageList.Images.SetKeyName(9, "VSProject_generatedfile.bmp")
        Me.ImageList.Images.SetKeyName(10, "Webcontrol_Navpath.bmp")
        Me.ImageList.Images.SetKeyName(11, "VSObject_Type.bmp")
        Me.ImageList.Images.SetKeyName(12, "Calculator.bmp")
    End Sub

    ''' <summary>
    ''' List entry whose parameter text is rendered through ADwinToolTipInfo. Parser is Shared and
    ''' must be set before tips are built; CodeCompletion does this.
    ''' </summary>
    Public Class AdwinListMember
        Inherits QWhale.Syntax.CodeCompletion.ListMember
        Public Shared Parser As AdwinParser
        Private s As String = ""

        ''' <summary>
        ''' Builds the signature for parameter info as '(' + parameters joined by ', ' + ') ' +
        ''' qualifier, with the current parameter in bold. On a new line it adds that parameter's
        ''' name and description; a description already starting with "Name:" loses that prefix so
        ''' the name is not shown twice. An index past the last parameter adds a "too many
        ''' parameters" note. A negative index gives Nothing, and no parameter list gives "() " plus
        ''' the qualifier.
        ''' </summary>
        Public Function GetToolTipInfo() As ADwinToolTipInfo

            If Me.Parameters Is Nothing Then
                Return New ADwinToolTipInfo("() " & Me.Qualifier, ADwinToolTipInfo.eTyp.Parser, AdwinListMember.Parser)

            End If
            If Me.CurrentParamIndex < 0 Then Return Nothing

            Dim toolTip As New ADwinToolTipInfo("(", ADwinToolTipInfo.eTyp.Parser, AdwinListMember.Parser)
            Dim SelectedParam As ADwinToolTipInfo = Nothing
            For i As Integer = 0 To Me.Parameters.Count - 1
                If i > 0 Then
                    toolTip.Anhaengen(New ADwinToolTipInfo(", ", ADwinToolTipInfo.eTyp.Parser, AdwinListMember.Parser))
                End If
                If i = Me.CurrentParamIndex Then
                    toolTip.Anhaengen(New ADwinToolTipInfo(Me.Parameters(i).Text, ADwinToolTipInfo.eTyp.TextFett, Nothing))
                    SelectedParam = New ADwinToolTipInfo(Parameters(i).Name & ":", ADwinToolTipInfo.eTyp.TextFett, Nothing)
                Else
                    toolTip.Anhaengen(New ADwinToolTipInfo(Me.Parameters(i).Text, ADwinToolTipInfo.eTyp.Parser, AdwinListMember.Parser))
                End If

            Next
            toolTip.Anhaengen(New ADwinToolTipInfo(") " & Me.Qualifier, ADwinToolTipInfo.eTyp.Parser, AdwinListMember.Parser))

            If Me.CurrentParamIndex < Me.Parameters.Count Then
                Dim desc As String = Me.Parameters(Me.CurrentParamIndex).Description

                If (desc.Trim.ToUpper.StartsWith(Parameters(Me.CurrentParamIndex).Name.ToUpper & ":")) Then
                    desc = Trim(desc).Substring(Parameters(Me.CurrentParamIndex).Name.Length + 1)
                End If
                If desc <> "" Then
                    toolTip.NeueZeile()
                    If SelectedParam IsNot Nothing Then toolTip.Anhaengen(SelectedParam)
                    toolTip.Anhaengen(New ADwinToolTipInfo(desc, ADwinToolTipInfo.eTyp.HTML, Nothing))
                End If
                Return toolTip
            Else
                toolTip.Anhaengen(New ADwinToolTipInfo("   <b>too many parameters !</b>", ADwinToolTipInfo.eTyp.HTML, AdwinListMember.Parser))
                Return toolTip
            End If

        End Function

        ''' <summary>
        ''' Puts the member's CustomData text in front of the signature built by GetToolTipInfo.
        ''' </summary>
        Public Overrides Function GetParamText(ByVal useFormatting As Boolean) As String

            Dim toolTip As New ADwinToolTipInfo(CStr(Me.CustomData), ADwinToolTipInfo.eTyp.Parser, AdwinListMember.Parser)
            Dim AddToolTip As ADwinToolTipInfo
            AddToolTip = GetToolTipInfo()

            toolTip.Anhaengen(AddToolTip)
            Return toolTip.AsToolTipString

        End Function

    End Class

    ''' <summary>
    ''' Member list whose entries are AdwinListMember, so their parameter text goes through
    ''' GetParamText.
    ''' </summary>
    Public Class ADwinListMembers
        Inherits QWhale.Syntax.CodeCompletion.ListMembers
        Public SytaxEdit As QWhale.Editor.SyntaxEdit

        Public Sub New(ByVal SytaxEdit As QWhale.Editor.SyntaxEdit)
            MyBase.New()
            Me.SytaxEdit = SytaxEdit
        End Sub

        Public Overrides Function CreateListMember() As QWhale.Syntax.CodeCompletion.IListMember
            Return New AdwinListMember
        End Function
    End Class

    ''' <summary>
    ''' Parameter info whose entries are AdwinListMember, for the same reason.
    ''' </summary>
    Public Class ADwinParameterInfo
        Inherits QWhale.Syntax.CodeCompletion.ParameterInfo

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function CreateListMember() As QWhale.Syntax.CodeCompletion.IListMember
            Return New AdwinListMember

        End Function
    End Class
#End Region

#Region "lesen der Struktur"

#Region "Variablen"
    ''' <summary>
    ''' Positions of the small state machines that read declarations token by token.
    ''' </summary>
    Public Enum eStrukturStep

        Namen
        Klammer
        Parameter
        Rueckgabewert
        Beenden
        KammerEckigAuf
        KammerEckigZu
        Typ
        Wert
        Dimension
        Prozessor
        ProzessorWert
        Gleichheitszeichen
        [At]
        KeinNamen
        Komma
    End Enum

#End Region

#Region "InitStruktur"
    ''' <summary>
    ''' Empties the document's declarations, clears its system-include mark, and drops the open
    ''' routine and any pending ''' text.
    ''' </summary>
    Public Sub ResetSrukturInfo()
        Struktur.Clear()
        Struktur.isSystemInclude = False
        Struktur.SystemIncludeText = ""

        ClStrukturEintrag = Nothing
        InfoTexte = New ClassInfoTexte
    End Sub

#End Region

#Region "Optionen suchen"

    ''' <summary>
    ''' '&lt;Region&gt; and '&lt;Endregion&gt; comments, matched in any case, delimit a collapsible
    ''' range. It runs from column 0 of the start row to the end of the end row, and its hint is the
    ''' whole start row plus " ...". A marker must not be the first character of the token (IndexOf
    ''' &gt; 0), which the leading quote ensures. Only one region is tracked at a time, so a second
    ''' start replaces the first. Marker rows, and rows that consist only of a ''' comment, go to
    ''' indent 0.
    ''' </summary>
    Private Sub REGION_Outline_DESCRIPTION_Suchen()
        If Me.TokenString.ToUpper.IndexOf("<REGION>") > 0 Then
            REGION_Outline_von_Y = Me.CurrentPosition.Y
            REGION_Outline_von_X = 0
            REGION_Outline_Text = Me.source.Substring(REGION_Outline_von_X)
            Indent_Eintragen(Me.CurrentPosition.Y, 0, 0, cIndentpunkte.eTyp.Text)
        ElseIf Me.TokenString.ToUpper.IndexOf("<ENDREGION>") > 0 Then
            If REGION_Outline_von_Y > -1 Then
                OutlinesAdd(New OutlineRange( _
                    New Point(REGION_Outline_von_X, REGION_Outline_von_Y), _
                    New Point(Me.source.Length, Me.CurrentPosition.Y), 0, REGION_Outline_Text & " ..."))
                REGION_Outline_von_Y = -1
                Indent_Eintragen(Me.CurrentPosition.Y, 0, 0, cIndentpunkte.eTyp.Text)
            End If
        ElseIf (Me.TokenString.Trim.IndexOf("'''") = 0) AndAlso (Me.source.Trim = Me.TokenString.Trim) Then
            Indent_Eintragen(Me.CurrentPosition.Y, 0, 0, cIndentpunkte.eTyp.Text)
        End If
    End Sub

    ''' <summary>
    ''' Reads &lt;HIDE&gt; and &lt;LOCAL&gt; from a comment token, in exact case and not at its
    ''' first character. Properties can be passed here ByRef because VB copies the values back after
    ''' the call.
    ''' </summary>
    Private Sub Optionen_suchen(ByRef Hide As Boolean, ByRef Local As Boolean)
        If Me.TokenString.IndexOf("<HIDE>") > 0 Then Hide = True
        If Me.TokenString.IndexOf("<LOCAL>") > 0 Then Local = True
    End Sub
    ''' <summary>
    ''' &lt;SMARTFORMAT OFF disables the extra formatter for the whole document until the next
    ''' parse.
    ''' </summary>
    Private Sub SmartFormatOption_suchen()
        If Me.TokenString.IndexOf("<SMARTFORMAT OFF") > 0 Then
            SmartFormatOFF = True
            Return
        End If

    End Sub
    ''' <summary>
    ''' Applies a trailing comment's options to every name declared on the row.
    ''' </summary>
    Private Sub Optionen_suchen(ByVal ClStrukturEintraege As List(Of ClassStruktur.ClassStrukturEintrag))
        Dim Hide As Boolean = False
        Dim Local As Boolean = False
        Optionen_suchen(Hide, Local)
        For Each cse As ClassStruktur.ClassStrukturEintrag In ClStrukturEintraege
            cse.Hide = Hide : cse.Local = Local
        Next
    End Sub
#End Region

#Region "neue Parsings"

#Region "DIM"
    ''' <summary>
    ''' Appends one array dimension to an entry's size text. Later dimensions are joined with "][",
    ''' so sizes 4 then 8 give "4][8".
    ''' </summary>
    Private Sub GroesseHinzufuegen(ByVal cs As ClassStruktur.ClassStrukturEintrag)
        If cs IsNot Nothing Then
            If cs.Groesse <> "" Then
                cs.Groesse &= "][" & Me.TokenString
                Return
            End If
            cs.Groesse = Me.TokenString
        End If
    End Sub

    ''' <summary>
    ''' Reads one Dim row: names (after Dim or a comma), bracketed sizes, types after As and an At
    ''' value, stopping at ':' or at the row end. Example: Dim buf[4][8] creates entry buf with size
    ''' "4][8". Each name gets line StartPos.Y + 1 and is added to Struktur; inside an open routine
    ''' it is also queued as a local, so its scope is narrowed when the routine ends. The first type
    ''' word goes to Typ, a second one to Typ2. Always returns False.
    ''' </summary>
    Public Function ParseDimDeclaration() As Boolean
        Dim StartPos As Point = Me.CurrentPosition
        Dim Eintraege As New List(Of ClassStruktur.ClassStrukturEintrag)
        Dim Eintrag As ClassStruktur.ClassStrukturEintrag = Nothing
        Dim Step_ As eStrukturStep = eStrukturStep.Namen

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
            Select Case Me.Token
                Case ADLexerToken.Symbol
                    If Me.TokenString = ":" Then Return False
                    If Me.TokenString = "," Then Step_ = eStrukturStep.Namen
                Case ADLexerToken.GlobaleVariable, ADLexerToken.Variable, ADLexerToken.NormalerText, ADLexerToken.DeklarationSub, ADLexerToken.DeklarationFunction
                    Select Case Step_
                        Case eStrukturStep.Namen
                            Eintrag = New ClassStruktur.ClassStrukturEintrag(Me.TokenString, ClassStruktur.eStrukturEintragTyp.Dim, StartPos.Y + 1, False)
                            ' A ''' description from the row above is attached. Here the collector
                            ' is replaced by a clone, whereas the other declaration parsers
                            ' install a fresh one.
                            If InfoTexte.Zeile = Me.lineIndex - 1 Then
                                Eintrag.InfoTexte = InfoTexte
                                InfoTexte.Outline(Me.Outlines)
                                InfoTexte = InfoTexte.Clone()
                            End If
                            If ClStrukturEintrag IsNot Nothing Then
                                LokaleDimDefineListe.Add(Eintrag)
                            End If
                            Struktur.Eintragen(Eintrag)
                            Eintraege.Add(Eintrag)
                            Step_ = eStrukturStep.KeinNamen
                        Case eStrukturStep.Dimension
                            GroesseHinzufuegen(Eintrag)
                            Step_ = eStrukturStep.KammerEckigZu
                    End Select
                ' Sizes may be numbers or defined names.
                Case ADLexerToken.Zahl, ADLexerToken.DeklarationDefines
                    If Step_ = eStrukturStep.Dimension Then
                        GroesseHinzufuegen(Eintrag)
                        Step_ = eStrukturStep.KammerEckigZu
                    End If
                Case ADLexerToken.as
                    Step_ = eStrukturStep.Typ
                Case ADLexerToken.EckigeKlammer_Auf
                    Step_ = eStrukturStep.Dimension
                Case ADLexerToken.EckigeKlammer_Zu
                    Step_ = eStrukturStep.KeinNamen
                Case ADLexerToken.ReserviertesWort
                    Select Case Step_
                        Case eStrukturStep.Typ
                            ' AT switches to reading the At value; any other reserved word in type
                            ' position is stored as a type.
                            If Me.TokenString.ToUpper = "AT" Then
                                Step_ = eStrukturStep.At
                            Else
                                For Each cse As ClassStruktur.ClassStrukturEintrag In Eintraege
                                    If cse.Typ IsNot Nothing Then
                                        cse.Typ2 = Me.TokenString
                                    Else
                                        cse.Typ = Me.TokenString
                                    End If
                                Next
                            End If
                        Case eStrukturStep.At
                            For Each cse As ClassStruktur.ClassStrukturEintrag In Eintraege
                                cse.At = Me.TokenString
                            Next
                    End Select
                Case ADLexerToken.[Rem]
                    Optionen_suchen(Eintraege)
            End Select
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Registers the first plain-text word after the Label keyword, skipping spaces; any other
    ''' token ends without a declaration.
    ''' </summary>
    Public Function ParseLabelDeclaration() As Boolean
        Dim StartPos As Point = Me.CurrentPosition
        Dim Eintrag As ClassStruktur.ClassStrukturEintrag = Nothing
        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
            Select Case Me.Token
                Case ADLexerToken.Leerzeichen
                Case ADLexerToken.NormalerText
                    Eintrag = New ClassStruktur.ClassStrukturEintrag(Me.TokenString, ClassStruktur.eStrukturEintragTyp.Label, StartPos.Y + 1, False)
                    If ClStrukturEintrag IsNot Nothing Then
                        LokaleDimDefineListe.Add(Eintrag)
                    End If
                    Struktur.Eintragen(Eintrag)
                    Return True
                Case Else
                    Return False
            End Select
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Registers a routine parameter as a variable in Struktur and in the local list, so it is
    ''' visible only inside the routine once the End row narrows its scope.
    ''' </summary>
    Private Function ParameterAlsDimEintragen(ByVal Text As String, ByVal Zeilennummer As Integer, Optional ByVal array As Boolean = False) As ClassStruktur.ClassStrukturEintrag
        Dim ClStrukturEintrag As New ClassStruktur.ClassStrukturEintrag(Text, ClassStruktur.eStrukturEintragTyp.Dim, Zeilennummer, False)
        ClStrukturEintrag.Typ = ""
        ClStrukturEintrag.Typ2 = ""
        ClStrukturEintrag.At = ""
        ClStrukturEintrag.Array = array
        ClStrukturEintrag.isParameter = True
        LokaleDimDefineListe.Add(ClStrukturEintrag)
        Struktur.Eintragen(ClStrukturEintrag)
        Return ClStrukturEintrag
    End Function
    ''' <summary>
    ''' Library parameters arrive as raw text and are split at spaces into at most four parts. Part
    ''' 0 goes to Typ2, part 1 is the name, part 3 (with any remaining text) is Typ, and part 2 is
    ''' ignored. Fewer than four parts give Nothing. Repeated spaces produce empty parts and shift
    ''' this mapping. For lib-info structures the entry is built but not registered.
    ''' </summary>
    Private Function LibParameterAlsDimEintragen(ByVal Text As String, ByVal Zeilennummer As Integer, Optional ByVal array As Boolean = False) As ClassStruktur.ClassStrukturEintrag
        Dim tokens() As String
        tokens = Text.Split(" ".ToCharArray, 4)
        Dim ClStrukturEintrag As ClassStruktur.ClassStrukturEintrag
        If tokens.GetLength(0) >= 4 Then
            ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag(tokens(1), ClassStruktur.eStrukturEintragTyp.Dim, Zeilennummer, False)
            ClStrukturEintrag.Typ = tokens(3)
            ClStrukturEintrag.Typ2 = tokens(0)
            ClStrukturEintrag.Array = array
            ClStrukturEintrag.isParameter = True
            If Not Struktur.istLibInfo Then
                LokaleDimDefineListe.Add(ClStrukturEintrag)
                Struktur.Eintragen(ClStrukturEintrag)
            End If
        Else
            ClStrukturEintrag = Nothing
        End If
        Return ClStrukturEintrag
    End Function

#End Region

#Region "Sub"
    ''' <summary>
    ''' Reads a library sub header row. The name comes first; then every token of the parameter
    ''' list, spaces included, is collected as text and split off by LibParameterAlsDimEintragen at
    ''' each ',' and at the ')'. The entry carries the library flag, takes a ''' description from
    ''' the row above, and is registered once its name is known, which also clears the previous
    ''' routine's locals.
    ''' </summary>
    Public Function ParseLibSubDeclaration() As Boolean

        Dim StartPos As Point = Me.CurrentPosition
        Dim Parameters As String = ""
        Dim array As Boolean = False

        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Sub, StartPos.Y + 1, True)
        If InfoTexte.Zeile = Me.lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Me.Outlines)
            InfoTexte = New ClassInfoTexte
        End If

        Dim Step_ As eStrukturStep = eStrukturStep.Namen

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
            ' ')' and brackets fall through to the outer Select, where ')' ends the list.
            If Step_ = eStrukturStep.Parameter Then
                Select Case Me.Token
                    Case ADLexerToken.RundeKlammer_Zu
                        Parameters = Parameters.Trim
                        If Parameters <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                            array = False
                        End If
                        Exit Select
                    Case ADLexerToken.Symbol
                        If Me.TokenString = "," Then
                            Parameters = Parameters.Trim
                            If Parameters <> "" Then
                                ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                                array = False
                            End If
                            Parameters = ""
                            Continue Do
                        End If
                    Case ADLexerToken.EckigeKlammer_Auf, ADLexerToken.EckigeKlammer_Zu
                        array = True

                    Case Else
                        Parameters &= Me.TokenString
                        Continue Do
                End Select
            End If

            Select Case Me.Token
                Case ADLexerToken.Function, ADLexerToken.Variable, ADLexerToken.NormalerText, ADLexerToken.DeklarationFunction
                    If Step_ = eStrukturStep.Namen Then
                        ClStrukturEintrag.Name = Me.TokenString
                        ClStrukturEintrag.VonZeile = StartPos.Y
                        ClStrukturEintrag.BisZeile = StartPos.Y
                        Step_ = eStrukturStep.Klammer
                        Struktur.Eintragen(ClStrukturEintrag)
                        LokaleDimDefineListe.Clear()
                    End If
                Case ADLexerToken.RundeKlammer_Auf
                    Step_ = eStrukturStep.Parameter
                    Parameters = ""
                    Continue Do
                Case ADLexerToken.RundeKlammer_Zu
                    Step_ = eStrukturStep.Beenden
                    Continue Do
                Case ADLexerToken.[Rem]
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False

    End Function

    ''' <summary>
    ''' Like the library form, but parameter text is built only from identifier tokens, so each
    ''' parameter is just its name; a bracket anywhere in it marks an array. A comment on the row
    ''' can set &lt;HIDE&gt; or &lt;LOCAL&gt; on the routine.
    ''' </summary>
    Public Function ParseSubDeclaration() As Boolean

        Dim StartPos As Point = Me.CurrentPosition
        Dim Parameters As String = ""
        Dim array As Boolean = False

        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Sub, StartPos.Y + 1, False)
        If InfoTexte.Zeile = Me.lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Me.Outlines)
            InfoTexte = New ClassInfoTexte
        End If

        Dim Step_ As eStrukturStep = eStrukturStep.Namen

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
            If Step_ = eStrukturStep.Parameter Then
                Select Case Me.Token
                    Case ADLexerToken.RundeKlammer_Zu
                        If Parameters <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                        End If
                        Parameters = ""
                        array = False
                        Step_ = eStrukturStep.Beenden
                        Exit Select
                    Case ADLexerToken.Function, ADLexerToken.Variable, ADLexerToken.NormalerText
                        Parameters &= Me.TokenString
                        Continue Do
                    Case ADLexerToken.Symbol
                        If (Me.TokenString = ",") And (Parameters <> "") Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                            Parameters = ""
                            array = False
                        End If
                        Continue Do
                    Case ADLexerToken.EckigeKlammer_Auf, ADLexerToken.EckigeKlammer_Zu
                        array = True
                        Continue Do
                End Select
            End If

            Select Case Me.Token
                Case ADLexerToken.Function, ADLexerToken.Variable, ADLexerToken.NormalerText
                    If Step_ = eStrukturStep.Namen Then
                        ClStrukturEintrag.Name = Me.TokenString
                        ClStrukturEintrag.VonZeile = StartPos.Y
                        ClStrukturEintrag.BisZeile = StartPos.Y
                        Step_ = eStrukturStep.Klammer
                        Struktur.Eintragen(ClStrukturEintrag)
                        LokaleDimDefineListe.Clear()
                    End If
                Case ADLexerToken.RundeKlammer_Auf
                    Step_ = eStrukturStep.Parameter
                    Continue Do
                Case ADLexerToken.RundeKlammer_Zu
                    Step_ = eStrukturStep.Beenden
                    Continue Do
                Case ADLexerToken.[Rem]
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False

    End Function
    ''' <summary>
    ''' Closes the open routine. Its end row is stored, and a routine spanning several rows gets an
    ''' outline from the end of its header to the end of this row. Each queued local or parameter
    ''' takes the routine's row range as its scope. A one-row routine keeps its locals queued until
    ''' the next header clears them. The method always advances one token and clears the open
    ''' routine.
    ''' </summary>
    Public Function ParseEndSubFunctionDeclaration() As Boolean
        If Not ClStrukturEintrag Is Nothing Then
            Dim tx As String
            ClStrukturEintrag.BisZeile = Me.CurrentPosition.Y
            If ClStrukturEintrag.VonZeile <> ClStrukturEintrag.BisZeile Then

                Try
                    tx = Strings(ClStrukturEintrag.VonZeile)
                    If ClStrukturEintrag.VonZeile >= 0 Then
                        OutlinesAdd( _
                            New OutlineRange(New Point(tx.Length, ClStrukturEintrag.VonZeile), _
                            New Point(Me.source.Length, ClStrukturEintrag.BisZeile), 0, "..."))
                    End If
                Catch ex As Exception

                End Try
                For Each Eintrag As ClassStruktur.ClassStrukturEintrag In LokaleDimDefineListe
                    Eintrag.VonZeile = ClStrukturEintrag.VonZeile 'lokale Variablen gelten nur in diesem Block
                    Eintrag.BisZeile = ClStrukturEintrag.BisZeile
                Next
                LokaleDimDefineListe.Clear()
            End If
        End If
        ClStrukturEintrag = Nothing
        MoveNext()
        Return True

    End Function

    ''' <summary>
    ''' Function header: like ParseSubDeclaration, plus a return type read from the first reserved
    ''' word or identifier after the closing ')'.
    ''' </summary>
    Public Function ParseFunctionDeclaration() As Boolean

        Dim StartPos As Point = Me.CurrentPosition
        Dim Parameters As String = ""
        Dim array As Boolean = False

        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Function, StartPos.Y + 1, False)
        If InfoTexte.Zeile = Me.lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Me.Outlines)
            InfoTexte = New ClassInfoTexte
        End If

        Dim Step_ As eStrukturStep = eStrukturStep.Namen

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
            If Step_ = eStrukturStep.Parameter Then
                Select Case Me.Token
                    Case ADLexerToken.RundeKlammer_Zu
                        If Parameters <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                        End If
                        Parameters = ""
                        array = False
                        Step_ = eStrukturStep.Beenden
                        Exit Select
                    Case ADLexerToken.Function, ADLexerToken.Variable, ADLexerToken.NormalerText
                        Parameters &= Me.TokenString
                        Continue Do
                    Case ADLexerToken.Symbol
                        If (Me.TokenString = ",") And (Parameters <> "") Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                            Parameters = ""
                            array = False
                        End If
                        Continue Do
                    Case ADLexerToken.EckigeKlammer_Auf, ADLexerToken.EckigeKlammer_Zu
                        array = True
                        Continue Do
                End Select
            End If

            Select Case Me.Token
                Case ADLexerToken.RundeKlammer_Auf
                    Step_ = eStrukturStep.Parameter
                    Continue Do
                Case ADLexerToken.RundeKlammer_Zu
                    Step_ = eStrukturStep.Rueckgabewert
                    Continue Do
                Case ADLexerToken.ReserviertesWort
                    If Step_ = eStrukturStep.Rueckgabewert Then
                        ClStrukturEintrag.RueckgabeTyp = Me.TokenString
                        Step_ = eStrukturStep.Beenden
                    End If

                Case ADLexerToken.Sub, ADLexerToken.Variable, ADLexerToken.NormalerText
                    Select Case Step_
                        Case eStrukturStep.Namen
                            ClStrukturEintrag.Name = Me.TokenString
                            ClStrukturEintrag.VonZeile = StartPos.Y
                            ClStrukturEintrag.BisZeile = StartPos.Y
                            Step_ = eStrukturStep.Klammer
                            Struktur.Eintragen(ClStrukturEintrag)
                            LokaleDimDefineListe.Clear()
                        Case eStrukturStep.Rueckgabewert
                            ClStrukturEintrag.RueckgabeTyp = Me.TokenString
                            Step_ = eStrukturStep.Beenden
                    End Select

                Case ADLexerToken.[Rem]
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False

    End Function
    ''' <summary>
    ''' Library function header: library-style parameters, with the return type read after ')'.
    ''' </summary>
    Public Function ParseLibFunctionDeclaration() As Boolean
        Dim StartPos As Point = Me.CurrentPosition
        Dim Parameters As String = ""
        Dim array As Boolean = False

        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Function, StartPos.Y + 1, True)
        If InfoTexte.Zeile = Me.lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Me.Outlines)
            InfoTexte = New ClassInfoTexte
        End If

        Dim Step_ As eStrukturStep = eStrukturStep.Namen

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
            If Step_ = eStrukturStep.Parameter Then
                Select Case Me.Token
                    Case ADLexerToken.RundeKlammer_Zu
                        Parameters = Parameters.Trim
                        If Parameters <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                            array = False
                        End If

                        Exit Select
                    Case ADLexerToken.Symbol
                        If Me.TokenString = "," Then
                            Parameters = Parameters.Trim
                            If Parameters <> "" Then
                                ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(Parameters, Me.CurrentPosition.Y + 1, array))
                                array = False

                            End If
                            Parameters = ""
                            Continue Do
                        End If
                    Case ADLexerToken.EckigeKlammer_Auf, ADLexerToken.EckigeKlammer_Zu
                        array = True

                    Case Else
                        Parameters &= Me.TokenString
                        Continue Do
                End Select
            End If

            Select Case Me.Token
                Case ADLexerToken.RundeKlammer_Auf
                    Step_ = eStrukturStep.Parameter
                    Continue Do
                Case ADLexerToken.RundeKlammer_Zu
                    Step_ = eStrukturStep.Rueckgabewert
                    Continue Do
                Case ADLexerToken.ReserviertesWort
                    If Step_ = eStrukturStep.Rueckgabewert Then
                        ClStrukturEintrag.RueckgabeTyp = Me.TokenString
                        Step_ = eStrukturStep.Beenden
                    End If

                Case ADLexerToken.Sub, ADLexerToken.Variable, ADLexerToken.NormalerText
                    If Step_ = eStrukturStep.Namen Then
                        ClStrukturEintrag.Name = Me.TokenString
                        ClStrukturEintrag.VonZeile = StartPos.Y
                        ClStrukturEintrag.BisZeile = StartPos.Y
                        Step_ = eStrukturStep.Klammer
                        Struktur.Eintragen(ClStrukturEintrag)
                        LokaleDimDefineListe.Clear()
                    End If

                Case ADLexerToken.[Rem]
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False

    End Function
#End Region

#Region "Define"
    ''' <summary>
    ''' Reads a #Define or #Const row; the token text decides which. The first name-like token is
    ''' the name, and everything after it up to ':' or a comment is collected as the value. The
    ''' value is stored trimmed in Finally, so early exits keep it. Example: #Define LIMIT 100 '
    ''' &lt;HIDE&gt; gives name LIMIT, value "100", hidden.
    ''' </summary>
    Public Function ParseDefineDeclaration() As Boolean
        Dim StartPos As Point = Me.CurrentPosition
        Dim ClStrukturEintrag As ClassStruktur.ClassStrukturEintrag = Nothing
        Dim Wert As String = ""

        Dim Step_ As eStrukturStep = eStrukturStep.Namen
        Dim Type As ClassStruktur.eStrukturEintragTyp = ClassStruktur.eStrukturEintragTyp.Define
        If Me.TokenString.ToUpper = "#CONST" Then
            Type = ClassStruktur.eStrukturEintragTyp.Const
        End If
        Try
            Do Until Me.Eof
                MoveNext()
                If Me.CurrentPosition.Y <> StartPos.Y Then Return False

                Select Case Me.Token
                    Case ADLexerToken.Symbol
                        If Me.TokenString = ":" Then Return False
                    Case ADLexerToken.Variable, ADLexerToken.NormalerText _
                    , ADLexerToken.DeklarationSub, ADLexerToken.DeklarationFunction, ADLexerToken.DeklarationDefines
                        If Step_ = eStrukturStep.Namen Then
                            ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag(Me.TokenString, Type, StartPos.Y + 1, False)
                            If InfoTexte.Zeile = Me.lineIndex - 1 Then
                                ClStrukturEintrag.InfoTexte = InfoTexte
                                InfoTexte.Outline(Me.Outlines)
                                InfoTexte = New ClassInfoTexte
                            End If
                            Struktur.Eintragen(ClStrukturEintrag)
                            Step_ = eStrukturStep.Wert

                            Continue Do
                        End If
                    Case ADLexerToken.[Rem]
                        If Not ClStrukturEintrag Is Nothing Then
                            Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
                        End If
                        ' After a comment, the rest of the row is only skipped, so the comment
                        ' text never enters the value.
                        Do Until Me.Eof
                            MoveNext()
                            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
                        Loop

                End Select
                ' Spaces, symbols, numbers and name-like tokens after the name all go into the
                ' value.
                Wert &= Me.TokenString

            Loop
        Finally
            If ClStrukturEintrag IsNot Nothing Then
                ClStrukturEintrag.Wert = (Wert.Trim)
            End If
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Skips the #include row; the file name itself is captured during lexing by doLexInclude.
    ''' </summary>
    Public Function ParseIncludeDeclaration() As Boolean
        Dim StartPos As Point = Me.CurrentPosition

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
        Loop
        Return False

    End Function

#Region "Compiler Direktiven"
    ''' <summary>
    ''' Kinds handled by ParseIndent; also stored as the values of ContentDivider entries.
    ''' </summary>
    Public Enum eParseIndent
        [If]
        [Else]
        [Endif]
        [Select]
        Endselect
        [Case]
        [For]
        [Next]
        [Do]
        [Until]
        Abschnitte
        [Sub]
        [Function]
        Endsub
        Endfunction
        [REGION]
        inline
        inline_end
    End Enum

    ''' <summary>
    ''' Consumes tokens until the row changes.
    ''' </summary>
    Public Function ParseBisNaechsteZeile() As Boolean
        Dim StartPos As Point = Me.CurrentPosition

        Do Until Me.Eof
            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then Return False
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Evaluates "#If Processor = a, b, ..." (Prozessor is accepted too). Values map to the codes
    ''' kept on DefineProzessorStack: T2, T4, T5 and T8 to TR; ADSP to T9 and T10; T9 to T12 and
    ''' T121 to themselves; each code is added once. Example: "#If Processor = T11, T12 Then" pushes
    ''' "T11 T12" and returns True. Any other condition pushes a copy of the current top and returns
    ''' False. Either way the row is consumed.
    ''' </summary>
    Public Function ParseCompilerDirectiveIf() As Boolean

        Dim StartPos As Point = Me.CurrentPosition
        Dim Prozessor As Boolean = False

        Dim Step_ As eStrukturStep = eStrukturStep.Prozessor
        Dim Direktive As String = ""
        Do Until Me.Eof

            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then
                If Prozessor And Prozessor_aktiv(Me.Prozessor) Then
                    DefineProzessorStack.Push(Direktive.Trim)
                    Return True
                Else
                    DefineProzessorStack.Push(DefineProzessorStack.Peek)
                    Return False
                End If
            End If
            ' Once the scan has ended, tokens are still read until the row changes.
            If Step_ = eStrukturStep.Beenden Then Continue Do
            Select Case Me.Token
                Case ADLexerToken.ReserviertesWort, ADLexerToken.alteReserviertesWort
                    If Step_ = eStrukturStep.Prozessor Then
                        ' Any other first keyword ends the scan.
                        If (Me.TokenString.ToLower <> "Prozessor".ToLower) And (Me.TokenString.ToLower <> "Processor".ToLower) Then
                            Step_ = eStrukturStep.Beenden
                        Else
                            Prozessor = True
                            Step_ = eStrukturStep.Gleichheitszeichen
                        End If
                    End If
                Case ADLexerToken.Symbol
                    Select Case Step_
                        Case eStrukturStep.Gleichheitszeichen
                            If Prozessor Then
                                If Me.TokenString = "=" Then
                                    Step_ = eStrukturStep.ProzessorWert
                                    Continue Do

                                End If
                                Step_ = eStrukturStep.Beenden
                            Else
                                Step_ = eStrukturStep.Beenden
                            End If
                        Case eStrukturStep.Komma
                            If Me.TokenString = "," Then
                                Step_ = eStrukturStep.ProzessorWert
                                Continue Do
                            End If
                    End Select
            End Select
            If Step_ = eStrukturStep.ProzessorWert Then
                If Prozessor Then

                    If Me.TokenString.Trim <> "" Then

                        Select Case Me.TokenString.ToUpper
                            Case "T2", "T4", "T5", "T8"
                                If Direktive.IndexOf("TR") < 0 Then Direktive &= " TR"

                            Case "ADSP"
                                If Direktive.IndexOf("T9") < 0 Then Direktive &= " T9"
                                If Direktive.IndexOf("T10") < 0 Then Direktive &= " T10"
                            Case "T9", "T10", "T11", "T12", "T121"
                                ' A space is appended on both sides of the check, so T12 is not
                                ' found inside T121.
                                If (Direktive & " ").IndexOf(Me.TokenString.ToUpper & " ") < 0 Then
                                    Direktive &= " " & Me.TokenString.ToUpper
                                End If
                        End Select
                        Step_ = eStrukturStep.Komma
                    End If
                Else
                    Step_ = eStrukturStep.Beenden
                End If
            End If

        Loop
        ' Reached only at the end of the text, without pushing anything.
        Return (Prozessor And Prozessor_aktiv(Me.Prozessor))

    End Function
    ''' <summary>
    ''' Alternative scan: pushes a code for the first processor value only (ADSP as "T9 T10"),
    ''' pushes an empty entry for conditions that are not about the processor, and always returns
    ''' False.
    ''' </summary>
    Public Function ParseCompilerDirectiveIf_alt() As Boolean

        Dim StartPos As Point = Me.CurrentPosition
        Dim Step_ As eStrukturStep = eStrukturStep.Prozessor

        Do Until Me.Eof

            MoveNext()
            If Me.CurrentPosition.Y <> StartPos.Y Then
                Return False
            End If
            If Step_ = eStrukturStep.Beenden Then Continue Do

            Select Case Me.Token
                Case ADLexerToken.ReserviertesWort
                    If Step_ = eStrukturStep.Prozessor Then
                        If (Me.TokenString.ToLower <> "Prozessor".ToLower) And (Me.TokenString.ToLower <> "Processor".ToLower) Then
                            DefineProzessorStack.Push("")
                            Step_ = eStrukturStep.Beenden
                        Else
                            Step_ = eStrukturStep.Gleichheitszeichen
                        End If
                    End If
                Case ADLexerToken.Symbol
                    If Me.TokenString = "=" Then
                        Step_ = eStrukturStep.ProzessorWert
                        Continue Do
                    End If
                    Step_ = eStrukturStep.Beenden
                    DefineProzessorStack.Push("")
            End Select

            If Step_ = eStrukturStep.ProzessorWert AndAlso Me.TokenString.Trim <> "" Then
                Dim Direktive$ = ""
                Select Case Me.TokenString.ToUpper
                    Case "T2", "T4", "T5", "T8" : Direktive = "TR"
                    Case "ADSP" : Direktive = "T9 T10"
                    Case "T9", "T10", "T11", "T12", "T121" : Direktive = Me.TokenString.ToUpper
                End Select
                DefineProzessorStack.Push(Direktive)
                Step_ = eStrukturStep.Beenden
            End If
        Loop

        Return False
    End Function

    ''' <summary>
    ''' Replaces the stack top with the codes it does not contain, taken from TR T9 T10 T11 T12
    ''' T121. Each code is removed together with its trailing space, so removing T12 leaves T121
    ''' intact: a top of "T11 T12" becomes "TR T9 T10 T121". A top that already holds every code
    ''' stays as it is. Returns True when the top was non-empty, after consuming the row.
    ''' </summary>
    Public Function ParseCompilerDirectiveElse() As Boolean
        Dim Direktive As String = ""
        Dim iEnd As Boolean = False
        If DefineProzessorStack.Count > 0 Then Direktive = DefineProzessorStack.Peek
        If Direktive <> "" Then
            iEnd = True
            Dim s As String = "TR T9 T10 T11 T12 T121 "
            Dim ze As String() = Direktive.Split(" ".ToCharArray)
            For Each z As String In ze
                s = s.Replace(z.Trim & " ", "")
            Next
            s = s.Trim
            If s <> "" Then
                If DefineProzessorStack.Count > 0 Then DefineProzessorStack.Pop()
                DefineProzessorStack.Push(s.Trim)
            End If
        End If
        Dim StartPos As Point = Me.CurrentPosition

        Do Until Me.Eof
            If Me.CurrentPosition.Y <> StartPos.Y Then
                Return iEnd
            End If
            MoveNext()
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Pops the #If's stack entry and returns True when it held processor codes; the row is
    ''' consumed first.
    ''' </summary>
    Public Function ParseCompilerDirectiveEndif() As Boolean
        Dim iEnd As Boolean = False

        If DefineProzessorStack.Count > 0 Then If DefineProzessorStack.Pop() <> "" Then iEnd = True

        Dim StartPos As Point = Me.CurrentPosition

        Do Until Me.Eof
            If Me.CurrentPosition.Y <> StartPos.Y Then
                Return iEnd
            End If
            MoveNext()
        Loop
        Return iEnd
    End Function
#End Region

#End Region

#Region "Quellcode-Parser"
    ''' <summary>
    ''' Returns True for every processor name, so any processor condition counts as active.
    ''' </summary>
    Private Function Prozessor_aktiv(ByVal Pr As String) As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Stack.ToArray lists entries from top to bottom, so this returns the innermost non-empty code
    ''' list, or "" if there is none.
    ''' </summary>
    Private Function aktiver_Prozessor() As String
        Dim s() As String = DefineProzessorStack.ToArray
        If s Is Nothing Then Return ""
        For Each d As String In s
            If d <> "" Then Return d
        Next
        Return ""
    End Function

#End Region

#End Region

#End Region

    ''' <summary>
    ''' Scans the whole text for lines holding a number, at least one global variable numbered 1-80,
    ''' 101-180 (FPar) or 1001-1200 in the table, and a comment. For each, Scan receives the number, the comment
    ''' without its first character, and the variable numbers. Only the first number of a line
    ''' counts, and all state resets on each new line.
    ''' </summary>
    Public Sub ParseParFPars(ByVal Scan As ClassParFParScan)

        Dim par As New List(Of Integer)
        Dim index As Integer = -1
        Dim line As Integer = 0
        ' Rewinds the tokenizer so the scan covers the text from its first token.
        MyBase.Reset()
        Dim Num As Integer
        Do Until Me.Eof
            Select Case Me.Token
                ' The keyword table lexes Par_n, FPar_n and Data_n as reserved words; the global
                ' variable table tells them from the other words.
                Case ADLexerToken.GlobaleVariable, ADLexerToken.ReserviertesWort
                    If SyntaxTabellen.GlobaleVariablen.inTable(Me.TokenString, Num) Then
                        Select Case Num
                            Case 1 To 80, 101 To 180
                                par.Add(Num)
                            Case 1001 To 1200
                                par.Add(Num)
                        End Select
                    End If
                Case ADLexerToken.Zahl
                    ' Only the first number of a row is kept. TryParse leaves 0 on failure (hex or
                    ' exponent literals), so the value is set back to -1, meaning none found yet.
                    If index = -1 AndAlso Not Integer.TryParse(Me.TokenString, index) Then index = -1

                Case ADLexerToken.[Rem]
                    If (par.Count > 0) AndAlso (index <> -1) Then
                        Scan.Eintragen(index, Me.TokenString.Remove(0, 1).Trim, par)
                        index = -1
                        par.Clear()
                    End If

            End Select

            ' The row check follows MoveNext, so state is cleared as soon as the next token lies
            ' on another row.
            MoveNext()
            If Me.CurrentPosition.Y <> line Then
                par.Clear()
                index = -1
                line = Me.CurrentPosition.Y
            End If

        Loop

    End Sub

    Public Overloads Overrides Sub ReparseText()

        If _imDrucken Then Return
        If Not rec Then
            rec = True
            Try

                If pSyntaxedit IsNot Nothing Then

                    If Not _DeklarationenNichtScannen Then
                        DefineProzessorStack.Clear()
                        ToDoListe.Clear()
                        ' The outermost entry selects every processor, so a #Else or a
                        ' non-processor #If always has a top to work from.
                        DefineProzessorStack.Push("T9 T10 T11 T12 T121 TR")
                        AddIncludes = True
                        Reset()
                        MoveNext()
                        ParseUnit()
                        AddIncludes = False

                        IncludeStrukturListe.Clear()
                        IncludeStrukturListe.Add(Struktur)
                        IncludeStrukturListe.AddRange(Systemliste)

                        ' Passing Me._Prozessor means OpenIncludes sees no processor change and
                        ' does not start another reparse.
                        OpenIncludes(New System.Collections.Generic.List(Of String), IncludeStrukturListe, Me._Prozessor)
                        RaiseEvent NeueToDoListe(ToDoListe)
                    Else
                        IncludeStrukturListe.Clear()
                        IncludeStrukturListe.Add(Struktur)
                        IncludeStrukturListe.AddRange(Systemliste)
                    End If
                Else
                    IncludeStrukturListe.Clear()
                    IncludeStrukturListe.Add(Struktur)
                    IncludeStrukturListe.AddRange(Systemliste)
                End If
                MyBase.ReparseText()

            Finally
                rec = False
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Raises eventOpenInclude for each queued include except the document's own file name, passing
    ''' the shared lists so handlers can append to them. A changed processor is stored and a reparse
    ''' is requested; when the call comes from ReparseText, the rec guard makes that nested call
    ''' return at once. Handler exceptions are swallowed, so one failing include does not stop the
    ''' others.
    ''' </summary>
    Public Sub OpenIncludes(ByVal Includeliste As System.Collections.Generic.List(Of String), ByVal IncludeStrukturListe As System.Collections.Generic.List(Of ClassStruktur), ByVal Prozessor As String)
        If Me._Prozessor <> Prozessor Then
            Me._Prozessor = Prozessor
            Me.ReparseText()
        End If
        For Each Include As String In ArrayListIncludes

            Try
                If Include <> Struktur.Filename Then
                    RaiseEvent eventOpenInclude(Include, Includeliste, IncludeStrukturListe, Prozessor)

                End If
            Catch ex As Exception
            End Try
        Next

    End Sub

End Class

End Namespace
