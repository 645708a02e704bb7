Imports ADbasic6

Namespace ADbasic6
''' <summary>
''' Back-and-forward history of editor jump targets, capped at 20 entries; Pos is the index of the
''' current entry, or -1 when the history is empty.
''' </summary>
Public Class cSprungliste
  Private Liste As New List(Of cSprungquelle)
  Private Merker As cSprungquelle = Nothing 'Wird beim Start nach/nach unendlich als Alternative zum Del-Button verwendet
  Private _Pos As Integer

  ''' <summary>
  ''' Every assignment, including += and -=, updates both actions, so the buttons stay in step with
  ''' Pos.
  ''' </summary>
  Public Property Pos() As Integer
    Get
      Return _Pos
    End Get
    Set(ByVal value As Integer)
      _Pos = value
      ActionVor.Enabled = vor_moeglich()
      ActionZurueck.Enabled = zurueck_moeglich()
    End Set
  End Property
  Private ActionZurueck As ClassAction
  Private ActionVor As ClassAction

  Public Event Springe(ByVal sender As Object, ByVal Ziel As cSprungquelle)
  Public Sub Liste_Loeschen()
    ' Liste itself is not emptied; only Pos is reset, and both actions are disabled.
    Me.Pos = -1
    ActionZurueck.Enabled = False
    ActionVor.Enabled = False
  End Sub

  Private Sub Liste_Abschneiden()
    Do While Liste.Count > Pos + 1
      Liste.RemoveAt(Pos + 1)
    Loop
  End Sub
  '''<summary>Der Parameter Fenster ist nothing, ist der Sprung außerhalb des Easteditors erfolgt.
  ''' Daher:Prüfe ob letzer Sprung auf ein anderes Fenster ging.
  ''' Prüft, ob letzter Eintrag zur selben Position geht.</summary>
  Public Sub ADD(ByVal Datei As String, ByVal Pfad As String, ByVal DateiMitPfad As String, ByVal Position As Point, ByVal Fenster As FEditorFenster)
    If Pos > -1 Then
      Dim LastSprung As cSprungquelle = Liste(Pos)
      ' The window comparison applies only to jumps inside the editor; jumps from outside the
      ' editor are compared by file below.
      If Fenster IsNot Nothing AndAlso LastSprung.Fenster Is Fenster And LastSprung.Position.Y = Position.Y Then Return 'wenn zur selben Zeile gesprungen wird...
      If DateiMitPfad <> "" Then
        If LastSprung.DateiMitPfad = DateiMitPfad And LastSprung.Position.Y = Position.Y Then Exit Sub 'wenn zur selben Zeile in der selben Datei gesprungen wird.
      End If
    End If

    ' As in a browser history, a new jump after stepping back drops every entry ahead of Pos.
    If Pos + 1 = Liste.Count Then
      'Noop
    Else
      Liste_Abschneiden()
    End If
    Liste.Add(New cSprungquelle(Datei, Pfad, DateiMitPfad, Position, Fenster))
    ' At 21 entries the oldest one goes, so Pos ends at 19 at most.
    If Liste.Count > 20 Then Liste.RemoveAt(0)
    Pos = Liste.Count - 1
  End Sub
  ''' <summary>
  ''' Speichert die aktuelle Cursorposition, um diese als Verknüpfung in die Sprungliste zu übernehmen, wenn Springe nach unendlich passiert.
  ''' </summary>
  Public Sub Merken(ByVal Datei As String, ByVal Pfad As String, ByVal DateiMitPfad As String, ByVal Position As Point, ByVal Fenster As FEditorFenster)
    Merker = New cSprungquelle(Datei, Pfad, DateiMitPfad, Position, Fenster)
  End Sub
  ''' <summary>
  ''' The remembered position is used once: it is cleared whether or not it was added.
  ''' </summary>
  Public Sub Add_Merker()
    If Not Merker Is Nothing Then
      ADD(Merker.Datei, Merker.Pfad, Merker.DateiMitPfad, Merker.Position, Merker.Fenster)
    End If
    Merker = Nothing
  End Sub
  Public Function zurueck_moeglich() As Boolean
    Return Pos > 0
  End Function

  Public Function vor_moeglich() As Boolean
    Return Pos < Liste.Count - 1
  End Function

  Public Class cSprungquelle
    Public Datei As String
    Public Pfad As String
    Public Fenster As FEditorFenster
    Public Position As Point
    ''' <summary>
    ''' DateiMitPfad schließt auch die Helpdatei ein. Pfad enthält die Helpdatei nicht ein.
    ''' </summary>
    Public DateiMitPfad As String 'benötigt, kann nicht aus den bestehenden Infos gewonnen werden.
    Public Sub New(ByVal Datei As String, ByVal Pfad As String, ByVal DateiMitPfad As String, ByVal Position As Point, ByVal Fenster As FEditorFenster)
      Me.Datei = Datei
      Me.Pfad = Pfad
      Me.Position = Position
      Me.Fenster = Fenster
      Me.DateiMitPfad = DateiMitPfad
    End Sub
  End Class


  Private Sub Zurueck(ByVal sender As ClassAction, ByVal e As System.EventArgs)
    If zurueck_moeglich() Then
      ' Pos is moved before the event, so Springe handlers see the new position and the updated
      ' buttons.
      Pos -= 1
      Dim Ziel As cSprungliste.cSprungquelle = Liste(Pos)
      RaiseEvent Springe(Me, Ziel)
    End If
  End Sub

  Private Sub Vor(ByVal sender As ClassAction, ByVal e As System.EventArgs)
    If vor_moeglich() Then
      Pos += 1
      Dim Ziel As cSprungliste.cSprungquelle = Liste(Pos)
      RaiseEvent Springe(Me, Ziel)
    End If
  End Sub

  ''' <summary>
  ''' Handlers are attached before Liste_Loeschen, which sets the initial empty state with both
  ''' buttons disabled.
  ''' </summary>
  Public Sub New(ByVal ActionZurueck As ClassAction, ByVal ActionVor As ClassAction)
    Me.ActionVor = ActionVor
    Me.ActionZurueck = ActionZurueck
    AddHandler Me.ActionVor.doAction, AddressOf Vor
    AddHandler Me.ActionZurueck.doAction, AddressOf Zurueck
    Liste_Loeschen()
  End Sub
End Class
End Namespace
