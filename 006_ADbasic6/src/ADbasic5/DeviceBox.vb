' Fills a drop-down list with the device numbers that adwin32.dll reports, tags each with its
' connection type, and draws every entry itself with an icon and the number in hex. Devices_lesen
' runs once from init and can be called again later; it rebuilds the list and tries to reselect
' the device that was selected before. DeviceNo and DeviceType report the current selection,
' giving -1 or Unbekannt when nothing is selected.
Namespace ADbasic5
Public Class DeviceBox

#Region "ADwinAnbindung"
  Private Declare Function Get_Known_Deviceno Lib "adwin32.dll" _
  (ByRef adressen As Short, ByRef Anzahl As Integer) As Short

  Private Declare Function ADGetConnectionTyp Lib "adwin32.dll" _
   (ByVal DeviceNo As Short) As Integer

#End Region

#Region "Dimensionierungen"

#End Region

#Region "Public Properties"

#Region "Auslesen"

#End Region

#Region "Setzen"

  ''' <summary>
  ''' fügt die Einträge über der DeviceListe ein. Zugrunde liegender
  ''' Algorithmus berücksichtigt, dass zu Beginn nur wenige Addressen bekannt sind, erst im weiteren
  ''' Programmverlauf können weitere hinzukommen.
  ''' </summary>
  Public Function Devices_lesen() As Boolean
    Dim bekannte_adressen As Integer
    Dim aktuelle_DeviceNo As Integer = -1 ' Dient dazu aktuellen Eintrag wiederherzustellen
    If SelectedItem IsNot Nothing Then
      aktuelle_DeviceNo = CType(SelectedItem, DeviceEintrag).DeviceNo
    End If

    BeginUpdate()

    ' Je nach Programmverlauf kann sich die Zahl der bekannten Adressen
    ' verändern, deshalb darf in diesen Dimensionierungen stehen , da sonst alte Werte beibehalten würden
#Region "Devices festlegen"
    'Ermitteln der DeviceNr für alle Devices
    Items.Clear()

    Dim ADIO_vorhanden As Short
    ' The first call only learns whether the driver answers (return 1) and how many numbers it
    ' knows; any exception counts as no devices.
    Try
      ADIO_vorhanden = Get_Known_Deviceno(0, bekannte_adressen)
    Catch ex As Exception
      ADIO_vorhanden = 0
    End Try

    If ADIO_vorhanden = 1 AndAlso bekannte_adressen > 0 Then
      ' The array is sized from the count returned above, and its first element is passed by
      ' reference as the buffer for the second call.
      Dim DeviceNrs(bekannte_adressen - 1) As Short
      Get_Known_Deviceno(DeviceNrs(0), bekannte_adressen)
      ' Sorted ascending, so the list shows e.g. 3, 1, 2 as 1, 2, 3, and GetFirstDeviceNo then
      ' returns the lowest number.
      Array.Sort(DeviceNrs)
      Dim Verbindungstyp As Integer ' 0= Link, 1= USB, 11= USB nicht bereit , 2= Tcpip
      For Each DeviceNo As Integer In DeviceNrs
        Verbindungstyp = ADGetConnectionTyp(DeviceNo)
        ' Codes 0, 1, 11 and 2 map to Link, USB, USB_Nicht_Bereit and TCPIP; any other code
        ' becomes Unbekannt.
        Select Case Verbindungstyp
          Case 0
            Items.Add(New DeviceEintrag(DeviceNo, eDeviceTyp.Link))
          Case 1
            Items.Add(New DeviceEintrag(DeviceNo, eDeviceTyp.USB))
          Case 11
            Items.Add(New DeviceEintrag(DeviceNo, eDeviceTyp.USB_Nicht_Bereit))
          Case 2
            Items.Add(New DeviceEintrag(DeviceNo, eDeviceTyp.TCPIP))
          Case Else
            Items.Add(New DeviceEintrag(DeviceNo, eDeviceTyp.Unbekannt))
        End Select
      Next
    End If
#End Region
    EndUpdate()

    ' Items.Clear dropped the selection; it comes back only if the old number is still listed,
    ' otherwise the result is False and nothing stays selected.
    If aktuelle_DeviceNo > 0 Then
      Return DeviceNo_Setzen(aktuelle_DeviceNo)
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' Returns -1 for an empty list.
  ''' </summary>
  Public Function GetFirstDeviceNo() As Integer
    If Items.Count > 0 Then
      Return DirectCast(Items(0), DeviceEintrag).DeviceNo
    End If
    Return -1
  End Function

