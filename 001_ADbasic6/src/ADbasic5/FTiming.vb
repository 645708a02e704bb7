' Shows per-process timing measurements in a read-only grid of up to ten columns and seven value
' rows, with row labels drawn by hand. Initialisierung builds the grid on Load, and Shown clears
' it and greys the text. Daten_Anzeigen then fills one column for each marked process in
' TimingDaten and turns the text black until Timer_ist_aus greys it again. ProzessInfosVorhanden
' records which process numbers currently have data.
Namespace ADbasic5
Public Class FTiming
    ''' <summary>
    ''' Indexed by process number 1 to 10; index 0 is not used.
    ''' </summary>
    Public ProzessInfosVorhanden(10) As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
    End Sub

    Public Sub ADDColumn(ByVal Visible As Boolean)
        Dim DC As New DataGridViewTextBoxColumn
        DC.Visible = Visible
        DC.Width = 70
        DC.ReadOnly = True
        DC.Resizable = DataGridViewTriState.False
        DGV.Columns.Add(DC)
    End Sub

    Private Sub Initialisierung()
        DGV.Columns.Clear()
        For I As Integer = 1 To 10
            ' Creates ten columns of width 70 with only the first visible; Daten_Anzeigen later
            ' shows one per process.
            ADDColumn(I = 1)
        Next

        DGV.RowCount = 7
        DGV.SelectionMode = DataGridViewSelectionMode.RowHeaderSelect
        DGV.ClearSelection()
        DGV.Enabled = False
    End Sub

    Private Sub Loeschen()
        For I As Integer = 0 To 9
            For J As Integer = 0 To 6
                DGV.Item(I, J).Value = ""
            Next
            ProzessInfosVorhanden(I + 1) = False
        Next
    End Sub

    ''' <summary>
    ''' Paints only the row header cells. The corner cell has RowIndex -1 and gets "Process No:",
    ''' row 0 gets "min. Length:" and row 6 gets "Critical timings:".
    ''' </summary>
    Private Sub DGV_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DGV.CellPainting
        If e.ColumnIndex > -1 Then Exit Sub
        e.PaintBackground(e.CellBounds, False)

        ' define measurement
        Dim strErwa() As String = {"Process No:", "min. Length:", "max. Length:", "Ø Length:", "max. Latency:", "max(Latency + Length):", "count (Length > Delay):", "Critical timings:"}

        ' draw text
        e.Graphics.DrawString(strErwa(e.RowIndex + 1), DGV.Font, Brushes.Black, e.CellBounds.X + 2, e.CellBounds.Y + 5)
        e.Handled = True
    End Sub

    Public Sub Daten_Anzeigen(ByVal ADwinDaten As ClassADwinTimer.ClassADwinDaten)
        Dim Anzahl As Integer = 0

        DGV.DefaultCellStyle.ForeColor = Color.Black
        Dim DGVid As Integer

        For I As Integer = 1 To 10
            ' A process counts as present when the upper 16 bits of its entry equal 4609. At least
            ' one column stays visible even if no entry matches.
            If ADwinDaten.TimingDaten(I) >> 16 = 4609 Then Anzahl = Anzahl + 1
        Next I
        If Anzahl < 1 Then Anzahl = 1

        For I As Integer = 1 To 10
            DGV.Columns(I - 1).Visible = I <= Anzahl
        Next I
        ' The width follows the column count, e.g. three processes give 122 + 3 * 70 = 332.
        DGV.Width = 122 + Anzahl * DGV.Columns(0).Width

        DGVid = 0
        For I As Integer = 1 To 10
            If ADwinDaten.TimingDaten(I) >> 16 = 4609 Then
                ProzessInfosVorhanden(I) = True
                DGV.Columns(DGVid).HeaderText = I.ToString

                ' Process I's values start at index I * 15. For process 2, rows 0 to 6 read
                ' indices 30, 31, 32, 34, 37, 36 and 38.
                DGV.Item(DGVid, 0).Value = ADwinDaten.TimingDaten(I * 15 + 0).ToString
                DGV.Item(DGVid, 1).Value = ADwinDaten.TimingDaten(I * 15 + 1).ToString
                Dim KonvertWert As Double

                Try
                    Dim lerTemp As Long = ADwinDaten.TimingDaten(I * 15 + 2)
                    ' The long's bytes are read as a Single and rounded half up to one decimal:
                    ' 12.36 gives 124.1, floor 124, shown as 12.4.
                    KonvertWert = BitConverter.ToSingle(BitConverter.GetBytes(lerTemp), 0)
                    KonvertWert = KonvertWert * 10 + 0.5
                    KonvertWert = Math.Floor(KonvertWert) / 10            'nur eine Stelle
                    ' bei der 330µs Sache zeigt VB, dass da 329.900000ein statt 330 heißen soll.
                Catch
                End Try

                DGV.Item(DGVid, 2).Value = KonvertWert.ToString("0.0")
                DGV.Item(DGVid, 3).Value = ADwinDaten.TimingDaten(I * 15 + 4)
                DGV.Item(DGVid, 4).Value = ADwinDaten.TimingDaten(I * 15 + 7)
                DGV.Item(DGVid, 5).Value = ADwinDaten.TimingDaten(I * 15 + 6)
                DGV.Item(DGVid, 6).Value = ADwinDaten.TimingDaten(I * 15 + 8)
                DGVid = DGVid + 1
            End If
        Next I
    End Sub

    Private Sub FTiming_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If e.CloseReason = CloseReason.UserClosing Then e.Cancel = True
        Hide()
    End Sub

    Private Sub FTiming_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Initialisierung()
    End Sub

    Public Sub Timer_ist_aus()
        DGV.DefaultCellStyle.ForeColor = Color.DarkGray
    End Sub

    Private Sub FTiming_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Loeschen()
        DGV.Width = 122 + DGV.Columns(0).Width
        DGV.Height = 180
        Timer_ist_aus()
    End Sub

    Private Sub FCompilerOptions_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131229)
    End Sub

End Class
End Namespace
