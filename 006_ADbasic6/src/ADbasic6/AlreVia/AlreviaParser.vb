' Lexes and parses ADbasic source for a QWhale SyntaxEdit. The lexer procedures registered in
' InitLexer return ADLexerToken values, and GetLexerStyle turns them into style indices through
' Stylestable, whose targets follow the AddStyle order in InitStyles. ReparseText resets the
' shared state, seeds DefineProzessorStack and runs ParseUnit over the token stream. It then
' rebuilds IncludeStrukturListe from this file's Struktur followed by the shared Systemliste, and
' raises events for the include files noted while lexing. ParseUnit sends each line to a
' declaration parser that fills Struktur and to ParseIndent, which fills the per-line Indents
' array behind GetSmartIndent, CodeBlock, the outline ranges and the block highlight. When custom
' drawing is on, identifiers are coloured at paint time through SucheIdentifier rather than by the
' lexer.
Option Strict Off
Imports QWhale.Editor
Imports QWhale.Syntax
Imports QWhale.Syntax.CodeCompletion
Imports QWhale.Syntax.Lexer
Imports QWhale.Common
Imports QWhale.Editor.TextSource
Imports System.ComponentModel
Imports QWhale.Syntax.Parsers


Namespace ADbasic6.AlreVia

''' <summary>
''' Many members read pSyntaxedit directly, so the Syntaxedit property is expected to be assigned
''' before styles, outlines or line marks are used; the line style IDs it registers stay -1 until
''' then.
''' </summary>
<ToolboxItem(True), ToolboxBitmap(GetType(AlreviaParser), "Symbol.bmp")> _
Public Class AlreviaParser
    Inherits QWhale.Syntax.SyntaxParser

#Region "Allgemeine Enums"
    ''' <summary>
    ''' Chooses which board structure AlreViaSystem puts between the system and project structures;
    ''' TiCo has no case there, so only those two structures are added for it.
    ''' </summary>
    Public Enum eAlreviaSystem
        L16
        Gold
        GoldII
        Karte
        Pro
        TiCo
    End Enum

    ''' <summary>
    ''' States of the small per-line state machines in the Parse*Declaration and directive parsers;
    ''' each parser moves through its own subset, and a state no case handles simply ignores further
    ''' tokens.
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
        At
        KeinNamen
        Komma
    End Enum

    ''' <summary>
    ''' Chooses the branch in ParseIndent; REGION has an empty branch, so passing it only skips the
    ''' rest of the line.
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
        Until
        Abschnitte
        [Sub]
        [Function]
        Endsub
        Endfunction
        REGION
        inline
        inline_end
    End Enum
#End Region

    Private prevPosition As Point

    ''' <summary>
    ''' Processor name handed on to OpenIncludes and the include event; OpenIncludes reparses
    ''' whenever it is called with a different name.
    ''' </summary>
    Private _Prozessor As String = "TiCo"

#Region "Definition Dim object"
    ''' <summary>
    ''' doLexInclude compares the upper-cased extension with StartsWith, so both ".TL" and longer
    ''' extensions such as ".TLB" get "Info" appended to the recorded include name.
    ''' </summary>
    Private LibExtension As String = ".TL"
#End Region

#Region "Declaration AlreviaParser"

    ''' <summary>
    ''' When True, ReparseText skips ParseUnit and LexReservierteWorte stops resolving identifiers
    ''' against the structures; it is set through DisableParsing.
    ''' </summary>
    Private _DeklarationenNichtScannen As Boolean = False
    ''' <summary>
    ''' Backing field of BenutzeCustomDraw; LexReservierteWorte resolves identifiers only while it
    ''' is False, and FormatOutlineHint clears it for the duration of its own lexing pass.
    ''' </summary>
    Public _BenutzeCustomDraw As Boolean = False


    ''' <summary>
    ''' Start column of the currently open '&lt;Region&gt; comment;
    ''' REGION_Outline_DESCRIPTION_Suchen always sets it to 0.
    ''' </summary>
    Private REGION_Outline_von_X As Integer

    ''' <summary>
    ''' Line of the open '&lt;Region&gt; comment, or -1 when none is open; ParseUnit resets it, and
    ''' an '&lt;Endregion&gt; is only honoured while it is not -1.
    ''' </summary>
    Private REGION_Outline_von_Y As Integer = -1
    ''' <summary>
    ''' Whole source line of the '&lt;Region&gt; comment, later shown with " ..." as the collapsed
    ''' outline text.
    ''' </summary>
    Private REGION_Outline_Text As String
    Private istLibINFO As Boolean = False


#End Region

#Region "ToDoliste"
    ''' <summary>
    ''' Filled by SucheToDo while comments are lexed, cleared at the start of each parsing
    ''' ReparseText and published through NeueToDoListe afterwards.
    ''' </summary>
    Public ToDoListe As New List(Of ClassToDo)
    Public Event NeueToDoListe(ToDoListe As List(Of ClassToDo))
#End Region

    ''' <summary>
    ''' Raised by Projekt_Includes_eintragen after the shared project structure has been cleared, so
    ''' handlers can refill it.
    ''' </summary>
    Public Event getProjektIncludes(ByVal Struktur As ClassStruktur)
    ''' <summary>
    ''' Shared by all parser instances; only when True does SmartFormatLine run ClassSmartFormat
    ''' before the base formatting.
    ''' </summary>
    Public Shared SmartFormatSourceCode As Boolean = False
    ''' <summary>
    ''' Passed unchanged to ClassSmartFormat.SmartFormatLine as its comment alignment argument.
    ''' </summary>
    Public Shared AlignCommentPosition As Integer = -1

    ''' <summary>
    ''' Collects ''' description lines; a Dim, Sub, Function or Define on the following line takes
    ''' it over, and a fresh object replaces it.
    ''' </summary>
    Private InfoTexte As New ClassInfoTexte
    ''' <summary>
    ''' Set by a comment containing "&lt;SMARTFORMAT OFF" during ParseUnit and cleared at the start
    ''' of each ParseUnit, so one such comment stops ClassSmartFormat for the whole document.
    ''' </summary>
    Public SmartFormatOFF As Boolean = False

    ''' <summary>
    ''' While True, ReparseText returns immediately, so the outlines that Drucken_einschalten
    ''' shifted for printing are not rebuilt.
    ''' </summary>
    Private _imDrucken As Boolean = False

    ''' <summary>
    ''' One entry per open #If: a space-separated processor list or "" for non-processor conditions;
    ''' #Else replaces the top entry and #Endif pops it, above a base entry pushed by ReparseText.
    ''' </summary>
    Private DefineProzessorStack As New Stack(Of String)
    ''' <summary>
    ''' Declarations of this file; ReparseText always puts it first in IncludeStrukturListe, and
    ''' SucheIdentifier treats it as the own structure.
    ''' </summary>
    Public Struktur As New ClassStruktur

    ''' <summary>
    ''' The Sub or Function whose body is being parsed, Nothing outside one; Dim and Label entries
    ''' made while it is set go into LokaleDimDefineListe.
    ''' </summary>
    Private ClStrukturEintrag As ClassStruktur.ClassStrukturEintrag
    ''' <summary>
    ''' Locals and parameters of the current routine; ParseEndSubFunctionDeclaration copies the
    ''' routine's line range onto each and then clears the list.
    ''' </summary>
    Private LokaleDimDefineListe As New List(Of ClassStruktur.ClassStrukturEintrag)

    ''' <summary>
    ''' Include file names noted while lexing, without duplicates from comment includes; cleared by
    ''' Reset, and OpenIncludes raises eventOpenInclude for each.
    ''' </summary>
    Public ArrayListIncludes As New List(Of String)
    Public Shared BinAlreviaSuper As Boolean = False
    ''' <summary>
    ''' When True, Zeile_ist_Inaktiv always answers False and ParseUnit never gives a line the
    ''' inactive style.
    ''' </summary>
    Public Shared disableIfProcessorBlockhighlighting As Boolean = False
    ''' <summary>
    ''' True only while ReparseText runs ParseUnit; doLexInclude records include names only then, so
    ''' the colouring pass of MyBase.ReparseText adds none.
    ''' </summary>
    Private AddIncludes As Boolean = False

    Friend WithEvents ImageList As System.Windows.Forms.ImageList
    Private components As System.ComponentModel.IContainer
    Private pSyntaxedit As QWhale.Editor.SyntaxEdit = Nothing

    ''' <summary>
    ''' Enabling hooks syntaxEdit_CustomDraw and disabling unhooks it; the document is then
    ''' reformatted and Notify called, because LexReservierteWorte colours identifiers only while
    ''' this is False.
    ''' </summary>
    Public Property BenutzeCustomDraw() As Boolean
        Get
            Return _BenutzeCustomDraw
        End Get
        Set(ByVal value As Boolean)
            _BenutzeCustomDraw = value
            If _BenutzeCustomDraw Then
                AddHandler pSyntaxedit.CustomDraw, AddressOf syntaxEdit_CustomDraw
            Else
                RemoveHandler pSyntaxedit.CustomDraw, AddressOf syntaxEdit_CustomDraw
            End If
            pSyntaxedit.Selection.SmartFormatDocument()
            Notify()
        End Set
    End Property

    ''' <summary>
    ''' Besides storing the flag, the setter drops the declaration structure, outlines and content
    ''' dividers, and reformats when an editor is attached, so stale folding and colouring disappear
    ''' at once.
    ''' </summary>
    Public Property DisableParsing() As Boolean
        Get
            Return _DeklarationenNichtScannen
        End Get
        Set(ByVal value As Boolean)
            _DeklarationenNichtScannen = value
            ResetSrukturInfo()
            Outlines.Clear()
            ContentDivider.Clear()
            If pSyntaxedit IsNot Nothing Then
                pSyntaxedit.Selection.SmartFormatDocument()
                Anzeige_Aktualisieren()
            End If
        End Set
    End Property

#Region "Drucken"
    Public Sub Drucken_einschalten(ByVal Markierung As Boolean)
        Dim ErsteZeile As Integer
        If Markierung Then
            _imDrucken = True
            ErsteZeile = Syntaxedit.Selection.SelectionRect.Y
            For Each Outline As QWhale.Syntax.OutlineRange In Outlines
                Outline.StartPoint = New Point(Outline.StartPoint.X, Outline.StartPoint.Y - ErsteZeile)
                Outline.EndPoint = New Point(Outline.EndPoint.X, Outline.EndPoint.Y - ErsteZeile)
            Next
            Anzeige_Aktualisieren()
        End If
    End Sub

    ''' <summary>
    ''' Only clears the flag; the shifted outlines stay until the next ReparseText rebuilds them.
    ''' </summary>
    Public Sub Drucken_ausschalten()
        _imDrucken = False
    End Sub
#End Region

    ''' <summary>
    ''' Stored on Struktur; Suche_Declaration combines it with Filename to build the path of the
    ''' file holding a declaration.
    ''' </summary>
    Public WriteOnly Property Pfad() As String
        Set(ByVal value As String)
            Struktur.Pfad = value
        End Set
    End Property

    ''' <summary>
    ''' OpenIncludes compares include names with this value so that a file never raises an include
    ''' event for itself.
    ''' </summary>
    Public WriteOnly Property Filename() As String
        Set(ByVal value As String)
            Struktur.Filename = value
        End Set
    End Property

    ''' <summary>
    ''' Notify, then FormatText on the text source, so the lexer recolours every line with the
    ''' current structures.
    ''' </summary>
    Public Sub Anzeige_Aktualisieren()
        Notify()
        CType(pSyntaxedit.Source, QWhale.Editor.TextSource.ITextParsing).FormatText()
    End Sub

#Region "Indents"

    ''' <summary>
    ''' One per source line. Level is the indent of the line itself, NextLevel the indent a
    ''' following line inherits, and Typ the construct that SucheTyp and CodeBlock use to pair
    ''' opening and closing lines.
    ''' </summary>
    Class cIndentpunkte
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
            [endselect]
            [for]
            [next]
            [do]
            [until]
            [sub]
            [endsub]
            [function]
            [endfunction]
            HashIf
            HashElse
            HashEndif
            [asm]
            [endasm]
            Abschnitte
        End Enum
    End Class
