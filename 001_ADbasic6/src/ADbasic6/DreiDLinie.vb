Namespace ADbasic6
''' <summary>
''' Engraved separator line for dialogs: a dark line with a light line below it, drawn across the
''' middle of the control (horizontal when wider than high, else vertical).
''' </summary>
Public Class DreiDLinie
    Inherits Control

    Public Sub New()
        MyBase.New()
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                 ControlStyles.ResizeRedraw Or ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.Selectable, False)
        TabStop = False
    End Sub

    Protected Overrides ReadOnly Property DefaultSize() As Size
        Get
            Return New Size(200, 10)
        End Get
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        MyBase.OnPaint(e)
        If Width >= Height Then
            Dim y As Integer = (Height - 2) \ 2
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, y, Width - 1, y)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, y + 1, Width - 1, y + 1)
        Else
            Dim x As Integer = (Width - 2) \ 2
            e.Graphics.DrawLine(SystemPens.ControlDark, x, 0, x, Height - 1)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, x + 1, 0, x + 1, Height - 1)
        End If
    End Sub

End Class
End Namespace
