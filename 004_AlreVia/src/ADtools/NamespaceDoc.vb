' Declares an empty internal class in the ADtools namespace with no members.
Imports System.Runtime.CompilerServices


Namespace ADtools
    Friend Class NamespaceDoc
    End Class
End Namespace
