' Stand-in for the outside syntax-editor component, namespace QWhale.Common: written from the
' IDE's calls (borders, ranges, painter, dialog captions, error display).
Imports System.Globalization

Namespace QWhale.Common

    Public Enum EditBorderStyle
        None = 0
        FixedSingle = 1
        Fixed3D = 2
    End Enum

    ''' <summary>A text range from StartPoint to EndPoint (X = column, Y = line).</summary>
    Public Interface IRange
        Property StartPoint As Point
        Property EndPoint As Point
    End Interface

    ''' <summary>What the paint code and the CustomDraw handlers draw with.</summary>
    Public Interface IPainter
        Property Font As Font
        Property TextColor As Color
        Property BackColor As Color
        Property FontStyle As FontStyle
        ReadOnly Property FontWidth As Integer
        ReadOnly Property FontHeight As Integer
    End Interface

    ''' <summary>Painter on a Graphics: measures the fixed-pitch font and draws strings.</summary>
    Friend Class Painter
        Implements IPainter
        Private _font As Font = New Font("Courier New", 10)
        Private _fontStyle As FontStyle = FontStyle.Regular
        Private _styled As Font
        Private _w As Integer, _h As Integer
        Public Property TextColor As Color = Color.Black Implements IPainter.TextColor
        Public Property BackColor As Color = Color.Empty Implements IPainter.BackColor
        Public Graphics As Graphics

        Public Property Font As Font Implements IPainter.Font
            Get
                Return _font
            End Get
            Set(value As Font)
                If value Is Nothing OrElse value Is _font Then Return
                _font = value
                _styled = Nothing
                _w = 0
            End Set
        End Property

        Public Property FontStyle As FontStyle Implements IPainter.FontStyle
            Get
                Return _fontStyle
            End Get
            Set(value As FontStyle)
                If value <> _fontStyle Then _styled = Nothing
                _fontStyle = value
            End Set
        End Property

        Private Sub Measure()
            If _w > 0 Then Return
            Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
                Dim f As New StringFormat(StringFormat.GenericTypographic)
                f.FormatFlags = f.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces
                Dim s10 As SizeF = g.MeasureString(New String("M"c, 10), _font, 10000, f)
                _w = Math.Max(1, CInt(Math.Round(s10.Width / 10)))
                _h = Math.Max(1, CInt(Math.Ceiling(_font.GetHeight(g))) + 1)
            End Using
        End Sub

        Public ReadOnly Property FontWidth As Integer Implements IPainter.FontWidth
            Get
                Measure()
                Return _w
            End Get
        End Property

        Public ReadOnly Property FontHeight As Integer Implements IPainter.FontHeight
            Get
                Measure()
                Return _h
            End Get
        End Property

        Public Function CurrentFont() As Font
            If _fontStyle = _font.Style Then Return _font
            If _styled Is Nothing Then _styled = New Font(_font, _fontStyle)
            Return _styled
        End Function

        ''' <summary>Draws s at x, y, one fixed-width cell per character.</summary>
        Public Sub DrawText(s As String, x As Integer, y As Integer)
            If String.IsNullOrEmpty(s) OrElse Graphics Is Nothing Then Return
            Dim w As Integer = FontWidth
            If BackColor <> Color.Empty Then
                Using b As New SolidBrush(BackColor)
                    Graphics.FillRectangle(b, x, y, w * s.Length, FontHeight)
                End Using
            End If
            Using b As New SolidBrush(If(TextColor = Color.Empty, Color.Black, TextColor))
                Dim f As Font = CurrentFont()
                For i As Integer = 0 To s.Length - 1
                    If s(i) <> " "c Then Graphics.DrawString(s(i).ToString, f, b, x + i * w - 2, y, StringFormat.GenericDefault)
                Next
            End Using
        End Sub
    End Class

    ''' <summary>Shows an exception to the user.</summary>
    Public NotInheritable Class ErrorHandler
        Private Sub New()
        End Sub
        Public Shared Sub [Error](e As Exception)
            If e Is Nothing Then Return
            MessageBox.Show(e.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

    ''' <summary>Splits text into its lines.</summary>
    Public NotInheritable Class StringItem
        Private Sub New()
        End Sub
        Public Shared Function Split(s As String) As String()
            If s Is Nothing Then Return New String() {}
            Return s.Replace(vbCrLf, vbLf).Replace(vbCr, vbLf).Split(ChrW(10))
        End Function
    End Class

    ''' <summary>Captions and messages of the search and replace dialogs.</summary>
    Public NotInheritable Class StringConsts
        Private Sub New()
        End Sub
        Public Shared BeginLineCaption As String = "^ Beginning of line"
        Public Shared CloseCaption As String = "Close"
        Public Shared DlgReplaceCaption As String = "Replace"
        Public Shared DlgSearchCaption As String = "Find"
        Public Shared EndLineCaption As String = "$ End of line"
        Public Shared EntireScopeCaption As String = "&Entire scope"
        Public Shared EscapeCaption As String = "\ Escape special character"
        Public Shared FindNextCaption As String = "&Find Next"
        Public Shared FindWhatCaption As String = "Fi&nd what:"
        Public Shared FindWhatTextCaption As String = "$0 Find what text"
        Public Shared FromCursorCaption As String = "From &cursor"
        Public Shared HelpCaption As String = "Help"
        Public Shared LineBreakCaption As String = "\n Line break"
        Public Shared MarkAllCaption As String = "&Mark All"
        Public Shared MatchCaseCaption As String = "Match &case"
        Public Shared MatchWholeWordCaption As String = "Match &whole word"
        Public Shared OccurencesReplaced As String = "{0} occurrence(s) replaced."
        Public Shared OneCharInSetCaption As String = "[] Any one character in the set"
        Public Shared OneCharNotInSetCaption As String = "[^] Any one character not in the set"
        Public Shared OneOrMoreCaption As String = "+ One or more"
        Public Shared OrCaption As String = "| Or"
        Public Shared PromptOnReplaceCaption As String = "&Prompt on replace"
        Public Shared ReplaceAllCaption As String = "Replace &All"
        Public Shared ReplaceWithCaption As String = "Re&place with:"
        Public Shared SearchCaption As String = "Search"
        Public Shared SearchHiddenTextCaption As String = "Search &hidden text"
        Public Shared SearchReachedStartPos As String = "Search reached the starting point of the search for ""{0}""."
        Public Shared SearchUpCaption As String = "Search &up"
        Public Shared SelectionOnlyCaption As String = "&Selection only"
        Public Shared SingleCharCaption As String = ". Any single character"
        Public Shared StringNotFound As String = "The following specified text was not found: {0}"
        Public Shared TagCaption As String = "() Tagged expression"
        Public Shared TagExpressionCaption As String = "Tagged expression"
        Public Shared UseRegularExpressionsCaption As String = "Use &regular expressions"
        Public Shared ZeroOrMoreCaption As String = "* Zero or more"
        Public Shared Culture As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>Remembers the culture; the captions stay the English ones the dialogs were laid out for.</summary>
        Public Shared Sub Localize(culture As CultureInfo)
            StringConsts.Culture = culture
        End Sub
    End Class

End Namespace
