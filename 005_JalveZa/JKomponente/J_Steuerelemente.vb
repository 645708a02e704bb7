''' <summary>
''' What the setup of a J_Form needs from a control: whether it is remembered, and how its value
''' is read from and written to a J_Verwaltung under a key.
''' </summary>
Public Interface IJ_Komponente
    Property Merken() As Boolean
    Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String)
    Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String)
End Interface

''' <summary>Label whose Text is remembered; StandardWert is its text until a setup sets another.</summary>
Public Class J_Label
    Inherits Label
    Implements IJ_Komponente

    Public Event VorLadeKomponente(ByVal sender As Object, ByVal Verwaltung As J_Verwaltung, ByVal e As CancelEventArgs)
    Private strStandardWert As String = ""

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    <DefaultValue("")> Public Property StandardWert() As String
        Get
            Return strStandardWert
        End Get
        Set(ByVal value As String)
            strStandardWert = value
            Me.Text = value
        End Set
    End Property

    ''' <summary>Raises VorLadeKomponente; True when a handler cancelled the loading.</summary>
    Public Function VorLaden(ByVal Verwaltung As J_Verwaltung) As Boolean
        Dim e As New CancelEventArgs
        RaiseEvent VorLadeKomponente(Me, Verwaltung, e)
        Return e.Cancel
    End Function

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim s As String = strStandardWert
        Verwaltung.LeseWertAus(strSchluessel, s, False)
        Me.Text = s
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, Me.Text, False)
    End Sub
End Class

''' <summary>CheckBox whose Checked is remembered.</summary>
Public Class J_CheckBox
    Inherits CheckBox
    Implements IJ_Komponente

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim b As Boolean = Me.Checked
        If Verwaltung.LeseWertAus(strSchluessel, b, False) Then Me.Checked = b
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, Me.Checked, False)
    End Sub
End Class

''' <summary>RadioButton whose Checked is remembered.</summary>
Public Class J_RadioButton
    Inherits RadioButton
    Implements IJ_Komponente

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim b As Boolean = Me.Checked
        ' Only the button that was on is set, so its group's others go off by themselves.
        If Verwaltung.LeseWertAus(strSchluessel, b, False) AndAlso b Then Me.Checked = True
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, Me.Checked, False)
    End Sub
End Class

''' <summary>ComboBox whose Text is remembered.</summary>
Public Class J_ComboBox
    Inherits ComboBox
    Implements IJ_Komponente

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim s As String = Me.Text
        If Verwaltung.LeseWertAus(strSchluessel, s, False) Then
            If Me.Items.Contains(s) Then Me.SelectedItem = s Else Me.Text = s
        End If
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, Me.Text, False)
    End Sub
End Class

''' <summary>TextBox whose Text is remembered.</summary>
Public Class J_TextBox
    Inherits TextBox
    Implements IJ_Komponente

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim s As String = Me.Text
        If Verwaltung.LeseWertAus(strSchluessel, s, False) Then Me.Text = s
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, Me.Text, False)
    End Sub
End Class

