Namespace ADbasic6
Public Class FMuster

  Public Sub New()

    ' Dieser Aufruf ist für den Designer erforderlich.
    InitializeComponent()

    ' Fügen Sie Initialisierungen nach dem InitializeComponent() Aufruf hinzu.

  End Sub
End Class
End Namespace
