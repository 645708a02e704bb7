' Shows a grid of 80 parameters, PAR_1 to PAR_80, with live values from a timer, and lets the user
' edit them. The timer callbacks Neue_Daten and Timer_hat_sich_abgeschaltet switch the grid
' between editable and read-only, and Werte_anzeigen fills column 0 in hex or decimal per row. A
' committed edit is parsed in Eingabe_Pruefen and passed on through the Parameter_setzen event.
' Par_Benutzung and Par_Hexanzeige are indexed 1 to 80, so grid row r always reads slot r+1.
' CellPainting colours each value cell by the usage state in Par_Benutzung.
Namespace ADbasic5
Public Class FPar

    ''' <summary>
    ''' Marks all 81 usage slots, index 0 included, as unused, which paints every value cell in the
    ''' plain enabled colour. A refresh is needed because CellPainting only reads the array when the
    ''' grid repaints.
    ''' </summary>
    Public Sub Benutzung_loeschen(ByVal doRefresh As Boolean)
        For i As Integer = 0 To Par_Benutzung.GetLength(0) - 1
            Par_Benutzung(i) = eBenutzungTyp.eFarbeEnabled
        Next
        If doRefresh Then
            DgvParameter.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Slot 0 holds the toggle for all rows from the column header, and slots 1 to 80 hold the
    ''' per-row hex flags read by Werte_anzeigen.
    ''' </summary>
    Private Par_Hexanzeige(80) As Boolean
    Public Enum eParameterTyp
        PAR
        FPAR
    End Enum
    ''' <summary>
    ''' Raised by Eingabe_Pruefen with the parsed value and the 1-based parameter number, so grid
    ''' row 0 is sent as index 1.
    ''' </summary>
    Public Delegate Sub Parameter_setzenEventHandler(ByVal Wert As Object, ByVal index As Short, ByVal typ As eParameterTyp)
    Public Event Parameter_setzen As Parameter_setzenEventHandler
    Public Delegate Sub eventScanEventHandler()
    Public Event eventScan As eventScanEventHandler

    ''' <summary>
    ''' The numeric values 0 to 3 also index the tooltip texts in TooltipText_Setzen, so their order
    ''' must match that array.
    ''' </summary>
    Public Enum eBenutzungTyp
        eFarbeEnabled = 0
        eInDiesemFile = 1
        eInAnderemFile = 2
        eInDiesemUndAnderemFile = 3
    End Enum
    Public Par_Benutzung(80) As eBenutzungTyp
    Public StatusLabel As ToolStripStatusLabel = Nothing
    Private FarbeDisabled As Color = SystemColors.Control
    Private FarbeEnabled As Color = SystemColors.Window
    ''' <summary>
    ''' Background colours for usage states 1 to 3, chosen in CellPainting.
    ''' </summary>
    Private FarbeInDiesemFile As Color = System.Drawing.Color.FromArgb(-3604536)
    Private FarbeInAnderenFiles As Color = Color.FromArgb(-3618561)
    Private FarbeInDiesemUndAnderemFile As Color = Color.FromArgb(-14136)

    ''' <summary>
    ''' Enabled here means not read-only. Any pending edit is cancelled first, so a half-typed value
    ''' is dropped rather than committed when the grid is locked.
    ''' </summary>
    Public Property Datagrid_enabled() As Boolean
        Get
            Return Not DgvParameter.ReadOnly
        End Get
        Set(ByVal value As Boolean)
            DgvParameter.CancelEdit()
            DgvParameter.ReadOnly = Not value
            If value Then
                With DgvParameter.DefaultCellStyle
                    .ForeColor = SystemColors.ControlText
                End With
            Else
                With DgvParameter.DefaultCellStyle
                    .ForeColor = SystemColors.ControlDark
                End With
                ' Clearing the selection lets CellPainting draw the usage colours, because it
                ' skips cells that are selected.
                DgvParameter.ClearSelection()
            End If
        End Set
    End Property
    Public Sub Werte_anzeigen( _
            ByVal Daten As ADbasic5.ClassADwinTimer.ClassADwinDaten)
        Dim akt_Row As Integer
        Dim akt_col As Integer
        akt_Row = DgvParameter.CurrentCell.RowIndex
        akt_col = DgvParameter.CurrentCell.ColumnIndex
        Dim isEdit As Boolean
        ' The cell that is being edited in column 0 is not overwritten, so new timer data does not
        ' replace what the user is typing.
        isEdit = (Not DgvParameter.EditingControl Is Nothing)
        For Index As Integer = 0 To 79
            'Editier-Mode, Spalte, richtige Zeile?
            If Not (isEdit And akt_col = 0 And akt_Row = Index) Then
                ' Daten.Parameter is read 1-based, so row 0 shows Parameter(1), formatted by that
                ' row's hex flag.
                DgvParameter(0, Index).Value = HexDezNachText(Daten.Parameter(Index + 1), Par_Hexanzeige(Index + 1))
            End If
            DgvParameter(1, Index).Value = ""
        Next
    End Sub
    Private Sub ToolStripScanButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RaiseEvent eventScan()
    End Sub

    Private Sub ToolStripUnScanButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FHauptform.Alle_Par_FPAr_Benutzungen_Loeschen()
        DgvParameter.Refresh()
    End Sub
    Public Sub Scanbutton_doClick()
        ' Items(1) is the scan button because it is added second in Initialisierung.
        TspOben.Items(1).PerformClick()
    End Sub
    Private Sub TooltipText_Setzen(ByVal Col As Integer, ByVal row As Integer)
        Dim TooltipTexte() As String = New String() {"" _
            , "The parameter is used in the active source code only." _
            , "The parameter is only used in an inactive source code of the project." _
            , "The parameter is used in the active source code, and in another source code of the project, too."}
        Dim eBenutzung As eBenutzungTyp = eBenutzungTyp.eFarbeEnabled
        Dim Tooltip As String = ""
        ' A header or out-of-grid position turns cell tooltips off.
        If (Col = -1) Or (row = -1) Then
            Me.DgvParameter.ShowCellToolTips = False
            Exit Sub
        End If

        ' Only column 0 carries usage information. Other columns map to state 0, whose empty text
        ' hides the tooltip.
        If Col = 0 Then eBenutzung = Par_Benutzung(row + 1) Else eBenutzung = eBenutzungTyp.eFarbeEnabled
        Tooltip = TooltipTexte(eBenutzung)

        DgvParameter(0, row).ToolTipText = Tooltip
        DgvParameter.ShowCellToolTips = Not (Tooltip = "")

    End Sub
    Private Sub Initialisierung()
        Me.DgvParameter.RowCount = 80
        Me.DgvParameter.Columns(1).ReadOnly = True
        For i As Integer = 0 To 79
            Me.DgvParameter(0, i).Value = 0
            Me.DgvParameter(1, i).Value = ""
        Next
        Me.TspOben.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        ' Adding images creates buttons in order, so Items(0) shows image 1 and is the Clear Scan
        ' button, and Items(1) shows image 0 and is the Scan button.
        Me.TspOben.Items.Add(Me.Iml.Images(1))
        Me.TspOben.Items.Add(Me.Iml.Images(0))
        AddHandler Me.TspOben.Items(1).Click, AddressOf Me.ToolStripScanButton_Click
        AddHandler Me.TspOben.Items(0).Click, AddressOf Me.ToolStripUnScanButton_Click

        With Me.TspOben.Items(1)
            .ToolTipText = "Scan Global Variables" & vbCr & "Ctrl+R"
            .Alignment = ToolStripItemAlignment.Right
        End With
        With Me.TspOben.Items(0)
            .ToolTipText = "Clear Scan"
            .Alignment = ToolStripItemAlignment.Right
        End With
        ' The grid starts read-only and greyed until the first Neue_Daten call.
        Datagrid_enabled = False
        For i As Integer = 0 To 80
            Par_Hexanzeige(i) = False
        Next
        AddHandler PanMain.InDenHintergrund, AddressOf PanMain_InDenHintergrund

        If Not FSettings.BoldFontForOnlineValues Then
            DgvParameter.DefaultCellStyle.Font = New Font( _
                DgvParameter.DefaultCellStyle.Font, FontStyle.Regular)
        End If

    End Sub
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ' If the designer setup fails, Initialisierung is skipped, because it relies on the
            ' controls that setup creates.
            Fehlermeldung(eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox1, "")
            Return
        End Try
        Try
            Initialisierung()
        Catch ex As Exception
            Fehlermeldung(eFehlermeldung.Beim_Erzeugen_der_FPAR_Toolbox2, "")
        End Try
    End Sub

    Private Sub DgvParameter_CellPainting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) Handles DgvParameter.CellPainting
        ' Headers and selected cells are left to the default painting.
        If e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
        If (e.State And DataGridViewElementStates.Selected) > 0 Then Exit Sub
        Dim Farbe As Color
        ' Column 1 and a grid that is not Enabled use the disabled colour. Column 0 takes its
        ' colour from the usage state of parameter row+1. For example, row 4 with Par_Benutzung(5)
        ' = eInAnderemFile is painted FarbeInAnderenFiles.
        If Not DgvParameter.Enabled Or e.ColumnIndex = 1 Then
            Farbe = FarbeDisabled
        Else
            Dim Benutzung As eBenutzungTyp
            If e.ColumnIndex = 0 Then
                Benutzung = Par_Benutzung(e.RowIndex + 1)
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


        Dim rect As Rectangle = e.CellBounds
        ' draw background
        Using Pinsel As New SolidBrush(Farbe)
            ' The fill starts 1 pixel in from the left edge.
            e.Graphics.FillRectangle(Pinsel, New Rectangle(rect.X + 1, rect.Y, rect.Width - 1, rect.Height))
        End Using
        ' draw content of the cell
        e.PaintContent(e.CellBounds)
        ' draw frame
        rect = e.CellBounds
        rect.Offset(5, 0)
        Using Stift As New Pen(Me.DgvParameter.GridColor)
            e.Graphics.DrawRectangle(Stift, e.CellBounds)
        End Using
        ' Setting Handled stops the default painting from covering the custom background.
        e.Handled = True
    End Sub

    Private Sub DataGridView1_RowPostPaint(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs) Handles DgvParameter.RowPostPaint
        ' Covers the row header with a 20-pixel block and writes the 1-based parameter number, so
        ' row 0 is labelled 1.
        e.Graphics.FillRectangle(SystemBrushes.Control, New RectangleF(e.RowBounds.X + 2, e.RowBounds.Y + 2, 20, e.RowBounds.Height - 4))
        e.Graphics.DrawString((e.RowIndex + 1).ToString, DgvParameter.Font, System.Drawing.Brushes.Black, _
                e.RowBounds.X + 2, e.RowBounds.Y + 1)
    End Sub
    ''' <summary>
    ''' Returns False only when column 0 holds text that ParseHexDezZahl rejects. In that case
    ''' CellValidating cancels, and the user stays in the cell. Any other case discards or accepts
    ''' the edit and returns True.
    ''' </summary>
    Public Function Eingabe_Pruefen(ByVal Text As String) As Boolean
        If Not DgvParameter.Enabled Then
            DgvParameter.CancelEdit()
            DgvParameter.EndEdit()
            Return True
        End If
        If DgvParameter.CurrentCell.ColumnIndex = 0 Then
            Dim Wert As Integer
            Try
                Wert = ParseHexDezZahl(Text)
            Catch ex As Exception
                Fehlermeldung(eFehlermeldung.Ungueltiger_Integerwert, "")
                Return False
            End Try
            RaiseEvent Parameter_setzen(Wert, CShort(DgvParameter.CurrentCell.RowIndex + 1), eParameterTyp.PAR)
        Else
            DgvParameter.CancelEdit()
            DgvParameter.EndEdit()
        End If
        Return True
    End Function
    Private Sub DgvParameter_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DgvParameter.CellValidating
        ' Validation runs only after a real edit, not when focus merely moves between cells.
        If DgvParameter.EditingControl Is Nothing Then Exit Sub
        e.Cancel = Not Eingabe_Pruefen(e.FormattedValue.ToString)
    End Sub
    Public Sub Neue_Daten(ByVal Sender As ADbasic5.ClassADwinTimer _
                            , ByVal Daten As ADbasic5.ClassADwinTimer.ClassADwinDaten)
        ' The first data after the grid was disabled unlocks it again.
        If Not Datagrid_enabled Then Datagrid_enabled = True
        Werte_anzeigen(Daten)
    End Sub

    Public Sub Timer_hat_sich_abgeschaltet(ByVal Sender As ADbasic5.ClassADwinTimer)
        Datagrid_enabled = False
    End Sub

    Private Sub DgvParameter_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvParameter.ColumnHeaderMouseClick
        ' Clicking the Par header copies index 0 to all rows, so any per-row toggle from the row
        ' headers is reset.
        If e.ColumnIndex <> 0 Then Exit Sub
        ' Example: if row 5 was set to hex by its row header and the global flag goes from False
        ' to True, all 80 rows become hex. The next click sets all of them back to decimal. The
        ' change shows on the next Werte_anzeigen call.
        Par_Hexanzeige(0) = Not Par_Hexanzeige(0)
        For i As Integer = 1 To 80

            Par_Hexanzeige(i) = Par_Hexanzeige(0)
        Next

    End Sub

    Private Sub DgvParameter_RowHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DgvParameter.RowHeaderMouseClick
        ' Toggles only this row's flag, so clicking the header of row 0 switches PAR_1.
        Par_Hexanzeige(e.RowIndex + 1) = Not Par_Hexanzeige(e.RowIndex + 1)
    End Sub

    Private Sub DgvParameter_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvParameter.CellMouseEnter
        TooltipText_Setzen(e.ColumnIndex, e.RowIndex)
        ' The column header and the row headers also describe their click action in the optional
        ' StatusLabel.
        If e.ColumnIndex = 0 And e.RowIndex = -1 Then
            If Not StatusLabel Is Nothing Then
                StatusLabel.Text = "Switch Hex/Dec display for all parameters"
                Exit Sub
            End If
        End If
        If e.ColumnIndex = -1 And e.RowIndex > -1 Then
            If Not StatusLabel Is Nothing Then
                StatusLabel.Text = "Switch Hex/Dec display for PAR_" & (e.RowIndex + 1).ToString
                Exit Sub
            End If
        End If


    End Sub
    Private Sub DgvParameter_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DgvParameter.CellMouseLeave
        If Not StatusLabel Is Nothing Then
            StatusLabel.Text = ""
        End If
    End Sub

    Private Sub PanMain_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles PanMain.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(eKapitelnummern.Toolbox_Par)
    End Sub


    ''' <summary>
    ''' When the panel goes to the background, an unfinished edit is discarded rather than validated
    ''' and sent.
    ''' </summary>
    Private Sub PanMain_InDenHintergrund(ByVal sender As Object, ByRef Abbruch As Boolean)
        If DgvParameter.IsCurrentRowDirty Then
            DgvParameter.CancelEdit()
            DgvParameter.EndEdit()
        End If
    End Sub

    Private Sub DgvParameter_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DgvParameter.CellBeginEdit
        ' Column 1 can never be edited.
        e.Cancel = e.ColumnIndex = 1
    End Sub
End Class
End Namespace
