' Records file deletions and copies in a list and carries them out later, in the order they were
' added, when Ausfuehren is called.
Namespace ADbasic6
Public Class ClassDateiOperationen

  Enum eOperation
    Loeschen = 0
    Kopieren = 1
  End Enum

  Private Class ClassOperation

    Public Operation As eOperation
    Public Quelle As String
    Public Ziel As String

    Public Sub New(ByVal Operation As eOperation, ByVal Quelle As String, Optional ByVal Ziel As String = "")
      Me.Operation = Operation
      Me.Quelle = Quelle
      Me.Ziel = Ziel
    End Sub

    ''' <summary>
    ''' Nothing happens when FileExists reports the source missing; IO.File.Copy is called without
    ''' the overwrite flag, so an existing target makes it throw.
    ''' </summary>
    Public Sub Ausfuehren()
      Select Case Operation
        Case eOperation.Loeschen
          If FileExists(Quelle) Then IO.File.Delete(Quelle)
        Case eOperation.Kopieren
          If FileExists(Quelle) Then IO.File.Copy(Quelle, Ziel)
      End Select
    End Sub

  End Class

  Private Operationen As List(Of ClassOperation)

  Public Sub New()
    Me.Operationen = New List(Of ClassOperation)
  End Sub

  ''' <summary>
  ''' An exception from one operation ends the loop, so later operations are not run; the list is
  ''' never cleared, so a second call runs every operation again.
  ''' </summary>
  Public Sub Ausfuehren()
    For Each Operation As ClassOperation In Me.Operationen
      Operation.Ausfuehren()
    Next
  End Sub

  Public Sub Neue_Operation(ByVal Operation As eOperation, ByVal Quelle As String, Optional ByVal Ziel As String = "")
    Me.Operationen.Add(New ClassOperation(Operation, Quelle, Ziel))
  End Sub

End Class
End Namespace
