' Shows timing statistics for ten processes in a read-only grid. Columns are processes 1 to 10,
' and rows are seven statistics whose labels are drawn by hand into the row headers. The
' constructor builds the columns and rows and leaves the grid in the grey Control colour.
' Daten_Anzeigen then fills it from a ClassADwinDaten snapshot and switches it to the Window
' colour. Each process's values come from a block of TimingDaten that starts at Prozess * 15, so
' the row order, the Title array in the painter and the offsets read must stay aligned.
Imports AlreVia
Namespace ADbasic6
Public Class UCTiming
    ''' <summary>
    ''' Starts True, so the first assignment of False in Initialisierung passes the change check and
    ''' actually applies the grey colours.
    ''' </summary>
    Private _EnableGrid As Boolean = True


    ''' <summary>
    ''' Columns are appended in call order, and that position is the column index Daten_Anzeigen
    ''' writes to: process N goes to column N - 1. The width is scaled by the DPI helper from a base
    ''' of 70.
    ''' </summary>
    Public Sub ADDColumn(ByVal Visible As Boolean, ByVal Text As String)
        Dim neueSpalte As New DataGridViewTextBoxColumn
        neueSpalte.Visible = Visible
        neueSpalte.Width = Mit_DPIFaktor_umrechnen(70)
        neueSpalte.ReadOnly = True
        neueSpalte.Resizable = DataGridViewTriState.False
        neueSpalte.HeaderText = Text
        neueSpalte.SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns.Add(neueSpalte)
    End Sub

    Public Property EnableGrid() As Boolean
        Get
            Return _EnableGrid
        End Get
        Set(ByVal value As Boolean)
            ' Colours change only on a real change of value. The cell background is copied from
            ' the grid background so that the empty area and the cells match.
            If _EnableGrid <> value Then
                _EnableGrid = value
                DGV.BackgroundColor = If(_EnableGrid, SystemColors.Window, SystemColors.Control)
                DGV.DefaultCellStyle.BackColor = DGV.BackgroundColor
            End If
        End Set
    End Property

    Private Sub Initialisierung()
        DGV.RowTemplate.Height = Mit_DPIFaktor_umrechnen(16)
        DGV.RowHeadersWidth = Mit_DPIFaktor_umrechnen(120)

        ' Removes any existing columns so that the ten added below occupy indices 0 to 9.
        DGV.Columns.Clear()

        For i As Integer = 1 To 10
            ADDColumn(True, "Process " & i.ToString)
        Next
        ' There is one row per statistic. Title in DGV_CellPainting has eight entries, one more
        ' than the row count, because its first entry belongs to the header row.
        DGV.RowCount = 7
        DGV.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        DGV.ClearSelection()
        EnableGrid = False
    End Sub

    Private Sub DGV_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DGV.CellPainting
        ' Only row-header cells (column -1) are custom painted; all other cells keep the default
        ' painting.
        If e.ColumnIndex > -1 Then Exit Sub

        e.PaintBackground(e.CellBounds, False)

        Dim Title() As String = New String() {"", _
         "min. Length", _
         "max. Length", _
         "Ø Length", _
         "max. Latency", _
         "max(Latency + Length)", _
         "count (Length > Delay)", _
         "Critical timings"}
        Dim y As Integer = 1
        ' RowIndex -1 is the top-left corner cell. It gets Title(0), an empty string, and a larger
        ' top offset, while data rows 0 to 6 map to Title(1) to Title(7).
        If e.RowIndex = -1 Then y = 5
        e.Graphics.DrawString(Title(e.RowIndex + 1), DGV.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + y)
        ' Marking the cell handled stops the grid from painting its own header content over the
        ' text.
        e.Handled = True
    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Initialisierung()

    End Sub

    Public Sub Daten_Anzeigen(ByVal ADwinDaten As ClassADwinTimer.ClassADwinDaten)
        EnableGrid = True
        For Prozess As Integer = 1 To 10
            ' A process is shown only if it is flagged as having timing information and the upper
            ' 16 bits of its header entry TimingDaten(Prozess) equal 4609. Otherwise all seven of
            ' its cells are blanked.
            If ADwinDaten.MitTimingInformation(Prozess) = True And (ADwinDaten.TimingDaten(Prozess) >> 16) = 4609 Then
                ' A negative value in the max-length slot leads to placeholders: "..." in the
                ' first five rows and empty text in the two count rows. For example, process 2
                ' checks TimingDaten(31).
                If ADwinDaten.TimingDaten(Prozess * 15 + 1) < 0 Then 'Daten
                    'Daten leeren = Entweder "" oder "..."
                    DGV(Prozess - 1, 0).Value = "..." 'Minimale Laufzeit
                    DGV(Prozess - 1, 1).Value = "..." 'Maximale Laufzeit
                    DGV(Prozess - 1, 2).Value = "..." 'Durchschnittliche Laufzeit
                    DGV(Prozess - 1, 3).Value = "..."
                    DGV(Prozess - 1, 4).Value = "..."
                    DGV(Prozess - 1, 5).Value = ""
                    DGV(Prozess - 1, 6).Value = ""
                Else
                    DGV(Prozess - 1, 0).Value = ADwinDaten.TimingDaten(Prozess * 15 + 0).ToString  'Minimale Laufzeit
                    DGV(Prozess - 1, 1).Value = ADwinDaten.TimingDaten(Prozess * 15 + 1).ToString  'Maximale Laufzeit
                    Dim ThreadTimingAverage As Double
                    Try
                        ' The BitConverter round trip reinterprets the stored bits as a Single
                        ' instead of converting the number arithmetically.
                        ThreadTimingAverage = BitConverter.ToSingle(BitConverter.GetBytes(ADwinDaten.TimingDaten(Prozess * 15 + 2)), 0)
                        ' This rounds to one decimal, e.g. 12.34 -> 123.4 -> CInt 123 -> 12.3. If
                        ' an exception occurs, the value stays 0 and "0.0" is shown.
                        ThreadTimingAverage = ThreadTimingAverage * 10
                        ' CInt rounds exact halves to even, for example 12.25 -> 122.5 -> 122 ->
                        ' 12.2.
                        ThreadTimingAverage = CInt(ThreadTimingAverage) / 10
                    Catch ex As Exception
                    End Try
                    DGV(Prozess - 1, 2).Value = ThreadTimingAverage.ToString("0.0") 'Durchschnittliche Laufzeit
                    ' The offsets are not in row order: row 4 reads offset 7 and row 5 reads
                    ' offset 6. Process 1 therefore uses indices 15, 16, 17, 19, 21, 22 and 23.
                    DGV(Prozess - 1, 3).Value = ADwinDaten.TimingDaten(Prozess * 15 + 4) 'Maximaler Latency
                    DGV(Prozess - 1, 4).Value = ADwinDaten.TimingDaten(Prozess * 15 + 7) 'Max(Latency+Length)
                    DGV(Prozess - 1, 5).Value = ADwinDaten.TimingDaten(Prozess * 15 + 6) 'Count(Length > Delay)
                    DGV(Prozess - 1, 6).Value = ADwinDaten.TimingDaten(Prozess * 15 + 8) 'Critical timings
                End If
            Else
                'Daten löschen
                DGV(Prozess - 1, 0).Value = ""
                DGV(Prozess - 1, 1).Value = ""
                DGV(Prozess - 1, 2).Value = ""
                DGV(Prozess - 1, 3).Value = ""
                DGV(Prozess - 1, 4).Value = ""
                DGV(Prozess - 1, 5).Value = ""
                DGV(Prozess - 1, 6).Value = ""
            End If
        Next
    End Sub

    Private Sub UCTiming_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131229)
    End Sub
End Class
End Namespace
