' A user control that lists info, warning and error lines in the list view LV, backed by the
' InfoListe collection. UpdateAnzeigen passes the Errors and Warnings fields to InfoListe.Anzeigen
' along with LV. Callers add lines with NeueZeile and can defer the redraw to a later
' UpdateAnzeigen call. Each row keeps its ClassInfoZeile in Tag, and the copy, double-click and
' help handlers read the selected row's data from there. Double-clicking a row raises
' MarkErrorLine with the row's combined path and line number.
Imports System.Windows.Forms
Imports ADbasic6.ClassInfoZeile
Namespace ADbasic6
Public Class UCOutputFenster
    Public Event MarkErrorLine(ByVal Datei As String, ByVal ZeilenNr As Integer)

    Dim Warnings As Integer = 0
    Dim Errors As Integer = 0

    Enum eModus
        gross
        klein
    End Enum


    Public InfoListe As New ClassInfoZeilen
    ''' <summary>
    ''' Gibt an, ob ein Fehler angezeigt wurde.
    ''' </summary>
    Public Function Fehler_vorhanden() As Boolean
        Return InfoListe.Fehler_vorhanden
    End Function

    ''' <summary>
    ''' Gibt an, ob ein Fehler oder eine Warnung angezeigt wurde.
    ''' </summary>
    Public Function FehlerOderWarnungen_vorhanden() As Boolean
        Return InfoListe.FehlerOderWarnungen_vorhanden
    End Function
    Public Sub UpdateAnzeigen()
        InfoListe.Anzeigen(LV, Errors, Warnings)
        Me.Refresh()
    End Sub

    Public Sub StandardLayout_Setzen()
        LV.Columns(0).Width = 400
        LV.Columns(1).Width = 150
        LV.Columns(2).Width = 100
        LV.Columns(3).Width = 150
        LV.Columns(4).Width = 60
        ListViewSpalten_an_DPI_anpassen(LV)
    End Sub

    Public Sub NeueZeile(ByVal Text As String, Optional ByVal Aktion As Boolean = False, Optional ByVal doUpdate As Boolean = True)
        ' The Aktion flag is inverted before it is passed on, so a default call (Aktion False)
        ' passes True.
        InfoListe.add(Text, Not (Aktion))
        ' Passing doUpdate False lets a caller add many lines and then redraw once with
        ' UpdateAnzeigen.
        If doUpdate Then UpdateAnzeigen()
    End Sub

    Public Sub ZeilenLoeschen()
        InfoListe.Clear()
        InfoListe.Anzeigen(LV, Errors, Warnings)
    End Sub

    Private Sub UCOutputFenster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ContextMenuInfo.Renderer = New cADwinRendererMenu
    End Sub

    Public Function FehlerzeilenNummer(ByVal Zeile As String) As Integer
        Dim ZeilenNummer As Integer = 0
        ' Tries the English marker first, then the German one; the number is everything after the
        ' marker, trimmed. For example, "... line no.: 42" yields 42. A marker at index 0 is
        ' skipped because idx must be greater than 0, and 0 is returned when no marker yields a
        ' number.
        For Each Moegliche As String In {"line no.:", "Zeilennr.:"}
            Dim idx As Integer = Zeile.IndexOf(Moegliche)
            If idx > 0 Then
                Try
                    ZeilenNummer = CInt(Zeile.Substring(idx + Moegliche.Length).Trim)
                Catch ex As Exception
                    ' If the text after this marker is not a number, the next marker is tried.
                    Continue For
                End Try
                Exit For
            End If
        Next
        Return ZeilenNummer
    End Function

    Public Function FehlerzeilenDatei(ByVal Zeile As String) As String
        Dim Dateiname As String = ""
        ' The name runs from just after "file:" or "Datei:" up to the first " line no.:" or "
        ' Zeilennr.:", or to the end of the line. For example, "Error file: a.bas line no.: 3"
        ' yields "a.bas". An empty string is returned when no file marker is found.
        For Each Moegliche As String In {"file:", "Datei:"}
            Dim Such As String() = {" line no.:", " Zeilennr.:"}
            Dim idx As Integer = Zeile.IndexOf(Moegliche)
            Dim idx2 As Integer
            Dim len As Integer = Moegliche.Length
            If idx > 0 Then
                idx += len
                For Each DS As String In Such
                    idx2 = Zeile.IndexOf(DS)
                    If idx2 > -1 Then Exit For
                Next
                If idx2 = -1 Then idx2 = Zeile.Length
                Try
                    ' If the line-number marker comes before the file marker, the length is
                    ' negative, Substring throws, and the next file marker is tried.
                    Dateiname = Zeile.Substring(idx, idx2 - idx).Trim
                Catch ex As Exception
                    Continue For
                End Try
                Exit For
            End If
        Next
        Return Dateiname
    End Function

    Private Sub ContextMenuInfo_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuInfo.Opening
        MICopy.Enabled = LV.SelectedItems.Count > 0
        MICopyAll.Enabled = LV.Items.Count > 0
    End Sub

    Private Sub MICopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICopy.Click
        If LV.SelectedItems.Count > 0 Then
            ' Only the first selected row's original text is copied.
            Clipboard.SetDataObject(CType(LV.SelectedItems(0).Tag, ClassInfoZeile).Originalzeile)
        End If
    End Sub

    Private Sub MICopyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICopyAll.Click
        Clipboard.SetDataObject(InfoListe.AsString())
    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        If LV.SelectedItems.Count > 0 Then
            Dim Info As ClassInfoZeile = CType(LV.SelectedItems(0).Tag, ClassInfoZeile)
            Dim Datei As String = ""
            Try
                ' If Combine fails, Datei stays empty, but the event is still raised with the line
                ' number.
                Datei = IO.Path.Combine(Info.DateiPfad, Info.Dateiname)
            Catch ex As Exception
            End Try
            RaiseEvent MarkErrorLine(Datei, Info.Zeilennummer)
        End If
    End Sub

    Private Sub UCOutputFenster_HelpRequested(sender As Object, hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        myHelpRequested()
    End Sub

    Private Sub MIHelp_Click(sender As Object, e As EventArgs) Handles MIHelp.Click
        myHelpRequested()
    End Sub

    Private Sub myHelpRequested()
        If LV.SelectedItems.Count > 0 Then
            Dim Info As ClassInfoZeile = CType(LV.SelectedItems(0).Tag, ClassInfoZeile)
            Dim HilfeZeile As Integer = Info.Fehlerzeilennummer
            ' A negative number falls back to help id 20300. Otherwise errors add it to base
            ' &H70000 and other rows to &H75000, so error number 5 opens &H70005.
            If HilfeZeile >= 0 Then
                My.Forms.FHauptform.FensterHilfe_Aufrufen(If(Info.ZeilenTyp = eZeilenTyp.Fehler, &H70000, &H75000) + HilfeZeile)
                Exit Sub
            End If
        End If
        My.Forms.FHauptform.FensterHilfe_Aufrufen(20300)
    End Sub

End Class
End Namespace
