' Holds several independent helpers for an editor application. Project settings copy their stored
' values into the compiler-options and main forms after a project loads, read them back before
' saving, and raise a change event when some of them are edited. A jump list keeps a back/forward
' history of editor positions, capped at 20 entries and driven by two actions. A toolbar text box
' gives up focus on Escape, and a menu strip hides the MDI system menu item and lets an activating
' click through. A combo box lists the devices reported by the native library and draws each one
' with a type icon.
Imports System.Windows.Forms
Imports System.Drawing

Namespace ADbasic6

''' <summary>
''' Bundles an editor window, a file name and a project entry so they can be passed around together;
''' it only stores them.
''' </summary>
Public Class ClassTiCoScan
    Public EditorForm As FEditorFenster
    Public Dateiname As String
    Public Projekteintrag As FProject.ClassProjektEintrag
    Public Sub New(EditorForm As FEditorFenster, Dateiname As String, Projekteintrag As FProject.ClassProjektEintrag)
        Me.EditorForm = EditorForm
        Me.Dateiname = Dateiname
        Me.Projekteintrag = Projekteintrag
    End Sub
End Class

''' <summary>
''' Only StoreDeviceNo, StoreADwinSystem, StoreDebugMode and Description raise
''' EinstellungenGeaendert, and only when the value actually differs; every other property changes
''' without notice.
''' </summary>
Public Class Projectsettings

    Public ReadOnly Property OtherFiles As List(Of String)
        Get
            Return _OtherFiles
        End Get
    End Property
    Private _OtherFiles As New List(Of String)

    Public ReadOnly Property PreBuild As List(Of String)
        Get
            Return _Prebuild
        End Get
    End Property
    Private _Prebuild As New List(Of String)

    Public ReadOnly Property PostBuild As List(Of String)
        Get
            Return _Postbuild
        End Get
    End Property
    Private _Postbuild As New List(Of String)

    Public Property StoreDeviceNo As Boolean
        Get
            Return _StoreDeviceNo
        End Get
        Set(value As Boolean)
            ' Comparing first keeps a repeated assignment of the same value from raising the
            ' change event.
            If value <> _StoreDeviceNo Then
                _StoreDeviceNo = value
                RaiseEvent EinstellungenGeaendert(Me)
            End If
        End Set
    End Property
    Private _StoreDeviceNo As Boolean = False

    Public Property StoreADwinSystem As Boolean
        Get
            Return _StoreADwinSystem
        End Get
        Set(value As Boolean)
            If _StoreADwinSystem <> value Then
                _StoreADwinSystem = value
                RaiseEvent EinstellungenGeaendert(Me)
            End If
        End Set
    End Property
    Private _StoreADwinSystem As Boolean = False

    Private _StoreProcessor As Boolean = False

    Public Property StoreDebugMode As Boolean
        Get
            Return _StoreDebugMode
        End Get
        Set(value As Boolean)
            If _StoreDebugMode <> value Then
                _StoreDebugMode = value
                RaiseEvent EinstellungenGeaendert(Me)
            End If
        End Set
    End Property
    Private _StoreDebugMode As Boolean = False

    Public Property Description As String
        Get
            Return _Description
        End Get
        Set(value As String)
            ' Line ends are normalized by removing every CR and then turning each LF into CRLF, so
            ' "a" CR LF "b" and "a" LF "b" are both stored as "a" CR LF "b" and count as equal. A
            ' value of Nothing makes Replace throw.
            value = value.Replace(vbCr, "")
            Dim newDesc As String = value.Replace(vbLf, vbCrLf)
            If _Description <> newDesc Then
                _Description = newDesc
                RaiseEvent EinstellungenGeaendert(Me)
            End If
        End Set
    End Property
    Private _Description As String

    Public Property DebugMode As Boolean
    Public Property StoreTiCoProcessor As Boolean = False
    Public Property TiCoProcessor As String
        Get
            Return _TiCoProcessor
        End Get
        Set(value As String)
            ' Anything other than exactly "TiCo1" or "TiCo2", including an empty string, is stored
            ' as "TiCo1".
            If value = "TiCo1" Or value = "TiCo2" Then
                _TiCoProcessor = value
            Else
                _TiCoProcessor = "TiCo1"
            End If

        End Set
    End Property
    Private _TiCoProcessor As String

    Public Property StoreModuleAddress As Boolean = False
    Public Property ModuleAddress As Integer
        Get
            Return _ModuleAddress
        End Get
        Set(value As Integer)
            ' Keeps the address within 1 to 15: 0 or 16 become 1, while 7 stays 7. Until the
            ' setter first runs, the getter returns 0.
            If value < 1 Or value > 15 Then
                value = 1
            End If
            _ModuleAddress = value
        End Set
    End Property
    Private _ModuleAddress As Integer

    Public Property Processor As Integer
    Public Property ADwinSystem As Integer
    Public Property DeviceNo As Short
    Public Property StackTest As Boolean
    ''' <summary>
    ''' Runs after a project is loaded and pushes values only for the groups whose Store flag is
    ''' set. Check_Settings runs once, after both the device number and the system/processor have
    ''' been copied, and only if at least one of them was.
    ''' </summary>
    Public Sub Nach_dem_Laden(CO As FCompilerOptions, FH As FHauptform)
        Dim RedoNecessary As Boolean = False
        If StoreDeviceNo Then
            CO.shtDeviceNo = Me.DeviceNo
            RedoNecessary = True
        End If
        If StoreADwinSystem Then
            CO.intADwinSystem = Me.ADwinSystem
            CO.intProcessor = Me.Processor
            RedoNecessary = True
        End If
        If RedoNecessary Then
            CO.Check_Settings()
        End If
        If StoreDebugMode Then
            FH.SetDebugMode(DebugMode)
        End If
        ' Uses the backing field, which already holds the value after the setter normalized it.
        If StoreTiCoProcessor Then
            CO.ComboBoxTiCo.Text = _TiCoProcessor
        End If
        If StoreModuleAddress Then
            CO.intModulAddress = _ModuleAddress
        End If
    End Sub
    ''' <summary>
    ''' Runs before saving and captures every value regardless of the Store flags. TiCoProcessor and
    ''' ModuleAddress pass through their setters, so an empty combo text is saved as "TiCo1" and an
    ''' address of 0 is saved as 1. None of these assignments raises the change event.
    ''' </summary>
    Public Sub Vor_dem_Speichern(CO As FCompilerOptions, FH As FHauptform)
        DeviceNo = CO.shtDeviceNo
        ADwinSystem = CO.intADwinSystem
        Processor = CO.intProcessor
        DebugMode = FH.ActionDebugDebugMode.Checked
        TiCoProcessor = CO.ComboBoxTiCo.Text
        ModuleAddress = CO.intModulAddress
    End Sub
    Public Event EinstellungenGeaendert(sender As Object)
    ''' <summary>
    ''' Lets callers signal changes that the non-raising properties cannot signal themselves.
    ''' </summary>
    Public Sub Ereignis_EinstellungenGeaendert_ausloesen()
        RaiseEvent EinstellungenGeaendert(Me)
    End Sub


