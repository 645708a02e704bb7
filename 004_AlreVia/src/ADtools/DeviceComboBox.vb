Option Strict On
Option Explicit On

#Const CODE_ANALYSIS = True

Imports AlreVia.Driver

Namespace ADtools

    ' <summary>
    ' This ComboBox can be used to select an AlreVia device.
    ' </summary>

    <System.Drawing.ToolboxBitmap(GetType(ResFinder), "DeviceComboBox.bmp")> _
    Partial Public Class DeviceComboBox
        Inherits ComboBox

        ''' <summary>
        ''' Every entry in Items is expected to be a DeviceEntry. The DirectCasts in DeviceNumber,
        ''' SetDeviceNumber, UpdateDeviceList and OnDrawItem throw on any other object.
        ''' </summary>
        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Private Class DeviceEntry
            Public DeviceNumber As Integer
            Public DeviceConnectionType As DeviceConnectionType

            Public Sub New(ByVal deviceNo As Integer, ByVal connectionType As DeviceConnectionType)
                Me.DeviceNumber = deviceNo
                Me.DeviceConnectionType = connectionType
            End Sub
        End Class


        ''' <summary>
        ''' Only native code 1 counts as USB here, while GetConnectionType also treats 11 as USB.
        ''' </summary>
        <Obsolete("Use AlreViaSystem.IsUsbDeviceConnected instead")> _
        Public Shared Function IsUsbDeviceConnected(ByVal deviceNumber As Integer) As Boolean
            Select Case NativeMethods.GetConnectionType(deviceNumber)
                Case 1 : Return True 'CUSB(von aCUSBSys_L.dll definiert)
                Case Else : Return False
            End Select
        End Function



        <Obsolete("Use AlreViaSystem.GetConnectionType instead")> _
        Public Function GetConnectionType() As DeviceConnectionType
            ' With nothing selected the result is Unknown, without calling the native driver.
            If Me.SelectedItem IsNot Nothing Then
                Return GetConnectionType(DirectCast(Me.SelectedItem, DeviceEntry).DeviceNumber)
            Else
                Return DeviceConnectionType.Unknown
            End If
        End Function

        <Obsolete("Use AlreViaSystem.GetConnectionType instead")> _
        Public Shared Function GetConnectionType(ByVal deviceNumber As Integer) As DeviceConnectionType
            ' Native code 1 or 11 means Usb, 0 means Link, 2 means TcpIP, and anything else means
            ' Unknown. UsbNotReady is never returned here.
            Select Case NativeMethods.GetConnectionType(deviceNumber)
                Case 1, 11 : Return DeviceConnectionType.Usb
                Case 0 : Return DeviceConnectionType.Link
                Case 2 : Return DeviceConnectionType.TcpIP
                Case Else : Return DeviceConnectionType.Unknown
            End Select
        End Function

        ' <summary>
        ' Creates a new DeviceComboBox and initializes it with the device numbers and connection types of all devices that are configured in 'ADconfig.ini'.
        ' </summary>

        Public Sub New()
            MyBase.New()
            Init()
        End Sub

        ' <summary>
        ' Selects the device entry that matches the specified device number.
        ' If no entry that matches the specified number is listed, <c>False</c> is returned.
        ' </summary>

        Public Function SetDeviceNumber(ByVal deviceNumber As Integer) As Boolean
            ' Numbers of 0 or less never match; the current selection is then left unchanged.
            If deviceNumber > 0 Then
                For Each entry As DeviceEntry In Items
                    If entry.DeviceNumber = deviceNumber Then
                        Me.SelectedItem = entry
                        Return True
                    End If
                Next
            End If
            Return False
        End Function

        ' <summary>
        ' Returns the device number of the selected device or -1 if no device has been selected.
        ' </summary>

        Public ReadOnly Property DeviceNumber() As Integer
            Get
                If Me.SelectedItem Is Nothing Then
                    Return -1
                Else
                    Return (DirectCast(Me.SelectedItem, DeviceEntry)).DeviceNumber
                End If
            End Get
        End Property


        ' <summary>
        ' Updates the entries of the DeviceComboBox with devices that are currently
        ' connected to the system. If the previously selected device is still configured
        ' or connected, it will still be selected after the call of method UpdateDeviceList.
        ' </summary>

        Public Function UpdateDeviceList() As Boolean
            ' remember what device (if any) is currently selected
            Dim oldSelectedDeviceNo As Integer = -1
            If Not Me.SelectedItem Is Nothing Then
                oldSelectedDeviceNo = DirectCast(Me.SelectedItem, DeviceEntry).DeviceNumber
            End If
            ' repopulate the combo box with the configured devices
            Me.BeginUpdate()
            Me.Items.Clear()
            ' The connection type is read once per update. The icon shows the state as of the last
            ' UpdateDeviceList call.
            For Each deviceNumber As Integer In AlreViaSystem.ConfiguredDevices
                Me.Items.Add(New DeviceEntry(deviceNumber, AlreViaSystem.GetConnectionType(deviceNumber)))
            Next
            Me.EndUpdate()
            ' Returns False when nothing was selected before or the old device is no longer
            ' configured. In that case nothing is selected after Clear.
            Return (oldSelectedDeviceNo > 0 AndAlso SetDeviceNumber(oldSelectedDeviceNo))
        End Function


        ''' <summary>
        ''' InitializeComponent must come first because drawing an item reads the IL image list.
        ''' </summary>
        Private Sub Init()
            InitializeComponent()
            ' find all configured devices
            UpdateDeviceList()

            ' These read the shadowed read-only properties, so the base class gets DropDownList
            ' and OwnerDrawFixed. OwnerDrawFixed is what makes OnDrawItem run.
            MyBase.DropDownStyle = DropDownStyle
            MyBase.DrawMode = DrawMode
            ' 18 pixels leaves room for the 16-pixel number box drawn 1 pixel below the item top.
            Me.ItemHeight = 18

            If Me.Items.Count > 0 Then
                ' The first configured device is preselected. With none, DeviceNumber returns -1.
                Me.SelectedIndex() = 0 'ausgewählt
            End If
        End Sub
        ''' <summary>
        ''' Layout per item: icon at x 3, a white 30x16 box at the left edge, and the device number
        ''' in hexadecimal at x 40, so device 10 shows as "A".
        ''' </summary>
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)

            ' Kein Eintrag - Nichts zu zeichnen:
            If e.Index < 0 Or e.Index >= Me.Items.Count Then
                ' Index is -1 when the box draws with no item to show.
                Exit Sub
            End If

            ' The ComboBox is drawn using background's color as specified in the BackColor property.
            e.DrawBackground()

            ' Is the item disabled ?
            Dim bDisabled As Boolean
            bDisabled = (e.State And DrawItemState.Disabled) <> 0
            ' Does the item have the focus ?
            Dim bFocus As Boolean
            Dim de As DeviceEntry
            bFocus = ((e.State And DrawItemState.Focus) <> 0) And ((e.State And DrawItemState.NoFocusRect) = 0)
            ' Is this item selected ?
            Dim bSelected As Boolean
            bSelected = (e.State And DrawItemState.Selected) <> 0

            ' If the item has the focus
            If bFocus Then
                ' draw the focus rectangle around the item's area
                e.DrawFocusRectangle()
            End If


            de = DirectCast(Me.Items(e.Index), DeviceEntry)

            ' Foreground color by default, gray when disabled, highlight text when selected.
            Dim foreBrush As New SolidBrush(Me.ForeColor) 'Textfarbe und Color übereinstimmen
            Dim brush As Brush = foreBrush

            If bDisabled Then
                brush = Brushes.Gray
            Else
                If bSelected Then
                    brush = SystemBrushes.HighlightText
                End If


                ' Geräte_Nummer_Hintergund zeichnen
                e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.Bounds.Left + 1, e.Bounds.Top + 1, 30, 16))
            End If

            'Geräte_Nummer  angeben
            e.Graphics.DrawString(Hex(de.DeviceNumber), Me.Font, brush, 40.0F, e.Bounds.Top + +2)
            foreBrush.Dispose()

            ' Solid Ico Grauzufen
            Dim iaGrayDisabled As New Imaging.ImageAttributes
            Dim pageUnit As GraphicsUnit = GraphicsUnit.Pixel
            Dim ico As Image = Nothing
            Dim pt As New PointF(2.0F, e.Bounds.Top + 1)

            ' The matrix gives each color channel 0.33 of (R+G+B) plus 0.2 of alpha, and alpha
            ' becomes 0.2 times alpha. Opaque red (1,0,0,1) ends up as gray 0.53 at alpha 0.2.
            If bDisabled Then
                ' Define solid Gray
                Dim cmSolidGray As Imaging.ColorMatrix = New Imaging.ColorMatrix(New Single()() {New Single() {0.33F, 0.33F, 0.33F, 0.0F, 0.0F}, New Single() {0.33F, 0.33F, 0.33F, 0.0F, 0.0F}, New Single() {0.33F, 0.33F, 0.33F, 0.0F, 0.0F}, New Single() {0.2F, 0.2F, 0.2F, 0.2F, 0.2F}, New Single() {0.0F, 0.0F, 0.0F, 0.0F, 1.0F}})


                ' Apply newly defined colors to Image Attribute
                iaGrayDisabled.SetColorMatrix(cmSolidGray)


            End If
            '  draw the item image.
            Select Case de.DeviceConnectionType
                ' The icon order in the designer's ImageList must match these indices. Unknown
                ' draws no icon.
                Case DeviceConnectionType.Link : ico = Me.IL.Images.Item(0)
                Case DeviceConnectionType.Usb : ico = Me.IL.Images.Item(1)
                Case DeviceConnectionType.UsbNotReady : ico = Me.IL.Images.Item(2)
                Case DeviceConnectionType.TcpIP : ico = Me.IL.Images.Item(3)
            End Select


            If ico IsNot Nothing Then
                Dim bounds As New Rectangle(3, e.Bounds.Top + 1, ico.Width, ico.Height)
                ' When enabled, no matrix is set on the attributes, so the icon is drawn
                ' unchanged.
                e.Graphics.DrawImage(ico, bounds, 0, 0, ico.Width, ico.Height, pageUnit, iaGrayDisabled)
                ico.Dispose()
            End If
            iaGrayDisabled.Dispose()
        End Sub

        'many proerties would make no sense they are set by design to fix/default values
        ' use those "hack" to hide them
        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shadows ReadOnly Property Items() As System.Windows.Forms.ComboBox.ObjectCollection
            Get
                Return MyBase.Items
            End Get
        End Property

        <ComponentModel.Browsable(False), ComponentModel.DefaultValue(GetType(System.Windows.Forms.DrawMode), "1"), System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters"), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
        Public Shadows ReadOnly Property DrawMode() As System.Windows.Forms.DrawMode
            Get
                ' The DefaultValue "1" above is the value of OwnerDrawFixed.
                Return System.Windows.Forms.DrawMode.OwnerDrawFixed
            End Get
        End Property

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters"), ComponentModel.Browsable(False), ComponentModel.DefaultValue(GetType(System.Windows.Forms.ComboBoxStyle), "2"), ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never)> _
        Public Shadows ReadOnly Property DropDownStyle() As ComboBoxStyle
            Get
                ' The DefaultValue "2" above is the value of DropDownList.
                Return ComboBoxStyle.DropDownList
            End Get
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Shared ReadOnly Property ValueMember() As String
            Get
                Return String.Empty
            End Get
        End Property

        <ComponentModel.EditorBrowsable(ComponentModel.EditorBrowsableState.Never), ComponentModel.Browsable(False)> _
        Public Overloads Shared ReadOnly Property Text() As String
            Get
                Return String.Empty
            End Get
        End Property

    End Class

End Namespace
