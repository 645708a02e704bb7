' Fills the table with global parameter names. par_1 to par_80 get IDs 1-80, and fpar_1 to fpar_80
' get 101-180 unless the processor is exactly Transputer_ohne_Float or TiCo. data_1 to data_16
' (TiCo) or data_1 to data_200 (all others) get IDs starting at 1001.
Namespace ADbasic6
Public Class classHTGlobaleVariablen
   Inherits classHT

   Sub New(ByVal Prozessor As eProzessorTyp)

      Dim x As Integer

      'Eintragen im Hashtable + Autocomplete
      For x = 1 To 80
         Eintragen("par_" & x.ToString, x)
         With Me
            Select Case Prozessor
               Case classHT.eProzessorTyp.Transputer_ohne_Float, classHT.eProzessorTyp.TiCo 'nichts tun
               Case Else
                  Eintragen("fpar_" & x.ToString, x + 100)
            End Select
         End With
      Next

      If Prozessor = eProzessorTyp.TiCo Then
         For x = 1 To 16
            Eintragen("data_" & x.ToString, x + 1000)
         Next
      Else
         For x = 1 To 200
            Eintragen("data_" & x.ToString, x + 1000)
         Next
      End If
   End Sub

End Class
End Namespace
