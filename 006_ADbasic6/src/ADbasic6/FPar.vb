' Shows the 80 integer Par values and 80 float FPar values in a two-column grid, colours each cell
' by where that parameter is used in the project, and lets the user edit the integer column. A
' timer object calls Neue_Daten with each new data set, which makes the grid editable and writes
' the values through Werte_anzeigen; Timer_hat_sich_abgeschaltet makes it read-only again. An edit
' in column 0 is parsed in Eingabe_Pruefen during cell validation and passed on through the
' Parameter_setzen event. The public usage arrays are filled by the scan and cleared by
' Benutzung_loeschen, and both CellPainting and TooltipText_Setzen read them.
Namespace ADbasic6

Partial Public Class FPar
    Inherits ADbasic6.FrmMuster

    ''' <summary>
    ''' Index 0 holds the global state set by the Par column header; indexes 1 to 80 belong to PAR_1
    ''' to PAR_80, so grid row r uses index r + 1.
    ''' </summary>
    Private Par_Hexanzeige(80) As Boolean 'Speichert, welche Werte als Hex anzuzeigen sind

    Public Enum eParameterTyp
        PAR
        FPAR
    End Enum
    ''' <summary>
    ''' The numeric values 0 to 3 index the tooltip texts in TooltipText_Setzen, so the order of the
    ''' first four members must stay as it is.
    ''' </summary>
    Public Enum eBenutzungTyp
        eFarbeEnabled
        eInDiesemFile
        eInAnderemFile
        eInDiesemUndAnderemFile
        ' The scan (ClassParFParScan) combines these two with Or: both together give eInDiesemUndAnderemFile.
        eImEditorFarbeEnabled = eInDiesemFile
        eAndererEditorFarbeEnabled = eInAnderemFile
    End Enum
    ''' <summary>
    ''' Grid row r reads index r + 1, so index 0 is never read by the painting or tooltip code.
    ''' </summary>
    Public Par_Benutzung(80) As eBenutzungTyp
    ''' <summary>Usage of FPAR_1 to FPAR_80, laid out like Par_Benutzung.</summary>
    Public FPar_Benutzung(80) As eBenutzungTyp
    ''' <summary>Number of digits shown for FPar values (FSettings.DigitsFParDouble).</summary>
    Public AnzahlStellenDouble As Integer = 7
    ''' <summary>
    ''' May stay Nothing; every write to it is checked first.
    ''' </summary>
    Public StatusLabel As ToolStripStatusLabel = Nothing

    ''' <summary>
    ''' Wert is the parsed Integer and index is the 1-based Par number; this file raises it only
    ''' with eParameterTyp.PAR.
    ''' </summary>
    Public Event Parameter_setzen(ByVal Wert As Object, ByVal index As Short, ByVal typ As eParameterTyp)
    Public Event Processor_type(ByRef Type As AlreVia.Driver.ProcessorType)
    Public Event eventScan()
    Public Event eventUnscan()

    ''' <summary>
    ''' FarbeDisabled is used for every cell while the grid itself is disabled; the other colours
    ''' are chosen per usage in CellPainting.
    ''' </summary>
    Private FarbeDisabled As System.Drawing.Color = SystemColors.Control
    Private FarbeEnabled As System.Drawing.Color = SystemColors.Window
    Private FarbeInDiesemFile As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 200, 255, 200)
    Private FarbeInAnderenFiles As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 200, 200, 255)
    Private FarbeInDiesemUndAnderemFile As System.Drawing.Color = System.Drawing.Color.FromArgb(255, 255, 200, 200)

    ''' <summary>
    ''' Both arrays have 81 entries, so one loop bound covers both. Without doRefresh the reset
    ''' colours appear only at the next repaint.
    ''' </summary>
    Public Sub Benutzung_loeschen(ByVal doRefresh As Boolean)
        For i As Integer = 0 To Par_Benutzung.GetLength(0) - 1
            Par_Benutzung(i) = eBenutzungTyp.eFarbeEnabled
            FPar_Benutzung(i) = eBenutzungTyp.eFarbeEnabled
        Next
        If doRefresh = True Then
            DgvParameter.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Maps to ReadOnly, not Enabled, so CellPainting still colours cells by usage while the grid
    ''' is read-only. CancelEdit drops a pending edit before the switch, so it is neither validated
    ''' nor committed.
    ''' </summary>
    Public Property Datagrid_enabled() As Boolean
        Get
            Return Not DgvParameter.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            DgvParameter.CancelEdit()
            DgvParameter.ReadOnly = Not value
            If value = True Then
                DgvParameter.DefaultCellStyle.ForeColor = SystemColors.ControlText
            Else
                DgvParameter.DefaultCellStyle.ForeColor = SystemColors.ControlDark
                DgvParameter.ClearSelection()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads CurrentCell to find the cell being edited. Row i shows Parameter(i + 1) and the FPar
    ''' value of the same number.
    ''' </summary>
    Public Sub Werte_anzeigen(ByVal Daten As ClassADwinTimer.ClassADwinDaten)
        Dim row As Integer = DgvParameter.CurrentCell.RowIndex
        Dim col As Integer = DgvParameter.CurrentCell.ColumnIndex
        Dim editingActive As Boolean = DgvParameter.EditingControl IsNot Nothing

        For i = 0 To 79

            ' Skips only the Par cell being edited, so the next timer update does not overwrite
            ' the user's typing. Example: editing row 4 in column 0 leaves PAR_5 as typed while
            ' FPAR_5 is still updated.
            If (editingActive And col = 0 And row = i) = False Then
                ' The hex flag is read here, so a header click changes the display only at the
                ' next data update.
                DgvParameter(0, i).Value = HexDezNachText(Daten.Parameter(i + 1), Par_Hexanzeige(i + 1))
            End If
            ' FPar values with the number of digits set in the options (7 or 15).
            DgvParameter(1, i).Value = If(AnzahlStellenDouble > 7, Daten.FPar_Darstellung_Double_15Stellen(i + 1), Daten.FPar_Darstellung_Double_7Stellen(i + 1))
        Next
    End Sub

    Sub ToolStripScanButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent eventScan()
    End Sub
    Sub ToolStripUnScanButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent eventUnscan()
    End Sub
    ''' <summary>
    ''' Item 1 is the scan button because of the Add order in Initialisierung; PerformClick runs its
    ''' handler and raises eventScan.
    ''' </summary>
    Sub Scanbutton_doClick()
        TspOben.Items(1).PerformClick()
    End Sub
    ''' <summary>
    ''' Copies only the Par column as semicolon-separated lines under a header line, using the cell
    ''' text as displayed, in hex or decimal.
    ''' </summary>
    Private Sub ToolStripCopyToClipboard_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim s As New System.Text.StringBuilder
        s.AppendLine("No;Par")
        For i = 0 To 79
            s.Append((i + 1).ToString).Append(";")
            s.AppendLine(DgvParameter(0, i).Value.ToString)
        Next
        Clipboard.SetText(s.ToString)
    End Sub
    Private Sub TooltipText_Setzen(ByVal Col As Integer, ByVal row As Integer)
        Dim Benutzung_text() As String = {"", _
                                           "The parameter is used in the active source code only.", _
                                           "The parameter is only used in an inactive source code of the project.", _
                                           "The parameter is used in the active source code, and in another source code of the project, too."}
        Dim Benutzung As eBenutzungTyp = eBenutzungTyp.eFarbeEnabled
        Dim Text As String = ""

        ' A header cell has index -1 and gets no tooltip; negative values would also fail as array
        ' indexes below.
        If Col = -1 Or row = -1 Then
            DgvParameter.ShowCellToolTips = False
            Exit Sub
        End If

        'Spaltenindex an die Initialisierung per DoCellpaint anpassen
        If Col = 0 Then
            Benutzung = Par_Benutzung(row + 1)
        Else
            Benutzung = FPar_Benutzung(row + 1)
        End If

        ' The enum value is the array index; eFarbeEnabled gives the empty text, which switches
        ' cell tooltips off entirely.
        Text = Benutzung_text(Benutzung)
        DgvParameter(Col, row).ToolTipText = Text
        DgvParameter.ShowCellToolTips = Text <> ""

    End Sub
    Private Sub Initialisierung()
        Dim i As Integer

        With DgvParameter
            ' Exactly 80 rows, matching PAR_1 to PAR_80; column 1 is read-only because FPar values
            ' are only displayed.
            .RowCount = 80
            .Columns(1).ReadOnly = True
            For i = 0 To .RowCount - 1
                DgvParameter(0, i).Value = 0
                DgvParameter(1, i).Value = ""
            Next
        End With

        TspOben.Padding = New Padding(0, 0, 10, 0)
        With TspOben.Items
            ' Adding images creates the items at indexes 0, 1 and 2; the handlers below depend on
            ' that order: 2 copies, 1 scans, 0 clears the scan.
            .Add(Iml.Images.Item(1))
            .Add(Iml.Images.Item(0))
            .Add(Iml.Images.Item(2))
            AddHandler .Item(2).Click, AddressOf ToolStripCopyToClipboard_Click
            AddHandler .Item(1).Click, AddressOf ToolStripScanButton_Click
            AddHandler .Item(0).Click, AddressOf ToolStripUnScanButton_Click
            With .Item(2)
                .ToolTipText = "Copy Values to Clipboard"
                .Alignment = ToolStripItemAlignment.Right
            End With
            With .Item(1)
                .ToolTipText = "Scan Global Variables" & vbCr & "Ctrl+R"
                .Alignment = ToolStripItemAlignment.Right
            End With
            With .Item(0)
                .ToolTipText = "Clear Scan"
                .Alignment = ToolStripItemAlignment.Right
            End With
        End With

        ' The grid stays read-only until the first data set arrives through Neue_Daten.
        Datagrid_enabled = False

        ' All rows and the global flag at index 0 start in decimal.
        For i = 0 To 80
            Par_Hexanzeige(i) = False
        Next

        ' When the panel goes to the background, a pending edit is discarded.
        AddHandler PanMain.InDenHintergrund, AddressOf Me.PanMain_InDenHintergrund

        ' The font is changed only when the setting is off, so otherwise the grid keeps its
        ' existing font.
        If FSettings.BoldFontForOnlineValues = False Then
            DgvParameter.DefaultCellStyle.Font = New System.Drawing.Font(DgvParameter.DefaultCellStyle.Font, System.Drawing.FontStyle.Regular)
        End If

    End Sub
    Sub Scanbutton_enablen(ByVal enable As Boolean)
        TspOben.Items(1).Enabled = enable
    End Sub
    Private Sub Groessen_an_DPIFaktor_anpassen()
        With DgvParameter
            .ColumnHeadersHeight = Mit_DPIFaktor_umrechnen(23)
            ' The rows are at least as high as the cell font needs: a lower row leaves the value
            ' undrawn (Mono draws no clipped cell text).
            .RowTemplate.Height = Math.Max(Mit_DPIFaktor_umrechnen(16), .DefaultCellStyle.Font.Height + 5)
            For Each c As DataGridViewColumn In .Columns
                ' Scales the widths already set on the columns, so running this twice would scale
                ' them twice; New calls it once.
                c.Width = Mit_DPIFaktor_umrechnen(c.Width)
            Next
            .RowHeadersWidth = Mit_DPIFaktor_umrechnen(25)
        End With
    End Sub
    ''' <summary>
    ''' If building the controls fails, the error is reported and Initialisierung and image scaling
    ''' are skipped; if only Initialisierung fails, the toolbar images are still scaled.
    ''' </summary>
    Public Sub New()
        Call MyBase.New()
        Try
            InitializeComponent()
            Groessen_an_DPIFaktor_anpassen()
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox1, "")
            Exit Sub
        End Try

        Try
            Initialisierung()
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox2, "")
        End Try

        Mit_DPIFaktor_umrechnen_beide(TspOben.ImageScalingSize)
        Mit_DPIFaktor_umrechnen_beide(TspUnten.ImageScalingSize)
    End Sub
    Private Sub DgvParameter_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DgvParameter.CellPainting

        'RowIndex und ColumnIndex sind manchmal negativ, deswegen abfangen,
        'sonst gibt es eine Exception
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub

        'Ausgewählte Zellen werden nicht selbst gezeichnet
        If (e.State And DataGridViewElementStates.Selected) > 0 Then
            ' Selected cells keep the grid's default painting, so the selection highlight stays
            ' visible.
            Exit Sub
        End If

        Dim Farbe As Drawing.Color
        Dim Benutzung As eBenutzungTyp

        ' Each column is coloured by the usage of its Par or FPar.
        If Me.DgvParameter.Enabled = False Then
            Farbe = FarbeDisabled

        Else
            'Spaltenindex an die Initialisierung per DoCellpaint anpassen
            If e.ColumnIndex = 0 Then
                Benutzung = Par_Benutzung(e.RowIndex + 1)
            Else
                Benutzung = FPar_Benutzung(e.RowIndex + 1)
            End If

            Select Case Benutzung
                Case eBenutzungTyp.eFarbeEnabled
                    Farbe = FarbeEnabled
                Case eBenutzungTyp.eInDiesemFile
                    Farbe = FarbeInDiesemFile
                Case eBenutzungTyp.eInAnderemFile
                    Farbe = FarbeInAnderenFiles
                Case eBenutzungTyp.eInDiesemUndAnderemFile
                    Farbe = FarbeInDiesemUndAnderemFile
            End Select
        End If


        Dim r As System.Drawing.Rectangle = e.CellBounds

        ' Fills the background but leaves the leftmost pixel column, draws the value on top, then
        ' outlines the cell in the grid colour.
        Using b As New System.Drawing.SolidBrush(Farbe)
            e.Graphics.FillRectangle(b, New Rectangle(r.X + 1, r.Y, r.Width - 1, r.Height))
        End Using
        e.PaintContent(e.CellBounds)

        e.CellBounds.Offset(5, 0)

        Using p As New Pen(Me.DgvParameter.GridColor)
            e.Graphics.DrawRectangle(p, e.CellBounds)
        End Using


        ' Without Handled the default painting would draw over the custom background.
        e.Handled = True


    End Sub
    ''' <summary>
    ''' Paints the row number 1 to 80 into the row header over a strip filled with the control
    ''' colour.
    ''' </summary>
    Private Sub DataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DgvParameter.RowPostPaint
        Using b As New SolidBrush(SystemColors.Control)
            e.Graphics.FillRectangle(b, New RectangleF(e.RowBounds.X + 2, e.RowBounds.Y + 2, 20, e.RowBounds.Height - 4))
        End Using
        e.Graphics.DrawString((e.RowIndex + 1).ToString(), DgvParameter.Font, Brushes.Black, e.RowBounds.X + 2, e.RowBounds.Y + 1)
    End Sub
    ''' <summary>
    ''' Returning False makes CellValidating cancel, which keeps the editor open with the invalid
    ''' text.
    ''' </summary>
    Public Function Eingabe_Pruefen(ByVal Text As String) As Boolean

        ' While the grid is disabled, any edit is thrown away and counted as valid.
        If Me.DgvParameter.Enabled = False Then
            DgvParameter.CancelEdit()
            DgvParameter.EndEdit()
            Return True
        End If

        If DgvParameter.CurrentCell.ColumnIndex = 0 Then

            Dim i As Integer 'Eingabe
            Try
                ' ParseHexDezZahl throws on text it cannot read; the user gets an error message
                ' and the cell stays in edit mode.
                i = ParseHexDezZahl(Text)
            Catch ex As Exception
                Fehlermeldung(eFehlermeldung.Ungueltiger_Integerwert, "")
                Return False
            End Try

            ' Row index plus one is the Par number: an edit in row 9 sets PAR_10.
            RaiseEvent Parameter_setzen(i, DgvParameter.CurrentCell.RowIndex + 1, eParameterTyp.PAR)
        Else
            DgvParameter.CancelEdit()
            DgvParameter.EndEdit()
        End If

        Return True

    End Function
    Private Sub DgvParameter_CellValidating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DgvParameter.CellValidating

        ' Validates only while an editor is open, so merely moving between cells raises no event.
        If DgvParameter.EditingControl Is Nothing = False Then
            e.Cancel = Not Eingabe_Pruefen(e.FormattedValue.ToString)
        End If
    End Sub

    Public Sub Neue_Daten(ByVal Sender As ClassADwinTimer, ByVal Daten As ClassADwinTimer.ClassADwinDaten)

        ' The first data set after the timer stopped makes the grid editable again.
        If Datagrid_enabled = False Then Datagrid_enabled = True
        Werte_anzeigen(Daten)

    End Sub
    Public Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ClassADwinTimer)
        ' The last values stay visible but can no longer be edited.
        Datagrid_enabled = False
    End Sub
    Private Sub DgvParameter_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvParameter.ColumnHeaderMouseClick
        ' Only the Par header flips the global state and copies it to every row,
        ' which replaces all single-row settings.
        If e.ColumnIndex = 0 Then
            Par_Hexanzeige(0) = Not Par_Hexanzeige(0)
            For i = 1 To 80
                Par_Hexanzeige(i) = Par_Hexanzeige(0)
            Next
        End If
    End Sub
    Private Sub DgvParameter_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvParameter.RowHeaderMouseClick
        ' Toggles one row only and leaves index 0 unchanged, so the next header click starts from
        ' the previous global state.
        Par_Hexanzeige(e.RowIndex + 1) = Not Par_Hexanzeige(e.RowIndex + 1)
    End Sub
    Private Sub DgvParameter_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvParameter.CellMouseEnter

        TooltipText_Setzen(e.ColumnIndex, e.RowIndex)

        ' Column 0 with row -1 is the Par column header; column -1 with a row index is a row
        ' header, both of which switch the hex display.
        If e.ColumnIndex = 0 And e.RowIndex = -1 Then
            If StatusLabel IsNot Nothing Then
                StatusLabel.Text = "Switch Hex/Dec display for all parameters"
            End If
        ElseIf e.ColumnIndex = -1 And e.RowIndex > -1 Then
            If StatusLabel IsNot Nothing Then
                StatusLabel.Text = "Switch Hex/Dec display for " & "PAR_" & (e.RowIndex + 1).ToString
            End If
        End If

    End Sub
    Private Sub DgvParameter_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvParameter.CellMouseLeave
        If StatusLabel IsNot Nothing Then
            StatusLabel.Text = ""
        End If
    End Sub
    Private Sub PanMain_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(20200)
    End Sub
    Private Sub PanMain_InDenHintergrund(ByVal sender As Object, ByRef Abbruch As Boolean)
        ' Discards rather than validates the edit, so no Parameter_setzen is raised for an
        ' unfinished value.
        If DgvParameter.IsCurrentRowDirty = True Then
            DgvParameter.CancelEdit()
            DgvParameter.EndEdit()
        End If
    End Sub

    Private Sub DgvParameter_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DgvParameter.CellBeginEdit
        ' Backs up the read-only column 1, so no editor opens for an FPar cell.
        e.Cancel = e.ColumnIndex = 1 'Spalte 1 nicht editierbar machen
    End Sub
End Class
End Namespace