End Class

''' <summary>
'''Klasse (einzelne Liste, eine weitere Klasse bildet die Historie)
''' </summary>
Public Class cSprungliste
    ''' <summary>
    ''' Entries run oldest first; Pos is the index of the current entry and is -1 when the list is
    ''' empty.
    ''' </summary>
    Private Liste As New List(Of cSprungquelle) 'Liste der Sprungquellen
    ''' <summary>
    ''' Holds one pending position from Merken until Add_Merker commits it to the history or
    ''' discards it.
    ''' </summary>
    Private Merker As cSprungquelle = Nothing 'Als Merker einen Eintrag zwischenspeichern

    ''' <summary>
    ''' When Fenster is Nothing, as for jumps from outside the editor, DateiMitPfad is what
    ''' identifies the file.
    ''' </summary>
    Public Class cSprungquelle
        Public Datei As String 'Name lt. Reiter
        Public Pfad As String 'Pfadangabe lt. Reiter (wichtig für neue Dateien)
        Public Fenster As FEditorFenster 'Bezug zum Fenster
        Public Position As Point 'Position
        Public DateiMitPfad As String 'Datei mit kompletter Pfadangabe
        Public Sub New(Datei As String, Pfad As String, DateiMitPfad As String, Position As Point, Fenster As FEditorFenster)
            Me.Datei = Datei
            Me.Pfad = Pfad
            Me.Position = Position
            Me.Fenster = Fenster
            Me.DateiMitPfad = DateiMitPfad
        End Sub
    End Class

    ''' <summary>
    ''' Raised by Vor and Zurueck with the entry to move to; the list itself never moves a caret.
    ''' </summary>
    Public Event Springe(sender As Object, Ziel As cSprungquelle)
    ''' <summary>
    ''' Each assignment refreshes both actions' enabled state from the list, so Liste must already
    ''' be up to date when Pos is set.
    ''' </summary>
    Public Property Pos As Integer
        Set(value As Integer)
            _Pos = value
            ActionVor.Enabled = vor_moeglich()
            ActionZurueck.Enabled = zurueck_moeglich()
        End Set
        Get
            Return _Pos
        End Get
    End Property
    Private _Pos As Integer
    Private ActionZurueck As ClassAction
    Private ActionVor As ClassAction
    Public Sub Liste_Loeschen()
        Liste = New List(Of cSprungquelle)
        Pos = -1
        ActionZurueck.Enabled = False
        ActionVor.Enabled = False
    End Sub
    ''' <summary>
    ''' With Pos = 2 and 5 entries, indices 3 and 4 are removed and 3 entries remain.
    ''' </summary>
    Private Sub Liste_Abschneiden()
        'Möglicherweise vorhandene Einträge hinter der aktuellen Position löschen:
        While Liste.Count > Pos + 1
            Liste.RemoveAt(Pos + 1)
        End While
    End Sub
    Public Sub ADD(Datei As String, Pfad As String, DateiMitPfad As String, Position As Point, Fenster As FEditorFenster)
        'Prüfen, ob der neue Wert identisch zur letzten Position ist?
        If Pos > -1 Then
            With Liste(Pos)
                ' An entry on the same line of the same window, or of the same file for jumps from
                ' outside the editor, counts as the current one, whatever the column, and is not added.
                If Fenster IsNot Nothing AndAlso .Fenster Is Fenster And .Position.Y = Position.Y Then 'bis auf die Spalte gleich
                    Exit Sub
                ElseIf DateiMitPfad <> "" AndAlso (.DateiMitPfad = DateiMitPfad) And .Position.Y = Position.Y Then 'bis auf die Spalte gleich
                    Exit Sub
                End If
            End With
        End If
        ' Cutting before adding means that a new jump after one or more back steps throws away the
        ' forward entries.
        If Pos + 1 <> Liste.Count Then Liste_Abschneiden() 'alles abschneiden, was hinter der aktuellen Position ist
        Liste.Add(New cSprungquelle(Datei, Pfad, DateiMitPfad, Position, Fenster))
        ' When a 21st entry arrives the oldest is dropped, leaving 20 entries, and Pos becomes 19.
        If Liste.Count > 20 Then Liste.RemoveAt(0) 'maximal 20 Elemente
        Pos = Liste.Count - 1

    End Sub
    ''' <summary>
    ''' Records a position without touching the history, for example the place a jump starts from.
    ''' </summary>
    Public Sub Merken(Datei As String, Pfad As String, DateiMitPfad As String, Position As Point, Fenster As FEditorFenster)
        Merker = New cSprungquelle(Datei, Pfad, DateiMitPfad, Position, Fenster)
    End Sub
    ''' <summary>
    ''' Commits through ADD, so the same-line duplicate check applies, and clears the pending entry
    ''' whether or not one existed.
    ''' </summary>
    Public Sub Add_Merker()
        If Not Merker Is Nothing Then
            ADD(Merker.Datei, Merker.Pfad, Merker.DateiMitPfad, Merker.Position, Merker.Fenster)
        End If
        Merker = Nothing
    End Sub
    ''' <summary>
    ''' Going back needs an entry before the current one; at Pos = 0 it is not possible.
    ''' </summary>
    Public Function zurueck_moeglich() As Boolean
        Return Pos > 0
    End Function
    Public Function vor_moeglich() As Boolean
        Return (Pos < (Liste.Count - 1))
    End Function
    ''' <summary>
    ''' Moves Pos first, which refreshes both actions' states, then raises Springe with the new
    ''' current entry.
    ''' </summary>
    Private Sub Zurueck(sender As ClassAction, e As EventArgs)
        If zurueck_moeglich() Then
            Pos -= 1
            RaiseEvent Springe(Me, Liste(Pos))
        End If
    End Sub
    Private Sub Vor(sender As ClassAction, e As EventArgs)
        If vor_moeglich() Then
            Pos += 1
            RaiseEvent Springe(Me, Liste(Pos))
        End If
    End Sub
    ''' <summary>
    ''' The actions must be stored before Liste_Loeschen runs, because the Pos setter enables and
    ''' disables them.
    ''' </summary>
    Public Sub New(ActionZurueck As ClassAction, ActionVor As ClassAction)
        Me.ActionVor = ActionVor
        Me.ActionZurueck = ActionZurueck
        AddHandler Me.ActionVor.doAction, AddressOf Vor
        AddHandler Me.ActionZurueck.doAction, AddressOf Zurueck

        Liste_Loeschen()
    End Sub

End Class


Public Class ToolSTripTextBoxEx
    Inherits ToolStripTextBox
    Private Const WM_KEYDOWN As UInteger = &H100 'Prozedur wird aufgerufen, wenn der Benutzer eine Taste drückt
    Private Const VK_ESC As UInteger = &H1B

    ''' <summary>
    ''' Reset each time the box is entered, then set after every command key to whether that key was
    ''' Escape, so the owner can tell how editing ended.
    ''' </summary>
    Public ESC_Gedrueckt As Boolean = False
    'Prozedur wird aufgerufen, wenn die Textbox den Fokus enthält 
    Protected Overrides Sub OnEnter(e As EventArgs)
        ESC_Gedrueckt = False
        MyBase.OnEnter(e)

    End Sub
    ''' <summary>
    ''' The base result is discarded and the function returns the default False, so the key keeps
    ''' going through normal processing. On Escape, clearing the form's ActiveControl takes focus
    ''' away from the box. The empty Catch swallows failures, such as a missing owner or form.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef m As System.Windows.Forms.Message, keyData As System.Windows.Forms.Keys) As Boolean

        MyBase.ProcessCmdKey(m, keyData)


        ESC_Gedrueckt = (keyData = Keys.Escape)
        Try
            If keyData = Keys.Escape Then
                Owner.FindForm().ActiveControl = Nothing

            End If
        Catch ex As Exception

        End Try
    End Function



End Class

Public Class MenuStripEx
    Inherits MenuStrip
    Private Const WM_MOUSEACTIVATE As UInteger = &H21
    Private Const MA_ACTIVATE As UInteger = 1
    Private Const MA_ACTIVATEANDEAT As UInteger = 2
    Private Const MA_NOACTIVATE As UInteger = 3
    Private Const MA_NOACTIVATEANDEAT As UInteger = 4

    'Hack für das "Selektieren" des Alt-Keys, damit der Fokus nicht verloren geht, während diese Taste gedrückt ist
    'Quelle: http://www.syncfusion.com/faq/windowsforms/search/322.aspx
    Protected Overrides Sub OnItemAdded(e As System.Windows.Forms.ToolStripItemEventArgs)
        ' The MDI system menu item is recognized by its type-name string and hidden.
        MyBase.OnItemAdded(e)
        If e.Item.ToString() = "System.Windows.Forms.MdiControlStrip+SystemMenuItem" Then
            e.Item.Visible = False
        End If

    End Sub
    ''' <summary>
    ''' After base handling, an answer of "activate and eat" is changed to "activate", so the click
    ''' that activates the window also reaches the menu instead of being thrown away.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)


        If m.Msg = WM_MOUSEACTIVATE And m.Result = CType(MA_ACTIVATEANDEAT, IntPtr) Then m.Result = CType(MA_ACTIVATE, IntPtr)
    End Sub

