Imports System.Drawing

''' <summary>
''' The rules the editing jobs rest on: the smart format of a line (ClassSmartFormat, on the colour
''' codes of AdwinParser) and the jump list behind Jump backward/forward (cSprungliste).
''' </summary>
<Collection("IDE")>
Public Class EditRegelnTests

    Public Sub New(ByVal Programm As Programmstart)
    End Sub

    ''' <summary>A line as smart format leaves it: coloured by the parser, the changes applied from the back.</summary>
    Private Shared Function Formatiert(ByVal Zeile As String, Optional ByVal Kommentarspalte As Integer = -1) As String
        ' The parser colours as in an editor (as FSettings joins its preview).
        Dim Parser As New ADbasic6.AdwinParser
        Dim SE As New ADbasic6.MySyntaxEdit(Nothing)
        SE.Lexer = Parser
        Parser.Syntaxedit = SE
        Dim Farben As Short() = New Short(Zeile.Length - 1) {}
        Parser.ParseText(0, 0, Zeile, Farben)
        Dim Aenderungen As QWhale.Syntax.ITextUndoList = New QWhale.Syntax.TextUndoList
        Call New ADbasic6.ClassSmartFormat().SmartFormatLine(0, Zeile, Farben, Aenderungen, Kommentarspalte, 2)
        For Each A As QWhale.Syntax.TextUndo In Aenderungen.Cast(Of QWhale.Syntax.TextUndo).OrderByDescending(Function(u) u.Start).ToList()
            Zeile = Zeile.Substring(0, A.Start) & A.Text & Zeile.Substring(A.Start + A.Len)
        Next
        Return Zeile
    End Function

    <Fact>
    Public Sub SmartFormat_AbstaendeUmOperatorenKommasUndKlammern()
        Assert.Equal("  x = a + 1", Formatiert("  x=a+1"))
        Assert.Equal("  x = a - -1", Formatiert("  x=a- - 1"))              ' binary minus, then a sign
        Assert.Equal("  If (a <> b) Then", Formatiert("  If ( a<>b ) Then"))
        Assert.Equal("  y = f(a, b)", Formatiert("  y=f( a ,b)"))
        Assert.Equal("  s = ""a+b ,c""", Formatiert("  s=""a+b ,c"""))       ' strings stay as they are
        Assert.Equal("  x = 1 'a+b", Formatiert("  x=1 'a+b"))              ' comments too
    End Sub

    <Fact>
    Public Sub SmartFormat_KommentarAufSpalte()
        Assert.Equal("  x = 1" & New String(" "c, 13) & "'Wert", Formatiert("  x=1 'Wert", 20))
        ' Past the column a comment keeps two spaces.
        Assert.Equal("  langer_name = 1  'Wert", Formatiert("  langer_name=1      'Wert", 10))
    End Sub

    <Fact>
    Public Sub SmartFormat_KommentarEineSpalteVorDerSpalte_BehaeltZweiLeerzeichen()
        ' Code ending one column left of the comment column, comment right after it.
        Assert.Equal("  x = 1  'c", Formatiert("  x=1'c", 8))
    End Sub

    <Fact>
    Public Sub SmartFormat_TabsVorOperatorUndKommentar()
        ' Each tab counts as one space; surplus ones go as surplus spaces do.
        Assert.Equal("  x = 1", Formatiert("  x" & vbTab & vbTab & "=1"))
        Assert.Equal("  y = f(a)", Formatiert("  y = f(a" & vbTab & vbTab & ")"))
        Assert.Equal("  x = 1  'c", Formatiert("  x=1" & vbTab & vbTab & vbTab & vbTab & "'c", 8))
    End Sub

    <Fact>
    Public Sub Sprungliste_ZurueckVorUndAbschneiden()
        Dim Zurueck As New ClassActionMitEintrag, Vor As New ClassActionMitEintrag
        Dim Liste As New ADbasic6.cSprungliste(Zurueck.Action, Vor.Action)
        Dim Ziele As New List(Of Integer)
        AddHandler Liste.Springe, Sub(s, Ziel) Ziele.Add(Ziel.Position.Y)

        For Zeile As Integer = 1 To 3
            Liste.ADD("a.bas", "/p", "/p/a.bas", New Point(0, Zeile), Nothing)
        Next
        Liste.ADD("a.bas", "/p", "/p/a.bas", New Point(5, 3), Nothing)      ' same line: no new entry
        Assert.True(Zurueck.Action.Enabled)
        Assert.False(Vor.Action.Enabled)
        Zurueck.Eintrag.PerformClick()
        Zurueck.Eintrag.PerformClick()
        Assert.Equal({2, 1}, Ziele.ToArray())
        Assert.False(Zurueck.Action.Enabled)
        Vor.Eintrag.PerformClick()
        Assert.Equal(2, Ziele.Last())

        ' A new jump after going back drops the entries ahead.
        Liste.ADD("b.bas", "/p", "/p/b.bas", New Point(0, 9), Nothing)
        Assert.False(Vor.Action.Enabled)
        Zurueck.Eintrag.PerformClick()
        Assert.Equal(2, Ziele.Last())

        ' At most 20 places are kept.
        For Zeile As Integer = 10 To 40
            Liste.ADD("a.bas", "/p", "/p/a.bas", New Point(0, Zeile), Nothing)
        Next
        Assert.Equal(19, Liste.Pos)
    End Sub

    <Fact>
    Public Sub Sprungliste_SpruengeVonAussen_InAndereDateiAufGleicheZeile()
        Dim Zurueck As New ClassActionMitEintrag, Vor As New ClassActionMitEintrag
        Dim Liste As New ADbasic6.cSprungliste(Zurueck.Action, Vor.Action)
        Dim Ziele As New List(Of String)
        AddHandler Liste.Springe, Sub(s, Ziel) Ziele.Add(Ziel.DateiMitPfad)

        ' Two jumps from outside the editor (no window), same line, different files: both count.
        Liste.ADD("a.bas", "/p", "/p/a.bas", New Point(0, 5), Nothing)
        Liste.ADD("b.bas", "/p", "/p/b.bas", New Point(0, 5), Nothing)
        Assert.Equal(1, Liste.Pos)
        Zurueck.Eintrag.PerformClick()
        Assert.Equal({"/p/a.bas"}, Ziele.ToArray())
    End Sub

    ''' <summary>An action bound to a menu entry, as FHauptform binds Jump backward/forward.</summary>
    Private Class ClassActionMitEintrag
        Public ReadOnly Eintrag As New ToolStripMenuItem
        Public ReadOnly Action As New ADbasic6.ClassAction("Jump", "Jump", "", True, -1, Nothing, Nothing)
        Public Sub New()
            Action.ADD(Eintrag)
        End Sub
    End Class
End Class
