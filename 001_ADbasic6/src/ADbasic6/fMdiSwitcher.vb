' Shows a modal switcher listing recently activated editor windows and returns the one the user
' picks. ShowMe fills the list, sizes the dialog and preselects the second entry. While the dialog
' is open, each Ctrl+Tab moves the selection forward with wraparound, and releasing Ctrl closes
' it.
Namespace ADbasic6
Public Class fMdiSwitcher
    Private selectedForm As Form = Nothing
    Private lastActivatedMdis_List As List(Of FEditorFenster)

    Private Sub fMdiSwitcher_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Focus()
    End Sub
    Public Shared Function ShowMe(ByVal lastActivatedMdis As List(Of FEditorFenster), ByVal parent As Form) As Form
        Dim width As Single = 300
        Dim height = 125
        ' With fewer than two windows there is nothing to switch to, so no dialog is created.
        If lastActivatedMdis.Count <= 1 Then Return Nothing

        Dim me_ = New fMdiSwitcher
        Dim graphics As Drawing.Graphics = me_.CreateGraphics

        me_.lastActivatedMdis_List = lastActivatedMdis
        For Each fenster In lastActivatedMdis
            me_.ListBox_LastActivatedMdis.Items.Add(fenster.DateiInfo.Dateiname)
            ' The width grows to fit the longest full path in the footer font and never drops
            ' below 300.
            width = Math.Max(width, graphics.MeasureString(fenster.DateiInfo.DateiNameMitPfad, me_.Label_Footer.Font).Width)
        Next
        graphics.Dispose()

        ' Count is at least 2 here, so index 1, the previously active window, exists.
        me_.ListBox_LastActivatedMdis.SelectedIndex = 1
        me_.Width = CInt(width)
        me_.Height = Math.Max(height, me_.ListBox_LastActivatedMdis.ItemHeight * me_.ListBox_LastActivatedMdis.Items.Count + 10 + me_.Label_Footer.Height + me_.Label_Header.Height)

        me_.ShowDialog(parent)

        ' The selection is read after the dialog closes but before Dispose, whichever way the
        ' dialog was closed.
        Dim auswahl As Form = lastActivatedMdis(me_.ListBox_LastActivatedMdis.SelectedIndex)
        me_.Dispose()
        Return auswahl
    End Function

    Protected Overrides Sub OnKeyUp(ByVal e As System.Windows.Forms.KeyEventArgs)
        MyBase.OnKeyUp(e)
        If e.KeyCode = Keys.ControlKey Then
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean
        If keyData = (Windows.Forms.Keys.Tab Or Windows.Forms.Keys.Control) Then
            ' The selection wraps around: with 3 entries, index 2 becomes 0.
            Dim id As Int32 = (1 + Me.ListBox_LastActivatedMdis.SelectedIndex) Mod Me.ListBox_LastActivatedMdis.Items.Count
            Me.ListBox_LastActivatedMdis.SelectedIndex = id
            Return True
        End If
        Return MyBase.ProcessCmdKey(msg, keyData)
    End Function


    Private Sub ListBox_LastActivatedMdis_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox_LastActivatedMdis.SelectedIndexChanged
        ' The list indexes match the listbox indexes because ShowMe adds items in list order.
        Me.Label_Header.Text = lastActivatedMdis_List(Me.ListBox_LastActivatedMdis.SelectedIndex).DateiInfo.Dateiname
        Me.Label_Footer.Text = lastActivatedMdis_List(Me.ListBox_LastActivatedMdis.SelectedIndex).DateiInfo.DateiNameMitPfad()
    End Sub
End Class
End Namespace
