' Binds one command to any number of menu items and toolbar buttons, keeping their text, tooltip,
' shortcut label, image, enabled and checked state the same and raising doAction when any of them
' is clicked. ADD copies the current state onto an item and hooks its Click; the property setters
' and Neue_Einstellungen later push changes to every stored item. The shared ImageList must be
' assigned before an item is added or settings are applied with an image index of 0 or more. The
' shared AusfuehrungVerweigern flag suppresses execution of every action at once.
Option Strict On

Imports System.ComponentModel
Imports System.Windows.Forms

Namespace ADbasic6
Public Class ClassAction
    Inherits ComponentModel.Component
    '******************************************************
    '   Private Membervariabeln
    '******************************************************

    Private MenuListe As New List(Of ToolStripMenuItem)
    ''' <summary>
    ''' Every item passed to ADD stays in these lists, so later state changes reach all of them.
    ''' </summary>
    Private ButtonListe As New List(Of ToolStripButton)

    Private _Enabled As Boolean
    Private _Checked As Boolean = False
    Private _TooltipText As String
    Private _ShortCutText As String
    Private _Text As String
    Private _imageNr As Integer
    Private imExecute As Boolean = False ' notwendig, um die Execute-Funktion Rekursionssicher zu machen

    '******************************************************
    '   Public Membervariabeln
    '******************************************************
    Public Daten As Object

    ''' <summary>
    ''' Shared by all actions; image numbers index into it.
    ''' </summary>
    Public Shared ImageList As ImageList
    Public Shared AusfuehrungVerweigern As Boolean = False

    '******************************************************
    '   Events
    '******************************************************


    Event doAction(sender As ClassAction, e As System.EventArgs)

    '******************************************************
    '   Properties
    '******************************************************

    Property Enabled() As Boolean
        Get
            Return _Enabled
        End Get
        Set(ByVal value As Boolean)
            ' Items are touched only when the value actually changes; an item added later takes
            ' the current value in ADD.
            If _Enabled <> value Then
                _Enabled = value
                For Each M As ToolStripMenuItem In MenuListe
                    M.Enabled = _Enabled
                Next
                For Each B As ToolStripButton In ButtonListe
                    B.Enabled = _Enabled
                Next
            End If
        End Set
    End Property

    Property Checked() As Boolean
        Get
            Return _Checked
        End Get
        Set(ByVal value As Boolean)
            If _Checked <> value Then
                _Checked = value
                For Each M As ToolStripMenuItem In MenuListe
                    M.Checked = _Checked
                Next
                For Each B As ToolStripButton In ButtonListe
                    B.Checked = _Checked
                Next
            End If
        End Set
    End Property


    '******************************************************
    '   public Voids
    '******************************************************
    Sub Neue_Einstellungen(ByVal Text As String, ByVal TooltipText As String, ByVal ImageNr As Integer)
        ' Compares each new value with the stored one and rewrites the items only if at least one
        ' differs; the shortcut label is not a parameter but is written again with the rest. An
        ' image number below 0 removes the image.
        Dim geaendert As Boolean = False

        If _Text <> Text Then
            _Text = Text
            geaendert = True
        End If
        If _TooltipText <> TooltipText Then
            _TooltipText = TooltipText
            geaendert = True
        End If

        If _imageNr <> ImageNr Then
            _imageNr = ImageNr
            geaendert = True
        End If

        If geaendert Then
            For Each M As ToolStripMenuItem In MenuListe
                M.Text = _Text
                M.ShortcutKeyDisplayString = _ShortCutText
                If _imageNr >= 0 Then M.Image = ImageList.Images.Item(_imageNr) Else M.Image = Nothing
            Next
            For Each B As ToolStripButton In ButtonListe
                B.Text = _Text
                ' The shortcut goes on a second line after a carriage return, so tooltip Save with
                ' shortcut Ctrl+S shows both; a blank shortcut leaves the tooltip alone.
                If _ShortCutText.Trim = "" Then
                    B.ToolTipText = _TooltipText
                Else
                    B.ToolTipText = _TooltipText & Chr(13) & _ShortCutText
                End If
                If _imageNr >= 0 Then B.Image = ImageList.Images.Item(_imageNr) Else B.Image = Nothing
            Next
        End If
    End Sub

    '******************************************************
    '   Neue Elemente hinzumachen Voids
    '******************************************************


    Sub New(ByVal Text As String, ByVal TooltipText As String, ByVal ShortCutText As String, ByVal Enabled As Boolean, ByVal ImageNr As Integer, ByVal Handler As doActionEventHandler, Optional Daten As Object = Nothing)
        ' The handler is attached to doAction here, so every click on a bound item and every
        ' Execute call reaches it; Daten is a payload the handler can read back from the sender.
        _Text = Text
        _TooltipText = TooltipText
        _ShortCutText = ShortCutText
        _Enabled = Enabled
        _imageNr = ImageNr
        Me.Daten = Daten
        AddHandler doAction, Handler

    End Sub

    Sub ADD(ByVal MenuItem As ToolStripMenuItem)
        MenuListe.Add(MenuItem)
        MenuItem.Text = _Text
        MenuItem.ShortcutKeyDisplayString = _ShortCutText
        MenuItem.Enabled = _Enabled
        MenuItem.Checked = _Checked
        ' Unlike Neue_Einstellungen, a negative image number leaves the item's existing image in
        ' place.
        If _imageNr >= 0 Then MenuItem.Image = ImageList.Images.Item(_imageNr)
        AddHandler MenuItem.Click, AddressOf doAction_Click
    End Sub
    Sub ADD(ByVal Button As ToolStripButton)
        ButtonListe.Add(Button)
        Button.Text = _Text
        If _ShortCutText.Trim = "" Then
            Button.ToolTipText = _TooltipText
        Else
            Button.ToolTipText = _TooltipText & Chr(13) & _ShortCutText
        End If
        Button.Enabled = _Enabled
        Button.Checked = _Checked
        If _imageNr >= 0 Then Button.Image = ImageList.Images.Item(_imageNr)
        AddHandler Button.Click, AddressOf doAction_Click
    End Sub
    '******************************************************
    '   Ausfuehrung
    '******************************************************
    Sub doAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Three guards in order: the global block, the re-entry flag and the action's own Enabled
        ' state, so a disabled action ignores Execute as well as clicks.
        If AusfuehrungVerweigern Then Exit Sub
        If imExecute Then Exit Sub ' schützt vor Rekursionen durch von außen aufgerufenen Execute-Funktionsauruf
        If _Enabled = False Then Exit Sub
        Try
            imExecute = True
            RaiseEvent doAction(Me, e)

        Finally
            ' Reset in Finally so an exception thrown by a handler does not leave the action
            ' permanently blocked.
            imExecute = False
        End Try

    End Sub
    ''' <summary>
    ''' Runs the action as if an item had been clicked; the event always receives this object as
    ''' sender.
    ''' </summary>
    Sub Execute()
        doAction_Click(Me, New System.EventArgs)
    End Sub

    Public Delegate Function ActionFunction(ByVal sender As Object, ByVal e As System.EventArgs) As Boolean

End Class
End Namespace
