' A Windows Forms drop-down list that shows each configured device as a hexadecimal number next to
' an icon for its connection type. ReadDevices takes the numbers from
' AlreViaSystem.ConfiguredDevices and asks NativeMethods.ADGetConnectionType for each one. It
' stores one DeviceEntry per device and then reselects the previous device through
' SetDeviceNumber. The shadowed properties hold the control to a fixed-height, owner-drawn,
' list-only style, so OnDrawItem paints every entry. The constructor runs Init, which fills the
' list and selects the first entry.
Imports AlreVia.Driver
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging

Namespace AlreVia.ADtools

    <ToolboxBitmap(GetType(DeviceComboBox), "DeviceComboBox.bmp")> _
    Public Class DeviceComboBox

        Inherits System.Windows.Forms.ComboBox

        ''' <summary>
        ''' Hides Items from the designer and IntelliSense so entries come only from ReadDevices,
        ''' while code still gets the base collection.
        ''' </summary>
        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
        Public Shadows ReadOnly Property Items() As ObjectCollection
            Get
                Return (MyBase.Items)
            End Get
        End Property

        ''' <summary>
        ''' The setter ignores the value it is given and always forces OwnerDrawFixed, so no
        ''' assignment can turn off the custom drawing in OnDrawItem.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters")> _
        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
        Public Shadows Property DrawMode() As DrawMode
            Get
                Return (MyBase.DrawMode)
            End Get
            Set(ByVal value As DrawMode)
                MyBase.DrawMode = DrawMode.OwnerDrawFixed
            End Set
        End Property

        ''' <summary>
        ''' The setter likewise ignores its value and always forces DropDownList, so the user can
        ''' only pick listed devices and never type one.
        ''' </summary>
        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Usage", "CA1801:ReviewUnusedParameters")> _
        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
        Public Shadows Property DropDownStyle() As ComboBoxStyle
            Get
                Return (MyBase.DropDownStyle)
            End Get
            Set(ByVal value As ComboBoxStyle)
                MyBase.DropDownStyle = ComboBoxStyle.DropDownList
            End Set
        End Property

        ''' <summary>
        ''' This Shared property hides the base member from the designer, and it returns a constant
        ''' rather than anything from this control.
        ''' </summary>
        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
        Public Shared Shadows ReadOnly Property ValueMember() As String
            Get
                Return ("")
            End Get
        End Property

        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
        Public Shared Shadows ReadOnly Property Text() As String
            Get
                Return ("")
            End Get

        End Property

        ''' <summary>
        ''' Every item in the list is one of these, and the DirectCasts in DeviceNumber,
        ''' GetConnectionType, SetDeviceNumber and OnDrawItem depend on that. The connection type is
        ''' captured when ReadDevices runs and is not refreshed until it runs again.
        ''' </summary>
        <EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never), System.ComponentModel.Browsable(False)> _
        Private Class DeviceEntry

            Public DeviceNumber As Int32

            Public DeviceConnectionType As DeviceConnectionType

            Public Sub New(ByVal deviceNo As Integer, ByVal connectionType As DeviceConnectionType)
                DeviceNumber = deviceNo
                DeviceConnectionType = connectionType
            End Sub
        End Class
        ''' <summary>
        ''' Only native code 1 counts as connected, so a USB device that is not ready (code 11)
        ''' returns False.
        ''' </summary>
        Public Shared Function IsUsbDeviceConnected(ByVal deviceNumber As Integer) As Boolean
            Dim connectionType As Integer = NativeMethods.ADGetConnectionType(deviceNumber)
            Select Case (connectionType)
                Case 1
                    Return (True)
                Case Else
                    Return (False)
            End Select
        End Function
        ''' <summary>
        ''' Queries the native layer again for the selected device instead of using the stored
        ''' DeviceConnectionType, so the result can differ from the icon shown.
        ''' </summary>
        Public Function GetConnectionType() As DeviceConnectionType
            If (Not Me.SelectedItem Is Nothing) Then
                Return GetConnectionType(DirectCast(Me.SelectedItem, DeviceComboBox.DeviceEntry).DeviceNumber)
            End If
            Return (DeviceConnectionType.Unknown)
        End Function
        ''' <summary>
        ''' Maps native codes to the enum: for example, 2 gives TcpIP, and any unlisted code such as
        ''' 3 gives Unknown, which OnDrawItem draws without an icon.
        ''' </summary>
        Public Shared Function GetConnectionType(ByVal deviceNumber As Integer) As DeviceConnectionType
            Dim connectionType As Integer = NativeMethods.ADGetConnectionType(deviceNumber)
            Select Case (connectionType)
                Case 0
                    Return (DeviceConnectionType.[Link])
                Case 1
                    Return (DeviceConnectionType.Usb)
                Case 2
                    Return (DeviceConnectionType.TcpIP)
                Case 11
                    ' Code 11 is a USB device that is not ready; IsUsbDeviceConnected accepts only 1.
                    Return (DeviceConnectionType.UsbNotReady)
                Case Else
                    Return (DeviceConnectionType.Unknown)
            End Select
        End Function

        Public Sub New()
            MyBase.New()

            Init()
        End Sub

        ''' <summary>
        ''' Numbers of zero or below are rejected at once, so -1 (the value DeviceNumber reports for
        ''' no selection) never matches. If no entry matches, it returns False and leaves the
        ''' current selection unchanged.
        ''' </summary>
        Public Function SetDeviceNumber(ByVal deviceNumber As Int32) As Boolean
            If deviceNumber > 0 Then
                For Each entry As DeviceEntry In Items

                    If entry.DeviceNumber = deviceNumber Then
                        SelectedItem = entry
                        Return (True)
                    End If
                Next
            End If

            Return (False)
        End Function

        ''' <summary>
        ''' Returns -1 when nothing is selected.
        ''' </summary>
        Public ReadOnly Property DeviceNumber() As Integer
            Get
                If (Me.SelectedItem Is Nothing) Then
                    Return (-1)
                End If
                Return DirectCast(Me.SelectedItem, DeviceComboBox.DeviceEntry).DeviceNumber
            End Get
        End Property

        Public Function ReadDevices() As Boolean
            ' The selected number is saved before Items.Clear, because clearing drops the
            ' selection.
            Dim previousNumber As Int32 = -1
            If (Not (Me.SelectedItem Is Nothing)) Then
                previousNumber = DirectCast(Me.SelectedItem, DeviceComboBox.DeviceEntry).DeviceNumber
            End If
            ' BeginUpdate and EndUpdate stop the list from repainting once for each added entry.
            BeginUpdate()
            Items.Clear()
            For Each devNo As Int32 In AlreViaSystem.ConfiguredDevices
                Items.Add(New DeviceEntry(devNo, GetConnectionType(devNo)))
            Next
            EndUpdate()
            ' True only if a device was selected before and is still configured. For example, if
            ' device 5 was selected but is no longer configured, this returns False and nothing is
            ' selected. AndAlso skips SetDeviceNumber when there was no earlier selection.
            Return (previousNumber > 0 AndAlso SetDeviceNumber(previousNumber))
        End Function

        Private Sub Init()
            InitializeComponent()
            ' Runs while nothing is selected yet, so its result is always False here; Init picks
            ' the first entry below instead.
            ReadDevices()
            DropDownStyle = ComboBoxStyle.DropDownList
            DrawMode = DrawMode.OwnerDrawFixed
            ' 18 pixels leaves room for the 16-pixel icon box drawn at Top + 1 and the text drawn
            ' at Top + 2.
            ItemHeight = 18
            If Items.Count > 0 Then
                SelectedIndex = 0
            End If
        End Sub
        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            ' The control can ask for index -1 when there is no item, and such a call would fail
            ' on the Items lookup.
            If (e.Index < 0 Or e.Index >= Items.Count) Then
                Return
            End If

            e.DrawBackground()
            Dim isDisabled As Boolean = Not ((e.State And DrawItemState.Disabled) = 0)
            ' Focused only when the Focus flag is set and NoFocusRect is not set.
            Dim isFocused As Boolean = Not ((e.State And DrawItemState.Focus) = 0) And (e.State And DrawItemState.NoFocusRect) = 0
            Dim isSelected As Boolean = Not ((e.State And DrawItemState.Selected) = 0)


            If isFocused Then
                e.DrawFocusRectangle()
            End If

            Dim entry As DeviceEntry = DirectCast(Items(e.Index), DeviceEntry)

            Dim foreBrush As SolidBrush = Nothing
            Dim attr As ImageAttributes = Nothing
            Dim deviceImage As System.Drawing.Image = Nothing
            Try


                foreBrush = New SolidBrush(Me.ForeColor)
                Dim textBrush As Brush = foreBrush

                If isDisabled Then
                    textBrush = Brushes.Gray
                Else
                    If isSelected Then
                        textBrush = SystemBrushes.HighlightText
                    End If
                    ' Paints a white 30 by 16 box behind the icon, but only for enabled items.
                    e.Graphics.FillRectangle(Brushes.White, New Rectangle(e.Bounds.Left + 1, e.Bounds.Top + 1, 30, 16))
                End If

                ' The number is drawn in hex at x = 40, so device 26 shows as "1A".
                e.Graphics.DrawString(Hex(entry.DeviceNumber), Me.Font, textBrush, 40, e.Bounds.Top + 2)

                attr = New ImageAttributes()

                Dim g As System.Drawing.GraphicsUnit = GraphicsUnit.Pixel

                Dim punkt As System.Drawing.PointF = New System.Drawing.PointF(2, e.Bounds.Top + 1)
                If isDisabled Then
                    ' Turns the icon gray and faint when the item is disabled. Each color channel
                    ' becomes 0.33 × (R + G + B) plus 0.2 × alpha, and alpha becomes 0.2 × alpha.
                    ' For example, opaque red (1, 0, 0, 1) becomes gray at about 0.53 with alpha
                    ' 0.2.
                    Dim cmxGrayScale As System.Drawing.Imaging.ColorMatrix = New System.Drawing.Imaging.ColorMatrix(New Single()() {New Single() {0.33F, 0.33F, 0.33F, 0, 0}, New Single() {0.33F, 0.33F, 0.33F, 0, 0}, New Single() {0.33F, 0.33F, 0.33F, 0, 0}, New Single() {0.2F, 0.2F, 0.2F, 0.2F, 0.2F}, New Single() {0, 0, 0, 0, 1}})
                    attr.SetColorMatrix(cmxGrayScale)
                End If
                ' DeviceConnectionType.Unknown has no case here, so such entries show only their
                ' number.
                Select Case (entry.DeviceConnectionType)
                    Case DeviceConnectionType.[Link]
                        deviceImage = Me.IL.Images.Item(0)
                        Exit Select
                    Case DeviceConnectionType.Usb
                        deviceImage = Me.IL.Images.Item(1)
                        Exit Select
                    Case DeviceConnectionType.UsbNotReady
                        deviceImage = Me.IL.Images.Item(2)
                        Exit Select
                    Case DeviceConnectionType.TcpIP

                        deviceImage = Me.IL.Images.Item(3)
                        Exit Select
                End Select
                If deviceImage IsNot Nothing Then
                    ' Draws the image at its own size at x = 3 through attr, which changes nothing
                    ' when the item is enabled.
                    e.Graphics.DrawImage(deviceImage, New Rectangle(3, e.Bounds.Top + 1, deviceImage.Width, deviceImage.Height), 0.0F, 0.0F, CSng(deviceImage.Width), CSng(deviceImage.Height), g, attr)
                End If

            Finally
                ' Releases the image, the attributes and the brush even if drawing throws.
                If deviceImage IsNot Nothing Then deviceImage.Dispose()
                If attr IsNot Nothing Then attr.Dispose()
                If foreBrush IsNot Nothing Then foreBrush.Dispose()
            End Try

        End Sub

    End Class
End Namespace
