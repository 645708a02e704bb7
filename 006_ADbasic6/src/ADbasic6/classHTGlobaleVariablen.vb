' Fills the global-name table: par_1 to par_80 get IDs 1 to 80, and fpar_i gets i+100 except on
' Transputer_ohne_Float and TiCo. data_i gets i+1000, up to 16 on TiCo and up to 200 elsewhere.
Namespace ADbasic6

 Public Class classHTGlobaleVariablen
  Inherits classHT
  Public Sub New(ByVal Prozessor As eProzessorTyp)
   Dim i As Integer
   For i = 1 To 80
    Eintragen("par_" & i.ToString, i)
    Select Case Prozessor
     Case eProzessorTyp.Transputer_ohne_Float, eProzessorTyp.TiCo
     Case Else
      Eintragen("fpar_" & i.ToString, i + 100)
    End Select
   Next

   If Prozessor = eProzessorTyp.TiCo Then
    For i = 1 To 16
     Eintragen("data_" & i.ToString, i + 1000)
    Next
   Else
    For i = 1 To 200
     Eintragen("data_" & i.ToString, i + 1000)
    Next
   End If
  End Sub
 End Class

End Namespace