#End Region
    ''' <summary>
    ''' Line of the last include or import keyword; doLexInclude only turns text into an include
    ''' string while lexing is still on that line.
    ''' </summary>
    Private isIncludeZeile As Integer = -1

    Private _QuickInfoTips As Boolean = True
    Private _AutoIndent As Boolean = True

    ''' <summary>
    ''' Options are 21 plus bit 2 when AutoIndent and bit 32 when QuickInfoTips is on; with both on
    ''' the value is 21 Or 2 Or 32 = 55, with both off it stays 21.
    ''' </summary>
    Private Sub Options_Setzen()
        Options = CType(21 Or If(_AutoIndent, 2, 0) Or If(_QuickInfoTips, 32, 0), SyntaxOptions)
    End Sub

    <DefaultValue(True)>
    Public Property QuickInfoTips() As Boolean
        Get
            Return _QuickInfoTips
        End Get
        Set(ByVal value As Boolean)
            _QuickInfoTips = value
            Options_Setzen()
        End Set
    End Property

    <DefaultValue(True)>
    Public Property AutoIndent() As Boolean
        Get
            Return _AutoIndent
        End Get
        Set(ByVal value As Boolean)
            _AutoIndent = value
            Options_Setzen()
        End Set
    End Property

    ''' <summary>
    ''' Raised by OpenIncludes once per collected include; the lists are passed so handlers can add
    ''' the included structures and nested names.
    ''' </summary>
    Public Event eventOpenInclude(ByVal Datei As String, ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur), ByVal Prozessor As String)
    Public IncludeStrukturListe As New List(Of ClassStruktur)
    ''' <summary>
    ''' Shared by every parser instance and rebuilt only by AlreViaSystem; each ReparseText appends
    ''' its entries after the file's own Struktur.
    ''' </summary>
    Private Shared Systemliste As New List(Of ClassStruktur)

    ''' <summary>
    ''' Rebuilds the shared list in a fixed order: system structure, the board structure for System
    ''' if it has a case, then the project structure. The processor then selects which
    ''' SyntaxTabellen are built; a value without a case leaves the tables as they were. Example:
    ''' (Gold, T11) gives [system, Gold, project] and the T11 tables.
    ''' </summary>
    Public Shared Sub AlreViaSystem(System As eAlreviaSystem, Processor As ADbasic6.AlreVia.classSystemStruktur.eSystem)
        Systemliste.Clear()

        classSystemStruktur.System = Processor


        Systemliste.Add(classSystemStruktur.Struktur)
        Select Case System
            Case eAlreviaSystem.Gold
                Systemliste.Add(classGoldStruktur.Struktur)
            Case eAlreviaSystem.L16
                Systemliste.Add(classL16Struktur.Struktur)
            Case eAlreviaSystem.Karte
                Systemliste.Add(ADbasic6.AlreVia.classKartenStruktur.Struktur)
            Case eAlreviaSystem.GoldII
                Systemliste.Add(classGoldIIStruktur.Struktur)
            Case eAlreviaSystem.Pro
                Systemliste.Add(classProStruktur.Struktur)
        End Select
        Systemliste.Add(classProjectStruktur.Struktur)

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
        End Select
    End Sub

    ''' <summary>
    ''' The project structure is shared, so it is emptied before handlers of getProjektIncludes
    ''' refill it.
    ''' </summary>
    Private Sub Projekt_Includes_eintragen()
        classProjectStruktur.Struktur.Clear()
        RaiseEvent getProjektIncludes(classProjectStruktur.Struktur)
    End Sub

    ''' <summary>
    ''' Registers four line styles on the assigned editor and keeps their IDs for marking blocks,
    ''' inactive lines, errors and inline code; it then switches custom drawing on and hooks
    ''' KeyDown. Assigning an editor registers the styles on that editor.
    ''' </summary>
    <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
    Public Property Syntaxedit() As QWhale.Editor.SyntaxEdit
        Get
            Return pSyntaxedit
        End Get
        Set(ByVal Value As QWhale.Editor.SyntaxEdit)
            pSyntaxedit = Value
            If Value IsNot Nothing Then
                IDBlock = pSyntaxedit.LineStyles.AddLineStyle("Block",
                                                                Color.Empty,
                                                                Color.LightGray,
                                                                Color.Empty,
                                                                -1,
                                                                LineStyleOptions.BeyondEol)
                IDInaktiv = pSyntaxedit.LineStyles.AddLineStyle("Inaktiv",
                                                                Color.DimGray,
                                                                Color.Empty,
                                                                Color.Empty,
                                                                -1,
                                                                LineStyleOptions.BeyondEol)
                IDFehler = pSyntaxedit.LineStyles.AddLineStyle("Fehler",
                                                                Color.Empty,
                                                                Color.LightPink,
                                                                Color.Empty,
                                                                -1,
                                                                LineStyleOptions.None)
                IDInline = pSyntaxedit.LineStyles.AddLineStyle("Inline",
                                                                Color.DarkBlue,
                                                                Color.Empty,
                                                                Color.Empty,
                                                                -1,
                                                                LineStyleOptions.BeyondEol)
                BenutzeCustomDraw = True
                AddHandler CType(pSyntaxedit, Control).KeyDown, AddressOf SyntaxEdit_KeyDown
            End If
        End Set
    End Property

    ''' <summary>
    ''' Scans every line style of the source on each call, so cost grows with the number of styled
    ''' lines; a line counts as inactive when it carries either the inactive or the inline style.
    ''' </summary>
    Private Function Zeile_ist_Inaktiv(ByVal Index As Integer) As Boolean
        If disableIfProcessorBlockhighlighting Then Return False
        Dim lineStyle As LineStyle
        For Each lineStyle In Syntaxedit.Source.LineStyles
            If lineStyle.Line = Index And _
             (lineStyle.Index = IDInaktiv Or lineStyle.Index = IDInline) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Enter triggers a full SmartFormatDocument, so indentation of the new line and its neighbours
    ''' follows the Indents of the last parse.
    ''' </summary>
    Private Sub SyntaxEdit_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Enter Then

            Syntaxedit.Selection.SmartFormatDocument()
        End If
    End Sub

    Protected Overrides Sub InitStyles()
        ' Switches the editor library's built-in strings to German before the styles are added.
        QWhale.Common.StringConsts.Localize(New System.Globalization.CultureInfo("de"))
        ' The order of the AddStyle calls fixes the style indices. AlreviaStyles must list them
        ' in the same order, e.g. "Standard Text" is index 5 = NormalerText. LoadStylesFrom and
        ' syntaxEdit_CustomDraw rely on this.
        AddStyle("@Spaces", System.Drawing.Color.Empty)
        AddStyle("Symbols", System.Drawing.Color.Gray)
        AddStyle("Numbers", System.Drawing.Color.SeaGreen, System.Drawing.FontStyle.Bold, False)
        AddStyle("Comments", System.Drawing.Color.DimGray, System.Drawing.FontStyle.Italic, True)
        AddStyle("Strings", System.Drawing.Color.IndianRed, System.Drawing.FontStyle.Regular, True)
        AddStyle("Standard Text", System.Drawing.Color.Black)
        AddStyle("ADbasic Sections", System.Drawing.Color.DarkBlue, System.Drawing.FontStyle.Bold, False)
        AddStyle("Compiler Directives", System.Drawing.Color.DarkMagenta, System.Drawing.FontStyle.Bold, False)
        AddStyle("Reserved Keywords", System.Drawing.Color.Blue)
        AddStyle("External Keywords", System.Drawing.Color.DarkRed, System.Drawing.FontStyle.Bold, False)
        AddStyle("Defined Names", System.Drawing.Color.DarkOliveGreen)
        AddStyle("Local Variables", System.Drawing.Color.DarkRed)
        AddStyle("Global Variables", System.Drawing.Color.Black, System.Drawing.FontStyle.Bold, False)
        AddStyle("Sub Names", System.Drawing.Color.DarkRed)
        AddStyle("Function Names", System.Drawing.Color.DarkRed)

        AddStyle("Tracesymbol", System.Drawing.Color.BlueViolet, System.Drawing.FontStyle.Bold, False)
        AddStyle("@oldReserved Keywords", System.Drawing.Color.BlueViolet)
        AddStyle("@ParameterinfoFett", System.Drawing.Color.Black, System.Drawing.FontStyle.Bold, False)
        ' Stylestable is shared and built only by the first instance; later instances reuse it,
        ' which is safe only because every instance adds its styles in the same order.
        initLexer_To_Styles_Table()
    End Sub

    Public Sub LoadStylesFrom(Parser As AlreviaParser)
        Dim startStyle As Integer = 0
        For index As Integer = startStyle To Scheme.Styles.Count - 1
            Scheme.Styles(index).Assign(Parser.Scheme.Styles(index))
        Next

        Scheme.Styles.Item(5).ForeColor = Color.FromArgb(Scheme.Styles.Item(5).ForeColor.ToArgb())
        Scheme.Styles.Item(16).ForeColor = Color.FromArgb(Scheme.Styles.Item(8).ForeColor.ToArgb())

        For Each Style As QWhale.Syntax.Lexer.ILexStyle In Parser.Scheme.Styles
            Select Case Style.Name
                Case "Standard Text"
                    If IDInline > -1 Then
                        Me.pSyntaxedit.LineStyles(IDInline).ForeColor = Style.ForeColor
                    End If
                Case "Comments"
                    If IDInaktiv > -1 Then
                        Me.pSyntaxedit.LineStyles(IDInaktiv).ForeColor = Style.ForeColor
                    End If
            End Select
        Next
    End Sub


    ''' <summary>
    ''' Words starting with r or R are registered last, to LexKommentare, which hands anything other
    ''' than an exact Rem back to LexReservierteWorte. LexSonderzeichen is registered without a
    ''' character set and consumes one character as a TraceSymbol.
    ''' </summary>
    Protected Overrides Sub InitLexer()
        MyBase.InitLexer()
        RegisterLexerProc(0, AddressOf LexSonderzeichen)
        RegisterLexerProc(0, New Char() {" "c, vbTab(0)}, AddressOf LexLeerzeichen)
        RegisterLexerProc(0, "^()[].,:+-=*/<>{}".ToCharArray(), AddressOf LexSymbole)
        RegisterLexerProc(0, "a"c, "z"c, AddressOf LexReservierteWorte)
        RegisterLexerProc(0, "äÄüÜöÖ".ToCharArray(), AddressOf LexReservierteWorte)
        RegisterLexerProc(0, "A"c, "Z"c, AddressOf LexReservierteWorte)
        RegisterLexerProc(0, "_"c, AddressOf LexReservierteWorte)
        RegisterLexerProc(0, "#"c, AddressOf LexDirektiven)
        RegisterLexerProc(0, "0"c, "9"c, AddressOf LexZahlen)
        RegisterLexerProc(0, """"c, AddressOf LexStrings)
        RegisterLexerProc(0, New Char() {"'"c, "r"c, "R"c}, AddressOf LexKommentare)
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Sets the scheme's file type to "vb".
    ''' </summary>
    Protected Overrides Sub InitLanguage()
        Scheme.FileType = "vb"
    End Sub
#Region "Lexer Routines"

    ''' <summary>
    ''' Consumes exactly one character, so each unexpected character becomes its own TraceSymbol
    ''' token.
    ''' </summary>
    Public Function LexSonderzeichen() As Integer
        currentPos += 1
        Return ADLexerToken.TraceSymbol
    End Function

    Public Function LexLeerzeichen() As Integer
        LexSpace()
        Return ADLexerToken.Leerzeichen
    End Function

    ''' <summary>
    ''' The source is the current line, so a string ends at the next quote on the same line; there
    ''' is no doubled-quote escape, so "a""b" lexes as the two strings "a" and "b". An unterminated
    ''' string consumes the rest of the line as NormalerText.
    ''' </summary>
    Public Function LexStrings() As Integer
        Dim Char1 As Char = source.Chars(currentPos)
        currentPos += 1

        Dim length As Integer = source.Length
        Do While currentPos < length
            Char1 = source.Chars(currentPos)
            If Char1 = """"c Then
                currentPos = currentPos + 1
                Return ADLexerToken.String
            End If
            currentPos += 1
        Loop
        Return ADLexerToken.NormalerText
    End Function

    Public Sub SucheToDo(ByVal Text As String)
        Text = Text.Trim()
        If Text = "" Then
            Exit Sub
        End If
        Dim Index As Integer
        Dim TextGross As String = Text.ToUpper()
        Index = TextGross.IndexOf("TODO:")
        If Index = 0 Then
            ToDoListe.Add(New ClassToDo(lineIndex + 1, Text))
        End If
    End Sub

    ''' <summary>
    ''' Recognises comment includes of the form &lt;#include name&gt;; Substring(10, Length - 11)
    ''' drops the ten characters "&lt;#INCLUDE " and the closing "&gt;", so "&lt;#include a.inc&gt;"
    ''' (16 characters) yields "a.inc". Duplicates are skipped by exact comparison, and nothing is
    ''' recorded while the editor sits in a hidden FEditorFenster.
    ''' </summary>
    Public Sub SucheParserIncludes(ByVal Text As String)
        Text = Text.Trim()
        Dim Index As String = Text.ToUpper()
        If Text.ToUpper.StartsWith("<#INCLUDE") AndAlso Text.EndsWith(">") Then
            If pSyntaxedit IsNot Nothing AndAlso TypeOf CType(pSyntaxedit, Control).Parent Is FEditorFenster AndAlso Not CType(CType(pSyntaxedit, Control).Parent, FEditorFenster).Visible Then
                Exit Sub
            End If

            Dim Datei As String = Text.Substring(10, Text.Length - 11)
            For Each T As String In ArrayListIncludes
                If T = Datei Then
                    Exit Sub
                End If
            Next
            ArrayListIncludes.Add(Datei)
        End If
    End Sub

    ''' <summary>
    ''' Lines whose trimmed text starts with ''' are stored with their line index; the text after
    ''' the three quotes is kept, or "" when nothing follows.
    ''' </summary>
    Public Sub Suche_Beschreibung(ByVal Text As String, ByVal Zeile As Integer)
        Text = Text.Trim()
        If Text.IndexOf("'''") = 0 Then
            InfoTexte.ADD(If(Text.Length > 3, Text.Substring(3), ""), Zeile)
        End If
    End Sub


    Public Function LexKommentare() As Integer

        ' Die Berücksichtigung der deutschen und der englischen Logik erfolgt klassisch: Sequentielle Entscheidung- Es wid nur der erste erkannte Token akzeptiert. 

        Dim Char1 As Char
        Char1 = source.Chars(currentPos)
        Dim length As Integer
        length = source.Length
        Dim Text As String

        If Char1 = "'"c Then
            If length > currentPos Then
                Text = source.Substring(currentPos + 1)
                SucheToDo(Text)
                SucheParserIncludes(Text)
            End If
            Suche_Beschreibung(source, lineIndex)
            currentPos = length + 1
            Return ADLexerToken.[Rem]
        End If
        Dim auskommentareBeginn As Integer = currentPos
        LexIdent()
        ' Rem at the start of a line comments the whole line unless a colon follows directly, as
        ' in "rem: x", where only the word is a comment. Elsewhere the comment ends at the next
        ' colon, so in "a = 1 : rem note : b = 2" the part ": b = 2" is lexed normally.
        If Me.TokenString.ToLower() = "rem" Then
            If source.ToLower().Trim().IndexOf("rem") = 0 Then
                Dim ZeilenEnde As Integer = source.IndexOf(":"c, auskommentareBeginn + 3)
                If ZeilenEnde <> currentPos Then
                    SucheToDo(source.Substring(currentPos))
                    currentPos = length + 1
                End If
            Else
                Dim ZeilenEnde As Integer = source.IndexOf(":"c, auskommentareBeginn + 3)
                If ZeilenEnde > auskommentareBeginn Then
                    currentPos = ZeilenEnde
                Else
                    currentPos = length + 1
                End If
            End If
            Return ADLexerToken.[Rem]
        End If
        ' Kein exakter Rem Token. Noch kein Kommentar. 
        currentPos = auskommentareBeginn
        Return LexReservierteWorte()
    End Function


    ''' <summary>
    ''' A pending include string is handled first. Then the identifier is looked up in the reserved
    ''' word table. Import arms doLexInclude for the rest of the line. A section word counts as a
    ''' section only with a directly following colon, which becomes part of the token; otherwise it
    ''' drops to the identifier lookup below. Then and Processor become compiler directives on lines
    ''' starting with #, and Processor is plain text elsewhere.
    ''' </summary>
    Public Function LexReservierteWorte() As Integer
        If LexInclude() Then
            Return ADLexerToken.String
        End If

        LexIdent()
        Dim Token As Integer
        ' wurde ein Token zurückgegeben?
        If SyntaxTabellen.ReservierteWorte.inTable(Me.TokenString, Token) Then
            Select Case Token
                Case ADLexerToken.import
                    isIncludeZeile = Me.CurrentPosition.Y
                    LexInclude = New DelegateLexInclude(AddressOf doLexInclude)
                    Return ADLexerToken.ReserviertesWort
                Case ADLexerToken.ADbasicAbschnitt
                    If currentPos < source.Length Then
                        If source.Chars(currentPos) = ":" Then
                            currentPos += 1
                            Return ADLexerToken.ADbasicAbschnitt

                        End If

                    End If
                Case ADLexerToken.then
                    If source.Trim().StartsWith("#") Then
                        Return ADLexerToken.CompilerDirektive
                    Else
                        Return Token
                    End If
                Case ADLexerToken.Processor
                    If source.Trim().StartsWith("#") Then
                        Return ADLexerToken.CompilerDirektive
                    Else
                        Return ADLexerToken.NormalerText
                    End If
                Case Else
                    Return Token
            End Select
        End If


        ' Identifiers are resolved against the structures only while parsing is enabled and custom
        ' drawing is off; in custom-draw mode syntaxEdit_CustomDraw colours them when painting.
        If _DeklarationenNichtScannen Then
            Return ADLexerToken.NormalerText
        End If

        If Not _BenutzeCustomDraw Then
            Dim antwort As Integer = SucheIdentifier(Me.TokenString, lineIndex)
            If antwort > -1 Then
                Return antwort
            End If
        End If

        Return ADLexerToken.NormalerText
    End Function

    Private Const stateNormal As Integer = 0
    ''' <summary>
    ''' Normally the no-op; after an include or import keyword it points to doLexInclude for exactly
    ''' one call, since doLexInclude resets it before doing anything else.
    ''' </summary>
    Private LexInclude As DelegateLexInclude = AddressOf doLexIncludeLeer
    Private Delegate Function DelegateLexInclude() As Boolean

    Public Function doLexIncludeLeer() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Disarms itself first, so it acts at most once per keyword. Only on the keyword's line does
    ''' it move currentPos, before a following apostrophe comment or else to the line end, so the
    ''' lexer procedure that called it returns that span as one String token. Include names are
    ''' recorded only while AddIncludes is set, and exceptions are swallowed into False.
    ''' </summary>
    Public Function doLexInclude() As Boolean
        LexInclude = New DelegateLexInclude(AddressOf doLexIncludeLeer)
        Try
            If isIncludeZeile = CurrentPosition.Y Then
                Dim Index As Integer = source.IndexOf("'"c)
                If Index > currentPos Then
                    currentPos = Index - 1
                Else
                    currentPos = source.Length
                End If
                If AddIncludes Then
                    Dim Include As String = Me.TokenString.Trim()
                    If IO.Path.GetExtension(Include).ToUpper.StartsWith(LibExtension) Then
                        ArrayListIncludes.Add(Include & "Info")
                    Else
                        ArrayListIncludes.Add(Include)
                    End If
                End If
                Return True
            End If
        Catch ex As Exception

        End Try
        Return False
    End Function

    ''' <summary>
    ''' Handles words starting with #; #include arms doLexInclude for the remainder of the line,
    ''' unknown directives are plain text.
    ''' </summary>
    Public Function LexDirektiven() As Integer
        If LexInclude() Then
            Return ADLexerToken.String
        End If

        LexIdent()
        Dim Token As Integer
        If SyntaxTabellen.CompilerDirektiven.inTable(Me.TokenString, Token) Then
            If Token = ADLexerToken.include Then
                isIncludeZeile = Me.CurrentPosition.Y
                LexInclude = New DelegateLexInclude(AddressOf doLexInclude)
            End If
            Return Token
        Else
            Return ADLexerToken.NormalerText
        End If
    End Function

    ''' <summary>
    ''' A pending include string takes precedence, then the whole alphanumeric run is read. A
    ''' trailing h needs only hex digits before it and a trailing b only 0 and 1, e.g. "0FFh" and
    ''' "101b" are numbers while "0xh" and "102b" are plain text. Anything else is re-read with
    ''' LexNum.
    ''' </summary>
    Public Function LexZahlen() As Integer
        Dim Char1 As Char
        Dim length As Integer
        Dim start As Integer = currentPos
        Dim Text As String
        Dim i As Integer

        ' Wenn Zeilenumbruch soll Funktion nicht aktiv werden
        If LexInclude() Then
            Return ADLexerToken.String
        End If

        LexIdent()
        Text = Me.TokenString.ToLower

        'auf Hexadezimalzahl prüfen
        If Text(Text.Length - 1) = "h" Then
            'auf Hexadzimalzeichen prüfen
            For i = 0 To Text.Length - 2
                Char1 = Text(i)
                If Not ((Char1 >= "0" And Char1 <= "9") Or _
                   (Char1 >= "a" And Char1 <= "f")) Then Return ADLexerToken.NormalerText
            Next
            Return ADLexerToken.Zahl
        ElseIf Text(Text.Length - 1) = "b" Then
            'auf Binärzahl prüfen
            For i = 0 To Text.Length - 2
                Char1 = Text(i)
                If (Char1 <> "0") And (Char1 <> "1") Then Return ADLexerToken.NormalerText
            Next
            Return ADLexerToken.Zahl
        End If

        'Alle zählenden Zeichen und dann Exponentteil prüfen
        currentPos = start
        MyBase.LexNum()

        ' ein Komma ist kein Dezimaltrennzeichen
        Text = Me.TokenString
        ' A token containing a comma is plain text, so a comma never acts as a decimal separator.
        If Text.IndexOf(",") >= 0 Then Return ADLexerToken.NormalerText

        length = source.Length
        ' ist überhaupt etwas im Puffer vorhanden?
        If currentPos < length Then
            Char1 = source.Chars(currentPos)

            ' An E or e, an optional sign and at least one digit continue the scan over the
            ' exponent; without a digit the number ends before the E, e.g. "2E" yields the number
            ' "2" and the E is lexed next.
            If Char1 = "E"c Or Char1 = "e"c Then
                start = currentPos + 1
                Text = Text & Char1
                If start < length Then
                    Char1 = source.Chars(start)

                    If Char1 = "+"c Or Char1 = "-"c Then start += 1
                End If

                If start < length Then
                    Char1 = source.Chars(start)

                    If (Char1 >= "0"c) And (Char1 <= "9"c) Then
                        currentPos = start
                        LexNum()
                        Text = Me.TokenString
                    End If
                End If
            End If
        End If
        Return ADLexerToken.Zahl
    End Function

    ''' <summary>
    ''' Every call consumes one character, so "&lt;=" becomes two Symbol tokens; brackets get their
    ''' own tokens because the declaration parsers switch state on them.
    ''' </summary>
    Public Function LexSymbole() As Integer
        Dim back As Char

        ' Wenn Zeilenumbruch soll Funktion nicht aktiv werden
        If LexInclude() Then
            Return ADLexerToken.String
        End If
        If currentPos >= source.Length Then Return ADLexerToken.NormalerText

        back = source.Chars(currentPos)
        currentPos += 1

        Select Case back
            Case "("c : Return ADLexerToken.RundeKlammer_Auf
            Case ")"c : Return ADLexerToken.RundeKlammer_Zu
            Case "["c : Return ADLexerToken.EckigeKlammer_Auf
            Case "]"c : Return ADLexerToken.EckigeKlammer_Zu
        End Select
        Return ADLexerToken.Symbol
    End Function
#End Region

    Private Shared Stylestable As AlreviaStyles()

    ''' <summary>
    ''' Built once for all instances. The array has 51 slots for token values 0 to 50 (Processor),
    ''' and tokens not assigned below keep 0, the Leerzeichen style. Import is never returned
    ''' directly, and EndeMarke (51) lies outside the array, so GetLexerStyle's catch gives it
    ''' ReservierteWorte.
    ''' </summary>
    Private Sub initLexer_To_Styles_Table()
        If Not Stylestable Is Nothing Then Exit Sub
        ReDim Stylestable(50)

        Stylestable(AlreviaParser.ADLexerToken.Sub) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Endsub) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Function) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Endfunction) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Dim) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.as) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.ReserviertesWort) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.[Rem]) = AlreviaParser.AlreviaStyles.Kommentare
        Stylestable(AlreviaParser.ADLexerToken.define) = AlreviaParser.AlreviaStyles.CompilerDirektive
        Stylestable(AlreviaParser.ADLexerToken.RundeKlammer_Auf) = AlreviaParser.AlreviaStyles.Symbole
        Stylestable(AlreviaParser.ADLexerToken.RundeKlammer_Zu) = AlreviaParser.AlreviaStyles.Symbole
        Stylestable(AlreviaParser.ADLexerToken.EckigeKlammer_Auf) = AlreviaParser.AlreviaStyles.Symbole
        Stylestable(AlreviaParser.ADLexerToken.EckigeKlammer_Zu) = AlreviaParser.AlreviaStyles.Symbole
        Stylestable(AlreviaParser.ADLexerToken.Symbol) = AlreviaParser.AlreviaStyles.Symbole
        Stylestable(AlreviaParser.ADLexerToken.Leerzeichen) = AlreviaParser.AlreviaStyles.Leerzeichen
        Stylestable(AlreviaParser.ADLexerToken.String) = AlreviaParser.AlreviaStyles.Strings
        Stylestable(AlreviaParser.ADLexerToken.CompilerDirektive) = AlreviaParser.AlreviaStyles.CompilerDirektive
        Stylestable(AlreviaParser.ADLexerToken.ADbasicAbschnitt) = AlreviaParser.AlreviaStyles.ADbasicAbschnitte
        Stylestable(AlreviaParser.ADLexerToken.GlobaleVariable) = AlreviaParser.AlreviaStyles.GlobaleVariablen
        Stylestable(AlreviaParser.ADLexerToken.Variable) = AlreviaParser.AlreviaStyles.Variablen
        Stylestable(AlreviaParser.ADLexerToken.NormalerText) = AlreviaParser.AlreviaStyles.NormalerText
        Stylestable(AlreviaParser.ADLexerToken.Zahl) = AlreviaParser.AlreviaStyles.Zahlen
        Stylestable(AlreviaParser.ADLexerToken.DeklarationSub) = AlreviaParser.AlreviaStyles.Subs
        Stylestable(AlreviaParser.ADLexerToken.DeklarationFunction) = AlreviaParser.AlreviaStyles.Functions
        Stylestable(AlreviaParser.ADLexerToken.DeklarationExternalKeyword) = AlreviaParser.AlreviaStyles.ExternalKeywords
        Stylestable(AlreviaParser.ADLexerToken.DeklarationDefines) = AlreviaParser.AlreviaStyles.Defines
        Stylestable(AlreviaParser.ADLexerToken.include) = AlreviaParser.AlreviaStyles.CompilerDirektive

        Stylestable(AlreviaParser.ADLexerToken.Lib_Sub) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Lib_Endsub) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Lib_Function) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Lib_Endfunction) = AlreviaParser.AlreviaStyles.ReservierteWorte

        Stylestable(AlreviaParser.ADLexerToken.If) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Else) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Endif) = AlreviaParser.AlreviaStyles.ReservierteWorte

        Stylestable(AlreviaParser.ADLexerToken.Selectcase) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Case) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.CCase) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.CaseElse) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Endselect) = AlreviaParser.AlreviaStyles.ReservierteWorte

        Stylestable(AlreviaParser.ADLexerToken.For) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Next) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Do) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Until) = AlreviaParser.AlreviaStyles.ReservierteWorte

        Stylestable(AlreviaParser.ADLexerToken.TraceSymbol) = AlreviaParser.AlreviaStyles.TraceSymbol
        Stylestable(AlreviaParser.ADLexerToken.inline) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.inline_end) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.alteReserviertesWort) = AlreviaParser.AlreviaStyles.alteReservisrteWorte
        Stylestable(AlreviaParser.ADLexerToken.then) = AlreviaParser.AlreviaStyles.ReservierteWorte
        Stylestable(AlreviaParser.ADLexerToken.Label) = AlreviaParser.AlreviaStyles.ReservierteWorte
    End Sub


    ''' <summary>
    ''' Values equal the style indices created in InitStyles; alteReservisrteWorte is 16, the style
    ''' LoadStylesFrom recolours from ReservierteWorte (8).
    ''' </summary>
    Enum AlreviaStyles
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
    ''' Styling a NormalerText token while a QuickInfo hint is shown closes that hint, so typing
    ''' plain text dismisses quick info. A token outside Stylestable falls into the catch and gets
    ''' the ReservierteWorte style.
    ''' </summary>
    Protected Overrides Function GetLexerStyle(ByVal token As Integer) As Integer
        Try
            If token = AlreviaParser.ADLexerToken.NormalerText AndAlso pSyntaxedit IsNot Nothing AndAlso Syntaxedit.CodeCompletionHint.Visible AndAlso Not (Syntaxedit.CodeCompletionHint.Provider Is Nothing) AndAlso TypeOf Syntaxedit.CodeCompletionHint.Provider Is QWhale.Syntax.CodeCompletion.QuickInfo Then
                pSyntaxedit.CodeCompletionHint.Close(False)
            End If
            Return CType(Stylestable(token), Integer)
        Catch e As Exception
            Return AlreviaParser.AlreviaStyles.ReservierteWorte
        End Try
    End Function

#Region "Overridables"
    ''' <summary>
    ''' Code completion and parameter hints open on "(" and ",".
    ''' </summary>
    Public Overrides Sub ResetCodeCompletionChars()
        CodeCompletionChars = "(,".ToCharArray()
    End Sub

    Public Overrides Sub ResetCodeCompletionStopChars()
        CodeCompletionStopChars = ")".ToCharArray()
    End Sub

    ''' <summary>
    ''' 23 is 21 Or 2, the value Options_Setzen gives with AutoIndent on and QuickInfoTips off.
    ''' </summary>
    Public Overrides Sub ResetOptions()
        Options = CType(23, SyntaxOptions)
    End Sub

    ''' <summary>
    ''' Carriage return and line feed trigger auto indent, so each new line asks GetSmartIndent for
    ''' its level.
    ''' </summary>
    Public Overrides Sub ResetAutoIndentChars()
        AutoIndentChars = vbCrLf.ToCharArray()
    End Sub


#End Region

#Region "Parser Routines"


    ''' <summary>
    ''' Walks from Start + Richtung in steps of Richtung (1 or -1) and returns the first line of the
    ''' given Typ at BasisLevel, or -1. BasisLevel is AbschnittLevel when given, else the level of
    ''' Start, plus LevelOffset. Pairing works because ParseIndent records openers and closers at
    ''' the same level: an If at level 1 finds its EndIf at level 1 and skips a nested one at level
    ''' 2. Lines without an entry are skipped.
    ''' </summary>
    Public Function SucheTyp(Typ As cIndentpunkte.eTyp, Start As Integer, Richtung As Integer, Optional AbschnittLevel As Integer = -1, Optional LevelOffset As Integer = 0) As Integer
        Dim BasisLevel As Integer = If(AbschnittLevel > -1, AbschnittLevel, Indents(Start).Level) + LevelOffset
        Dim i As Integer = Start + Richtung
        Do While i >= 0 And i < Indents.Length
            If Not Indents(i) Is Nothing AndAlso (Indents(i).Typ = Typ And Indents(i).Level = BasisLevel) Then
                Return i
            End If
            i += Richtung
        Loop
        Return -1
    End Function
    ''' <summary>
    ''' Finds the first and last line of the block containing Zeile from that line's Typ and answers
    ''' True only when both exist and the first lies before the last. With CaseSuchen the line is
    ''' treated as a Case whatever its Typ, which End Select uses for the last Case branch.
    ''' </summary>
    Public Function CodeBlock(Zeile As Integer, ByRef ersteZeile As Integer, ByRef letzteZeile As Integer, Optional Error_setzen As Boolean = False, Optional ByRef SyntaxError As QWhale.Syntax.SyntaxError = Nothing, Optional CaseSuchen As Boolean = False) As Boolean
        If Indents Is Nothing Then Return False
        ersteZeile = Zeile
        letzteZeile = Zeile
        If Zeile < 0 OrElse Zeile >= Indents.Length Then Return False

        If Indents(Zeile) Is Nothing Then Return False
        Dim Typ As cIndentpunkte.eTyp
        If CaseSuchen Then
            Typ = cIndentpunkte.eTyp.case
        Else
            Typ = Indents(Zeile).Typ
        End If
        Select Case Typ

            Case Is = cIndentpunkte.eTyp.Text

                Return False
            Case Is = cIndentpunkte.eTyp.HashIf
                ' Directives are all recorded at level 0, so the matching #Else is simply the next
                ' one; without an #Else the result is -2 and no block is reported from the #If
                ' line.
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.HashElse, Zeile, 1) - 1

            Case Is = cIndentpunkte.eTyp.HashElse
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.HashIf, Zeile, -1)
                letzteZeile = Zeile - 1
            Case Is = cIndentpunkte.eTyp.HashEndif
                Dim ersteZeile1 As Integer = SucheTyp(cIndentpunkte.eTyp.HashIf, Zeile, -1)
                Dim ersteZeile2 As Integer = SucheTyp(cIndentpunkte.eTyp.HashElse, Zeile, -1)
                ' The block ends at #Endif and starts at the nearer of the preceding #If and
                ' #Else; with #If on 5, #Else on 9 and #Endif on 14, #Else gives 5..8 and #Endif
                ' gives 9..14.
                ersteZeile = Math.Max(ersteZeile1, ersteZeile2)
                letzteZeile = Zeile


            Case Is = cIndentpunkte.eTyp.asm
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.endasm, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.endasm
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.asm, Zeile, -1)
            Case Is = cIndentpunkte.eTyp.If
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.endif, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.else
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.If, Zeile, -1)
                If ersteZeile < 0 Then
                    Return False
                End If
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.endif, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.endif
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.If, Zeile, -1)
            Case Is = cIndentpunkte.eTyp.selectcase
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.endselect, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.case
                If CaseSuchen Then
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.case, Zeile, -1, LevelOffset:=-1)
                Else
                    ' A normal Case closes the previous branch: from the previous Case at the same
                    ' level to the line before this one; the first Case finds none and reports
                    ' nothing.
                    ersteZeile = SucheTyp(cIndentpunkte.eTyp.case, Zeile, -1)
                    letzteZeile -= 1
                End If

            Case Is = cIndentpunkte.eTyp.endselect
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.selectcase, Zeile, -1)
            Case Is = cIndentpunkte.eTyp.[for]
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.next, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.next
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.[for], Zeile, -1)
            Case Is = cIndentpunkte.eTyp.[do]
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.until, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.until
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.[do], Zeile, -1)
            Case Is = cIndentpunkte.eTyp.sub
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.endsub, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.endsub
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.sub, Zeile, -1)
            Case Is = cIndentpunkte.eTyp.function
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.endfunction, Zeile, 1)
            Case Is = cIndentpunkte.eTyp.endfunction
                ersteZeile = SucheTyp(cIndentpunkte.eTyp.function, Zeile, -1)

            Case Is = cIndentpunkte.eTyp.Abschnitte
                ' A section runs to the line before the next section header at the same level.
                letzteZeile = SucheTyp(cIndentpunkte.eTyp.Abschnitte, Zeile, 1) - 1

            Case Else

                Return False

        End Select
        Return ((ersteZeile > -1) And (letzteZeile > -1) And ersteZeile < letzteZeile)
    End Function

    ''' <summary>
    ''' Inactive or inline lines answer -1. A line beyond the parsed Indents or without an entry
    ''' inherits the NextLevel of the nearest earlier entry, or 0 if none exists. A line after a For
    ''' recorded as level 1 with NextLevel 2 thus indents to 2. Any exception gives 0.
    ''' </summary>
    Public Overrides Function GetSmartIndent( _
    ByVal index As Integer, _
    ByVal autoIndent As Boolean) As Integer

        Try


            If Zeile_ist_Inaktiv(index) Then Return -1
            If Indents Is Nothing Then Return 0
            Dim StringLaenge As Integer = Indents.GetLength(0)
            If index >= StringLaenge OrElse Indents(index) Is Nothing Then
                For i As Integer = Math.Min(index, StringLaenge) - 1 To 0 Step -1
                    If Not Indents(i) Is Nothing Then
                        Return Indents(i).NextLevel
                    End If
                Next
                Return 0
            Else
                'Bei Neuer Zeile hat Zeile noch keinen Text so dass sich voherige Indents nicht mehr errechnen lassen. Also wird der Indent der vorherigen Zeile verwendet. 
                If Me.Strings.Count <> Indents.GetLength(0) AndAlso Me.Strings(index) = "" And index > 0 Then
                    Return Indents(index - 1).NextLevel
                End If
                Return Indents(index).Level
            End If

        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Reuses the existing record for the line or creates it; an index outside Indents, which is
    ''' sized by ParseUnit, is silently ignored.
    ''' </summary>
    Public Sub Indent_Eintragen(Nr As Integer, Level As Integer, Nextlevel As Integer, Typ As cIndentpunkte.eTyp)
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

#Region "Auskommentieren"

    ''' <summary>
    ''' Comments the selection with the editor's own command, then reformats the whole document so
    ''' indentation follows the new structure.
    ''' </summary>
    Public Sub Comment_Block(ByVal TS As QWhale.Editor.TextSource.TextSource)
        Syntaxedit.Selection.CommentSelection()
        Syntaxedit.Selection.SmartFormatDocument()
    End Sub

    ''' <summary>
    ''' Uncomments the selection with the editor's command and reformats the whole document.
    ''' </summary>
    Public Sub UnComment_Block(ByVal TS As QWhale.Editor.TextSource.ITextSource)
        Syntaxedit.Selection.UncommentSelection()
        Syntaxedit.Selection.SmartFormatDocument()

    End Sub

#End Region
#End Region

#Region "Outlining"

    ''' <summary>
    ''' Rebuilt by each ParseUnit and handed to the editor by Outline. OutlinesAdd keeps only the
    ''' first range per start line, so ranges added earlier in a parse win over later ones such as
    ''' the section ranges.
    ''' </summary>
    Public Outlines As New List(Of QWhale.Syntax.OutlineRange)
    Public SyntaxErrors As New List(Of QWhale.Syntax.SyntaxError)

    Private Sub OutlinesAdd(ByVal OLR As QWhale.Syntax.OutlineRange)
        For Each Outline As QWhale.Syntax.OutlineRange In Outlines
            If Outline.StartPoint.Y = OLR.StartPoint.Y Then Exit Sub
        Next
        Outlines.Add(OLR)
    End Sub

    ''' <summary>
    ''' The editor's ranges are replaced by the list built during the last parse; the count is
    ''' returned.
    ''' </summary>
    Public Overrides Function Outline(ByVal ranges As IList(Of IRange)) As Integer
        ranges.Clear()
        For Each OutlineBereich As QWhale.Syntax.OutlineRange In Outlines
            ranges.Add(OutlineBereich)
        Next
        Return ranges.Count
    End Function

#End Region


#Region "parser"

    ''' <summary>
    ''' While set, further ReparseText calls return at once. OpenIncludes is called from ReparseText
    ''' and itself calls ReparseText when the processor changes, so without the guard the calls
    ''' would nest.
    ''' </summary>
    Private rec As Boolean = False
    ''' <summary>
    ''' Maps a line index to the eParseIndent that marked it; the first mark per line is kept, a
    ''' missing key reads as Nothing, and IsContentDivider answers from it.
    ''' </summary>
    Private ContentDivider As New Hashtable

    Private LastYPos As Integer = -1
    ''' <summary>
    ''' One entry per source line, reallocated at the start of every ParseUnit; Nothing until a
    ''' parse has run.
    ''' </summary>
    Private Indents() As cIndentpunkte = Nothing


#Region "Alte parse Funktionen"

    Private Function IsComment(ByVal tok As Integer) As Boolean
        Return tok = 201
    End Function
    ' Ignore all comments
    Private Function ParseComment() As Boolean
        While IsComment(Token)
            NextToken()
        End While
        Return True
    End Function

    Private Function MoveNext() As Integer
        Return NextToken()
    End Function
#End Region

    Private isModified As Boolean = False
    Private DOSourceStateChangedIstAktiv As Boolean = False

    ''' <summary>
    ''' Besides restarting the token stream, the include list and the declaration structure are
    ''' emptied, so a parse starts from nothing.
    ''' </summary>
    Public Overrides Sub Reset()
        MyBase.Reset()
        ArrayListIncludes.Clear()
        ResetSrukturInfo()
    End Sub

    ''' <summary>
    ''' Several dimensions are joined with "][", so Dim a[10][20] gives Groesse "10][20", which
    ''' reads as "[10][20]" once wrapped in brackets. A missing element is ignored.
    ''' </summary>
    Private Sub GroesseHinzufuegen(ByVal cs As ClassStruktur.ClassStrukturEintrag)
        If cs Is Nothing Then Exit Sub
        If cs.Groesse <> "" Then
            cs.Groesse &= "][" & Me.TokenString
        Else
            cs.Groesse = Me.TokenString
        End If
    End Sub

    ''' <summary>
    ''' Reads one Dim statement up to the line end or a ":". A comma starts a new name, so "Dim a, b
    ''' As Long" creates two entries and gives both the type. A second type word goes to Typ2, and a
    ''' word after AT to At. Tokens inside [ ] add sizes, and a comment applies &lt;HIDE&gt; and
    ''' &lt;LOCAL&gt; to all entries of the statement. Entries get the 1-based line; the result is
    ''' always False.
    ''' </summary>
    Public Function ParseDimDeclaration() As Boolean

        Dim Element As New List(Of ClassStruktur.ClassStrukturEintrag)
        Dim ElementTMP As ClassStruktur.ClassStrukturEintrag = Nothing
        Dim StructElement As ClassStruktur.ClassStrukturEintrag
        Dim Pt As Point
        Pt = CurrentPosition
        Dim array As Boolean = False
        Dim Scanstep As eStrukturStep

        Scanstep = eStrukturStep.Namen

        Do While Not Eof
            MoveNext()
            If CurrentPosition.Y <> Pt.Y Then
                Exit Do
            End If

            Select Case Token
                Case CInt(ADLexerToken.Symbol)
                    If Me.TokenString = ":" Then
                        Exit Do
                    ElseIf Me.TokenString = "," Then
                        Scanstep = eStrukturStep.Namen
                        Continue Do
                    End If

            End Select


            Select Case Token


                Case CInt(ADLexerToken.GlobaleVariable), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText), CInt(ADLexerToken.DeklarationSub), CInt(ADLexerToken.DeklarationFunction)
                    Select Case Scanstep
                        Case eStrukturStep.Namen
                            ElementTMP = New ClassStruktur.ClassStrukturEintrag(Me.TokenString, ClassStruktur.eStrukturEintragTyp.Dim, Pt.Y + 1, False)

                            ' A description from the line above is attached and InfoTexte replaced
                            ' by a clone, unlike the Sub, Function and Define parsers, which start
                            ' a new empty one.
                            If InfoTexte.Zeile = lineIndex - 1 Then
                                ElementTMP.InfoTexte = InfoTexte
                                InfoTexte.Outline(Outlines)
                                InfoTexte = InfoTexte.Clone()
                            End If

                            ' Inside a routine the entry is also kept as a local, so End Sub or
                            ' End Function can give it the routine's line range.
                            If Not ClStrukturEintrag Is Nothing Then LokaleDimDefineListe.Add(ElementTMP)
                            Struktur.Eintragen(ElementTMP)
                            Element.Add(ElementTMP)
                            Scanstep = eStrukturStep.KeinNamen
                        Case eStrukturStep.Dimension
                            GroesseHinzufuegen(ElementTMP)


                            Scanstep = eStrukturStep.KammerEckigZu
                    End Select
                Case CInt(ADLexerToken.Zahl), CInt(ADLexerToken.DeklarationDefines)
                    Select Case Scanstep
                        Case eStrukturStep.Dimension
                            GroesseHinzufuegen(ElementTMP)
                            Scanstep = eStrukturStep.KammerEckigZu
                    End Select
                Case CInt(ADLexerToken.as)

                    Scanstep = eStrukturStep.Typ
                Case CInt(ADLexerToken.EckigeKlammer_Auf)
                    Scanstep = eStrukturStep.Dimension
                Case CInt(ADLexerToken.EckigeKlammer_Zu)

                    Scanstep = eStrukturStep.KeinNamen
                Case CInt(ADLexerToken.ReserviertesWort)
                    Select Case Scanstep
                        Case eStrukturStep.Typ

                            If Me.TokenString.ToUpper = "AT" Then
                                Scanstep = eStrukturStep.At
                            Else
                                For Each StructElement In Element
                                    If Not StructElement.Typ Is Nothing Then
                                        StructElement.Typ2 = Me.TokenString
                                    Else
                                        StructElement.Typ = Me.TokenString
                                    End If
                                Next
                            End If
                        Case eStrukturStep.At

                            For Each StructElement In Element
                                StructElement.At = Me.TokenString
                            Next
                        Case eStrukturStep.Wert
                        Case eStrukturStep.Dimension
                        Case eStrukturStep.Prozessor
                        Case eStrukturStep.ProzessorWert
                        Case eStrukturStep.Gleichheitszeichen
                    End Select
                Case CInt(ADLexerToken.[Rem])
                    Optionen_suchen(Element)
            End Select
        Loop
        Return False
    End Function


    ''' <summary>
    ''' The first non-space token decides: a plain identifier becomes a Label entry with its 1-based
    ''' line, anything else ends the scan without an entry.
    ''' </summary>
    Public Function ParseLabelDeclaration() As Boolean
        Dim Element As ClassStruktur.ClassStrukturEintrag = Nothing
        Dim Pt As Point
        Pt = CurrentPosition
        Dim Bereits_im_Struktur As Boolean = False

        Do While Not Eof
            MoveNext()
            If CurrentPosition.Y <> Pt.Y Then
                Exit Do
            End If

            Select Case Token
                Case CInt(ADLexerToken.NormalerText)
                    Element = New ClassStruktur.ClassStrukturEintrag(Me.TokenString, ClassStruktur.eStrukturEintragTyp.Label, Pt.Y + 1, False)
                    If Not ClStrukturEintrag Is Nothing Then LokaleDimDefineListe.Add(Element)
                    Struktur.Eintragen(Element)
                    Return True
                Case CInt(ADLexerToken.Leerzeichen)
                Case Else
                    Return False
            End Select

        Loop
        Return False
    End Function

    ''' <summary>
    ''' Also forgets the open routine and any pending description, so nothing from the previous
    ''' parse attaches to the next declaration.
    ''' </summary>
    Public Sub ResetSrukturInfo()
        Struktur.Clear()
        Struktur.isSystemInclude = False
        Struktur.SystemIncludeText = ""

        ClStrukturEintrag = Nothing
        InfoTexte = New ClassInfoTexte
    End Sub


    ''' <summary>
    ''' The marker must follow the comment's apostrophe, since position 0 does not count.
    ''' &lt;Region&gt; records the line, &lt;Endregion&gt; adds a range from column 0 of that line
    ''' to the end of this one, titled by the region line plus " ...". Regions do not nest: a second
    ''' &lt;Region&gt; replaces the start of the first. Marker lines and stand-alone ''' lines are
    ''' recorded at level 0.
    ''' </summary>
    Private Sub REGION_Outline_DESCRIPTION_Suchen()
        If Me.TokenString.ToUpper().IndexOf("<REGION>") > 0 Then
            REGION_Outline_von_Y = Me.CurrentPosition.Y
            REGION_Outline_von_X = 0
            REGION_Outline_Text = source.Substring(REGION_Outline_von_X)

            Indent_Eintragen(Me.CurrentPosition.Y, 0, 0, cIndentpunkte.eTyp.Text)
        ElseIf Me.TokenString.ToUpper().IndexOf("<ENDREGION>") > 0 Then
            If REGION_Outline_von_Y > -1 Then
                OutlinesAdd(New OutlineRange(New Point(REGION_Outline_von_X, REGION_Outline_von_Y), New Point(source.Length, Me.CurrentPosition.Y), 0, REGION_Outline_Text & " ..."))
                REGION_Outline_von_Y = -1
                Indent_Eintragen(Me.CurrentPosition.Y, 0, 0, cIndentpunkte.eTyp.Text)
            End If
        ElseIf Me.TokenString.Trim.IndexOf("'''") = 0 Then
            If source.Trim = Me.TokenString.Trim Then
                ' Wenn vor dem '''Kommentar ein weiterer Text steht, dann ist dies keine Infozeile.
                Indent_Eintragen(Me.CurrentPosition.Y, 0, 0, cIndentpunkte.eTyp.Text)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Case-sensitive search after the first character of the comment; options are only ever
    ''' switched on, never cleared.
    ''' </summary>
    Private Sub Optionen_suchen(ByRef Hide As Boolean, ByRef Local As Boolean)
        If Me.TokenString.IndexOf("<HIDE>") > 0 Then
            Hide = True
        End If
        If Me.TokenString.IndexOf("<LOCAL>") > 0 Then
            Local = True
        End If

    End Sub
    ''' <summary>
    ''' Matches only upper case after the first character of the comment; once set, it holds until
    ''' the next ParseUnit.
    ''' </summary>
    Private Sub SmartFormatOption_suchen()
        If Me.TokenString.IndexOf("<SMARTFORMAT OFF") > 0 Then
            SmartFormatOFF = True
        End If


    End Sub

    ''' <summary>
    ''' Applies the same &lt;HIDE&gt; and &lt;LOCAL&gt; result to every entry of one Dim statement.
    ''' </summary>
    Private Sub Optionen_suchen(ByVal ClStrukturEintraege As List(Of ClassStruktur.ClassStrukturEintrag))
        Dim Hide As Boolean = False
        Dim Local As Boolean = False

        Optionen_suchen(Hide, Local)

        For Each ClStrukturEintrag As ClassStruktur.ClassStrukturEintrag In ClStrukturEintraege
            ClStrukturEintrag.Hide = Hide
            ClStrukturEintrag.Local = Local
        Next
    End Sub

    ''' <summary>
    ''' The entry exists before its name is known and is registered when the name arrives, which
    ''' also clears the locals of any previous routine. Identifier tokens between "(" and ")" are
    ''' joined into parameter names split at commas; a bracket marks the parameter as an array. "Sub
    ''' S(a, b[])" thus gives parameters a and b, the second an array. The scan ends with the line,
    ''' and the result is always False.
    ''' </summary>
    Public Function ParseSubDeclaration() As Boolean
        Dim Pt As Point
        Pt = Me.CurrentPosition
        Dim Scanstep As eStrukturStep
        Dim Bereits_im_Struktur As Boolean = False
        Dim Name As String = ""
        Dim array As Boolean = False
        ' The constructor gets the 1-based line, while VonZeile and BisZeile set below are 0-based
        ' editor lines used for outlines and scope checks.
        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Sub, Pt.Y + 1, False)
        If InfoTexte.Zeile = lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Outlines)
            InfoTexte = New ClassInfoTexte
        End If

        Scanstep = eStrukturStep.Namen
        Do While Not Eof
            MoveNext()

            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If

            If Scanstep = eStrukturStep.Parameter Then
                Select Case Token
                    Case CInt(ADLexerToken.Function), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText)
                        Name &= Me.TokenString
                        Continue Do
                    Case CInt(ADLexerToken.EckigeKlammer_Auf), CInt(ADLexerToken.EckigeKlammer_Zu)
                        'to Add a parameter
                        array = True
                        Continue Do

                    Case CInt(ADLexerToken.Symbol)
                        If Me.TokenString = "," And Name <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Name, CurrentPosition.Y + 1, array))
                            Name = ""
                            array = False
                            Continue Do
                        End If

                    Case CInt(ADLexerToken.RundeKlammer_Zu)
                        If Name <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Name, CurrentPosition.Y + 1, array))
                        End If
                        Name = ""
                        array = False
                        Scanstep = eStrukturStep.Beenden
                End Select
            End If


            Select Case Token
                Case CInt(ADLexerToken.Function), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText)
                    Select Case Scanstep
                        Case eStrukturStep.Namen
                            ClStrukturEintrag.Name = Me.TokenString()
                            ClStrukturEintrag.VonZeile = Pt.Y
                            ClStrukturEintrag.BisZeile = Pt.Y
                            Scanstep = eStrukturStep.Klammer

                            Struktur.Eintragen(ClStrukturEintrag)
                            LokaleDimDefineListe.Clear()


                    End Select
                Case CInt(ADLexerToken.RundeKlammer_Auf)
                    Scanstep = eStrukturStep.Parameter
                Case CInt(ADLexerToken.RundeKlammer_Zu)
                    Scanstep = eStrukturStep.Beenden
                Case CInt(ADLexerToken.[Rem])
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False
    End Function


    ''' <summary>
    ''' Unlike ParseSubDeclaration, every token inside the parentheses, spaces and type words
    ''' included, joins the parameter text, which LibParameterAlsDimEintragen then splits into
    ''' words. The entry is created with True as the fourth argument, and a name already known as a
    ''' function is accepted.
    ''' </summary>
    Public Function ParseLibSubDeclaration() As Boolean
        Dim Pt As Point
        Pt = Me.CurrentPosition
        Dim Scanstep As eStrukturStep
        Dim Bereits_im_Struktur As Boolean = False
        Dim Name As String = ""
        Dim array As Boolean = False
        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Sub, Pt.Y + 1, True)
        If InfoTexte.Zeile = lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Outlines)
            InfoTexte = New ClassInfoTexte
        End If
        Scanstep = eStrukturStep.Namen
        Do While Not Eof
            MoveNext()

            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If

            If Scanstep = eStrukturStep.Parameter Then
                Select Case Token
                    Case CInt(ADLexerToken.RundeKlammer_Zu)
                        Name = Name.Trim
                        If Name <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(
Name, CurrentPosition.Y + 1, array))
                            array = False
                        End If
                    Case CInt(ADLexerToken.Symbol)
                        If Me.TokenString = "," Then
                            Name = Name.Trim
                            If Name <> "" Then
                                ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(
    Name, CurrentPosition.Y + 1, array))
                                array = False
                            End If
                            Name = ""
                            Continue Do
                        End If

                    Case CInt(ADLexerToken.EckigeKlammer_Auf), CInt(ADLexerToken.EckigeKlammer_Zu)
                        'to Add a parameter
                        array = True

                    Case Else
                        Name &= Me.TokenString
                        Continue Do
                End Select
            End If


            Select Case Token
                Case CInt(ADLexerToken.Function), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText), CInt(ADLexerToken.DeklarationFunction)
                    Select Case Scanstep
                        Case eStrukturStep.Namen
                            ClStrukturEintrag.Name = Me.TokenString()
                            ClStrukturEintrag.VonZeile = Pt.Y
                            ClStrukturEintrag.BisZeile = Pt.Y
                            Scanstep = eStrukturStep.Klammer

                            Struktur.Eintragen(ClStrukturEintrag)
                            LokaleDimDefineListe.Clear()
                    End Select
                Case CInt(ADLexerToken.RundeKlammer_Auf)
                    Scanstep = eStrukturStep.Parameter
                    Name = ""

                Case CInt(ADLexerToken.RundeKlammer_Zu)
                    Scanstep = eStrukturStep.Beenden
                Case CInt(ADLexerToken.[Rem])
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Closes the open routine at this line. When it spans more than one line, an outline runs from
    ''' the end of its header line to the end of this line, and each local and parameter takes the
    ''' routine's line range. Without an open routine only the token is consumed. The result is
    ''' always True.
    ''' </summary>
    Public Function ParseEndSubFunctionDeclaration() As Boolean
        Dim Zeilentext As String
        If ClStrukturEintrag IsNot Nothing Then
            ClStrukturEintrag.BisZeile = Me.CurrentPosition.Y
            If ClStrukturEintrag.VonZeile <> ClStrukturEintrag.BisZeile Then
                Try
                    Zeilentext = Me.Strings(ClStrukturEintrag.VonZeile)
                    If ClStrukturEintrag.VonZeile >= 0 Then
                        OutlinesAdd(New OutlineRange(New Point(Zeilentext.Length, ClStrukturEintrag.VonZeile), New Point(source.Length, ClStrukturEintrag.BisZeile), 0, "..."))
                    End If
                Catch ex As Exception
                End Try
                For Each LokalerEintrag As ClassStruktur.ClassStrukturEintrag In LokaleDimDefineListe
                    LokalerEintrag.VonZeile = ClStrukturEintrag.VonZeile
                    LokalerEintrag.BisZeile = ClStrukturEintrag.BisZeile
                Next
                LokaleDimDefineListe.Clear()
            End If
        End If
        ClStrukturEintrag = Nothing
        MoveNext()
        Return True
    End Function

    ''' <summary>
    ''' Parameters are read as in ParseSubDeclaration, but a comma always continues. After ")" the
    ''' next identifier or reserved word becomes the return type, so "Function F(a) As Long" stores
    ''' "Long"; the As token itself is passed over.
    ''' </summary>
    Public Function ParseFunctionDeclaration() As Boolean
        Dim Pt As Point
        Pt = Me.CurrentPosition
        Dim Scanstep As eStrukturStep
        Dim Bereits_im_Struktur As Boolean = False
        Dim Name As String = ""
        Dim array As Boolean = False
        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Function, Pt.Y + 1, False)
        If InfoTexte.Zeile = lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Outlines)
            InfoTexte = New ClassInfoTexte
        End If

        Scanstep = eStrukturStep.Namen
        Do While Not Eof
            MoveNext()

            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If

            If Scanstep = eStrukturStep.Parameter Then
                Select Case Token
                    Case CInt(ADLexerToken.Function), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText)
                        Name &= Me.TokenString
                        Continue Do
                    Case CInt(ADLexerToken.EckigeKlammer_Auf), CInt(ADLexerToken.EckigeKlammer_Zu)
                        'to Add a parameter
                        array = True
                        Continue Do

                    Case CInt(ADLexerToken.Symbol)
                        If Me.TokenString = "," And Name <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Name, CurrentPosition.Y + 1, array))
                            Name = ""
                            array = False
                        End If
                        Continue Do

                    Case CInt(ADLexerToken.RundeKlammer_Zu)
                        If Name <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(ParameterAlsDimEintragen(Name, CurrentPosition.Y + 1, array))
                        End If
                        Name = ""
                        array = False
                        Scanstep = eStrukturStep.Beenden
                End Select
            End If


            Select Case Token
                Case CInt(ADLexerToken.Sub), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText)
                    Select Case Scanstep
                        Case eStrukturStep.Namen
                            ClStrukturEintrag.Name = Me.TokenString()
                            ClStrukturEintrag.VonZeile = Pt.Y
                            ClStrukturEintrag.BisZeile = Pt.Y
                            Scanstep = eStrukturStep.Klammer

                            Struktur.Eintragen(ClStrukturEintrag)
                            LokaleDimDefineListe.Clear()
                        Case eStrukturStep.Rueckgabewert
                            ClStrukturEintrag.RueckgabeTyp = Me.TokenString
                            Scanstep = eStrukturStep.Beenden
                    End Select
                Case CInt(ADLexerToken.RundeKlammer_Auf)
                    Scanstep = eStrukturStep.Parameter
                Case CInt(ADLexerToken.RundeKlammer_Zu)
                    Scanstep = eStrukturStep.Rueckgabewert
                Case CInt(ADLexerToken.ReserviertesWort)
                    If Scanstep = eStrukturStep.Rueckgabewert Then
                        ClStrukturEintrag.RueckgabeTyp = Me.TokenString
                        Scanstep = eStrukturStep.Beenden
                    End If
                Case CInt(ADLexerToken.[Rem])
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Parameters become Dim entries with empty type fields, flagged as parameters, and are
    ''' registered as locals of the current routine.
    ''' </summary>
    Private Function ParameterAlsDimEintragen(ByVal Text As String, ByVal Zeilennummer As Integer, Optional ByVal array As Boolean = False) As ClassStruktur.ClassStrukturEintrag
        Dim Eintrag As New ClassStruktur.ClassStrukturEintrag(Text, ClassStruktur.eStrukturEintragTyp.Dim, Zeilennummer, False)
        Eintrag.Typ = ""
        Eintrag.Typ2 = ""
        Eintrag.At = ""
        Eintrag.Array = array
        Eintrag.isParameter = True
        LokaleDimDefineListe.Add(Eintrag)
        Struktur.Eintragen(Eintrag)
        Return Eintrag
    End Function

    ''' <summary>
    ''' Expects at least four space-separated words: the first becomes Typ2, the second the name and
    ''' the fourth the type, while the third is dropped. "ByVal n As Long" gives name n, type Long,
    ''' Typ2 ByVal; Split's limit of 4 keeps any further words in the type. Fewer words return
    ''' Nothing, and in lib-info structures the entry is returned without being registered.
    ''' </summary>
    Private Function LibParameterAlsDimEintragen(ByVal Text As String, ByVal Zeilennummer As Integer, Optional ByVal array As Boolean = False) As ClassStruktur.ClassStrukturEintrag
        Dim Teile() As String = Text.Split(" ".ToCharArray(), 4)
        If Teile.GetLength(0) >= 4 Then
            Dim Eintrag As New ClassStruktur.ClassStrukturEintrag(Teile(1), ClassStruktur.eStrukturEintragTyp.Dim, Zeilennummer, False)
            Eintrag.Typ = Teile(3)
            Eintrag.Typ2 = Teile(0)
            Eintrag.Array = array
            Eintrag.isParameter = True
            If Not Struktur.istLibInfo Then
                LokaleDimDefineListe.Add(Eintrag)
                Struktur.Eintragen(Eintrag)
            End If
            Return Eintrag
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Parameters are collected as in ParseLibSubDeclaration; after ")" a following identifier or
    ''' reserved word becomes the return type, as in ParseFunctionDeclaration.
    ''' </summary>
    Public Function ParseLibFunctionDeclaration() As Boolean
        Dim Pt As Point
        Pt = Me.CurrentPosition
        Dim Scanstep As eStrukturStep
        Dim Bereits_im_Struktur As Boolean = False
        Dim Name As String = ""
        Dim array As Boolean = False
        ClStrukturEintrag = New ClassStruktur.ClassStrukturEintrag("", ClassStruktur.eStrukturEintragTyp.Function, Pt.Y + 1, True)
        If InfoTexte.Zeile = lineIndex - 1 Then
            ClStrukturEintrag.InfoTexte = InfoTexte
            InfoTexte.Outline(Outlines)
            InfoTexte = New ClassInfoTexte
        End If
        Scanstep = eStrukturStep.Namen
        Do While Not Eof
            MoveNext()

            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If

            If Scanstep = eStrukturStep.Parameter Then
                Select Case Token
                    Case CInt(ADLexerToken.RundeKlammer_Zu)
                        Name = Name.Trim
                        If Name <> "" Then
                            ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(Name, CurrentPosition.Y + 1, array))
                            array = False
                        End If
                    Case CInt(ADLexerToken.Symbol)
                        If Me.TokenString = "," Then
                            Name = Name.Trim
                            If Name <> "" Then
                                ClStrukturEintrag.Parameter_eintragen(LibParameterAlsDimEintragen(Name, CurrentPosition.Y + 1, array))
                                array = False
                            End If
                            Name = ""
                            Continue Do
                        End If

                    Case CInt(ADLexerToken.EckigeKlammer_Auf), CInt(ADLexerToken.EckigeKlammer_Zu)
                        'to Add a parameter
                        array = True

                    Case Else
                        Name &= Me.TokenString
                        Continue Do
                End Select
            End If


            Select Case Token
                Case CInt(ADLexerToken.Sub), CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText)
                    Select Case Scanstep
                        Case eStrukturStep.Namen
                            ClStrukturEintrag.Name = Me.TokenString()
                            ClStrukturEintrag.VonZeile = Pt.Y
                            ClStrukturEintrag.BisZeile = Pt.Y
                            Scanstep = eStrukturStep.Klammer

                            Struktur.Eintragen(ClStrukturEintrag)
                            LokaleDimDefineListe.Clear()
                    End Select
                Case CInt(ADLexerToken.RundeKlammer_Auf)
                    Scanstep = eStrukturStep.Parameter
                Case CInt(ADLexerToken.RundeKlammer_Zu)
                    Scanstep = eStrukturStep.Rueckgabewert
                Case CInt(ADLexerToken.ReserviertesWort)
                    If Scanstep = eStrukturStep.Rueckgabewert Then
                        ClStrukturEintrag.RueckgabeTyp = Me.TokenString
                        Scanstep = eStrukturStep.Beenden
                    End If
                Case CInt(ADLexerToken.[Rem])
                    Optionen_suchen(ClStrukturEintrag.Hide, ClStrukturEintrag.Local)
            End Select
        Loop
        Return False
    End Function

    ''' <summary>
    ''' #Const creates a const entry, any other define a Define entry. The first identifier-like
    ''' token is the name, and everything after it up to a ":", a comment or the line end forms the
    ''' value. A name already known as a define is accepted again. The Finally block stores the
    ''' trimmed value on every exit, so "#Define MAX 100" gives value "100".
    ''' </summary>
    Public Function ParseDefineDeclaration() As Boolean
        Dim Element As ClassStruktur.ClassStrukturEintrag = Nothing
        Dim Pt As Point = Me.CurrentPosition
        Dim Scanstep As eStrukturStep
        Dim EintragTyp As ClassStruktur.eStrukturEintragTyp
        Dim Wert As String = ""
        Scanstep = eStrukturStep.Namen
        EintragTyp = ClassStruktur.eStrukturEintragTyp.Define
        If Me.TokenString.ToUpper() = "#CONST" Then
            EintragTyp = ClassStruktur.eStrukturEintragTyp.const
        End If
        Try
            Do While Not Eof
                MoveNext()
                If CurrentPosition.Y <> Pt.Y Then
                    Return False
                End If

                Select Case Token
                    Case CInt(ADLexerToken.Symbol)
                        If Me.TokenString = ":" Then
                            Return False
                        End If
                    Case CInt(ADLexerToken.Variable), CInt(ADLexerToken.NormalerText), CInt(ADLexerToken.DeklarationSub), CInt(ADLexerToken.DeklarationFunction), CInt(ADLexerToken.DeklarationDefines)
                        If Scanstep = eStrukturStep.Namen Then
                            Element = New ClassStruktur.ClassStrukturEintrag(Me.TokenString, EintragTyp, Pt.Y + 1, False)
                            If InfoTexte.Zeile = lineIndex - 1 Then
                                Element.InfoTexte = InfoTexte
                                InfoTexte.Outline(Outlines)
                                InfoTexte = New ClassInfoTexte
                            End If
                            Struktur.Eintragen(Element)
                            Scanstep = eStrukturStep.Wert
                            Continue Do
                        End If
                    Case CInt(ADLexerToken.[Rem])
                        If Element IsNot Nothing Then
                            Optionen_suchen(Element.Hide, Element.Local)
                        End If
                        ' Rest der Zeile überspringen
                        Do While Not Eof
                            MoveNext()
                            If CurrentPosition.Y <> Pt.Y Then
                                Return False
                            End If
                        Loop
                End Select
                Wert &= Me.TokenString
            Loop
        Finally
            If Element IsNot Nothing Then
                Element.Wert = Wert.Trim()
            End If
        End Try
        Return False
    End Function

    ''' <summary>
    ''' The include name itself is recorded during lexing by doLexInclude; here only the rest of the
    ''' line is skipped.
    ''' </summary>
    Public Function ParseIncludeDeclaration() As Boolean
        Dim Pt As Point = Me.CurrentPosition
        Do While Not Eof
            MoveNext()
            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Each #If pushes one entry, so #Endif can pop in step: a normalised processor list for
    ''' "Processor = ..." or "Prozessor = ...", else "". ADSP expands to T9 and T10, T2, T4, T5 and
    ''' T8 all map to TR, T9 to T12 stay as written, other names are ignored. "#If Processor = T4,
    ''' T11" pushes "TR T11". The entry is pushed when the next line is reached.
    ''' </summary>
    Public Function ParseCompilerDirectiveIf() As Boolean
        Dim Pt As Point = Me.CurrentPosition
        Dim istProzessorAbfrage As Boolean = False
        Dim Scanstep As eStrukturStep
        Dim Prozessoren As String
        Scanstep = eStrukturStep.Prozessor
        Prozessoren = ""
        Do While Not Eof
            MoveNext()
            If CurrentPosition.Y <> Pt.Y Then
                If istProzessorAbfrage Then
                    DefineProzessorStack.Push(Prozessoren.Trim())
                Else
                    DefineProzessorStack.Push("")
                End If
                Return False
            End If

            If Scanstep <> eStrukturStep.Beenden Then
                Select Case Token
                    Case CInt(ADLexerToken.ReserviertesWort), CInt(ADLexerToken.alteReserviertesWort)
                        If Scanstep = eStrukturStep.Prozessor Then
                            If Me.TokenString.ToLower() <> "Prozessor".ToLower() And Me.TokenString.ToLower() <> "Processor".ToLower() Then
                                Scanstep = eStrukturStep.Beenden
                            Else
                                istProzessorAbfrage = True
                                Scanstep = eStrukturStep.Gleichheitszeichen
                            End If
                        End If
                    Case CInt(ADLexerToken.Symbol)
                        Select Case Scanstep
                            Case eStrukturStep.Gleichheitszeichen
                                If istProzessorAbfrage Then
                                    If Me.TokenString = "=" Then
                                        Scanstep = eStrukturStep.ProzessorWert
                                        Continue Do
                                    End If
                                    Scanstep = eStrukturStep.Beenden
                                Else
                                    Scanstep = eStrukturStep.Beenden
                                End If
                            Case eStrukturStep.Komma
                                If Me.TokenString = "," Then
                                    Scanstep = eStrukturStep.ProzessorWert
                                    Continue Do
                                End If
                        End Select
                End Select

                If Scanstep = eStrukturStep.ProzessorWert Then
                    If istProzessorAbfrage Then
                        If Me.TokenString.Trim() <> "" Then
                            Select Case Me.TokenString.ToUpper()
                                Case "ADSP"
                                    If Prozessoren.IndexOf("T9") < 0 Then Prozessoren &= " T9"
                                    If Prozessoren.IndexOf("T10") < 0 Then Prozessoren &= " T10"
                                Case "T2", "T4", "T5", "T8"
                                    If Prozessoren.IndexOf("TR") < 0 Then Prozessoren &= " TR"
                                Case "T9", "T10", "T11", "T12"
                                    If Prozessoren.IndexOf(Me.TokenString.ToUpper()) < 0 Then
                                        Prozessoren = Prozessoren & " " & Me.TokenString.ToUpper()
                                    End If
                            End Select
                            Scanstep = eStrukturStep.Komma
                        End If
                    Else
                        Scanstep = eStrukturStep.Beenden
                    End If
                End If
            End If
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Older form: only the first processor value counts, and the entry is pushed as soon as it is
    ''' known; "= T4, T11" pushes just "TR".
    ''' </summary>
    Public Function ParseCompilerDirectiveIf_alt() As Boolean
        Dim Pt As Point = Me.CurrentPosition
        Dim Scanstep As eStrukturStep
        Scanstep = eStrukturStep.Prozessor
        Do While Not Eof
            MoveNext()
            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If
            Dim Prozessoren As String
            If Scanstep <> eStrukturStep.Beenden Then
                Select Case Token
                    Case CInt(ADLexerToken.ReserviertesWort)
                        If Scanstep = eStrukturStep.Prozessor Then
                            If Me.TokenString.ToLower() <> "Prozessor".ToLower() And Me.TokenString.ToLower() <> "Processor".ToLower() Then
                                DefineProzessorStack.Push("")
                                Scanstep = eStrukturStep.Beenden
                            Else
                                Scanstep = eStrukturStep.Gleichheitszeichen
                            End If
                        End If
                    Case CInt(ADLexerToken.Symbol)
                        If Me.TokenString = "=" Then
                            Scanstep = eStrukturStep.ProzessorWert
                            Continue Do
                        End If
                        Scanstep = eStrukturStep.Beenden
                        DefineProzessorStack.Push("")
                End Select

                If Scanstep = eStrukturStep.ProzessorWert AndAlso Me.TokenString.Trim() <> "" Then
                    Prozessoren = ""
                    Select Case Me.TokenString.ToUpper()
                        Case "ADSP"
                            Prozessoren = "T9 T10"
                        Case "T2", "T4", "T5", "T8"
                            Prozessoren = "TR"
                        Case "T9", "T10", "T11", "T12"
                            Prozessoren = Me.TokenString.ToUpper()
                    End Select
                    DefineProzessorStack.Push(Prozessoren)
                    Scanstep = eStrukturStep.Beenden
                End If
            End If
        Loop
        Return False
    End Function

    Public Function ParseCompilerDirectiveElse() As Boolean
        Dim Prozessoren As String
        ' The top entry is replaced by its complement within "TR T9 T10 T11 T12". Example: "T9
        ' T10" becomes "TR T11 T12". If the top entry or the complement is empty, the top entry is
        ' left as it is.
        Dim Ergebnis As Boolean
        Dim Pt As Point
        Dim Rest As String
        Dim AktuelleProzessoren As String = ""
        Rest = ""
        If DefineProzessorStack.Count > 0 Then
            AktuelleProzessoren = DefineProzessorStack.Peek()
        End If
        ' The trailing space lets each Replace remove a whole name with its separator, so removing
        ' "TR" and "T11" from the list leaves "T9 T10 T12".
        Prozessoren = "TR T9 T10 T11 T12 "
        Dim Teile() As String
        Dim Anzahl As Integer
        Teile = AktuelleProzessoren.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Anzahl = 0
        For Each Teil As String In Teile
            Prozessoren = Prozessoren.Replace(Teil.Trim() & " ", "")
            Anzahl += 1
        Next
        Prozessoren = Prozessoren.Trim()
        If Prozessoren <> "" AndAlso AktuelleProzessoren <> "" Then
            If DefineProzessorStack.Count > 0 Then
                DefineProzessorStack.Pop()
            End If
            DefineProzessorStack.Push(Prozessoren.Trim())
        End If
        Pt = Me.CurrentPosition
        ' The rest of the #Else line is consumed so ParseUnit resumes on the next line.
        Do While Not Eof
            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If
            MoveNext()
        Loop
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Pops the entry of the matching #If when the stack is not empty, then skips the rest of the
    ''' line.
    ''' </summary>
    Public Function ParseCompilerDirectiveEndif() As Boolean
        Dim Ergebnis As Boolean
        Dim Pt As Point
        Dim Rest As String
        Dim AktuelleProzessoren As String = ""
        Rest = ""
        If DefineProzessorStack.Count > 0 Then
            AktuelleProzessoren = DefineProzessorStack.Pop()
        End If
        Pt = Me.CurrentPosition
        Do While Not Eof
            If CurrentPosition.Y <> Pt.Y Then
                Return False
            End If
            MoveNext()
        Loop
        Return Ergebnis
    End Function

    ''' <summary>
    ''' Stack.ToArray lists the top first, so this returns the innermost non-empty processor list,
    ''' or "" when every entry is empty.
    ''' </summary>
    Private Function aktiver_Prozessor() As String
        Dim Stapel() As String = DefineProzessorStack.ToArray()
        If Stapel Is Nothing Then
            Return ""
        End If
        For Each Eintrag As String In Stapel
            If Eintrag <> "" Then
                Return Eintrag
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Records the line's Level, NextLevel and Typ and updates the running Indent; the Finally
    ''' block always skips the rest of line Y, so the caller continues on the next line. Move
    ''' consumes the keyword first; declaration keywords pass False because their parser has already
    ''' moved on.
    ''' </summary>
    Private Sub ParseIndent(ByVal Typ As eParseIndent, ByRef Indent As Integer, ByVal Y As Integer, Optional ByVal Move As Boolean = True)
        Try
            If Move Then
                MoveNext()
            End If
            Select Case Typ
                Case eParseIndent.If
                    ' Only a block If counts: Then must be followed by nothing but spaces and
                    ' comments. "If a Then b = 1" gets no entry and leaves Indent unchanged, and a
                    ' line without Then ends the scan the same way.
                    Do While Not Eof
                        If CurrentPosition.Y <> Y Then
                            Exit Sub
                        End If
                        If Token = ADLexerToken.then Then
                            Do While Not Eof
                                MoveNext()
                                If Eof Then Exit Do
                                If CurrentPosition.Y <> Y Then Exit Do
                                If Token <> ADLexerToken.Leerzeichen AndAlso Token <> ADLexerToken.[Rem] Then
                                    Exit Sub
                                End If
                            Loop
                            Indent_Eintragen(Y, Indent, Indent + 1, cIndentpunkte.eTyp.If)
                            Indent += 1
                            Exit Sub
                        End If
                        MoveNext()
                    Loop
                Case eParseIndent.inline
                    Indent_Eintragen(Y, Indent, Indent + 1, cIndentpunkte.eTyp.asm)
                    Indent += 1
                Case eParseIndent.inline_end
                    Indent -= 1
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.endasm)
                Case eParseIndent.Else
                    Indent_Eintragen(Y, Indent - 1, Indent, cIndentpunkte.eTyp.else)
                Case eParseIndent.Endif
                    Indent -= 1
                    Indent_Eintragen(Y, Indent, Indent, cIndentpunkte.eTyp.endif)
                Case eParseIndent.Select
                    ' Select indents by two so that Case lines sit one level in and their bodies
                    ' two levels in; End Select takes both back.
                    Indent_Eintragen(Y, Indent, Indent + 2, cIndentpunkte.eTyp.selectcase)
                    Indent += 2
                Case eParseIndent.Case
                    ' Case and Else sit one level left of the body and leave Indent unchanged.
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
                Case eParseIndent.Abschnitte
                    If IndentInitEventFinish Then
                        Indent = 1
                        Indent_Eintragen(Y, 0, Indent, cIndentpunkte.eTyp.Abschnitte)
                    Else
                        Indent_Eintragen(Y, 0, 0, cIndentpunkte.eTyp.Abschnitte)
                    End If
                    ContentDivider_eintragen(Y - 1, Typ)
                Case eParseIndent.Sub
                    ' Routines reset the indent to absolute values, so an unbalanced block inside
                    ' one does not carry into the next.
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
                Case eParseIndent.REGION
            End Select
        Finally
            Do While Not Eof
                If CurrentPosition.Y <> Y Then
                    Exit Do
                End If
                MoveNext()
            Loop
        End Try
    End Sub

    ''' <summary>
    ''' Called on closing lines, once both ends exist; the range runs from the end of the first line
    ''' to the end of the last, with the first line's level as depth.
    ''' </summary>
    Private Sub Setze_Controlstruktur_outline(ByVal Line As Integer, Optional ByVal CaseSuchen As Boolean = False)
        Dim ersteZeile, letzteZeile As Integer
        Dim SyntaxError As QWhale.Syntax.SyntaxError = Nothing
        If CodeBlock(Line, ersteZeile, letzteZeile, True, SyntaxError, CaseSuchen) AndAlso Indents(ersteZeile) IsNot Nothing Then
            OutlinesAdd(New OutlineRange(New Point(Me.Strings(ersteZeile).Length, ersteZeile), New Point(Me.Strings(letzteZeile).Length, letzteZeile), Indents(ersteZeile).Level, "..."))
        End If
    End Sub

    ''' <summary>
    ''' Splits the document into ranges at level-0 section headers: with 30 lines and headers on 5
    ''' and 18 the ranges are 0..4, 5..17 and 18..29. Passing level 0 avoids reading the start
    ''' line's own entry, and a document without headers gets no section ranges. These are added
    ''' last, so they lose to existing ranges on the same start line.
    ''' </summary>
    Private Sub Abschnit_outline()
        Dim Anfang As Integer
        Dim Ende As Integer = 0
        Dim letzteZeile As Integer = Me.Strings.Count - 1
        'bis zur letzten Zeile durchgehen
        Anfang = 0
        Do Until Anfang = -1 Or Ende = letzteZeile
            Ende = SucheTyp(cIndentpunkte.eTyp.Abschnitte, Anfang, 1, 0, 0) - 1
            If Ende < 0 Then
                If Anfang = 0 Then Exit Sub
                Ende = letzteZeile
            End If
            OutlinesAdd(New OutlineRange(New Point(Me.Strings(Anfang).Length, Anfang), New Point(Me.Strings(Ende).Length, Ende), 0, "..."))
            Anfang = Ende + 1
        Loop
    End Sub

    Private Function ParseUnit() As Boolean
        REGION_Outline_von_Y = -1
        Dim Indent As Integer = 0
        ' Last line already given its default entry. When tokens move to a new line, every line up
        ' to it gets a Text entry at the current indent, and the line just finished gets or loses
        ' the inactive and inline styles, hence the index minus one.
        Dim REGION_Outline_von_Y_in_ADuint As Integer = -1

        Outlines.Clear()
        SyntaxErrors.Clear()
        ContentDivider.Clear()
        Dim sekundenanzahl1 As System.DateTime = Now

        Dim Zeilenanzahl As Integer = Me.Strings.Count
        ' One slot per line; an empty document gives an empty array.
        ReDim Indents(Zeilenanzahl - 1)

        ' Shared flag that ParseUnit resets here and after every directive line; whenever it is
        ' False as a line is finished, that line gets the inactive style.
        ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
        Dim InclRoutineAktuelleZeile As Boolean = False
        AddIncludes = True
        SmartFormatOFF = False
        Dim istDirektivenZeile As Boolean = False
        Dim Lineerror As Boolean = False
        Dim inline As Boolean = False

        ' The token before the loop is the file's first token; a leading comment starting
        ' 'ADBASIC-SYSTEM-FILE marks this structure as a system include, which changes how
        ' SucheIdentifier colours its names and whether Suche_Declaration searches it.
        If Token = CInt(ADLexerToken.[Rem]) Then
            If Me.TokenString.IndexOf("'ADBASIC-SYSTEM-FILE") = 0 Then
                Struktur.isSystemInclude = True
                Struktur.SystemIncludeText = Me.TokenString
            End If
        End If

        Do While Not Eof
            If REGION_Outline_von_Y_in_ADuint <> CurrentPosition.Y Then
                Do While REGION_Outline_von_Y_in_ADuint <> CurrentPosition.Y
                    REGION_Outline_von_Y_in_ADuint += 1

                    Indent_Eintragen(REGION_Outline_von_Y_in_ADuint, Indent, Indent, cIndentpunkte.eTyp.Text)
                    If Not ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor Then Lineerror = True

                    If disableIfProcessorBlockhighlighting Then Lineerror = False

                    If istDirektivenZeile Then Lineerror = False

                    ' Lines finished inside a block marked inactive get that style unless the
                    ' highlighting is disabled or the line is a directive line; otherwise any
                    ' earlier style is removed.
                    If Lineerror Then
                        Me.Syntaxedit.Source.LineStyles.SetLineStyle(REGION_Outline_von_Y_in_ADuint - 1, IDInaktiv)
                    Else
                        Me.Syntaxedit.Source.LineStyles.RemoveLineStyle(REGION_Outline_von_Y_in_ADuint - 1)
                    End If

                    ' The inline keyword line is finished before inline becomes True and the
                    ' closing line after it turns False, so only the lines between them get the
                    ' inline style.
                    If inline Then
                        Me.Syntaxedit.Source.LineStyles.SetLineStyle(REGION_Outline_von_Y_in_ADuint - 1, IDInline)
                    ElseIf Not Lineerror Then
                        Me.Syntaxedit.Source.LineStyles.RemoveLineStyle(REGION_Outline_von_Y_in_ADuint - 1)
                    End If

                Loop
            End If
            ' Between inline and inline_end every token is skipped without dispatch, so
            ' declarations and indents inside are ignored.
            If InclRoutineAktuelleZeile Then
                inline = True
                'Wenn in asm Block dann den Rest ignorieren
                If Token <> CInt(ADLexerToken.inline_end) Then
                    MoveNext()
                    Continue Do
                End If

            End If
            ' Both flags describe the line now starting and are read when the token stream leaves
            ' it.
            istDirektivenZeile = False
            Lineerror = False

            Select Case Token
                Case CInt(ADLexerToken.inline)
                    ParseIndent(eParseIndent.inline, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                    InclRoutineAktuelleZeile = True
                Case CInt(ADLexerToken.inline_end)
                    ParseIndent(eParseIndent.inline_end, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                    inline = False
                    InclRoutineAktuelleZeile = False
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)
                ' Each declaration parser reads its own line; for routine keywords ParseIndent
                ' then records the indent without moving again.
                Case CInt(ADLexerToken.Dim)
                    ParseDimDeclaration()
                Case CInt(ADLexerToken.Label)
                    ParseLabelDeclaration()
                Case CInt(ADLexerToken.Lib_Sub)
                    ParseLibSubDeclaration()
                    ParseIndent(eParseIndent.Sub, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                Case CInt(ADLexerToken.Sub)
                    ParseSubDeclaration()
                    ParseIndent(eParseIndent.Sub, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                Case CInt(ADLexerToken.Endsub), CInt(ADLexerToken.Lib_Endsub)
                    ParseEndSubFunctionDeclaration()
                    ParseIndent(eParseIndent.Endsub, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                Case CInt(ADLexerToken.Endfunction), CInt(ADLexerToken.Lib_Endfunction)
                    ParseEndSubFunctionDeclaration()
                    ParseIndent(eParseIndent.Endfunction, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                Case CInt(ADLexerToken.Function)
                    ParseFunctionDeclaration()
                    ParseIndent(eParseIndent.Function, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                Case CInt(ADLexerToken.Lib_Function)
                    ParseLibFunctionDeclaration()
                    ParseIndent(eParseIndent.Function, Indent, REGION_Outline_von_Y_in_ADuint, Move:=False)
                Case CInt(ADLexerToken.define)
                    ParseDefineDeclaration()
                Case CInt(ADLexerToken.include)
                    ParseIncludeDeclaration()
                Case CInt(ADLexerToken.CompilerDirektive)
                    Select Case Me.TokenString.ToUpper()
                        Case "#IF"
                            ParseCompilerDirectiveIf()
                            Indent_Eintragen(REGION_Outline_von_Y_in_ADuint, 0, 0, cIndentpunkte.eTyp.HashIf)
                            ' After ParseCompilerDirectiveIf the position is on the next line, so
                            ' Y - 1 clears any style from the #If line itself.
                            Me.Syntaxedit.Source.LineStyles.RemoveLineStyle(CurrentPosition.Y - 1)
                            istDirektivenZeile = True

                        Case "#ELSE"
                            ParseCompilerDirectiveElse()
                            'Einrückenlevel macht hier keinen Sinn.
                            'Damt sofort ganses Level geändert wird, Nextindentlevel = aktuelles Indentlevel
                            Indent_Eintragen(REGION_Outline_von_Y_in_ADuint, 0, 0, cIndentpunkte.eTyp.HashElse)
                            Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)

                            istDirektivenZeile = True
                        Case "#ENDIF"
                            ParseCompilerDirectiveEndif()
                            'Einrückenlevel macht hier keinen Sinn.
                            Indent_Eintragen(REGION_Outline_von_Y_in_ADuint, 0, 0, cIndentpunkte.eTyp.HashEndif)
                            Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)


                        Case Else
                            MoveNext()

                    End Select
                    ' After every directive line the flag is True again and include names are
                    ' recorded again.
                    ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor = True
                    AddIncludes = ClassStruktur.ClassStrukturEintrag.SharedFuerDiesenProzessor
                Case CInt(ADLexerToken.If)
                    ParseIndent(eParseIndent.If, Indent, REGION_Outline_von_Y_in_ADuint)
                Case CInt(ADLexerToken.Else)
                    ParseIndent(eParseIndent.Else, Indent, REGION_Outline_von_Y_in_ADuint)
                Case CInt(ADLexerToken.Endif)
                    ParseIndent(eParseIndent.Endif, Indent, REGION_Outline_von_Y_in_ADuint)
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)

                Case CInt(ADLexerToken.Selectcase)
                    ParseIndent(eParseIndent.Select, Indent, REGION_Outline_von_Y_in_ADuint)
                Case CInt(ADLexerToken.Case), CInt(ADLexerToken.CCase), CInt(ADLexerToken.CaseElse)
                    ParseIndent(eParseIndent.Case, Indent, REGION_Outline_von_Y_in_ADuint)
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)
                Case CInt(ADLexerToken.Endselect)
                    ParseIndent(eParseIndent.Endselect, Indent, REGION_Outline_von_Y_in_ADuint)
                    'Der vorige Case Block wird auch als letzte Zeile in die outline aufgenommen
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint - 1, True)
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)

                Case CInt(ADLexerToken.For)
                    ParseIndent(eParseIndent.For, Indent, REGION_Outline_von_Y_in_ADuint)
                Case CInt(ADLexerToken.Next)
                    ParseIndent(eParseIndent.Next, Indent, REGION_Outline_von_Y_in_ADuint)
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)
                Case CInt(ADLexerToken.Do)
                    ParseIndent(eParseIndent.Do, Indent, REGION_Outline_von_Y_in_ADuint)
                Case CInt(ADLexerToken.Until)
                    ParseIndent(eParseIndent.Until, Indent, REGION_Outline_von_Y_in_ADuint)
                    Setze_Controlstruktur_outline(REGION_Outline_von_Y_in_ADuint, False)

                ' Any other reserved word consumes a single token; the rest of its line is handled
                ' token by token.
                Case CInt(ADLexerToken.ReserviertesWort)
                    Me.MoveNext()
                Case CInt(ADLexerToken.ADbasicAbschnitt)
                    ParseIndent(eParseIndent.Abschnitte, Indent, REGION_Outline_von_Y_in_ADuint)
                Case CInt(ADLexerToken.[Rem])


                    ' Comments carry region markers, ''' lines and the smart-format switch.
                    REGION_Outline_DESCRIPTION_Suchen()
                    SmartFormatOption_suchen()

                    Me.MoveNext()

                Case CInt(ADLexerToken.TraceSymbol)

                    Me.MoveNext()

                Case Else
                    Me.MoveNext()

            End Select
        Loop
        ' Section ranges come last so outlines of routines and control blocks on the same start
        ' lines keep priority.
        Abschnit_outline()
        Return True
    End Function


    ''' <summary>
    ''' Restarts the token stream and scans line by line: global variables whose table index lies in
    ''' either range are collected, the first number is taken as position, and a comment emits them
    ''' with the comment text minus its first character. "3 ... ' speed" passes 3, "speed" and the
    ''' collected indices. All values reset at each new line.
    ''' </summary>
    Public Sub ParseParFPars(ByVal Scan As ClassParFParScan)
        Dim oldzeile As Integer
        Dim element As Integer
        Dim List As New List(Of Integer)
        Dim Pos As Integer = -1
        oldzeile = 0
        MyBase.Reset()
        Do While Not Eof
            Select Case Token
                Case CInt(ADLexerToken.GlobaleVariable)
                    SyntaxTabellen.GlobaleVariablen.inTable(Me.TokenString, element)
                    If element >= 1 AndAlso element <= 80 Then
                        List.Add(element)
                    ElseIf element >= 1001 AndAlso element <= 1200 Then
                        List.Add(element)
                    End If

                Case CInt(ADLexerToken.Zahl)
                    If Pos = -1 Then Integer.TryParse(Me.TokenString, Pos)
                Case CInt(ADLexerToken.[Rem])
                    If List.Count > 0 AndAlso Pos <> -1 Then
                        Scan.Eintragen(Pos, Me.TokenString.Remove(0, 1).Trim, List)
                        Pos = -1
                        List.Clear()
                    End If

            End Select

            MoveNext()
            If CurrentPosition.Y <> oldzeile Then
                List.Clear()
                Pos = -1
                oldzeile = CurrentPosition.Y
            End If

        Loop
    End Sub


    ''' <summary>
    ''' Skips while printing or while already running. With parsing on, it resets the state, pushes
    ''' the base processor list, lexes and parses the unit and rebuilds IncludeStrukturListe as own
    ''' structure then systems. Includes opened after that can extend the list, and the to-do list
    ''' is published. The base ReparseText always runs last, and the Finally block clears the guard
    ''' even when parsing throws.
    ''' </summary>
    Public Overrides Sub ReparseText()

        If _imDrucken Then Exit Sub
        If rec Then Exit Sub
        rec = True

        Try
            If Not pSyntaxedit Is Nothing Then
                If Not _DeklarationenNichtScannen Then
                    DefineProzessorStack.Clear()
                    ToDoListe.Clear()
                    ' Die Fuktion .System[Typ].Eintrag wird als Aktivfdahnkeoit bewertet und 
                    ' Globale Deklarationen werden ignoriert, wen nder Compiler Prozessor frei ist
                    ' Daher wird hier meine freie globale Typdeklaration vorgehalten.
                    DefineProzessorStack.Push(classHT.ProzessorTypenListe)
                    AddIncludes = True
                    Reset()


                    MoveNext()
                    ParseUnit()
                    ' Further lexing, such as the colouring pass of MyBase.ReparseText, must not
                    ' record include names again.
                    AddIncludes = False
                    IncludeStrukturListe.Clear()
                    IncludeStrukturListe.Add(Struktur)
                    IncludeStrukturListe.AddRange(Systemliste)

                    ' Zunächst mal die eigene System-Struktur-Datei einladen
                    OpenIncludes(New List(Of String), IncludeStrukturListe, _Prozessor)

                    RaiseEvent NeueToDoListe(ToDoListe)
                Else
                    ' Without parsing the list still gets this file and the system structures, so
                    ' lookups keep working with the structure as it stands.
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
    End Sub

    ''' <summary>
    ''' A different processor is stored first and triggers a reparse; during a running reparse the
    ''' guard makes that call return at once. Each collected include except this file's own name
    ''' then raises eventOpenInclude, and an exception from one handler is swallowed so the
    ''' remaining files are still offered.
    ''' </summary>
    Public Sub OpenIncludes(ByVal Includeliste As List(Of String), ByVal IncludeStrukturListe As List(Of ClassStruktur), Prozessor As String)

        If _Prozessor <> Prozessor Then
            _Prozessor = Prozessor
            ReparseText()
        End If

        For Each Datei As String In ArrayListIncludes
            Try
                If Datei <> Struktur.Filename Then
                    RaiseEvent eventOpenInclude(Datei, Includeliste, IncludeStrukturListe, Prozessor)
                End If

            Catch ex As Exception
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Only the first value per line is kept, so ParseIndent's first reason for a divider stands.
    ''' </summary>
    Public Sub ContentDivider_eintragen(ByVal Index As Integer, ByVal Value As Object)
        If ContentDivider(Index) Is Nothing Then
            ContentDivider.Add(Index, Value)
        End If
    End Sub
    Public Overrides Function IsContentDivider(ByVal index As Integer) As Boolean
        Return Not (ContentDivider.Item(index) Is Nothing)
    End Function

    ''' <summary>
    ''' Undo and Redo go straight to the text source's IUndo interface.
    ''' </summary>
    Public Sub Undo()
        CType(pSyntaxedit.Source, QWhale.Editor.TextSource.IUndo).Undo()
    End Sub

    Public Sub Redo()
        CType(pSyntaxedit.Source, QWhale.Editor.TextSource.IUndo).Redo()
    End Sub

    ''' <summary>
    ''' Colours a multi-line hint with this lexer. Custom drawing is switched off for the pass so
    ''' identifiers are resolved by the lexer, and the state is carried from line to line. Each
    ''' CR-separated line takes its length plus one slot in ColorData, so "ab" CR "cde" fills 0..1
    ''' and 3..5 and leaves slot 2 at 0; BlockCopy counts bytes, hence the factor 2.
    ''' </summary>
    Public Sub FormatOutlineHint(ByVal S As String, ByRef ColorData() As Int16)
        Dim StringArray() As String = S.Split(ControlChars.Cr)

        ' Text ohne Styles parsen
        Dim state As Integer = 0
        Dim i As Integer
        Dim length As Integer
        Dim offset As Integer

        Dim line As String
        Dim substr() As Int16

        Dim rememberDraw As Boolean = _BenutzeCustomDraw
        _BenutzeCustomDraw = False
        ReparseText()


        ReDim ColorData(S.Length - 1)

        offset = 0

        For Each line In StringArray
            length = line.Length

            ReDim substr(length - 1)

            ParseText(state, 0, line, substr)
            System.Buffer.BlockCopy(substr, 0, ColorData, offset * 2, length * 2)
            offset = offset + length + 1
        Next

        _BenutzeCustomDraw = rememberDraw
    End Sub

    'Returns True if Text is a number
    'The routine can handle dec hex and binary formats. It returns the result in Zahl
    Public Function ermittle_Ganzzahl(ByVal Text As String, ByVal position As Point, ByRef Zahl As Integer) As Boolean
        Dim startindex As Integer
        Dim endindex As Integer
        Dim char1 As Char

        ' The word is taken at the character before the caret when the caret is not in column 0.
        CType(Me.Syntaxedit.Lines, QWhale.Editor.TextSource.IWordBreak).GetWord(Text, If(position.X > 0, position.X - 1, position.X), startindex, endindex)
        Dim Worttext As String = Text.Substring(startindex, endindex - startindex + 1)
        ' A neighbouring dot rejects the word, so parts of "1.5" or "a.b" are never read as
        ' integers.
        If startindex > 0 Then
            If Text.Substring(startindex - 1, 1) = "." Then Return False
        End If
        If endindex < Text.Length - 1 Then
            If Text.Substring(endindex + 1, 1) = "." Then Return False
        End If
        Worttext = Worttext.ToLower
        ' Binary digits are shifted into the incoming Zahl, so callers pass 0: "101b" then gives
        ' 5. At most 32 digits plus b are allowed, and 32 digits with a leading 1 give a negative
        ' value.
        If Worttext.EndsWith("b") Then
            ' Einzeichen überprüfen
            If Worttext.Length > 33 Then Return False

            For Each char1 In Worttext
                Select Case char1
                    Case "1"c
                        Zahl = Zahl << 1
                        Zahl += 1
                    Case "0"c
                        Zahl = Zahl << 1
                    Case "b"c
                        Exit For
                    Case Else
                        Return False
                End Select
            Next
        ElseIf Worttext.EndsWith("h") Then
            ' Every h is removed before parsing as hex, so "0FFh" gives 255; decimal text uses
            ' Integer.TryParse with the current culture.
            If Not Integer.TryParse(Worttext.Replace("h", ""), System.Globalization.NumberStyles.HexNumber, Nothing, Zahl) Then Return False
        Else
            If Not Integer.TryParse(Worttext, Zahl) Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A leading 0 is added when the hex text starts with a letter, matching LexZahlen, which only
    ''' lexes numbers starting with a digit: 255 gives "255", "0FFh" and "11111111b", and -1 gives
    ''' "0FFFFFFFFh".
    ''' </summary>
    Public Sub Erzeuge_dec_hex_bin(ByVal Zahl As Integer, ByRef dec As String, ByRef hex As String, ByRef bin As String)
        dec = Zahl.ToString()
        hex = Convert.ToString(Zahl, 16).ToUpper + "h"
        If Not Char.IsDigit(hex(0)) Then
            hex = "0" + hex
        End If
        bin = Convert.ToString(Zahl, 2) + "b"
    End Sub
