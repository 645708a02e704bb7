' Registers par_1…par_80 as 1–80 and data_1…data_16 as 1001–1016 through inherited Eintragen.
Option Strict Off
Option Explicit On
Namespace ADbasic5.AlreVia
Public Class classHTGlobaleVariablenTiCo
	Inherits classHT
	
	Sub New()
		
		Dim i As Integer
		
		For i = 1 To 80
			Eintragen("par_" & i.ToString, i)
		Next i
		
		For i = 1 To 16
			Eintragen("data_" & i.ToString, i + 1000)
		Next
		
		
	End Sub
	
End Class
End Namespace
