Imports QWhale
Imports QWhale.Editor
Imports QWhale.Syntax
Imports mshtml



Namespace ADbasic6
''' <summary>
''' Declares an empty public class in the ADbasic6 namespace, with no members or behavior.
''' </summary>
Public Class cHilfeSuche


End Class
End Namespace