#End Region

#Region "CodeCompletion"

    ''' <summary>
    ''' Completion data come from a ReflectionRepository built with the parser's case sensitivity
    ''' and syntax tree.
    ''' </summary>
    Public Overrides Function CreateRepository() As QWhale.Syntax.CodeCompletion.ICodeCompletionRepository
        Return New QWhale.Syntax.CodeCompletion.ReflectionRepository(CaseSensitive, SyntaxTree)
    End Function

#End Region

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AlreviaParser))
        Me.ImageList = New System.Windows.Forms.ImageList(Me.components)
        '
        'ImageList
        '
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

#Region "Controlstruktur"

    ''' <summary>
    ''' Clears any earlier highlight, then paints every line of the block CodeBlock finds for the
    ''' given line, using the Indents of the last parse.
    ''' </summary>
    Public Sub Mark_Controlblock(ByVal ZeilenNr As Integer)
        Dim ersteIfZeile, letzteIfzeile, i As Integer
        Unmark_ControlBlock()

        If Me.CodeBlock(ZeilenNr, ersteIfZeile, letzteIfzeile) Then
            For i = ersteIfZeile To letzteIfzeile
                Me.Syntaxedit.Source.LineStyles.SetLineStyle(i, IDBlock)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Visits every line and toggles IDBlock only where it is present, which removes it; cost grows
    ''' with the line count.
    ''' </summary>
    Public Sub Unmark_ControlBlock()
        Dim Zeile As Integer
        For Zeile = 0 To Me.Syntaxedit.Lines.Count - 1
            Dim LinesStyles As New List(Of ILineStyle)
            Me.Syntaxedit.Source.LineStyles.GetLineStyles(Zeile, LinesStyles)
            If LinesStyles.Count > 0 Then
                For Each AktuellerStyle As ILineStyle In LinesStyles
                    If AktuellerStyle.Index = IDBlock Then
                        Me.Syntaxedit.Source.LineStyles.ToggleLineStyle(Zeile, IDBlock)
                        Exit For
                    End If
                Next
            End If
        Next
    End Sub
