' Shows per-process timing figures in a grid with ten process columns and seven rows. Construction
' builds the columns, sets DPI-scaled sizes and greys the grid out through EnableGrid.
' Daten_Anzeigen is passed a timer data object, makes the grid active again and fills each process
' column from a block of TimingDaten, or blanks the column. Row header labels come from a fixed
' array drawn in CellPainting, not from row header values.
Imports System.ComponentModel
Namespace ADbasic6
Public Class UCTiming
    Private _EnableGrid As Boolean = True
    Sub ADDColumn(ByVal Visible As Boolean, ByVal Text As String)
        Dim Spalte As New DataGridViewTextBoxColumn

        Spalte.Visible = Visible
        ' Columns are 70 units wide scaled for DPI, and are read-only, fixed-size and unsortable.
        Spalte.Width = ModulGlobal.Mit_DPIFaktor_umrechnen(70)
        Spalte.ReadOnly = True
        Spalte.Resizable = DataGridViewTriState.False
        Spalte.HeaderText = Text
        Spalte.SortMode = DataGridViewColumnSortMode.NotSortable
        DGV.Columns.Add(Spalte)


    End Sub
    Private Sub Initialisierung()
        DGV.RowTemplate.Height = ModulGlobal.Mit_DPIFaktor_umrechnen(16)
        DGV.RowHeadersWidth = ModulGlobal.Mit_DPIFaktor_umrechnen(120)

        DGV.Columns.Clear()
        For I = 1 To 10
            ADDColumn(True, "Process " & I.ToString)
        Next


        ' Seven rows, one per non-empty label in the CellPainting array; the loop above made one
        ' column per process id 1 to 10.
        DGV.RowCount = 7
        DGV.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        DGV.ClearSelection()

        ' Because _EnableGrid starts True, this passes the equality check in EnableGrid and greys
        ' the grid until Daten_Anzeigen first runs.
        EnableGrid = False
    End Sub
    Private Sub DGV_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DGV.CellPainting

        ' Only cells with column index -1 are painted here, meaning the row headers and the
        ' top-left corner; data cells keep default painting.
        If e.ColumnIndex > -1 Then Exit Sub


        Dim Versatz As Integer

        Dim KopfText() As String = {"", "min. Length", "max. Length", "Ø Length", "max. Latency", "max(Latency + Length)", "count (Length > Delay)", "Critical timings"}


        e.PaintBackground(e.CellBounds, False)

        ' The corner cell's text sits 5 pixels down and row header text sits 1 pixel down.
        Versatz = If(e.RowIndex = -1, 5, 1)


        ' Index RowIndex + 1 maps the corner (row -1) to the empty first entry and rows 0 to 6 to
        ' the seven labels.
        e.Graphics.DrawString(KopfText(e.RowIndex + 1), DGV.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + Versatz)
        e.Handled = True
    End Sub
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

        Initialisierung()
    End Sub

    Private Sub UCTiming_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(ADwinHelpPages.ADbasicDialogTiming)
    End Sub

    Sub Daten_Anzeigen(ADwinDaten As ClassADwinTimer.ClassADwinDaten)
        Dim Diff As Double, ISize As Long

        EnableGrid = True
        For id = 1 To 10
            ' The shift binds tighter than =, so the high 16 bits of TimingDaten(id) are compared;
            ' VB And evaluates both sides.
            If ADwinDaten.MitTimingInformation(id) And ADwinDaten.TimingDaten(id) >> 16 = 4609 Then
                'Bei kutzen Pulsen kann es sein, dass die Daten reiheüberschreitend sind. Das muss man abfangen!

                If ADwinDaten.TimingDaten(id * 15 + 1) < 0 Then
                    DGV.Item(id - 1, 0).Value = "..."
                    DGV.Item(id - 1, 1).Value = "..."
                    DGV.Item(id - 1, 2).Value = "..."
                    DGV.Item(id - 1, 3).Value = "..."
                    DGV.Item(id - 1, 4).Value = "..."
                    DGV.Item(id - 1, 5).Value = ""
                    DGV.Item(id - 1, 6).Value = ""


                Else
                    ' Each process reads a block of TimingDaten starting at id * 15; for id 2 the
                    ' rows take elements 30, 31, 32, 34, 37, 36 and 38 in that order.
                    DGV.Item(id - 1, 0).Value = ADwinDaten.TimingDaten(id * 15 + 0).ToString
                    DGV.Item(id - 1, 1).Value = ADwinDaten.TimingDaten(id * 15 + 1).ToString

                    Try
                        ISize = ADwinDaten.TimingDaten(id * 15 + 2)
                        ' Reinterprets the first four bytes of the Long as a Single. Rounding to
                        ' one decimal turns 12.34 into 123.4, then 123, then 12.3.
                        Diff = BitConverter.ToSingle(BitConverter.GetBytes(ISize), 0)
                        Diff = (Diff * 10)
                        ' CInt rounds halves to even, so 12.25 becomes 122.5, then 122, then 12.2.
                        Diff = CInt(Diff) / 10
                    Catch ex As Exception

                    End Try

                    ' The format "0.0" always shows one decimal, so 12 appears as 12.0.
                    DGV.Item(id - 1, 2).Value = Diff.ToString("0.0")


                    DGV.Item(id - 1, 3).Value = ADwinDaten.TimingDaten(id * 15 + 4)
                    DGV.Item(id - 1, 4).Value = ADwinDaten.TimingDaten(id * 15 + 7)
                    DGV.Item(id - 1, 5).Value = ADwinDaten.TimingDaten(id * 15 + 6)
                    DGV.Item(id - 1, 6).Value = ADwinDaten.TimingDaten(id * 15 + 8)
                End If


            Else
                ' A process without valid timing data has all seven of its rows blanked.
                DGV.Item(id - 1, 0).Value = ""
                DGV.Item(id - 1, 1).Value = ""
                DGV.Item(id - 1, 2).Value = ""
                DGV.Item(id - 1, 3).Value = ""
                DGV.Item(id - 1, 4).Value = ""
                DGV.Item(id - 1, 5).Value = ""
                DGV.Item(id - 1, 6).Value = ""

            End If
        Next


    End Sub

    Public Property EnableGrid() As Boolean
        Get
            Return _EnableGrid
        End Get
        Set(value As Boolean)
            ' Returning early on an unchanged value skips resetting the colours.
            If _EnableGrid = value Then Exit Property
            _EnableGrid = value

            DGV.BackgroundColor = If(_EnableGrid, SystemColors.Window, SystemColors.Control)
            ' Cells take the grid's background colour, so a disabled grid shows the Control colour
            ' throughout.
            DGV.DefaultCellStyle.BackColor = DGV.BackgroundColor

        End Set
    End Property
End Class
End Namespace