#Region "New"
  Public Sub New()
    MyBase.New()
    init()
  End Sub

  Private Sub init()
    InitializeComponent()
    'Devices auflisten
    Devices_lesen()

    'anzeigeeinstellungen
    Me.DropDownStyle = ComboBoxStyle.DropDownList

    ' Owner draw makes OnDrawItem paint each row; the height of 18 fits the 16-pixel icon band
    ' drawn at Top + 1.
    DrawMode = Windows.Forms.DrawMode.OwnerDrawFixed

    ItemHeight = 18

    'Neuvorbereitung des Device 
    If Me.Items.Count > 0 Then SelectedIndex = 0
  End Sub
#End Region

#End Region


#Region "Tatsächliches Vorhandensein überprüfen --> wegen USB --> Trennung möglich"
  Private Class DeviceEintrag
    Public DeviceNo As Integer
    Public DeviceTyp As eDeviceTyp

    Public Sub New(ByVal DeviceNo As Integer, ByVal DeviceTyp As eDeviceTyp)
      Me.DeviceNo = DeviceNo
      Me.DeviceTyp = DeviceTyp
    End Sub

  End Class
  Public Enum eDeviceTyp
    Link
    USB
    USB_Nicht_Bereit
    TCPIP
    Unbekannt
  End Enum

#Region "Eigenschaften"

#Region "Setzen"

  ''' <summary>
  ''' Accepts only positive numbers, selects the first entry with that number, and returns False
  ''' when none matches.
  ''' </summary>
  Public Function DeviceNo_Setzen(ByVal DeviceNo As Integer) As Boolean
    If DeviceNo > 0 Then
      For Each item As DeviceEintrag In Items
        If item.DeviceNo = DeviceNo Then
          SelectedItem = item
          Return True
        End If
      Next
    End If
    Return False
  End Function

#End Region

#Region "Abruf gesamt"
  Public ReadOnly Property DeviceNo() As Integer
    Get
      If SelectedItem Is Nothing Then Return -1
      Return CType(SelectedItem, DeviceEintrag).DeviceNo
    End Get
  End Property

  Public ReadOnly Property DeviceType() As eDeviceTyp
    Get
      If SelectedItem Is Nothing Then Return eDeviceTyp.Unbekannt
      Return DirectCast(SelectedItem, DeviceEintrag).DeviceTyp
    End Get
  End Property

#End Region

#End Region


#End Region

#End Region

#Region "Anzeigen"

#Region "DeviceBox-Items via DeviceEintrag-Class"

#Region "Anzeigemethode" ' eigenes DrawItem = OwnerDraw

  Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
    ' An empty list draws with index -1, which must not reach Items.
    If e.Index < 0 Or e.Index >= Me.Items.Count Then Return
    e.DrawBackground()

    Dim disabled As Boolean = ((e.State And DrawItemState.Disabled) <> 0)

    Dim focused As Boolean = ((e.State And DrawItemState.Focus) <> 0) And ((e.State And DrawItemState.NoFocusRect) = 0)

    Dim selected As Boolean = ((e.State And DrawItemState.Selected) <> 0)

    '' Set the focus rectangle around all items.
    If focused Then e.DrawFocusRectangle()
    Dim O As Object = CType(Me.Items(e.Index), DeviceBox.DeviceEintrag)

    ' Only this brush is created here, so only it is disposed; Brushes.Gray and
    ' SystemBrushes.HighlightText are shared and must stay.
    Dim fb As Brush = New SolidBrush(Me.ForeColor)
    Try
      'Rahmen zeichnen
      Dim b As Brush = fb
      If disabled Then
        b = Brushes.Gray
      Else
        If selected Then b = SystemBrushes.HighlightText

        'Hintergrund kontrastumkehren == weiß auf farbe
        e.Graphics.FillRectangle(Brushes.White, New Rectangle(2, e.Bounds.Top + 1, 30, 16))

      End If

      ' Text starts at x 40, right of the icon box; device number 10 shows as "A".
      e.Graphics.DrawString(Hex(CType(O, DeviceEintrag).DeviceNo), Me.Font, b, 40, e.Bounds.Top + 2)

      'Icon zeichnen
      Select Case DirectCast(O, DeviceEintrag).DeviceTyp

        ' Images 0 to 3 of IL follow the enum order; Unbekannt draws no icon.
        Case eDeviceTyp.Link
          e.Graphics.DrawImage(Me.IL.Images(0), New Point(2, e.Bounds.Top + 1))
        Case eDeviceTyp.USB
          e.Graphics.DrawImage(Me.IL.Images(1), New Point(2, e.Bounds.Top + 1))
        Case eDeviceTyp.USB_Nicht_Bereit
          e.Graphics.DrawImage(Me.IL.Images(2), New Point(2, e.Bounds.Top + 1))
        Case eDeviceTyp.TCPIP
          e.Graphics.DrawImage(Me.IL.Images(3), New Point(2, e.Bounds.Top + 1))
      End Select

    Finally
      fb.Dispose()
    End Try
  End Sub

#End Region

#End Region

#End Region
End Class
End Namespace
