' The few IDE members that the IDE's cIPC.vb (compiled in by path) calls: the main window whose handle
' names the channels and that opens examples, the error message and the compiler's system choice.
Namespace ADbasic6
    Public Class FHauptform
        Inherits Form
        Public Beispiele As New List(Of String)
        Public Sub Open_Example(ByVal Text As String, ByVal Parameter As String)
            SyncLock Beispiele
                Beispiele.Add(Parameter & "|" & Text)
            End SyncLock
        End Sub
    End Class

    Public Module ModulGlobal
        Public Enum eFehlermeldung
            Kein_InternetExplorer
        End Enum
        Public Sub Fehlermeldung(ByVal Fehler As eFehlermeldung, ByVal Text As String)
            Throw New InvalidOperationException(Fehler.ToString)
        End Sub
    End Module

    Public Class FCompilerOptions
        Public Enum eADwinSystem
            Gold
            Pro
            L16
            Card
            X
            GoldII
            GoldIII
            ProII
        End Enum
        Public Shared ADwinSystem As eADwinSystem = eADwinSystem.GoldII
    End Class
End Namespace
