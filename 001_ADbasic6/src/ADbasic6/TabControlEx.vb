' Tab control that can turn on double-buffered painting after creation to reduce flicker.
Imports System.Windows.Forms

Namespace ADbasic6
Class TabControlEx
    Inherits TabControl

    Public Sub setDoubleBufferTrue()
        MyBase.SetStyle(ControlStyles.DoubleBuffer Or ControlStyles.AllPaintingInWmPaint, True)
        MyBase.UpdateStyles()
    End Sub

End Class
End Namespace