#End Region

#Region "Region"


    Private Commentindent As Integer

    ''' <summary>
    ''' Lowers Commentindent to the smallest leading-whitespace width seen and returns the string
    ''' unchanged; empty strings do not count.
    ''' </summary>
    Private Function GetcommentIndent(ByVal s As String) As String
        If s.Length = 0 Then
            Return s
        End If

        Dim indent As Integer = s.Length - s.TrimStart().Length
        Commentindent = Math.Min(Commentindent, indent)
        Return s
    End Function

    ''' <summary>
    ''' The apostrophe used by CommentSelection and UncommentSelection.
    ''' </summary>
    Public Overrides Function GetSingleLineComment() As String
        Return "'"
    End Function

    ''' <summary>
    ''' Notes bookmarks in the selection and widens the selection to whole lines before asking for a
    ''' description. A non-empty answer wraps the text in '&lt;Region&gt; "text" and
    ''' '&lt;Endregion&gt;, the forms REGION_Outline_DESCRIPTION_Suchen matches. The bookmarks move
    ''' one line down for the inserted header. An empty answer or cancel changes only the selection.
    ''' </summary>
    Public Sub Region_Block(ByVal TS As QWhale.Editor.TextSource.ITextSource)
        Dim LineEnde As Integer
        If Me.Syntaxedit.Selection.SelectedText <> "" Then
            Dim Suchresultate As New List(Of Integer)
            With Me.Syntaxedit.Selection.SelectionRect
                Dim LineAnfang As Integer = .Top
                LineEnde = .Bottom
                For Each Befehl As QWhale.Editor.TextSource.IBookMark In TS.BookMarks
                    If Befehl.Position.Y >= LineAnfang And Befehl.Position.Y <= LineEnde Then
                        Suchresultate.Add(Befehl.Line)
                    End If
                Next
            End With
            'Auswahl auf ganze Zeilen erweitern
            Me.Syntaxedit.Selection.SelectionRect = New Rectangle(0, Me.Syntaxedit.Selection.SelectionRect.Top, Me.Syntaxedit.Selection.SelectionRect.Right, Me.Syntaxedit.Selection.SelectionRect.Height)

            '' Kommentar rausholen
            Dim Eingabe As String
            Dim Text As New System.Text.StringBuilder
            Eingabe = InputBox("Region description:")
            If Eingabe <> "" Then
                Text.Append("'<Region> """)
                Text.Append(Eingabe)
                Text.Append("""")
                Text.Append(CType(Syntaxedit.Source, QWhale.Editor.TextSource.ITextExport).LineTerminator)
                Text.Append(Me.Syntaxedit.Selection.SelectedText)
                Text.Append(CType(Syntaxedit.Source, QWhale.Editor.TextSource.ITextExport).LineTerminator)
                Text.Append("'<Endregion>")
                Me.Syntaxedit.Selection.SelectedText = Text.ToString()
                Dim Zeile As Integer
                For Each Zeile In Suchresultate
                    TS.BookMarks.SetBookMark(New QWhale.Editor.TextSource.BookMark(Zeile + 1, 0, Integer.MaxValue))
                Next
                Me.Syntaxedit.Selection.SmartFormatDocument()
            End If
        End If
    End Sub
#End Region

#Region "AuskommenFehlermarkieren"
    ''' <summary>
    ''' Line style IDs are -1 until the Syntaxedit setter registers the styles; LoadStylesFrom
    ''' checks this before recolouring.
    ''' </summary>
    Private IDBlock As Integer = -1
    Private IDFehler As Integer = -1
    Private IDInaktiv As Integer = -1
    Private IDInline As Integer = -1
    ''' <summary>
    ''' Read by ParseIndent for section headers: True gives section bodies level 1, False keeps them
    ''' at 0.
    ''' </summary>
    Public IndentInitEventFinish As Boolean = True
    Private IDNr As Integer = -1

    ''' <summary>
    ''' Line is 1-based; the style goes on line Line - 1.
    ''' </summary>
    Public Sub Mark_Error(ByVal Line As Integer)
        Me.Syntaxedit.Source.LineStyles.SetLineStyle(Line - 1, IDFehler)
    End Sub

    ''' <summary>
    ''' Removes only the error style, line by line, leaving block, inactive and inline marks in
    ''' place.
    ''' </summary>
    Public Sub Unmark_Errors()
        Dim Errors As New List(Of QWhale.Editor.TextSource.ILineStyle)
        Dim i As Integer
        For i = 0 To Me.Syntaxedit.Lines.Count - 1
            Errors.Clear()
            Dim style As QWhale.Editor.TextSource.LineStyle
            Me.Syntaxedit.Source.LineStyles.GetLineStyles(i, Errors)
            If Errors.Count > 0 Then
                For Each style In Errors
                    If style.Index = IDFehler Then
                        Syntaxedit.Source.LineStyles.ToggleLineStyle(i, IDFehler)
                        Exit For
                    End If
                Next
            End If

        Next
    End Sub

    ''' <summary>
    ''' Clears every line style, inactive and inline marks included, inside one update batch;
    ''' ParseUnit sets those again on the next parse.
    ''' </summary>
    Public Sub Unmark_All()
        CType(Syntaxedit.Source, QWhale.Common.IUpdate).BeginUpdate()
        Syntaxedit.Source.LineStyles.Clear()
        CType(Syntaxedit.Source, QWhale.Common.IUpdate).EndUpdate()
        CType(Syntaxedit, Control).Refresh()
    End Sub

