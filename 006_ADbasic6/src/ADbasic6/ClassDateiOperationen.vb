' Collects file delete and copy operations in a list and carries them out later, in the order they
' were added, when Ausfuehren is called.
Namespace ADbasic6
Public Class ClassDateiOperationen
    Public Enum eOperation
        Loeschen
        Kopieren
    End Enum

    Private Class ClassOperation
        Public Operation As eOperation
        Public Quelle As String
        Public Ziel As String

        Sub New(ByVal Operation As eOperation, ByVal Quelle As String, Optional ByVal Ziel As String = "")
            Me.Operation = Operation
            Me.Quelle = Quelle
            Me.Ziel = Ziel
        End Sub

        ''' <summary>
        ''' A missing source is skipped silently; File.Copy is called without overwrite, so an
        ''' existing target raises an exception.
        ''' </summary>
        Public Sub Ausfuehren()
            Select Case Me.Operation
                Case eOperation.Loeschen
                    If FileExists(Quelle) Then System.IO.File.Delete(Quelle)
                Case eOperation.Kopieren
                    If FileExists(Quelle) Then System.IO.File.Copy(Quelle, Ziel)
            End Select

        End Sub
    End Class

    Dim Operationen As List(Of ClassOperation)

    Public Sub New()
        Operationen = New List(Of ClassOperation)
    End Sub

    ''' <summary>
    ''' The first exception stops the remaining operations. The list is not cleared, so a second
    ''' call repeats every operation.
    ''' </summary>
    Public Sub Ausfuehren()
        For Each Operation As ClassOperation In Operationen
            Operation.Ausfuehren()
        Next
    End Sub

    ''' <summary>
    ''' Ziel is used only by Kopieren.
    ''' </summary>
    Public Sub Neue_Operation(ByVal Operation As eOperation, ByVal Quelle As String, Optional ByVal Ziel As String = "")
        Operationen.Add(New ClassOperation(Operation, Quelle, Ziel))
    End Sub

End Class
End Namespace
