Option Explicit On
Imports System.Windows.Forms
Imports System.Drawing

#Region " History - Datagridview "


Namespace ADbasic6
Friend Class TSDataGridView
    Inherits System.Windows.Forms.DataGridView

    Private letzteCurrentCell As DataGridViewCell = Nothing
    Private SpringeZurLetztenZelle As Boolean = False


    Protected Overrides Sub OnSelectionChanged(ByVal e As System.EventArgs)
        MyBase.OnSelectionChanged(e)

        ' Setting CurrentCell raises this event again, so the flag is cleared before it: the jump
        ' back happens only once per Enter.
        If SpringeZurLetztenZelle = True And letzteCurrentCell IsNot Nothing Then

            'Führt zum Aufruf des Selection-changed ereignisses und führt dort zu einem 
            'Endlosloop, also muss die Variabel dazwichen benutzt werden!
            SpringeZurLetztenZelle = False
            Me.CurrentCell = letzteCurrentCell

        End If
        SpringeZurLetztenZelle = False

    End Sub

    Private Sub EditControl_PreviewKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.PreviewKeyDownEventArgs)
        ' Ad hoc - Eigenschaften parameter kann man mit Enter "beenden"
        If e.KeyCode = Keys.Enter Then
            ' Enter records the cell being edited. The grid then commits and moves down, and
            ' OnSelectionChanged moves the cursor back here.
            SpringeZurLetztenZelle = True
            letzteCurrentCell = Me.CurrentCell
        End If
    End Sub

    Protected Overrides Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        e.CellStyle.BackColor = Color.Yellow
        RemoveHandler e.Control.PreviewKeyDown, AddressOf EditControl_PreviewKeyDown
        AddHandler e.Control.PreviewKeyDown, AddressOf EditControl_PreviewKeyDown
        MyBase.OnEditingControlShowing(e)

    End Sub

    Protected Overrides Function ProcessDataGridViewKey(ByVal e As System.Windows.Forms.KeyEventArgs) As Boolean
        ' Ad hoc - Eigenschaften parameter kann man mit Enter "beenden"
        Select Case e.KeyCode
            Case Keys.Enter
                If EditingControl Is Nothing Then
                    ' BeginEdit(True) selects the cell's whole content. Returning True stops the
                    ' grid's default move to the next row.
                    BeginEdit(True)
                    Return True
                Else
                    SpringeZurLetztenZelle = True
                    letzteCurrentCell = Me.CurrentCell
                End If

            Case Keys.Up, Keys.Down, Keys.Left, Keys.Right
                ' durch diese Tasten soll nicht zur letzten Zelle zurückgesprungen werden.
                If EditingControl IsNot Nothing Then Return False
                SpringeZurLetztenZelle = False

            Case Else ' Keine dieser Tasten
                ' Any other key cancels a pending jump-back.
                SpringeZurLetztenZelle = False
        End Select

        Return MyBase.ProcessDataGridViewKey(e)

    End Function

End Class
End Namespace

#End Region