End Class

Partial Public Class DeviceBox
    Inherits ComboBox

    Public Enum eDeviceTyp
        Link = 0
        USB = 1
        USB_Nicht_Bereit = 2
        TCPIP = 3
        Unbekannt = 4
    End Enum
    Private Class DeviceEintrag
        Public DeviceNo As Integer
        Public DeviceTyp As eDeviceTyp
        Public Sub New(DeviceNo As Integer, DeviceTyp As eDeviceTyp)
            Me.DeviceNo = DeviceNo
            Me.DeviceTyp = DeviceTyp
        End Sub
    End Class

    ''' <summary>
    ''' A result of 1 means success, and Anzahl receives the device count; the first argument is the
    ''' start of the buffer that receives the addresses.
    ''' </summary>
    Private Declare Function Get_Known_Deviceno Lib "adwin32.dll" (ByRef adressen As Short, ByRef Anzahl As Integer) As Short
    Private Declare Function ADGetConnectionTyp Lib "adwin32.dll" (DeviceNo As Short) As Integer

    Public Sub New()
        init()
    End Sub
    ''' <summary>
    ''' Numbers of 0 or less never match. False is also returned when the number is not listed, and
    ''' the current selection is then left as it is.
    ''' </summary>
    Public Function DeviceNo_Setzen(DeviceNo As Integer) As Boolean
        If DeviceNo > 0 Then
            For Each DV As DeviceEintrag In Items
                If DV.DeviceNo = DeviceNo Then
                    SelectedItem = DV
                    Return True
                End If
            Next
        End If
        Return False

    End Function
    ''' <summary>
    ''' Returns -1 when nothing is selected.
    ''' </summary>
    Public ReadOnly Property DeviceNo As Integer
        Get
            If SelectedItem Is Nothing Then Return -1
            Return CType(SelectedItem, DeviceEintrag).DeviceNo
        End Get
    End Property

    Public ReadOnly Property DeviceType As eDeviceTyp
        Get
            If SelectedItem Is Nothing Then Return eDeviceTyp.Unbekannt
            Return CType(SelectedItem, DeviceEintrag).DeviceTyp
        End Get
    End Property
    ''' <summary>
    ''' Remembers the selected device, rebuilds the list and tries to reselect it. Returns True only
    ''' if that device is still present; otherwise nothing remains selected after Items.Clear.
    ''' </summary>
    Public Function Devices_lesen() As Boolean
        Dim lngDeviceNo As Integer = -1
        If Not SelectedItem Is Nothing Then lngDeviceNo = CType(SelectedItem, DeviceEintrag).DeviceNo
        BeginUpdate()
        Items.Clear()
        Dim Anzahl As Integer
        Dim sresult As Short
        ' This first call passes a single Short only to learn the count. Any exception counts as
        ' failure, which leaves the list empty.
        Try
            Dim Adressen As Short = 0
            sresult = Get_Known_Deviceno(Adressen, Anzahl)
        Catch ex As Exception
            sresult = 0
        End Try
        If sresult = 1 AndAlso Anzahl > 0 Then
            Dim Liste(0 To Anzahl - 1) As Short
            ' Passing the first element ByRef lets the native call fill the whole array; the count
            ' is at least 1 here.
            Get_Known_Deviceno(Liste(0), Anzahl)
            ' Sorting ascending makes the list show device numbers in order.
            Array.Sort(Liste)
            Dim Ergebnis As Integer
            For Each L As Integer In Liste
                Ergebnis = ADGetConnectionTyp(CShort(L))

                ' Maps the native connection codes to the enum; for example, code 11 gives
                ' USB_Nicht_Bereit and any code not listed gives Unbekannt.
                Select Case Ergebnis
                    Case 0
                        Items.Add(New DeviceEintrag(L, eDeviceTyp.Link))
                    Case 1
                        Items.Add(New DeviceEintrag(L, eDeviceTyp.USB))
                    Case 11
                        Items.Add(New DeviceEintrag(L, eDeviceTyp.USB_Nicht_Bereit))
                    Case 2
                        Items.Add(New DeviceEintrag(L, eDeviceTyp.TCPIP))
                    Case Else
                        Items.Add(New DeviceEintrag(L, eDeviceTyp.Unbekannt))
                End Select

            Next
        End If

        EndUpdate()
        If lngDeviceNo > 0 Then

            Return DeviceNo_Setzen(lngDeviceNo)
        End If
        Return False
    End Function
    ''' <summary>
    ''' Returns -1 when no devices are listed.
    ''' </summary>
    Public Function GetFirstDeviceNo() As Integer
        If Items.Count > 0 Then
            Return CType(Items(0), DeviceEintrag).DeviceNo
        End If
        Return -1

    End Function
    ''' <summary>
    ''' Devices are read before the style is set up, and the first device is preselected if there is
    ''' one.
    ''' </summary>
    Private Sub init()

        Me.InitializeComponent()
        Devices_lesen()
        ' DropDownList prevents typed entries, and OwnerDrawFixed with a height of 18 sends all
        ' item drawing to OnDrawItem.
        DropDownStyle = ComboBoxStyle.DropDownList
        DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed
        'Größe
        ItemHeight = 18
        'Vorauswahl
        If Items.Count > 0 Then
            SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Draws the device number in hex at x = 40 (device 10 appears as "A") and the icon at x = 2.
    ''' Enabled items get a white 30×16 box behind the icon, and disabled items use gray text.
    ''' </summary>
    Protected Overloads Overrides Sub OnDrawItem(e As DrawItemEventArgs)
        If e.Index < 0 Or e.Index >= Items.Count Then Return
        e.DrawBackground()
        Dim DI_Disabled As Boolean = (e.State And DrawItemState.Disabled) <> 0
        ' A focus rectangle is drawn only when the item has focus and NoFocusRect is not set.
        Dim DI_Focus As Boolean = ((e.State And DrawItemState.Focus) <> 0) And ((e.State And DrawItemState.NoFocusRect) = 0)
        Dim DI_Selected As Boolean = (e.State And DrawItemState.Selected) <> 0
        If DI_Focus Then e.DrawFocusRectangle()
        Dim DV As DeviceEintrag = CType(Items(e.Index), DeviceEintrag)
        ' Only the ForeColor brush is created here, so only it is disposed; the system and gray
        ' brushes assigned to BF are shared and stay undisposed.
        Using FB As New SolidBrush(ForeColor)
        Dim BF As Brush = FB

        If DI_Disabled Then
            BF = Brushes.Gray
        Else

            If DI_Selected Then BF = SystemBrushes.HighlightText
            e.Graphics.FillRectangle(Brushes.White, New Rectangle(2, e.Bounds.Top + 1, 30, 16))

        End If
        e.Graphics.DrawString(Hex(DV.DeviceNo), Font, BF, 40, e.Bounds.Top + 2)
        ' Images 0 to 3 of IL follow the enum order from Link to TCPIP; Unbekannt is drawn without
        ' an icon.
        Select Case DV.DeviceTyp
            Case eDeviceTyp.Link
                e.Graphics.DrawImage(IL.Images(0), New Point(2, e.Bounds.Top + 1))
            Case eDeviceTyp.USB
                e.Graphics.DrawImage(IL.Images(1), New Point(2, e.Bounds.Top + 1))
            Case eDeviceTyp.USB_Nicht_Bereit
                e.Graphics.DrawImage(IL.Images(2), New Point(2, e.Bounds.Top + 1))
            Case eDeviceTyp.TCPIP
                e.Graphics.DrawImage(IL.Images(3), New Point(2, e.Bounds.Top + 1))
            Case Else

        End Select
        End Using

    End Sub

End Class
End Namespace
