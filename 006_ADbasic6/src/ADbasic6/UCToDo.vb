Namespace ADbasic6
Public Class UCToDo
    ''' <summary>
    ''' Assigned from outside; while it is Nothing, the caption update is skipped.
    ''' </summary>
    Public TSB As ToolStripButton = Nothing
#Region "Update ToolstripButton"
    Private Sub Update_TSB()
        If TSB Is Nothing = False Then
            Dim Anzahl As Integer = LV.Items.Count
            If Anzahl = 0 Then
                TSB.Text = "ToDo"
            Else
                TSB.Text = "ToDo (" & (Anzahl).ToString & ")"
            End If
        End If

    End Sub
#End Region
#Region "Jump to Todo"
    Public Event JumpToToDo(ByVal Zeile As Integer)
#End Region
#Region "ToDo eintragen"
    Private Sub Neuer_Eintrag(ByVal ToDo As ClassToDo)
        Dim LVI As New ListViewItem(ToDo.Zeile.ToString)
        LVI.SubItems.Add(ToDo.Text)
        LV.Items.Add(LVI)
    End Sub

    Private Sub ToDos_eintragen(ByVal ToDoListe As List(Of ClassToDo))
        ' BeginUpdate and EndUpdate suppress redraws while items are removed and re-added one by
        ' one.
        LV.BeginUpdate()

        Dim Index As Integer = -1
        ' The selection is remembered by position, not by entry. After the rebuild the same row
        ' index is selected again if it still exists; if the new list is shorter, nothing is
        ' selected.
        If LV.SelectedItems.Count > 0 Then Index = LV.SelectedItems(0).Index

        While LV.Items.Count > 0
            LV.Items(0).Remove()
        End While

        For Each CToDo As ClassToDo In ToDoListe
            Neuer_Eintrag(CToDo)
        Next

        If Index > -1 And Index < LV.Items.Count Then LV.Items(Index).Selected = True

        LV.EndUpdate()

        Update_TSB()
    End Sub


    Public Sub NeueToDoListe(ByVal ToDoListe As List(Of ClassToDo))
        ToDos_eintragen(ToDoListe)
    End Sub


    Public Sub UpdateListe(ByVal Parser As AdwinParser) 'Wenn nach dem Compilieren die Liste sich geändert hat => Neueintrag
        ToDos_eintragen(Parser.ToDoListe)
    End Sub
#End Region
#Region "Clear"
    Public Sub Clear()
        LV.Items.Clear()
        Update_TSB()
    End Sub
#End Region
#Region "Jump to selected"
    Private Sub JumpToSelected()
        Dim zeile As Integer
        ' The first column holds the line number as text; if it does not parse as an integer, no
        ' event is raised.
        If LV.SelectedItems.Count > 0 AndAlso Integer.TryParse(LV.SelectedItems(0).Text, zeile) Then
            RaiseEvent JumpToToDo(zeile)
        End If
    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        JumpToSelected()
    End Sub
    Private Sub LV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LV.KeyUp
        ' The jump reacts on key release, so holding Enter does not repeat it.
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Return Then JumpToSelected()
    End Sub
#End Region

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        ListViewSpalten_an_DPI_anpassen(LV)
    End Sub

    Private Sub UCToDo_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131240)
    End Sub
End Class
End Namespace
