' Shows to-do entries as rows of line number and text in a list view, always refilled wholesale
' from a given list or a parser's list, and keeps an optional toolbar button's caption showing the
' entry count. Double-click or Enter on a selected row parses its first column back into a line
' number and raises JumpToToDo.
Namespace ADbasic5
Public Class UCToDo

    Public TSB As ToolStripButton = Nothing
    Private Sub Update_TSB()

        ' With no button assigned, the count is simply not shown.
        If TSB Is Nothing Then Return
        Dim Anzahl As Integer = LV.Items.Count
        If Anzahl = 0 Then TSB.Text = "ToDo" Else TSB.Text = "ToDo (" & Anzahl.ToString & ")"

    End Sub

    Public Event JumpToToDo(ByVal Zeile As Integer)
    Private Sub Neuer_Eintrag(ByVal ToDo As ClassToDo)
        Dim NeuerLIeintrag As ListViewItem = New ListViewItem(ToDo.Zeile.ToString)
        NeuerLIeintrag.SubItems.Add(ToDo.Text)
        LV.Items.Add(NeuerLIeintrag)
    End Sub
    Private Sub ToDos_eintragen(ByVal ToDoListe As List(Of ClassToDo))
        LV.BeginUpdate()
        ' Selection is kept by row position, not by entry: row 5 is reselected after refill only
        ' if at least six rows remain.
        Dim Index As Integer = -1
        If LV.SelectedItems.Count > 0 Then Index = LV.SelectedItems.Item(0).Index
        Do While LV.Items.Count > 0
            LV.Items.Item(0).Remove()
        Loop

        For Each ToDo As ClassToDo In ToDoListe
            Neuer_Eintrag(ToDo)
        Next

        If Index > -1 And Index < LV.Items.Count Then
            LV.Items(Index).Selected = True
        End If
        LV.EndUpdate()
        Update_TSB()
    End Sub

    Public Sub NeueToDoListe(ByVal ToDoListe As List(Of ClassToDo))
        ToDos_eintragen(ToDoListe)
    End Sub
    Public Sub UpdateListe(ByVal Parser As AlreVia.AdwinParser)
        ToDos_eintragen(Parser.ToDoListe)
    End Sub
    Public Sub Clear()
        LV.Items.Clear()
        Update_TSB()
    End Sub
#Region " Listview "
    Private Sub JumpToSelected()
        Dim Zeile As Integer
        ' A first column that isn't an integer raises no event.
        If LV.SelectedItems.Count > 0 AndAlso Integer.TryParse(LV.SelectedItems(0).Text, Zeile) Then
            RaiseEvent JumpToToDo(Zeile)
        End If
    End Sub
    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        JumpToSelected()
    End Sub

    Private Sub LV_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LV.KeyUp
        ' Keys.Enter and Keys.Return share one value, so both tests match the same key.
        If e.KeyValue = Keys.Enter Or e.KeyValue = Keys.Return Then JumpToSelected()
    End Sub
#End Region


    Private Sub UCToDo_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        FHauptform.FensterHilfe_Aufrufen(131240)
    End Sub
End Class
End Namespace