#End Region

#Region "GoToDeclaration, Quickinfo"


    ''' <summary>
    ''' Only the first structure that knows the name decides. A Define, Dim or Const counts only
    ''' when it has no routine range (VonZeile = -1); a Sub, Function or Label always counts. The
    ''' answer is that structure's system flag. If all its matches are hidden or routine-local, the
    ''' result is False without looking further.
    ''' </summary>
    Public Function Suche_System_Declaration(ByVal Text As String, ByVal CursorZeile As Integer) As Boolean
        Dim Element As List(Of ClassStruktur.ClassStrukturEintrag) = Nothing
        For Each Struktur As ClassStruktur In IncludeStrukturListe
            Element = Struktur.sucheEintraege(Text, CursorZeile)
            If Not Element Is Nothing Then
                For Each StrukturEintrag As ClassStruktur.ClassStrukturEintrag In Element
                    If Not StrukturEintrag.Hide Then
                        If StrukturEintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Define Or StrukturEintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.Dim Or StrukturEintrag.EintragTyp = ClassStruktur.eStrukturEintragTyp.const Then
                            If StrukturEintrag.VonZeile = -1 Then
                                Return Struktur.isSystemInclude
                            End If
                        Else
                            Return Struktur.isSystemInclude
                        End If
                    End If
                Next
                Return False
            Else
                CursorZeile = -1
            End If
        Next
        Return False

    End Function

    ''' <summary>
    ''' The first structure that knows the name wins, and Datei becomes its path and file name;
    ''' system includes take part only with AuchSystemIncludes. The first match with a positive line
    ''' number sets Zeilennummer. A later match replaces it only when the cursor lies within that
    ''' match's routine range, which lets a local or parameter take precedence over an earlier
    ''' entry. The cursor line is passed only to the first structure.
    ''' </summary>
    Public Function Suche_Declaration(ByVal Text As String, ByVal CursorZeile As Integer, ByRef Zeilennummer As Integer, ByRef Datei As String, ByVal AuchSystemIncludes As Boolean) As Boolean
        Dim Element As List(Of ClassStruktur.ClassStrukturEintrag) = Nothing
        Dim Suchzeile As Integer = CursorZeile

        Zeilennummer = 0
        Datei = ""

        For Each Struktur As ClassStruktur In IncludeStrukturListe
            Dim ext As String = IO.Path.GetExtension(Struktur.Filename).ToUpper
            If Not Struktur.isSystemInclude Or AuchSystemIncludes Then

                Element = Struktur.sucheEintraege(Text, Suchzeile)
                If Not Element Is Nothing Then
                    For Each StrukturEintrag As ClassStruktur.ClassStrukturEintrag In Element
                        If Zeilennummer = 0 Then
                            ' Erste Zeilennummer auf jedem Fall eintragen
                            If StrukturEintrag.ZeilenNr > 0 Then
                                Zeilennummer = StrukturEintrag.ZeilenNr
                            End If

                        Else
                            ' Überbleibsel aus prozessorabhängigen Deklarationen. Nur sransprunge zu kommentierten Vars ausführen
                            If StrukturEintrag.VonZeile <> -1 Then
                                If CursorZeile >= StrukturEintrag.VonZeile And CursorZeile <= StrukturEintrag.BisZeile Then
                                    If StrukturEintrag.ZeilenNr > 0 Then
                                        ' Karteninterne Struktur haben immer erstZeilennummer null, somit ist es OK, zu Lib-Deklaration zu springen.
                                        Zeilennummer = StrukturEintrag.ZeilenNr
                                        Exit For
                                    Else
                                        Exit For
                                    End If
                                End If
                            End If
                        End If
                    Next

                    Datei = System.IO.Path.Combine(Struktur.Pfad, Struktur.Filename)
                    Return True

                End If
            End If
            Suchzeile = -1
        Next

        Return False
    End Function

    ''' <summary>
    ''' A match with a positive line number whose routine range holds the cursor is returned at
    ''' once. Otherwise a name is returned only when exactly one structure produced a single match;
    ''' more than one such structure, or none, gives "".
    ''' </summary>
    Public Function Suche_Declaration(ByVal Text As String, ByVal CursorZeile As Integer, ByVal AuchSystemIncludes As Boolean) As String
        Dim Element As List(Of ClassStruktur.ClassStrukturEintrag) = Nothing
        Dim Includeaufrufe As Integer = 0
        Dim DeklarationsSucheindex As Integer = CursorZeile
        Dim Ergebnis As String = ""
        Dim i As Integer = 0

        For Each Struktur As ClassStruktur In IncludeStrukturListe
            Dim ext As String = IO.Path.GetExtension(Struktur.Filename).ToUpper
            If Not Struktur.isSystemInclude Or AuchSystemIncludes Then

                Element = Struktur.sucheEintraege(Text, DeklarationsSucheindex)
                If Not Element Is Nothing Then
                    If Element.Count = 1 Then
                        Ergebnis = Element(0).Name
                        Includeaufrufe += 1
                    End If

                    For Each StrukturEintrag As ClassStruktur.ClassStrukturEintrag In Element
                        If StrukturEintrag.VonZeile <> -1 Then
                            If CursorZeile >= StrukturEintrag.VonZeile And CursorZeile <= StrukturEintrag.BisZeile Then
                                If StrukturEintrag.ZeilenNr > 0 Then
                                    ' Karteninterne Struktur haben immer erstZeilennummer null, somit ist es OK, zu Lib-Deklaration zu springen.
                                    Return StrukturEintrag.Name
                                End If
                            End If
                        End If
                    Next
                End If
            End If
            DeklarationsSucheindex = -1
        Next
        If Includeaufrufe = 1 Then
            Return Ergebnis
        Else
            Return ""
        End If
    End Function


    ''' <summary>
    ''' The first structure that knows the name decides the token. Dim entries colour as globals in
    ''' system includes and as variables elsewhere, routines as external keywords or as Sub and
    ''' Function names, and Define, Label and Const as defined names. The line number is passed only
    ''' to the first structure; no match gives -1.
    ''' </summary>
    Private Function SucheIdentifier(ByVal Text As String, ByVal ZeilenNr As Integer) As Integer
        Dim StrukturEintragTyp As ClassStruktur.eStrukturEintragTyp

        For Each Struktur As ClassStruktur In IncludeStrukturListe

            If Struktur.inListe(Text, StrukturEintragTyp, ZeilenNr, Struktur Is Me.Struktur) Then
                Select Case StrukturEintragTyp
                    Case ClassStruktur.eStrukturEintragTyp.Dim
                        If Struktur.isSystemInclude Then Return ADLexerToken.GlobaleVariable Else Return ADLexerToken.Variable
                    Case ClassStruktur.eStrukturEintragTyp.Sub
                        If Struktur.isSystemInclude Then Return ADLexerToken.DeklarationExternalKeyword Else Return ADLexerToken.DeklarationSub
                    Case ClassStruktur.eStrukturEintragTyp.Function
                        If Struktur.isSystemInclude Then Return ADLexerToken.DeklarationExternalKeyword Else Return ADLexerToken.DeklarationFunction
                    Case ClassStruktur.eStrukturEintragTyp.Define, ClassStruktur.eStrukturEintragTyp.Label, ClassStruktur.eStrukturEintragTyp.const
                        Return ADLexerToken.DeklarationDefines
                End Select

            End If
            ZeilenNr = -1
        Next
        Return -1
    End Function
