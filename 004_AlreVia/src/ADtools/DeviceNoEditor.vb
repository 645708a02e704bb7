Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Windows.Forms.Design

Namespace ADtools

    ''' <summary>
    ''' Design-time editor of ADwinSystem.DeviceNumber: drops down a DeviceComboBox with the
    ''' configured devices and returns the chosen number.
    ''' </summary>
    Public Class DeviceNoEditor
        Inherits UITypeEditor

        Public Overrides Function GetEditStyle(ByVal context As ITypeDescriptorContext) As UITypeEditorEditStyle
            Return UITypeEditorEditStyle.DropDown
        End Function

        Public Overrides Function EditValue(ByVal context As ITypeDescriptorContext, ByVal provider As IServiceProvider, ByVal value As Object) As Object
            ' Without a provider or an editor service there is no drop-down host, so the value
            ' passed in comes back unchanged.
            If provider Is Nothing Then Return value
            Dim service As IWindowsFormsEditorService = CType(provider.GetService(GetType(IWindowsFormsEditorService)), IWindowsFormsEditorService)
            If service Is Nothing Then Return value
            Using box As New DeviceComboBox()
                ' A Nothing value leaves the box without a preset selection.
                If value IsNot Nothing Then box.SetDeviceNumber(CInt(value))
                ' DropDownControl blocks until the drop-down closes; committing a choice closes it
                ' at once, so a single click ends the edit.
                AddHandler box.SelectionChangeCommitted, Sub(s, e) service.CloseDropDown()
                service.DropDownControl(box)
                ' A DeviceNumber of 0 or below counts as no device chosen, and the value passed in
                ' is returned instead.
                If box.DeviceNumber > 0 Then Return box.DeviceNumber
            End Using
            Return value
        End Function

    End Class

End Namespace