''' <summary>Whole-number field; IntegerWert is its value and is remembered.</summary>
Public Class J_Numeric
    Inherits NumericUpDown
    Implements IJ_Komponente

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    Public Property IntegerWert() As Integer
        Get
            Return CInt(Me.Value)
        End Get
        Set(ByVal value As Integer)
            Me.Value = Math.Min(Me.Maximum, Math.Max(Me.Minimum, CDec(value)))
        End Set
    End Property

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim i As Integer = IntegerWert
        If Verwaltung.LeseWertAus(strSchluessel, i, False) Then IntegerWert = i
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, IntegerWert, False)
    End Sub
End Class

''' <summary>Folder field with a browse button; pathname is the folder and is remembered.</summary>
Public Class J_DirectorySelect
    Inherits UserControl
    Implements IJ_Komponente

    Private WithEvents txtPfad As New TextBox
    Private WithEvents btnSuchen As New Button

    Public Sub New()
        btnSuchen.Text = "..."
        btnSuchen.Width = 28
        btnSuchen.Dock = DockStyle.Right
        txtPfad.Dock = DockStyle.Fill
        Me.Controls.Add(txtPfad)
        Me.Controls.Add(btnSuchen)
        Me.Height = txtPfad.PreferredHeight
    End Sub

    <DefaultValue(True)> Public Property Merken() As Boolean = True Implements IJ_Komponente.Merken

    ''' <summary>Title of the folder dialog.</summary>
    <DefaultValue("")> Public Property Beschreibung() As String = ""

    Public Property pathname() As String
        Get
            Return txtPfad.Text
        End Get
        Set(ByVal value As String)
            txtPfad.Text = value
        End Set
    End Property

    Private Sub btnSuchen_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSuchen.Click
        Using d As New FolderBrowserDialog
            d.Description = Beschreibung
            If IO.Directory.Exists(pathname) Then d.SelectedPath = pathname
            If d.ShowDialog(Me) = DialogResult.OK Then pathname = d.SelectedPath
        End Using
    End Sub

    Public Sub LadeWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.LadeWert
        Dim s As String = pathname
        If Verwaltung.LeseWertAus(strSchluessel, s, False) Then pathname = s
    End Sub

    Public Sub SpeichereWert(ByVal Verwaltung As J_Verwaltung, ByVal strSchluessel As String) Implements IJ_Komponente.SpeichereWert
        Verwaltung.FuegeWertAn(strSchluessel, pathname, False)
    End Sub
End Class

''' <summary>
''' The library's DataGrid, the base of the programs' own grids. A grid keeps the value of the cell
''' it is editing and writes it back when the cell is left (Mono does so for check box cells even
''' when the program changed the row meanwhile, e.g. by "Select all"). A change of the table the
''' grid shows that does not come from the grid's own mouse or key handling therefore ends that
''' edit unsaved.
''' </summary>
Public Class datagrid_custom
    Inherits DataGrid

    Private Tabellen As New List(Of DataTable)
    Private intEigeneEingabe As Integer

    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        MyBase.OnDataSourceChanged(e)
        For Each t As DataTable In Tabellen
            RemoveHandler t.RowChanging, AddressOf Tabelle_RowChanging
            RemoveHandler t.RowChanged, AddressOf Tabelle_RowChanging
        Next
        Tabellen.Clear()
        If TypeOf DataSource Is DataSet Then
            For Each t As DataTable In CType(DataSource, DataSet).Tables
                Tabellen.Add(t)
            Next
        ElseIf TypeOf DataSource Is DataTable Then
            Tabellen.Add(CType(DataSource, DataTable))
        End If
        For Each t As DataTable In Tabellen
            ' Before the change (the grid would write the edit back as the row changes) and after it.
            AddHandler t.RowChanging, AddressOf Tabelle_RowChanging
            AddHandler t.RowChanged, AddressOf Tabelle_RowChanging
        Next
    End Sub

    Private Sub Tabelle_RowChanging(ByVal sender As Object, ByVal e As DataRowChangeEventArgs)
        If intEigeneEingabe > 0 OrElse ListManager Is Nothing OrElse Not TypeOf ListManager.List Is DataView Then Exit Sub
        Dim strTabelle As String = CType(ListManager.List, DataView).Table.TableName
        If e.Row.Table.TableName <> strTabelle Then Exit Sub
        Dim c As DataGridCell = CurrentCell
        For Each ts As DataGridTableStyle In TableStyles
            If ts.MappingName = strTabelle AndAlso c.ColumnNumber >= 0 AndAlso c.ColumnNumber < ts.GridColumnStyles.Count Then
                EndEdit(ts.GridColumnStyles(c.ColumnNumber), c.RowNumber, True)
            End If
        Next
    End Sub

    Protected Overrides Sub OnMouseDown(ByVal e As MouseEventArgs)
        intEigeneEingabe += 1
        Try
            MyBase.OnMouseDown(e)
        Finally
            intEigeneEingabe -= 1
        End Try
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As MouseEventArgs)
        intEigeneEingabe += 1
        Try
            MyBase.OnMouseUp(e)
        Finally
            intEigeneEingabe -= 1
        End Try
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        intEigeneEingabe += 1
        Try
            MyBase.OnKeyDown(e)
        Finally
            intEigeneEingabe -= 1
        End Try
    End Sub
End Class
