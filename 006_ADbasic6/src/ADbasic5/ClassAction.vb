' A component binding one command to any number of menu items and toolbar buttons, keeping their
' text, tooltip, image, enabled and checked states in sync. It raises doAction when any of these
' items is clicked. The constructor stores the initial settings and subscribes the given handler,
' and each ADD call copies those settings onto a new item and hooks its Click. The shared
' ImageList must be assigned before items with a non-negative image number are added. The shared
' AusfuehrungVerweigern flag blocks every action at once.
Imports System.ComponentModel

Namespace ADbasic5
    Public Class ClassAction
        Inherits Component
        Public Delegate Function ActionFunction(ByVal sender As Object, ByVal e As System.EventArgs) As Boolean
        Public Event doAction(ByVal sender As ClassAction, ByVal e As System.EventArgs)
        ''' <summary>
        ''' Free payload supplied at construction; handlers reach it through the sender, which is
        ''' the action itself.
        ''' </summary>
        Public Daten As Object
        Private MenuListe As List(Of ToolStripMenuItem) = New List(Of ToolStripMenuItem)
        Private ButtonListe As List(Of ToolStripButton) = New List(Of ToolStripButton)
        Private _Enabled As Boolean 'Abspeicherung der Enabled Eigenschaft für neu hinzugefügte Elemente
        Private _Checked As Boolean = False 'Abspeicherung der Eigenschaft für neu hinzugefügte Elemente
        Private _TooltipText As String 'Abspeicherung der Einstellungen für neu hinzugefügte Elemente
        Private _ShortCutText As String
        Private _Text As String
        Private _imageNr As Integer
        Public Shared ImageList As ImageList
        Public Shared AusfuehrungVerweigern As Boolean = False
        Public Property Enabled() As Boolean
            Get
                Return _Enabled
            End Get
            Set(ByVal value As Boolean)
                ' Skips the work when the value is unchanged; otherwise pushes the new state to
                ' every registered item, so only items added through ADD follow it.
                If _Enabled = value Then Exit Property
                _Enabled = value
                For Each MI As ToolStripMenuItem In MenuListe
                    MI.Enabled = _Enabled
                Next
                For Each TB As ToolStripButton In ButtonListe
                    TB.Enabled = _Enabled
                Next
            End Set
        End Property
        Public Property Checked() As Boolean
            Get
                Return _Checked
            End Get
            Set(ByVal value As Boolean)
                If _Checked = value Then Exit Property
                _Checked = value
                For Each MI As ToolStripMenuItem In MenuListe
                    MI.Checked = _Checked
                Next
                For Each TB As ToolStripButton In ButtonListe
                    TB.Checked = _Checked
                Next
            End Set
        End Property
        ''' <summary>
        ''' Rewrites all items only if text, tooltip or image number differ from the stored values.
        ''' The shortcut text cannot be changed here but is reapplied. A negative ImageNr such as -1
        ''' clears the image on every item, whereas ADD with -1 leaves an item's existing image.
        ''' </summary>
        Public Sub Neue_Einstellungen(ByVal Text As String, ByVal TooltipText As String, ByVal ImageNr As Integer)
            Dim aenderung As Boolean = False
            'Abspeichern internen kopien der einstellungen
            If _Text <> Text Then
                _Text = Text
                aenderung = True
            End If
            If _TooltipText <> TooltipText Then
                _TooltipText = TooltipText
                aenderung = True
            End If
            If _imageNr <> ImageNr Then
                _imageNr = ImageNr
                aenderung = True
            End If
            If aenderung = True Then
                For Each MI As ToolStripMenuItem In MenuListe
                    MI.Text = _Text
                    MI.ShortcutKeyDisplayString = _ShortCutText
                    If _imageNr >= 0 Then
                        MI.Image = ImageList.Images(_imageNr)
                    Else
                        MI.Image = Nothing
                    End If
                Next
                For Each TB As ToolStripButton In ButtonListe
                    TB.Text = _Text
                    ' Buttons show the shortcut on a second tooltip line, e.g. "Save" and "Ctrl+S"
                    ' give "Save" & vbCr & "Ctrl+S".
                    If _ShortCutText.Trim <> "" Then
                        TB.ToolTipText = _TooltipText & vbCr & _ShortCutText
                    Else
                        TB.ToolTipText = _TooltipText
                    End If
                    If _imageNr >= 0 Then
                        TB.Image = ImageList.Images(_imageNr)
                    Else
                        TB.Image = Nothing
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Menueinträge müssen zugewiesen werden von aussen da ansonsten zu viel reflection
        ''' benötigt wird.
        ''' </summary>
        ''' <param name="Text">Den Text bitte inklusiv &-Zeichen für die Hotkeys eigeben</param>
        ''' <param name="TooltipText">Die Tooltiptexte geben immer den Shortcut</param>
        ''' <param name="ImageNr">Das Bild wird immer aus der Commoneimages ImageArray entnommen</param>
        ''' <param name="Enabled">Aktivierungszustand der Aktion und ihrer Unterelemente</param>
        Public Sub New _
                         (ByVal Text As String, ByVal TooltipText As String, ByVal ShortCutText As String,
                          ByVal Enabled As Boolean, ByVal ImageNr As Integer,
                          ByVal Handler As doActionEventHandler,
                          Optional ByVal Daten As Object = Nothing)
            _Text = Text
            _TooltipText = TooltipText
            _ShortCutText = ShortCutText
            _Enabled = Enabled
            _imageNr = ImageNr
            Me.Daten = Daten
            ' This is the only subscriber set here; other handlers can still attach to doAction.
            AddHandler doAction, Handler
        End Sub
        Public Sub ADD _
            (ByVal MenuItem As ToolStripMenuItem)
            MenuListe.Add(MenuItem)
            MenuItem.Text = _Text
            MenuItem.ShortcutKeyDisplayString = _ShortCutText
            MenuItem.Enabled = _Enabled
            MenuItem.Checked = _Checked
            If _imageNr >= 0 Then
                MenuItem.Image = ImageList.Images(_imageNr)
            End If
            AddHandler MenuItem.Click, AddressOf doAction_Click
        End Sub
        Public Sub ADD _
            (ByVal Button As ToolStripButton)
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
        ''' Both checks happen at click time. A set AusfuehrungVerweigern suppresses every action,
        ''' and a disabled action raises nothing even if one of its items was enabled directly.
        ''' </summary>
        Public Sub doAction_Click _
            (ByVal sender As Object, ByVal e As System.EventArgs)
            If AusfuehrungVerweigern = True Then
                Exit Sub
            End If
            If _Enabled Then
                RaiseEvent doAction(Me, e)
            End If
        End Sub
        ''' <summary>
        ''' Runs the action from code through the same checks as a click, passing a fresh EventArgs.
        ''' </summary>
        Public Sub Execute()
            doAction_Click(Me, New EventArgs())
        End Sub
    End Class
End Namespace