#End Region

#Region "SmartFormat"

    ''' <summary>
    ''' ClassSmartFormat runs only when smart formatting is on globally, the line is not inactive or
    ''' inline, and no "&lt;SMARTFORMAT OFF" comment was found; the base formatting always follows.
    ''' The first tab stop is used as the indent width.
    ''' </summary>
    Public Overrides Function SmartFormatLine(ByVal index As Integer, ByVal text As String, ByVal textData() As Short, ByVal operations As QWhale.Syntax.ITextUndoList) As Integer
        If SmartFormatSourceCode Then
            If Zeile_ist_Inaktiv(index) Then
                Return MyBase.SmartFormatLine(index, text, textData, operations)
            Else
                If Not Me.SmartFormatOFF Then
                    Dim S As New ClassSmartFormat()
                    S.SmartFormatLine(index, text, textData, operations, AlignCommentPosition, Me.pSyntaxedit.Lines.TabStops(0))
                End If

                Return MyBase.SmartFormatLine(index, text, textData, operations)
            End If
        Else
            Return MyBase.SmartFormatLine(index, text, textData, operations)
        End If
    End Function
#End Region

    Private Sub syntaxEdit_CustomDraw(ByVal sender As Object, ByVal e As QWhale.Editor.CustomDrawEventArgs)
        ' Only text drawn before painting and outside the selection is considered, and below only
        ' runs styled as NormalerText, so lexer colours are never overridden.
        If e.DrawStage <> QWhale.Editor.DrawStage.Before Then Exit Sub

        If (e.DrawState And QWhale.Editor.DrawState.Text) = 0 Then Exit Sub
        If (e.DrawState And QWhale.Editor.DrawState.Selection) <> 0 Then Exit Sub

        ' The drawn style number is one higher than the AlreviaStyles value. A drawn style of 6
        ' therefore means NormalerText (5).
        Dim style As AlreviaParser.AlreviaStyles = CType(e.DrawInfo.Style - 1, AlreviaParser.AlreviaStyles)

        If style <> AlreviaParser.AlreviaStyles.NormalerText Then Exit Sub

        ' Draw coordinates are display lines; the text line is needed because line styles and
        ' declaration scopes use text lines.
        Dim Zeile As Integer = pSyntaxedit.DisplayLines.DisplayPointToPoint(1, e.DrawInfo.Line).Y

        If Zeile_ist_Inaktiv(Zeile) Then Exit Sub

        If pSyntaxedit Is Nothing Then Exit Sub

        ' The whole display line is lower-cased and the word at the drawn character cut out; when
        ' no word is found or the lookup throws, the drawn text is used instead.
        Dim textzeile As String = pSyntaxedit.DisplayLines.Item(e.DrawInfo.Line).ToLower
        Try

            Dim startIndex, endIndex As Integer
            If CType(Me.Syntaxedit.Lines, QWhale.Editor.TextSource.IWordBreak).GetWord(textzeile, e.DrawInfo.Char, startIndex, endIndex) Then
                textzeile = textzeile.Substring(startIndex, endIndex - startIndex + 1)
            Else
                ' No word found
                textzeile = e.DrawInfo.Text
            End If
        Catch ex As Exception

            textzeile = e.DrawInfo.Text

        End Try

        Dim Position As Point = pSyntaxedit.DisplayLines.DisplayPointToPoint(e.DrawInfo.Char, e.DrawInfo.Line)
        Dim sucheRecource As Integer = SucheIdentifier(textzeile, Position.Y)

        Try


            ' A match takes the colour and font style of its token's style. When the caret stands
            ' right after the word in the focused editor, quick info opens.
            If sucheRecource > -1 Then
                sucheRecource = GetLexerStyle(sucheRecource)

                e.Painter.TextColor = Me.Scheme.Styles(CType(sucheRecource, System.Int32)).ForeColor
                e.Painter.FontStyle = Me.Scheme.Styles(CType(sucheRecource, System.Int32)).FontStyle


                If Position.Y = Syntaxedit.Position.Y Then
                    If Position.X + textzeile.Length = Syntaxedit.Position.X Then
                        If CType(Syntaxedit, Control).Focused Then
                            Syntaxedit.QuickInfo()
                        End If
                    End If
                End If

            End If

        Catch ex As Exception

        End Try
    End Sub

#Region "CodeCompletion Listen"

    ''' <summary>
    ''' Parser is shared by all members and is passed on to the tool tip parts that need it.
    ''' </summary>
    Public Class AlreviaListMember
        Inherits QWhale.Syntax.CodeCompletion.ListMember

        Private s As String = ""
        Public Shared Parser As AlreviaParser

        ''' <summary>
        ''' Builds "(p1, p2) Qualifier" with the current parameter bold, and below it that
        ''' parameter's name and description as HTML. A description starting with "name:" loses that
        ''' prefix. Without parameters the text is "() Qualifier", a negative index gives Nothing,
        ''' and an index past the last parameter appends "too many parameters".
        ''' </summary>
        Public Function GetToolTipInfo() As AlreViaToolTipInfo
            If Parameters Is Nothing Then
                Return New AlreViaToolTipInfo("() " & Qualifier, AlreViaToolTipInfo.eTyp.Parser, Parser)
            End If
            If CurrentParamIndex < 0 Then
                Return Nothing
            End If
            Dim Info As New AlreViaToolTipInfo("(", AlreViaToolTipInfo.eTyp.Parser, Parser)
            Dim ParameterName As AlreViaToolTipInfo = Nothing
            Dim i As Integer
            Dim Beschreibung As String
            For i = 0 To Parameters.Count - 1
                If i > 0 Then
                    Info.Anhaengen(New AlreViaToolTipInfo(", ", AlreViaToolTipInfo.eTyp.Parser, Parser))
                End If
                If i = CurrentParamIndex Then
                    Info.Anhaengen(New AlreViaToolTipInfo(Parameters(i).Text, AlreViaToolTipInfo.eTyp.TextFett, Nothing))
                    ParameterName = New AlreViaToolTipInfo(Parameters(i).Name & ":", AlreViaToolTipInfo.eTyp.TextFett, Nothing)
                Else
                    Info.Anhaengen(New AlreViaToolTipInfo(Parameters(i).Text, AlreViaToolTipInfo.eTyp.Parser, Parser))
                End If
            Next
            Info.Anhaengen(New AlreViaToolTipInfo(") " & Qualifier, AlreViaToolTipInfo.eTyp.Parser, Parser))
            If CurrentParamIndex < Parameters.Count Then
                Beschreibung = Parameters(CurrentParamIndex).Description
                If Beschreibung.Trim().ToUpper().StartsWith(Parameters(CurrentParamIndex).Name.ToUpper() & ":") Then
                    Beschreibung = Trim(Beschreibung).Substring(Parameters(CurrentParamIndex).Name.Length + 1)
                End If
                If Beschreibung <> "" Then
                    Info.NeueZeile()
                    If ParameterName IsNot Nothing Then
                        Info.Anhaengen(ParameterName)
                    End If
                    Info.Anhaengen(New AlreViaToolTipInfo(Beschreibung, AlreViaToolTipInfo.eTyp.HTML, Nothing))
                End If
                Return Info
            End If
            Info.Anhaengen(New AlreViaToolTipInfo("   <b>too many parameters !</b>", AlreViaToolTipInfo.eTyp.HTML, Parser))
            Return Info
        End Function

        ''' <summary>
        ''' The member's CustomData text comes first, followed by the parameter part from
        ''' GetToolTipInfo, rendered as one tool tip string.
        ''' </summary>
        Public Overrides Function GetParamText(ByVal useFormatting As Boolean) As String
            Dim Info As New AlreViaToolTipInfo(CStr(CustomData), AlreViaToolTipInfo.eTyp.Parser, Parser)
            Dim ParameterInfo As AlreViaToolTipInfo = GetToolTipInfo()
            Info.Anhaengen(ParameterInfo)
            Return Info.AsToolTipString()
        End Function
    End Class

    Public Class AlreViaListMembers
        Inherits QWhale.Syntax.CodeCompletion.ListMembers

        Public SytaxEdit As QWhale.Editor.SyntaxEdit

        Public Sub New(ByVal SytaxEdit As QWhale.Editor.SyntaxEdit)
            Me.SytaxEdit = SytaxEdit
        End Sub

        Public Overrides Function CreateListMember() As QWhale.Syntax.CodeCompletion.IListMember
            ' Makes the library create AlreviaListMember, so GetParamText is used for tool tips.
            Return New AlreviaParser.AlreviaListMember()
        End Function
    End Class

    ''' <summary>
    ''' Parameter hints create the same member type, so they are rendered through GetToolTipInfo as
    ''' well.
    ''' </summary>
    Public Class AlreViaParameterInfo
        Inherits QWhale.Syntax.CodeCompletion.ParameterInfo

        Public Overrides Function CreateListMember() As QWhale.Syntax.CodeCompletion.IListMember
            Return New AlreviaParser.AlreviaListMember()
        End Function
    End Class
#End Region

    'This Enum is a Lexer token list. It must be exactly in sync with the Lexer
    Public Enum ADLexerToken
        ''' <summary>
        ''' Values also index Stylestable, which has slots 0 to 50: Processor is 50 and EndeMarke
        ''' 51, so a new token after Processor needs a larger table.
        ''' </summary>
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
        CCase    ' auch Case
        CaseElse
        Endselect
        [For]
        [Next]
        [Do]
        Until
        import
        TraceSymbol

        inline
        inline_end
        alteReserviertesWort
        [then]
        Label     'Label am anfang von einer Zeile
        Processor
        EndeMarke
    End Enum


End Class
End Namespace
