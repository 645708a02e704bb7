' Stand-in for the outside syntax-editor component: QWhale.Editor.Printing (prints the text of an
' editor through System.Drawing.Printing, with line numbers, colours, header and footer) and
' QWhale.Editor.Serialization.RtfExport (writes the text with the lexer's colours as RTF).
' Written from the IDE's calls.
Imports System.Drawing.Printing
Imports System.IO
Imports System.Text

Namespace QWhale.Editor

    Public Class PageHeader
        Public Property LeftText As String = ""
        Public Property CenterText As String = ""
        Public Property RightText As String = ""
        Public Property FontColor As Color = Color.Black
    End Class

    Public Class EditPrinting
        Private ReadOnly _owner As SyntaxEdit
        Private _doc As PrintDocument
        Private _lines As List(Of Integer)
        Private _firstCol As Integer, _lastCol As Integer
        Private _next As Integer
        Private _page As Integer

        Public Property AllowedOptions As PrintOptions
        Public Property Options As PrintOptions = PrintOptions.LineNumbers Or PrintOptions.UseSyntax Or PrintOptions.UseColors Or PrintOptions.UseHeader Or PrintOptions.UseFooter Or PrintOptions.PageNumbers
        Public ReadOnly Property Header As New PageHeader
        Public ReadOnly Property Footer As New PageHeader

        Friend Sub New(owner As SyntaxEdit)
            _owner = owner
        End Sub

        Friend ReadOnly Property PrintDocument As PrintDocument
            Get
                If _doc Is Nothing Then
                    _doc = New PrintDocument
                    AddHandler _doc.BeginPrint, AddressOf BeginPrint
                    AddHandler _doc.PrintPage, AddressOf PrintPage
                End If
                Return _doc
            End Get
        End Property

        Public ReadOnly Property PrinterSettings As PrinterSettings
            Get
                Return PrintDocument.PrinterSettings
            End Get
        End Property

        Private _printDialog As PrintDialog
        Public ReadOnly Property PrintDialog As PrintDialog
            Get
                If _printDialog Is Nothing Then _printDialog = New PrintDialog With {.Document = PrintDocument, .AllowSomePages = True}
                Return _printDialog
            End Get
        End Property

        Private _preview As PrintPreviewDialog
        Public ReadOnly Property PrintPreviewDialog As PrintPreviewDialog
            Get
                If _preview Is Nothing Then _preview = New PrintPreviewDialog With {.Document = PrintDocument}
                Return _preview
            End Get
        End Property

        Private _pageSetup As PageSetupDialog
        Public ReadOnly Property PageSetupDialog As PageSetupDialog
            Get
                If _pageSetup Is Nothing Then
                    _pageSetup = New PageSetupDialog With {.Document = PrintDocument}
                    _pageSetup.PageSettings = PrintDocument.DefaultPageSettings
                End If
                Return _pageSetup
            End Get
        End Property

        Public Function ExecutePrintDialog(owner As IWin32Window) As DialogResult
            Return PrintDialog.ShowDialog(owner)
        End Function

        Public Function ExecutePageSetupDialog(owner As IWin32Window) As DialogResult
            Return PageSetupDialog.ShowDialog(owner)
        End Function

        ''' <summary>
        ''' Shows the print preview. Without an installed printer the pages are drawn on letter-size
        ''' bitmaps and shown in a window of the same state as PrintPreviewDialog.
        ''' </summary>
        Public Sub ExecutePrintPreviewDialog()
            If PrinterSettings.InstalledPrinters.Count > 0 Then
                PrintPreviewDialog.ShowDialog()
                Return
            End If
            Dim pages As New List(Of Bitmap)
            BeginPrint(Me, New PrintEventArgs)
            Dim more As Boolean = True
            While more AndAlso pages.Count < 500
                Dim bmp As New Bitmap(850, 1100)
                Using g As Graphics = Graphics.FromImage(bmp)
                    g.Clear(Color.White)
                    Dim pe As New PrintPageEventArgs(g, New Rectangle(75, 75, 700, 950), New Rectangle(0, 0, 850, 1100), Nothing)
                    PrintPage(Me, pe)
                    more = pe.HasMorePages
                End Using
                pages.Add(bmp)
            End While
            Using f As New Form, panel As New FlowLayoutPanel
                f.Text = PrintPreviewDialog.Text
                f.WindowState = PrintPreviewDialog.WindowState
                f.ShowIcon = PrintPreviewDialog.ShowIcon
                f.Size = New Size(900, 700)
                panel.Dock = DockStyle.Fill
                panel.AutoScroll = True
                panel.BackColor = SystemColors.AppWorkspace
                For Each b As Bitmap In pages
                    panel.Controls.Add(New PictureBox With {.Image = b, .Size = b.Size, .Margin = New Padding(10)})
                Next
                f.Controls.Add(panel)
                f.KeyPreview = True
                AddHandler f.KeyDown, Sub(o, k)
                                          If k.KeyCode = Keys.Escape Then f.Close()
                                      End Sub
                f.ShowDialog()
            End Using
            For Each b As Bitmap In pages
                b.Dispose()
            Next
        End Sub

        Public Sub Print()
            PrintDocument.Print()
        End Sub

        ''' <summary>The lines to print: the shown lines, or those of the selection.</summary>
        Private Sub BeginPrint(sender As Object, e As PrintEventArgs)
            Dim src = _owner.Source
            _lines = New List(Of Integer)
            _firstCol = 0 : _lastCol = Integer.MaxValue
            Dim sel As Boolean = PrinterSettings.PrintRange = PrintRange.Selection OrElse (Options And PrintOptions.PrintSelection) <> 0 AndAlso PrinterSettings.PrintRange = PrintRange.Selection
            If sel AndAlso Not _owner.Selection.IsEmpty Then
                Dim a As Point = _owner.Selection.StartPoint, b As Point = _owner.Selection.EndPoint
                For y As Integer = a.Y To b.Y
                    _lines.Add(y)
                Next
            Else
                _lines.AddRange(_owner.VisibleLines)
            End If
            _next = 0
            _page = 0
        End Sub

        Private Sub PrintPage(sender As Object, e As PrintPageEventArgs)
            Dim g As Graphics = e.Graphics
            Dim m As Rectangle = e.MarginBounds
            Dim src = _owner.Source
            Dim lexer = _owner.Lexer
            Using f As New Font(_owner.Font.FontFamily, _owner.Font.Size, _owner.Font.Style)
                Dim lh As Single = f.GetHeight(g)
                Dim y As Single = m.Top
                _page += 1
                If (Options And PrintOptions.UseHeader) <> 0 Then
                    DrawHeader(g, Header, f, m, y)
                    y += lh * 1.5F
                End If
                Dim bottom As Single = m.Bottom - If((Options And PrintOptions.UseFooter) <> 0, lh * 1.5F, 0)
                Dim numW As Single = If((Options And PrintOptions.LineNumbers) <> 0, g.MeasureString("00000 ", f).Width, 0)
                Dim cw As Single = g.MeasureString("MMMMMMMMMM", f, 10000, StringFormat.GenericTypographic).Width / 10
                Dim fmt As StringFormat = StringFormat.GenericTypographic
                While _next < _lines.Count AndAlso y + lh <= bottom
                    Dim line As Integer = _lines(_next)
                    Dim s As String = src.Lines(line)
                    If numW > 0 Then
                        Using b As New SolidBrush(If((Options And PrintOptions.UseColors) <> 0, _owner.Gutter.LineNumbersForeColor, Color.Black))
                            g.DrawString((line + 1).ToString, f, b, m.Left, y)
                        End Using
                    End If
                    Dim colors As Short() = If((Options And PrintOptions.UseSyntax) <> 0, src.LexColors(line), Nothing)
                    For i As Integer = 0 To s.Length - 1
                        If s(i) = " "c Then Continue For
                        Dim col As Color = Color.Black
                        Dim fs As FontStyle = f.Style
                        If colors IsNot Nothing AndAlso i < colors.Length AndAlso colors(i) > 0 AndAlso lexer IsNot Nothing AndAlso colors(i) - 1 < lexer.Scheme.Styles.Count Then
                            Dim st = lexer.Scheme.Styles(colors(i) - 1)
                            If (Options And PrintOptions.UseColors) <> 0 Then col = st.ForeColor
                            fs = st.FontStyle
                        End If
                        Dim x As Single = m.Left + numW + i * cw
                        If x + cw > m.Right Then Exit For
                        Using b As New SolidBrush(col), ff As New Font(f, fs)
                            g.DrawString(s(i).ToString, ff, b, x, y, fmt)
                        End Using
                    Next
                    Dim r = _owner.Outlining.RangeAt(line)
                    If r IsNot Nothing AndAlso Not r.Visible AndAlso _owner.Outlining.AllowOutlining Then
                        g.DrawString(" ...", f, Brushes.Gray, m.Left + numW + s.Length * cw, y)
                    End If
                    y += lh
                    _next += 1
                End While
                If (Options And PrintOptions.UseFooter) <> 0 Then
                    Dim fy As Single = m.Bottom - lh
                    Dim ft As New PageHeader With {.LeftText = Footer.LeftText, .CenterText = Footer.CenterText, .FontColor = Footer.FontColor,
                        .RightText = If((Options And PrintOptions.PageNumbers) <> 0, "Page " & _page.ToString, Footer.RightText)}
                    DrawHeader(g, ft, f, m, fy)
                End If
                e.HasMorePages = _next < _lines.Count
            End Using
        End Sub

        Private Shared Sub DrawHeader(g As Graphics, h As PageHeader, f As Font, m As Rectangle, y As Single)
            Using b As New SolidBrush(h.FontColor)
                If h.LeftText <> "" Then g.DrawString(h.LeftText, f, b, m.Left, y)
                If h.CenterText <> "" Then g.DrawString(h.CenterText, f, b, m.Left + (m.Width - g.MeasureString(h.CenterText, f).Width) / 2, y)
                If h.RightText <> "" Then g.DrawString(h.RightText, f, b, m.Right - g.MeasureString(h.RightText, f).Width, y)
            End Using
        End Sub
    End Class

End Namespace

Namespace QWhale.Editor.Serialization

    ''' <summary>Writes the text of an editor as RTF: one colour per lexer style, bold/italic as the style says.</summary>
    Public Class RtfExport
        Public Sub Write(edit As SyntaxEdit, stream As Stream)
            Dim src = edit.Source
            Dim styles = If(edit.Lexer IsNot Nothing, edit.Lexer.Scheme.Styles, Nothing)
            Dim colors As New List(Of Color) From {Color.Black}
            Dim sb As New StringBuilder
            sb.Append("{\rtf1\ansi\deff0{\fonttbl{\f0\fmodern ").Append(edit.Font.Name).Append(";}}")
            Dim body As New StringBuilder
            For y As Integer = 0 To src.Lines.Count - 1
                Dim s As String = src.Lines(y)
                Dim codes As Short() = src.LexColors(y)
                Dim i As Integer = 0
                While i < s.Length
                    Dim code As Integer = If(codes IsNot Nothing AndAlso i < codes.Length, codes(i), 0)
                    Dim j As Integer = i + 1
                    While j < s.Length AndAlso If(codes IsNot Nothing AndAlso j < codes.Length, codes(j), 0) = code
                        j += 1
                    End While
                    Dim col As Color = Color.Black
                    Dim fs As FontStyle = FontStyle.Regular
                    If styles IsNot Nothing AndAlso code > 0 AndAlso code - 1 < styles.Count Then
                        col = styles(code - 1).ForeColor
                        fs = styles(code - 1).FontStyle
                    End If
                    Dim ci As Integer = colors.FindIndex(Function(c) c.ToArgb = col.ToArgb)
                    If ci < 0 Then
                        colors.Add(col)
                        ci = colors.Count - 1
                    End If
                    body.Append("{\cf").Append(ci + 1)
                    If (fs And FontStyle.Bold) <> 0 Then body.Append("\b")
                    If (fs And FontStyle.Italic) <> 0 Then body.Append("\i")
                    body.Append(" ")
                    For Each c As Char In s.Substring(i, j - i)
                        Select Case c
                            Case "\"c, "{"c, "}"c
                                body.Append("\"c).Append(c)
                            Case Else
                                body.Append(c)
                        End Select
                    Next
                    body.Append("}")
                    i = j
                End While
                If y < src.Lines.Count - 1 Then body.Append("\par").Append(vbCrLf)
            Next
            sb.Append("{\colortbl ;")
            For Each c As Color In colors
                sb.Append("\red").Append(c.R).Append("\green").Append(c.G).Append("\blue").Append(c.B).Append(";")
            Next
            sb.Append("}").Append(vbCrLf)
            sb.Append("\f0\fs").Append(CInt(edit.Font.SizeInPoints * 2)).Append(" ")
            sb.Append(body).Append("}")
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(sb.ToString)
            stream.Write(bytes, 0, bytes.Length)
        End Sub
    End Class

End Namespace
