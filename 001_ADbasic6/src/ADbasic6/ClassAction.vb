Imports System.ComponentModel
Namespace ADbasic6
''' <summary>
''' One action shared by several menu items and toolbar buttons. It keeps their enabled, checked,
''' text, tooltip and image state in step.
''' </summary>
Public Class ClassAction
  Inherits Component

  Private MenuListe As New List(Of ToolStripMenuItem)
  Private ButtonListe As New List(Of ToolStripButton)

  Private _Enabled As Boolean
  Public Property Enabled As Boolean
    Get
      Return _Enabled
    End Get
    Set(value As Boolean)
      ' Controls are only touched when the value really changes.
      If _Enabled = value Then Exit Property
      ' Die Sichtbarkeit schon mal merken
      _Enabled = value

      ' So den Text ändern, das alle entsprechenden 
      ' MenüÖtems und Buttons 
      For Each MenuEintrag In MenuListe
        MenuEintrag.Enabled = _Enabled
      Next
      For Each ButtonEintrag In ButtonListe
        ButtonEintrag.Enabled = _Enabled
      Next
    End Set
  End Property

  Private _Checked As Boolean = False
  Public Property Checked As Boolean
    Get
      Return _Checked
    End Get
    Set(value As Boolean)
      If _Checked = value Then Exit Property
      ' Die Sichtbarkeit schon mal merken
      _Checked = value

      ' So den Text ändern, das alle entsprechenden 
      ' MenüÖtems und Buttons 
      For Each MenuEintrag In MenuListe
        MenuEintrag.Checked = _Checked
      Next
      For Each ButtonEintrag In ButtonListe
        ButtonEintrag.Checked = _Checked
      Next
    End Set
  End Property

  Private _TooltipText As String
  Private _ShortCutText As String
  Private _Text As String
  Private _imageNr As Integer

  ''' <summary>
  ''' The shortcut text is kept from the constructor. Only changes to text, tooltip or image trigger
  ''' an update.
  ''' </summary>
  Public Sub Neue_Einstellungen(Text As String, TooltipText As String, ImageNr As Integer)
    Dim ItemChanged As Boolean = False
    If _Text <> Text Then
      _Text = Text
      ItemChanged = True
    End If
    If _TooltipText <> TooltipText Then
      _TooltipText = TooltipText
      ItemChanged = True
    End If

    If _imageNr <> ImageNr Then
      _imageNr = ImageNr
      ItemChanged = True
    End If

    If ItemChanged = False Then Exit Sub

    For Each MenuEintrag In MenuListe
      ' So den Text ändern, das alle entsprechenden 
      ' MenüÖtems und Buttons 
      MenuEintrag.Text = _Text
      MenuEintrag.ShortcutKeyDisplayString = _ShortCutText
      ' A negative image number clears the image here, whereas ADD leaves the item's current image
      ' unchanged.
      If _imageNr >= 0 Then
        MenuEintrag.Image = ImageList.Images(_imageNr)
      Else
        MenuEintrag.Image = Nothing
      End If
    Next


    For Each ButtonEintrag In ButtonListe
      ' So den Text ändern, das alle entsprechenden 
      ' MenüÖtems und Buttons 
      ButtonEintrag.Text = _Text
      ' ShortCutText must not be Nothing, since Trim is called on it.
      If _ShortCutText.Trim <> "" Then
        ButtonEintrag.ToolTipText = _TooltipText & vbCr & _ShortCutText
      Else
        ButtonEintrag.ToolTipText = _TooltipText
      End If
      If _imageNr >= 0 Then
        ButtonEintrag.Image = ImageList.Images(_imageNr)
      Else
        ButtonEintrag.Image = Nothing
      End If
    Next
  End Sub

  Public Sub New(Text As String, TooltipText As String, ShortCutText As String,
                 Enabled As Boolean, ImageNr As Integer,
                 Handler As doActionEventHandler, Optional Daten As Object = Nothing)

    Me._Text = Text
    Me._TooltipText = TooltipText
    Me._ShortCutText = ShortCutText

    Me._Enabled = Enabled
    Me._imageNr = ImageNr

    Me.Daten = Daten
    AddHandler doAction, Handler
  End Sub

  ''' <summary>
  ''' Shared by all actions; it must be set before any image number of 0 or more is applied.
  ''' </summary>
  Public Shared ImageList As ImageList
  Public Daten As Object

  Public Sub ADD(MenuItem As ToolStripMenuItem)
    MenuListe.Add(MenuItem)
    MenuItem.Text = _Text
    MenuItem.ShortcutKeyDisplayString = _ShortCutText
    MenuItem.Enabled = _Enabled
    MenuItem.Checked = _Checked
    If _imageNr >= 0 Then
      MenuItem.Image = ImageList.Images(_imageNr)
    End If
    ' Adding the same item twice registers the handler twice, so one click runs the action twice.
    AddHandler MenuItem.Click, AddressOf doAction_Click
  End Sub

  Public Sub ADD(Button As ToolStripButton)
    ButtonListe.Add(Button)
    Button.Text = _Text
    If _ShortCutText.Trim <> "" Then
      Button.ToolTipText = _TooltipText & vbCr & _ShortCutText
    Else
      Button.ToolTipText = _TooltipText
    End If
    Button.Enabled = _Enabled
    Button.Checked = _Checked
    If _imageNr >= 0 Then
      Button.Image = ImageList.Images(_imageNr)
    End If
    AddHandler Button.Click, AddressOf doAction_Click
  End Sub


  ''' <summary>
  ''' Schieberiegel für den Entwickler. 
  ''' Über diese Eigenschaft zur Laufzeit.
  ''' einschalten der Ausführung verweigern.
  ''' </summary>
  Public Shared AusfuehrungVerweigern As Boolean = False

  ''' <summary>
  ''' Halterung für die Funktion
  ''' welche bei ausführen des Datnezeiger
  ''' aktiv wird
  ''' </summary>
  Public Delegate Function ActionFunction(sender As Object, e As EventArgs) As Boolean

  ''' <summary>
  ''' An dieses Event hängt die Aktion des Datenzeigers  
  ''' </summary>
  Public Event doAction(sender As ClassAction, e As EventArgs)

  Dim imExecute As Boolean = False

  Public Sub doAction_Click(sender As Object, e As EventArgs)
    ' wenn die Datenfeder eingesetzt werden kann, dann setzen wir Diese ein.

    If AusfuehrungVerweigern Then Exit Sub
    ' Wenn die Aktion bereits läuft, nochmal aufrufen verweigern.
    If imExecute Then Exit Sub

    ' Aktion von aussen einfach ausschalten.
    If Not _Enabled Then Exit Sub
    Try
      imExecute = True
      ' das Event muss vom Dataenzeiger ausgwerten werden.
      ' in This_ausfuehren wird nur eines geworfen.
      RaiseEvent doAction(Me, e)
    Finally
      imExecute = False
    End Try
  End Sub

  Public Sub Execute()
    ' Goes through the same guards, so a disabled or refused action does not run from code either.
    doAction_Click(Me, New EventArgs)
  End Sub
End Class
End Namespace
