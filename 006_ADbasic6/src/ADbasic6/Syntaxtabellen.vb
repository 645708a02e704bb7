' Holds three shared lookup tables (global variables, reserved words and compiler directives),
' first built for T10. Neu_Anlegen replaces all three with tables built for another processor;
' references taken earlier still point to the old tables.
Namespace ADbasic6
 Friend Class SyntaxTabellen
  Public Shared GlobaleVariablen As New classHTGlobaleVariablen(classHT.eProzessorTyp.T10)
  Public Shared ReservierteWorte As New classHTReservierteWorte(classHT.eProzessorTyp.T10)
  Public Shared CompilerDirektiven As New classHTCompilerDirektiven(classHT.eProzessorTyp.T10)

  Public Shared Sub Neu_Anlegen(ByVal Prozessor As classHT.eProzessorTyp)
   GlobaleVariablen = New classHTGlobaleVariablen(Prozessor)
   ReservierteWorte = New classHTReservierteWorte(Prozessor)
   CompilerDirektiven = New classHTCompilerDirektiven(Prozessor)
  End Sub
 End Class
End Namespace
