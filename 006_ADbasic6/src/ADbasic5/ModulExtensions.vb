' Extension method on any form that returns its active MDI child as FEditorFenster.
Namespace ADbasic5
Module ModulExtensions

    <System.Runtime.CompilerServices.Extension()> _
    Public Function ActiveMdiEditorFenster(ByVal F As Form) As FEditorFenster
        Return F.ActiveMdiChild
    End Function

End Module
End Namespace
