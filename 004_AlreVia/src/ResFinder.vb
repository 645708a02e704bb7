''' <summary>
''' Anchors the ToolboxBitmap resources of the components (ADwinSystem.ico, DeviceComboBox.bmp)
''' in the root namespace of the assembly.
''' </summary>
Friend Class ResFinder
End Class
