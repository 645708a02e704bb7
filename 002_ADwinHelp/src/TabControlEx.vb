Friend Class TabControlEx
    Inherits System.Windows.Forms.TabControl

    ' add this method to allow DoubleBuffered property to available from this control
    Public Sub setDoubleBufferTrue()
        ' Painting everything in WM_PAINT into a back buffer keeps the tab strip from flickering.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.DoubleBuffer, True)
        UpdateStyles()
    End Sub


End Class
