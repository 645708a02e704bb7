' Panel that lets outside code raise InDenHintergrund, whose handlers may set Abbruch back through
' ByRef.
Namespace ADbasic6
Public Class PanelEx
    Inherits System.Windows.Forms.Panel
    Public Event InDenHintergrund(ByVal sender As Object, ByRef Abbruch As Boolean)
    Public Sub doEventInDenHintergrund(ByRef Abbruch As Boolean)
        RaiseEvent InDenHintergrund(Me, Abbruch)

    End Sub

End Class
End Namespace
