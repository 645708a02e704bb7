' Holds the three keyword tables shared by the program, built for T10 when the class is first
' used. Neu_Anlegen replaces all three with tables for another processor, and code that kept the
' old references still sees the old tables.
Namespace ADbasic6
Friend Class SyntaxTabellen
   Public Shared GlobaleVariablen As classHTGlobaleVariablen = New classHTGlobaleVariablen(classHT.eProzessorTyp.T10)
   Public Shared ReservierteWorte As classHTReservierteWorte = New classHTReservierteWorte(classHT.eProzessorTyp.T10)
   Public Shared CompilerDirektiven As classHTCompilerDirektiven = New classHTCompilerDirektiven(classHT.eProzessorTyp.T10)

   Public Shared Sub Neu_Anlegen(ByVal Prozessor As classHT.eProzessorTyp)
      GlobaleVariablen = New classHTGlobaleVariablen(Prozessor)
      ReservierteWorte = New classHTReservierteWorte(Prozessor)
      CompilerDirektiven = New classHTCompilerDirektiven(Prozessor)
   End Sub
End Class
End Namespace
