' User control that shows output lines (errors, warnings and other messages) in the list view LV.
' The lines are held in InfoListe, which also draws them into LV together with the Errors and
' Warnings counters. Lines come in through NeueZeile and are removed with ZeilenLoeschen.
' Double-clicking a row raises MarkErrorLine with that row's file and line number. The context
' menu copies text, and help requests choose a help page from the selected row. FehlerzeilenNummer
' and FehlerzeilenDatei read the English or German line and file markers from a raw output line.
Option Explicit On
Option Strict On
Imports System.IO

Namespace ADbasic6
Public Class UCOutputFenster
    Enum eModus
        gross
        klein
    End Enum


    Public Event MarkErrorLine(ByVal Datei As String, ByVal ZeilenNr As Integer)

    Private Warnings As Integer = 0
    Private Errors As Integer = 0
    Public InfoListe As New ClassInfoZeilen

    Public Function Fehler_vorhanden() As Boolean
        Return InfoListe.Fehler_vorhanden()
    End Function

    Public Function FehlerOderWarnungen_vorhanden() As Boolean
        Return InfoListe.FehlerOderWarnungen_vorhanden()
    End Function

    Public Sub UpdateAnzeigen()
        InfoListe.Anzeigen(LV, Errors, Warnings)
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Column widths are set first and then passed to the DPI adjustment.
    ''' </summary>
    Public Sub StandardLayout_Setzen()
        LV.Columns(0).Width = 400
        LV.Columns(1).Width = 150
        LV.Columns(2).Width = 100
        LV.Columns(3).Width = 150
        LV.Columns(4).Width = 60
        ''Höhe der Columns an die DPI anpassen
        ListViewSpalten_an_DPI_anpassen(LV)
    End Sub
    Public Sub NeueZeile(ByVal Text As String, Optional ByVal Aktion As Boolean = False, Optional ByVal doUpdate As Boolean = True)
        ' The list receives the negation of Aktion, so a call with the defaults passes True.
        InfoListe.add(Text, Not Aktion)
        ' Passing doUpdate as False lets a caller add many lines and then call UpdateAnzeigen
        ' once.
        If doUpdate Then
            UpdateAnzeigen()
        End If
    End Sub
    Public Sub ZeilenLoeschen()
        InfoListe.Clear()
        InfoListe.Anzeigen(LV, Errors, Warnings)
    End Sub

    Private Sub UCOutputFenster_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ''Kontextmenü im ADwin-Style setzen
        ContextMenuInfo.Renderer = New cADwinRendererMenu()
    End Sub

    ''' <summary>
    ''' Tries the English marker and then the German one. A marker only counts at an index above 0.
    ''' Everything after it is trimmed and converted with CInt, so "x line no.: 12" gives 12. A
    ''' failed conversion moves on to the next marker, and 0 is returned when nothing matches.
    ''' </summary>
    Public Function FehlerzeilenNummer(ByVal Zeile As String) As Integer
        Dim ret As Integer = 0
        Dim indexPositives As Integer
        Dim Fehlernummer As Integer
        For Each fehlertext As String In {"line no.:", "Zeilennr.:"}
            indexPositives = Zeile.IndexOf(fehlertext)
            If indexPositives > 0 Then
                'der Parameter muss leerzeichen nach sich haben.
                Dim lz As Integer = Zeile.LastIndexOf(" ")
                Try
                    Fehlernummer = CInt(Zeile.Substring(indexPositives + fehlertext.Length).Trim)
                    ret = Fehlernummer
                Catch ex As Exception
                    Continue For
                End Try
                Exit For
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' The name starts after "file:" or "Datei:" (found at an index above 0) and ends at the first
    ''' closing marker found, or at the end of the line. For example, "x file: a.bas line no.: 3"
    ''' gives "a.bas".
    ''' </summary>
    Public Function FehlerzeilenDatei(ByVal Zeile As String) As String
        Dim ret As String = ""
        Dim indexPositives As Integer
        Dim Startindex As Integer

        'daten ab "file: ....: do something
        Dim depStartTexte() As String = New String() {"file:", "Datei:"}
        Dim depCloseTexte() As String = New String() {" line no.:", " Zeilennr.:"}

        Dim eParameter As Integer
        For Each depStart As String In depStartTexte
            indexPositives = Zeile.IndexOf(depStart)
            Dim startlänge As Integer = depStart.Length
            If indexPositives > 0 Then
                Startindex = indexPositives + startlänge
                For Each deptext As String In depCloseTexte
                    eParameter = Zeile.IndexOf(deptext)
                    If eParameter > -1 Then
                        Exit For
                    End If
                Next

                ' Stays -1 only when neither closing marker was found, because the loop stops at
                ' the first hit.
                If eParameter = -1 Then
                    eParameter = Zeile.Length
                End If
                ' Throws when the closing marker comes before the start index. The exception is
                ' caught and the next start marker is tried, and "" is returned if none works.
                Try
                    ret = Zeile.Substring(Startindex, eParameter - Startindex).Trim
                Catch ex As Exception
                    Continue For
                End Try
                Exit For
            End If
        Next
        Return ret
    End Function

    Private Sub ContextMenuInfo_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuInfo.Opening
        ' Copy is enabled only when a row is selected, and Copy All only when the list has rows.
        MICopy.Enabled = LV.SelectedItems.Count > 0
        MICopyAll.Enabled = LV.Items.Count > 0
    End Sub

    Private Sub MICopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICopy.Click
        If LV.SelectedItems.Count > 0 Then
            ' Copies the unprocessed text of the first selected row, taken from the ClassInfoZeile
            ' stored in its Tag.
            Clipboard.SetDataObject(CType(LV.SelectedItems(0).Tag, ClassInfoZeile).Originalzeile)
        End If
    End Sub

    Private Sub MICopyAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MICopyAll.Click
        Clipboard.SetDataObject(InfoListe.AsString())
    End Sub

    Private Sub LV_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles LV.DoubleClick
        If LV.SelectedItems.Count > 0 Then

            Dim InfoZeile As ClassInfoZeile = CType(LV.SelectedItems(0).Tag, ClassInfoZeile)

            'Fehlerinfo anzeigen nur wenn Datei in ADbasic offen
            Dim Dateiname As String = ""
            ' If combining the path fails, the event is still raised, with an empty file name.
            Try
                Dateiname = System.IO.Path.Combine(InfoZeile.DateiPfad, InfoZeile.Dateiname)
            Catch ex As Exception
            End Try

            RaiseEvent MarkErrorLine(Dateiname, InfoZeile.Zeilennummer)
        End If
    End Sub

    Private Sub UCOutputFenster_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        myHelpRequested()
    End Sub
    Private Sub MIHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MIHelp.Click
        myHelpRequested()
    End Sub
    ''' <summary>
    ''' Error rows use base 458752 and all other rows use 479232, plus the row's error number. An
    ''' error row with number 5 therefore opens 458757. With no selection or a negative number, page
    ''' 20300 is opened.
    ''' </summary>
    Private Overloads Sub myHelpRequested()
        If LV.SelectedItems.Count > 0 Then
            Dim InfoZeile As ClassInfoZeile = CType(LV.SelectedItems(0).Tag, ClassInfoZeile)
            Dim ID As Integer = InfoZeile.Fehlerzeilennummer
            If ID >= 0 Then
                FHauptform.FensterHilfe_Aufrufen((If(InfoZeile.ZeilenTyp = ClassInfoZeile.eZeilenTyp.Fehler, 458752, 479232)) + ID)
                Exit Sub
            End If
        End If
        FHauptform.FensterHilfe_Aufrufen(20300)
    End Sub
End Class
End Namespace
