Namespace ADbasic5
''' <summary>
''' An empty class that declares no fields, methods or handlers here.
''' </summary>
Public Class FMuster

End Class
End Namespace
