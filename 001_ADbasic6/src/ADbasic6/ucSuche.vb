Imports mshtml
Imports System.Windows.Forms

Namespace ADbasic6
''' <summary>
''' Suchbereich mit Eintraegen von Suchbegriffen
''' </summary>
''' <remarks>Funktionen zum Suchen innerhalb der HilfeDatei.
''' Html dateien durchsuchen Anzeigen in Listbox
''' Bei auswahl vom Eintag Html edtei im Webbrowser aufrufen unn Suchbegriff anzeigen (Markierung)</remarks>
Public Class ucSuche

    ''' <summary>
    ''' Enthält Informationen von der Hilfedatei
    ''' </summary>
    ''' <remarks></remarks>
    Dim Info As classHilfeInfo.cInfos

    ''' <summary>
    ''' Initialisieren Listbox füllen
    ''' </summary>
    ''' <param name="Info">Informationen für Treeviewfüllung</param>
    ''' <remarks></remarks>
    Sub Init(ByVal Info As classHilfeInfo.cInfos)
        Me.Info = Info
    End Sub

    ''' <summary>
    ''' Suche im Hilfetext
    ''' </summary>
    ''' <param name="Suchbegriff">Suchbegriff der gessucht wird</param>
    ''' <remarks></remarks>
    Sub Suchen(ByVal Suchbegriff As String)
        'Inhalte der ListBox (LBSuche) löschen, die die Ergebnise der Suchen anzeigt.
        LBSuche.Items.Clear()
        'Alle eintäge Groß machen für Vergleich gross und kein gross
        Dim WoerterAlleGross = Suchbegriff.Trim.ToUpper
        'Aufsplitten der eintzelnen Wörter
        Dim WortList = WoerterAlleGross.Split(" ")
        ' Kept in its original case for highlighting once the chosen page has loaded.
        Gesuchtes_Wort = Suchbegriff.Trim
        'In jedem einzelnen Informationsobjekt
        For Each SInfo In Info.SuchInfos
            'werden die eingegebenen Suchwoerter in den Suchwoertern des Informationsobjekts gesucht. 
            Dim gefunden = True 'Für jedes Wort überprüfen
            ' A hit needs every word. Empty parts from repeated spaces are skipped.
            For Each SW In WortList
                'Bei mehreren Suchwoertern gilt ein Objekt als gefunden, wenn alle Suchbegriffe gefunden wurden
                If SW = "" Then Continue For
                ' With whole words on, a word only matches where Woerter has a space on both sides
                ' of it.
                If CBGanzeWoerter.Checked Then SW = " " & SW & " "
                If Not SInfo.Woerter.ToUpper.Contains(SW) Then 'Wort nicht enthalten
                    gefunden = False
                End If
            Next
            ' Entries with a blank title are never listed.
            If gefunden AndAlso SInfo.Titel.Trim <> "" Then
                'Das Informationsobjekt wird in die Listbox der Suchtreffer übernommen.
                LBSuche.Items.Add(SInfo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties the hit list when another help file is loaded.
    ''' </summary>
    Public Sub Suchergebnisse_Loeschen()
        LBSuche.Items.Clear()
    End Sub

    Private Sub TBSuche_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TBSuche.KeyDown
        If e.KeyValue = 13 Then 'Enter gedrückt
            Dim W = TBSuche.Text.Trim
            If W <> "" Then 'Leere suche nicht 
                Suchen(W)
            End If
        End If
    End Sub

    Public Gesuchtes_Wort As String

    Sub Markieren(ByVal fullrange As IHTMLTxtRange, ByVal s As String)
        Dim List = s.Split(" ")
        Dim Anz_marker = 0
        For Each word In List

            Dim range As IHTMLTxtRange = fullrange.duplicate()
            ' Flag 2 asks MSHTML for whole-word matches. Each word is searched again from the
            ' start of the full range.
            Dim result As Boolean = range.findText(word, 0, If(CBGanzeWoerter.Checked, 2, 0)) 'Erst in Markierten Block
            'Wenn Ganze wörter gewollt flag 2

            While result = True
                Anz_marker += 1
                range.pasteHTML("<span style='background-color: rgb(51, 153,255); color: white'>" & range.text & "</span>")
                ' Moves the search past the hit just wrapped; otherwise findText would find the
                ' same text again.
                range.setEndPoint("EndToEnd", fullrange)
                range.moveStart("word", 1)
                result = range.findText(word, 0, If(CBGanzeWoerter.Checked, 2, 0))
            End While
        Next

        ' The control's Text holds the number of highlights made.
        Me.Text = Anz_marker.ToString
    End Sub

    Event getWebbrowser(ByRef WB As WebBrowser)

    Private Sub WebbrowserAnzeige_DocumentCompleted(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
        'Reaktion auf Webbrowser fertig mit Laden 
        'Such item in der Seite markieren

        'Webbrowser holen
        Dim WB As WebBrowser = Nothing
        ' The host supplies the browser through the ByRef argument; with no handler WB stays
        ' Nothing.
        RaiseEvent getWebbrowser(WB)
        If WB Is Nothing Then Exit Sub
        'htmldokument des Webbrowser holen um zu formatieren
        Dim HD As IHTMLDocument2 = WB.Document.DomDocument
        Dim seBody As IHTMLBodyElement = HD.body
        'Suchwoerter Markieren
        Markieren(seBody.createTextRange, Gesuchtes_Wort.Trim)
        'Reaktion entfernen
        RemoveHandler WB.DocumentCompleted, AddressOf WebbrowserAnzeige_DocumentCompleted
    End Sub

    Private Sub LBSuche_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LBSuche.SelectedIndexChanged
        'Reaktion auf anwählen Eintrag in ListBox
        'Webbrowser holen
        'Reation anlegen auf WebbrowserFertig
        'Seite anzeigen
        Dim SInfo As classHilfeInfo.cInfos.cSuchInfo = LBSuche.SelectedItem
        If Not SInfo Is Nothing Then 'Wenn nicht einfach zurücksetzen
            Dim WB As WebBrowser = Nothing
            RaiseEvent getWebbrowser(WB)
            If WB Is Nothing Then Exit Sub
            'Reation anlegen auf WebbrowserFertig
            RemoveHandler WB.DocumentCompleted, AddressOf WebbrowserAnzeige_DocumentCompleted
            AddHandler WB.DocumentCompleted, AddressOf WebbrowserAnzeige_DocumentCompleted
            WB.Navigate(Webaufruf_zusammenbauen(SInfo.HTMLDatei))
        End If
    End Sub
End Class
End Namespace
